<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btn_start_chrome = New System.Windows.Forms.Button()
        Me.lbl_DownloadStatus = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btn_CancelDownload = New System.Windows.Forms.Button()
        Me.btn_StartDownload = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_installed = New System.Windows.Forms.Label()
        Me.lbl_version = New System.Windows.Forms.Label()
        Me.btn_unins = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btn_start_chrome
        '
        Me.btn_start_chrome.Location = New System.Drawing.Point(420, 315)
        Me.btn_start_chrome.Name = "btn_start_chrome"
        Me.btn_start_chrome.Size = New System.Drawing.Size(131, 47)
        Me.btn_start_chrome.TabIndex = 0
        Me.btn_start_chrome.Text = "Start Chrome"
        Me.btn_start_chrome.UseVisualStyleBackColor = True
        Me.btn_start_chrome.Visible = False
        '
        'lbl_DownloadStatus
        '
        Me.lbl_DownloadStatus.Location = New System.Drawing.Point(323, 75)
        Me.lbl_DownloadStatus.Name = "lbl_DownloadStatus"
        Me.lbl_DownloadStatus.Size = New System.Drawing.Size(216, 57)
        Me.lbl_DownloadStatus.TabIndex = 1
        Me.lbl_DownloadStatus.Text = "                      "
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(88, 135)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(723, 38)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        '
        'btn_CancelDownload
        '
        Me.btn_CancelDownload.Location = New System.Drawing.Point(450, 179)
        Me.btn_CancelDownload.Name = "btn_CancelDownload"
        Me.btn_CancelDownload.Size = New System.Drawing.Size(147, 35)
        Me.btn_CancelDownload.TabIndex = 3
        Me.btn_CancelDownload.Text = "Stop"
        Me.btn_CancelDownload.UseVisualStyleBackColor = True
        Me.btn_CancelDownload.Visible = False
        '
        'btn_StartDownload
        '
        Me.btn_StartDownload.Location = New System.Drawing.Point(249, 179)
        Me.btn_StartDownload.Name = "btn_StartDownload"
        Me.btn_StartDownload.Size = New System.Drawing.Size(147, 35)
        Me.btn_StartDownload.TabIndex = 4
        Me.btn_StartDownload.Text = "Start"
        Me.btn_StartDownload.UseVisualStyleBackColor = True
        Me.btn_StartDownload.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(388, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "                      "
        '
        'lbl_installed
        '
        Me.lbl_installed.AutoSize = True
        Me.lbl_installed.Location = New System.Drawing.Point(628, 75)
        Me.lbl_installed.Name = "lbl_installed"
        Me.lbl_installed.Size = New System.Drawing.Size(73, 13)
        Me.lbl_installed.TabIndex = 6
        Me.lbl_installed.Text = "                      "
        '
        'lbl_version
        '
        Me.lbl_version.Location = New System.Drawing.Point(628, 100)
        Me.lbl_version.Name = "lbl_version"
        Me.lbl_version.Size = New System.Drawing.Size(168, 22)
        Me.lbl_version.TabIndex = 7
        Me.lbl_version.Text = "                      "
        '
        'btn_unins
        '
        Me.btn_unins.Location = New System.Drawing.Point(366, 258)
        Me.btn_unins.Name = "btn_unins"
        Me.btn_unins.Size = New System.Drawing.Size(147, 35)
        Me.btn_unins.TabIndex = 8
        Me.btn_unins.Text = "unins"
        Me.btn_unins.UseVisualStyleBackColor = True
        Me.btn_unins.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(855, 341)
        Me.Controls.Add(Me.btn_unins)
        Me.Controls.Add(Me.lbl_version)
        Me.Controls.Add(Me.lbl_installed)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_StartDownload)
        Me.Controls.Add(Me.btn_CancelDownload)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lbl_DownloadStatus)
        Me.Controls.Add(Me.btn_start_chrome)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Chrome Installer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_start_chrome As System.Windows.Forms.Button
    Friend WithEvents lbl_DownloadStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btn_CancelDownload As System.Windows.Forms.Button
    Friend WithEvents btn_StartDownload As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_installed As System.Windows.Forms.Label
    Friend WithEvents lbl_version As System.Windows.Forms.Label
    Friend WithEvents btn_unins As System.Windows.Forms.Button

End Class
