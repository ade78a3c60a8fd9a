Partial Class clsLogin
    Inherits System.Windows.Forms.Form

    'Form 覆写 Dispose 以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents labLogin As System.Windows.Forms.Label
	Friend WithEvents labError As System.Windows.Forms.Label
	Friend WithEvents tbxLoginPassword As System.Windows.Forms.TextBox
	Friend WithEvents img50x17 As System.Windows.Forms.ImageList

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
	Friend WithEvents labHints As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(clsLogin))
		Me.labLogin = New System.Windows.Forms.Label()
		Me.tbxLoginPassword = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.labError = New System.Windows.Forms.Label()
		Me.img50x17 = New System.Windows.Forms.ImageList(Me.components)
		Me.labHints = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'labLogin
		'
		Me.labLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.labLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labLogin.ForeColor = System.Drawing.Color.Blue
		Me.labLogin.Location = New System.Drawing.Point(5, 0)
		Me.labLogin.Name = "labLogin"
		Me.labLogin.Size = New System.Drawing.Size(104, 16)
		Me.labLogin.TabIndex = 2
		Me.labLogin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.labLogin.UseMnemonic = False
		'
		'tbxLoginPassword
		'
		Me.tbxLoginPassword.AutoSize = False
		Me.tbxLoginPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tbxLoginPassword.Location = New System.Drawing.Point(5, 16)
		Me.tbxLoginPassword.Name = "tbxLoginPassword"
        Me.tbxLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxLoginPassword.Size = New System.Drawing.Size(227, 20)
		Me.tbxLoginPassword.TabIndex = 0
        Me.tbxLoginPassword.Text = ""
		Me.tbxLoginPassword.WordWrap = False
		'
		'btnOK
		'
		Me.btnOK.BackColor = System.Drawing.SystemColors.Control
		Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
		Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnOK.Location = New System.Drawing.Point(180, 56)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(52, 19)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		'
		'labError
		'
		Me.labError.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.labError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labError.ForeColor = System.Drawing.Color.Red
		Me.labError.Location = New System.Drawing.Point(3, 40)
		Me.labError.Name = "labError"
		Me.labError.Size = New System.Drawing.Size(227, 14)
		Me.labError.TabIndex = 3
		Me.labError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.labError.UseMnemonic = False
		'
		'img50x17
		'
        Me.img50x17.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.img50x17.ImageSize = New System.Drawing.Size(50, 17)
        Me.img50x17.ImageStream = CType(resources.GetObject("img50x17.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img50x17.TransparentColor = System.Drawing.Color.Transparent
        '
        'labHints
        '
        Me.labHints.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labHints.ForeColor = System.Drawing.Color.Green
        Me.labHints.Location = New System.Drawing.Point(205, 0)
        Me.labHints.Name = "labHints"
        Me.labHints.Size = New System.Drawing.Size(33, 16)
        Me.labHints.TabIndex = 4
        Me.labHints.UseMnemonic = False
        Me.labHints.Visible = False
        '
        'clsLogin
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(237, 80)
        Me.Controls.Add(Me.labHints)
        Me.Controls.Add(Me.labError)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbxLoginPassword)
        Me.Controls.Add(Me.labLogin)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
