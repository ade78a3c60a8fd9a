Imports System.IO
Imports Microsoft.Win32

Partial Module modMain

    '   Separates the fields of a registration record.
    Private Const REG_DELIM As String = vbTab

    ''' <summary>
    ''' The folder of the registration data file.
    ''' </summary>
    Friend Function GetRegDatDirStr() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData, Environment.SpecialFolderOption.Create)
    End Function

    Friend Function GetSystemDirStr() As String
        Return Environment.SystemDirectory
    End Function

    Friend Function GetComputerNameStr() As String
        Return Environment.MachineName
    End Function

    Friend Function GetUserNameStr() As String
        Return Environment.UserName
    End Function

    ''' <summary>
    ''' Reads the text of value sValueName under rkRoot\sKeyName. False when the key or the value is
    ''' missing or cannot be read.
    ''' </summary>
    Friend Function GetKeyValue(ByVal rkRoot As RegistryKey, ByVal sKeyName As String, ByVal sValueName As String, ByRef sValue As String) As Boolean
        Try
            Using rkKey As RegistryKey = rkRoot.OpenSubKey(sKeyName)
                If rkKey Is Nothing Then Return False
                Dim oValue As Object = rkKey.GetValue(sValueName)
                If oValue Is Nothing Then Return False
                sValue = oValue.ToString
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes sValue as value sValueName under rkRoot\sKeyName, creating the key when needed.
    ''' </summary>
    Friend Function UpdateKey(ByVal rkRoot As RegistryKey, ByVal sKeyName As String, ByVal sValueName As String, ByVal sValue As String) As Boolean
        Try
            Using rkKey As RegistryKey = rkRoot.CreateSubKey(sKeyName)
                rkKey.SetValue(sValueName, sValue)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function MakeFile(ByVal sFilePath As String, ByVal sData As String) As Boolean
        Try
            File.WriteAllText(sFilePath, sData)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function GetFile(ByVal sFilePath As String, ByRef sData As String) As Boolean
        Try
            sData = File.ReadAllText(sFilePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Joins the fields of a registration record into the one string that the registry value and
    ''' the data file hold.
    ''' </summary>
    Friend Function BuildRegDataStr(ByVal sName As String, ByVal sCompany As String, ByVal sSerial As String, ByVal sInstallDay As String, ByVal sComputerName As String) As String
        Return String.Join(REG_DELIM, sName, sCompany, sSerial, sInstallDay, sComputerName)
    End Function

    ''' <summary>
    ''' Splits a record of BuildRegDataStr back into its fields; a missing field gives String.Empty.
    ''' </summary>
    Friend Sub DecodeRegDataStr(ByVal sRegData As String, ByRef sName As String, ByRef sCompany As String, ByRef sSerial As String, ByRef sInstallDay As String, ByRef sComputerName As String)
        Dim sFields As String() = (If(sRegData, String.Empty) & New String(REG_DELIM(0), 4)).Split(REG_DELIM(0))
        sName = sFields(0)
        sCompany = sFields(1)
        sSerial = sFields(2)
        sInstallDay = sFields(3)
        sComputerName = sFields(4)
    End Sub

    ''' <summary>
    ''' The trial runs 31 days from the install day, counted to the later of today and the last day
    ''' seen. iDaysLeft is 30 less the days used; the trial is expired below 0, and also when the
    ''' install day is no day number within GetRegData's bounds.
    ''' </summary>
    Friend Function TrialExpired(ByVal sInstallDay As String, ByVal sLastDay As String, ByRef iDaysLeft As Integer) As Boolean
        Dim iInstallDay, iLastDay As Integer
        Dim iToday As Integer = JulianDay(Now)

        iDaysLeft = 0
        If Not Integer.TryParse(sInstallDay, iInstallDay) OrElse iInstallDay < 2415021 OrElse iInstallDay > 2488434 Then
            Return True
        End If
        If Integer.TryParse(sLastDay, iLastDay) AndAlso iLastDay > iToday Then iToday = iLastDay
        iDaysLeft = 30 - (iToday - iInstallDay)
        Return iDaysLeft < 0
    End Function

    ''' <summary>
    ''' Checks a registration key. The maker's key check is not part of this program, so no key is
    ''' accepted.
    ''' </summary>
    Friend Function RegValid(ByVal sName As String, ByVal sCompany As String, ByVal sSerial As String, ByVal sProduct As String) As Boolean
        Return False
    End Function

End Module
