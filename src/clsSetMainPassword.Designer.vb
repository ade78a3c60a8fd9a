Partial Friend Class clsSetMainPassword
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents labError As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbxLoginPassword As System.Windows.Forms.TextBox
    Friend WithEvents labInstruction As System.Windows.Forms.Label
    Friend WithEvents labPassword As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tbxConfirm As System.Windows.Forms.TextBox
    Friend WithEvents img50x17 As System.Windows.Forms.ImageList
    Friend WithEvents labConfirm As System.Windows.Forms.Label
    Friend WithEvents labHints As System.Windows.Forms.Label
    Friend WithEvents tbxHints As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(clsSetMainPassword))
        Me.labError = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.tbxLoginPassword = New System.Windows.Forms.TextBox
        Me.labInstruction = New System.Windows.Forms.Label
        Me.labPassword = New System.Windows.Forms.Label
        Me.labConfirm = New System.Windows.Forms.Label
        Me.tbxConfirm = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.img50x17 = New System.Windows.Forms.ImageList(Me.components)
        Me.labHints = New System.Windows.Forms.Label
        Me.tbxHints = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'labError
        '
        Me.labError.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labError.ForeColor = System.Drawing.Color.Red
        Me.labError.Location = New System.Drawing.Point(3, 162)
        Me.labError.Name = "labError"
        Me.labError.Size = New System.Drawing.Size(231, 14)
        Me.labError.TabIndex = 7
        Me.labError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labError.UseMnemonic = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(180, 179)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(52, 19)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'tbxLoginPassword
        '
        Me.tbxLoginPassword.AutoSize = False
        Me.tbxLoginPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginPassword.Location = New System.Drawing.Point(5, 55)
        Me.tbxLoginPassword.Name = "tbxLoginPassword"
        Me.tbxLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxLoginPassword.Size = New System.Drawing.Size(227, 20)
        Me.tbxLoginPassword.TabIndex = 0
        Me.tbxLoginPassword.Text = ""
        Me.tbxLoginPassword.WordWrap = False
        '
        'labInstruction
        '
        Me.labInstruction.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labInstruction.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labInstruction.ForeColor = System.Drawing.Color.Black
        Me.labInstruction.Location = New System.Drawing.Point(5, 8)
        Me.labInstruction.Name = "labInstruction"
        Me.labInstruction.Size = New System.Drawing.Size(226, 27)
        Me.labInstruction.TabIndex = 4
        Me.labInstruction.UseMnemonic = False
        '
        'labPassword
        '
        Me.labPassword.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPassword.ForeColor = System.Drawing.Color.Blue
        Me.labPassword.Location = New System.Drawing.Point(5, 40)
        Me.labPassword.Name = "labPassword"
        Me.labPassword.Size = New System.Drawing.Size(226, 14)
        Me.labPassword.TabIndex = 5
        Me.labPassword.UseMnemonic = False
        '
        'labConfirm
        '
        Me.labConfirm.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labConfirm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labConfirm.ForeColor = System.Drawing.Color.Blue
        Me.labConfirm.Location = New System.Drawing.Point(5, 80)
        Me.labConfirm.Name = "labConfirm"
        Me.labConfirm.Size = New System.Drawing.Size(226, 14)
        Me.labConfirm.TabIndex = 6
        Me.labConfirm.UseMnemonic = False
        '
        'tbxConfirm
        '
        Me.tbxConfirm.AutoSize = False
        Me.tbxConfirm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxConfirm.Location = New System.Drawing.Point(5, 95)
        Me.tbxConfirm.Name = "tbxConfirm"
        Me.tbxConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxConfirm.Size = New System.Drawing.Size(227, 20)
        Me.tbxConfirm.TabIndex = 1
        Me.tbxConfirm.Text = ""
        Me.tbxConfirm.WordWrap = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(124, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(52, 19)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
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
        Me.labHints.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labHints.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHints.ForeColor = System.Drawing.Color.Blue
        Me.labHints.Location = New System.Drawing.Point(5, 120)
        Me.labHints.Name = "labHints"
        Me.labHints.Size = New System.Drawing.Size(226, 14)
        Me.labHints.TabIndex = 8
        Me.labHints.UseMnemonic = False
        '
        'tbxHints
        '
        Me.tbxHints.AutoSize = False
        Me.tbxHints.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxHints.Location = New System.Drawing.Point(5, 135)
        Me.tbxHints.MaxLength = 40
        Me.tbxHints.Name = "tbxHints"
        Me.tbxHints.Size = New System.Drawing.Size(227, 20)
        Me.tbxHints.TabIndex = 9
        Me.tbxHints.Text = ""
        Me.tbxHints.WordWrap = False
        '
        'clsSetMainPassword
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(237, 204)
        Me.ControlBox = False
        Me.Controls.Add(Me.tbxHints)
        Me.Controls.Add(Me.labHints)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.labConfirm)
        Me.Controls.Add(Me.tbxConfirm)
        Me.Controls.Add(Me.labPassword)
        Me.Controls.Add(Me.labError)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbxLoginPassword)
        Me.Controls.Add(Me.labInstruction)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsSetMainPassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Login Password"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
