''' <summary>
''' Settings that modMain.Generate reads to build a login name or a password. The defaults give
''' 8 to 12 mixed letters and digits.
''' </summary>
Friend Class clsGenSetup
    Friend Property MinLength As Integer = 8
    Friend Property MaxLength As Integer = 12
    Friend Property Mix As Boolean = True
    Friend Property MixLevel As Integer = 50
    Friend Property IncludeLetters As Boolean = True
    Friend Property UseUpperCase As Boolean = True
    Friend Property UseLowerCase As Boolean = True
    Friend Property LettersConfig As New clsSetupChar With {.Percent = 70}
    Friend Property IncludeDigits As Boolean = True
    Friend Property DigitsConfig As New clsSetupChar With {.Percent = 30}
    Friend Property IncludeSpecials As Boolean
    Friend Property SpecialsConfig As New clsSetupChar
    Friend Property ExcludeChars As String()
End Class

''' <summary>
''' The share, in percent of the length, that one group of characters takes in a generated text.
''' </summary>
Friend Class clsSetupChar
    Friend Property Percent As Integer
End Class
