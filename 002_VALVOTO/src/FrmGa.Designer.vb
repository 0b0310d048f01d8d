Partial Public Class FrmGa
    Inherits System.Windows.Forms.UserControl

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '必需的设计器变量
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents EditPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCreateGa As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents errtip As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.EditPanel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCreateGa = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.errtip = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditPanel
        '
        Me.EditPanel.AutoScroll = True
        Me.EditPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditPanel.Location = New System.Drawing.Point(0, 32)
        Me.EditPanel.Name = "EditPanel"
        Me.EditPanel.Size = New System.Drawing.Size(520, 368)
        Me.EditPanel.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnCreateGa)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 400)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(520, 32)
        Me.Panel1.TabIndex = 8
        '
        'btnCreateGa
        '
        Me.btnCreateGa.Location = New System.Drawing.Point(272, 8)
        Me.btnCreateGa.Name = "btnCreateGa"
        Me.btnCreateGa.Size = New System.Drawing.Size(104, 23)
        Me.btnCreateGa.TabIndex = 7
        Me.btnCreateGa.Text = "创建客户反馈"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.errtip)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(520, 32)
        Me.Panel2.TabIndex = 9
        '
        'errtip
        '
        Me.errtip.ForeColor = System.Drawing.Color.Red
        Me.errtip.Location = New System.Drawing.Point(16, 8)
        Me.errtip.Name = "errtip"
        Me.errtip.Size = New System.Drawing.Size(488, 23)
        Me.errtip.TabIndex = 0
        Me.errtip.Text = "新建客户反馈   更新信息："
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(400, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消"
        '
        'FrmGa
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.EditPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FrmGa"
        Me.Size = New System.Drawing.Size(520, 432)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
