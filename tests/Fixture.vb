''' <summary>
''' Vaults and starts that the tests share.
''' </summary>
Module Fixture

    Friend Const PASSWORD As String = "pw1"

    Friend Function Entry(ByVal sName As String, Optional ByVal sLogin As String = "", Optional ByVal sPassword As String = "") As clsPasswordElement
        Return New clsPasswordElement With {.EntryName = sName, .LoginName = sLogin, .Password = sPassword}
    End Function

    '   A vault as DefaultInit sets one up, with hint1, a window position and these entries.
    Friend Function Vault(ByVal ParamArray oEntries() As clsPasswordElement) As clsPasswordManager
        Dim pm As New clsPasswordManager
        DefaultInit(pm)
        pm.Hints = "hint1"
        pm.LeftPos = 100
        pm.TopPos = 80
        If oEntries.Length > 0 Then pm.PasswordList = oEntries
        Return pm
    End Function

    Friend Sub WriteVault(ByVal sFileName As String, ByVal pm As clsPasswordManager, Optional ByVal sPassword As String = PASSWORD)
        GVar.Pwd = sPassword
        Check(SaveSPMFile(sFileName, pm), sFileName & " written")
        GVar.Pwd = Nothing
    End Sub

    Friend Function Reload(ByVal sFileName As String, Optional ByVal sPassword As String = PASSWORD) As clsPasswordManager
        Dim pm As New clsPasswordManager
        Dim bValid As Boolean
        Check(LoadPasswordManager(sFileName, pm, bValid, sPassword) AndAlso bValid, sFileName & " opens with " & sPassword)
        Return pm
    End Function

    '   Starts the trial as a first start does; GetRegData shows the days left.
    Friend Sub StartTrial()
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
        GVar.gsVersion = "1.0"
        GVar.gsProduct = "SPM 1.0"
        GetRegData()
    End Sub

    '   Writes config.spd after a first start and queues the days left that a later start shows.
    Friend Sub LaterStart(ByVal pm As clsPasswordManager)
        StartTrial()
        WriteVault("config.spd", pm)
        Ui.When(Of clsMsgWin)(AddressOf AnswerYes)
    End Sub

    '   Queues the login with the right password.
    Friend Sub QueueLogin()
        Ui.When(Of clsLogin)(Sub(f)
                                 f.tbxLoginPassword.Text = PASSWORD
                                 f.btnOK.PerformClick()
                             End Sub)
    End Sub

    Friend Function Names(ByVal oMain As frmSimplePasswordManager) As String
        Return String.Join(",", oMain.lbxPwdList.Items.Cast(Of String)())
    End Function

End Module
