''' <summary>
''' Checks the department master window, the closing-month window and the exit menu, each reached
''' through the main window's menu. Department tests seed the masters, then check the saved codes
''' and names and the messages for bad, duplicate or in-use codes. Closing-month tests check what is
''' saved, what is shown again and which months are refused.
''' </summary>
Public Class MasterEntryTests
    Inherits ProgramTest

    Private Function OpenBumon() As frmMastBumon
        SaveMasters()
        Dim frm As frmMain = StartProgram()
        Return OpenChild(Of frmMastBumon)(frm, frm.部門マスタ登録ToolStripMenuItem)
    End Function

    <Fact>
    Public Sub BumonSavesANewDepartmentWithTwoDigitCodeInGridOrder()
        Dim frm As frmMastBumon = OpenBumon()
        ' The code typed as 7 reads back as 07.
        TypeCell(frm.gdv, 2, 0, "7")
        TypeCell(frm.gdv, 2, 1, "名古屋")
        Assert.Equal("07", frm.gdv(0, 2).Value)
        frm.btnUpdate.PerformClick()
        Assert.Equal("登録しました。", Messages.Last())
        Assert.True(frm.IsDisposed)
        Assert.Equal({"01東京", "02大阪", "07名古屋"},
                     New cls部門マスタ().ReadXml().Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString & r(1).ToString).ToArray())
    End Sub

    <Fact>
    Public Sub BumonRefusesBadCodesNamesAndDeletingADepartmentInUse()
        ' Department 01 gets actual figures, so it counts as in use.
        SaveJisseki("2025/05", "01,00,100")
        SaveJisseki("2025/04", "01,00,100")
        Dim frm As frmMastBumon = OpenBumon()
        Dim gdv As DataGridViewEx = frm.gdv
        ' Each update stops at its first error. In turn these are a three-digit code, a code with
        ' no name, a six-character name against a limit of five, and then code 01 repeating row 0.
        ' Column 2 is the delete column.
        TypeCell(gdv, 2, 0, "123")
        frm.btnUpdate.PerformClick()
        TypeCell(gdv, 2, 0, "03")
        frm.btnUpdate.PerformClick()
        TypeCell(gdv, 2, 1, "あいうえおか")
        frm.btnUpdate.PerformClick()
        TypeCell(gdv, 2, 1, "名古屋")
        TypeCell(gdv, 2, 0, "01")
        frm.btnUpdate.PerformClick()
        ClickCell(gdv, 0, 2)
        Assert.Equal({"コードは２桁の数字を入力してください。", "部門名は必ず入力してください。", "部門名は５文字以内で入力してください。",
                      "コードが重複しています。", "01:東京 は" & Environment.NewLine & "実績データ 2025年04月 他" & Environment.NewLine & "で　使用されています。削除できません。"},
                     Messages.Skip(1).ToArray())
        TypeCell(gdv, 2, 0, "")
        ' With row 2's code cleared, changing the in-use code 01 to 05 is refused.
        TypeCell(gdv, 0, 0, "05")
        frm.btnUpdate.PerformClick()
        ' Deleting unused department 02 is confirmed, yet the changed code is refused again and
        ' the master keeps both rows.
        ClickCell(gdv, 1, 2)
        Assert.Equal({"01:東京 は使用されています。コードの変更・削除はできません。", "削除してよろしいですか", "01:東京 は使用されています。コードの変更・削除はできません。"},
                     Messages.Skip(6).ToArray())
        Assert.Equal({"01東京", "02大阪"},
                     New cls部門マスタ().ReadXml().Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString & r(1).ToString).ToArray())
    End Sub

    Private Function OpenKessan() As frmEntryKessan
        Dim frm As frmMain = StartProgram()
        Return OpenChild(Of frmEntryKessan)(frm, frm.決算期間登録ToolStripMenuItem)
    End Function

    <Fact>
    Public Sub KessanSavesTheClosingMonthAndPatternAndShowsThemAgain()
        Dim frm As frmEntryKessan = OpenKessan()
        frm.txtMM.Text = "3"
        frm.rdoKishu.Checked = True
        frm.btnUpdate.PerformClick()
        Assert.StartsWith("決算月は 3月", Messages.Last())
        Dim obj As New cls決算月データ
        obj.ReadXml()
        ' Month 3 is stored as two digits, and the pattern is stored as its label.
        Assert.Equal({"03", "期首"}, {obj.Rows(0)("決算月"), obj.Rows(0)("年度パターン")})

        ' StartProgram returns the same main window, and the reopened form shows the saved values.
        frm = OpenKessan()
        Assert.Equal("03", frm.txtMM.Text)
        Assert.True(frm.rdoKishu.Checked)
        Assert.False(frm.rdoKimatsu.Checked)
    End Sub

    <Fact>
    Public Sub KessanRefusesEmptyNonNumericAndOutOfRangeMonths()
        Dim frm As frmEntryKessan = OpenKessan()
        ' An empty month has its own message, while text, 0 and 13 all get the general error and
        ' nothing is saved.
        For Each strMonth As String In {"", "a", "0", "13"}
            frm.txtMM.Text = strMonth
            frm.btnUpdate.PerformClick()
        Next
        Assert.Equal({"決算月は必ず入力してください。", "決算月に誤りがあります。", "決算月に誤りがあります。", "決算月に誤りがあります。"},
                     Messages.Skip(1).ToArray())
        Assert.Equal(0, New cls決算月データ().ReadXml().Rows.Count)
    End Sub

    <Fact>
    Public Sub ExitMenuClosesTheProgram()
        Dim frm As frmMain = StartProgram()
        frm.ExitToolStripMenuItem.PerformClick()
        Application.DoEvents()
        ' The window may be disposed or only hidden, but no main window remains open.
        Assert.True(frm.IsDisposed OrElse Not frm.Visible)
        Assert.Empty(Application.OpenForms.OfType(Of frmMain)())
    End Sub
End Class
