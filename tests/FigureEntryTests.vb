Imports System.Reflection

''' <summary>
''' Drives the budget and actual entry forms by typing into grid cells, then checks the shown
''' totals, the saved XML rows and the form's guards.
''' </summary>
Public Class FigureEntryTests
    Inherits ProgramTest

    ''' <summary>
    ''' Calls the protected OnLostFocus through reflection, so the form reacts as if the box had
    ''' been left without focus really moving.
    ''' </summary>
    Private Shared Sub LeaveBox(ByVal txt As TextBox)
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(txt, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Joins each row's values with spaces, so a saved budget row reads as "2025 2025/04 01 00
    ''' 1000".
    ''' </summary>
    Private Shared Function Rows(ByVal tbl As DataTable) As String()
        Return tbl.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    ''' <summary>
    ''' Index 1 of the department box is department 01 and index 2 is department 02, as the figures
    ''' shown in the department fact bear out.
    ''' </summary>
    Private Function OpenYosan() As frmEntryYosan
        Dim frm As frmMain = StartProgram()
        Dim frmYosan As frmEntryYosan = OpenChild(Of frmEntryYosan)(frm, frm.目標予算登録ToolStripMenuItem)
        frmYosan.txtYY.Text = "2025"
        LeaveBox(frmYosan.txtYY)
        frmYosan.cboBumon.SelectedIndex = 1
        Application.DoEvents()
        Return frmYosan
    End Function

    <Fact>
    Public Sub YosanEntersTwelveMonthsAfterTheClosingMonthSavesShowsAndDeletesThem()
        SaveMasters()
        SaveKessan("03", "期首")
        Dim frm As frmEntryYosan = OpenYosan()
        Assert.Equal("2025年04月", frm.gdv.Columns(1).HeaderText)
        Assert.Equal("2026年03月", frm.gdv.Columns(12).HeaderText)
        TypeCell(frm.gdv, 0, 1, "1000")
        TypeCell(frm.gdv, 1, 1, "300")
        TypeCell(frm.gdv, 2, 1, "200")
        TypeCell(frm.gdv, 0, 12, "500")
        Assert.Equal({"1,000", "500"}, {frm.gdv(1, 0).Value, frm.gdv(1, 4).Value})
        Assert.Equal({"1,500", "300", "1,000"}, {frm.gdvTotal(0, 0).Value, frm.gdvTotal(0, 1).Value, frm.gdvTotal(0, 4).Value})
        TypeCell(frm.gdv, 2, 1, "")
        Assert.Equal({"700", "0", "1,200"}, {frm.gdv(1, 4).Value, frm.gdvTotal(0, 2).Value, frm.gdvTotal(0, 4).Value})
        TypeCell(frm.gdv, 2, 1, "200")
        frm.btnUpdate.PerformClick()
        Assert.Equal("登録しました。", Messages.Last())
        Dim saved As String() = Rows(New cls予算データ().ReadXml())
        Assert.Contains("2025 2025/04 01 00 1000", saved)
        Assert.Contains("2025 2025/04 01 99 500", saved)
        Assert.Contains("2025 2026/03 01 00 500", saved)

        ' Choosing the department again reloads the saved figures into the grid.
        frm.cboBumon.SelectedIndex = 1
        Application.DoEvents()
        Assert.Equal({"1,000", "300", "500"}, {frm.gdv(1, 0).Value, frm.gdv(1, 1).Value, frm.gdv(12, 0).Value})
        frm.btnDelete.PerformClick()
        Assert.Equal("削除しました。", Messages.Last())
        Assert.Empty(New cls予算データ().ReadXml().Rows)
    End Sub

    <Fact>
    Public Sub YosanShowsOnlyTheChosenDepartmentsFigures()
        SaveMasters()
        SaveKessan("03", "期首")
        SaveYosan("2025", "2025/04", "01,00,1000", "02,00,800")
        SaveYosan("2025", "2025/05", "01,00,2000")
        Dim frm As frmEntryYosan = OpenYosan()
        frm.cboBumon.SelectedIndex = 2
        Application.DoEvents()
        ' Department 02 has only an April figure, so May stays blank while the total is 800.
        ' Department 01 totals 1000 + 2000.
        Assert.Equal({"800", "", "800"}, {frm.gdv(1, 0).Value, frm.gdv(2, 0).Value, frm.gdvTotal(0, 0).Value})
        frm.cboBumon.SelectedIndex = 1
        Application.DoEvents()
        Assert.Equal({"1,000", "2,000", "3,000"}, {frm.gdv(1, 0).Value, frm.gdv(2, 0).Value, frm.gdvTotal(0, 0).Value})
    End Sub

    <Fact>
    Public Sub YosanNeedsTheMastersAndAClosingMonthFirst()
        Dim frm As frmMain = StartProgram()
        frm.目標予算登録ToolStripMenuItem.PerformClick()
        ' Without masters, the menu is refused with a message. With masters but no closing month,
        ' the closing-month dialog opens instead and no entry form is left open.
        Assert.StartsWith("部門マスタ　および　科目マスタが未設定です。", Messages.Last())

        SaveMasters()
        Dim strDialog As String = Nothing
        OnDialog = Sub(frmDialog As Form) strDialog = frmDialog.Name
        frm.目標予算登録ToolStripMenuItem.PerformClick()
        Assert.Equal("決算月が未設定です。予め決算月を登録してください。", Messages.Last())
        Assert.Equal("frmEntryKessan", strDialog)
        Assert.Empty(frm.MdiChildren)
    End Sub

    Private Function OpenJisseki() As frmEntryData
        Dim frm As frmMain = StartProgram()
        Dim frmData As frmEntryData = OpenChild(Of frmEntryData)(frm, frm.実績登録ToolStripMenuItem)
        frmData.txtYY.Text = "2025"
        frmData.txtMM.Text = "4"
        LeaveBox(frmData.txtMM)
        Return frmData
    End Function

    <Fact>
    Public Sub JissekiEntersAMonthPerDepartmentWithTotalsSavesShowsAndDeletesIt()
        SaveMasters()
        Dim frm As frmEntryData = OpenJisseki()
        Assert.Equal({"", "東京", "大阪", "全社計"}, frm.gdv.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray())
        TypeCell(frm.gdv, 0, 1, "500")
        TypeCell(frm.gdv, 0, 2, "400")
        TypeCell(frm.gdv, 1, 1, "300")
        Assert.Equal({"900", "300", "200", "600"}, {frm.gdv(3, 0).Value, frm.gdv(3, 1).Value, frm.gdv(1, 4).Value, frm.gdv(3, 4).Value})
        TypeCell(frm.gdv, 1, 1, "")
        Assert.Equal({"0", "500", "900"}, {frm.gdv(3, 1).Value, frm.gdv(1, 4).Value, frm.gdv(3, 4).Value})
        TypeCell(frm.gdv, 1, 1, "300")
        frm.btnUpdate.PerformClick()
        Assert.Equal("登録しました。", Messages.Last())
        Dim saved As String() = Rows(New cls実績データ().ReadXml())
        Assert.Contains("2025/04 01 00 500", saved)
        Assert.Contains("2025/04 02 00 400", saved)
        Assert.Contains("2025/04 999 00 900", saved)
        Assert.Contains("2025/04 999 99 600", saved)

        ' Closing and opening the form again must show the saved April figures.
        frm.btnClose.PerformClick()
        frm = OpenJisseki()
        Assert.Equal({"500", "400", "300", "900"}, {frm.gdv(1, 0).Value, frm.gdv(2, 0).Value, frm.gdv(1, 1).Value, frm.gdv(3, 0).Value})
        frm.btnDelete.PerformClick()
        Assert.Equal("削除しました。", Messages.Last())
        Assert.Empty(New cls実績データ().ReadXml().Rows)
    End Sub

    <Fact>
    Public Sub EnterMovesAlongTheRowOrDownTheColumnSkippingReadOnlyCells()
        SaveMasters()
        Dim frm As frmEntryData = OpenJisseki()
        Dim gdv As DataGridViewEx = frm.gdv
        Dim pressKey = Function(objKey As Keys) As Point
                           CallPrivate(gdv, "ProcessDialogKey", objKey)
                           Return New Point(gdv.CurrentCell.ColumnIndex, gdv.CurrentCell.RowIndex)
                       End Function

        ' Across the row, Enter moves from (1,0) to (2,0) and then wraps to column 1 of the next
        ' row, passing over the total column. Shift+Tab steps back, while Shift+M leaves the cell
        ' where it is.
        frm.rdoYoko.Checked = True
        gdv.CurrentCell = gdv(1, 0)
        Assert.Equal({New Point(2, 0), New Point(1, 1)}, {pressKey(Keys.Enter), pressKey(Keys.Enter)})
        Assert.Equal(New Point(2, 0), pressKey(Keys.Tab Or Keys.Shift))
        Assert.Equal(New Point(2, 0), pressKey(Keys.M Or Keys.Shift))
        CallPrivate(gdv, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Tab Or Keys.Shift))
        Assert.Equal(gdv(1, 0), gdv.CurrentCell)

        ' Down the column, Enter moves from row 2 to row 3 and then wraps to the top of column 2,
        ' passing over the profit row.
        frm.rdoTate.Checked = True
        gdv.CurrentCell = gdv(1, 2)
        Assert.Equal({New Point(1, 3), New Point(2, 0)}, {pressKey(Keys.Enter), pressKey(Keys.Enter)})
        ' With no current cell, Tab must go through without throwing.
        gdv.CurrentCell = Nothing
        CallPrivate(gdv, "ProcessDialogKey", Keys.Tab)
    End Sub
End Class
