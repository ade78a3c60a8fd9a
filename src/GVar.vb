''' <summary>
''' The program's shared state. Being a module, its members are reached both as GVar.x and by
''' their bare names.
''' </summary>
Friend Module GVar
    '   Vault and login
    Friend Pwd As String
    Friend Hints As String = String.Empty
    Friend HomeSite As String
    Friend FileHeader As String
    Friend Valid As Boolean
    Friend Count As Integer
    Friend NewLoginPass As String
    Friend NewHints As String
    Friend NewChange As Boolean
    Friend FileSaved As Boolean
    Friend FileOpMode As Integer
    Friend DocumentPath As String
    Friend LeftPos As Integer
    Friend TopPos As Integer
    Friend PasswordEntry As clsPasswordElement
    Friend RemindAlert As String()
    '   Registration and trial
    Friend gsProduct As String
    Friend gsVersion As String
    Friend gsWinPath As String
    Friend gsSysPath As String
    Friend gsComputerName As String
    Friend gsUserName As String
    Friend gsJInstallDay As String
    Friend gsRegName As String = String.Empty
    Friend gsRegCompany As String = String.Empty
    Friend gsSerial As String = String.Empty
    Friend giDaysLeft As Integer
    Friend gbOkButtonClick As Boolean
    Friend gbRegValid As Boolean
    Friend gbTrialPeriod As Boolean
    Friend gbTrialRun As Boolean
    Friend gbTrialExpired As Boolean
End Module

''' <summary>
''' Holds the vault that the main window works on.
''' </summary>
Friend Module GlobalPM
    Friend PasswordManager As clsPasswordManager
End Module
