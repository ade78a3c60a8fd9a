Partial Friend Class frmSimplePasswordManager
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
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileChangePwd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntry As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntryNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntryDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntrySeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntryGenName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEntryGenPwd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHlp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHlpSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHlpReg As System.Windows.Forms.MenuItem
    Friend WithEvents lbxPwdList As System.Windows.Forms.ListBox
    Friend WithEvents panEdit As System.Windows.Forms.Panel
    Friend WithEvents labLoginName As System.Windows.Forms.Label
    Friend WithEvents tbxLoginName As System.Windows.Forms.TextBox
    Friend WithEvents tbxNameDaysToChange As System.Windows.Forms.TextBox
    Friend WithEvents labLoginPassword As System.Windows.Forms.Label
    Friend WithEvents tbxLoginPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbxPwdDaysToChange As System.Windows.Forms.TextBox
    Friend WithEvents labPwdNotes As System.Windows.Forms.Label
    Friend WithEvents tbxPwdNotes As System.Windows.Forms.TextBox
    Friend WithEvents labHistoryEntry As System.Windows.Forms.Label
    Friend WithEvents tbxHistoryEntry As System.Windows.Forms.TextBox
    Friend WithEvents labPwdHistory As System.Windows.Forms.Label
    Friend WithEvents tbxPwdHistory As System.Windows.Forms.TextBox
    Friend WithEvents panNew As System.Windows.Forms.Panel
    Friend WithEvents tbxNewName As System.Windows.Forms.TextBox
    Friend WithEvents btnNewCancel As System.Windows.Forms.Button
    Friend WithEvents btnNewOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuFileChangePwd = New System.Windows.Forms.MenuItem
        Me.mnuEntry = New System.Windows.Forms.MenuItem
        Me.mnuEntryNew = New System.Windows.Forms.MenuItem
        Me.mnuEntryDelete = New System.Windows.Forms.MenuItem
        Me.mnuEntrySeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuEntryGenName = New System.Windows.Forms.MenuItem
        Me.mnuEntryGenPwd = New System.Windows.Forms.MenuItem
        Me.mnuHlp = New System.Windows.Forms.MenuItem
        Me.mnuHlpSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuHlpReg = New System.Windows.Forms.MenuItem
        Me.lbxPwdList = New System.Windows.Forms.ListBox
        Me.panEdit = New System.Windows.Forms.Panel
        Me.labLoginName = New System.Windows.Forms.Label
        Me.tbxLoginName = New System.Windows.Forms.TextBox
        Me.tbxNameDaysToChange = New System.Windows.Forms.TextBox
        Me.labLoginPassword = New System.Windows.Forms.Label
        Me.tbxLoginPassword = New System.Windows.Forms.TextBox
        Me.tbxPwdDaysToChange = New System.Windows.Forms.TextBox
        Me.labPwdNotes = New System.Windows.Forms.Label
        Me.tbxPwdNotes = New System.Windows.Forms.TextBox
        Me.labHistoryEntry = New System.Windows.Forms.Label
        Me.tbxHistoryEntry = New System.Windows.Forms.TextBox
        Me.labPwdHistory = New System.Windows.Forms.Label
        Me.tbxPwdHistory = New System.Windows.Forms.TextBox
        Me.panNew = New System.Windows.Forms.Panel
        Me.tbxNewName = New System.Windows.Forms.TextBox
        Me.btnNewCancel = New System.Windows.Forms.Button
        Me.btnNewOK = New System.Windows.Forms.Button
        Me.panEdit.SuspendLayout()
        Me.panNew.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEntry, Me.mnuHlp})
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpen, Me.mnuFileSaveAs, Me.mnuFileChangePwd})
        Me.mnuFile.Index = 0
        Me.mnuFile.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 0
        Me.mnuFileOpen.Text = "&Open..."
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Index = 1
        Me.mnuFileSaveAs.Text = "Save &As..."
        '
        'mnuFileChangePwd
        '
        Me.mnuFileChangePwd.Index = 2
        Me.mnuFileChangePwd.Text = "&Change Password..."
        '
        'mnuEntry
        '
        Me.mnuEntry.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEntryNew, Me.mnuEntryDelete, Me.mnuEntrySeparator1, Me.mnuEntryGenName, Me.mnuEntryGenPwd})
        Me.mnuEntry.Index = 1
        Me.mnuEntry.Text = "&Entry"
        '
        'mnuEntryNew
        '
        Me.mnuEntryNew.Index = 0
        Me.mnuEntryNew.Text = "&New"
        '
        'mnuEntryDelete
        '
        Me.mnuEntryDelete.Index = 1
        Me.mnuEntryDelete.Text = "&Delete"
        '
        'mnuEntrySeparator1
        '
        Me.mnuEntrySeparator1.Index = 2
        Me.mnuEntrySeparator1.Text = "-"
        '
        'mnuEntryGenName
        '
        Me.mnuEntryGenName.Index = 3
        Me.mnuEntryGenName.Text = "Generate &Login Name"
        '
        'mnuEntryGenPwd
        '
        Me.mnuEntryGenPwd.Index = 4
        Me.mnuEntryGenPwd.Text = "Generate &Password"
        '
        'mnuHlp
        '
        Me.mnuHlp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHlpSeparator2, Me.mnuHlpReg})
        Me.mnuHlp.Index = 2
        Me.mnuHlp.Text = "&Help"
        '
        'mnuHlpSeparator2
        '
        Me.mnuHlpSeparator2.Index = 0
        Me.mnuHlpSeparator2.Text = "-"
        '
        'mnuHlpReg
        '
        Me.mnuHlpReg.Index = 1
        Me.mnuHlpReg.Text = "&Register..."
        '
        'lbxPwdList
        '
Me.lbxPwdList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbxPwdList.Location = New System.Drawing.Point(8, 8)
        Me.lbxPwdList.IntegralHeight = False
        Me.lbxPwdList.Name = "lbxPwdList"
        Me.lbxPwdList.Size = New System.Drawing.Size(160, 356)
        Me.lbxPwdList.TabIndex = 0
        '
        'panEdit
        '
        Me.panEdit.Controls.Add(Me.labLoginName)
        Me.panEdit.Controls.Add(Me.tbxLoginName)
        Me.panEdit.Controls.Add(Me.tbxNameDaysToChange)
        Me.panEdit.Controls.Add(Me.labLoginPassword)
        Me.panEdit.Controls.Add(Me.tbxLoginPassword)
        Me.panEdit.Controls.Add(Me.tbxPwdDaysToChange)
        Me.panEdit.Controls.Add(Me.labPwdNotes)
        Me.panEdit.Controls.Add(Me.tbxPwdNotes)
        Me.panEdit.Controls.Add(Me.labHistoryEntry)
        Me.panEdit.Controls.Add(Me.tbxHistoryEntry)
        Me.panEdit.Controls.Add(Me.labPwdHistory)
        Me.panEdit.Controls.Add(Me.tbxPwdHistory)
        Me.panEdit.Enabled = False
        Me.panEdit.Location = New System.Drawing.Point(176, 8)
        Me.panEdit.Name = "panEdit"
        Me.panEdit.Size = New System.Drawing.Size(376, 356)
        Me.panEdit.TabIndex = 1
        '
        'labLoginName
        '
        Me.labLoginName.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
Me.labLoginName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoginName.ForeColor = System.Drawing.Color.Blue
        Me.labLoginName.Location = New System.Drawing.Point(0, 0)
        Me.labLoginName.Name = "labLoginName"
        Me.labLoginName.Size = New System.Drawing.Size(300, 14)
        Me.labLoginName.TabIndex = 0
        Me.labLoginName.UseMnemonic = False
        '
        'tbxLoginName
        '
Me.tbxLoginName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginName.Location = New System.Drawing.Point(0, 15)
        Me.tbxLoginName.Name = "tbxLoginName"
        Me.tbxLoginName.Size = New System.Drawing.Size(300, 20)
        Me.tbxLoginName.TabIndex = 1
        '
        'tbxNameDaysToChange
        '
Me.tbxNameDaysToChange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxNameDaysToChange.Location = New System.Drawing.Point(308, 15)
        Me.tbxNameDaysToChange.MaxLength = 4
        Me.tbxNameDaysToChange.Name = "tbxNameDaysToChange"
        Me.tbxNameDaysToChange.Size = New System.Drawing.Size(60, 20)
        Me.tbxNameDaysToChange.TabIndex = 2
        '
        'labLoginPassword
        '
        Me.labLoginPassword.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
Me.labLoginPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoginPassword.ForeColor = System.Drawing.Color.Blue
        Me.labLoginPassword.Location = New System.Drawing.Point(0, 42)
        Me.labLoginPassword.Name = "labLoginPassword"
        Me.labLoginPassword.Size = New System.Drawing.Size(300, 14)
        Me.labLoginPassword.TabIndex = 3
        Me.labLoginPassword.UseMnemonic = False
        '
        'tbxLoginPassword
        '
Me.tbxLoginPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxLoginPassword.Location = New System.Drawing.Point(0, 57)
        Me.tbxLoginPassword.Name = "tbxLoginPassword"
        Me.tbxLoginPassword.Size = New System.Drawing.Size(300, 20)
        Me.tbxLoginPassword.TabIndex = 4
        '
        'tbxPwdDaysToChange
        '
Me.tbxPwdDaysToChange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxPwdDaysToChange.Location = New System.Drawing.Point(308, 57)
        Me.tbxPwdDaysToChange.MaxLength = 4
        Me.tbxPwdDaysToChange.Name = "tbxPwdDaysToChange"
        Me.tbxPwdDaysToChange.Size = New System.Drawing.Size(60, 20)
        Me.tbxPwdDaysToChange.TabIndex = 5
        '
        'labPwdNotes
        '
        Me.labPwdNotes.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
Me.labPwdNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPwdNotes.ForeColor = System.Drawing.Color.Blue
        Me.labPwdNotes.Location = New System.Drawing.Point(0, 84)
        Me.labPwdNotes.Name = "labPwdNotes"
        Me.labPwdNotes.Size = New System.Drawing.Size(368, 14)
        Me.labPwdNotes.TabIndex = 6
        Me.labPwdNotes.UseMnemonic = False
        '
        'tbxPwdNotes
        '
Me.tbxPwdNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxPwdNotes.Location = New System.Drawing.Point(0, 99)
        Me.tbxPwdNotes.Multiline = True
        Me.tbxPwdNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxPwdNotes.Name = "tbxPwdNotes"
        Me.tbxPwdNotes.Size = New System.Drawing.Size(368, 90)
        Me.tbxPwdNotes.TabIndex = 7
        '
        'labHistoryEntry
        '
        Me.labHistoryEntry.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
Me.labHistoryEntry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHistoryEntry.ForeColor = System.Drawing.Color.Blue
        Me.labHistoryEntry.Location = New System.Drawing.Point(0, 196)
        Me.labHistoryEntry.Name = "labHistoryEntry"
        Me.labHistoryEntry.Size = New System.Drawing.Size(368, 14)
        Me.labHistoryEntry.TabIndex = 8
        Me.labHistoryEntry.UseMnemonic = False
        '
        'tbxHistoryEntry
        '
Me.tbxHistoryEntry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxHistoryEntry.Location = New System.Drawing.Point(0, 211)
        Me.tbxHistoryEntry.ReadOnly = True
        Me.tbxHistoryEntry.Name = "tbxHistoryEntry"
        Me.tbxHistoryEntry.Size = New System.Drawing.Size(368, 20)
        Me.tbxHistoryEntry.TabIndex = 9
        '
        'labPwdHistory
        '
        Me.labPwdHistory.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
Me.labPwdHistory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPwdHistory.ForeColor = System.Drawing.Color.Blue
        Me.labPwdHistory.Location = New System.Drawing.Point(0, 238)
        Me.labPwdHistory.Name = "labPwdHistory"
        Me.labPwdHistory.Size = New System.Drawing.Size(368, 14)
        Me.labPwdHistory.TabIndex = 10
        Me.labPwdHistory.UseMnemonic = False
        '
        'tbxPwdHistory
        '
Me.tbxPwdHistory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxPwdHistory.Location = New System.Drawing.Point(0, 253)
        Me.tbxPwdHistory.Multiline = True
        Me.tbxPwdHistory.ReadOnly = True
        Me.tbxPwdHistory.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbxPwdHistory.Name = "tbxPwdHistory"
        Me.tbxPwdHistory.Size = New System.Drawing.Size(368, 100)
        Me.tbxPwdHistory.TabIndex = 11
        '
        'panNew
        '
        Me.panNew.Controls.Add(Me.tbxNewName)
        Me.panNew.Controls.Add(Me.btnNewCancel)
        Me.panNew.Controls.Add(Me.btnNewOK)
        Me.panNew.Location = New System.Drawing.Point(176, 8)
        Me.panNew.Name = "panNew"
        Me.panNew.Size = New System.Drawing.Size(376, 356)
        Me.panNew.TabIndex = 2
        Me.panNew.Visible = False
        '
        'tbxNewName
        '
Me.tbxNewName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxNewName.Location = New System.Drawing.Point(0, 15)
        Me.tbxNewName.Name = "tbxNewName"
        Me.tbxNewName.Size = New System.Drawing.Size(300, 20)
        Me.tbxNewName.TabIndex = 0
        '
        'btnNewCancel
        '
        Me.btnNewCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewCancel.Cursor = System.Windows.Forms.Cursors.Hand
Me.btnNewCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewCancel.Location = New System.Drawing.Point(176, 42)
        Me.btnNewCancel.Name = "btnNewCancel"
        Me.btnNewCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnNewCancel.TabIndex = 1
        Me.btnNewCancel.Text = "Cancel"
        '
        'btnNewOK
        '
        Me.btnNewOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnNewOK.Cursor = System.Windows.Forms.Cursors.Hand
Me.btnNewOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewOK.Location = New System.Drawing.Point(240, 42)
        Me.btnNewOK.Name = "btnNewOK"
        Me.btnNewOK.Size = New System.Drawing.Size(60, 23)
        Me.btnNewOK.TabIndex = 2
        Me.btnNewOK.Text = "OK"
        '
        'frmSimplePasswordManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.ClientSize = New System.Drawing.Size(560, 372)
        Me.Controls.Add(Me.lbxPwdList)
        Me.Controls.Add(Me.panEdit)
        Me.Controls.Add(Me.panNew)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.Name = "frmSimplePasswordManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panEdit.ResumeLayout(False)
        Me.panNew.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
