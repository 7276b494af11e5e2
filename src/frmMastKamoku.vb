''' <summary>
''' Edits the account-code master in a grid of twelve rows: code 00 (sales) is pinned to the first
''' row, code 99 (profit) to the last, and other codes fill the rows between. msubDispData builds
''' the columns and rows and loads the stored master. Cell events pad codes, pick display colors and
''' delete rows. mfblnCheckData validates the whole grid, and msubSaveData writes every coded row
''' back. Both 登録 and a confirmed delete run the check before saving, and the check refuses to drop
''' any stored code still used by actual or budget figures. Closing without 登録 drops unsaved edits,
''' but a confirmed delete has already been saved.
''' </summary>
Public Class frmMastKamoku

    ' 変数宣言
    Const CM_colコード As Integer = 0
    ''' <summary>
    ''' These indices must match the order in which msubDispData adds the columns.
    ''' </summary>
    Const CM_col科目名 As Integer = 1
    Const CM_col表示色 As Integer = 2
    Const CM_col削除 As Integer = 3

    ''' <summary>
    ''' Both objects are used only to refuse deleting or changing a code that still appears in actual
    ''' or budget figures.
    ''' </summary>
    Private mobj実績データ As New cls実績データ
    Private mobj予算データ As New cls予算データ

    '------------------------------------------------------
    ' 初期処理
    '------------------------------------------------------
    Private Sub frmMastKamoku_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' データ表示
        msubDispData()
        ' フォーカス設定
        gdv.CurrentCell = gdv.Rows(1).Cells(CM_colコード)
    End Sub

    '------------------------------------------------------
    ' データ表示
    '------------------------------------------------------
    Private Sub msubDispData()
        ' データグリッドの設定
        Dim clmData As DataGridViewColumn
        gdv.Columns.Add("コード", "コード")
        gdv.Columns.Add("科目名", "科目名")
        Dim obj色設定 As New DataGridViewButtonColumn
        gdv.Columns.Add(obj色設定)
        gdv.Columns(CM_col表示色).HeaderText = "色設定"
        Dim obj削除 As New DataGridViewButtonColumn
        gdv.Columns.Add(obj削除)
        gdv.Columns(CM_col削除).HeaderText = "削除"
        ' Sorting is turned off because row position carries meaning: row 0 is sales and the last
        ' row is profit, and a sort would move them.
        For Each clmData In gdv.Columns
            clmData.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' データグリッドへ行追加
        Dim i As Integer
        ' Twelve blank rows, indices 0 to 11, are created before any data is read. This makes sure
        ' row 0 and the last row exist for the fixed codes, and that every cell holds an empty
        ' string rather than Nothing.
        For i = 0 To 11
            Dim row設定 As New DataGridViewRow
            row設定.CreateCells(gdv)
            With row設定
                .Cells(CM_colコード).Value = ""
                .Cells(CM_col科目名).Value = ""
                ' The name cell's back color doubles as the stored display color, so blank rows
                ' start white.
                .Cells(CM_col科目名).Style.BackColor = Color.White
            End With
            gdv.Rows.Add(row設定)
        Next

        ' データを読込
        Dim dtb科目マスタ As DataTable = New cls科目マスタ().ReadXml()

        ' 表示
        Dim 行数 As Integer = 0
        For i = 0 To dtb科目マスタ.Rows.Count - 1
            ' 行位置
            Dim 行 As Integer
            ' Each stored code gets its row here. Code 00 goes to row 0 and 99 to the last row,
            ' while every other code takes the next row from 1 in the table's order. For example,
            ' a table holding 00, 10, 20, 99 puts 10 in row 1, 20 in row 2 and 99 in row 11.
            Select Case dtb科目マスタ.Rows(i).Item("コード").ToString()
                Case "00"
                    ' 売上高　１行目決め打ち
                    行 = 0
                Case "99"
                    ' 利益　末行決め打ち
                    行 = gdv.Rows.Count - 1
                Case Else
                    ' その他
                    行数 = 行数 + 1
                    行 = 行数
            End Select
            ' データグリッドへ行追加
            With gdv.Rows(行)
                .Cells(CM_colコード).Value = dtb科目マスタ.Rows(i).Item("コード").ToString()
                .Cells(CM_col科目名).Value = dtb科目マスタ.Rows(i).Item("科目名称").ToString()
                ' 表示色
                If IsDBNull(dtb科目マスタ.Rows(i).Item("表示色")) = False Then
                    ' The color is stored as the ARGB integer text that msubSaveData writes, and a
                    ' missing value falls back to white. For example, white is stored as -1, and
                    ' FromArgb(-1) gives white again.
                    .Cells(CM_col科目名).Style.BackColor = System.Drawing.Color.FromArgb(CInt(dtb科目マスタ.Rows(i).Item("表示色")))
                Else
                    .Cells(CM_col科目名).Style.BackColor = System.Drawing.Color.White
                End If
                '売上高、利益は変更不可
                If dtb科目マスタ.Rows(i).Item("コード").ToString = "00" Or _
                    dtb科目マスタ.Rows(i).Item("コード").ToString = "99" Then
                    ' Only the code and name cells are locked; the color and delete buttons stay
                    ' clickable, and gdv_CellClick refuses to delete these two codes separately.
                    .Cells(CM_colコード).ReadOnly = True
                    .Cells(CM_col科目名).ReadOnly = True
                End If
            End With
        Next
        ' Mono begins an edit on cell (0,0) while the blank rows are added: the edit then shows the
        ' values just written, instead of committing its empty text when the current cell moves.
        gdv.RefreshEdit()
        ' 行ヘッダーの幅設定
        gdv.RowHeadersWidth = 25
        ' 列幅設定
        gdv.Columns(CM_colコード).Width = 60
        gdv.Columns(CM_col表示色).Width = 48
        gdv.Columns(CM_col削除).Width = 48
    End Sub

    '------------------------------------------------------
    ' グリッド セルクリック
    '------------------------------------------------------
    Private Sub gdv_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellClick
        ' 列ヘッダーのクリックは対象外
        If e.RowIndex < 0 Then
            ' Header clicks report row -1, which would fail as a row index below.
            Exit Sub
        End If
        ' The chosen color is kept only as the name cell's back color and reaches the stored
        ' master when msubSaveData next runs.
        If e.ColumnIndex = CM_col表示色 Then
            ' 表示色選択
            Dim dlg色設定 As New ColorDialog
            dlg色設定.AllowFullOpen = True
            dlg色設定.ShowHelp = False
            dlg色設定.Color = gdv.Rows(e.RowIndex).Cells(CM_col科目名).Style.BackColor
            If dlg色設定.ShowDialog = Windows.Forms.DialogResult.OK Then
                gdv.Rows(e.RowIndex).Cells(CM_col科目名).Style.BackColor = dlg色設定.Color
            End If
        End If
        If e.ColumnIndex = CM_col削除 Then
            ' 使用状況チェック
            Dim 行 As Integer = e.RowIndex
            Dim コード As String = ""
            Dim 科目名 As String = ""
            ' A Nothing cell value is read as an empty string, so the checks below compare strings
            ' only.
            If gdv.Rows(行).Cells(CM_colコード).Value Is Nothing = False Then
                コード = gdv.Rows(行).Cells(CM_colコード).Value.ToString()
            End If
            If gdv.Rows(行).Cells(CM_col科目名).Value Is Nothing = False Then
                科目名 = gdv.Rows(行).Cells(CM_col科目名).Value.ToString()
            End If
            Select Case コード
                Case "00"
                    MessageBox.Show("売上高は削除できません。", "削除不可", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Case "99"
                    MessageBox.Show("利益は削除できません。", "削除不可", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Case Else
                    ' A fully blank row has nothing to delete, so the click is ignored. A row with
                    ' only a name skips the usage lookup and goes straight to confirmation.
                    If コード <> "" Or 科目名 <> "" Then
                        If コード <> "" Then
                            Dim データ As String = ""
                            ' 実績データ
                            Dim ary使用年月 As ArrayList = mobj実績データ.GetShiyouNengetsu("", コード)
                            ' Each lookup returns the year-month entries in which the code is
                            ' used. Only the first entry is shown, split on "/" into year and
                            ' month, and " 他" marks that there are more.
                            If ary使用年月.Count > 0 Then
                                Dim 年月 As String() = Split(ary使用年月(0).ToString, "/")
                                データ = データ & "実績データ " & 年月(0) & "年" & 年月(1) & "月"
                                If ary使用年月.Count > 1 Then
                                    データ = データ & " 他"
                                End If
                                データ = データ & Environment.NewLine
                            End If
                            '予算データ 
                            ary使用年月 = mobj予算データ.GetShiyouNengetsu("", コード)
                            If ary使用年月.Count > 0 Then
                                Dim 年月 As String() = Split(ary使用年月(0).ToString, "/")
                                データ = データ & "予算データ " & 年月(0) & "年" & 年月(1) & "月"
                                If ary使用年月.Count > 1 Then
                                    データ = データ & " 他"
                                End If
                                データ = データ & Environment.NewLine
                            End If
                            ' Any usage found in either data set blocks the delete before the
                            ' confirmation is shown.
                            If データ <> "" Then
                                MessageBox.Show(コード & ":" & 科目名 & " は" & Environment.NewLine & _
                                                データ & "で　使用されています。削除できません。", _
                                                "削除不可", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        End If
                        ' メッセージボックス表示
                        If MessageBox.Show("削除してよろしいですか", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            ' 行クリア
                            gdv.Rows(行).Cells(CM_colコード).Value = ""
                            gdv.Rows(行).Cells(CM_col科目名).Value = ""
                            ' The row is cleared on screen first. If the following check then
                            ' fails on another row, the cleared row stays cleared but the stored
                            ' master keeps the old entry until a save succeeds.
                            gdv.Rows(行).Cells(CM_col科目名).Style.BackColor = Color.White
                            ' データの保存: the other rows must pass the same checks as 登録
                            If mfblnCheckData() Then msubSaveData()
                        End If
                    End If
            End Select
        End If
    End Sub

    '------------------------------------------------------
    ' グリッド CELLEndEdit
    '------------------------------------------------------
    Private Sub gdv_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEndEdit
        ' Both cells are read even when another column ended its edit, but only a code edit acts
        ' on them.
        Dim コード As String = gdv.Rows(e.RowIndex).Cells(CM_colコード).EditedFormattedValue.ToString()
        Dim 科目名 As String = gdv.Rows(e.RowIndex).Cells(CM_col科目名).EditedFormattedValue.ToString()
        Select Case e.ColumnIndex
            Case CM_colコード
                ' A numeric code is rewritten as two digits through Val and Format: 5 becomes 05
                ' and 7.0 becomes 07, while 123 stays 123 and is later rejected by mfblnCheckData.
                ' Non-numeric text is left as typed.
                If IsNumeric(コード) Then
                    gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(Val(コード), "00")
                End If
                ' Emptying the code also empties the name, since a row without a code is neither
                ' checked nor saved.
                If コード = "" Then
                    gdv.Rows(e.RowIndex).Cells(CM_col科目名).Value = ""
                End If
        End Select
    End Sub

    '------------------------------------------------------
    ' グリッド セルフォーカス
    '------------------------------------------------------
    Private Sub gdv_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEnter
        ' Editing starts as soon as a cell is entered, so typing goes straight into it. The code
        ' column turns the IME off for digits, while the other columns start in Hiragana input for
        ' names.
        If e.ColumnIndex = CM_colコード Then
            ' コード
            gdv.ImeMode = ImeMode.Disable
            gdv.BeginEdit(False)
        Else
            gdv.ImeMode = ImeMode.Hiragana
            gdv.BeginEdit(False)
        End If
    End Sub

    '------------------------------------------------------
    ' グリッド フォーカス外れる 
    '------------------------------------------------------
    Private Sub gdv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.LostFocus
        ' Clears the highlight so no cell stays shown as selected once focus moves to a button or
        ' another control.
        gdv.ClearSelection()
    End Sub

    '------------------------------------------------------
    ' 登録ボタンクリック 
    '------------------------------------------------------
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' 入力データチェック
        If mfblnCheckData() = False Then
            ' The check has already shown its message and moved the current cell to the offending
            ' entry.
            Exit Sub
        End If

        ' データ保存
        msubSaveData()

        ' OKメッセージ表示
        MessageBox.Show("登録しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' The form closes only after a successful check and save; on a failed check it stays open
        ' for correction.
        Me.Close()

    End Sub

    '------------------------------------------------------
    ' チェック 
    '------------------------------------------------------
    Private Function mfblnCheckData() As Boolean
        ' データグリッド
        Dim i As Integer
        Dim j As Integer
        Dim コード As String
        Dim 科目名 As String
        ' First pass: rows are checked top to bottom, and the first problem returns at once, so
        ' only one message appears per attempt.
        For i = 0 To gdv.Rows.Count - 1
            コード = ""
            科目名 = ""
            If gdv.Rows(i).Cells(CM_colコード).Value Is Nothing = False Then
                コード = gdv.Rows(i).Cells(CM_colコード).Value.ToString()
            End If
            If gdv.Rows(i).Cells(CM_col科目名).Value Is Nothing = False Then
                科目名 = gdv.Rows(i).Cells(CM_col科目名).Value.ToString()
            End If
            ' A coded row must have exactly two characters that IsNumeric accepts, a non-empty
            ' name of at most eight characters, and a code not used in any row above it. Rows
            ' without a code have their name cleared instead.
            If コード <> "" Then
                ' コード入力されている場合
                '-----------------------------------------
                If コード.Length <> 2 Or IsNumeric(コード) = False Then
                    ' コード形式チェック
                    MessageBox.Show("コードは２桁の数字を入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    gdv.CurrentCell = gdv.Rows(i).Cells(CM_colコード)
                    Return False
                End If
                '-----------------------------------------
                If 科目名 = "" Then
                    ' コード入力されている場合、科目名入力必須チェック
                    MessageBox.Show("科目名は必ず入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    gdv.CurrentCell = gdv.Rows(i).Cells(CM_col科目名)
                    Return False
                End If
                '-----------------------------------------
                If 科目名.Length > 8 Then
                    ' 科目名の長さチェック
                    MessageBox.Show("科目名は８文字以内で入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Length counts characters, so eight full-width characters pass.
                    gdv.CurrentCell = gdv.Rows(i).Cells(CM_col科目名)
                    Return False
                End If
                '-----------------------------------------
                If i > 0 And コード <> "" Then
                    ' Each code is compared only with the rows above it, so a duplicate is
                    ' reported on its lower occurrence.
                    For j = 0 To i - 1
                        ' コード入力されている場合、同じコードがあるかチェック
                        If gdv.Rows(j).Cells(CM_colコード).Value Is Nothing = False Then
                            Dim コード比較 As String = gdv.Rows(j).Cells(CM_colコード).Value.ToString()
                            If コード = コード比較 Then
                                MessageBox.Show("コードが重複しています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                gdv.CurrentCell = gdv.Rows(i).Cells(CM_colコード)
                                Return False
                            End If
                        End If
                    Next
                End If
                '-----------------------------------------
            Else
                ' 科目名をクリア
                gdv.Rows(i).Cells(CM_col科目名).Value = ""
            End If
        Next
        ' A code that actual or budget figures use must stay in the grid, so changing or clearing
        ' it is refused like deleting it.
        For Each row科目 As DataRow In New cls科目マスタ().ReadXml().Rows
            コード = row科目.Item("コード").ToString()
            Dim bln残存 As Boolean = False
            For i = 0 To gdv.Rows.Count - 1
                ' Convert.ToString turns a Nothing cell into an empty string, so blank rows never
                ' match a stored code.
                If コード = Convert.ToString(gdv.Rows(i).Cells(CM_colコード).Value) Then bln残存 = True
            Next
            If Not bln残存 And (mobj実績データ.GetShiyouNengetsu("", コード).Count > 0 Or mobj予算データ.GetShiyouNengetsu("", コード).Count > 0) Then
                MessageBox.Show(コード & ":" & row科目.Item("科目名称").ToString() & " は使用されています。コードの変更・削除はできません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Next
        ' Reaching here means every row passed and no used code was removed.
        Return True
    End Function

    '------------------------------------------------------
    ' データ保存 
    '------------------------------------------------------
    Private Sub msubSaveData()
        ' レコード置き換え
        Dim dtb科目マスタ As New cls科目マスタ
        ' Every row with a code is written through New科目マスタRow with its name and its name cell's
        ' back color as ARGB text, then WriteXml stores the set. Rows without a code are left out.
        With dtb科目マスタ
            Dim i As Integer
            Dim コード As String
            Dim 表示色 As String
            Dim 科目名称 As String
            For i = 0 To gdv.Rows.Count - 1
                コード = ""
                表示色 = ""
                科目名称 = ""
                If gdv.Rows(i).Cells(CM_colコード).Value Is Nothing = False Then
                    コード = gdv.Rows(i).Cells(CM_colコード).Value.ToString()
                End If
                If gdv.Rows(i).Cells(CM_col科目名).Value Is Nothing = False Then
                    科目名称 = gdv.Rows(i).Cells(CM_col科目名).Value.ToString()
                End If
                表示色 = gdv.Rows(i).Cells(CM_col科目名).Style.BackColor.ToArgb.ToString()
                If コード <> "" Then
                    ' 登録
                    With .New科目マスタRow
                        .Item("コード") = コード
                        .Item("科目名称") = 科目名称
                        .Item("表示色") = 表示色
                    End With
                End If
            Next
            ' データ保存
            .WriteXml()
        End With
    End Sub

    '------------------------------------------------------
    ' 閉じるボタンクリック 
    '------------------------------------------------------
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closes without saving, so grid changes not yet written by 登録 or a delete are dropped.
        Me.Close()
    End Sub

End Class
