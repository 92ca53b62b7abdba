<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chbExcelUI = New System.Windows.Forms.CheckBox()
        Me.chbWordUI = New System.Windows.Forms.CheckBox()
        Me.chbPPTUI = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chbExcelSetting = New System.Windows.Forms.CheckBox()
        Me.chbWordSetting = New System.Windows.Forms.CheckBox()
        Me.chbPPTSetting = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.Location = New System.Drawing.Point(128, 230)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 33)
        Me.btnOK.TabIndex = 14
        Me.btnOK.TabStop = False
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(226, 230)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 33)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.TabStop = False
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chbExcelUI
        '
        Me.chbExcelUI.AutoSize = True
        Me.chbExcelUI.Checked = True
        Me.chbExcelUI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbExcelUI.Location = New System.Drawing.Point(33, 28)
        Me.chbExcelUI.Name = "chbExcelUI"
        Me.chbExcelUI.Size = New System.Drawing.Size(145, 23)
        Me.chbExcelUI.TabIndex = 16
        Me.chbExcelUI.Text = "配置快速访问工具栏"
        Me.chbExcelUI.UseVisualStyleBackColor = True
        '
        'chbWordUI
        '
        Me.chbWordUI.AutoSize = True
        Me.chbWordUI.Checked = True
        Me.chbWordUI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbWordUI.Location = New System.Drawing.Point(33, 28)
        Me.chbWordUI.Name = "chbWordUI"
        Me.chbWordUI.Size = New System.Drawing.Size(145, 23)
        Me.chbWordUI.TabIndex = 17
        Me.chbWordUI.Text = "配置快速访问工具栏"
        Me.chbWordUI.UseVisualStyleBackColor = True
        '
        'chbPPTUI
        '
        Me.chbPPTUI.AutoSize = True
        Me.chbPPTUI.Checked = True
        Me.chbPPTUI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbPPTUI.Location = New System.Drawing.Point(33, 28)
        Me.chbPPTUI.Name = "chbPPTUI"
        Me.chbPPTUI.Size = New System.Drawing.Size(145, 23)
        Me.chbPPTUI.TabIndex = 18
        Me.chbPPTUI.Text = "配置快速访问工具栏"
        Me.chbPPTUI.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chbExcelSetting)
        Me.GroupBox1.Controls.Add(Me.chbExcelUI)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(410, 66)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Excel"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chbWordSetting)
        Me.GroupBox2.Controls.Add(Me.chbWordUI)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 84)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(410, 66)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Word"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chbPPTSetting)
        Me.GroupBox3.Controls.Add(Me.chbPPTUI)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 156)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(410, 66)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Powerpoint"
        '
        'chbExcelSetting
        '
        Me.chbExcelSetting.AutoSize = True
        Me.chbExcelSetting.Checked = True
        Me.chbExcelSetting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbExcelSetting.Location = New System.Drawing.Point(276, 28)
        Me.chbExcelSetting.Name = "chbExcelSetting"
        Me.chbExcelSetting.Size = New System.Drawing.Size(80, 23)
        Me.chbExcelSetting.TabIndex = 17
        Me.chbExcelSetting.Text = "程序优化"
        Me.chbExcelSetting.UseVisualStyleBackColor = True
        '
        'chbWordSetting
        '
        Me.chbWordSetting.AutoSize = True
        Me.chbWordSetting.Checked = True
        Me.chbWordSetting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbWordSetting.Location = New System.Drawing.Point(276, 28)
        Me.chbWordSetting.Name = "chbWordSetting"
        Me.chbWordSetting.Size = New System.Drawing.Size(80, 23)
        Me.chbWordSetting.TabIndex = 18
        Me.chbWordSetting.Text = "程序优化"
        Me.chbWordSetting.UseVisualStyleBackColor = True
        '
        'chbPPTSetting
        '
        Me.chbPPTSetting.AutoSize = True
        Me.chbPPTSetting.Checked = True
        Me.chbPPTSetting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbPPTSetting.Location = New System.Drawing.Point(276, 28)
        Me.chbPPTSetting.Name = "chbPPTSetting"
        Me.chbPPTSetting.Size = New System.Drawing.Size(80, 23)
        Me.chbPPTSetting.TabIndex = 19
        Me.chbPPTSetting.Text = "程序优化"
        Me.chbPPTSetting.UseVisualStyleBackColor = True
        '
        'frmSetting
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(438, 271)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "安装优化选项"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chbExcelUI As System.Windows.Forms.CheckBox
    Friend WithEvents chbWordUI As System.Windows.Forms.CheckBox
    Friend WithEvents chbPPTUI As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chbExcelSetting As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chbWordSetting As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chbPPTSetting As System.Windows.Forms.CheckBox
End Class
