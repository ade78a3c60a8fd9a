''' <summary>
''' Splash form shown while a vault is being loaded; the caller sets the text of labFlash.
''' </summary>
Friend Class frmFlash
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' labFlash exists only after this constructor has run InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Ampersands in its text show as typed.
    ''' </summary>
    Friend WithEvents labFlash As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.labFlash = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'labFlash
        '
        Me.labFlash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labFlash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labFlash.ForeColor = System.Drawing.Color.Blue
        Me.labFlash.Name = "labFlash"
        Me.labFlash.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.labFlash.UseMnemonic = False
        '
        'frmFlash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(300, 100)
        Me.ControlBox = False
        Me.Controls.Add(Me.labFlash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFlash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
