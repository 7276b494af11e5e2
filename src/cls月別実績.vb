' Builds one month's grid of actual amounts, with a row per subject and a column per department,
' plus a final column for the code 999, which is not looked up in the department master. The
' constructor loads both masters, reads that month's rows and fills the grid; the properties only
' read it later. Row 0, the first subject in the master, is the base: Uriage returns it for a
' department, MaxPlusY and MaxMinusY give percentages of it for chart axes, and DataForGraph lists
' one department's subjects with their display colours.
Option Strict On

Public Class cls月別実績

    Private mobj部門マスタ As New cls部門マスタ
    Private mobj科目マスタ As New cls科目マスタ
    Private mobj実績データ As New cls実績データ

#Region "<コンストラクタ>"

    ''' <param name="pstrYY">YYYY形式 例："2014"</param>
    ''' <param name="pstrMM">MM形式 例："05"</param>

    Sub New(ByVal pstrYY As String, ByVal pstrMM As String)

        Dim objView As DataView
        Dim intI As Integer, intJ As Integer, intK As Integer
        Dim intKamokuNo As Integer
        Dim intBumonNo As Integer

        mobj部門マスタ.ReadXml()
        mobj科目マスタ.ReadXml()
        ' List positions are the grid's row and column numbers, and subject positions also index
        ' the master rows read for 表示色, so both lists must follow the masters' row order.
        marrBumon = mfobjDataRowsToArrayList(mobj部門マスタ.Rows, "コード")
        marrKamoku = mfobjDataRowsToArrayList(mobj科目マスタ.Rows, "コード")

        ReDim mintKin(marrKamoku.Count - 1, marrBumon.Count) ' + 1配列ぴったり
        For intI = 0 To marrKamoku.Count - 1
            ' Columns run from 0 to Count, one more than there are departments.
            For intJ = 0 To marrBumon.Count
                mintKin(intI, intJ) = 0
            Next
        Next

        ' The department argument is passed empty here; a row is kept only if both its subject and
        ' its department can be placed below.
        objView = mobj実績データ.GetNengetsuView(pstrYY, pstrMM, "")
        If objView.Count <> 0 Then
            For intK = 0 To objView.Count - 1
                '科目
                intKamokuNo = marrKamoku.IndexOf(objView.Item(intK)("科目コード").ToString())
                If intKamokuNo <> -1 Then
                    '部門
                    intBumonNo = -1
                    ' 999 goes to the extra column Count without a lookup; any other code missing
                    ' from the department master gives -1, and the row is dropped.
                    If objView.Item(intK)("部門コード").ToString() <> "999" Then
                        intBumonNo = marrBumon.IndexOf(objView.Item(intK)("部門コード").ToString())
                    Else
                        intBumonNo = marrBumon.Count
                    End If
                    ' Assignment, not a sum: a later row with the same subject and department
                    ' replaces the earlier one.
                    If intBumonNo <> -1 Then
                        '金額
                        mintKin(intKamokuNo, intBumonNo) = CInt(objView.Item(intK)("金額"))
                    End If
                End If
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

    Private marrBumon As ArrayList
    Private marrKamoku As ArrayList
    Private mintKin(,) As Integer

    ''' <summary>
    ''' Same percentage as in the other reports, but only over department columns 0 to Count-1, so
    ''' the 999 column is not scanned; the result is at least 100. Example: a department base of 500
    ''' with middle amounts 200 and 400 gives 120.
    ''' </summary>
    Public ReadOnly Property MaxPlusY() As Double
        Get
            Dim dblMaxPlusY As Double = 100

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To marrBumon.Count - 1
                If mintKin(0, intI) > 0 Then
                    intTotal = 0
                    ' Rows 1 to Count-2: neither the base row nor the last master row counts.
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
    ''' Same scan summing the size of the negative middle amounts, starting from 0; a base of 500
    ''' with -25 gives 5.
    ''' </summary>
    Public ReadOnly Property MaxMinusY() As Double
        Get
            Dim dblMaxMinusY As Double = 0

            Dim dblY As Double, intTotal As Integer
            For intI As Integer = 0 To marrBumon.Count - 1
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

    ''' <param name="pstrBumonCD">String 1 999=本社</param>
    ''' <returns>売上高</returns>

    Default Public ReadOnly Property Uriage(ByVal pstrBumonCD As String) As Integer
        Get
            Dim intBumonNo As Integer
            ' A code not in the master gives index -1, and reading column -1 throws.
            If pstrBumonCD <> "999" Then
                intBumonNo = marrBumon.IndexOf(pstrBumonCD)
            Else
                intBumonNo = marrBumon.Count
            End If
            Uriage = mintKin(0, intBumonNo)
        End Get
    End Property

    ''' <param name="pstrBumonCD">String 1 999=本社</param>
    ''' <param name="pstrPlusMinus">+ or -</param>
    ''' <returns>
    ''' Field_0:表示色
    ''' Field_1:金額
    ''' </returns>

    Public ReadOnly Property DataForGraph( _
            ByVal pstrBumonCD As String, ByVal pstrPlusMinus As String) As DataTable
        Get

            Dim intBumonNo As Integer
            ' Same department lookup as Uriage, so 999 maps to the extra column and an unknown
            ' code throws on the first read.
            If pstrBumonCD <> "999" Then
                intBumonNo = marrBumon.IndexOf(pstrBumonCD)
            Else
                intBumonNo = marrBumon.Count
            End If

            Dim objDT As New DataTable
            objDT.Columns.Add("表示色")
            objDT.Columns.Add("金額")
            Dim objRow As DataRow
            ' "+" keeps the positive amounts of every subject from row 1, including the last; "-"
            ' keeps the negative ones, turned positive, except in the last row.
            For intJ As Integer = 1 To marrKamoku.Count - 1
                If (pstrPlusMinus = "+" And mintKin(intJ, intBumonNo) > 0) _
                        Or (pstrPlusMinus = "-" And mintKin(intJ, intBumonNo) < 0 And intJ <> marrKamoku.Count - 1) Then
                    objRow = objDT.Rows.Add()
                    objRow("表示色") = mobj科目マスタ.Rows(intJ).Item("表示色")
                    If pstrPlusMinus = "+" Then
                        objRow("金額") = mintKin(intJ, intBumonNo)
                    Else
                        objRow("金額") = -mintKin(intJ, intBumonNo)
                    End If
                End If
            Next

            DataForGraph = objDT
        End Get
    End Property

#End Region

End Class
