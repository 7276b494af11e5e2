''' <summary>
''' Checks startup: the main window is an MDI container with its title and four top menus. Without a
''' valid licence it runs as a trial. The year and month lists come from saved actual figures.
''' </summary>
Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartsAsMdiParentWithItsMenusAndRunsAsTrialWithoutAValidLicence()
        Dim frm As frmMain = StartProgram()
        Assert.True(frm.IsMdiContainer)
        Assert.Equal("収益性分析システム", frm.Text)
        Assert.Equal({"ファイル(&F)", "マスタ登録", "予実績登録", "グラフ作成"},
                     frm.MenuStrip.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray())
        Assert.False(gclsLicense.LicenseIsValid)
        ' No License.xml exists at startup, so the trial notice is the only message.
        Assert.StartsWith("ライセンス情報が確認できません。", Messages.Single())

        Dim objDS As New DataSet
        Dim objTbl As DataTable = objDS.Tables.Add("License")
        For Each strColumn As String In {"CopyRight", "Company", "Comment", "RegKey"}
            objTbl.Columns.Add(strColumn)
        Next
        ' A licence row with all four columns but an arbitrary RegKey still fails the check.
        objTbl.Rows.Add("(c) Test", "テスト株式会社", "", "0123456789abcdef0123456789abcdef")
        objDS.WriteXml(Path.Combine(Application.StartupPath, "License.xml"))
        Assert.False(New clsLicense().LicenseIsValid)
    End Sub

    <Fact>
    Public Sub ChartYearAndMonthListsComeFromTheSavedActualFigures()
        SaveJisseki("2025/04", "01,00,100")
        SaveJisseki("2025/05", "01,00,100")
        SaveJisseki("2024/11", "01,00,100")
        Dim obj As New cls実績データ
        ' Both lists begin with an empty entry. Years are distinct and ascending, and months are
        ' listed only for the chosen year.
        Assert.Equal(New Object() {"", "2024", "2025"}, obj.NenList("").ToArray())
        Assert.Equal(New Object() {"", "04", "05"}, obj.TsukiList("2025", "").ToArray())
    End Sub
End Class
