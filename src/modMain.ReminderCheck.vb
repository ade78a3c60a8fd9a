' Builds GVar.RemindAlert, the list of entry names whose name or password has reached its change
' interval, by scanning every entry of the password list once against today's date. The list is
' reset first and then grown one slot for each due entry, so callers read it after this call
' returns. Any exception ends the scan quietly and keeps whatever names were added before it.
Partial Module modMain

    Friend Sub ReminderCheck(ByVal pmo As clsPasswordManager)
        Try
            Dim lastIndex As Integer
            Dim exceeded As Boolean
            Dim dateCreated As String
            Dim dateText As String
            Dim currentDay As Integer
            Dim dueDay As Integer

            ' When nothing is due, RemindAlert stays Nothing rather than becoming an empty array,
            ' so readers must test for Nothing.
            GVar.RemindAlert = Nothing

            If Not (pmo Is Nothing) Then
                If Not (pmo.PasswordList Is Nothing) Then
                    ' lastIndex holds the last filled index. The value -1 means nothing has been
                    ' added yet.
                    lastIndex = -1
                    For loopCounter As Integer = 0 To pmo.PasswordList.Length - 1
                        ' Reset for each entry so that an entry whose name is already due is not
                        ' listed a second time for its password.
                        exceeded = False
                        dateCreated = Trim(pmo.PasswordList(loopCounter).NameDateCreated)
                        String.Intern(dateCreated)
                        dateText = String.Empty
                        If Not String.Equals(dateCreated, String.Empty) Then
                            ' This reads characters 12 to 23 of the stored text, so a non-empty
                            ' value shorter than 24 characters throws and stops the whole scan at
                            ' the Catch.
                            dateText = Trim(dateCreated.Substring(12, 12))
                            String.Intern(dateText)
                        End If
                        If Not String.Equals(dateText, String.Empty) AndAlso IsDate(dateText) Then
                            If pmo.PasswordList(loopCounter).NameDaysToChange > 0 Then
                                ' For example, a creation day of 100 with 30 days to change gives
                                ' a dueDay of 130, and because the test is >=, the entry is due on
                                ' day 130 itself.
                                dueDay = modMain.JulianDay(CDate(dateText)) + pmo.PasswordList(loopCounter).NameDaysToChange
                                currentDay = modMain.JulianDay(Today)
                                If currentDay >= dueDay Then
                                    lastIndex += 1
                                    ' The array grows by exactly one element for each due entry,
                                    ' so lastIndex always equals its upper bound.
                                    ReDim Preserve GVar.RemindAlert(lastIndex)
                                    GVar.RemindAlert(lastIndex) = pmo.PasswordList(loopCounter).EntryName
                                    exceeded = True
                                End If
                            End If
                        End If

                        If Not exceeded Then
                            ' The password date is checked only when the name did not already put
                            ' this entry on the list.
                            dateCreated = Trim(pmo.PasswordList(loopCounter).PwdDateCreated)
                            String.Intern(dateCreated)
                            dateText = String.Empty
                            If Not String.Equals(dateCreated, String.Empty) Then
                                dateText = Trim(dateCreated.Substring(12, 12))
                                String.Intern(dateText)
                            End If
                            If Not String.Equals(dateText, String.Empty) AndAlso IsDate(dateText) Then
                                If pmo.PasswordList(loopCounter).PwdDaysToChange > 0 Then
                                    dueDay = modMain.JulianDay(CDate(dateText)) + pmo.PasswordList(loopCounter).PwdDaysToChange
                                    currentDay = modMain.JulianDay(Today)
                                    ' The same >= rule applies here, so the password is due on its
                                    ' due day itself.
                                    If currentDay >= dueDay Then
                                        lastIndex += 1
                                        ReDim Preserve GVar.RemindAlert(lastIndex)
                                        GVar.RemindAlert(lastIndex) = pmo.PasswordList(loopCounter).EntryName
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
