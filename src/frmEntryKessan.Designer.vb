<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntryKessan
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
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblKessantsuki = New System.Windows.Forms.Label
        Me.txtMM = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.rdoKishu = New System.Windows.Forms.RadioButton
        Me.rdoKimatsu = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(284, 108)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 18
        Me.btnUpdate.TabStop = False
        Me.btnUpdate.Text = "登録"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(368, 108)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 19
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblKessantsuki
        '
        Me.lblKessantsuki.AutoSize = True
        Me.lblKessantsuki.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKessantsuki.Location = New System.Drawing.Point(36, 20)
        Me.lblKessantsuki.Name = "lblKessantsuki"
        Me.lblKessantsuki.Size = New System.Drawing.Size(49, 13)
        Me.lblKessantsuki.TabIndex = 21
        Me.lblKessantsuki.Text = "決算月"
        '
        'txtMM
        '
        Me.txtMM.Location = New System.Drawing.Point(100, 16)
        Me.txtMM.MaxLength = 2
        Me.txtMM.Name = "txtMM"
        Me.txtMM.Size = New System.Drawing.Size(36, 19)
        Me.txtMM.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(36, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "年度は"
        '
        'rdoKishu
        '
        Me.rdoKishu.AutoSize = True
        Me.rdoKishu.Checked = True
        Me.rdoKishu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoKishu.Location = New System.Drawing.Point(100, 52)
        Me.rdoKishu.Name = "rdoKishu"
        Me.rdoKishu.Size = New System.Drawing.Size(352, 16)
        Me.rdoKishu.TabIndex = 23
        Me.rdoKishu.TabStop = True
        Me.rdoKishu.Text = "期首月の年 (例：2009/04～2010/03を2009年度とする場合)"
        Me.rdoKishu.UseVisualStyleBackColor = True
        '
        'rdoKimatsu
        '
        Me.rdoKimatsu.AutoSize = True
        Me.rdoKimatsu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoKimatsu.Location = New System.Drawing.Point(100, 76)
        Me.rdoKimatsu.Name = "rdoKimatsu"
        Me.rdoKimatsu.Size = New System.Drawing.Size(352, 16)
        Me.rdoKimatsu.TabIndex = 24
        Me.rdoKimatsu.Text = "期末月の年 (例：2009/12～2010/11を2010年度とする場合)"
        Me.rdoKimatsu.UseVisualStyleBackColor = True
        '
        'frmEntryKessan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 143)
        Me.Controls.Add(Me.rdoKimatsu)
        Me.Controls.Add(Me.rdoKishu)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblKessantsuki)
        Me.Controls.Add(Me.txtMM)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEntryKessan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "決算月入力"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblKessantsuki As System.Windows.Forms.Label
    Friend WithEvents txtMM As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdoKishu As System.Windows.Forms.RadioButton
    Friend WithEvents rdoKimatsu As System.Windows.Forms.RadioButton
End Class
