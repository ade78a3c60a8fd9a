''' <summary>
''' File jobs of the main window: open another vault, save as, change the main password (jobs 10
''' and 11), and the error codes of PwdFileOp.
''' </summary>
Module FileTests

    Public Sub OpenAnotherVaultAsksItsPassword()
        WriteVault("other.spd", Vault(Entry("Zoo", "keeper"), Entry("Car", "driver")), "pw2")
        LaterStart(Vault(Entry("Bank")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 ' A missing file shows the reason in a message
                                                 ' window and leaves the current vault open.
                                                 f.OpenFile("missing.spd")
                                                 f.OpenFile("other.spd")
                                                 ' After the right password, the other vault's
                                                 ' entries appear in file order, and its first entry
                                                 ' is current.
                                                 Check(Names(f) = "Zoo,Car" AndAlso f.tbxLoginName.Text = "keeper", "other vault shown")
                                                 Check(GVar.Pwd = "pw2" AndAlso GVar.PasswordEntry.EntryName = "Zoo", "its password and entry in use")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsMsgWin)(Sub(m)
                                  Check(m.rtbMessage.Text = "The file was not found.", "reason named")
                                  AnswerYes(m)
                              End Sub)
        Ui.When(Of clsLogin)(Sub(f)
                                 f.tbxLoginPassword.Text = PASSWORD
                                 f.btnOK.PerformClick()
                                 ' The wrong password keeps the login window open and turns its
                                 ' error label red.
                                 Check(f.Visible AndAlso f.labError.ForeColor = Color.Red, "wrong password refused")
                                 f.tbxLoginPassword.Text = "pw2"
                                 f.btnOK.PerformClick()
                             End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        modMain.Main()
    End Sub

    Public Sub SaveAsWritesACopyThatOpensBack()
        LaterStart(Vault(Entry("Bank", "me")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 Check(f.SaveFileAs("copy.spd"), "saved")
                                                 f.tbxLoginName.Text = "changed"
                                                 ' The second save targets an existing file. Its
                                                 ' overwrite question is answered No below, so the
                                                 ' copy keeps "me".
                                                 f.SaveFileAs("copy.spd")
                                                 f.OpenFile("copy.spd")
                                                 ' Opening the copy asks for its password, which the
                                                 ' second QueueLogin supplies, and shows the login
                                                 ' name as first saved.
                                                 Check(f.tbxLoginName.Text = "me", "copy as saved before")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        QueueLogin()
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()
        Check(Reload("copy.spd").PasswordList(0).LoginName = "me", "declined overwrite kept the copy")
    End Sub

    Public Sub ChangePasswordRewritesConfig()
        LaterStart(Vault(Entry("Bank", "me")))
        QueueLogin()
        Ui.When(Of frmSimplePasswordManager)(Sub(f)
                                                 f.mnuFileChangePwd.PerformClick()
                                                 ' Closing the dialog puts the new password, the
                                                 ' change flag and the new hint into effect at once.
                                                 Check(GVar.Pwd = "new1" AndAlso GVar.NewChange AndAlso GlobalPM.PasswordManager.Hints = "h2", "new password in use")
                                                 f.Close()
                                             End Sub)
        Ui.When(Of clsSetMainPassword)(Sub(f)
                                           f.tbxLoginPassword.Text = "new1"
                                           f.tbxConfirm.Text = "new1"
                                           f.tbxHints.Text = "h2"
                                           f.btnOK.PerformClick()
                                       End Sub)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        modMain.Main()
        Dim bValid As Boolean
        ' The rewritten config.spd loads with the old password, but it is not valid under it.
        Check(LoadPasswordManager("config.spd", New clsPasswordManager, bValid, PASSWORD) AndAlso Not bValid, "old password refused")
        ' Loading with the new password also sets GVar.Hints from the file.
        Check(Reload("config.spd", "new1").PasswordList(0).LoginName = "me" AndAlso GVar.Hints = "h2", "opens with the new one and its hint")
    End Sub

    Public Sub PwdFileOpReportsErrorCodes()
        Dim iError As Integer
        WriteVault("a.spd", Vault(Entry("Bank")))
        File.WriteAllText("short.spd", "too short")
        GlobalPM.PasswordManager = Vault()
        ' Each call below runs with file-operation mode 1.
        GVar.FileOpMode = 1
        Ui.When(Of clsMsgWin)(AddressOf AnswerNo)
        ' The cases are: a missing file gives 1, text too short to be a vault gives 2, a wrong
        ' password gives 3, and the right password answered No gives 9.
        For Each oCase In {Tuple.Create("missing.spd", PASSWORD, 1), Tuple.Create("short.spd", PASSWORD, 2),
                           Tuple.Create("a.spd", "wrong", 3), Tuple.Create("a.spd", PASSWORD, 9)}
            ' Starting from -1 shows that each failing call writes its own code.
            iError = -1
            Check(Not PwdFileOp(oCase.Item1, oCase.Item2, iError) AndAlso iError = oCase.Item3, "code " & oCase.Item3)
        Next
        ' An error code of 0 on entry stays 0 even when the call fails, so the code is only
        ' written when the caller passes a nonzero value.
        iError = 0
        Check(Not PwdFileOp("missing.spd", PASSWORD, iError) AndAlso iError = 0, "code kept unless asked for")
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        ' Answering Yes loads the vault into GlobalPM.PasswordManager.
        Check(PwdFileOp("a.spd", PASSWORD, iError) AndAlso GlobalPM.PasswordManager.PasswordList(0).EntryName = "Bank", "opened on Yes")
    End Sub

End Module
