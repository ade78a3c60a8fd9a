Imports Microsoft.Win32

''' <summary>
''' Starting the program: trial, set-password dialog, login, a damaged config.spd and an expired
''' trial (jobs 1 to 5).
''' </summary>
Module StartTests

    ''' <summary>
    ''' Queued steps answer the windows in the order a first start shows them: the trial message,
    ''' the set-password dialog, the empty list, then the question when the list closes.
    ''' modMain.Main returns only after all of them, so the checks below it read what that run left
    ''' in the registry and in config.spd.
    ''' </summary>
    Public Sub FirstStartSetsPasswordAndOpensEmptyList()
        Dim sRecord As String = Nothing
        Dim sName, sCompany, sSerial, sInstallDay, sComputer As String

        ' With an empty HOME the install day is today, so the message must begin with the full "
        ' 30 days".
        Ui.When(Of clsMsgWin)(Sub(m)
                                  Check(m.rtbMessage.Text.StartsWith(" 30 days"), "days left shown")
                                  AnswerYes(m)
                              End Sub)
        ' A mismatched confirmation is tried first: the dialog must stay visible with a red error,
        ' and only the second click, with matching text and a hint, closes it.
        Ui.When(Of clsSetMainPassword)(Sub(f)
                                           f.tbxLoginPassword.Text = PASSWORD
                                           f.tbxConfirm.Text = "other"
                                           f.btnOK.PerformClick()
                                           Check(f.labError.ForeColor = Color.Red AndAlso f.Visible, "mismatch refused in red")
                                           f.tbxConfirm.Text = PASSWORD
                                           f.tbxHints.Text = "hint1"
                                           f.btnOK.PerformClick()
                                       End Sub)
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 Check(f.lbxPwdList.Items.Count = 0, "empty list")
                                                 f.Close()
                                             End Sub)
        ' This Yes answers the question shown when the list closes; the hint1 check after Main
        ' expects the hint to be in config.spd after it.
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()

        ' The stored record is split back into its fields; the install day must be today's day
        ' number and the computer this machine's name.
        Check(GetKeyValue(Registry.CurrentUser, " 1.0", "", sRecord), "trial record in the registry")
        DecodeRegDataStr(sRecord, sName, sCompany, sSerial, sInstallDay, sComputer)
        Check(sInstallDay = CStr(JulianDay(Today)) AndAlso sComputer = Environment.MachineName, "install day and computer recorded")
        Check(File.Exists(GetRegDatDirStr() & "\"), "trial data file")
        Reload("config.spd")
        Check(GVar.Hints = "hint1", "hint saved")
    End Sub

    ''' <summary>
    ''' Selection index 1 is the second entry, Email, so the list must open on it with login name
    ''' me@mail.
    ''' </summary>
    Public Sub LaterStartLogsInAndListsEntries()
        Dim pm As clsPasswordManager = Vault(Entry("Bank", "me"), Entry("Email", "me@mail"), Entry("Shop", "shopper"))
        pm.PasswordListIndex = 1
        LaterStart(pm)
        Ui.When(Of clsLogin)(Sub(f)
                                 f.tbxLoginPassword.Text = "wrong"
                                 f.btnOK.PerformClick()
                                 ' A wrong password leaves the dialog open with a red error and
                                 ' makes the hints label visible; clicking that label puts the
                                 ' hint in the error text.
                                 Check(f.labError.ForeColor = Color.Red AndAlso f.Visible AndAlso f.labHints.Visible, "wrong password refused")
                                 Raise(f.labHints, "OnClick", EventArgs.Empty)
                                 Check(f.labError.Text = "hint1", "hint shown")
                                 f.tbxLoginPassword.Text = PASSWORD
                                 f.btnOK.PerformClick()
                             End Sub)
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 Check(Names(f) = "Bank,Email,Shop", "entries listed")
                                                 Check(f.lbxPwdList.SelectedIndex = 1 AndAlso f.tbxLoginName.Text = "me@mail", "saved selection shown")
                                                 Check(f.Left = 100 AndAlso f.Top = 80, "saved position")
                                                 f.Close()
                                             End Sub)
        ' Nothing changed, so no question comes at exit.
        modMain.Main()
    End Sub

    ''' <summary>
    ''' Three wrong passwords must disable both the box and OK. PASS is printed before Close because
    ''' cancelling the login ends the program through End; if it does not, Check(False) prints FAIL
    ''' and the runner fails the test although PASS came first.
    ''' </summary>
    Public Sub LoginLocksAfterThirdFailureAndCancelEnds()
        StartTrial()
        WriteVault("config.spd", Vault())
        Ui.When(Of clsLogin)(Sub(f)
                                 For i As Integer = 1 To 3
                                     f.tbxLoginPassword.Text = "wrong" & i
                                     f.btnOK.PerformClick()
                                 Next
                                 Check(Not f.tbxLoginPassword.Enabled AndAlso Not f.btnOK.Enabled, "locked after three")
                                 Console.WriteLine("PASS")
                                 f.Close()
                             End Sub)
        LoadPasswordManager("config.spd", New clsPasswordManager, False, Nothing)
        Check(False, "the program ends when the login is cancelled")
    End Sub

    Public Sub DamagedConfigIsReplacedOnYes()
        ' Writes a config.spd with the hashed Hints tags around "x", then 300 y's and two line
        ' breaks. The first message is answered Yes, the second must be a Yes/No question and is
        ' answered Yes, a new password pw2 is set, and afterwards the file is read back with pw2.
        File.WriteAllText("config.spd", SPMTool.Hash("<Hints>") & "x" & SPMTool.Hash("</Hints>") & New String("y"c, 300) & vbCrLf & vbCrLf)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(Sub(m)
                                  Check(m.btnMsg2.Visible, "a Yes/No question")
                                  AnswerYes(m)
                              End Sub)
        Ui.When(Of clsSetMainPassword)(Sub(f)
                                           f.tbxLoginPassword.Text = "pw2"
                                           f.tbxConfirm.Text = "pw2"
                                           f.btnOK.PerformClick()
                                       End Sub)
        Ui.When(Of frmSimplePasswordManager)(Sub(f) f.Close())
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
        Reload("config.spd", "pw2")
    End Sub

    Public Sub ShortConfigIsDeletedForNewSetup()
        ' After Yes to the message, Cancel in the set-password dialog must leave no config.spd at
        ' all.
        File.WriteAllText("config.spd", "too short")
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsSetMainPassword)(Sub(f) f.btnCancel.PerformClick())
        modMain.Main()
        Check(Not File.Exists("config.spd"), "short file deleted, nothing written on Cancel")
    End Sub

    Public Sub ExpiredTrialShowsRegistrationAndRefusesKey()
        ' Install day and last day seen are both 40 days back, past the 30 allowed, so start-up
        ' goes to the registration dialog. A made-up key must be refused with the dialog still
        ' open; PASS comes before Cancel, which ends the program.
        Dim sDay As String = CStr(JulianDay(Today) - 40)
        UpdateKey(Registry.CurrentUser, " 1.0", "", BuildRegDataStr("", "", sDay, sDay, Environment.MachineName))
        Ui.When(Of Registration)(Sub(f)
                                     Check(f.tbxRegName.Text = Environment.UserName, "name filled in")
                                     f.tbxRegKey1.Text = "AAAAAA"
                                     f.tbxRegKey2.Text = "BBBBBB"
                                     f.tbxRegKey3.Text = "CCCCCC"
                                     f.tbxRegKey4.Text = "DDDDDD"
                                     f.btnRegOK.PerformClick()
                                     Check(f.Visible AndAlso Not gbRegValid, "key refused, dialog stays")
                                     Console.WriteLine("PASS")
                                     f.btnRegCancel.PerformClick()
                                 End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()
        Check(False, "Cancel in the registration dialog ends the program")
    End Sub

    Public Sub RegistrationInputRules()
        ' The globals are cleared first so that the check after the refused key can tell nothing
        ' was stored.
        gsRegName = String.Empty
        gsRegCompany = String.Empty
        gsSerial = String.Empty
        Ui.When(Of Registration)(Sub(f)
                                     ' Character 13 is Enter; the name box must mark it handled.
                                     Dim eEnter As New KeyPressEventArgs(ChrW(13))
                                     Raise(f.tbxRegName, "OnKeyPress", eEnter)
                                     Check(eEnter.Handled, "Enter moves on")
                                     f.tbxRegName.Text = "Tester"
                                     f.tbxRegKey1.Text = "AAAAAA"
                                     f.tbxRegKey2.Text = "BBBBBB"
                                     f.tbxRegKey3.Text = "CCCCCC"
                                     Check(Not f.btnRegOK.Enabled, "OK needs four parts")
                                     ' Typing "ab-12x9" must give "AB12X9": letters are
                                     ' upper-cased, digits kept and the dash dropped, and only
                                     ' then, with a name and four parts, is OK enabled.
                                     For Each c As Char In "ab-12x9"
                                         Raise(f.tbxRegKey4, "OnKeyPress", New KeyPressEventArgs(c))
                                     Next
                                     Check(f.tbxRegKey4.Text = "AB12X9", "letters upper-cased, others dropped")
                                     Check(f.btnRegOK.Enabled, "OK with a name and four parts")
                                     f.btnRegOK.PerformClick()
                                     Check(f.Visible AndAlso gsRegName = String.Empty AndAlso gsSerial = String.Empty, "refused key not kept")
                                     f.btnRegCancel.PerformClick()
                                 End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        ' The dialog is opened directly rather than through modMain.Main; the queued Yes answers
        ' the message that follows Cancel.
        Call New Registration().ShowDialog()
        Check(Not gbOkButtonClick AndAlso Not gbRegValid, "not registered")
    End Sub

    Public Sub EmptyMainPasswordAsksToConfirm()
        ' The first OK with an empty password opens an OK/Cancel message, answered by the next
        ' step while it waits; Cancel there leaves DialogResult at None. The second OK's message
        ' gets the queued Yes, and the dialog then returns OK.
        Ui.When(Of clsSetMainPassword)(Sub(f)
                                           f.btnOK.PerformClick()
                                           Check(f.DialogResult = DialogResult.None, "Cancel keeps the dialog open")
                                           f.btnOK.PerformClick()
                                       End Sub)
        Ui.When(Of clsMsgWin)(Sub(m)
                                  Check(m.btnMsg2.Visible AndAlso m.btnMsg2.Text = "Cancel", "OK and Cancel")
                                  m.btnMsg2.PerformClick()
                              End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Check(New clsSetMainPassword().ShowDialog() = DialogResult.OK, "empty password taken once confirmed")
    End Sub

    Public Sub TrialCountsDaysAndExpires()
        Dim iDaysLeft As Integer
        Dim iToday As Integer = JulianDay(Today)
        ' 1900-01-01 must be day 2415021, which fixes the numbering used by the trial checks
        ' below.
        Check(JulianDay(New Date(1900, 1, 1)) = 2415021, "day numbers")
        ' Day counts: install today leaves 30; install 30 days back leaves 0 and is not expired;
        ' 31 days back is expired.
        Check(Not TrialExpired(CStr(iToday), CStr(iToday), iDaysLeft) AndAlso iDaysLeft = 30, "30 days left on the install day")
        Check(Not TrialExpired(CStr(iToday - 30), "", iDaysLeft) AndAlso iDaysLeft = 0, "last day")
        Check(TrialExpired(CStr(iToday - 31), "", iDaysLeft), "expired after 31 days")
        ' The install day is only 10 days back, but a last day seen 21 days ahead is 31 days after
        ' install, so the trial counts as expired.
        Check(TrialExpired(CStr(iToday - 10), CStr(iToday + 21), iDaysLeft), "a later last day seen counts")
        ' 2415020 lies one day before 1900-01-01, and an empty install day is also refused; both
        ' count as expired.
        Check(TrialExpired("2415020", "", iDaysLeft) AndAlso TrialExpired("", "", iDaysLeft), "install day out of bounds")
        Check(Not RegValid("Tester", "", "AAAAAABBBBBBCCCCCCDDDDDD", "SPM 1.0"), "no key accepted")
    End Sub

    Public Sub TrialListIsCutToTenEntries()
        Dim oEntries As New List(Of clsPasswordElement)
        ' Twelve entries, Entry10 to Entry21; only the first ten may be listed, so index 9 is
        ' Entry19, and Entry20 and Entry21 are left out.
        For i As Integer = 10 To 21
            oEntries.Add(Entry("Entry" & i))
        Next
        LaterStart(Vault(oEntries.ToArray()))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 Check(f.lbxPwdList.Items.Count = 10 AndAlso CStr(f.lbxPwdList.Items(9)) = "Entry19", "first ten")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

End Module
