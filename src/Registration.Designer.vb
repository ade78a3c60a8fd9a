Partial Class Registration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents panReg As System.Windows.Forms.Panel
    Friend WithEvents rtbRegNote As System.Windows.Forms.RichTextBox
    Friend WithEvents lnkRegObnoVio As System.Windows.Forms.LinkLabel
    Friend WithEvents labRegError As System.Windows.Forms.Label
    Friend WithEvents labRegKey As System.Windows.Forms.Label
    Friend WithEvents labRegCompany As System.Windows.Forms.Label
    Friend WithEvents labRegName As System.Windows.Forms.Label
    Friend WithEvents tbxRegKey4 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey3 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey2 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegKey1 As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegCompany As System.Windows.Forms.TextBox
    Friend WithEvents tbxRegName As System.Windows.Forms.TextBox
    Friend WithEvents btnRegCancel As System.Windows.Forms.Button
    Friend WithEvents labReg As System.Windows.Forms.Label
    Friend WithEvents btnRegOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.panReg = New System.Windows.Forms.Panel
        Me.rtbRegNote = New System.Windows.Forms.RichTextBox
        Me.lnkRegObnoVio = New System.Windows.Forms.LinkLabel
        Me.labRegError = New System.Windows.Forms.Label
        Me.labRegKey = New System.Windows.Forms.Label
        Me.labRegCompany = New System.Windows.Forms.Label
        Me.labRegName = New System.Windows.Forms.Label
        Me.tbxRegKey4 = New System.Windows.Forms.TextBox
        Me.tbxRegKey3 = New System.Windows.Forms.TextBox
        Me.tbxRegKey2 = New System.Windows.Forms.TextBox
        Me.tbxRegKey1 = New System.Windows.Forms.TextBox
        Me.tbxRegCompany = New System.Windows.Forms.TextBox
        Me.tbxRegName = New System.Windows.Forms.TextBox
        Me.btnRegCancel = New System.Windows.Forms.Button
        Me.labReg = New System.Windows.Forms.Label
        Me.btnRegOK = New System.Windows.Forms.Button
        Me.panReg.SuspendLayout()
        Me.SuspendLayout()
        '
        'panReg
        '
        Me.panReg.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.panReg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panReg.Controls.Add(Me.rtbRegNote)
        Me.panReg.Controls.Add(Me.lnkRegObnoVio)
        Me.panReg.Controls.Add(Me.labRegError)
        Me.panReg.Controls.Add(Me.labRegKey)
        Me.panReg.Controls.Add(Me.labRegCompany)
        Me.panReg.Controls.Add(Me.labRegName)
        Me.panReg.Controls.Add(Me.tbxRegKey4)
        Me.panReg.Controls.Add(Me.tbxRegKey3)
        Me.panReg.Controls.Add(Me.tbxRegKey2)
        Me.panReg.Controls.Add(Me.tbxRegKey1)
        Me.panReg.Controls.Add(Me.tbxRegCompany)
        Me.panReg.Controls.Add(Me.tbxRegName)
        Me.panReg.Controls.Add(Me.btnRegCancel)
        Me.panReg.Controls.Add(Me.labReg)
        Me.panReg.Controls.Add(Me.btnRegOK)
        Me.panReg.Location = New System.Drawing.Point(4, 4)
        Me.panReg.Name = "panReg"
        Me.panReg.Size = New System.Drawing.Size(241, 266)
        Me.panReg.TabIndex = 32
        '
        'rtbRegNote
        '
        Me.rtbRegNote.BackColor = System.Drawing.Color.FromArgb(CType(128, Byte), CType(128, Byte), CType(255, Byte))
        Me.rtbRegNote.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbRegNote.DetectUrls = False
        Me.rtbRegNote.ForeColor = System.Drawing.Color.White
        Me.rtbRegNote.Location = New System.Drawing.Point(8, 32)
        Me.rtbRegNote.Name = "rtbRegNote"
        Me.rtbRegNote.ReadOnly = True
        Me.rtbRegNote.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtbRegNote.Size = New System.Drawing.Size(222, 66)
        Me.rtbRegNote.TabIndex = 62
        Me.rtbRegNote.TabStop = False
        Me.rtbRegNote.Text = ""
        '
        'lnkRegObnoVio
        '
        Me.lnkRegObnoVio.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.lnkRegObnoVio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkRegObnoVio.Location = New System.Drawing.Point(9, 240)
        Me.lnkRegObnoVio.Name = "lnkRegObnoVio"
        Me.lnkRegObnoVio.Size = New System.Drawing.Size(100, 15)
        Me.lnkRegObnoVio.TabIndex = 60
        Me.lnkRegObnoVio.TabStop = True
        Me.lnkRegObnoVio.Text = "www.obnovio.net"
        '
        'labRegError
        '
        Me.labRegError.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labRegError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegError.ForeColor = System.Drawing.Color.Red
        Me.labRegError.Location = New System.Drawing.Point(8, 221)
        Me.labRegError.Name = "labRegError"
        Me.labRegError.Size = New System.Drawing.Size(222, 14)
        Me.labRegError.TabIndex = 58
        Me.labRegError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.labRegError.UseMnemonic = False
        '
        'labRegKey
        '
        Me.labRegKey.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labRegKey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegKey.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.labRegKey.Location = New System.Drawing.Point(8, 181)
        Me.labRegKey.Name = "labRegKey"
        Me.labRegKey.Size = New System.Drawing.Size(226, 14)
        Me.labRegKey.TabIndex = 56
        Me.labRegKey.UseMnemonic = False
        '
        'labRegCompany
        '
        Me.labRegCompany.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labRegCompany.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegCompany.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.labRegCompany.Location = New System.Drawing.Point(8, 142)
        Me.labRegCompany.Name = "labRegCompany"
        Me.labRegCompany.Size = New System.Drawing.Size(222, 14)
        Me.labRegCompany.TabIndex = 55
        Me.labRegCompany.UseMnemonic = False
        '
        'labRegName
        '
        Me.labRegName.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labRegName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labRegName.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.labRegName.Location = New System.Drawing.Point(8, 102)
        Me.labRegName.Name = "labRegName"
        Me.labRegName.Size = New System.Drawing.Size(222, 14)
        Me.labRegName.TabIndex = 54
        Me.labRegName.UseMnemonic = False
        '
        'tbxRegKey4
        '
        Me.tbxRegKey4.AutoSize = False
        Me.tbxRegKey4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey4.Location = New System.Drawing.Point(173, 196)
        Me.tbxRegKey4.MaxLength = 6
        Me.tbxRegKey4.Name = "tbxRegKey4"
        Me.tbxRegKey4.Size = New System.Drawing.Size(57, 20)
        Me.tbxRegKey4.TabIndex = 5
        Me.tbxRegKey4.Text = ""
        Me.tbxRegKey4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey4.WordWrap = False
        '
        'tbxRegKey3
        '
        Me.tbxRegKey3.AutoSize = False
        Me.tbxRegKey3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey3.Location = New System.Drawing.Point(118, 196)
        Me.tbxRegKey3.MaxLength = 6
        Me.tbxRegKey3.Name = "tbxRegKey3"
        Me.tbxRegKey3.Size = New System.Drawing.Size(57, 20)
        Me.tbxRegKey3.TabIndex = 4
        Me.tbxRegKey3.Text = ""
        Me.tbxRegKey3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey3.WordWrap = False
        '
        'tbxRegKey2
        '
        Me.tbxRegKey2.AutoSize = False
        Me.tbxRegKey2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey2.Location = New System.Drawing.Point(63, 196)
        Me.tbxRegKey2.MaxLength = 6
        Me.tbxRegKey2.Name = "tbxRegKey2"
        Me.tbxRegKey2.Size = New System.Drawing.Size(57, 20)
        Me.tbxRegKey2.TabIndex = 3
        Me.tbxRegKey2.Text = ""
        Me.tbxRegKey2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey2.WordWrap = False
        '
        'tbxRegKey1
        '
        Me.tbxRegKey1.AutoSize = False
        Me.tbxRegKey1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegKey1.Location = New System.Drawing.Point(8, 196)
        Me.tbxRegKey1.MaxLength = 6
        Me.tbxRegKey1.Name = "tbxRegKey1"
        Me.tbxRegKey1.Size = New System.Drawing.Size(57, 20)
        Me.tbxRegKey1.TabIndex = 2
        Me.tbxRegKey1.Text = ""
        Me.tbxRegKey1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbxRegKey1.WordWrap = False
        '
        'tbxRegCompany
        '
        Me.tbxRegCompany.AutoSize = False
        Me.tbxRegCompany.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegCompany.Location = New System.Drawing.Point(8, 157)
        Me.tbxRegCompany.Name = "tbxRegCompany"
        Me.tbxRegCompany.Size = New System.Drawing.Size(222, 20)
        Me.tbxRegCompany.TabIndex = 1
        Me.tbxRegCompany.Text = ""
        Me.tbxRegCompany.WordWrap = False
        '
        'tbxRegName
        '
        Me.tbxRegName.AutoSize = False
        Me.tbxRegName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxRegName.Location = New System.Drawing.Point(8, 117)
        Me.tbxRegName.Name = "tbxRegName"
        Me.tbxRegName.Size = New System.Drawing.Size(222, 20)
        Me.tbxRegName.TabIndex = 0
        Me.tbxRegName.Text = ""
        Me.tbxRegName.WordWrap = False
        '
        'btnRegCancel
        '
        Me.btnRegCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegCancel.Location = New System.Drawing.Point(123, 238)
        Me.btnRegCancel.Name = "btnRegCancel"
        Me.btnRegCancel.Size = New System.Drawing.Size(52, 19)
        Me.btnRegCancel.TabIndex = 6
        Me.btnRegCancel.Text = "Cancel"
        '
        'labReg
        '
        Me.labReg.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.labReg.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labReg.ForeColor = System.Drawing.Color.Blue
        Me.labReg.Location = New System.Drawing.Point(8, 8)
        Me.labReg.Name = "labReg"
        Me.labReg.Size = New System.Drawing.Size(222, 19)
        Me.labReg.TabIndex = 39
        Me.labReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labReg.UseMnemonic = False
        '
        'btnRegOK
        '
        Me.btnRegOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegOK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegOK.Location = New System.Drawing.Point(179, 238)
        Me.btnRegOK.Name = "btnRegOK"
        Me.btnRegOK.Size = New System.Drawing.Size(52, 19)
        Me.btnRegOK.TabIndex = 7
        Me.btnRegOK.Text = "OK"
        '
        'Registration
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(248, 274)
        Me.ControlBox = False
        Me.Controls.Add(Me.panReg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Registration"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registration"
        Me.TopMost = True
        Me.panReg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
