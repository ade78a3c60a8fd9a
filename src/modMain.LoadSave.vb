Imports System.IO
Imports System.Text
Imports Simple_Password_Manager.SPMTool

Partial Module modMain

    ''' <summary>
    ''' Opens a password manager file and reports two results. The return value is False for a
    ''' missing file, a file shorter than 360 bytes, an unrecognised header, a failed LoadSPMFile
    ''' call or any exception. A True return with bValidPassword False means the file is intact but
    ''' the supplied password was rejected, so callers must check both. On success pmo holds the
    ''' loaded data, clamped into range, and bValidPassword is True. With no sPassword the login
    ''' dialog is shown; with one, it is checked against the file header directly.
    ''' </summary>
    Friend Function LoadPasswordManager(ByVal sFileName As String, ByRef pmo As clsPasswordManager, ByRef bValidPassword As Boolean, Optional ByVal sPassword As String = Nothing) As Boolean

        Dim sInnerError As String
        Dim sOuterError As String
        Dim iLoop As Integer
        Dim sWorkHints As String
        ' save existing password, so in case of an error we can restore it
        Dim sFilePwd As String = GVar.Pwd
        Dim sVerifyHashTag As String
        Dim sLabelText As String
        Dim fs As IO.FileStream
        Dim sr As IO.StreamReader
        Dim bKnownFile As Boolean
        Dim iHintsStart As Integer
        Dim iHintsEnd As Integer
        Dim iLength As Integer
        Dim sHashStart As String
        Dim sHashEnd As String
        Dim frmLogin As clsLogin

        Try

            ' Cleared first, so every exit except the final success path reports an invalid
            ' password, including the exception path.
            bValidPassword = False

            ' A missing file falls through to the final Else and returns False without touching
            ' pmo or GVar.
            If IO.File.Exists(sFileName) Then

                ' open SPM file
                fs = New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The reader is used only for the two header lines. Both it and the stream are
                ' closed on each exit below before the login form opens, and LoadSPMFile reopens
                ' the file by name.
                sr = New IO.StreamReader(fs)

                ' first, make sure this is a known SPD format
                ' read the file header, which contains a hash tag followed by the hints string

                ' make sure the file is big enough to hold the required strings

                If fs.Length >= 360 Then

                    ' Only set True when both header lines pass every check below, so any gap in
                    ' the chain leaves the file treated as unknown.
                    bKnownFile = False

                    ' Trim of a Nothing line returns an empty string, so an empty file body or a
                    ' missing first line is caught by the empty test that follows.
                    sWorkHints = Trim(sr.ReadLine) ' get a string of the maximum possible length which is more than can ever be used

                    If Not String.Equals(sWorkHints, String.Empty) Then
                        ' These markers must be produced the same way as the ones SaveSPMFile
                        ' writes around the hints, or the search below never finds them.
                        sHashStart = Hash("<Hints>")
                        sHashEnd = Hash("</Hints>")
                        ' Kept so the start index given to the end-marker search is never past the
                        ' end of the line.
                        iLength = sWorkHints.Length
                        'extract the hints string
                        iHintsStart = sWorkHints.IndexOf(sHashStart)
                        If iHintsStart >= 0 Then
                            ' An index equal to the length is still a legal start for IndexOf, so
                            ' a line that ends right after the start marker reaches the search
                            ' below and fails there with -1.
                            If iHintsStart + sHashStart.Length <= iLength Then
                                ' The search starts after the start marker, so the end marker is
                                ' never matched inside it.
                                iHintsEnd = sWorkHints.IndexOf(sHashEnd, iHintsStart + sHashStart.Length)
                                If iHintsEnd >= 0 Then
                                    ' For example, with start marker "AA", end marker "BB" and the
                                    ' line "AAxyzBB", iHintsStart is 0, the payload starts at 2,
                                    ' iHintsEnd is 5, and Substring(2, 3) gives "xyz".
                                    sWorkHints = sWorkHints.Substring(iHintsStart + sHashStart.Length, iHintsEnd - (iHintsStart + sHashStart.Length))

                                    ' read the file header
                                    GVar.FileHeader = Trim(sr.ReadLine)
                                    ' An empty or missing second line rejects the file even though
                                    ' the hints line was valid.
                                    If Not String.Equals(GVar.FileHeader, String.Empty) Then
                                        ' both strings are good, so treat this as a known file
                                        bKnownFile = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Past this point the stream is no longer needed, whichever branch runs.
                    If bKnownFile Then
                        ' the nested decryption works like this
                        ' the first layer decrypt uses an empty key
                        ' the second layer (home site) decrypt gives the cleartext hint string

                        GVar.Hints = Decrypt(Decrypt(sWorkHints, "", "", sInnerError), "", GVar.HomeSite, sOuterError)

                    Else

                        ' Both objects were created above, so these tests always pass on this
                        ' path; they only guard the Close calls.
                        If sr IsNot Nothing Then
                            sr.Close()
                        End If
                        If fs IsNot Nothing Then
                            fs.Close()
                        End If

                        ' if not a known file, then return to user
                        ' these checks are necessary even if the checks for length at the front are done
                        ' because, assuming SPM is working properly, then any changes in the file length must be the result
                        ' of an external intrusion into the user's SPM file
                        ' security ...
                        Return False

                    End If

                Else

                    ' Same clean-up for a file shorter than 360 bytes, which is rejected without
                    ' reading anything.
                    If sr IsNot Nothing Then
                        sr.Close()
                    End If
                    If fs IsNot Nothing Then
                        fs.Close()
                    End If

                    'error: file is not long enough to contain required information
                    Return False

                End If

                ' Closed before the dialog or the password check, so the file is not held open
                ' while LoadSPMFile works on it.
                If sr IsNot Nothing Then
                    sr.Close()
                End If
                If fs IsNot Nothing Then
                    fs.Close()
                End If

                ' finally, we are ready to open the secure file

                If sPassword Is Nothing Then
                    ' if this is a start up load of SPM with no command selection
                    ' then the user enters the password in the login form

                    frmLogin = New clsLogin
                    ' The login form is filled with its title, prompt and hints label before it is
                    ' shown modally.
                    With frmLogin

                        ' The form's caption is stored encrypted and decrypted at run time. The
                        ' labels below follow the same pattern, and each Decrypt call reuses
                        ' sOuterError for its error output.
                        sLabelText = "tl;DTmefGBxZ?iPDXNaSiyFF]c<GsfYmmWBioUQ]>kQc<XW]V["
                        .Text = Decrypt(sLabelText, "", "", sOuterError)

                        ' opening the configuration file

                        If Trim(sFileName.ToLower) = "config.spd" Then

                            ' The test lower-cases and trims the whole argument. "CONFIG.SPD"
                            ' therefore matches, but a name with a directory in front of it takes
                            ' the normal-open branch.
                            sLabelText = "?TyF^FKh_^iKubhjsjvTDjaSU_HwrjY>vG[]`["
                            .labLogin.Text = Decrypt(sLabelText, "", "", sOuterError)

                        Else
                            ' just a normal open

                            sLabelText = "KuRoHzM\oD[cmgH;]W>pW?I<GOnQVUwHsQwmgevUMhG[]"
                            .labLogin.Text = Decrypt(sLabelText, "", "", sOuterError)

                        End If

                        String.Intern(GVar.Hints)
                        ' The hints label is shown only when the decoded hints are not blank after
                        ' trimming. A Nothing value trims to an empty string, so it also hides the
                        ' label.
                        If Not String.Equals(Trim(GVar.Hints), String.Empty) Then
                            sLabelText = "klX\NSHjKC`bGiCTZxBYGwV[]"
                            .labHints.Text = Decrypt(sLabelText, "", "", sOuterError)
                            .labHints.Visible = True
                        Else
                            .labHints.Visible = False
                        End If

                        ' Cleared so that no message from an earlier use of the form is shown.
                        .labError.Text = String.Empty

                        ' center the login on the screen
                        .StartPosition = FormStartPosition.CenterScreen

                        'prepare a zero attempt count
                        GVar.Valid = False
                        ' GVar.Valid is read after the dialog closes, so it must start False here.
                        ' Otherwise a value left over from an earlier login could let the file
                        ' load without a new password entry.
                        GVar.Count = 0
                        ' Both a DialogResult of OK and GVar.Valid are required. Any other outcome
                        ' runs the End statement in the Else branch, which ends the whole
                        ' application.
                        If .ShowDialog() = DialogResult.OK AndAlso GVar.Valid Then
                            'login accepted, load the file
                            pmo = LoadSPMFile(sFileName)
                            ' LoadSPMFile returns Nothing on failure and has already shown its
                            ' message, so only the failure is passed on here.
                            If pmo Is Nothing Then
                                'error during load is already shown
                                'return with failure
                                Return False
                            Else
                                ' The cleartext hints decoded from this file's first line are
                                ' stored on the loaded object. SaveSPMFile writes them back from
                                ' pmo.Hints when no new password is pending.
                                pmo.Hints = GVar.Hints
                                ' this is only executed after successful password entry and successful file loading
                            End If
                        Else
                            End
                        End If

                    End With

                Else
                    ' give password as a high-level argument which has the highest priority
                    ' this might be the default or the user supplied password in ChangePassword()

                    GVar.Valid = False
                    ' Reset so that an error text left over from the label decryption above cannot
                    ' fail this check.
                    sOuterError = Nothing

                    'first decrypt with user given password
                    sVerifyHashTag = Decrypt(Decrypt(GVar.FileHeader, "", sPassword, sInnerError), "", GVar.HomeSite, sOuterError)
                    If String.Equals(sInnerError, String.Empty) AndAlso String.Equals(sVerifyHashTag, "Simple Password Manager 1.0") Then
                        String.Intern(sInnerError)
                        String.Intern(sOuterError)
                    End If

                    ' Three conditions must all hold: no inner error, no outer error, and an exact
                    ' match with the tag that SaveSPMFile writes. Trim turns a Nothing error into
                    ' an empty string, so Nothing counts as no error.
                    If String.Equals(Trim(sInnerError), String.Empty) AndAlso String.Equals(Trim(sOuterError), String.Empty) AndAlso String.Equals(sVerifyHashTag, "Simple Password Manager 1.0") Then
                        'the password matched given parameter so we can proceed
                        GVar.Pwd = sPassword
                        GVar.Valid = True
                    Else
                        'try the last known password if any
                        If String.Equals(sPassword, String.Empty) Then
                            'check if the password is still the last used password
                            sOuterError = Nothing
                            ' Only an empty sPassword falls back to the password already held in
                            ' GVar.Pwd. For example, passing "" after a session is open re-checks
                            ' the file against the current password instead of failing at once.
                            sVerifyHashTag = Decrypt(Decrypt(GVar.FileHeader, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                            If String.Equals(sInnerError, String.Empty) AndAlso String.Equals(sVerifyHashTag, "Simple Password Manager 1.0") Then
                                String.Intern(sInnerError)
                                String.Intern(sOuterError)
                            End If

                            If String.Equals(Trim(sInnerError), String.Empty) AndAlso String.Equals(Trim(sOuterError), String.Empty) AndAlso String.Equals(sVerifyHashTag, "Simple Password Manager 1.0") Then
                                'verified
                                GVar.Valid = True
                            Else
                                'it is not
                                bValidPassword = False
                                ' Returns True with bValidPassword False: the file itself is fine,
                                ' but neither the supplied password nor the current one opens it.
                                ' GVar.Pwd has not been changed on this path.
                                Return True
                            End If

                        Else
                            'report to caller that the password is not valid
                            bValidPassword = False
                            ' A non-empty password that fails the check is reported the same way.
                            ' The caller can then ask for the password again instead of treating
                            ' the file as damaged.
                            Return True
                        End If
                    End If

                    ' GVar.Valid can only be True here after one of the two header checks above
                    ' succeeded.
                    If GVar.Valid Then
                        ' The file is read a second time, now in full, using the password that was
                        ' just verified.
                        pmo = LoadSPMFile(sFileName)
                        'if not successful then restore password and return with no success
                        If pmo Is Nothing Then
                            'restore old password and exit, error during load is already shown
                            GVar.Pwd = sFilePwd
                            'return with failure
                            Return False
                        Else
                            ' Same hints hand-over as in the login path, so both paths leave pmo
                            ' in the same state.
                            pmo.Hints = GVar.Hints
                        End If
                    End If

                End If

                ' at this point GVar.Valid is TRUE if password is valid
                ' it is either the given one or the user enters it successfully via the form

                If GVar.Valid Then
                    ' pmo is set here on both paths, because each one returned early when
                    ' LoadSPMFile gave Nothing. The clamping below therefore applies to every
                    ' successful load.
                    With pmo
                        ' max check included for future upgrades
                        ' but these checks are required if file already exists or was
                        ' subsequently deleted

                        If Not .PasswordList Is Nothing Then
                            ' The index is clamped into the list bounds. With three entries, 5
                            ' becomes 2 and -1 becomes 0. With an empty list, a negative index
                            ' becomes 0 and a non-negative one becomes -1, because the upper bound
                            ' is then -1.
                            If .PasswordListIndex < 0 Then
                                .PasswordListIndex = 0
                            ElseIf .PasswordListIndex > .PasswordList.Length - 1 Then
                                .PasswordListIndex = .PasswordList.Length - 1
                            End If

                            ' Each entry's name-generator and password-generator settings are
                            ' clamped by the same rules, so out-of-range values in a file are
                            ' corrected on load.
                            For iLoop = 0 To .PasswordList.Length - 1
                                With .PasswordList(iLoop)
                                    With .NameGenSetup
                                        ' Both lengths are kept in 1 to 100, and then MinLength is
                                        ' lowered to MaxLength. For example, a minimum of 120 and
                                        ' a maximum of 8 become 100 and 8, and then 8 and 8.
                                        If .MinLength < 1 Then
                                            .MinLength = 1
                                        ElseIf .MinLength > 100 Then
                                            .MinLength = 100
                                        End If
                                        If .MaxLength < 1 Then
                                            .MaxLength = 1
                                        ElseIf .MaxLength > 100 Then
                                            .MaxLength = 100
                                        End If

                                        ' This runs after both bounds are clamped, so the final
                                        ' pair always satisfies 1 <= MinLength <= MaxLength <=
                                        ' 100.
                                        If .MinLength > .MaxLength Then
                                            .MinLength = .MaxLength
                                        End If

                                        ' Each percentage is clamped to 0 to 100 on its own.
                                        ' Nothing here makes the three percentages add up to any
                                        ' total.
                                        If .LettersConfig.Percent < 0 Then
                                            .LettersConfig.Percent = 0
                                        End If
                                        If .LettersConfig.Percent > 100 Then
                                            .LettersConfig.Percent = 100
                                        End If
                                        If .DigitsConfig.Percent < 0 Then
                                            .DigitsConfig.Percent = 0
                                        End If
                                        If .DigitsConfig.Percent > 100 Then
                                            .DigitsConfig.Percent = 100
                                        End If
                                        If .SpecialsConfig.Percent < 0 Then
                                            .SpecialsConfig.Percent = 0
                                        End If
                                        If .SpecialsConfig.Percent > 100 Then
                                            .SpecialsConfig.Percent = 100
                                        End If
                                        ' MixLevel is kept in the same 0 to 100 range as the
                                        ' percentages.
                                        If .MixLevel < 0 Then
                                            .MixLevel = 0
                                        End If
                                        If .MixLevel > 100 Then
                                            .MixLevel = 100
                                        End If

                                    End With

                                    ' The password generator gets the same clamping as the name
                                    ' generator, step for step.
                                    With .PwdGenSetup
                                        If .MinLength < 1 Then
                                            .MinLength = 1
                                        ElseIf .MinLength > 100 Then
                                            .MinLength = 100
                                        End If

                                        If .MaxLength < 1 Then
                                            .MaxLength = 1
                                        ElseIf .MaxLength > 100 Then
                                            .MaxLength = 100
                                        End If

                                        ' Same ordering rule as for the name generator, applied
                                        ' after the length bounds.
                                        If .MinLength > .MaxLength Then
                                            .MinLength = .MaxLength
                                        End If

                                        If .LettersConfig.Percent < 0 Then
                                            .LettersConfig.Percent = 0
                                        End If
                                        If .LettersConfig.Percent > 100 Then
                                            .LettersConfig.Percent = 100
                                        End If
                                        If .DigitsConfig.Percent < 0 Then
                                            .DigitsConfig.Percent = 0
                                        End If
                                        If .DigitsConfig.Percent > 100 Then
                                            .DigitsConfig.Percent = 100
                                        End If
                                        If .SpecialsConfig.Percent < 0 Then
                                            .SpecialsConfig.Percent = 0
                                        End If
                                        If .SpecialsConfig.Percent > 100 Then
                                            .SpecialsConfig.Percent = 100
                                        End If
                                        If .MixLevel < 0 Then
                                            ' Written as one If/ElseIf here, but with the same
                                            ' effect as the two separate tests used for the name
                                            ' generator.
                                            .MixLevel = 0
                                        ElseIf .MixLevel > 100 Then
                                            .MixLevel = 100
                                        End If
                                    End With
                                End With
                            Next iLoop
                        End If
                    End With

                    ' The only place that sets bValidPassword to True, just before the only
                    ' success return.
                    bValidPassword = True

                    ' successful load of a valid SPM file
                    Return True
                Else
                    ' failure, return existing password back to original
                    GVar.Pwd = sFilePwd
                End If

                'return with no success
                Return False

            Else
                ' The file does not exist, so this is a plain failure and GVar is untouched.
                Return False

            End If

        Catch ex As Exception

            ' Any exception yields False. bValidPassword is False at that point, because it is
            ' only set True just before the success return.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Resets pmo's general settings to fixed defaults and drops the whole entry list. LeftPos,
    ''' TopPos, PasswordListIndex and Hints are not set here, so they keep whatever values pmo
    ''' already had.
    ''' </summary>
    Friend Sub DefaultInit(ByRef pmo As clsPasswordManager)

        With pmo
            .AppName = String.Empty
            .AppVersion = String.Empty
            .HelpViewHeight = 106
            .NoSaveOnExit = False
            .NoDeletionPrompt = False
            .NotesWordWrap = True
            .HistWordWrap = False

            ' defines the whole password list
            .PasswordList = Nothing
        End With

    End Sub

    ''' <summary>
    ''' Builds the whole file in memory and writes it in one go, returning False on any exception.
    ''' The first line holds the hints between hashed markers, and the second holds the encrypted
    ''' verification tag; LoadPasswordManager reads these two lines. The rest is a single line of
    ''' hashed tag markers around each field, with text fields encrypted and numbers and Booleans
    ''' written as plain text.
    ''' </summary>
    Friend Function SaveSPMFile(ByVal sFileName As String, ByVal pmo As clsPasswordManager) As Boolean

        ' These two markers must be built exactly like the ones LoadPasswordManager searches for
        ' in the first line.
        Dim sHintsHdr As String = Hash("<Hints>")
        Dim sHintsTrl As String = Hash("</Hints>")

        Dim iLoop1, iLoop2 As Integer
        Dim sPassword As String
        Dim sHints As String

        Dim sDataHdr As String
        Dim sDataTrl As String
        Dim sElemHdr As String
        Dim sAppNameHdr As String
        Dim sAppNameTrl As String
        Dim sAppVerHdr As String
        Dim sAppVerTrl As String
        Dim sLeftPosHdr As String
        Dim sLeftPosTrl As String
        Dim sTopPosHdr As String
        Dim sTopPosTrl As String
        Dim sHelpViewHeightHdr As String
        Dim sHelpViewHeightTrl As String
        Dim sNoSaveOnExitHdr As String
        Dim sNoSaveOnExitTrl As String
        Dim sNoDeletionPromptHdr As String
        Dim sNoDeletionPromptTrl As String
        Dim sNotesWordWrapHdr As String
        Dim sNotesWordWrapTrl As String
        Dim sHistWordWrapHdr As String
        Dim sHistWordWrapTrl As String
        Dim sPasswordListIndexHdr As String
        Dim sPasswordListIndexTrl As String
        Dim sPasswordListHdr As String
        Dim sPasswordListTrl As String
        Dim sListEntryHdr As String
        Dim sListEntryTrl As String
        Dim sEntryNameHdr As String
        Dim sEntryNameTrl As String
        Dim sLoginNameHdr As String
        Dim sLoginNameTrl As String
        Dim sNameDateCreatedHdr As String
        Dim sNameDateCreatedTrl As String
        Dim sNameDaysToChangeHdr As String
        Dim sNameDaysToChangeTrl As String
        Dim sNameDispDaysLeftHdr As String
        Dim sNameDispDaysLeftTrl As String
        Dim sNameGenSetupHdr As String
        Dim sNameGenSetupTrl As String
        Dim sPasswordHdr As String
        Dim sPasswordTrl As String
        Dim sPwdDateCreatedHdr As String
        Dim sPwdDateCreatedTrl As String
        Dim sPwdDaysToChangeHdr As String
        Dim sPwdDaysToChangeTrl As String
        Dim sPwdDispDaysLeftHdr As String
        Dim sPwdDispDaysLeftTrl As String
        Dim sPwdGenSetupHdr As String
        Dim sPwdGenSetupTrl As String
        Dim sMinLengthHdr As String
        Dim sMinLengthTrl As String
        Dim sMaxLengthHdr As String
        Dim sMaxLengthTrl As String
        Dim sMixHdr As String
        Dim sMixTrl As String
        Dim sMixLevelHdr As String
        Dim sMixLevelTrl As String
        Dim sIncludeLettersHdr As String
        Dim sIncludeLettersTrl As String
        Dim sUseUpperCaseHdr As String
        Dim sUseUpperCaseTrl As String
        Dim sUseLowerCaseHdr As String
        Dim sUseLowerCaseTrl As String
        Dim sLettersConfigHdr As String
        Dim sLettersConfigTrl As String
        Dim sPercentHdr As String
        Dim sPercentTrl As String
        Dim sIncludeDigitsHdr As String
        Dim sIncludeDigitsTrl As String
        Dim sDigitsConfigHdr As String
        Dim sDigitsConfigTrl As String
        Dim sIncludeSpecialsHdr As String
        Dim sIncludeSpecialsTrl As String
        Dim sSpecialsConfigHdr As String
        Dim sSpecialsConfigTrl As String
        Dim sExcludeCharsHdr As String
        Dim sExcludeCharsTrl As String
        Dim sExcCharHdr As String
        Dim sExcCharTrl As String
        Dim sPasswordNoteHdr As String
        Dim sPasswordNoteTrl As String
        Dim sChangeHistoryHdr As String
        Dim sChangeHistoryTrl As String

        ' Each field is wrapped between the hashed forms of an opening and a closing tag name. A
        ' reader must search for these same hashed strings, in this nesting order, to find each
        ' value.
        sDataHdr = Hash("<SimplePasswordManager>")
        sDataTrl = Hash("</SimplePasswordManager>")
        sAppNameHdr = Hash("<AppName>")
        sAppNameTrl = Hash("</AppName>")
        sAppVerHdr = Hash("<AppVersion>")
        sAppVerTrl = Hash("</AppVersion>")
        sLeftPosHdr = Hash("<LeftPos>")
        sLeftPosTrl = Hash("</LeftPos>")
        sTopPosHdr = Hash("<TopPos>")
        sTopPosTrl = Hash("</TopPos>")
        sHelpViewHeightHdr = Hash("<HelpViewHeight>")
        sHelpViewHeightTrl = Hash("</HelpViewHeight>")
        sNoSaveOnExitHdr = Hash("<NoSaveOnExit>")
        sNoSaveOnExitTrl = Hash("</NoSaveOnExit>")
        sNoDeletionPromptHdr = Hash("<NoDeletionPrompt>")
        sNoDeletionPromptTrl = Hash("</NoDeletionPrompt>")
        sNotesWordWrapHdr = Hash("<NotesWordWrap>")
        sNotesWordWrapTrl = Hash("</NotesWordWrap>")
        sHistWordWrapHdr = Hash("<HistWordWrap>")
        sHistWordWrapTrl = Hash("</HistWordWrap>")
        sPasswordListIndexHdr = Hash("<PasswordListIndex>")
        sPasswordListIndexTrl = Hash("</PasswordListIndex>")
        sPasswordListHdr = Hash("<PasswordList>")
        sPasswordListTrl = Hash("</PasswordList>")
        sListEntryHdr = Hash("<ListEntry>")
        sListEntryTrl = Hash("</ListEntry>")
        sEntryNameHdr = Hash("<EntryName>")
        sEntryNameTrl = Hash("</EntryName>")
        sLoginNameHdr = Hash("<LoginName>")
        sLoginNameTrl = Hash("</LoginName>")
        sNameDateCreatedHdr = Hash("<NameDateCreated>")
        sNameDateCreatedTrl = Hash("</NameDateCreated>")
        sNameDaysToChangeHdr = Hash("<NameDaysToChange>")
        sNameDaysToChangeTrl = Hash("</NameDaysToChange>")
        sNameDispDaysLeftHdr = Hash("<NameDispDaysLeft>")
        sNameDispDaysLeftTrl = Hash("</NameDispDaysLeft>")
        sNameGenSetupHdr = Hash("<NameGenSetup>")
        sNameGenSetupTrl = Hash("</NameGenSetup>")
        sPasswordHdr = Hash("<Password>")
        sPasswordTrl = Hash("</Password>")
        sPwdDateCreatedHdr = Hash("<PwdDateCreated>")
        sPwdDateCreatedTrl = Hash("</PwdDateCreated>")
        sPwdDaysToChangeHdr = Hash("<PwdDaysToChange>")
        sPwdDaysToChangeTrl = Hash("</PwdDaysToChange>")
        sPwdDispDaysLeftHdr = Hash("<PwdDispDaysLeft>")
        sPwdDispDaysLeftTrl = Hash("</PwdDispDaysLeft>")
        sPwdGenSetupHdr = Hash("<PwdGenSetup>")
        sPwdGenSetupTrl = Hash("</PwdGenSetup>")
        sMinLengthHdr = Hash("<MinLength>")
        sMinLengthTrl = Hash("</MinLength>")
        sMaxLengthHdr = Hash("<MaxLength>")
        sMaxLengthTrl = Hash("</MaxLength>")
        sMixHdr = Hash("<Mix>")
        sMixTrl = Hash("</Mix>")
        sMixLevelHdr = Hash("<MixLevel>")
        sMixLevelTrl = Hash("</MixLevel>")
        sIncludeLettersHdr = Hash("<IncludeLetters>")
        sIncludeLettersTrl = Hash("</IncludeLetters>")
        sUseUpperCaseHdr = Hash("<UseUpperCase>")
        sUseUpperCaseTrl = Hash("</UseUpperCase>")
        sUseLowerCaseHdr = Hash("<UseLowerCase>")
        sUseLowerCaseTrl = Hash("</UseLowerCase>")
        sLettersConfigHdr = Hash("<LettersConfig>")
        sLettersConfigTrl = Hash("</LettersConfig>")
        sPercentHdr = Hash("<Percent>")
        sPercentTrl = Hash("</Percent>")
        sIncludeDigitsHdr = Hash("<IncludeDigits>")
        sIncludeDigitsTrl = Hash("</IncludeDigits>")
        sDigitsConfigHdr = Hash("<DigitsConfig>")
        sDigitsConfigTrl = Hash("</DigitsConfig>")
        sIncludeSpecialsHdr = Hash("<IncludeSpecials>")
        sIncludeSpecialsTrl = Hash("</IncludeSpecials>")
        sSpecialsConfigHdr = Hash("<SpecialsConfig>")
        sSpecialsConfigTrl = Hash("</SpecialsConfig>")
        sExcludeCharsHdr = Hash("<ExcludeChars>")
        sExcludeCharsTrl = Hash("</ExcludeChars>")
        sExcCharHdr = Hash("<ExcChar>")
        sExcCharTrl = Hash("</ExcChar>")
        sPasswordNoteHdr = Hash("<PasswordNote>")
        sPasswordNoteTrl = Hash("</PasswordNote>")
        sChangeHistoryHdr = Hash("<ChangeHistory>")
        sChangeHistoryTrl = Hash("</ChangeHistory>")

        Dim sEncryptedValue As String
        Dim sInnerError As String
        Dim sOuterError As String
        'All file output are written in one block
        Dim sbFileBlock As New StringBuilder

        Try

            ' When a new login password is pending, both it and the new hints are used. The file
            ' is then written so that only the new password opens it, while a Nothing value keeps
            ' the current password and hints.
            If GVar.NewLoginPass Is Nothing Then
                'current file
                sPassword = GVar.Pwd
                sHints = pmo.Hints
            Else
                sPassword = GVar.NewLoginPass
                sHints = GVar.NewHints
            End If

            With pmo
                'only the Hints section is not encrypted with the password
                sEncryptedValue = Encrypt(Encrypt(sHints, "", GVar.HomeSite, sInnerError), "", "", sOuterError)
                ' CRLF ends the first line, so the loader's first ReadLine gets exactly this
                ' marker-wrapped hints string.
                sElemHdr = sHintsHdr & sEncryptedValue & sHintsTrl & vbCrLf
                sbFileBlock.Append(sElemHdr)
                ' This exact text is what LoadPasswordManager compares the decrypted second line
                ' against. Changing it would make every existing file fail the password check.
                sElemHdr = "Simple Password Manager 1.0"
                ' The outer layer here is keyed by the password that is being saved, so this line
                ' is what proves a password right on the next load.
                sEncryptedValue = Encrypt(Encrypt(sElemHdr, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                ' The second CRLF ends the header. Everything appended after it forms one unbroken
                ' line.
                sElemHdr = sEncryptedValue & vbCrLf
                sbFileBlock.Append(sElemHdr)

                ' The opening data marker follows directly, with no line break.
                sElemHdr = sDataHdr
                sbFileBlock.Append(sElemHdr)

                'encrypt with GVar.Pwd or with NewLoginPass
                sElemHdr = String.Empty
                ' Text fields get two layers: HomeSite inside and the save password outside, the
                ' reverse of the order the load check removes them.
                sEncryptedValue = Encrypt(Encrypt(.AppName, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                sElemHdr = sElemHdr + sAppNameHdr + sEncryptedValue + sAppNameTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sEncryptedValue = Encrypt(Encrypt(.AppVersion, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                sElemHdr = sElemHdr + sAppVerHdr + sEncryptedValue + sAppVerTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                ' Numeric and Boolean settings are stored as plain ToString text inside their
                ' hashed markers and are not encrypted. A Boolean is written as "True" or "False".
                sElemHdr = sElemHdr + sLeftPosHdr + .LeftPos.ToString + sLeftPosTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sTopPosHdr + .TopPos.ToString + sTopPosTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sHelpViewHeightHdr + .HelpViewHeight.ToString + sHelpViewHeightTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sNoSaveOnExitHdr + .NoSaveOnExit.ToString + sNoSaveOnExitTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sNoDeletionPromptHdr + .NoDeletionPrompt.ToString + sNoDeletionPromptTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sNotesWordWrapHdr + .NotesWordWrap.ToString + sNotesWordWrapTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sHistWordWrapHdr + .HistWordWrap.ToString + sHistWordWrapTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                ' The index is written as it is; LoadPasswordManager clamps it back into the list
                ' bounds after loading.
                sElemHdr = sElemHdr + sPasswordListIndexHdr + .PasswordListIndex.ToString + sPasswordListIndexTrl
                sbFileBlock.Append(sElemHdr)
                sElemHdr = String.Empty
                sElemHdr = sElemHdr + sPasswordListHdr
                sbFileBlock.Append(sElemHdr)

                ' A Nothing list still produces an opening and closing list marker, so the data
                ' has the same outer structure either way.
                If .PasswordList Is Nothing Then

                    sElemHdr = String.Empty
                    sElemHdr = sElemHdr + sPasswordListTrl
                    sbFileBlock.Append(sElemHdr)

                Else
                    ' The entries are written in array order, each wrapped in its own list-entry
                    ' markers.
                    For iLoop1 = 0 To pmo.PasswordList.Length - 1
                        With .PasswordList(iLoop1)

                            If .EntryName IsNot Nothing Then
                                String.Intern(.EntryName)
                            End If

                            'entries without a name are not saved
                            If Not String.Equals(.EntryName, "") Then

                                'list element - and entry - to save
                                sElemHdr = String.Empty
                                ' Only an entry whose name equals the empty string is skipped.
                                ' String.Equals treats Nothing as different from "", so an entry
                                ' with a Nothing name still passes and is saved.
                                sElemHdr = sElemHdr + sListEntryHdr
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sEncryptedValue = Encrypt(Encrypt(.EntryName, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sEntryNameHdr + sEncryptedValue + sEntryNameTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sEncryptedValue = Encrypt(Encrypt(.LoginName, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sLoginNameHdr + sEncryptedValue + sLoginNameTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                ' The creation date is a text field and goes through the same two
                                ' encryption layers as the name fields.
                                sEncryptedValue = Encrypt(Encrypt(.NameDateCreated, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sNameDateCreatedHdr + sEncryptedValue + sNameDateCreatedTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                ' The day counts are written in plain text, like the other numeric
                                ' fields.
                                sElemHdr = sElemHdr + sNameDaysToChangeHdr + .NameDaysToChange.ToString + sNameDaysToChangeTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sElemHdr = sElemHdr + sNameDispDaysLeftHdr + .NameDispDaysLeft.ToString + sNameDispDaysLeftTrl
                                sbFileBlock.Append(sElemHdr)

                                With .NameGenSetup
                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    ' NAME GEN SETUP
                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    sElemHdr = String.Empty
                                    ' The generator settings are nested inside the entry, between
                                    ' their own opening and closing markers.
                                    sElemHdr = sElemHdr + sNameGenSetupHdr
                                    sbFileBlock.Append(sElemHdr)

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMinLengthHdr + .MinLength.ToString + sMinLengthTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMaxLengthHdr + .MaxLength.ToString + sMaxLengthTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    ' Mix is written in plain text via ToString, next to the
                                    ' numeric MixLevel.
                                    sElemHdr = sElemHdr + sMixHdr + .Mix.ToString + sMixTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMixLevelHdr + .MixLevel.ToString + sMixLevelTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeLettersHdr + .IncludeLetters.ToString + sIncludeLettersTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sUseUpperCaseHdr + .UseUpperCase.ToString + sUseUpperCaseTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sUseLowerCaseHdr + .UseLowerCase.ToString + sUseLowerCaseTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .LettersConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        ' Each character-class block contains only its Percent
                                        ' value.
                                        sElemHdr = sElemHdr + sLettersConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        ' The same Percent markers are used for letters, digits
                                        ' and specials. Only the enclosing config markers tell the
                                        ' three values apart, so the nesting must stay as it is.
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sLettersConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeDigitsHdr + .IncludeDigits.ToString + sIncludeDigitsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .DigitsConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sDigitsConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sDigitsConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeSpecialsHdr + .IncludeSpecials.ToString + sIncludeSpecialsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .SpecialsConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sSpecialsConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sSpecialsConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    ' The exclude-list wrapper is always written. A Nothing list
                                    ' gives an empty pair of markers.
                                    sElemHdr = sElemHdr + sExcludeCharsHdr
                                    sbFileBlock.Append(sElemHdr)

                                    If .ExcludeChars IsNot Nothing Then
                                        For iLoop2 = 0 To .ExcludeChars.Length - 1

                                            sElemHdr = String.Empty
                                            ' Each excluded item is encrypted separately and
                                            ' wrapped in its own item markers, so the list length
                                            ' is kept in the file.
                                            sEncryptedValue = Encrypt(Encrypt(.ExcludeChars(iLoop2), "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                            sElemHdr = sElemHdr + sExcCharHdr + sEncryptedValue + sExcCharTrl

                                            sbFileBlock.Append(sElemHdr)
                                        Next
                                    End If

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sExcludeCharsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sNameGenSetupTrl
                                    sbFileBlock.Append(sElemHdr)

                                End With

                                sElemHdr = String.Empty
                                ' The stored password is a text field and gets the same two-layer
                                ' encryption under the save password.
                                sEncryptedValue = Encrypt(Encrypt(.Password, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sPasswordHdr + sEncryptedValue + sPasswordTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sEncryptedValue = Encrypt(Encrypt(.PwdDateCreated, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sPwdDateCreatedHdr + sEncryptedValue + sPwdDateCreatedTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sElemHdr = sElemHdr + sPwdDaysToChangeHdr + .PwdDaysToChange.ToString + sPwdDaysToChangeTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sElemHdr = sElemHdr + sPwdDispDaysLeftHdr + .PwdDispDaysLeft.ToString + sPwdDispDaysLeftTrl
                                sbFileBlock.Append(sElemHdr)

                                With .PwdGenSetup

                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    ' PWD GEN SETUP
                                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                    sElemHdr = String.Empty
                                    ' The password-generator block uses the same inner markers and
                                    ' order as the name-generator block. Only the outer markers
                                    ' differ.
                                    sElemHdr = sElemHdr + sPwdGenSetupHdr
                                    sbFileBlock.Append(sElemHdr)

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMinLengthHdr + .MinLength.ToString + sMinLengthTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMaxLengthHdr + .MaxLength.ToString + sMaxLengthTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMixHdr + .Mix.ToString + sMixTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sMixLevelHdr + .MixLevel.ToString + sMixLevelTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeLettersHdr + .IncludeLetters.ToString + sIncludeLettersTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sUseUpperCaseHdr + .UseUpperCase.ToString + sUseUpperCaseTrl
                                    sbFileBlock.Append(sElemHdr)
                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sUseLowerCaseHdr + .UseLowerCase.ToString + sUseLowerCaseTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .LettersConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sLettersConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sLettersConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeDigitsHdr + .IncludeDigits.ToString + sIncludeDigitsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .DigitsConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sDigitsConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sDigitsConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sIncludeSpecialsHdr + .IncludeSpecials.ToString + sIncludeSpecialsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    With .SpecialsConfig

                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        ' SETUP CHAR
                                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sSpecialsConfigHdr
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sPercentHdr + .Percent.ToString + sPercentTrl
                                        sbFileBlock.Append(sElemHdr)

                                        sElemHdr = String.Empty
                                        sElemHdr = sElemHdr + sSpecialsConfigTrl
                                        sbFileBlock.Append(sElemHdr)

                                    End With

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sExcludeCharsHdr
                                    sbFileBlock.Append(sElemHdr)

                                    If .ExcludeChars IsNot Nothing Then
                                        For iLoop2 = 0 To .ExcludeChars.Length - 1

                                            sElemHdr = String.Empty
                                            ' Same per-item encryption as in the name generator's
                                            ' exclude list.
                                            sEncryptedValue = Encrypt(Encrypt(.ExcludeChars(iLoop2), "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                            sElemHdr = sElemHdr + sExcCharHdr + sEncryptedValue + sExcCharTrl

                                            sbFileBlock.Append(sElemHdr)
                                        Next
                                    End If

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sExcludeCharsTrl
                                    sbFileBlock.Append(sElemHdr)

                                    sElemHdr = String.Empty
                                    sElemHdr = sElemHdr + sPwdGenSetupTrl
                                    sbFileBlock.Append(sElemHdr)

                                End With

                                sElemHdr = String.Empty
                                ' The note and the change history are the last two fields of an
                                ' entry, and both are encrypted.
                                sEncryptedValue = Encrypt(Encrypt(.PasswordNote, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sPasswordNoteHdr + sEncryptedValue + sPasswordNoteTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                sEncryptedValue = Encrypt(Encrypt(.ChangeHistory, "", GVar.HomeSite, sInnerError), "", sPassword, sOuterError)
                                sElemHdr = sElemHdr + sChangeHistoryHdr + sEncryptedValue + sChangeHistoryTrl
                                sbFileBlock.Append(sElemHdr)
                                sElemHdr = String.Empty
                                ' Closing the entry here keeps skipped, unnamed entries from
                                ' leaving an unbalanced marker behind.
                                sElemHdr = sElemHdr + sListEntryTrl
                                sbFileBlock.Append(sElemHdr)

                            End If

                        End With
                    Next

                    sElemHdr = String.Empty
                    ' The closing list marker is written only after the loop, in this branch. The
                    ' Nothing branch writes its own.
                    sElemHdr = sElemHdr + sPasswordListTrl
                    sbFileBlock.Append(sElemHdr)
                End If

                ' The closing data marker ends the single data line; no trailing CRLF is added.
                sElemHdr = sDataTrl
                sbFileBlock.Append(sElemHdr)

            End With

            'prepare to write the FileStream block
            Dim fs As New FileStream(sFileName, FileMode.Create)
            ' FileMode.Create truncates an existing file as soon as the stream opens. The old
            ' contents are therefore gone before the new block is written.
            Dim sw As New StreamWriter(fs)

            Try

                ' The whole file is written with one call, from the block that was fully built in
                ' memory above.
                sw.Write(sbFileBlock.ToString)

                'all's done regularly: close all streams and return
                sw.Close()
                ' The writer is closed before the stream so that its buffered text is flushed to
                ' the file first.
                fs.Close()

                'return with success
                Return True

            Catch exs As Exception

                'something happened when writing the stream: close all streams and return
                If sw IsNot Nothing Then
                    ' Closing both here before returning False keeps the file from staying locked
                    ' after a failed write.
                    sw.Close()
                End If
                If fs IsNot Nothing Then
                    fs.Close()
                End If

                'return with failure
                Return False

            End Try

        Catch ex As Exception

            ' The outer handler covers failures while building the block and while opening the
            ' file. Those also return False.
            Return False

        End Try

    End Function

End Module
