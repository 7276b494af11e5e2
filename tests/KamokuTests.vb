''' <summary>
''' Checks the account master window opened from the main menu. The sales and profit rows must stay
''' read-only, and a changed name, a colour and a new code must reach the saved master. Bad input,
''' duplicate codes and deleting fixed or used codes must be refused with a message. Each test seeds
''' the masters, drives the grid through TypeCell and ClickCell, then reads Messages and the
''' reloaded master through Codes.
''' </summary>
Public Class KamokuTests
    Inherits ProgramTest

    Private Function OpenKamoku() As frmMastKamoku
        SaveMasters()
        Dim frm As frmMain = StartProgram()
        Return OpenChild(Of frmMastKamoku)(frm, frm.科目マスタ登録ToolStripMenuItem)
    End Function

    Private Shared Function Codes() As String()
        Return New cls科目マスタ().ReadXml().Rows.Cast(Of DataRow)().Select(Function(r) r("コード").ToString & r("科目名称").ToString).ToArray()
    End Function

    <Fact>
    Public Sub OpensWithSalesAndProfitLockedAndSavesChangedNameColourAndNewCode()
        Dim frm As frmMastKamoku = OpenKamoku()
        Dim gdv As DataGridViewEx = frm.gdv
        ' The grid indexer takes column then row, so row 0 holds sales and row 11 holds profit.
        Assert.Equal({"00", "売上高", "99", "利益"}, {gdv(0, 0).Value, gdv(1, 0).Value, gdv(0, 11).Value, gdv(1, 11).Value})
        Assert.True(gdv(0, 0).ReadOnly And gdv(1, 0).ReadOnly And gdv(0, 11).ReadOnly And gdv(1, 11).ReadOnly)

        TypeCell(gdv, 1, 1, "原材料費")
        gdv(1, 1).Style.BackColor = Color.Orange
        ' A one-digit code is padded to two digits once the cell is left.
        TypeCell(gdv, 4, 0, "5")
        TypeCell(gdv, 4, 1, "雑費")
        Assert.Equal("05", gdv(0, 4).Value)
        frm.btnUpdate.PerformClick()

        ' Skip(1) drops the trial licence notice shown at startup.
        Assert.Equal({"登録しました。"}, Messages.Skip(1).ToArray())
        Assert.True(frm.IsDisposed)
        ' Code 05 was typed into row 4 yet is saved before 10, so the master is written in code
        ' order.
        Assert.Equal({"00売上高", "05雑費", "10原材料費", "20人件費", "30経費", "99利益"}, Codes())
        Assert.Equal(Color.Orange.ToArgb.ToString, New cls科目マスタ().ReadXml().Rows(2)("表示色"))
    End Sub

    <Fact>
    Public Sub RefusesCodeWithoutNameLongNameAndRepeatedCode()
        Dim frm As frmMastKamoku = OpenKamoku()
        Dim gdv As DataGridViewEx = frm.gdv
        TypeCell(gdv, 4, 0, "40")
        frm.btnUpdate.PerformClick()
        TypeCell(gdv, 4, 1, "123456789")
        frm.btnUpdate.PerformClick()
        TypeCell(gdv, 4, 1, "雑費")
        TypeCell(gdv, 4, 0, "10")
        frm.btnUpdate.PerformClick()
        Assert.Equal({"科目名は必ず入力してください。", "科目名は８文字以内で入力してください。", "コードが重複しています。"},
                     Messages.Skip(1).ToArray())
        Assert.False(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub DeleteAndChangeRefuseSalesProfitUsedCodesAndInvalidRowsAndDeleteRemovesAnUnusedOne()
        SaveJisseki("2025/04", "01,10,300")
        Dim frm As frmMastKamoku = OpenKamoku()
        ClickCell(frm.gdv, 0, 3)
        ClickCell(frm.gdv, 11, 3)
        ' Column 3 is the delete column. Rows 0 and 11 are fixed and code 10 is used by the seeded
        ' actual figures, so only unused code 30 reaches the confirmation and is removed once
        ' answered Yes.
        ClickCell(frm.gdv, 1, 3)
        ClickCell(frm.gdv, 3, 3)
        Assert.Equal("売上高は削除できません。", Messages(1))
        Assert.Equal("利益は削除できません。", Messages(2))
        Assert.StartsWith("10:材料費 は" & Environment.NewLine & "実績データ 2025年04月", Messages(3))
        Assert.Equal("削除してよろしいですか", Messages(4))
        Assert.Equal({"00売上高", "10材料費", "20人件費", "99利益"}, Codes())

        TypeCell(frm.gdv, 1, 0, "15")
        frm.btnUpdate.PerformClick()
        Assert.Equal("10:材料費 は使用されています。コードの変更・削除はできません。", Messages.Last())
        TypeCell(frm.gdv, 1, 0, "10")
        TypeCell(frm.gdv, 4, 0, "123")
        ' The three-digit code left in row 4 blocks the delete on row 2, so code 20 survives.
        ClickCell(frm.gdv, 2, 3)
        Assert.Equal("コードは２桁の数字を入力してください。", Messages.Last())
        Assert.Equal({"00売上高", "10材料費", "20人件費", "99利益"}, Codes())
    End Sub
End Class
