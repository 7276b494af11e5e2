''' <summary>
''' Grid control that replaces the default keyboard and mouse navigation so the current cell lands
''' only on cells that are not read-only. Tab, Shift+Tab, Enter and the arrow keys are intercepted
''' in both ProcessDialogKey and ProcessDataGridViewKey. Both pass a direction string and the
''' current position to msubMoveNextCell, which finds the next editable cell. EnterEQTab decides
''' whether Enter scans like Tab or down the column. A shared flag, set when ProcessDialogKey
''' handles a key, makes the next ProcessDataGridViewKey call return without acting, so one press is
''' not processed by both.
''' </summary>
Public Class DataGridViewEx
    Inherits DataGridView

    ''' <summary>
    ''' Defaults to True, so Enter moves like Tab until the property is set to False.
    ''' </summary>
    Dim _blnEnterEqTab As Boolean = True

    Public Property EnterEQTab() As Boolean
        Get
            EnterEQTab = _blnEnterEqTab
        End Get
        Set(ByVal Value As Boolean)
            _blnEnterEqTab = Value
        End Set
    End Property

    ''' <summary>
    ''' Scans from the given cell in the named direction and makes the first cell whose ReadOnly is
    ''' False the current cell. If no cell is found, or the direction string matches no case,
    ''' CurrentCell is left unchanged. Direction strings must match the Case labels exactly,
    ''' including case and the plus sign.
    ''' </summary>
    Private Sub msubMoveNextCell(ByVal pstrDirection As String, ByVal intRow As Integer, ByVal intCol As Integer)
        Select Case pstrDirection
            Case "TAB"
                For i As Integer = intRow To Me.Rows.Count - 1
                    ' Only the starting row begins one column past the current cell; later rows
                    ' start at column 0, so Tab wraps. Example: in a 4-column grid at row 0,
                    ' column 2 with column 3 read-only, j=3 is skipped and the scan lands on row
                    ' 1, column 0.
                    For j As Integer = If((i = intRow), intCol + 1, 0) To Me.Columns.Count - 1
                        If Me.Rows(i).Cells(j).ReadOnly = False Then
                            Me.CurrentCell = Me.Rows(i).Cells(j)
                            Exit Sub
                        End If
                    Next
                Next
            Case "SHIFT+TAB"
                For i As Integer = intRow To 0 Step -1
                    ' At column 0 the first row's range is -1 To 0 Step -1, which runs no
                    ' iterations, so Shift+Tab goes straight to the last column of the row above.
                    For j As Integer = If((i = intRow), intCol - 1, Me.Columns.Count - 1) To 0 Step -1
                        If Me.Rows(i).Cells(j).ReadOnly = False Then
                            Me.CurrentCell = Me.Rows(i).Cells(j)
                            Exit Sub
                        End If
                    Next
                Next
            Case "ENTER"
                ' In column mode the scan walks down the current column first, then each later
                ' column from row 0. Example: at row 2, column 1 of a 3-row grid, the range 3 To 2
                ' is empty, so the scan moves to row 0, column 2.
                For i As Integer = intCol To Me.Columns.Count - 1
                    For j As Integer = If((i = intCol), intRow + 1, 0) To Me.Rows.Count - 1
                        If Me.Rows(j).Cells(i).ReadOnly = False Then
                            Me.CurrentCell = Me.Rows(j).Cells(i)
                            Exit Sub
                        End If
                    Next
                Next
            Case "R"    'Right
                ' Single-direction moves stay in the current row or column and stop at the edge
                ' without wrapping.
                For i As Integer = intCol + 1 To Me.Columns.Count - 1
                    If Me.Rows(intRow).Cells(i).ReadOnly = False Then
                        Me.CurrentCell = Me.Rows(intRow).Cells(i)
                        Exit Sub
                    End If
                Next
            Case "L"    'Left
                For i As Integer = intCol - 1 To 0 Step -1
                    If Me.Rows(intRow).Cells(i).ReadOnly = False Then
                        Me.CurrentCell = Me.Rows(intRow).Cells(i)
                        Exit Sub
                    End If
                Next
            Case "D"    'Down
                For i As Integer = intRow + 1 To Me.Rows.Count - 1
                    If Me.Rows(i).Cells(intCol).ReadOnly = False Then
                        Me.CurrentCell = Me.Rows(i).Cells(intCol)
                        Exit Sub
                    End If
                Next
            Case "U"    'Up
                For i As Integer = intRow - 1 To 0 Step -1
                    If Me.Rows(i).Cells(intCol).ReadOnly = False Then
                        Me.CurrentCell = Me.Rows(i).Cells(intCol)
                        Exit Sub
                    End If
                Next

        End Select
    End Sub

    Protected Overrides Sub OnCellMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' Header clicks have index -1 and still reach the base class. A press on a read-only data
        ' cell returns before MyBase, so the base handler never runs for it.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso (Me.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly) Then
            Exit Sub
        End If

        MyBase.OnCellMouseDown(e)
    End Sub

    ''' <summary>
    ''' Set by ProcessDialogKey when it handles a key, and consumed by the next
    ''' ProcessDataGridViewKey call, which then does nothing, so one press is not acted on by both
    ''' overrides.
    ''' </summary>
    Dim mblnIgnoreFlag As Boolean = False

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' With no current cell, for example in an empty grid, there is no cell to move from.
        If Me.CurrentCell Is Nothing Then Return MyBase.ProcessDialogKey(keyData)

        ' Select Case True takes the first case whose condition is True. Only the key code is
        ' compared, so modifiers other than Shift do not change the outcome; for example,
        ' Ctrl+Right still moves right by one editable cell.
        Select Case True
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Tab _
                    And Not (keyData And Keys.Shift) = System.Windows.Forms.Keys.Shift
                mblnIgnoreFlag = True
                msubMoveNextCell("TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Tab _
                    And (keyData And Keys.Shift) = System.Windows.Forms.Keys.Shift
                mblnIgnoreFlag = True
                msubMoveNextCell("SHIFT+TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case ((keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Return) _
                    And _blnEnterEqTab
                mblnIgnoreFlag = True
                msubMoveNextCell("TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case ((keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Return) _
                   And Not _blnEnterEqTab
                mblnIgnoreFlag = True
                msubMoveNextCell("ENTER", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Left
                mblnIgnoreFlag = True
                msubMoveNextCell("L", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Right
                mblnIgnoreFlag = True
                msubMoveNextCell("R", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Up
                mblnIgnoreFlag = True
                msubMoveNextCell("U", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case (keyData And Keys.KeyCode) = System.Windows.Forms.Keys.Down
                mblnIgnoreFlag = True
                msubMoveNextCell("D", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDialogKey = False
            Case Else
                ' Clearing the flag for unhandled keys keeps a stale True from making
                ' ProcessDataGridViewKey skip an unrelated key.
                mblnIgnoreFlag = False
                ProcessDialogKey = MyBase.ProcessDialogKey(keyData)
        End Select
    End Function

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        ' A key just handled by ProcessDialogKey is skipped here, and the flag is reset so that
        ' only this one call is skipped.
        If mblnIgnoreFlag Then
            mblnIgnoreFlag = False
            ProcessDataGridViewKey = False
            Exit Function
        End If
        ' The flag check runs first, so a pending skip is consumed even when there is no current
        ' cell.
        If Me.CurrentCell Is Nothing Then Return MyBase.ProcessDataGridViewKey(e)

        Select Case True
            ' Same mapping as ProcessDialogKey. Shift is read from KeyData because KeyCode carries
            ' no modifier bits.
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Tab _
                    And Not (e.KeyData And Keys.Shift) = System.Windows.Forms.Keys.Shift
                msubMoveNextCell("TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Tab _
                    And (e.KeyData And Keys.Shift) = System.Windows.Forms.Keys.Shift
                msubMoveNextCell("SHIFT+TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case ((e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Return) _
                    And _blnEnterEqTab
                msubMoveNextCell("TAB", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case ((e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Return) _
                   And Not _blnEnterEqTab
                msubMoveNextCell("ENTER", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Left
                msubMoveNextCell("L", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Right
                msubMoveNextCell("R", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Up
                msubMoveNextCell("U", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case (e.KeyCode And Keys.KeyCode) = System.Windows.Forms.Keys.Down
                msubMoveNextCell("D", Me.CurrentCell.RowIndex, Me.CurrentCell.ColumnIndex)
                ProcessDataGridViewKey = False
            Case Else
                ' Keys not mapped above get the base grid handling, and its result is returned
                ' unchanged.
                ProcessDataGridViewKey = MyBase.ProcessDataGridViewKey(e)
        End Select
    End Function

End Class
