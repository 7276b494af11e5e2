''' <summary>
''' Monthly entry screen for amounts laid out as a grid, with one row per record of 科目マスタ and one
''' column per record of 部門マスタ, plus a company-wide total column. The user types a year and a month,
''' and when the month box loses focus with a valid date, the stored records for that month from
''' 実績データ fill the grid. Editing a cell reformats it and recomputes that row's total and the bottom
''' row. Update replaces every record of the month with the grid's numeric cells, Delete removes
''' them, and both save to XML. Changing year or month blanks and locks the grid until the month is
''' confirmed again.
''' </summary>
Public Class frmEntryData

    ''' <summary>
    ''' Grid rows and columns follow the row order of the two master tables, so a row's position in
    ''' their Rows turns a code into a grid index when displaying and saving.
    ''' </summary>
    Private mobj部門マスタ As New cls部門マスタ
    Private mobj科目マスタ As New cls科目マスタ
    Private mobj実績データ As New cls実績データ

    Private Sub frmEntryData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '画面の初期化
        Call msubDispInit()

        rdoTate.Checked = True

        ' The grid stays locked until a valid year and month are confirmed in txtMM_LostFocus.
        gdv.Enabled = False

        Application.DoEvents()

        txtYY.Focus()

    End Sub

    Private Sub msubDispInit()

        '部門マスタ取得
        Dim dtb部門マスタ As DataTable = mobj部門マスタ.ReadXml

        '科目マスタ取得
        Dim dtb科目マスタ As DataTable = mobj科目マスタ.ReadXml

        gdv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

        ' Column 0 holds the subject name, department i sits at column i + 1, and the total column
        ' lands at index department count + 1, which is always the last column.
        gdv.Columns.Add("", "")
        With gdv.Columns(0)
            .Width = 80
            .ReadOnly = True
        End With

        For i As Integer = 0 To dtb部門マスタ.Rows.Count - 1
            Dim strMeisho As String = dtb部門マスタ.Rows(i).Item("部門名称").ToString
            gdv.Columns.Add(strMeisho, strMeisho)
            gdv.Columns(i + 1).Width = 100
        Next

        gdv.Columns.Add("全社計", "全社計")
        With gdv.Columns(dtb部門マスタ.Rows.Count + 1)
            .Width = 100
            .ReadOnly = True
        End With

        For Each c As DataGridViewColumn In gdv.Columns
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        For i As Integer = 0 To dtb科目マスタ.Rows.Count - 1

            Dim r As New DataGridViewRow

            With r

                .CreateCells(gdv)

                With .Cells(0)
                    .Value = dtb科目マスタ.Rows(i).Item("科目名称").ToString
                    .Style.BackColor = Me.BackColor
                End With

                With .Cells(.Cells.Count - 1)
                    .Style.BackColor = Color.PaleTurquoise
                End With

                For j As Integer = 1 To .Cells.Count - 1
                    .Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleRight

                    ' The last subject row is read-only and shaded because msubCalcTotal writes
                    ' its values and the user does not type into it.
                    If i = dtb科目マスタ.Rows.Count - 1 Then
                        .Cells(j).ReadOnly = True
                        .Cells(j).Style.BackColor = Color.PaleTurquoise
                    End If
                Next

            End With

            gdv.Rows.Add(r)

        Next

    End Sub

    Private Sub gdv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEndEdit

        ' Non-numeric input is left as typed. Totals are recomputed either way, and msubCalcTotal
        ' skips a cleared or non-numeric cell.
        If Not gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
            ' Commas are stripped before the numeric test and then put back, so typing "1234,5"
            ' gives "12345" and then "12,345".
            Dim str変換後 As String = mfstrCutComma(gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            If IsNumeric(str変換後) Then
                gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _
                    Format(Val(str変換後), "#,##0")
            End If
        End If

        '計算
        Call msubCalcTotal(e.RowIndex, e.ColumnIndex)

    End Sub

    ''' <summary>
    ''' Fills the edited row's total cell, then fills the bottom row for the edited column and for
    ''' the total column. Cells that are Nothing or non-numeric count as nothing.
    ''' </summary>
    Private Sub msubCalcTotal(ByVal pintRow As Integer, ByVal pintCol As Integer)

        Dim arrint列 As Integer()
        Dim intSum As Integer = 0

        ' The upper bound stops before the last column, so the total never adds itself in.
        For i As Integer = 1 To gdv.Columns.Count - 1 - 1
            If Not gdv.Rows(pintRow).Cells(i).Value Is Nothing Then
                If IsNumeric(mfstrCutComma(gdv.Rows(pintRow).Cells(i).Value)) Then
                    intSum = intSum + CInt(mfstrCutComma(gdv.Rows(pintRow).Cells(i).Value))
                End If
            End If
        Next

        ' The row total is written before the column pass so that the pass over the total column
        ' reads the new value.
        gdv.Rows(pintRow).Cells(gdv.Columns.Count - 1).Value = _
            Format(intSum, "#,##0")

        arrint列 = {pintCol, gdv.Columns.Count - 1}

        For i As Integer = 0 To 1
            Dim intSumC As Integer = 0
            Dim intColIndex As Integer = arrint列(i)
            ' The bottom row is left out of the scan. The first row's value is taken as the start
            ' and each later row is subtracted from it: with 1,000, 300 and 200 the bottom row
            ' shows 500.
            For j As Integer = 0 To gdv.Rows.Count - 1 - 1
                If Not gdv.Rows(j).Cells(intColIndex).Value Is Nothing Then
                    If IsNumeric(mfstrCutComma(gdv.Rows(j).Cells(intColIndex).Value)) Then
                        If j = 0 Then
                            intSumC = CInt(mfstrCutComma(gdv.Rows(j).Cells(intColIndex).Value))
                        Else
                            intSumC = intSumC - CInt(mfstrCutComma(gdv.Rows(j).Cells(intColIndex).Value))
                        End If
                    End If
                End If
            Next
            gdv.Rows(gdv.Rows.Count - 1).Cells(intColIndex).Value = _
                Format(intSumC, "#,##0")
        Next

    End Sub

    ''' <summary>
    ''' Callers check for Nothing first, because ToString is called on the value directly.
    ''' </summary>
    Private Function mfstrCutComma(ByVal pstrIn As Object) As String
        '「,」を削除した文字列にして戻す
        mfstrCutComma = Replace(pstrIn.ToString, ",", "")
    End Function

    Private Sub gdv_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEnter

        ' Entering a cell opens its editor at once, with False leaving the existing text
        ' unselected.
        gdv.BeginEdit(False)

    End Sub

    Private Sub gdv_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.EnabledChanged

        gdv.ClearSelection()

    End Sub

    Private Sub gdv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.LostFocus

        gdv.ClearSelection()

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub rdoTateYoko_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoYoko.CheckedChanged, rdoTate.CheckedChanged

        ' Updated for both radio buttons, so EnterEQTab always mirrors rdoYoko. Checking rdoTate
        ' at load therefore sets it to False.
        gdv.EnterEQTab = rdoYoko.Checked

    End Sub

    Private Sub txtYY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYY.KeyPress

        ' Codes from 32 up are printable characters, and any that are not digits are dropped.
        ' Control keys such as Backspace pass through.
        If Asc(e.KeyChar) >= 32 Then
            If e.KeyChar < "0" Or e.KeyChar > "9" Then
                e.Handled = True
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            ' Enter is swallowed and moves focus between the two boxes. Leaving txtMM this way
            ' runs its LostFocus, which loads the month.
            txtMM.Focus()
        End If

    End Sub

    Private Sub txtYY_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYY.LostFocus
        ' Short years are taken as 2000-based, so "24" becomes "2024".
        If IsNumeric(txtYY.Text) And Val(txtYY.Text) < 2000 Then
            txtYY.Text = Format(Val(txtYY.Text) + 2000, "0000")
        End If
    End Sub

    Private Sub txtMM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMM.KeyPress
        If Asc(e.KeyChar) >= 32 Then
            If e.KeyChar < "0" Or e.KeyChar > "9" Then
                e.Handled = True
            End If
        ElseIf e.KeyChar = vbCr Then
            e.Handled = True
            txtYY.Focus()
        End If
    End Sub

    Private Sub txtMM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMM.LostFocus
        If IsNumeric(txtMM.Text) Then
            ' Pads "3" to "03". This runs before the load, so the clearing done by TextChanged
            ' happens first and does not wipe the loaded values.
            txtMM.Text = Format(Val(txtMM.Text), "00")
        End If
        ' The month must form a real date with the year, so "2024/13/01" fails and the grid stays
        ' locked.
        If IsDate(txtYY.Text & "/" & txtMM.Text & "/01") Then

            '画面に表示
            Call msubDispData()

            gdv.CurrentCell = gdv.Rows(0).Cells(1)

            gdv.Enabled = True

            gdv.Focus()

            gdv.CurrentCell = gdv.Rows(0).Cells(1)

            btnDelete.Enabled = True
            btnUpdate.Enabled = True
        End If
    End Sub

    Private Sub msubDispData()

        ' List position equals master row position, which gives grid row i for a subject and grid
        ' column i + 1 for a department.
        Dim arr部門 As ArrayList = mfobjDataRowsToArrayList(mobj部門マスタ.Rows, "コード")
        Dim arr科目 As ArrayList = mfobjDataRowsToArrayList(mobj科目マスタ.Rows, "コード")

        Dim dvw実績 As DataView = mobj実績データ.GetNengetsuView(txtYY.Text, txtMM.Text, "")

        If dvw実績.Count <> 0 Then

            For i As Integer = 0 To dvw実績.Count - 1

                Dim intRow As Integer = arr科目.IndexOf(dvw実績(i)("科目コード").ToString)

                If intRow <> -1 Then

                    Dim intCol As Integer = -1

                    ' Department code "999" stands for the total column. Records whose subject or
                    ' department code is not found in a master table are skipped.
                    If dvw実績(i)("部門コード").ToString <> "999" Then
                        intCol = arr部門.IndexOf(dvw実績(i)("部門コード").ToString)
                        If intCol <> -1 Then intCol = intCol + 1
                    Else
                        intCol = gdv.Columns.Count - 1
                    End If

                    If intCol <> -1 Then
                        gdv.Rows(intRow).Cells(intCol).Value = Format(CInt(dvw実績(i)("金額")), "#,##0")
                    End If

                End If

            Next

        End If

    End Sub

    Private Function mfobjDataRowsToArrayList _
        (ByVal pRows As DataRowCollection, _
         ByVal pstrItemName As String) As ArrayList
        Dim arrl As New ArrayList
        For i As Integer = 0 To pRows.Count - 1
            arrl.Add(pRows(i).Item(pstrItemName))
        Next
        Return arrl
    End Function

    Private Sub txtYYMM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMM.TextChanged, txtYY.TextChanged

        ' Any edit to year or month locks the grid and the buttons and blanks every value cell,
        ' leaving the subject names in column 0.
        gdv.Enabled = False

        btnDelete.Enabled = False
        btnUpdate.Enabled = False

        '画面の初期化
        For i As Integer = 0 To gdv.Rows.Count - 1
            For j As Integer = 1 To gdv.Columns.Count - 1
                gdv.Rows(i).Cells(j).Value = ""
            Next
        Next

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim dvw実績 As DataView = mobj実績データ.GetNengetsuView(txtYY.Text, txtMM.Text, "")

        If dvw実績.Count <> 0 Then
            ' Records are deleted from the end of the view backwards, so the indexes still to be
            ' visited do not shift.
            For i As Integer = dvw実績.Count - 1 To 0 Step -1
                dvw実績.Delete(i)
            Next
        End If

        ' Every numeric cell is stored, including the bottom row and the total column. Blank or
        ' non-numeric cells produce no record.
        For i As Integer = 0 To gdv.Rows.Count - 1
            For j As Integer = 1 To gdv.Columns.Count - 1
                If Not gdv.Rows(i).Cells(j).Value Is Nothing Then
                    Dim strC As String = mfstrCutComma(gdv.Rows(i).Cells(j).Value)
                    If IsNumeric(strC) Then
                        Dim r As DataRow = mobj実績データ.New実績データRow
                        r.Item("年月") = txtYY.Text & "/" & txtMM.Text
                        ' The last column is saved under department "999", matching how
                        ' msubDispData puts it back.
                        If j <> gdv.Columns.Count - 1 Then
                            r.Item("部門コード") = mobj部門マスタ.Rows(j - 1).Item("コード")
                        Else
                            r.Item("部門コード") = "999"
                        End If
                        r.Item("科目コード") = mobj科目マスタ.Rows(i).Item("コード")
                        ' The amount is saved without commas, for example "12345".
                        r.Item("金額") = strC
                    End If
                End If
            Next
        Next

        '保存
        mobj実績データ.WriteXml()

        MessageBox.Show("登録しました。", "確認", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        ' The default button is the second one, so pressing Enter at the prompt does not delete.
        If MessageBox.Show("削除してよろしいですか", "確認", _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                           MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub

        Dim dvw実績 As DataView = mobj実績データ.GetNengetsuView(txtYY.Text, txtMM.Text, "")

        If dvw実績.Count <> 0 Then
            For i As Integer = dvw実績.Count - 1 To 0 Step -1
                dvw実績.Delete(i)
            Next
        End If

        '保存
        mobj実績データ.WriteXml()

        ' Blanking year and month fires TextChanged, which empties and locks the grid and disables
        ' both buttons.
        txtYY.Text = ""
        txtMM.Text = ""

        MessageBox.Show("削除しました。", "確認", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

End Class
