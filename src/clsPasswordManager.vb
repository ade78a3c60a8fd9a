''' <summary>
''' The whole vault: window and option settings plus the list of password entries. The three
''' strings start as String.Empty, because CopyPMO and PMOEqual pass them to String.Intern.
''' </summary>
Friend Class clsPasswordManager
    Friend Property AppName As String = String.Empty
    Friend Property AppVersion As String = String.Empty
    Friend Property Hints As String = String.Empty
    Friend Property LeftPos As Integer
    Friend Property TopPos As Integer
    Friend Property HelpViewHeight As Integer
    Friend Property NoSaveOnExit As Boolean
    Friend Property NoDeletionPrompt As Boolean
    Friend Property NotesWordWrap As Boolean
    Friend Property HistWordWrap As Boolean
    Friend Property PasswordListIndex As Integer
    Friend Property PasswordList As clsPasswordElement()
End Class
