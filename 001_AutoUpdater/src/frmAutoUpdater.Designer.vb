<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoUpdater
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoUpdater))
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.label3 = New System.Windows.Forms.Label()
        Me.icon_notify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHideMe = New System.Windows.Forms.Button()
        Me.lblNewVersion = New System.Windows.Forms.Label()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pictureBox1
        '
        resources.ApplyResources(Me.pictureBox1, "pictureBox1")
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.TabStop = False
        '
        'progressBar1
        '
        resources.ApplyResources(Me.progressBar1, "progressBar1")
        Me.progressBar1.Name = "progressBar1"
        '
        'label3
        '
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'icon_notify
        '
        Me.icon_notify.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        resources.ApplyResources(Me.icon_notify, "icon_notify")
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHideMe
        '
        resources.ApplyResources(Me.btnHideMe, "btnHideMe")
        Me.btnHideMe.Name = "btnHideMe"
        Me.btnHideMe.UseVisualStyleBackColor = True
        '
        'lblNewVersion
        '
        resources.ApplyResources(Me.lblNewVersion, "lblNewVersion")
        Me.lblNewVersion.Name = "lblNewVersion"
        '
        'frmAutoUpdater
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lblNewVersion)
        Me.Controls.Add(Me.btnHideMe)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.pictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmAutoUpdater"
        Me.TopMost = True
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents progressBar1 As System.Windows.Forms.ProgressBar
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents icon_notify As System.Windows.Forms.NotifyIcon
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHideMe As System.Windows.Forms.Button
    Private WithEvents lblNewVersion As System.Windows.Forms.Label
End Class
