''' <summary>
''' The main window's jobs on entries, through the window as Main builds it (jobs 5 to 9).
''' </summary>
Module EntryTests

    ''' <summary>
    ''' The two existing entries are Bank and Shop. The list sorts names right-aligned, so shorter
    ''' names come first. Email has five letters, so it sorts after both four-letter names, giving
    ''' Bank,Shop,Email.
    ''' </summary>
    Public Sub NewEntryIsSortedAndDuplicateOrEmptyRefused()
        LaterStart(Vault(Entry("Bank"), Entry("Shop")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 f.mnuEntryNew.PerformClick()
                                                 Check(f.panNew.Visible AndAlso Not f.panEdit.Visible, "new entry panel")
                                                 f.tbxNewName.Text = "Email"
                                                 f.btnNewOK.PerformClick()
                                                 ' Adding the entry also selects it and opens its
                                                 ' edit panel, so GVar.PasswordEntry points at the
                                                 ' new element.
                                                 Check(Names(f) = "Bank,Shop,Email" AndAlso CStr(f.lbxPwdList.SelectedItem) = "Email", "added, sorted, selected")
                                                 Check(f.panEdit.Visible AndAlso GVar.PasswordEntry.EntryName = "Email", "edit panel of the new entry")
                                                 f.mnuEntryNew.PerformClick()
                                                 ' The name "email" differs from Email only in case,
                                                 ' and it must be refused, so the duplicate check
                                                 ' ignores case.
                                                 f.tbxNewName.Text = "email"
                                                 f.btnNewOK.PerformClick()
                                                 ' A name of a space and a tab counts as empty, so
                                                 ' whitespace alone is refused like no name at all.
                                                 f.tbxNewName.Text = " " & vbTab
                                                 f.btnNewOK.PerformClick()
                                                 ' After both refusals the list is unchanged and the
                                                 ' new-entry panel stays open for another try.
                                                 Check(Names(f) = "Bank,Shop,Email" AndAlso f.panNew.Visible, "duplicate and empty name refused")
                                                 f.btnNewCancel.PerformClick()
                                                 Check(f.panEdit.Visible, "Cancel returns")
                                                 f.Close()
                                             End Sub)
        ' These answers are used in the order the message windows open: Yes for each of the two
        ' refused names, then No when closing asks to save, so config.spd stays as written.
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

    Public Sub EditStampsDatesAndHistoryAndIsSavedAtExit()
        Dim iLeft As Integer
        ' The date format yields ten characters, and PadLeft(12) puts two spaces before it. This
        ' is the exact stamp the window writes for a change made today.
        Dim sStamp As String = "Created on: " & Format(Today, "yyyy-MM-dd").PadLeft(12)
        LaterStart(Vault(Entry("Bank", "me", "old")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 f.tbxLoginName.Text = "me2"
                                                 f.tbxLoginPassword.Text = "n"
                                                 ' Typing "n" and then "new" changes the text twice,
                                                 ' yet the saved history holds only "old". The
                                                 ' intermediate value therefore leaves no history
                                                 ' line.
                                                 f.tbxLoginPassword.Text = "new"
                                                 f.tbxPwdNotes.Text = "a note"
                                                 ' Typing "3x0" leaves "30", because the days box
                                                 ' drops every non-digit.
                                                 f.tbxPwdDaysToChange.Text = "3x0"
                                                 Check(f.tbxPwdDaysToChange.Text = "30", "digits only")
                                                 ' The old password had no creation date, so its
                                                 ' history line is just "old" with no date in front.
                                                 Check(f.tbxHistoryEntry.Text = sStamp AndAlso f.tbxPwdHistory.Text = "old", "date and history shown")
                                                 Check(GVar.PasswordEntry.Password = "new", "current entry kept")
                                                 ' The value is read back after setting it, because
                                                 ' the saved position is compared with what the
                                                 ' window actually took.
                                                 f.Left = 120
                                                 iLeft = f.Left
                                                 f.Close()
                                             End Sub)
        ' Yes to the save question at close writes config.spd, which Reload then checks below.
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()
        With Reload("config.spd")
            Check(.LeftPos = iLeft, "window position saved")
            With .PasswordList(0)
                ' Each changed field gets today's stamp. Here the login name change stamped
                ' NameDateCreated and the password change stamped PwdDateCreated.
                Check(.LoginName = "me2" AndAlso .NameDateCreated = sStamp, "login name stamped")
                Check(.Password = "new" AndAlso .PwdDateCreated = sStamp AndAlso .ChangeHistory = "old", "one history line for the old password")
                Check(.PasswordNote = "a note" AndAlso .PwdDaysToChange = 30, "notes and days")
            End With
        End With
    End Sub

    Public Sub SecondPasswordChangeAddsDatedLine()
        Dim sStamp As String = "Created on: " & Format(Today, "yyyy-MM-dd").PadLeft(12)
        Dim oEntry As clsPasswordElement = Entry("Bank", "me", "old")
        ' With a creation date and a history line already present, the next change appends a dated
        ' line instead of a bare password.
        oEntry.PwdDateCreated = "Created on:    2020-01-02"
        oEntry.ChangeHistory = "first"
        LaterStart(Vault(oEntry, Entry("Shop", "s", "p")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 f.tbxLoginPassword.Text = "new"
                                                 ' Moving to entry 1 and back to entry 0 leaves the
                                                 ' edited entry and reloads it, so the history box
                                                 ' shows the stored result.
                                                 f.lbxPwdList.SelectedIndex = 1
                                                 f.lbxPwdList.SelectedIndex = 0
                                                 ' The new line is the old creation date, two spaces,
                                                 ' then the replaced password, joined to "first" by
                                                 ' CrLf.
                                                 Check(f.tbxPwdHistory.Text = "first" & vbCrLf & "Created on:    2020-01-02  old", "dated line added")
                                                 f.tbxLoginPassword.Text = "old"
                                                 ' Restoring "old" counts as another change. It adds
                                                 ' a line with today's stamp and "new", and today's
                                                 ' stamp becomes the entry's creation date.
                                                 Check(f.tbxPwdHistory.Text.EndsWith(vbCrLf & sStamp & "  new") AndAlso f.tbxHistoryEntry.Text = sStamp, "each shown password is kept")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

    Public Sub DeleteAsksUnlessNoDeletionPrompt()
        LaterStart(Vault(Entry("Bank"), Entry("Shop")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 f.mnuEntryDelete.PerformClick()
                                                 ' The first delete is answered No, so both entries
                                                 ' remain.
                                                 Check(Names(f) = "Bank,Shop", "No keeps the entry")
                                                 f.mnuEntryDelete.PerformClick()
                                                 ' Yes removes Bank, the selected entry, and Shop
                                                 ' becomes current. Its login name is empty, so the
                                                 ' box clears.
                                                 Check(Names(f) = "Shop" AndAlso f.tbxLoginName.Text = "" AndAlso GVar.PasswordEntry.EntryName = "Shop", "Yes deletes")
                                                 ' With this flag set, the next delete asks nothing,
                                                 ' so no message answer is used for it.
                                                 GlobalPM.PasswordManager.NoDeletionPrompt = True
                                                 f.mnuEntryDelete.PerformClick()
                                                 ' Deleting the last entry sets the list to Nothing
                                                 ' rather than an empty array, and clears the current
                                                 ' entry.
                                                 Check(GlobalPM.PasswordManager.PasswordList Is Nothing AndAlso GVar.PasswordEntry Is Nothing, "last one deleted without a question")
                                                 Check(Not f.panEdit.Enabled, "nothing to edit")
                                                 f.Close()
                                             End Sub)
        ' The three answers are No and Yes for the two delete questions, then No to saving at
        ' close.
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

    Public Sub GenerateFillsLoginNameAndPassword()
        LaterStart(Vault(Entry("Bank", "me", "old")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 ' The generator runs with the element's default
                                                 ' PwdGenSetup.
                                                 f.mnuEntryGenPwd.PerformClick()
                                                 f.mnuEntryGenName.PerformClick()
                                                 With GlobalPM.PasswordManager.PasswordList(0)
                                                     ' A generated password goes both into the stored
                                                     ' entry and into the password box, so the two must
                                                     ' match.
                                                     Check(.Password.Length >= 8 AndAlso .Password.Length <= 12 AndAlso .Password = f.tbxLoginPassword.Text, "password generated")
                                                     Check(.Password.Any(AddressOf Char.IsDigit) AndAlso .Password.Any(AddressOf Char.IsLetter), "letters and digits")
                                                     ' The generated password replaced "old", so the
                                                     ' history holds "old" once.
                                                     Check(.LoginName.Length >= 8 AndAlso .LoginName <> .Password AndAlso .ChangeHistory = "old", "login name generated, stored as typed")
                                                 End With
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

    Public Sub DueEntriesAreListedAtStart()
        ' This builds a stamp in the window's own format, dated 100 days back.
        Dim sOld As String = "Created on: " & Format(Today.AddDays(-100), "yyyy-MM-dd").PadLeft(12)
        Dim oDue As clsPasswordElement = Entry("Bank")
        Dim oNotDue As clsPasswordElement = Entry("Shop")
        oDue.PwdDateCreated = sOld
        ' The password is 100 days old against a limit of 90, so Bank is due.
        oDue.PwdDaysToChange = 90
        oNotDue.NameDateCreated = sOld
        ' The login name is 100 days old against a limit of 101, so Shop is not yet due.
        oNotDue.NameDaysToChange = 101
        Dim oNoDates As clsPasswordElement = Entry("Car")
        ' Car has a one-day limit but no creation date, so no age can be computed and it must not
        ' be listed.
        oNoDates.PwdDaysToChange = 1
        LaterStart(Vault(oDue, oNotDue, oNoDates))
        QueueLogin()
        ' The list of due entries opens before the main window, so its answer is queued ahead of
        ' the main-window handler.
        Ui.When(Of clsMsgWin)(Sub(m)
                                  Check(m.rtbMessage.Text.Contains("Bank") AndAlso Not m.rtbMessage.Text.Contains("Shop"), "due entry listed")
                                  Check(Not m.rtbMessage.Text.Contains("Car"), "an entry without dates is not due")
                                  AnswerYes(m)
                              End Sub)
        Ui.When(Of frmSimplePasswordManager)(Sub(f) f.Close())
        modMain.Main()
    End Sub

    Public Sub RegisterFromHelpMenuRefusesKey()
        ' Vault() with no entries keeps the list DefaultInit sets up.
        LaterStart(Vault())
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 Check(f.mnuHlpReg.Visible AndAlso f.mnuHlpSeparator2.Visible, "Register offered in a trial")
                                                 ' Setting a name first shows that a refused key
                                                 ' clears gsRegName to empty instead of leaving the
                                                 ' earlier value.
                                                 gsRegName = "earlier"
                                                 f.mnuHlpReg.PerformClick()
                                                 Check(Not gbRegValid AndAlso f.mnuHlpReg.Visible AndAlso gsRegName = String.Empty, "not registered")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of Registration)(Sub(f)
                                     f.tbxRegName.Text = "Tester"
                                     f.tbxRegKey1.Text = "AAAAAA"
                                     f.tbxRegKey2.Text = "BBBBBB"
                                     f.tbxRegKey3.Text = "CCCCCC"
                                     f.tbxRegKey4.Text = "DDDDDD"
                                     ' OK with a key that does not validate leaves the dialog
                                     ' open, so Cancel is needed to close it.
                                     f.btnRegOK.PerformClick()
                                     f.btnRegCancel.PerformClick()
                                 End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()
    End Sub

    Public Sub SortAndSearchAgreeOnMixedLengths()
        Dim oList As clsPasswordElement() = {Entry("Shop"), Entry("email"), Entry("Bank"), Entry("9"), Entry("10")}
        Dim iPos As Integer
        ' The bounds 0 and 4 are inclusive and cover all five elements. Right-aligned comparison
        ' orders them by length first: 9 (one character), 10 (two), Bank and Shop (four), email
        ' (five).
        QuickSortPasswordList(oList, 0, 4)
        Check(String.Join(",", oList.Select(Function(o) o.EntryName)) = "9,10,Bank,Shop,email", "right-aligned order")
        For Each sName As String In {"9", "10", "bank", "SHOP", "Email"}
            ' Each name is looked up in a different case from the stored one. The lookup must
            ' reach the same element that the sort placed, which shows the sort and the search
            ' order names alike.
            BinSearchPasswordList(oList, sName, 0, 4, iPos, True)
            Check(iPos >= 0 AndAlso String.Equals(oList(iPos).EntryName, sName, StringComparison.OrdinalIgnoreCase), sName & " found")
        Next
        ' Bankx has five characters and matches no element, so the search reports -1.
        BinSearchPasswordList(oList, "Bankx", 0, 4, iPos, True)
        Check(iPos = -1, "missing name")
    End Sub

    Public Sub VaultRoundTripsThroughFile()
        Dim pm As clsPasswordManager = Vault(Entry("Bank", "me", "pw"), Entry("Shop"))
        With pm.PasswordList(0)
            .PwdGenSetup.ExcludeChars = {"0", "O"}
            .PwdGenSetup.IncludeSpecials = True
            .PwdGenSetup.SpecialsConfig.Percent = 10
            .NameDaysToChange = 7
            .PasswordNote = "line1" & vbCrLf & "line2"
        End With
        ' A nonzero index is saved as well, so the round trip covers the selected position.
        pm.PasswordListIndex = 1
        WriteVault("a.spd", pm)
        Check(PMOEqual(Reload("a.spd"), pm), "read back equal")
        Dim bValid As Boolean
        ' A wrong main password still reads the file, so the load returns True, but bValid comes
        ' back False.
        Check(LoadPasswordManager("a.spd", New clsPasswordManager, bValid, "other") AndAlso Not bValid, "other password refused")
        Dim sError As String = Nothing
        Dim sLines As String() = File.ReadAllLines("a.spd")
        ' The file has three lines. Line index 1 is rebuilt here from a different tag, encrypted
        ' with an empty key and then with PASSWORD. The file still loads, but bValid is False.
        File.WriteAllLines("tag.spd", {sLines(0), SPMTool.Encrypt(SPMTool.Encrypt("Other 2.0", "", "", sError), "", PASSWORD, sError), sLines(2)})
        Check(LoadPasswordManager("tag.spd", New clsPasswordManager, bValid, PASSWORD) AndAlso Not bValid, "another header tag refused")
        ' Field boundaries in line index 2 are found by the hashed open and close tags. The
        ' LoginName value lies between the end of the first and the start of the second.
        Dim iStart As Integer = sLines(2).IndexOf(SPMTool.Hash("<LoginName>")) + SPMTool.Hash("<LoginName>").Length
        Dim iEnd As Integer = sLines(2).IndexOf(SPMTool.Hash("</LoginName>"))
        ' Only the LoginName value is swapped for one sealed with another key, so every other
        ' field still decrypts.
        File.WriteAllLines("field.spd", {sLines(0), sLines(1), sLines(2).Substring(0, iStart) & SPMTool.Encrypt("x", "", "other", sError) & sLines(2).Substring(iEnd)})
        Check(Not LoadPasswordManager("field.spd", New clsPasswordManager, bValid, PASSWORD), "a field that does not decrypt fails the load")
        ' Each of the two generated passwords must avoid both excluded characters.
        Check(Not (Generate(pm.PasswordList(0).PwdGenSetup).Contains("0") OrElse Generate(pm.PasswordList(0).PwdGenSetup).Contains("O")), "excluded characters")
    End Sub

    Public Sub GenerateFillsEachIncludedGroupAtZeroPercent()
        ' Each combination of letters (L), digits (D) and specials (S) is tried.
        For Each sGroups As String In {"LDS", "LD", "L", "D", "S"}
            Dim oSetup As New clsGenSetup With {.IncludeLetters = sGroups.Contains("L"), .IncludeDigits = sGroups.Contains("D"), .IncludeSpecials = sGroups.Contains("S")}
            ' With letters and digits both at 0 percent, every included group must still appear in
            ' the result, and excluded groups must not.
            oSetup.LettersConfig.Percent = 0
            oSetup.DigitsConfig.Percent = 0
            Dim sText As String = Generate(oSetup)
            Check(sText.Length >= 8 AndAlso sText.All(Function(c) c >= " "c) AndAlso sText.Any(AddressOf Char.IsLetter) = sGroups.Contains("L") AndAlso
                  sText.Any(AddressOf Char.IsDigit) = sGroups.Contains("D") AndAlso sText.Any(Function(c) Not Char.IsLetterOrDigit(c)) = sGroups.Contains("S"), sGroups & " at 0 percent: " & sText)
        Next
        ' The range covers code points 32 to 126, all 95 printable ASCII characters.
        Dim sEveryChar As String() = Enumerable.Range(32, 95).Select(Function(i) ChrW(i).ToString()).ToArray()
        For Each sGroup As String In {"L", "D", "S"}
            ' When every character of the one included group is excluded, nothing can be drawn,
            ' and the result is an empty string.
            Check(Generate(New clsGenSetup With {.IncludeLetters = sGroup = "L", .IncludeDigits = sGroup = "D", .IncludeSpecials = sGroup = "S", .ExcludeChars = sEveryChar}) = String.Empty, sGroup & " with every character excluded")
        Next
    End Sub

    Public Sub CipherRefusesWrongKeyAndDamage()
        Dim sError As String = Nothing
        Dim sSealed As String = SPMTool.Encrypt("secret", "", "key", sError)
        ' Sealing the same text twice gives different results, and neither shows the plain text.
        Check(sError = String.Empty AndAlso Not sSealed.Contains("secret") AndAlso sSealed <> SPMTool.Encrypt("secret", "", "key", sError), "sealed with a random IV")
        Check(SPMTool.Decrypt(sSealed, "", "key", sError) = "secret" AndAlso sError = String.Empty, "opens with its key")
        ' Each failing decrypt returns an empty string and sets sError, so callers can tell a
        ' failure from an empty value.
        Check(SPMTool.Decrypt(sSealed, "", "kez", sError) = String.Empty AndAlso sError <> String.Empty, "wrong key")
        Check(SPMTool.Decrypt(sSealed, "salt", "key", sError) = String.Empty AndAlso sError <> String.Empty, "wrong salt")
        ' Changing the single character at index 10, A to B or anything else to A, must make the
        ' decrypt fail.
        Check(SPMTool.Decrypt(sSealed.Substring(0, 10) & If(sSealed(10) = "A"c, "B", "A") & sSealed.Substring(11), "", "key", sError) = String.Empty AndAlso sError <> String.Empty, "damaged text")
        ' A fixed text that Encrypt did not produce is rejected with an error and is not decoded.
        Check(SPMTool.Decrypt("KXYW=OJK<xKo^\CaJ]e[", "", "", sError) = String.Empty AndAlso sError <> String.Empty, "hidden text is not decoded")
        ' Nothing for the text, salt and key is handled as empty: the round trip gives an empty
        ' string with no error.
        Check(SPMTool.Decrypt(SPMTool.Encrypt(Nothing, Nothing, Nothing, sError), "", "", sError) = String.Empty AndAlso sError = String.Empty, "Nothing counts as empty")
        ' Hash is deterministic, and opening and closing tags hash differently, so file fields can
        ' be located by them.
        Check(SPMTool.Hash("<Hints>") = SPMTool.Hash("<Hints>") AndAlso SPMTool.Hash("<Hints>") <> SPMTool.Hash("</Hints>"), "fixed tags")
    End Sub

End Module
