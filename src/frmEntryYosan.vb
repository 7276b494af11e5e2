' Lets the user enter one amount per account row and month column for a chosen year and
' department, keeps row and grand totals, and saves or deletes those amounts through mobj予算データ.
' msubDispInit builds the grids once from the 決算月 setting, the 科目マスタ rows and the 部門マスタ list.
' Leaving txtYY fills marrYYMM with the twelve yyyy/MM keys of the period. Once a non-blank
' department is also chosen, msubDispData loads the stored amounts into the grid by month and
' account code. Every edit reruns msubCalcTotal, and changing the year or picking the blank
' department clears the grid and disables editing and both buttons. Update replaces all stored
' rows for that year and department with the grid's numeric cells, while Delete only removes them.
Option Strict Off
Option Explicit On

Public Class frmEntryYosan

    ''' <summary>
    ''' msubDispData and btnUpdate_Click map grid row i, and gdvTotal row i, to mobj科目マスタ.Rows(i) to
    ''' get its コード.
    ''' </summary>
    Private mobj部門マスタ As New cls部門マスタ
    Private mobj科目マスタ As New cls科目マスタ
    Private mobj予算データ As New cls予算データ

    Private mintKessantsuki As Integer      '決算月

    ''' <summary>
    ''' Twelve yyyy/MM strings in month-column order, set by txtYY_LostFocus and read by
    ''' msubDispData and btnUpdate_Click, so the year must be accepted before either runs.
    ''' </summary>
    Private marrYYMM As ArrayList

    Private Sub frmEntryYosan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call msubDispInit()
        rdoTate.Checked = True
        ' Editing stays off until both a valid year and a department are chosen.
        gdv.Enabled = False
        ' Processes pending window messages before focus moves to the year box.
        System.Windows.Forms.Application.DoEvents()
        txtYY.Focus()
    End Sub

    Private Sub msubDispInit()

        Dim strMonth(11) As String                  '列見出し文字格納用
        Dim daSettei As New cls決算月データ
        Dim dtbl As DataTable
        Dim dtblBumon As DataTable
        Dim intCnt As Integer
        Dim lngRow As Integer

        daSettei.ReadXml()
        mintKessantsuki = CType(daSettei.Rows(0).Item("決算月"), Integer)
        intCnt = mintKessantsuki
        ' Fills the headers backwards from the closing month, wrapping from 1 to 12. With 決算月 = 3,
        ' index 11 is 3月, index 9 is 1月, index 8 is 12月 and index 0 is 4月.
        For lngRow = 11 To 0 Step -1
            strMonth(lngRow) = intCnt.ToString & "月"
            intCnt = intCnt - 1
            If intCnt = 0 Then intCnt = 12
        Next

        gdv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

        ' Column 0 holds the account name and is frozen and read-only, so it stays visible while
        ' scrolling. Month columns are 1 to 12, so a month index is always the column index minus
        ' one.
        gdv.Columns.Add("", "")
        With gdv.Columns(0)
            .Width = 80
            .ReadOnly = True
            .Frozen = True
        End With
        For lngRow = 0 To 11
            gdv.Columns.Add(lngRow.ToString, strMonth(lngRow))
            gdv.Columns(lngRow + 1).Width = 100
        Next

        gdvTotal.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

        gdvTotal.Columns.Add("期合計", "期合計")
        With gdvTotal.Columns(0)
            .Width = 100
            .ReadOnly = True
        End With
        '列の並べ替え禁止
        For Each objCol As DataGridViewColumn In gdv.Columns
            objCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        For Each objCol As DataGridViewColumn In gdvTotal.Columns
            objCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        dtbl = mobj科目マスタ.ReadXml()
        ' One gdv row and one gdvTotal row per account keep both grids on the same row indexes.
        ' The last account row is made read-only and colored because msubCalcTotal writes computed
        ' values into it.
        For lngRow = 0 To dtbl.Rows.Count - 1
            Dim objRow As New DataGridViewRow
            With objRow
                .CreateCells(gdv)
                With .Cells(0)
                    .Value = dtbl.Rows(lngRow).Item("科目名称").ToString
                    .Style.BackColor = Me.BackColor
                End With
                For lngCol As Integer = 1 To .Cells.Count - 1
                    .Cells(lngCol).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    If lngRow = dtbl.Rows.Count - 1 Then
                        .Cells(lngCol).ReadOnly = True
                        .Cells(lngCol).Style.BackColor = Color.PaleTurquoise
                    End If
                Next
            End With
            gdv.Rows.Add(objRow)
            Dim objRowTotal As New DataGridViewRow
            With objRowTotal
                .CreateCells(gdvTotal)
                .Cells(0).Style.BackColor = Color.PaleTurquoise
                .Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            gdvTotal.Rows.Add(objRowTotal)
        Next
        gdv.ClearSelection()
        gdvTotal.ClearSelection()

        '部門
        dtblBumon = mobj部門マスタ.ReadXml
        '空行を挿入
        Dim drow As DataRow = dtblBumon.NewRow
        drow(0) = ""
        drow(1) = ""
        ' A blank entry at index 0 means no department, and the handlers treat SelectedIndex 0 as
        ' that state.
        dtblBumon.Rows.InsertAt(drow, 0)
        cboBumon.DisplayMember = "部門名称"
        cboBumon.ValueMember = "コード"
        cboBumon.DataSource = dtblBumon

    End Sub

    Private Sub txtYY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYY.KeyPress
        ' Control keys pass through except Enter, which is swallowed and runs the LostFocus
        ' handler directly, so Enter confirms the year. Any other non-digit key is discarded.
        If Asc(e.KeyChar) < 32 Then   '制御キーなら
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                txtYY_LostFocus(Nothing, Nothing)
            End If
        Else
            If e.KeyChar < "0" Or e.KeyChar > "9" Then  '数字以外なら
                e.Handled = True    '無効にする
            End If
        End If
    End Sub

    Private Sub txtYY_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYY.LostFocus
        '年度は年度開始日（例：期首なら4月1日）を入れる
        '年度列の見出しは決算月末まで表示
        Dim lngRow As Integer

        ' Two-digit years are expanded, so 23 becomes 2023. Changing the text fires
        ' txtYY_TextChanged, which clears the grid before it is reloaded below.
        If IsNumeric(txtYY.Text) And Val(txtYY.Text) < 2000 Then
            txtYY.Text = Format(Val(txtYY.Text) + 2000, "0000")
        End If

        ' Appending /01/01 checks that the text forms a valid year. An invalid year restores the
        ' plain month headers, built the same way as in msubDispInit.
        If IsDate(txtYY.Text & "/01/01") Then
            marrYYMM = mfarrGetKessanKikan()
            For lngRow = 0 To 11
                gdv.Columns(lngRow + 1).HeaderText = Format(CDate(marrYYMM(lngRow).ToString & "/01"), "yyyy年MM月")
            Next
            If cboBumon.SelectedIndex <> 0 Then
                Call msubDispData()
                gdv.CurrentCell = gdv.Rows(0).Cells(1)
                gdv.Enabled = True
                gdv.Focus()
                gdv.CurrentCell = gdv.Rows(0).Cells(1)
                btnDelete.Enabled = True
                btnUpdate.Enabled = True
            End If
        Else
            Dim strMonth(11) As String                  '列見出し文字格納用
            Dim intCnt As Integer
            intCnt = mintKessantsuki
            For lngRow = 11 To 0 Step -1
                strMonth(lngRow) = intCnt.ToString & "月"
                intCnt = intCnt - 1
                If intCnt = 0 Then intCnt = 12
            Next
            For lngRow = 0 To 11
                gdv.Columns(lngRow + 1).HeaderText = strMonth(lngRow)
            Next
        End If

    End Sub

    Private Sub txtYY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtYY.TextChanged
        Call msubClearTable()
    End Sub

    ''' <summary>
    ''' Returns the twelve period months as yyyy/MM, starting at dtTo, eleven months before the
    ''' closing month of the entered year. With 決算月 = 3 and year 2023, dtFrom is 2023/03 and dtTo is
    ''' 2022/04, giving 2022/04 to 2023/03. When 年度パターン is 期首, both move a year, giving 2023/04 to
    ''' 2024/03. With 決算月 = 12 the period is January to December of the entered year.
    ''' </summary>
    Private Function mfarrGetKessanKikan() As ArrayList
        Dim arrYYMM As New ArrayList
        Dim daSettei As New cls決算月データ

        daSettei.ReadXml()

        ' DateSerial takes txtYY.Text through implicit conversion under Option Strict Off. The
        ' only caller reaches here after IsDate has accepted the year.
        Dim dtFrom As Date = DateSerial(txtYY.Text, _
                                        CType(daSettei.Rows(0).Item("決算月").ToString, Integer), _
                                        1)
        Dim dtTo As Date = DateAdd(DateInterval.Month, -11, dtFrom)

        If daSettei.Rows(0).Item("年度パターン").ToString = "期首" And CType(daSettei.Rows(0).Item("決算月").ToString, Integer) <> 12 Then
            dtTo = DateAdd(DateInterval.Year, 1, dtTo)
            dtFrom = DateAdd(DateInterval.Year, 1, dtFrom)
        End If

        For intCnt As Integer = 0 To 11
            arrYYMM.Add(Format(DateAdd(DateInterval.Month, intCnt, dtTo), "yyyy/MM"))
        Next
        Return arrYYMM

    End Function

    ''' <summary>
    ''' Empties every month cell and period total rather than removing rows, so the layout built by
    ''' msubDispInit survives. It then disables editing and both buttons until data is shown again.
    ''' </summary>
    Private Sub msubClearTable()

        For lngRow As Integer = 0 To gdv.Rows.Count - 1
            For lngCol As Integer = 1 To gdv.Columns.Count - 1
                gdv.Rows(lngRow).Cells(lngCol).Value = ""
            Next
            gdvTotal.Rows(lngRow).Cells(0).Value = ""
        Next
        gdv.CurrentCell = Nothing
        gdv.Enabled = False
        btnDelete.Enabled = False
        btnUpdate.Enabled = False

    End Sub

    Private Sub cboBumon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBumon.SelectedIndexChanged

        ' Loads only when a real department is chosen and the year is valid. Choosing the blank
        ' entry, as both buttons do after writing, clears the grid instead.
        If cboBumon.SelectedIndex <> 0 Then
            If IsDate(txtYY.Text & "/01/01") Then
                msubDispData()
                gdv.CurrentCell = gdv.Rows(0).Cells(1)
                gdv.Enabled = True
                gdv.Focus()
                gdv.CurrentCell = gdv.Rows(0).Cells(1)
                btnDelete.Enabled = True
                btnUpdate.Enabled = True
            End If
        Else
            msubClearTable()
        End If

    End Sub

    Private Sub msubDispData()
        Dim arrKamoku As ArrayList
        Dim dvYosan As DataView
        Dim picMonth As Integer
        Dim picKamoku As Integer
        Dim lngRow As Integer

        ' Account codes are kept in master row order, so IndexOf of a stored 科目コード gives the grid
        ' row. IndexOf of 年月 in marrYYMM gives the month, and entries matching no row or month are
        ' skipped.
        arrKamoku = mfobjDataRowsToArrayList(mobj科目マスタ.Rows, "コード")
        dvYosan = mobj予算データ.GetNendoView(txtYY.Text, cboBumon.SelectedValue.ToString)

        ' Clears first so that cells with no stored amount do not keep values from the previous
        ' department or year.
        For picKamoku = 0 To gdv.Rows.Count - 1
            For picMonth = 1 To gdv.Columns.Count - 1
                gdv.Rows(picKamoku).Cells(picMonth).Value = ""
            Next
            gdvTotal.Rows(picKamoku).Cells(0).Value = ""
        Next
        If dvYosan.Count <> 0 Then
            For lngRow = 0 To dvYosan.Count - 1
                picKamoku = arrKamoku.IndexOf(dvYosan(lngRow).Item("科目コード").ToString)
                picMonth = marrYYMM.IndexOf(dvYosan(lngRow).Item("年月").ToString)
                If picKamoku <> -1 And picMonth <> -1 Then
                    gdv.Rows(picKamoku).Cells(picMonth + 1).Value = Format(CType(dvYosan(lngRow).Item("金額"), Integer), "#,##0")
                End If
            Next
        End If

        ' Runs for every editable row and month column. Each call also refreshes that column's
        ' last row and the grand total, so afterwards all totals match the loaded data.
        For lngRow = 0 To gdv.Rows.Count - 2
            For picMonth = 1 To gdv.Columns.Count - 1
                Call msubCalcTotal(lngRow, picMonth)
            Next
        Next


    End Sub

    Private Function mfobjDataRowsToArrayList(ByVal pRows As DataRowCollection, ByVal pstrItemName As String) As ArrayList

        Dim objArray As New ArrayList
        Dim lngRow As Integer

        For lngRow = 0 To pRows.Count - 1
            objArray.Add(pRows(lngRow).Item(pstrItemName))
        Next

        Return objArray

    End Function

    ''' <summary>
    ''' Updates three values after a change at (pintRow, pintCol): the row's period total in
    ''' gdvTotal, the computed last row of that column, and the last row of gdvTotal. A number
    ''' beyond the Integer range makes CType throw OverflowException.
    ''' </summary>
    Private Sub msubCalcTotal(ByVal pintRow As Integer, ByVal pintCol As Integer)
        Dim intNo As Integer = 0
        Dim intSoKei As Integer
        Dim intKoKei As Integer
        Dim lngRow, lngCol As Integer

        '期合計計算

        For lngCol = 1 To gdv.Columns.Count - 1
            If Not gdv.Rows(pintRow).Cells(lngCol).Value Is Nothing Then
                If IsNumeric(Me.mfstrCutComma(gdv.Rows(pintRow).Cells(lngCol).Value)) Then
                    intNo = intNo + CType(Me.mfstrCutComma(gdv.Rows(pintRow).Cells(lngCol).Value), Integer)
                End If
            End If
        Next
        gdvTotal.Rows(pintRow).Cells(0).Value = Format(intNo, "#,##0")

        '期首～期末累計計算
        intSoKei = 0
        ' The last row is not a sum: it is the first row minus every later row, excluding itself.
        ' With 1,000 in the first row and 300 and 200 below, it shows 500. If the first row is
        ' blank, the result starts from 0 and goes negative.
        For lngRow = 0 To gdv.Rows.Count - 2
            If Not gdv.Rows(lngRow).Cells(pintCol).Value Is Nothing Then
                If IsNumeric(Me.mfstrCutComma(gdv.Rows(lngRow).Cells(pintCol).Value)) Then
                    If lngRow = 0 Then
                        intSoKei = CType(Me.mfstrCutComma(gdv.Rows(lngRow).Cells(pintCol).Value), Integer)
                    Else
                        intSoKei = intSoKei - CType(Me.mfstrCutComma(gdv.Rows(lngRow).Cells(pintCol).Value), Integer)
                    End If
                End If
            End If
        Next
        gdv.Rows(gdv.Rows.Count - 1).Cells(pintCol).Value = Format(intSoKei, "#,##0")

        '期間合計表示合計計算
        intKoKei = 0
        ' The last gdvTotal row follows the same rule on the period totals: the first row minus
        ' the rest.
        For lngRow = 0 To gdvTotal.Rows.Count - 2
            If Not gdvTotal.Rows(lngRow).Cells(0).Value Is Nothing Then
                If IsNumeric(Me.mfstrCutComma(gdvTotal.Rows(lngRow).Cells(0).Value)) Then
                    If lngRow = 0 Then
                        intKoKei = CType(Me.mfstrCutComma(gdvTotal.Rows(lngRow).Cells(0).Value), Integer)
                    Else
                        intKoKei = intKoKei - CType(Me.mfstrCutComma(gdvTotal.Rows(lngRow).Cells(0).Value), Integer)
                    End If
                End If
            End If
        Next
        gdvTotal.Rows(gdvTotal.Rows.Count - 1).Cells(0).Value = Format(intKoKei, "#,##0")

    End Sub

    ''' <summary>
    ''' Strips thousands separators so that a value shown as 1,234 parses as a number. It calls
    ''' ToString, so every caller checks for Nothing first.
    ''' </summary>
    Private Function mfstrCutComma(ByVal pstrIn As Object) As String
        Return Replace(pstrIn.ToString, ",", "")
    End Function

    Private Sub gdv_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEnter
        ' Opens the editor as soon as a cell is entered, passing False so the existing text is not
        ' selected.
        gdv.BeginEdit(False)
    End Sub

    Private Sub gdv_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.EnabledChanged
        ' Clears the highlight whenever the grid is enabled or disabled, so no cell appears
        ' selected while it is off or just loaded.
        gdv.ClearSelection()
    End Sub

    Private Sub gdv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEndEdit

        Dim strTmp As String

        If Not gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
            ' Strips commas and re-formats numeric input with separators, so 1234 shows as 1,234.
            ' Non-numeric text stays as typed.
            strTmp = Me.mfstrCutComma(gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            If IsNumeric(strTmp) Then
                gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(Val(strTmp), "#,##0")

            End If
        End If
        ' A cleared or non-numeric cell changes the totals too: msubCalcTotal skips it.
        '期合計、翌期首～期末累計計算
        Call msubCalcTotal(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub gdv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.LostFocus
        gdv.ClearSelection()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub rdoTateYoko_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoYoko.CheckedChanged, rdoTate.CheckedChanged
        ' Both radio buttons share this handler, which sets the grid's EnterEQTab to whether
        ' rdoYoko is checked.
        gdv.EnterEQTab = rdoYoko.Checked
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim dvYosan As DataView
        Dim lngDelRow As Integer
        Dim lngRow As Integer
        Dim lngCol As Integer
        Dim strTmp As String
        Dim oDRow As DataRow


        dvYosan = mobj予算データ.GetNendoView(txtYY.Text, cboBumon.SelectedValue.ToString)
        If dvYosan.Count <> 0 Then
            ' Removes every stored row for this year and department. It walks backwards so that
            ' each deletion does not shift indexes still to be visited, and the grid contents then
            ' take their place.
            For lngDelRow = dvYosan.Count - 1 To 0 Step -1
                dvYosan.Delete(lngDelRow)
            Next
        End If
        ' Covers every row, including the read-only last row, so its computed value is saved under
        ' the last 科目マスタ code. Only numeric cells produce a row, and they are stored with commas
        ' stripped.
        For lngRow = 0 To gdv.Rows.Count - 1
            For lngCol = 1 To gdv.Columns.Count - 1
                If Not gdv.Rows(lngRow).Cells(lngCol).Value Is Nothing Then
                    strTmp = Me.mfstrCutComma(gdv.Rows(lngRow).Cells(lngCol).Value)
                    If IsNumeric(strTmp) Then
                        oDRow = mobj予算データ.New予算データRow
                        oDRow.Item("年度") = txtYY.Text
                        ' Column lngCol maps to marrYYMM(lngCol - 1), the same mapping
                        ' msubDispData uses when loading.
                        oDRow.Item("年月") = marrYYMM(lngCol - 1).ToString
                        oDRow.Item("部門コード") = cboBumon.SelectedValue.ToString
                        oDRow.Item("科目コード") = mobj科目マスタ.Rows(lngRow).Item("コード")
                        oDRow.Item("金額") = strTmp
                    End If
                End If
            Next
        Next
        mobj予算データ.WriteXml()
        MessageBox.Show("登録しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Selecting the blank department clears the grid and disables the buttons through
        ' cboBumon_SelectedIndexChanged.
        cboBumon.SelectedIndex = 0

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim dvYosan As DataView
        Dim lngDelRow As Integer

        ' Button2 makes No the default, and any answer other than Yes leaves the data untouched.
        If MessageBox.Show("削除してよろしいですか", "確認", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        dvYosan = mobj予算データ.GetNendoView(txtYY.Text, cboBumon.SelectedValue.ToString)
        If dvYosan.Count <> 0 Then
            For lngDelRow = dvYosan.Count - 1 To 0 Step -1
                dvYosan.Delete(lngDelRow)
            Next
        End If
        ' Writes the deletion alone, since unlike btnUpdate_Click no rows are added back from the
        ' grid.
        mobj予算データ.WriteXml()
        MessageBox.Show("削除しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        cboBumon.SelectedIndex = 0

    End Sub
End Class
