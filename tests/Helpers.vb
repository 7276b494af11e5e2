Imports System.Reflection

''' <summary>
''' Each test starts with no data files beside the program (Application.StartupPath), opens the
''' program's main window as the program does, and answers every message box that the code under
''' test shows: a Windows Forms timer, ticking inside the box's own modal loop, notes its text and
''' closes it with Answer (OK for a box that has no Yes button).
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected ReadOnly Messages As New List(Of String)
    Protected Answer As DialogResult = DialogResult.Yes
    Protected OnDialog As Action(Of Form)
    Private WithEvents mTimer As New Timer With {.Interval = 50}

    Protected Sub New()
        For Each strFile As String In Directory.GetFiles(Application.StartupPath, "*.xml")
            If Not strFile.EndsWith("results.xml") Then File.Delete(strFile)
        Next
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                Messages.Add(CStr(Field(frm, "msgbox_text")))
                Dim blnYesNo As Boolean = CType(Field(frm, "msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.YesNo
                frm.DialogResult = If(blnYesNo, Answer, DialogResult.OK)
            ElseIf frm.Modal AndAlso frm.Visible AndAlso OnDialog IsNot Nothing Then
                OnDialog(frm)
                frm.Close()
            End If
        Next
    End Sub

    ''' <summary>The main window, loaded as the program starts it (the trial message answered).</summary>
    Protected Function StartProgram() As frmMain
        Dim frm As frmMain = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
        If frm IsNot Nothing Then Return frm
        frm = New frmMain
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Clicks a menu item of the main window and returns the child window it opened.</summary>
    Protected Function OpenChild(Of T As Form)(ByVal frm As frmMain, ByVal item As ToolStripMenuItem) As T
        item.PerformClick()
        Application.DoEvents()
        Return frm.MdiChildren.OfType(Of T)().Last()
    End Function

    Protected Shared Function Field(ByVal obj As Object, ByVal strName As String) As Object
        Dim objType As Type = obj.GetType()
        Do
            Dim objField As FieldInfo = objType.GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If objField IsNot Nothing Then Return objField.GetValue(obj)
            objType = objType.BaseType
        Loop
    End Function

    Protected Shared Function CallPrivate(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(strName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(obj, args)
    End Function

    ''' <summary>Raises the grid's CellClick, as a click on that cell does.</summary>
    Protected Shared Sub ClickCell(ByVal gdv As DataGridView, ByVal intRow As Integer, ByVal intCol As Integer)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(gdv, New Object() {New DataGridViewCellEventArgs(intCol, intRow)})
    End Sub

    ''' <summary>Types a value into a grid cell: enter it, edit, leave it.</summary>
    Protected Shared Sub TypeCell(ByVal gdv As DataGridView, ByVal intRow As Integer, ByVal intCol As Integer, ByVal strText As String)
        gdv.CurrentCell = gdv.Rows(intRow).Cells(intCol)
        gdv.BeginEdit(False)
        gdv.EditingControl.Text = strText
        gdv.EndEdit()
        Application.DoEvents()
    End Sub

    Protected Shared Sub SaveMasters()
        Dim obj部門 As New cls部門マスタ
        For Each strRow As String In {"01,東京", "02,大阪"}
            With obj部門.New部門マスタRow()
                .Item("コード") = strRow.Split(","c)(0)
                .Item("部門名称") = strRow.Split(","c)(1)
            End With
        Next
        obj部門.WriteXml()
        Dim obj科目 As New cls科目マスタ
        For Each strRow As String In {"00,売上高,-1", "10,材料費," & Color.Red.ToArgb, "20,人件費," & Color.Blue.ToArgb,
                                      "30,経費," & Color.Lime.ToArgb, "99,利益," & Color.Yellow.ToArgb}
            With obj科目.New科目マスタRow()
                .Item("コード") = strRow.Split(","c)(0)
                .Item("科目名称") = strRow.Split(","c)(1)
                .Item("表示色") = strRow.Split(","c)(2)
            End With
        Next
        obj科目.WriteXml()
    End Sub

    Protected Shared Sub SaveKessan(ByVal strMonth As String, ByVal strPattern As String)
        Dim obj As New cls決算月データ
        With obj.New決算月データRow()
            .Item("決算月") = strMonth
            .Item("年度パターン") = strPattern
        End With
        obj.WriteXml()
    End Sub

    ''' <summary>Actual figures of one month; each row is "department,account,amount".</summary>
    Protected Shared Sub SaveJisseki(ByVal strYYMM As String, ByVal ParamArray rows() As String)
        Dim obj As New cls実績データ
        For Each strRow As String In rows
            With obj.New実績データRow()
                .Item("年月") = strYYMM
                .Item("部門コード") = strRow.Split(","c)(0)
                .Item("科目コード") = strRow.Split(","c)(1)
                .Item("金額") = strRow.Split(","c)(2)
            End With
        Next
        obj.WriteXml()
    End Sub

    ''' <summary>Budget figures of one month; each row is "department,account,amount".</summary>
    Protected Shared Sub SaveYosan(ByVal strNendo As String, ByVal strYYMM As String, ByVal ParamArray rows() As String)
        Dim obj As New cls予算データ
        For Each strRow As String In rows
            With obj.New予算データRow()
                .Item("年度") = strNendo
                .Item("年月") = strYYMM
                .Item("部門コード") = strRow.Split(","c)(0)
                .Item("科目コード") = strRow.Split(","c)(1)
                .Item("金額") = strRow.Split(","c)(2)
            End With
        Next
        obj.WriteXml()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            frm.Dispose()
        Next
        mTimer.Dispose()
    End Sub
End Class
