Imports Microsoft.Win32

''' <summary>
''' The main window. Main fills it and runs it; its menus and panels work on the vault in
''' GlobalPM.PasswordManager, which Main compares and saves when the window closes.
''' </summary>
Friend Class frmSimplePasswordManager

    '   True while the edit panel is filled from an entry, so nothing is stored back meanwhile.
    Private bLoading As Boolean
    '   The selected entry as it was shown, before any typing in the edit panel.
    Private sShownName, sShownNameDate, sShownPwd, sShownPwdDate, sShownHistory As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows one panel at a time: 0 the edit panel of the selected entry, 1 the new entry panel.
    ''' </summary>
    Friend Sub ShowPanel(ByVal iPanel As Integer)
        panEdit.Visible = (iPanel = 0)
        panNew.Visible = (iPanel = 1)
        If iPanel = 1 Then
            tbxNewName.Text = String.Empty
            tbxNewName.Focus()
        End If
    End Sub

    '   The entry selected in lbxPwdList, or Nothing.
    Private Function SelectedEntry() As clsPasswordElement
        Dim i As Integer = lbxPwdList.SelectedIndex
        With GlobalPM.PasswordManager
            If .PasswordList Is Nothing OrElse i < 0 OrElse i >= .PasswordList.Length Then Return Nothing
            Return .PasswordList(i)
        End With
    End Function

    '   Lists the entry names and selects entry iSelect, or the last one when iSelect is past it.
    Private Sub ShowList(ByVal iSelect As Integer)
        lbxPwdList.Items.Clear()
        If GlobalPM.PasswordManager.PasswordList IsNot Nothing Then
            For Each oEntry As clsPasswordElement In GlobalPM.PasswordManager.PasswordList
                lbxPwdList.Items.Add(oEntry.EntryName)
            Next
        End If
        lbxPwdList.SelectedIndex = Math.Min(iSelect, lbxPwdList.Items.Count - 1)
        ShowSelected()
    End Sub

    Private Sub lbxPwdList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxPwdList.SelectedIndexChanged
        ShowSelected()
    End Sub

    '   Shows the selected entry in the edit panel and keeps the list index and GVar.PasswordEntry
    '   current.
    Private Sub ShowSelected()
        Dim oEntry As clsPasswordElement = SelectedEntry()

        If oEntry IsNot Nothing Then GlobalPM.PasswordManager.PasswordListIndex = lbxPwdList.SelectedIndex
        CopyPwdEntry(GVar.PasswordEntry, oEntry)
        panEdit.Enabled = oEntry IsNot Nothing
        If oEntry Is Nothing Then oEntry = New clsPasswordElement
        bLoading = True
        With oEntry
            sShownName = .LoginName
            sShownNameDate = .NameDateCreated
            sShownPwd = .Password
            sShownPwdDate = .PwdDateCreated
            sShownHistory = .ChangeHistory
            tbxLoginName.Text = .LoginName
            tbxLoginPassword.Text = .Password
            tbxPwdNotes.Text = .PasswordNote
            tbxHistoryEntry.Text = .PwdDateCreated
            tbxPwdHistory.Text = .ChangeHistory
            tbxNameDaysToChange.Text = .NameDaysToChange.ToString
            tbxPwdDaysToChange.Text = .PwdDaysToChange.ToString
        End With
        tbxPwdNotes.WordWrap = GlobalPM.PasswordManager.NotesWordWrap
        tbxPwdHistory.WordWrap = GlobalPM.PasswordManager.HistWordWrap
        bLoading = False
    End Sub

    Private Sub tbxEntry_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles tbxLoginName.TextChanged, tbxLoginPassword.TextChanged, tbxPwdNotes.TextChanged
        StoreEntry()
    End Sub

    '   The days boxes keep digits only.
    Private Sub tbxDaysToChange_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles tbxNameDaysToChange.TextChanged, tbxPwdDaysToChange.TextChanged
        Dim tbxDays As TextBox = CType(sender, TextBox)
        Dim sDigits As String = DigitsOnly(tbxDays.Text)

        If String.Equals(sDigits, tbxDays.Text) Then
            StoreEntry()
        Else
            ' Setting the text raises this event again, which then stores it.
            tbxDays.Text = sDigits
            tbxDays.SelectionStart = sDigits.Length
        End If
    End Sub

    ''' <summary>
    ''' Writes the edit panel into the selected entry. A login name or password that differs from
    ''' the one shown is stamped with today's date, and a changed password adds the one shown
    ''' before, with its date, as a line of the history.
    ''' </summary>
    Private Sub StoreEntry()
        Dim oEntry As clsPasswordElement = SelectedEntry()

        If bLoading OrElse oEntry Is Nothing Then Exit Sub
        With oEntry
            .LoginName = tbxLoginName.Text
            .NameDateCreated = If(String.Equals(.LoginName, sShownName), sShownNameDate, DateStamp())
            .Password = tbxLoginPassword.Text
            .ChangeHistory = sShownHistory
            If String.Equals(.Password, sShownPwd) Then
                .PwdDateCreated = sShownPwdDate
            Else
                .PwdDateCreated = DateStamp()
                If Not String.Equals(sShownPwd, String.Empty) Then
                    .ChangeHistory = If(String.Equals(sShownHistory, String.Empty), "", sShownHistory & vbCrLf) & _
                                     If(String.Equals(Trim(sShownPwdDate), String.Empty), "", Trim(sShownPwdDate) & "  ") & sShownPwd
                End If
            End If
            .PasswordNote = tbxPwdNotes.Text
            .NameDaysToChange = CInt(Val(tbxNameDaysToChange.Text))
            .PwdDaysToChange = CInt(Val(tbxPwdDaysToChange.Text))
            tbxHistoryEntry.Text = .PwdDateCreated
            tbxPwdHistory.Text = .ChangeHistory
        End With
        CopyPwdEntry(GVar.PasswordEntry, oEntry)
    End Sub

    '   Today's stamp in the form ReminderCheck reads: a 12-character prefix, then the date
    '   padded to 12 characters.
    Private Function DateStamp() As String
        Return "Created on: " & Format(Today, "yyyy-MM-dd").PadLeft(12)
    End Function

    Private Sub mnuEntryNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntryNew.Click
        ShowPanel(1)
    End Sub

    Private Sub btnNewCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCancel.Click
        ShowPanel(0)
    End Sub

    ''' <summary>
    ''' Adds an entry with the typed name, unless the name is empty or already in the list, keeps
    ''' the list sorted and selects the new entry.
    ''' </summary>
    Private Sub btnNewOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewOK.Click
        Dim sName As String = Trim(TextOnly(tbxNewName.Text))
        Dim iPos As Integer = -1
        Dim iCount As Integer

        With GlobalPM.PasswordManager
            If .PasswordList IsNot Nothing Then
                iCount = .PasswordList.Length
                BinSearchPasswordList(.PasswordList, sName, 0, iCount - 1, iPos, True)
            End If
            If String.Equals(sName, String.Empty) OrElse iPos >= 0 Then
                MsgWin("Please type a name that no entry has yet.", Text, 0, 0)
                tbxNewName.Focus()
                Exit Sub
            End If
            ReDim Preserve .PasswordList(iCount)
            .PasswordList(iCount) = New clsPasswordElement With {.EntryName = sName}
            QuickSortPasswordList(.PasswordList, 0, iCount)
            BinSearchPasswordList(.PasswordList, sName, 0, iCount, iPos, True)
        End With
        ShowPanel(0)
        ShowList(iPos)
    End Sub

    Private Sub mnuEntryDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntryDelete.Click
        Dim i As Integer = lbxPwdList.SelectedIndex
        Dim lstEntries As List(Of clsPasswordElement)

        If SelectedEntry() Is Nothing Then Exit Sub
        With GlobalPM.PasswordManager
            If Not .NoDeletionPrompt AndAlso MsgWin("Delete the entry " & .PasswordList(i).EntryName & "?", Text, 4, 0) <> DialogResult.Yes Then Exit Sub
            lstEntries = New List(Of clsPasswordElement)(.PasswordList)
            lstEntries.RemoveAt(i)
            If lstEntries.Count = 0 Then .PasswordList = Nothing Else .PasswordList = lstEntries.ToArray()
        End With
        ShowList(i)
    End Sub

    Private Sub mnuEntryGenName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntryGenName.Click
        If SelectedEntry() IsNot Nothing Then tbxLoginName.Text = Generate(SelectedEntry().NameGenSetup)
    End Sub

    Private Sub mnuEntryGenPwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntryGenPwd.Click
        If SelectedEntry() IsNot Nothing Then tbxLoginPassword.Text = Generate(SelectedEntry().PwdGenSetup)
    End Sub

    Private Sub frmSimplePasswordManager_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ShowReminders()
    End Sub

    '   Lists the entries that ReminderCheck found due for a change.
    Private Sub ShowReminders()
        If GVar.RemindAlert IsNot Nothing Then
            MsgWin("Due for a change:" & vbCrLf & String.Join(vbCrLf, GVar.RemindAlert), Text, 0, 0)
        End If
    End Sub

    Private Sub frmSimplePasswordManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GlobalPM.PasswordManager.LeftPos = Left
        GlobalPM.PasswordManager.TopPos = Top
    End Sub

    ''' <summary>
    ''' Shows the registration dialog as GetRegData does, and stores a key that RegValid accepts
    ''' where GetRegData looks for it.
    ''' </summary>
    Private Sub mnuHlpReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHlpReg.Click
        Dim sDelim As String = Nothing
        Dim sRegData As String
        Dim frmReg As New Registration()

        gsRegName = String.Empty
        gsRegCompany = String.Empty
        gsSerial = String.Empty
        gbOkButtonClick = False
        frmReg.ShowDialog(Me)
        If gbOkButtonClick AndAlso RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct) Then
            sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
            MakeFile(gsWinPath + "\" + Decrypt("klmccjfGZ@ooUg]@RXCqSjEPi]W[", "", "", sDelim), sRegData)
            UpdateKey(Registry.CurrentUser, Decrypt("jymWsK>;Pw=i>EMjzASgHbI]\qoQz_wmfFdsygzKsYg\LCKV]hdcrgA<Kj>\dIAZAIb<FBi]z[", "", "", sDelim) + " " + gsVersion, _
                      Decrypt("K_rTOgCHAe=]EBD\pppM^HCmA]@[", "", "", sDelim), sRegData)
            gbRegValid = True
            mnuHlpReg.Visible = False
            mnuHlpSeparator2.Visible = False
        End If
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Using dlgOpen As New OpenFileDialog
            dlgOpen.Filter = "*.spd|*.spd"
            dlgOpen.InitialDirectory = GVar.DocumentPath
            If dlgOpen.ShowDialog(Me) = DialogResult.OK Then OpenFile(dlgOpen.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Opens another vault in place of the one shown; the login dialog asks for its password.
    ''' </summary>
    Friend Sub OpenFile(ByVal sFileName As String)
        Dim iError As Integer = -1

        GVar.FileOpMode = 1
        ' PwdFileOp centres its loading form on this point.
        GVar.LeftPos = Left + Width \ 2
        GVar.TopPos = Top + Height \ 2
        If PwdFileOp(sFileName, Nothing, iError) Then
            ShowList(GlobalPM.PasswordManager.PasswordListIndex)
            ShowReminders()
        Else
            Select Case iError
                Case 1
                    MsgWin("The file was not found.", Text, 0, 0)
                Case 2
                    MsgWin("The file could not be read.", Text, 0, 0)
                Case 3
                    MsgWin("The password was not accepted.", Text, 0, 0)
                Case 9
                    MsgWin("The file was not opened.", Text, 0, 0)
            End Select
        End If
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        Using dlgSave As New SaveFileDialog
            dlgSave.Filter = "*.spd|*.spd"
            dlgSave.InitialDirectory = GVar.DocumentPath
            ' PwdFileOp asks itself before it overwrites a file.
            dlgSave.OverwritePrompt = False
            If dlgSave.ShowDialog(Me) = DialogResult.OK Then SaveFileAs(dlgSave.FileName)
        End Using
    End Sub

    Friend Function SaveFileAs(ByVal sFileName As String) As Boolean
        GVar.FileOpMode = 2
        Return PwdFileOp(sFileName)
    End Function

    ''' <summary>
    ''' Saves config.spd with a new main password and hint; once it is saved, they are the ones
    ''' in use, and GVar.NewChange tells Main's exit check.
    ''' </summary>
    Private Sub mnuFileChangePwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileChangePwd.Click
        Dim oSetMainPwd As New clsSetMainPassword()

        If oSetMainPwd.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            GVar.NewLoginPass = Trim(oSetMainPwd.tbxLoginPassword.Text)
            GVar.NewHints = Trim(oSetMainPwd.tbxHints.Text)
            GVar.FileSaved = False
            GVar.FileOpMode = 2
            PwdFileOp("config.spd")
            If GVar.FileSaved Then
                GVar.Pwd = Trim(oSetMainPwd.tbxLoginPassword.Text)
                GlobalPM.PasswordManager.Hints = GVar.NewHints
                GVar.NewChange = True
            End If
            GVar.NewLoginPass = Nothing
        End If
    End Sub

End Class
