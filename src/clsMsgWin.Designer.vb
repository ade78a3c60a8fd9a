Partial Friend Class clsMsgWin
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
    Friend WithEvents btnMsg3 As System.Windows.Forms.Button
    Friend WithEvents btnMsg2 As System.Windows.Forms.Button
    Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnMsg1 As System.Windows.Forms.Button
    Friend WithEvents img50x17 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(clsMsgWin))
        Me.btnMsg3 = New System.Windows.Forms.Button
        Me.btnMsg2 = New System.Windows.Forms.Button
        Me.rtbMessage = New System.Windows.Forms.RichTextBox
        Me.btnMsg1 = New System.Windows.Forms.Button
        Me.img50x17 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'btnMsg3
        '
        Me.btnMsg3.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg3.Location = New System.Drawing.Point(65, 115)
        Me.btnMsg3.Name = "btnMsg3"
        Me.btnMsg3.Size = New System.Drawing.Size(52, 19)
        Me.btnMsg3.TabIndex = 2
        Me.btnMsg3.Text = "Cancel"
        Me.btnMsg3.Visible = False
        '
        'btnMsg2
        '
        Me.btnMsg2.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg2.Location = New System.Drawing.Point(121, 115)
        Me.btnMsg2.Name = "btnMsg2"
        Me.btnMsg2.Size = New System.Drawing.Size(52, 19)
        Me.btnMsg2.TabIndex = 1
        Me.btnMsg2.Text = "No"
        Me.btnMsg2.Visible = False
        '
        'rtbMessage
        '
        Me.rtbMessage.DetectUrls = False
        Me.rtbMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMessage.Location = New System.Drawing.Point(6, 6)
        Me.rtbMessage.Name = "rtbMessage"
        Me.rtbMessage.ReadOnly = True
        Me.rtbMessage.Size = New System.Drawing.Size(222, 102)
        Me.rtbMessage.TabIndex = 3
        Me.rtbMessage.TabStop = False
        Me.rtbMessage.Text = ""
        '
        'btnMsg1
        '
        Me.btnMsg1.BackColor = System.Drawing.SystemColors.Control
        Me.btnMsg1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMsg1.Location = New System.Drawing.Point(177, 115)
        Me.btnMsg1.Name = "btnMsg1"
        Me.btnMsg1.Size = New System.Drawing.Size(52, 19)
        Me.btnMsg1.TabIndex = 0
        Me.btnMsg1.Text = "Yes"
        '
        'img50x17
        '
        Me.img50x17.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.img50x17.ImageSize = New System.Drawing.Size(50, 17)
        Me.img50x17.ImageStream = CType(resources.GetObject("img50x17.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img50x17.TransparentColor = System.Drawing.Color.Transparent
        '
        'clsMsgWin
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(234, 140)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnMsg3)
        Me.Controls.Add(Me.btnMsg2)
        Me.Controls.Add(Me.rtbMessage)
        Me.Controls.Add(Me.btnMsg1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsMsgWin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MsgWin"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
