<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEntryYosan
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoTate = New System.Windows.Forms.RadioButton
        Me.rdoYoko = New System.Windows.Forms.RadioButton
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.lblNendo = New System.Windows.Forms.Label
        Me.txtYY = New System.Windows.Forms.TextBox
        Me.cboBumon = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.gdvTotal = New CalbeTo.DataGridViewEx
        Me.gdv = New CalbeTo.DataGridViewEx
        Me.GroupBox1.SuspendLayout()
        CType(Me.gdvTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.rdoTate)
        Me.GroupBox1.Controls.Add(Me.rdoYoko)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(342, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(132, 28)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enterキー移動方向"
        '
        'rdoTate
        '
        Me.rdoTate.AutoSize = True
        Me.rdoTate.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoTate.Location = New System.Drawing.Point(68, 12)
        Me.rdoTate.Name = "rdoTate"
        Me.rdoTate.Size = New System.Drawing.Size(56, 15)
        Me.rdoTate.TabIndex = 1
        Me.rdoTate.Text = "縦方向"
        Me.rdoTate.UseVisualStyleBackColor = True
        '
        'rdoYoko
        '
        Me.rdoYoko.AutoSize = True
        Me.rdoYoko.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoYoko.Location = New System.Drawing.Point(8, 12)
        Me.rdoYoko.Name = "rdoYoko"
        Me.rdoYoko.Size = New System.Drawing.Size(56, 15)
        Me.rdoYoko.TabIndex = 0
        Me.rdoYoko.Text = "横方向"
        Me.rdoYoko.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(238, 140)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 15
        Me.btnUpdate.TabStop = False
        Me.btnUpdate.Text = "登録"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(398, 140)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 17
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(318, 140)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 16
        Me.btnDelete.TabStop = False
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblNendo
        '
        Me.lblNendo.AutoSize = True
        Me.lblNendo.Location = New System.Drawing.Point(48, 12)
        Me.lblNendo.Name = "lblNendo"
        Me.lblNendo.Size = New System.Drawing.Size(29, 12)
        Me.lblNendo.TabIndex = 18
        Me.lblNendo.Text = "年度"
        '
        'txtYY
        '
        Me.txtYY.Location = New System.Drawing.Point(8, 8)
        Me.txtYY.MaxLength = 4
        Me.txtYY.Name = "txtYY"
        Me.txtYY.Size = New System.Drawing.Size(36, 19)
        Me.txtYY.TabIndex = 12
        '
        'cboBumon
        '
        Me.cboBumon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBumon.FormattingEnabled = True
        Me.cboBumon.Location = New System.Drawing.Point(128, 8)
        Me.cboBumon.Name = "cboBumon"
        Me.cboBumon.Size = New System.Drawing.Size(156, 20)
        Me.cboBumon.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "部門"
        '
        'gdvTotal
        '
        Me.gdvTotal.AllowUserToAddRows = False
        Me.gdvTotal.AllowUserToDeleteRows = False
        Me.gdvTotal.AllowUserToResizeColumns = False
        Me.gdvTotal.AllowUserToResizeRows = False
        Me.gdvTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gdvTotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gdvTotal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gdvTotal.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gdvTotal.Enabled = False
        Me.gdvTotal.EnterEQTab = False
        Me.gdvTotal.Location = New System.Drawing.Point(376, 44)
        Me.gdvTotal.Name = "gdvTotal"
        Me.gdvTotal.ReadOnly = True
        Me.gdvTotal.RowHeadersVisible = False
        Me.gdvTotal.RowTemplate.Height = 21
        Me.gdvTotal.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.gdvTotal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.gdvTotal.Size = New System.Drawing.Size(101, 55)
        Me.gdvTotal.TabIndex = 23
        '
        'gdv
        '
        Me.gdv.AllowUserToAddRows = False
        Me.gdv.AllowUserToDeleteRows = False
        Me.gdv.AllowUserToResizeColumns = False
        Me.gdv.AllowUserToResizeRows = False
        Me.gdv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gdv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gdv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gdv.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gdv.EnterEQTab = True
        Me.gdv.Location = New System.Drawing.Point(4, 44)
        Me.gdv.Name = "gdv"
        Me.gdv.RowHeadersVisible = False
        Me.gdv.RowTemplate.Height = 21
        Me.gdv.Size = New System.Drawing.Size(371, 72)
        Me.gdv.TabIndex = 14
        '
        'frmEntryYosan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 174)
        Me.Controls.Add(Me.gdvTotal)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboBumon)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblNendo)
        Me.Controls.Add(Me.txtYY)
        Me.Controls.Add(Me.gdv)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmEntryYosan"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "目標予算登録"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.gdvTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoTate As System.Windows.Forms.RadioButton
    Friend WithEvents rdoYoko As System.Windows.Forms.RadioButton
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblNendo As System.Windows.Forms.Label
    Friend WithEvents txtYY As System.Windows.Forms.TextBox
    Friend WithEvents gdv As CalbeTo.DataGridViewEx
    Friend WithEvents cboBumon As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gdvTotal As CalbeTo.DataGridViewEx
End Class
