''' <summary>
''' Main window of the profitability analysis system, hosting every other screen as a child window.
''' Load runs first: it hands off to an already running copy of the same executable and exits, or
''' else fills the primary screen's working area and checks the license. Menu handlers create each
''' screen, and all of them place it through msubShowChildWindow. The result and budget entry
''' screens first need mfblnCheckMaster to pass and use its row counts to size the form. The budget
''' and department graph screens also require settlement-month data and offer to enter it first.
''' </summary>
Public Class frmMain
    ' --- 他アプリケーションがクラスを実行中であれば、そのアプリケーションを直前の状態に戻す ---
    Const WM_SYSCOMMAND As Integer = &H112
    ''' <summary>
    ''' Sent as the wParam of WM_SYSCOMMAND so that the other copy's window comes back from
    ''' minimized.
    ''' </summary>
    Const SC_RESTORE As Integer = &HF120
    Const WM_ACTIVATEAPP As Integer = &H1C

    ''' <summary>
    ''' The window handle is passed as a 32-bit Integer, so callers convert the IntPtr with ToInt32
    ''' before calling.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" ( _
    ByVal hwnd As Integer, _
    ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Long
    Private Declare Function SetForegroundWindow Lib "user32" ( _
    ByVal hwnd As Integer) As Long
    ' --- 他アプリケーションがクラスを実行中であれば、そのアプリケーションを直前の状態に戻す ---

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strFileName As String

        ' --- 他アプリケーションがクラスを実行中であれば、そのアプリケーションを直前の状態に戻す ---
        Dim myProcess As System.Diagnostics.Process, myPrc As System.Diagnostics.Process()
        Dim strProcessName As String
        Dim intMyProcessId As Integer

        ' Name and Id together let the loop below find copies of this program while skipping the
        ' current process, which GetProcessesByName also returns.
        strProcessName = System.Diagnostics.Process.GetCurrentProcess.ProcessName
        intMyProcessId = System.Diagnostics.Process.GetCurrentProcess.Id

        ' Every other process with this executable's name counts as an earlier copy. This copy
        ' hides, brings that copy's main window forward and restored, then asks to exit and
        ' leaves Load.
        myPrc = System.Diagnostics.Process.GetProcessesByName(strProcessName)
        For Each myProcess In myPrc
            If intMyProcessId <> myProcess.Id Then
                Me.Hide()
                Dim hWnd As System.IntPtr = myProcess.MainWindowHandle
                Dim hwnd_int As Integer = hWnd.ToInt32
                ' The window is brought forward first, then restored, so a minimized earlier copy
                ' ends up visible and active.
                SetForegroundWindow(hwnd_int)
                SendMessage(hwnd_int, WM_SYSCOMMAND, SC_RESTORE, 0)
                Application.Exit()
                ' Exit only asks the message loop to stop; this copy does nothing more.
                Exit Sub
            End If
        Next
        ' --- 他アプリケーションがクラスを実行中であれば、そのアプリケーションを直前の状態に戻す ---

        Me.Left = 0
        Me.Top = 0
        Me.Size = New System.Drawing.Size(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height)

        ' The license object is kept in gclsLicense and is created again on each Load.
        gclsLicense = New clsLicense

        ' A valid license puts the company name in the title. Otherwise only an error box appears
        ' and the program keeps running.
        If gclsLicense.LicenseIsValid Then
            Me.Text = gclsLicense.Company & " " & "収益性分析システム"
        Else
            ' strFileName holds no file name here. It builds the three-paragraph license message.
            strFileName = ""
            strFileName = strFileName & "ライセンス情報が確認できません。" & System.Environment.NewLine & System.Environment.NewLine
            strFileName = strFileName & "トライアル版として実行しますので、一切の印字はできません。" & System.Environment.NewLine & System.Environment.NewLine
            strFileName = strFileName & "ご使用を続ける場合には、正式ライセンスの交付を受けてください。"

            MessageBox.Show(strFileName, "ライセンスエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub 部門マスタ登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 部門マスタ登録ToolStripMenuItem.Click
        Dim frm As New frmMastBumon
        msubShowChildWindow(frm)
    End Sub

    Private Sub 科目マスタ登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 科目マスタ登録ToolStripMenuItem.Click
        Dim frm As New frmMastKamoku
        msubShowChildWindow(frm)
    End Sub

    Private Sub 決算期間登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 決算期間登録ToolStripMenuItem.Click
        Dim frm As New frmEntryKessan
        msubShowChildWindow(frm)
    End Sub


    Private Sub 実績登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 実績登録ToolStripMenuItem.Click
        Dim intBumonCount As Integer, intKamokuCount As Integer
        Dim strMsg As String = "", frm As frmEntryData

        ' The two counts are filled only when the check succeeds, so they are read only inside
        ' this branch.
        If (mfblnCheckMaster(intBumonCount, intKamokuCount, strMsg)) Then
            frm = New frmEntryData
            ' Entry by Kessan の項目数にあわせる
            frm.Height = (25 - 4) * intKamokuCount + 131
            frm.Width = 100 * (intBumonCount + 1) + 96
            If frm.Width > 796 Then
                frm.Width = 796
                frm.Height = frm.Height + 17
            End If

            msubShowChildWindow(frm)
        Else
            MessageBox.Show(strMsg & System.Environment.NewLine & System.Environment.NewLine & "予めマスタ類を整備してください。", "確認", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub 目標予算登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 目標予算登録ToolStripMenuItem.Click
        Dim intBumonCount As Integer, intKamokuCount As Integer
        Dim strMsg As String = ""

        If (mfblnCheckMaster(intBumonCount, intKamokuCount, strMsg)) Then
            Dim objKessan As New cls決算月データ
            ' An empty settlement-month table opens the month entry dialog modally. Any result
            ' other than OK cancels the whole command. After OK the code continues without reading
            ' the data again.
            objKessan.ReadXml()

            ' 2010.03.11 決算月データが無ければ決算月登録画面へ遷移させる
            If objKessan.Rows.Count = 0 Then
                MessageBox.Show("決算月が未設定です。予め決算月を登録してください。", "決算月入力要求", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Using objFrmKessan As New frmEntryKessan
                    objFrmKessan.StartPosition = FormStartPosition.CenterScreen
                    If objFrmKessan.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                End Using
            End If

            Dim frm As New frmEntryYosan

            ' Entry by Kessan の項目数にあわせる
            frm.Height = (25 - 4) * intKamokuCount + 171
            frm.Width = 796

            msubShowChildWindow(frm)
        Else
            MessageBox.Show(strMsg & System.Environment.NewLine & System.Environment.NewLine & "予めマスタ類を整備してください。", "確認", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End If
    End Sub

#Region " マスター登録チェック "
    '========================================================================
    '処理概要：マスター登録チェック
    '---概要---------------------------------------------------------------
    '１．単語解説
    '
    '２．処理の説明（アルゴリズムなど）
    '
    '---備考---------------------------------------------------------------
    '
    '========================================================================
    Private Function mfblnCheckMaster(ByRef pintBumonCount As Integer, _
                                          ByRef pintKamokuCount As Integer, _
                                          ByRef pstrMsg As String) As Boolean

        Dim objBumon As New cls部門マスタ
        Dim objKamoku As New cls科目マスタ
        ' Either read can return Nothing. That case is treated the same as an empty table.
        Dim tblBumon As DataTable = objBumon.ReadXml
        Dim tblKamoku As DataTable = objKamoku.ReadXml
        Dim blnBumonExist, blnKamokuExists As Boolean

        '---チェック1:データが存在するか？------------------------------------
        '
        blnBumonExist = True
        If tblBumon Is Nothing Then
            blnBumonExist = False
        ElseIf tblBumon.Rows.Count = 0 Then
            blnBumonExist = False
        End If

        blnKamokuExists = True
        If tblKamoku Is Nothing Then
            blnKamokuExists = False
        ElseIf tblKamoku.Rows.Count <= 2 Then
            blnKamokuExists = False
        End If

        ' Select Case True takes the first case that holds. The both-missing case must come before
        ' the single checks, or it would report only the department master.
        Select Case True
            Case Not blnBumonExist And Not blnKamokuExists
                pstrMsg = "部門マスタ" & "　および　" & "科目マスタが未設定です。"
                Return False
            Case blnBumonExist = False
                pstrMsg = "部門マスタ未設定です。"
                Return False
            Case blnKamokuExists = False
                pstrMsg = "科目マスタが未設定です。"
                Return False
            Case Else
                pstrMsg = ""
                ' Row counts are returned only on success, and only then is the message cleared.
                pintBumonCount = tblBumon.Rows.Count
                pintKamokuCount = tblKamoku.Rows.Count
                Return True
        End Select
    End Function
#End Region

#Region " 月別収益性分析グラフメニュー項目クリック "
    Private Sub 月別収益性分析ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 月別収益性分析ToolStripMenuItem.Click
        Dim objFormGraphTsukibetsu As New frmGraphTsukibetsu
        msubShowChildWindow(objFormGraphTsukibetsu)
    End Sub
#End Region

#Region " 部門収益性分析グラフメニュー項目クリック "
    Private Sub 部門別収益性分析ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 部門別収益性分析ToolStripMenuItem.Click
        ' 2010.03.11 決算月データが無ければ決算月登録画面へ遷移させる
        Dim objKessan As New cls決算月データ
        objKessan.ReadXml()
        ' Same settlement-month check as the budget entry command. Cancelling the dialog means the
        ' graph is never opened.
        If objKessan.Rows.Count = 0 Then
            MessageBox.Show("決算月が未設定です。予め決算月を登録してください。", "決算月入力要求", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Using objFrmKessan As New frmEntryKessan
                objFrmKessan.StartPosition = FormStartPosition.CenterScreen
                If objFrmKessan.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
            End Using
        End If

        Dim objFormGraphNendo As New frmGraphNendo
        msubShowChildWindow(objFormGraphNendo)
    End Sub
#End Region

#Region " 子フォーム表示 "
    '========================================================================
    '処理概要：子ウィンドウを表示する
    '---概要---------------------------------------------------------------
    '１．単語解説
    '    a.主な変数
    '２．処理の説明（アルゴリズムなど）
    '
    '---備考---------------------------------------------------------------
    '
    '========================================================================
    Private Sub msubShowChildWindow(ByVal pfrm As Form)
        ' Making this form the MdiParent keeps the child inside the main window's client area.
        pfrm.MdiParent = Me
        ' Left centers the child horizontally. Top is the centered offset times 0.8, which places
        ' the child a little above center. For example, a client area of 1000×800 and a form of
        ' 600×400 give left 200 and top (400−200)×0.8 = 160. CInt rounds fractional results.
        pfrm.Left = CInt(Me.ClientSize.Width / 2 - pfrm.Width / 2)
        pfrm.Top = CInt((Me.ClientSize.Height / 2 - pfrm.Height / 2) * 0.8)
        ' A child larger than the client area would get a negative offset, so it is pinned to the
        ' top-left edge instead.
        If pfrm.Top < 0 Then pfrm.Top = 0
        If pfrm.Left < 0 Then pfrm.Left = 0
        pfrm.Show()
    End Sub
#End Region

End Class
