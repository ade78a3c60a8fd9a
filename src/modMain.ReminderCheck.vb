Partial Module modMain

    ''' <summary>
    ''' Rebuilds GVar.RemindAlert from scratch, with each entry listed at most once. Any exception
    ''' ends the scan and keeps only the names found so far.
    ''' </summary>
    Friend Sub ReminderCheck(ByVal pmo As clsPasswordManager)
        Try
            Dim daysPast As Integer
            Dim exceeded As Boolean
            Dim entryName As String
            Dim InsideWorkString As String
            Dim currentDays As Integer
            Dim passwordDays As Integer

            ' Cleared first so no earlier reminders carry over. It stays Nothing when no entry is
            ' due.
            GVar.RemindAlert = Nothing

            If Not (pmo Is Nothing) Then
                If Not (pmo.PasswordList Is Nothing) Then
                    ' daysPast holds the last filled index. The value -1 means nothing has been
                    ' added yet.
                    daysPast = -1
                    For loopCounter As Integer = 0 To pmo.PasswordList.Length - 1
                        exceeded = False
                        entryName = Trim(pmo.PasswordList(loopCounter).NameDateCreated)
                        String.Intern(entryName)
                        InsideWorkString = String.Empty
                        If Not String.Equals(entryName, String.Empty) Then
                            ' The date sits in characters 12 to 23. A trimmed value shorter than
                            ' 24 characters throws and stops the whole scan.
                            InsideWorkString = Trim(entryName.Substring(12, 12))
                            String.Intern(InsideWorkString)
                        End If
                        If Not String.Equals(InsideWorkString, String.Empty) AndAlso IsDate(InsideWorkString) Then
                            ' An interval of zero or less turns the reminder off.
                            If pmo.PasswordList(loopCounter).NameDaysToChange > 0 Then
                                ' For example, a day number of 1000 plus 90 means the entry is due
                                ' once today reaches 1090.
                                passwordDays = modMain.JulianDay(CDate(InsideWorkString)) + pmo.PasswordList(loopCounter).NameDaysToChange
                                currentDays = modMain.JulianDay(Today)
                                If currentDays >= passwordDays Then
                                    daysPast += 1
                                    ReDim Preserve GVar.RemindAlert(daysPast)
                                    GVar.RemindAlert(daysPast) = pmo.PasswordList(loopCounter).EntryName
                                    exceeded = True
                                End If
                            End If
                        End If

                        ' The password date is checked only when the name is not already due, so
                        ' no entry is added twice.
                        If Not exceeded Then
                            entryName = Trim(pmo.PasswordList(loopCounter).PwdDateCreated)
                            String.Intern(entryName)
                            InsideWorkString = String.Empty
                            If Not String.Equals(entryName, String.Empty) Then
                                InsideWorkString = Trim(entryName.Substring(12, 12))
                                String.Intern(InsideWorkString)
                            End If
                            If Not String.Equals(InsideWorkString, String.Empty) AndAlso IsDate(InsideWorkString) Then
                                If pmo.PasswordList(loopCounter).PwdDaysToChange > 0 Then
                                    passwordDays = modMain.JulianDay(CDate(InsideWorkString)) + pmo.PasswordList(loopCounter).PwdDaysToChange
                                    currentDays = modMain.JulianDay(Today)
                                    If currentDays >= passwordDays Then
                                        daysPast += 1
                                        ReDim Preserve GVar.RemindAlert(daysPast)
                                        GVar.RemindAlert(daysPast) = pmo.PasswordList(loopCounter).EntryName
                                    End If
                                End If
                            End If
                        End If

                    Next loopCounter
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

End Module
