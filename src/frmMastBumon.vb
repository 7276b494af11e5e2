''' <summary>
''' Edits the department master as a fixed grid of twenty rows, loaded from cls部門マスタ.ReadXml, with a
''' code column, a name column and a delete-button column. Cell events pad numeric codes to two
''' digits, switch the IME per column and start editing as soon as a cell is entered. The delete
''' button refuses codes that actual or budget data use, checked through GetShiyouNengetsu, before
''' it removes a row. Both the delete path and the 登録 button run mfblnCheckData and then
''' msubSaveData, and 登録 then closes the form.
''' </summary>
Public Class frmMastBumon

    ''' <summary>
    ''' These indexes follow the order in which msubDispData adds the columns (code, name, then the
    ''' button), so reordering the columns means changing these values too.
    ''' </summary>
    Private Const CM_colコード As Integer = 0
    Private Const CM_col部門名 As Integer = 1
    Private Const CM_col削除 As Integer = 2

    ''' <summary>
    ''' Created once per form and reused for every delete check and the check on 登録.
    ''' </summary>
    Private mobj実績データ As New cls実績データ
    Private mobj予算データ As New cls予算データ

    Private Sub frmMastBumon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '**********************************************************************************
        '   処理概要：画面初期表示処理
        '   　　引数：なし
        '   戻り値　：なし
        '**********************************************************************************

        Call msubDispData()

    End Sub

    ''' <summary>
    ''' Always builds exactly twenty rows, whatever the XML holds: with 3 saved records, rows 0–2
    ''' are filled and rows 3–19 get empty strings, and any records past the twentieth are not
    ''' shown.
    ''' </summary>
    Private Sub msubDispData()
        '**********************************************************************************
        '   処理概要：入力画面項目をクリア/初期化する
        '   　　引数：なし 
        '   戻り値　：なし
        '**********************************************************************************

        Dim oblsData As cls部門マスタ
        Dim odtbData As DataTable

        oblsData = New cls部門マスタ
        odtbData = oblsData.ReadXml()

        With gdv
            Dim B列 As DataGridViewColumn

            ' Columns.Add(name, header) creates text box columns, and the order of these calls is
            ' what makes the CM_col constants point at the right cells.
            .Columns.Add("コード", "コード")
            .Columns.Add("部門名", "部門名")
            Dim obtn削除 = New DataGridViewButtonColumn
            obtn削除.DefaultCellStyle.BackColor = SystemColors.Control
            .Columns.Add(obtn削除)

            ' The button column is added without a name, so its header is set afterwards by index.
            .Columns(CM_col削除).HeaderText = "削除"
            ' Sorting is turned off on every column, so clicking a header cannot reorder the rows.
            For Each B列 In .Columns
                B列.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim obj行 As DataGridViewRow
            Dim i行Cnt As Integer

            For i行Cnt = 0 To 19
                obj行 = New DataGridViewRow()
                ' CreateCells gives the row one cell per column that gdv has at this moment, so
                ' the columns must be added before this loop.
                obj行.CreateCells(gdv)
                With obj行
                    If i行Cnt <= odtbData.Rows.Count - 1 Then
                        .Cells(CM_colコード).Value = odtbData.Rows(i行Cnt)("コード").ToString
                        .Cells(CM_col部門名).Value = odtbData.Rows(i行Cnt)("部門名称").ToString
                    Else
                        ' Blank rows hold "" rather than Nothing, and the later checks treat the
                        ' two the same way.
                        .Cells(CM_colコード).Value = ""
                        .Cells(CM_col部門名).Value = ""
                    End If
                End With
                .Rows.Add(obj行)
            Next i行Cnt

            .RowHeadersWidth = 25
            .Columns(CM_colコード).Width = 60
            .Columns(CM_col削除).Width = 36
        End With

    End Sub

    ''' <summary>
    ''' Reacts only to the button column. RowIndex -1 is the header row and is ignored.
    ''' </summary>
    Private Sub gdv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellClick
        '**********************************************************************************
        '   処理概要：行の削除します。
        '   　　引数：
        '   戻り値　：なし
        '**********************************************************************************

        If e.ColumnIndex = CM_col削除 AndAlso e.RowIndex >= 0 Then
            Dim i行Index As Integer
            Dim str部門コード As String = ""
            Dim str部門名 As String = ""

            i行Index = e.RowIndex

            If Not (gdv.Rows(i行Index).Cells(CM_colコード).Value Is Nothing) Then
                str部門コード = gdv.Rows(i行Index).Cells(CM_colコード).Value.ToString()
            End If

            If Not (gdv.Rows(i行Index).Cells(CM_col部門名).Value Is Nothing) Then
                str部門名 = gdv.Rows(i行Index).Cells(CM_col部門名).Value.ToString()
            End If

            '対象の行に入力がある場合
            If str部門コード <> "" Or str部門名 <> "" Then
                'どちらかに入力がある場合

                If str部門コード <> "" Then
                    Dim str削除不可 As String = ""

                    Dim oblsArray As New ArrayList

                    'その部門が実績データで使われてるか調べる
                    oblsArray = mobj実績データ.GetShiyouNengetsu(str部門コード, "")
                    If oblsArray.Count > 0 Then
                        Dim stdate実績 As String() = Split(oblsArray.Item(0).ToString(), "/")
                        str削除不可 = str削除不可 & "実績データ " & stdate実績(0) & "年" & stdate実績(1) & "月"
                        If oblsArray.Count > 1 Then
                            str削除不可 = str削除不可 & " 他"
                        End If
                        str削除不可 = str削除不可 & Environment.NewLine
                    End If

                    '部門が予算データで使われてるか調べる
                    oblsArray = mobj予算データ.GetShiyouNengetsu(str部門コード, "")
                    If oblsArray.Count > 0 Then
                        Dim stdate予算 As String() = Split(oblsArray.Item(0).ToString(), "/")
                        str削除不可 = str削除不可 & "予算データ " & stdate予算(0) & "年" & stdate予算(1) & "月"
                        If oblsArray.Count > 1 Then
                            str削除不可 = str削除不可 & " 他"
                        End If
                        str削除不可 = str削除不可 & Environment.NewLine
                    End If

                    ' Both findings are collected first, so one dialog can name both actual and
                    ' budget use.
                    If str削除不可 <> "" Then
                        MessageBox.Show(str部門コード & ":" & str部門名 & " は" & Environment.NewLine & str削除不可 & "で　使用されています。削除できません。", "削除不可", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                End If

                ' The default button is No (Button2), so pressing Enter does not delete.
                If MessageBox.Show("削除してよろしいですか", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) _
                        = Windows.Forms.DialogResult.Yes Then
                    ' The row is removed, and the list is saved once the other rows pass
                    ' mfblnCheckData. The grid then holds one row fewer than twenty.
                    gdv.Rows.RemoveAt(i行Index)
                    ' If the check fails, the row stays removed from the grid but nothing is
                    ' written, and the file changes only on a later successful save.
                    If mfblnCheckData() Then Call msubSaveData()
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' The code cell's edited value is read whatever column ended editing, but it is used only when
    ''' that column is the code column.
    ''' </summary>
    Private Sub gdv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEndEdit
        '**********************************************************************************
        '   処理概要：行の編集終了した後に発生します
        '   　　引数：
        '   戻り値　：なし
        '**********************************************************************************

        Dim str入力値1 As String = gdv.Rows(e.RowIndex).Cells(CM_colコード).EditedFormattedValue.ToString()
        Dim int列Index As Integer = e.ColumnIndex

        Select Case int列Index
            Case CM_colコード
                '列インデックスがコードであれば

                'コードに入力があった場合
                '左側0をあける
                If IsNumeric(str入力値1) Then
                    ' Val then Format "00" gives "5" → "05" and "3.7" → "04". "123" stays three
                    ' digits and is then rejected by the length check in mfblnCheckData.
                    gdv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Format(Val(str入力値1), "00")
                End If

                '左コードが未入力の場合は右部門名もクリア
                If str入力値1 = "" Then
                    gdv.Rows(e.RowIndex).Cells(CM_col部門名).Value = ""
                End If

        End Select

    End Sub

    ''' <summary>
    ''' IME input is disabled for the code column and set to Hiragana elsewhere. BeginEdit(False)
    ''' then opens the editor without selecting its text, so typing goes straight into the cell.
    ''' </summary>
    Private Sub gdv_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gdv.CellEnter
        '**********************************************************************************
        '   処理概要：コードだけIMEオフ、他はIMEオンでBeginEdit()＝IMEオンにする
        '   　　引数：
        '   戻り値　：なし
        '**********************************************************************************

        If e.ColumnIndex = CM_colコード Then
            ' コード列の場合
            gdv.ImeMode = ImeMode.Disable
        Else
            gdv.ImeMode = ImeMode.Hiragana
        End If

        gdv.BeginEdit(False)

    End Sub

    ''' <summary>
    ''' Clears the selection when the grid loses focus, so no highlighted cell remains when focus is
    ''' elsewhere.
    ''' </summary>
    Private Sub gdv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdv.LostFocus
        '**********************************************************************************
        '   処理概要：クリックしたときだけ選択する。初期化時はアクティブセルは選択されている
        '   　　引数：
        '   戻り値　：なし
        '**********************************************************************************

        gdv.ClearSelection()

    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        '**********************************************************************************
        '   処理概要：ボタンクリック時の処理　XMLファイルの更新処理
        '   　　引数：なし
        '   戻り値　：なし
        '**********************************************************************************

        Dim bln入力チェックOK As Boolean

        ' Nothing is saved and the form stays open while any row fails the check. The failing cell
        ' has already been made current.
        bln入力チェックOK = mfblnCheckData()

        If bln入力チェックOK = False Then
            Exit Sub
        End If

        Call msubSaveData()

        MessageBox.Show("登録しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Makes two passes and stops at the first error, showing a message and moving the current cell
    ''' there. The first pass checks each row with a code: the code must be two numeric characters,
    ''' the name is required and at most five characters, and the code must not repeat. Rows without
    ''' a code have their name cleared, even when the method goes on to return True.
    ''' </summary>
    Private Function mfblnCheckData() As Boolean
        '**********************************************************************************
        '   処理概要：入力データのチェック処理
        '   　　引数：なし
        '   戻り値　：True:エラーなし
        '　　　　　False:エラーあり
        '**********************************************************************************

        Dim i行Cnt As Integer

        For i行Cnt = 0 To gdv.Rows.Count - 1
            Dim str部門コード As String = ""
            Dim str部門名 As String = ""

            If Not (gdv.Rows(i行Cnt).Cells(CM_colコード).Value Is Nothing) Then
                str部門コード = gdv.Rows(i行Cnt).Cells(CM_colコード).Value.ToString()
            End If

            If Not (gdv.Rows(i行Cnt).Cells(CM_col部門名).Value Is Nothing) Then
                str部門名 = gdv.Rows(i行Cnt).Cells(CM_col部門名).Value.ToString()
            End If

            If str部門コード <> "" Then
                'コードに入力があった場合

                If str部門コード.Length <> 2 Or Not IsNumeric(str部門コード) Then
                    MessageBox.Show("コードは２桁の数字を入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    gdv.CurrentCell = gdv.Rows(i行Cnt).Cells(CM_colコード)
                    Return False
                End If

                If str部門名 = "" Then
                    MessageBox.Show("部門名は必ず入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    gdv.CurrentCell = gdv.Rows(i行Cnt).Cells(CM_col部門名)
                    Return False
                End If

                If str部門名.Length > 5 Then
                    MessageBox.Show("部門名は５文字以内で入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    gdv.CurrentCell = gdv.Rows(i行Cnt).Cells(CM_col部門名)
                    Return False
                End If

                '重複チェック
                If i行Cnt > 0 And str部門コード <> "" Then
                    Dim i行Cnt2 As Integer
                    For i行Cnt2 = 0 To i行Cnt - 1
                        If Not (gdv.Rows(i行Cnt2).Cells(CM_colコード).Value Is Nothing) Then
                            Dim str部門コード2 As String = ""
                            str部門コード2 = gdv.Rows(i行Cnt2).Cells(CM_colコード).Value.ToString()

                            If str部門コード = str部門コード2 Then
                                MessageBox.Show("コードが重複しています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                gdv.CurrentCell = gdv.Rows(i行Cnt).Cells(CM_colコード)
                                Return False
                            End If
                        End If
                    Next i行Cnt2
                End If
            Else
                'コード列に入力がなかったときに部門名クリア
                gdv.Rows(i行Cnt).Cells(CM_col部門名).Value = ""
            End If

        Next i行Cnt

        ' A department that actual or budget figures use must keep its code in the grid, so
        ' changing or clearing it is refused like deleting it.
        For Each odtr As DataRow In New cls部門マスタ().ReadXml().Rows
            Dim str部門コード As String = odtr("コード").ToString()
            Dim bln残存 As Boolean = False
            For i行Cnt = 0 To gdv.Rows.Count - 1
                If str部門コード = Convert.ToString(gdv.Rows(i行Cnt).Cells(CM_colコード).Value) Then bln残存 = True
            Next i行Cnt
            ' And and Or do not short-circuit, so both GetShiyouNengetsu calls run for every saved
            ' code, even one still present in the grid.
            If Not bln残存 And (mobj実績データ.GetShiyouNengetsu(str部門コード, "").Count > 0 Or mobj予算データ.GetShiyouNengetsu(str部門コード, "").Count > 0) Then
                MessageBox.Show(str部門コード & ":" & odtr("部門名称").ToString() & " は使用されています。コードの変更・削除はできません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Fills a fresh cls部門マスタ through New部門マスタRow, one row per non-empty code in grid order, then
    ''' calls WriteXml. Blank rows and removed rows therefore do not reach the file. A name with no
    ''' code is never saved.
    ''' </summary>
    Private Sub msubSaveData()
        '**********************************************************************************
        '   処理概要：入力データのデータセットへの設定処理
        '   　　引数：なし
        '   戻り値　：なし
        '**********************************************************************************

        Dim obls As New cls部門マスタ

        Dim i行Index As Integer
        Dim str部門コード As String
        Dim str部門名 As String

        For i行Index = 0 To gdv.Rows.Count - 1
            str部門コード = ""
            str部門名 = ""

            If Not (gdv.Rows(i行Index).Cells(CM_colコード).Value Is Nothing) Then
                str部門コード = gdv.Rows(i行Index).Cells(CM_colコード).Value.ToString()
            End If

            If Not (gdv.Rows(i行Index).Cells(CM_col部門名).Value Is Nothing) Then
                str部門名 = gdv.Rows(i行Index).Cells(CM_col部門名).Value.ToString()
            End If

            '入力ありのものだけUPDATE
            If str部門コード <> "" Then
                Dim odtr As DataRow

                odtr = obls.New部門マスタRow()

                odtr("コード") = str部門コード
                odtr("部門名称") = str部門名
            End If

        Next i行Index

        obls.WriteXml()

    End Sub

    ''' <summary>
    ''' Closes without running the check or the save, so edits not yet saved are not written.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        '**********************************************************************************
        '   処理概要：閉じるボタン押下時の処理
        '   　　引数：なし
        '   戻り値　：なし
        '**********************************************************************************

        Me.Close()

    End Sub
End Class
