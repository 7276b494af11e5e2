' Builds, for one department, a grid of amounts per subject in the subject master: column 0 sums
' that year's budget rows, and columns 1 to 12 hold the actual amount of each month counted from
' pdteFrom. The constructor loads the master and fills the grid once; the read-only properties
' only read it afterwards. Row 0, the first master subject, is the base: Uriage returns it, and
' MaxPlusY and MaxMinusY scale the other subjects as a percentage of it to size a chart's axes.
' DataForGraph then lists the subjects of one column with their master display colour for drawing.
Option Strict On

Public Class cls年度別実績

    Private mobj科目マスタ As New cls科目マスタ
    Private mobj実績データ As New cls実績データ
    Private mobj予算データ As New cls予算データ

#Region "<コンストラクタ>"

    ''' <param name="pstrYY">YYYY形式 例："2014"</param>

    Sub New(ByVal pstrBumonCD As String, ByVal pstrYY As String, _
            ByVal pdteFrom As Date, ByVal pdteTo As Date)

        Dim objView As DataView
        Dim intI As Integer, intJ As Integer, intK As Integer, intTuki As Integer
        Dim dteYYMM As Date
        Dim intKamokuNo As Integer

        mobj科目マスタ.ReadXml()
        ' The position of each code in this list is both its grid row and the master row whose 表示色
        ' DataForGraph reads, so the two must keep the same order.
        marrKamoku = mfobjDataRowsToArrayList(mobj科目マスタ.Rows, "コード")

        ' Upper bounds are inclusive, so this gives one row per subject and 13 columns, 0 to 12.
        ReDim mintKin(marrKamoku.Count - 1, 12)
        For intI = 0 To marrKamoku.Count - 1
            For intJ = 0 To 12
                mintKin(intI, intJ) = 0
            Next
        Next

        objView = mobj実績データ.GetFromToView(pdteFrom, pdteTo, pstrBumonCD)
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                '科目
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                ' Rows whose subject code is not in the master are skipped.
                If intKamokuNo <> -1 Then
                    ' 年月 must read as a date once "/01" is appended, so each row stands for the
                    ' first day of its month.
                    dteYYMM = CDate(objView.Item(intK)("年月").ToString() + "/01")
                    ' DateDiff by month counts calendar month changes and ignores the day:
                    ' pdteFrom 2014/04/15 and a 年月 of 2014/06 give 2, plus 1, so column 3. A row's
                    ' month must lie within the twelve months starting at pdteFrom's month for the
                    ' column to stay in 1 to 12.
                    intTuki = CInt(DateDiff(DateInterval.Month, pdteFrom, dteYYMM) + 1)
                    ' Plain assignment: a second row for the same subject and month replaces the
                    ' first instead of adding to it.
                    mintKin(intKamokuNo, intTuki) = CInt(objView.Item(intK)("金額"))
                End If
            Next
        End If


        objView = mobj予算データ.GetNendoView(pstrYY, pstrBumonCD)
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                '売上高
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                ' Budget rows add up, so several rows of the year for one subject give their total
                ' in column 0.
                If intKamokuNo <> -1 Then mintKin(intKamokuNo, 0) = mintKin(intKamokuNo, 0) + CInt(objView.Item(intK)("金額"))
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Copies the named column of each row, in row order, into a new list; no rows gives an empty
    ''' list.
    ''' </summary>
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
    ''' Largest share, in percent, that the non-negative amounts of the middle subjects take of the
    ''' base subject in any column, never below 100. Columns whose base is zero or negative are
    ''' skipped, which also keeps the division away from zero. Example: base 1000 with middle
    ''' amounts 300, -50 and 900 sums to 1200 and gives 120.
    ''' </summary>
    Public ReadOnly Property MaxPlusY() As Double
        Get
            Dim dblMaxPlusY As Double = 100

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To 12
                If mintKin(0, intI) > 0 Then
                    intTotal = 0
                    ' Leaves out row 0, the base itself, and the last master row.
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
    ''' Same scan as MaxPlusY, but it sums the size of the negative middle amounts and starts from
    ''' 0: for the example there, 50 out of 1000 gives 5.
    ''' </summary>
    Public ReadOnly Property MaxMinusY() As Double
        Get
            Dim dblMaxMinusY As Double = 0

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To 12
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

    ''' <param name="intIndex">Integer 1 12月</param>
    ''' <returns>金額</returns>

    Default Public ReadOnly Property Uriage(ByVal intIndex As Integer) As Integer
        Get
            ' Index 0 gives the base subject's budget total, and 1 to 12 give its actual amount
            ' for that month.
            Uriage = mintKin(0, intIndex)
        End Get
    End Property

    ''' <param name="intIndex">1 12月</param>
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
            ' Builds one chart row per subject from row 1 on: "+" takes every positive amount
            ' including the last master row, "-" takes negative amounts as positive values but
            ' never the last row. Any other sign string gives an empty table.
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
