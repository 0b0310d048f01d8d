Partial Class FrmLogin
    Inherits System.Windows.Forms.Form

    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(24, 24)
        Me.label1.Size = New System.Drawing.Size(64, 23)
        Me.label1.Text = "用户名:"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(24, 56)
        Me.label2.Size = New System.Drawing.Size(64, 23)
        Me.label2.Text = "密码:"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(96, 24)
        Me.txtUser.Size = New System.Drawing.Size(160, 21)
        Me.txtUser.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(96, 56)
        Me.txtPassword.PasswordChar = "*"c
        Me.txtPassword.Size = New System.Drawing.Size(160, 21)
        Me.txtPassword.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(96, 96)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "登陆"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(184, 96)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        '
        'FrmLogin
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(288, 136)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "远程登陆"
        Me.ResumeLayout(False)

    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        GlobalFunction.mRet = "-1"
    End Sub

End Class
