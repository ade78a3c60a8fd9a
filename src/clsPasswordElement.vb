''' <summary>
''' One named entry of the vault. The strings start as String.Empty, since PMOEqual interns
''' them, and both generator setups exist from the start, since CopyPwdEntry and LoadSPMFile
''' write into them.
''' </summary>
Friend Class clsPasswordElement
    Friend Property EntryName As String = String.Empty
    Friend Property LoginName As String = String.Empty
    Friend Property NameDateCreated As String = String.Empty
    Friend Property NameDaysToChange As Integer
    Friend Property NameDispDaysLeft As Boolean
    Friend Property NameGenSetup As New clsGenSetup
    Friend Property Password As String = String.Empty
    Friend Property PwdDateCreated As String = String.Empty
    Friend Property PwdDaysToChange As Integer
    Friend Property PwdDispDaysLeft As Boolean
    Friend Property PwdGenSetup As New clsGenSetup
    Friend Property PasswordNote As String = String.Empty
    Friend Property ChangeHistory As String = String.Empty
End Class
