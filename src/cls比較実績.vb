Option Strict On

''' <summary>
''' Compares three totals per subject for one department: budget in column 0, actual in column 1,
''' and the actual of the same period one year earlier in column 2. pstrType chooses the period,
''' either the single month of pdteTo or the whole range from pdteFrom to pdteTo. The constructor
''' fills the grid once. Row 0, the first master subject, is the base that Uriage returns and that
''' MaxPlusY and MaxMinusY treat as 100 percent for chart axes; DataForGraph lists one column's
''' subjects with their display colours.
''' </summary>
Public Class cls比較実績

    Private mobj科目マスタ As New cls科目マスタ
    Private mobj実績データ As New cls実績データ
    Private mobj予算データ As New cls予算データ

#Region "<コンストラクタ>"

    ''' <param name="pstrType">当月 or 月次累計</param>

    Sub New(ByVal pstrBumonCD As String, ByVal pstrType As String, _
            ByVal pstrNendo As String, ByVal pdteFrom As Date, ByVal pdteTo As Date)

        Dim dteFrom As Date, dteTo As Date
        Dim objView As DataView
        Dim intI As Integer, intJ As Integer, intK As Integer
        Dim intKamokuNo As Integer

        mobj科目マスタ.ReadXml()
        ' Each code's position is its grid row and also the master row whose 表示色 DataForGraph
        ' reads.
        marrKamoku = mfobjDataRowsToArrayList(mobj科目マスタ.Rows, "コード")

        ' Three columns per subject, 0 to 2.
        ReDim mintKin(marrKamoku.Count - 1, 2)
        For intI = 0 To marrKamoku.Count - 1
            For intJ = 0 To 2
                mintKin(intI, intJ) = 0
            Next
        Next

        ' Only the exact string "当月" selects the single month; any other value uses the full
        ' range.
        If pstrType = "当月" Then
            dteFrom = pdteTo
            dteTo = pdteTo
        Else
            dteFrom = pdteFrom
            dteTo = pdteTo
        End If

        '予算
        objView = mobj予算データ.GetFromToView(dteFrom, dteTo, pstrBumonCD)
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                ' Budget rows are summed like the actual amounts below: over the months of the
                ' period, and over every department for 999.
                If intKamokuNo <> -1 Then mintKin(intKamokuNo, 0) = mintKin(intKamokuNo, 0) + CInt(objView.Item(intK)("金額"))
            Next
        End If

        '実績
        objView = mobj実績データ.GetFromToView(dteFrom, dteTo, pstrBumonCD)
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                '科目
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                ' Actual rows add up here, unlike in cls年度別実績, so every month of the period
                ' counts.
                If intKamokuNo <> -1 Then mintKin(intKamokuNo, 1) = mintKin(intKamokuNo, 1) + CInt(objView.Item(intK)("金額"))
            Next
        End If

        '実績２
        dteFrom = DateAdd(DateInterval.Year, -1, dteFrom)
        ' With the line above, both ends move back one year; DateAdd keeps month and day but moves
        ' 29 February to the 28th, so 2016/02/29 becomes 2015/02/28.
        dteTo = DateAdd(DateInterval.Year, -1, dteTo)
        objView = mobj実績データ.GetFromToView(dteFrom, dteTo, pstrBumonCD)
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                '科目
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                ' Prior-year rows sum into column 2 in the same way.
                If intKamokuNo <> -1 Then mintKin(intKamokuNo, 2) = mintKin(intKamokuNo, 2) + CInt(objView.Item(intK)("金額"))
            Next
        End If

    End Sub

#End Region

    Private Function mfobjDataRowsToArrayList(ByVal pRows As DataRowCollection, _
            ByVal pstrItemName As String) As ArrayList

        Dim objArr As New ArrayList
        For intI As Integer = 0 To pRows.Count - 1
            objArr.Add(pRows.Item(intI).Item(pstrItemName))
        Next

        Return objArr

    End Function

#Region "<public Property>"

    Private marrKamoku As ArrayList
    Private mintKin(,) As Integer

    ''' <summary>
    ''' Largest percentage, never below 100, that the non-negative middle subjects take of the base
    ''' in any of the three columns; a column with a base of zero or less is skipped. Example: a
    ''' budget base of 800 with 400 and 560 gives 120.
    ''' </summary>
    Public ReadOnly Property MaxPlusY() As Double
        Get
            Dim dblMaxPlusY As Double = 100

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To 2
                If mintKin(0, intI) > 0 Then
                    intTotal = 0
                    ' Rows 1 to Count-2: the base row and the last master row are left out.
                    For intK As Integer = 1 To marrKamoku.Count - 2
                        Dim intKin As Integer = mintKin(intK, intI)
                        If intKin >= 0 Then intTotal = intTotal + intKin
                    Next
                    dblY = 100.0 * intTotal / mintKin(0, intI)
                    If dblY > dblMaxPlusY Then dblMaxPlusY = dblY
                End If
            Next

            MaxPlusY = dblMaxPlusY

        End Get
    End Property

    ''' <summary>
    ''' Same scan summing the size of the negative middle amounts, from 0: a base of 800 with -40
    ''' gives 5.
    ''' </summary>
    Public ReadOnly Property MaxMinusY() As Double
        Get
            Dim dblMaxMinusY As Double = 0

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To 2
                If mintKin(0, intI) > 0 Then
                    intTotal = 0
                    For intK As Integer = 1 To marrKamoku.Count - 2
                        Dim intKin As Integer = mintKin(intK, intI)
                        If intKin < 0 Then intTotal = intTotal - intKin
                    Next
                    dblY = 100.0 * intTotal / mintKin(0, intI)
                    If dblY > dblMaxMinusY Then dblMaxMinusY = dblY
                End If
            Next

            MaxMinusY = dblMaxMinusY

        End Get
    End Property

    ''' <param name="intIndex">Integer 0 1 2</param>
    ''' <returns>金額</returns>

    Default Public ReadOnly Property Uriage(ByVal intIndex As Integer) As Integer
        Get
            ' 0 is budget, 1 actual, 2 the prior year's actual; any other index throws.
            Uriage = mintKin(0, intIndex)
        End Get
    End Property

    ''' <param name="pstrPlusMinus">+ or -</param>
    ''' <returns>
    ''' Field_0:表示色
    ''' Field_1:金額
    ''' </returns>

    Public ReadOnly Property DataForGraph(ByVal intIndex As Integer, ByVal pstrPlusMinus As String) As DataTable
        Get
            Dim objDT As New DataTable
            objDT.Columns.Add("表示色")
            objDT.Columns.Add("金額")
            Dim objRow As DataRow
            ' "+" lists positive amounts from row 1 through the last row; "-" lists negative ones
            ' as positive values but skips the last row; any other string gives an empty table.
            For intJ As Integer = 1 To marrKamoku.Count - 1
                If (pstrPlusMinus = "+" And mintKin(intJ, intIndex) > 0) _
                        Or (pstrPlusMinus = "-" And mintKin(intJ, intIndex) < 0 And intJ <> marrKamoku.Count - 1) Then
                    objRow = objDT.Rows.Add()
                    objRow("表示色") = mobj科目マスタ.Rows(intJ).Item("表示色")
                    If pstrPlusMinus = "+" Then
                        objRow("金額") = mintKin(intJ, intIndex)
                    Else
                        objRow("金額") = -mintKin(intJ, intIndex)
                    End If
                End If
            Next

            DataForGraph = objDT
        End Get
    End Property

#End Region

End Class
