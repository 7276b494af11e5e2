<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.マスタ登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.部門マスタ登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.科目マスタ登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.予実績登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.決算期間登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.目標予算登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.実績登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.グラフ作成ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.月別収益性分析ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.部門別収益性分析ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.マスタ登録ToolStripMenuItem, Me.予実績登録ToolStripMenuItem, Me.グラフ作成ToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(749, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(66, 20)
        Me.FileMenu.Text = "ファイル(&F)"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ExitToolStripMenuItem.Text = "アプリケーションの終了(&X)"
        '
        'マスタ登録ToolStripMenuItem
        '
        Me.マスタ登録ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.部門マスタ登録ToolStripMenuItem, Me.科目マスタ登録ToolStripMenuItem})
        Me.マスタ登録ToolStripMenuItem.Name = "マスタ登録ToolStripMenuItem"
        Me.マスタ登録ToolStripMenuItem.Size = New System.Drawing.Size(67, 20)
        Me.マスタ登録ToolStripMenuItem.Text = "マスタ登録"
        '
        '部門マスタ登録ToolStripMenuItem
        '
        Me.部門マスタ登録ToolStripMenuItem.Name = "部門マスタ登録ToolStripMenuItem"
        Me.部門マスタ登録ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.部門マスタ登録ToolStripMenuItem.Text = "部門マスタ登録"
        '
        '科目マスタ登録ToolStripMenuItem
        '
        Me.科目マスタ登録ToolStripMenuItem.Name = "科目マスタ登録ToolStripMenuItem"
        Me.科目マスタ登録ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.科目マスタ登録ToolStripMenuItem.Text = "科目マスタ登録"
        '
        '予実績登録ToolStripMenuItem
        '
        Me.予実績登録ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.決算期間登録ToolStripMenuItem, Me.目標予算登録ToolStripMenuItem, Me.実績登録ToolStripMenuItem})
        Me.予実績登録ToolStripMenuItem.Name = "予実績登録ToolStripMenuItem"
        Me.予実績登録ToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.予実績登録ToolStripMenuItem.Text = "予実績登録"
        '
        '決算期間登録ToolStripMenuItem
        '
        Me.決算期間登録ToolStripMenuItem.Name = "決算期間登録ToolStripMenuItem"
        Me.決算期間登録ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.決算期間登録ToolStripMenuItem.Text = "決算期間登録"
        '
        '目標予算登録ToolStripMenuItem
        '
        Me.目標予算登録ToolStripMenuItem.Name = "目標予算登録ToolStripMenuItem"
        Me.目標予算登録ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.目標予算登録ToolStripMenuItem.Text = "目標予算登録"
        '
        '実績登録ToolStripMenuItem
        '
        Me.実績登録ToolStripMenuItem.Name = "実績登録ToolStripMenuItem"
        Me.実績登録ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.実績登録ToolStripMenuItem.Text = "実績登録"
        '
        'グラフ作成ToolStripMenuItem
        '
        Me.グラフ作成ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.月別収益性分析ToolStripMenuItem, Me.部門別収益性分析ToolStripMenuItem})
        Me.グラフ作成ToolStripMenuItem.Name = "グラフ作成ToolStripMenuItem"
        Me.グラフ作成ToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.グラフ作成ToolStripMenuItem.Text = "グラフ作成"
        '
        '月別収益性分析ToolStripMenuItem
        '
        Me.月別収益性分析ToolStripMenuItem.Name = "月別収益性分析ToolStripMenuItem"
        Me.月別収益性分析ToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.月別収益性分析ToolStripMenuItem.Text = "月別収益性分析グラフ"
        '
        '部門別収益性分析ToolStripMenuItem
        '
        Me.部門別収益性分析ToolStripMenuItem.Name = "部門別収益性分析ToolStripMenuItem"
        Me.部門別収益性分析ToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.部門別収益性分析ToolStripMenuItem.Text = "部門別収益性年間推移グラフ"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 455)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(749, 22)
        Me.StatusStrip.TabIndex = 7
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(29, 17)
        Me.ToolStripStatusLabel.Text = "状態"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(749, 477)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "frmMain"
        Me.Text = "収益性分析システム"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents マスタ登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 部門マスタ登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 科目マスタ登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 予実績登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 目標予算登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 実績登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents グラフ作成ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 月別収益性分析ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 部門別収益性分析ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 決算期間登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
