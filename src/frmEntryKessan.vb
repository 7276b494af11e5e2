''' <summary>
''' Lets the user enter a closing month and choose the 期首 or 期末 year pattern, then stores both
''' through cls決算月データ. On load, the first stored row, if there is one, fills the text box and radio
''' buttons. On update, the month is checked to be between 1 and 12. A confirmation then shows the
''' twelve-month period ending in that month of the current year, and only a Yes answer writes the
''' data and closes with OK.
''' </summary>
Public Class frmEntryKessan

    Private Sub frmEntryKessan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objDS As New cls決算月データ

        objDS.ReadXml()
        ' Count is read as a Boolean, so any nonzero count loads row 0; an empty store leaves the
        ' controls as designed.
        If objDS.Rows.Count Then
            txtMM.Text = objDS.Rows(0).Item("決算月").ToString()
            ' An unmatched stored value leaves both buttons unchecked, which the update path then
            ' treats as 期末.
            rdoKishu.Checked = objDS.Rows(0).Item("年度パターン").ToString() = "期首"
            rdoKimatsu.Checked = objDS.Rows(0).Item("年度パターン").ToString() = "期末"
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub txtMM_KeyPress(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                              Handles txtMM.KeyPress
        ' Control characters such as Backspace pass through so editing still works.
        If Asc(e.KeyChar) < &H20 Then
            Exit Sub
        End If

        ' Pasted text is not filtered here, and btnUpdate_Click checks it again.
        If e.KeyChar < "0" Or e.KeyChar > "9" Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim objDS As cls決算月データ
        Dim drMst As DataRow
        Dim dtFrom As Date
        Dim dtTo As Date
        Dim intMM As Integer
        Dim sMsg As String
        Dim dateWork As Date

        If txtMM.Text = "" Then
            MessageBox.Show("決算月は必ず入力してください。", "エラー", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not IsNumeric(txtMM.Text) Then
            MessageBox.Show("決算月に誤りがあります。", "エラー", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        intMM = Val(txtMM.Text)
        If intMM < 1 Or intMM > 12 Then
            MessageBox.Show("決算月に誤りがあります。", "エラー", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        sMsg = ""
        dateWork = Now()
        ' For month 3 in year Y, dtTo is Y/03/01 and dtFrom is (Y-1)/04/01.
        dtTo = DateSerial(dateWork.Year, intMM, 1)
        dtFrom = DateAdd(DateInterval.Month, -11, dtTo)
        sMsg &= "決算月は " & txtMM.Text & "月" & Environment.NewLine & Environment.NewLine
        sMsg &= "決算期間：" & Format(dtFrom, "yyyy/MM") & "～" & _
                Format(dtTo, "yyyy/MM")
        ' 期首 names the year after dtFrom, giving Y-1 in that example, and 期末 names it after dtTo,
        ' giving Y.
        If rdoKishu.Checked Then
            sMsg &= " を " & dtFrom.Year.ToString & "年度とする。"
        Else
            sMsg &= " を " & dtTo.Year.ToString & "年度とする。"
        End If
        sMsg &= Environment.NewLine & Environment.NewLine
        sMsg &= " 以上でよろしいですか"
        ' No is the default button, so pressing Enter does not save.
        If MessageBox.Show(sMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        objDS = New cls決算月データ()
        drMst = objDS.New決算月データRow()
        ' The month is stored as two digits, so 3 becomes "03".
        drMst.Item("決算月") = Format(intMM, "00")
        drMst.Item("年度パターン") = IIf(rdoKishu.Checked, "期首", "期末").ToString()
        objDS.WriteXml()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
