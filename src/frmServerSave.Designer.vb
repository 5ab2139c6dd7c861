Partial Public Class frmServerSave
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pbar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents intFilesize As System.Windows.Forms.TextBox
    Friend WithEvents txtMobileID As System.Windows.Forms.TextBox
    Friend WithEvents lblLzhName As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtAccount As System.Windows.Forms.TextBox
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnSelectFile = New System.Windows.Forms.Button
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtAccount = New System.Windows.Forms.TextBox
        Me.intFilesize = New System.Windows.Forms.TextBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pbar = New System.Windows.Forms.ProgressBar
        Me.lbl = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.txtMobileID = New System.Windows.Forms.TextBox
        Me.lblLzhName = New System.Windows.Forms.Label
        Me.Button5 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Location = New System.Drawing.Point(280, 496)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(80, 24)
        Me.btnSelectFile.TabIndex = 19
        Me.btnSelectFile.Text = "ファイル選択"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(96, 496)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(184, 19)
        Me.txtFileName.TabIndex = 17
        Me.txtFileName.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(384, 264)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "0"
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(8, 96)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(152, 19)
        Me.txtPassword.TabIndex = 15
        Me.txtPassword.Text = "YOUR_PASSWORD"
        '
        'txtAccount
        '
        Me.txtAccount.Enabled = False
        Me.txtAccount.Location = New System.Drawing.Point(8, 72)
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.Size = New System.Drawing.Size(152, 19)
        Me.txtAccount.TabIndex = 13
        Me.txtAccount.Text = "upload@ftp.example"
        '
        'intFilesize
        '
        Me.intFilesize.Location = New System.Drawing.Point(232, 280)
        Me.intFilesize.Name = "intFilesize"
        Me.intFilesize.Size = New System.Drawing.Size(152, 19)
        Me.intFilesize.TabIndex = 11
        Me.intFilesize.Text = "1"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(472, 16)
        Me.lblStatus.TabIndex = 20
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(0, 24)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(392, 16)
        Me.pbar.TabIndex = 21
        '
        'lbl
        '
        Me.lbl.Location = New System.Drawing.Point(176, 176)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(128, 24)
        Me.lbl.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(264, 248)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Label5"
        '
        'txtServerName
        '
        Me.txtServerName.Enabled = False
        Me.txtServerName.Location = New System.Drawing.Point(8, 48)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(72, 19)
        Me.txtServerName.TabIndex = 27
        Me.txtServerName.Text = "ftp.example"
        '
        'txtMobileID
        '
        Me.txtMobileID.Enabled = False
        Me.txtMobileID.Location = New System.Drawing.Point(8, 120)
        Me.txtMobileID.Name = "txtMobileID"
        Me.txtMobileID.Size = New System.Drawing.Size(152, 19)
        Me.txtMobileID.TabIndex = 28
        Me.txtMobileID.Text = ""
        '
        'lblLzhName
        '
        Me.lblLzhName.Location = New System.Drawing.Point(168, 136)
        Me.lblLzhName.Name = "lblLzhName"
        Me.lblLzhName.TabIndex = 31
        Me.lblLzhName.Text = "Label6"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(272, 48)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(192, 40)
        Me.Button5.TabIndex = 32
        Me.Button5.Text = "Button5"
        '
        'frmServerSave
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(392, 45)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.lblLzhName)
        Me.Controls.Add(Me.txtMobileID)
        Me.Controls.Add(Me.txtServerName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.pbar)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtAccount)
        Me.Controls.Add(Me.intFilesize)
        Me.Controls.Add(Me.btnSelectFile)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServerSave"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "沙羅サーバー保存ユーティリティ"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
