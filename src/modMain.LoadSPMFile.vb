' Rebuilds a password manager object from a saved file. It reads the whole file into one string
' and walks it with a forward-moving cursor, searching for marker strings that SPMTool.Hash
' produces from fixed tag names. Text fields pass through SPMTool.Decrypt twice, first keyed with
' GVar.Pwd and then with GVar.HomeSite. Counts, positions and flags are stored as plain text and
' converted with CType or CBool. Each search starts where the previous field ended, so the file
' must hold its fields in the order the code reads them. A fully read object goes to ReminderCheck
' before it is returned.
Option Strict Off
Option Explicit On

Imports System.IO


Partial Module modMain

    '******************************************************************************
    'Procedure:         LoadSPMFile
    'Description:       This function loads and opens the SPM file of password data.
    '                       The SPM structure is then filled and the Data is made
    '                       available to the SPM
    'Parameters:        sFilename - The filename of the SPM file to be loaded
    'Returns:           Returns the loaded PasswordData as a clsPasswordManager object.
    '******************************************************************************
    '
    Friend Function LoadSPMFile(ByVal sFileName As String) As clsPasswordManager

        ' Rebuilds a clsPasswordManager from the vault file at sFileName. It returns Nothing when
        ' the file cannot be opened, is empty or blank, lacks the outer begin or end tag, when a
        ' field does not decrypt, or when any exception is raised while the text is parsed. It
        ' never returns a partly filled object. GVar.Pwd and GVar.HomeSite are read for every
        ' decrypted field, so both must be set before this is called.
        Dim sLoadFile As String
        ' bLeave ends the loop over list entries and bLeaveExcChars ends each loop over excluded
        ' items. Each is set False just before its loop and True by the first condition that stops
        ' the scan, so neither loop ends on a counter.
        Dim bLeave, bLeaveExcChars As Boolean
        ' iPos is the cursor: each search passes it as the start index, and each successful read
        ' moves it past the end marker just used. iStartPos and iEndPos hold the IndexOf results
        ' for the current begin and end markers, -1 when a marker is absent. A field placed
        ' earlier in the text than the one read before it is therefore not found.
        Dim iPos, iStartPos, iEndPos As Integer
        ' sXML holds the raw text found between the markers of a text field, before either Decrypt
        ' pass; it is overwritten for every such field.
        Dim sXML As String
        ' Decrypt reports problems through these two strings: the first for the pass keyed with
        ' GVar.Pwd, the second for the pass keyed with GVar.HomeSite. Each decrypted field checks
        ' both right after the call, and anything other than an empty string in either one ends
        ' the load.
        Dim sInnerError, sOuterError As String
        ' The result object is created before anything is read and filled one field at a time. A
        ' field whose markers are not found keeps whatever value clsPasswordManager gave it on
        ' construction.
        Dim oSPM As New clsPasswordManager
        ' The stream and reader are declared outside the inner Try so that both its normal path
        ' and its Catch can close them.
        Dim fsLoad As FileStream
        Dim srLoad As StreamReader

        ' Each Beg/End pair below holds the two markers for one field. They are filled with
        ' SPMTool.Hash output once the file has been read, so the loader searches for the hashed
        ' form of each tag name, not for the literal angle-bracket text.
        Dim sSPMBeg As String
        Dim sSPMEnd As String
        Dim sAppNameBeg As String
        Dim sAppNameEnd As String
        Dim sAppVersionBeg As String
        Dim sAppVersionEnd As String
        Dim sLeftPosBeg As String
        Dim sLeftPosEnd As String
        Dim sTopPosBeg As String
        Dim sTopPosEnd As String
        Dim sHelpViewHeightBeg As String
        Dim sHelpViewHeightEnd As String
        Dim sNoSaveOnExitBeg As String
        Dim sNoSaveOnExitEnd As String
        Dim sNoDeletionPromptBeg As String
        Dim sNoDeletionPromptEnd As String
        Dim sNotesWordWrapBeg As String
        Dim sNotesWordWrapEnd As String
        Dim sHistWordWrapBeg As String
        Dim sHistWordWrapEnd As String
        Dim sPasswordListIndexBeg As String
        Dim sPasswordListIndexEnd As String
        ' PasswordList encloses the whole repeated section and ListEntry encloses one entry in it.
        ' The position of the PasswordList end marker is the limit for the entry loop.
        Dim sPasswordListBeg As String
        Dim sPasswordListEnd As String
        Dim sListEntryBeg As String
        Dim sListEntryEnd As String
        Dim sEntryNameBeg As String
        Dim sEntryNameEnd As String
        Dim sLoginNameBeg As String
        Dim sLoginNameEnd As String
        Dim sNameDateCreatedBeg As String
        Dim sNameDateCreatedEnd As String
        Dim sNameDaysToChangeBeg As String
        Dim sNameDaysToChangeEnd As String
        Dim sNameDispDaysLeftBeg As String
        Dim sNameDispDaysLeftEnd As String
        Dim sNameGenSetupBeg As String
        Dim sNameGenSetupEnd As String
        Dim sPasswordBeg As String
        Dim sPasswordEnd As String
        Dim sPwdDateCreatedBeg As String
        Dim sPwdDateCreatedEnd As String
        Dim sPwdDaysToChangeBeg As String
        Dim sPwdDaysToChangeEnd As String
        Dim sPwdDispDaysLeftBeg As String
        Dim sPwdDispDaysLeftEnd As String
        Dim sPwdGenSetupBeg As String
        Dim sPwdGenSetupEnd As String
        ' The markers from MinLength through ExcChar serve both the NameGenSetup and the
        ' PwdGenSetup blocks of an entry. The same marker text appears in both, so which copy a
        ' search finds depends only on where the cursor is when the search runs.
        Dim sMinLengthBeg As String
        Dim sMinLengthEnd As String
        Dim sMaxLengthBeg As String
        Dim sMaxLengthEnd As String
        Dim sMixBeg As String
        Dim sMixEnd As String
        Dim sMixLevelBeg As String
        Dim sMixLevelEnd As String
        Dim sIncludeLettersBeg As String
        Dim sIncludeLettersEnd As String
        Dim sUseUpperCaseBeg As String
        Dim sUseUpperCaseEnd As String
        Dim sUseLowerCaseBeg As String
        Dim sUseLowerCaseEnd As String
        Dim sLettersConfigBeg As String
        Dim sLettersConfigEnd As String
        ' Percent appears inside each of LettersConfig, DigitsConfig and SpecialsConfig, so up to
        ' three Percent values are read per setup block. Each is taken from the first Percent
        ' marker after that config's begin marker.
        Dim sPercentBeg As String
        Dim sPercentEnd As String
        Dim sIncludeDigitsBeg As String
        Dim sIncludeDigitsEnd As String
        Dim sDigitsConfigBeg As String
        Dim sDigitsConfigEnd As String
        Dim sIncludeSpecialsBeg As String
        Dim sIncludeSpecialsEnd As String
        Dim sSpecialsConfigBeg As String
        Dim sSpecialsConfigEnd As String
        Dim sExcludeCharsBeg As String
        Dim sExcludeCharsEnd As String
        ' ExcChar repeats inside ExcludeChars, once per excluded item, and each occurrence is
        ' decrypted on its own.
        Dim sExcCharBeg As String
        Dim sExcCharEnd As String
        Dim sPasswordNoteBeg As String
        Dim sPasswordNoteEnd As String
        Dim sChangeHistoryBeg As String
        Dim sChangeHistoryEnd As String

        ' Two nested Try blocks split the failures: the outer one covers opening the file, and the
        ' inner one covers reading, parsing and the ReminderCheck call.
        Try
            ' FileMode.Open throws when the file does not exist, so a missing file ends in the
            ' outer Catch and returns Nothing. Read access is enough, so a read-only file opens.
            fsLoad = New FileStream(sFileName, FileMode.Open, FileAccess.Read)
            ' No encoding is passed, so StreamReader reads the file as UTF-8 unless it begins with
            ' a byte order mark for another encoding.
            srLoad = New StreamReader(fsLoad)
            ' From here to the Return, a failed CType or CBool conversion, a Substring out of
            ' range, or an exception from SPMTool or ReminderCheck reaches the inner Catch. The
            ' caller receives Nothing instead of the exception.
            Try
                'Read the XMLData into a string
                If fsLoad.Length > 0 Then
                    ' For a zero-byte file ReadToEnd is skipped and sLoadFile stays Nothing. The
                    ' blank check below still works, because VB's Trim turns Nothing into an empty
                    ' string.
                    sLoadFile = srLoad.ReadToEnd()
                End If

                ' The streams are closed as soon as the text is in memory, before any parsing.
                ' Every later Return therefore leaves no handle open, and the file stays unlocked
                ' while the rest of the method runs.
                If Not srLoad Is Nothing Then srLoad.Close()
                If Not fsLoad Is Nothing Then fsLoad.Close()

                ' Exit Try jumps to the end of the inner Try block. No statement follows it in the
                ' outer block, so the function ends without a Return, which in VB yields Nothing.
                ' A zero-length file and a file of only space characters take this path. Other
                ' text that lacks the outer markers is rejected just below.
                If String.Equals(Trim(sLoadFile), String.Empty) Then
                    Exit Try
                End If

                'Setup all the Begin and End tags.
                sSPMBeg = SPMTool.Hash("<SimplePasswordManager>") : sSPMEnd = SPMTool.Hash("</SimplePasswordManager>")
                ' The hashing runs on every call, after the file has been read, so it also happens
                ' for files that then fail the outer-marker check.
                sAppNameBeg = SPMTool.Hash("<AppName>") : sAppNameEnd = SPMTool.Hash("</AppName>")
                sAppVersionBeg = SPMTool.Hash("<AppVersion>") : sAppVersionEnd = SPMTool.Hash("</AppVersion>")
                sLeftPosBeg = SPMTool.Hash("<LeftPos>") : sLeftPosEnd = SPMTool.Hash("</LeftPos>")
                sTopPosBeg = SPMTool.Hash("<TopPos>") : sTopPosEnd = SPMTool.Hash("</TopPos>")
                sHelpViewHeightBeg = SPMTool.Hash("<HelpViewHeight>") : sHelpViewHeightEnd = SPMTool.Hash("</HelpViewHeight>")
                sNoSaveOnExitBeg = SPMTool.Hash("<NoSaveOnExit>") : sNoSaveOnExitEnd = SPMTool.Hash("</NoSaveOnExit>")
                sNoDeletionPromptBeg = SPMTool.Hash("<NoDeletionPrompt>") : sNoDeletionPromptEnd = SPMTool.Hash("</NoDeletionPrompt>")
                sNotesWordWrapBeg = SPMTool.Hash("<NotesWordWrap>") : sNotesWordWrapEnd = SPMTool.Hash("</NotesWordWrap>")
                sHistWordWrapBeg = SPMTool.Hash("<HistWordWrap>") : sHistWordWrapEnd = SPMTool.Hash("</HistWordWrap>")
                sPasswordListIndexBeg = SPMTool.Hash("<PasswordListIndex>") : sPasswordListIndexEnd = SPMTool.Hash("</PasswordListIndex>")
                sPasswordListBeg = SPMTool.Hash("<PasswordList>") : sPasswordListEnd = SPMTool.Hash("</PasswordList>")
                sListEntryBeg = SPMTool.Hash("<ListEntry>") : sListEntryEnd = SPMTool.Hash("</ListEntry>")
                sEntryNameBeg = SPMTool.Hash("<EntryName>") : sEntryNameEnd = SPMTool.Hash("</EntryName>")
                sLoginNameBeg = SPMTool.Hash("<LoginName>") : sLoginNameEnd = SPMTool.Hash("</LoginName>")
                sNameDateCreatedBeg = SPMTool.Hash("<NameDateCreated>") : sNameDateCreatedEnd = SPMTool.Hash("</NameDateCreated>")
                sNameDaysToChangeBeg = SPMTool.Hash("<NameDaysToChange>") : sNameDaysToChangeEnd = SPMTool.Hash("</NameDaysToChange>")
                sNameDispDaysLeftBeg = SPMTool.Hash("<NameDispDaysLeft>") : sNameDispDaysLeftEnd = SPMTool.Hash("</NameDispDaysLeft>")
                sNameGenSetupBeg = SPMTool.Hash("<NameGenSetup>") : sNameGenSetupEnd = SPMTool.Hash("</NameGenSetup>")
                sPasswordBeg = SPMTool.Hash("<Password>") : sPasswordEnd = SPMTool.Hash("</Password>")
                sPwdDateCreatedBeg = SPMTool.Hash("<PwdDateCreated>") : sPwdDateCreatedEnd = SPMTool.Hash("</PwdDateCreated>")
                sPwdDaysToChangeBeg = SPMTool.Hash("<PwdDaysToChange>") : sPwdDaysToChangeEnd = SPMTool.Hash("</PwdDaysToChange>")
                sPwdDispDaysLeftBeg = SPMTool.Hash("<PwdDispDaysLeft>") : sPwdDispDaysLeftEnd = SPMTool.Hash("</PwdDispDaysLeft>")
                sPwdGenSetupBeg = SPMTool.Hash("<PwdGenSetup>") : sPwdGenSetupEnd = SPMTool.Hash("</PwdGenSetup>")
                sMinLengthBeg = SPMTool.Hash("<MinLength>") : sMinLengthEnd = SPMTool.Hash("</MinLength>")
                sMaxLengthBeg = SPMTool.Hash("<MaxLength>") : sMaxLengthEnd = SPMTool.Hash("</MaxLength>")
                sMixBeg = SPMTool.Hash("<Mix>") : sMixEnd = SPMTool.Hash("</Mix>")
                sMixLevelBeg = SPMTool.Hash("<MixLevel>") : sMixLevelEnd = SPMTool.Hash("</MixLevel>")
                sIncludeLettersBeg = SPMTool.Hash("<IncludeLetters>") : sIncludeLettersEnd = SPMTool.Hash("</IncludeLetters>")
                sUseUpperCaseBeg = SPMTool.Hash("<UseUpperCase>") : sUseUpperCaseEnd = SPMTool.Hash("</UseUpperCase>")
                sUseLowerCaseBeg = SPMTool.Hash("<UseLowerCase>") : sUseLowerCaseEnd = SPMTool.Hash("</UseLowerCase>")
                sLettersConfigBeg = SPMTool.Hash("<LettersConfig>") : sLettersConfigEnd = SPMTool.Hash("</LettersConfig>")
                sPercentBeg = SPMTool.Hash("<Percent>") : sPercentEnd = SPMTool.Hash("</Percent>")
                sIncludeDigitsBeg = SPMTool.Hash("<IncludeDigits>") : sIncludeDigitsEnd = SPMTool.Hash("</IncludeDigits>")
                sDigitsConfigBeg = SPMTool.Hash("<DigitsConfig>") : sDigitsConfigEnd = SPMTool.Hash("</DigitsConfig>")
                sIncludeSpecialsBeg = SPMTool.Hash("<IncludeSpecials>") : sIncludeSpecialsEnd = SPMTool.Hash("</IncludeSpecials>")
                sSpecialsConfigBeg = SPMTool.Hash("<SpecialsConfig>") : sSpecialsConfigEnd = SPMTool.Hash("</SpecialsConfig>")
                sExcludeCharsBeg = SPMTool.Hash("<ExcludeChars>") : sExcludeCharsEnd = SPMTool.Hash("</ExcludeChars>")
                sExcCharBeg = SPMTool.Hash("<ExcChar>") : sExcCharEnd = SPMTool.Hash("</ExcChar>")
                sPasswordNoteBeg = SPMTool.Hash("<PasswordNote>") : sPasswordNoteEnd = SPMTool.Hash("</PasswordNote>")
                sChangeHistoryBeg = SPMTool.Hash("<ChangeHistory>") : sChangeHistoryEnd = SPMTool.Hash("</ChangeHistory>")

                ' iLoadEndPos is the upper bound for the top-level fields. It starts as the full
                ' text length and is reset if the outer markers are cut away below, so it stays
                ' equal to the length of the string being searched.
                Dim iLoadEndPos As Integer = sLoadFile.Length

                'Find the first start tag.
                iStartPos = sLoadFile.IndexOf(sSPMBeg)
                ' IndexOf returns -1 when the marker is absent, which fails the first test. The
                ' second test compares the end of the found marker with the text length.
                If iStartPos < 0 OrElse iStartPos + sSPMBeg.Length > iLoadEndPos Then
                    'the Start tag was not found.
                    Return Nothing
                End If
                'Search for the corresponding end tag.
                iEndPos = sLoadFile.IndexOf(sSPMEnd, iStartPos + sSPMBeg.Length)
                ' The end marker is searched only after the begin marker. A file whose only end
                ' marker comes before the begin marker is rejected here.
                If iEndPos < 0 Then
                    Return Nothing
                End If

                ' The text between the outer markers is cut out only when something comes before
                ' the begin marker and something comes after the end marker. When the file starts
                ' with the begin marker or ends with the end marker, the whole string is kept, and
                ' the field searches below look forward past the outer markers. Example: a begin
                ' marker of length 20 at index 5 and an end marker at index 105 give Substring(25,
                ' 80).
                If iStartPos > 0 AndAlso iEndPos + sSPMEnd.Length < iLoadEndPos Then
                    'There is text around the data. Keep only the data between the tags
                    sLoadFile = sLoadFile.Substring(iStartPos + sSPMBeg.Length, iEndPos - (iStartPos + sSPMBeg.Length))
                    'Reset the EndPos to the new length of sLoadFile
                    iLoadEndPos = sLoadFile.Length
                End If

                'Get AppName
                iPos = 0
                ' The AppName search starts at 0, not after the outer begin marker. When the outer
                ' markers were cut away, 0 is the start of the inner text. When they were kept,
                ' the search runs past the begin marker to the AppName marker.
                iStartPos = sLoadFile.IndexOf(sAppNameBeg, iPos)
                ' Testing iStartPos >= iPos rejects the -1 that IndexOf returns for a missing
                ' marker, because iPos is 0 here. When the marker is missing, AppName keeps its
                ' default and iPos does not move, so AppVersion is searched from the same place.
                If iStartPos >= iPos Then
                    iPos = iStartPos + sAppNameBeg.Length
                    ' This covers a begin marker that ends exactly at the end of the text. Then
                    ' there is no room for a value or an end marker, and the field stays unset
                    ' with iPos already past the marker.
                    If iPos < iLoadEndPos Then
                        iEndPos = sLoadFile.IndexOf(sAppNameEnd, iPos)
                        If iEndPos >= iPos Then
                            ' The value runs from the first character after the begin marker up
                            ' to, but not including, the end marker. Example: a 12-character begin
                            ' marker at 40 puts iPos at 52, and an end marker at 70 gives
                            ' Substring(52, 18). An end marker directly after the begin marker
                            ' gives an empty value.
                            sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                            ' The nesting fixes the order of the two passes: the GVar.Pwd pass
                            ' runs on the file text, and the GVar.HomeSite pass runs on its
                            ' output. The outer pass receives whatever the inner one returned,
                            ' even when the inner pass reported an error.
                            oSPM.AppName = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                            ' A failed decryption returns Nothing at once without throwing, so the
                            ' inner Catch does not run. The streams were already closed after
                            ' reading, and the partly filled oSPM is not returned.
                            If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                            ' Moving iPos past the end marker makes the next search start after
                            ' this field, which is why the order of fields in the file matters.
                            iPos = iEndPos + sAppNameEnd.Length
                        End If
                    End If
                End If

                'Get AppVersion
                If iPos < iLoadEndPos Then
                    ' Each later top-level field repeats the AppName steps, but only while the
                    ' cursor is still inside the text. Once the cursor reaches iLoadEndPos, the
                    ' remaining fields are skipped and keep their defaults.
                    iStartPos = sLoadFile.IndexOf(sAppVersionBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sAppVersionBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sAppVersionEnd, iPos)
                            If iEndPos >= iPos Then
                                sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                ' AppVersion is stored as decrypted text. Nothing in this method
                                ' compares it with anything, so a file that carries a different
                                ' version string is read the same way.
                                oSPM.AppVersion = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                iPos = iEndPos + sAppVersionEnd.Length
                            End If
                        End If
                    End If
                End If

                'GetLeftPos
                If iPos < iLoadEndPos Then
                    ' Unlike the text fields above, LeftPos and the window and list settings after
                    ' it are stored as plain text between the hashed markers and are not
                    ' decrypted.
                    iStartPos = sLoadFile.IndexOf(sLeftPosBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sLeftPosBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sLeftPosEnd, iPos)
                            If iEndPos >= iPos Then
                                ' CType from String to Integer converts at run time by VB rules.
                                ' Text such as 120 becomes 120. Text that is not a number throws
                                ' InvalidCastException, and the inner Catch turns that into
                                ' Nothing for the whole load. A fraction such as 2.5 is rounded to
                                ' the nearest even integer, here 2.
                                oSPM.LeftPos = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                iPos = iEndPos + sLeftPosEnd.Length
                            End If
                        End If
                    End If
                End If

                'GetTopPos
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sTopPosBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sTopPosBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sTopPosEnd, iPos)
                            If iEndPos >= iPos Then
                                ' TopPos is read like LeftPos. A number beyond the Integer range
                                ' throws OverflowException, which also ends in the inner Catch.
                                oSPM.TopPos = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                iPos = iEndPos + sTopPosEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get HelpViewHeight
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sHelpViewHeightBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sHelpViewHeightBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sHelpViewHeightEnd, iPos)
                            If iEndPos >= iPos Then
                                ' No range check is applied: any integer the text converts to,
                                ' including zero or a negative number, is assigned to
                                ' HelpViewHeight as it stands.
                                oSPM.HelpViewHeight = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                iPos = iEndPos + sHelpViewHeightEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get NoSaveOnExit
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sNoSaveOnExitBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sNoSaveOnExitBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sNoSaveOnExitEnd, iPos)
                            If iEndPos >= iPos Then
                                ' CBool on a String accepts True or False in any letter case. It
                                ' also accepts numeric text, where 0 gives False and any other
                                ' number gives True. Any other text throws, and the load fails
                                ' through the inner Catch.
                                oSPM.NoSaveOnExit = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                iPos = iEndPos + sNoSaveOnExitEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get NoDeletionPrompt
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sNoDeletionPromptBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sNoDeletionPromptBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sNoDeletionPromptEnd, iPos)
                            If iEndPos >= iPos Then
                                ' NoDeletionPrompt uses the same conversion rules as NoSaveOnExit,
                                ' so a file holding 1 here loads it as True.
                                oSPM.NoDeletionPrompt = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                iPos = iEndPos + sNoDeletionPromptEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get NotesWordWrap
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sNotesWordWrapBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sNotesWordWrapBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sNotesWordWrapEnd, iPos)
                            If iEndPos >= iPos Then
                                ' If this marker is missing, IndexOf gives -1 and iPos stays where
                                ' NoDeletionPrompt left it, so HistWordWrap is searched from that
                                ' same point.
                                oSPM.NotesWordWrap = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                iPos = iEndPos + sNotesWordWrapEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get HistWordWrap
                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sHistWordWrapBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sHistWordWrapBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sHistWordWrapEnd, iPos)
                            If iEndPos >= iPos Then
                                ' The flags do not depend on each other. Each is assigned only
                                ' when its own pair of markers is found, and a missing flag does
                                ' not stop the later ones from being read.
                                oSPM.HistWordWrap = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                iPos = iEndPos + sHistWordWrapEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get PasswordListIndex

                If iPos < iLoadEndPos Then
                    iStartPos = sLoadFile.IndexOf(sPasswordListIndexBeg, iPos)
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sPasswordListIndexBeg.Length
                        If iPos < iLoadEndPos Then
                            iEndPos = sLoadFile.IndexOf(sPasswordListIndexEnd, iPos)
                            If iEndPos >= iPos Then
                                ' PasswordListIndex is stored as read. This method does not
                                ' compare it with the number of list entries read below.
                                oSPM.PasswordListIndex = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                iPos = iEndPos + sPasswordListIndexEnd.Length
                            End If
                        End If
                    End If
                End If

                'Get PasswordList

                'Find the start tag.
                If iPos < iLoadEndPos Then
                    'Search for the corresponding start tag.
                    iStartPos = sLoadFile.IndexOf(sPasswordListBeg, iPos)
                    ' The list section is optional. If its begin marker is absent,
                    ' oSPM.PasswordList is not resized here, and the object is returned with the
                    ' list as the constructor left it.
                    If iStartPos >= iPos Then
                        iPos = iStartPos + sPasswordListBeg.Length
                        If iPos < iLoadEndPos Then
                            'Search for the corresponding end tag.
                            iEndPos = sLoadFile.IndexOf(sPasswordListEnd, iPos)
                            If iEndPos >= iPos Then
                                ' iEndListPos fixes the end of the list section once, before the
                                ' loop. An entry has to begin before this position; a ListEntry
                                ' begin marker found beyond it ends the loop instead of being
                                ' read.
                                Dim iEndListPos As Integer = iEndPos
                                ' iCnt is the highest index filled so far. Starting at -1 puts the
                                ' first entry at index 0.
                                Dim iCnt As Integer = -1
                                'Get the PasswordList entries.
                                bLeave = False
                                ' The loop runs once per ListEntry and ends only through bLeave.
                                ' bLeave is set by whichever check fails first: cursor at or past
                                ' the list end, no further begin marker, begin marker beyond the
                                ' list end, or no matching end marker.
                                Do Until bLeave
                                    ' Checking the bound before each search stops the loop without
                                    ' another IndexOf once the cursor has reached the PasswordList
                                    ' end marker.
                                    If iPos < iEndListPos Then
                                        'Find the ListEntry start Tag
                                        iStartPos = sLoadFile.IndexOf(sListEntryBeg, iPos)
                                        ' This only shows that a ListEntry begin marker exists
                                        ' somewhere ahead. Whether it belongs to this list is
                                        ' decided after the cursor moves past it, by comparing
                                        ' with iEndListPos.
                                        If iStartPos >= iPos Then
                                            iPos = iStartPos + sListEntryBeg.Length
                                            'Find corresponding end tag.
                                            If iPos < iEndListPos Then
                                                ' The end marker is searched from inside the entry,
                                                ' and the first one found closes it, so entries
                                                ' cannot be nested.
                                                iEndPos = sLoadFile.IndexOf(sListEntryEnd, iPos)
                                                If iEndPos >= iPos Then
                                                    ' iEndListEntriesPos bounds the field checks of this
                                                    ' entry. The array then grows by one with ReDim
                                                    ' Preserve, which keeps the earlier entries; for
                                                    ' three entries the upper bound goes 0, 1, 2. Each
                                                    ' new slot is given a fresh clsPasswordElement
                                                    ' before any field is assigned, because ReDim
                                                    ' Preserve adds empty slots.
                                                    Dim iEndListEntriesPos As Integer = iEndPos
                                                    'Increment the List Counter and Increase the list.
                                                    iCnt += 1 : ReDim Preserve oSPM.PasswordList(iCnt)
                                                    'Initialize the current Password Element.
                                                    oSPM.PasswordList(iCnt) = New clsPasswordElement

                                                    'Get Entry Name
                                                    If iPos < iEndListEntriesPos Then
                                                        ' Entry fields follow the same find, bound check,
                                                        ' read and advance steps as the top-level fields,
                                                        ' but they compare against iEndListEntriesPos. A
                                                        ' cursor already at or past this entry's end skips
                                                        ' the entry's remaining fields.
                                                        iStartPos = sLoadFile.IndexOf(sEntryNameBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sEntryNameBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sEntryNameEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The entry name goes through the same two nested
                                                                    ' passes, GVar.Pwd first and GVar.HomeSite second,
                                                                    ' and is written to the element just created at
                                                                    ' index iCnt.
                                                                    oSPM.PasswordList(iCnt).EntryName = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    ' Returning here discards every entry read so far,
                                                                    ' including earlier complete ones: the list is
                                                                    ' loaded whole or not at all.
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sEntryNameEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get LoginName
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sLoginNameBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sLoginNameBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sLoginNameEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' LoginName is searched from just after the entry
                                                                    ' name, so in the file it has to follow EntryName
                                                                    ' inside the same entry.
                                                                    oSPM.PasswordList(iCnt).LoginName = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sLoginNameEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get NameDateCreated
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sNameDateCreatedBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sNameDateCreatedBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sNameDateCreatedEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The creation date is kept as decrypted text and
                                                                    ' assigned directly. With Option Strict Off, if this
                                                                    ' property is not a String, VB converts the text at
                                                                    ' run time, and a failed conversion throws into the
                                                                    ' inner Catch.
                                                                    oSPM.PasswordList(iCnt).NameDateCreated = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sNameDateCreatedEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get NameDaysToChange
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sNameDaysToChangeBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sNameDaysToChangeBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sNameDaysToChangeEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    ' Unlike NameDateCreated, NameDaysToChange is plain
                                                                    ' text converted with CType, so it needs text that
                                                                    ' converts to an integer. Example: 90 loads as 90.
                                                                    oSPM.PasswordList(iCnt).NameDaysToChange = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                    iPos = iEndPos + sNameDaysToChangeEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get NameDispDaysLeft
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sNameDispDaysLeftBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sNameDispDaysLeftBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sNameDispDaysLeftEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    ' NameDispDaysLeft is plain text converted with
                                                                    ' CBool under the same rules as the top-level flags.
                                                                    oSPM.PasswordList(iCnt).NameDispDaysLeft = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                    iPos = iEndPos + sNameDispDaysLeftEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get NameGenSetup
                                                    If iPos < iEndListEntriesPos Then
                                                        ' The generator settings block is read in place: the
                                                        ' cursor is left just after its begin marker, and
                                                        ' the nested values are searched from there.
                                                        iStartPos = sLoadFile.IndexOf(sNameGenSetupBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sNameGenSetupBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sNameGenSetupEnd, iPos)
                                                                ' The NameGenSetup end marker is only checked for
                                                                ' existence. The nested reads below overwrite
                                                                ' iEndPos and are bounded by the end of the entry,
                                                                ' not by the end of this block.
                                                                If iEndPos >= iPos Then

                                                                    'Get MinLength
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' MinLength and the other setting markers also occur
                                                                        ' in PwdGenSetup and in later entries. If one is
                                                                        ' missing from this block, its search reaches the
                                                                        ' next copy ahead, reads that value here and moves
                                                                        ' the cursor with it. Each setup block therefore has
                                                                        ' to carry every nested value.
                                                                        iStartPos = sLoadFile.IndexOf(sMinLengthBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMinLengthBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMinLengthEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MinLength is written through
                                                                                    ' oSPM.PasswordList(iCnt).NameGenSetup, so a newly
                                                                                    ' built element has to supply that nested object. If
                                                                                    ' it were Nothing, the NullReferenceException would
                                                                                    ' end the load through the inner Catch.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.MinLength = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMinLengthEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get MaxLength
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMaxLengthBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMaxLengthBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMaxLengthEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MaxLength is read after MinLength, and the two are
                                                                                    ' not compared, so a file with MaxLength below
                                                                                    ' MinLength loads unchanged.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.MaxLength = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMaxLengthEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get Mix
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMixBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMixBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMixEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' Mix is a plain-text flag converted with CBool;
                                                                                    ' text such as True or 1 gives True.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.Mix = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sMixEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get MixLevel
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMixLevelBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMixLevelBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMixLevelEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MixLevel is a plain-text integer with no range
                                                                                    ' check; whatever number converts is stored.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.MixLevel = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMixLevelEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeLetters
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeLettersBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeLettersBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeLettersEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeLetters is read as a CBool flag,
                                                                                    ' independent of whether LettersConfig below carries
                                                                                    ' a percentage.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.IncludeLetters = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeLettersEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get UseUpperCase
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sUseUpperCaseBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sUseUpperCaseBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sUseUpperCaseEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' UseUpperCase is converted with CBool like the
                                                                                    ' other flags. It is read whether or not
                                                                                    ' IncludeLetters was True.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.UseUpperCase = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sUseUpperCaseEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get UseLowerCase
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sUseLowerCaseBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sUseLowerCaseBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sUseLowerCaseEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' UseLowerCase follows UseUpperCase in the file and
                                                                                    ' is read the same way.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.UseLowerCase = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sUseLowerCaseEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get LettersConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' LettersConfig encloses a single value, Percent.
                                                                        ' Its begin marker moves the cursor so that the
                                                                        ' Percent search that follows finds the letters
                                                                        ' percentage and not a later one.
                                                                        iStartPos = sLoadFile.IndexOf(sLettersConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sLettersConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sLettersConfigEnd, iPos)
                                                                                ' After this end marker is found, the cursor is
                                                                                ' still just after the LettersConfig begin marker,
                                                                                ' which is where the Percent search starts.
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' Percent is plain text converted to Integer; for
                                                                                                    ' example, 40 loads as 40. No check links the three
                                                                                                    ' percentages of a setup block to each other or to
                                                                                                    ' 100.
                                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.LettersConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sLettersConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeDigits
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeDigitsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeDigitsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeDigitsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeDigits is a CBool flag read after the
                                                                                    ' letters settings; a missing marker leaves the
                                                                                    ' default and the cursor where it was.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.IncludeDigits = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeDigitsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get DigitsConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' DigitsConfig works like LettersConfig: its begin
                                                                        ' marker places the cursor so that the next Percent
                                                                        ' marker found is the digits percentage.
                                                                        iStartPos = sLoadFile.IndexOf(sDigitsConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sDigitsConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sDigitsConfigEnd, iPos)
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' The digits Percent goes to DigitsConfig.Percent.
                                                                                                    ' The marker text is the same as the letters one, so
                                                                                                    ' the cursor position is the only thing that tells
                                                                                                    ' the two apart.
                                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.DigitsConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sDigitsConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeSpecials
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeSpecialsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeSpecialsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeSpecialsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeSpecials is converted with CBool under the
                                                                                    ' same rules as the other flags of this block.
                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.IncludeSpecials = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeSpecialsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get SpecialsConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' SpecialsConfig is the third container with a
                                                                        ' Percent inside and is read in the same way as
                                                                        ' LettersConfig and DigitsConfig.
                                                                        iStartPos = sLoadFile.IndexOf(sSpecialsConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sSpecialsConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sSpecialsConfigEnd, iPos)
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' The specials Percent is written to
                                                                                                    ' SpecialsConfig.Percent. A non-numeric value throws
                                                                                                    ' and ends the load like the other integer fields.
                                                                                                    oSPM.PasswordList(iCnt).NameGenSetup.SpecialsConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sSpecialsConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get ExcludeChars
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' ExcludeChars is the only repeated list inside a
                                                                        ' setup block. The position of its end marker is
                                                                        ' captured once and becomes the limit for the
                                                                        ' ExcChar loop.
                                                                        iStartPos = sLoadFile.IndexOf(sExcludeCharsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sExcludeCharsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                '.. Find the corresponding end tag.
                                                                                iEndPos = sLoadFile.IndexOf(sExcludeCharsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    'Get the ExcludeChar entries.
                                                                                    Dim iEndExcludeCharsPos As Integer = iEndPos
                                                                                    ' iECCnt starts at -1 so that the first excluded
                                                                                    ' item goes to index 0. The Dim with an initializer
                                                                                    ' runs each time this block is entered, so the count
                                                                                    ' restarts for each setup block.
                                                                                    Dim iECCnt As Integer = -1
                                                                                    bLeaveExcChars = False
                                                                                    ' The loop ends only through bLeaveExcChars. It is
                                                                                    ' set when the cursor passes the ExcludeChars end,
                                                                                    ' when no further ExcChar begin marker exists, when
                                                                                    ' the next one lies beyond the limit, or when an end
                                                                                    ' marker is missing.
                                                                                    Do Until bLeaveExcChars
                                                                                        ' The cursor may equal iEndExcludeCharsPos and still
                                                                                        ' run one more search. Any ExcChar found from there
                                                                                        ' lies after the ExcludeChars end marker, so the
                                                                                        ' check after it stops the loop.
                                                                                        If iPos <= iEndExcludeCharsPos Then
                                                                                            'Find the actual start tag.
                                                                                            iStartPos = sLoadFile.IndexOf(sExcCharBeg, iPos)
                                                                                            If iStartPos >= iPos Then
                                                                                                iPos = iStartPos + sExcCharBeg.Length
                                                                                                'Find the corresponding end tag.
                                                                                                If iPos <= iEndExcludeCharsPos Then
                                                                                                    ' The ExcChar end marker is searched from just after
                                                                                                    ' its begin marker, so the first end marker ahead
                                                                                                    ' closes the item.
                                                                                                    iEndPos = sLoadFile.IndexOf(sExcCharEnd, iPos)
                                                                                                    If iEndPos >= iPos Then
                                                                                                        'Increment the Exclude Characters (ECs) Counter and Increase the list.
                                                                                                        iECCnt += 1 : ReDim Preserve oSPM.PasswordList(iCnt).NameGenSetup.ExcludeChars(iECCnt)
                                                                                                        ' ReDim Preserve has just grown ExcludeChars by one
                                                                                                        ' slot and kept the earlier items. With two ExcChar
                                                                                                        ' elements in the file, the array ends with indices
                                                                                                        ' 0 and 1.
                                                                                                        sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                                                        ' Each excluded item is decrypted separately with
                                                                                                        ' both passes and stored as a string in its own
                                                                                                        ' slot.
                                                                                                        oSPM.PasswordList(iCnt).NameGenSetup.ExcludeChars(iECCnt) = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                                                        ' One item that fails to decrypt ends the whole
                                                                                                        ' load, even when the setup block and the entry
                                                                                                        ' around it are otherwise complete.
                                                                                                        If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                                                        iPos = iEndPos + sExcCharEnd.Length
                                                                                                    Else
                                                                                                        'EndTag not found for this entry.
                                                                                                        bLeaveExcChars = True
                                                                                                    End If
                                                                                                Else
                                                                                                    'Start postion is beyond the ExcludeChars end position
                                                                                                    bLeaveExcChars = True
                                                                                                End If
                                                                                            Else
                                                                                                'There is no next Exclude Characters (ECs) entry.
                                                                                                bLeaveExcChars = True
                                                                                            End If
                                                                                        Else
                                                                                            '..current position is beyond the last Exclude Characters (ECs) entry.
                                                                                            bLeaveExcChars = True
                                                                                        End If
                                                                                    Loop
                                                                                    'Set the position past the ExcludeChars End Tag.
                                                                                    iPos = iEndPos + sExcludeCharsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Set the position past the NameGenSetup End Tag.
                                                                    iPos = iEndPos + sNameGenSetupEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get Password
                                                    If iPos < iEndListEntriesPos Then
                                                        ' The password is searched only if the cursor is
                                                        ' still inside this entry after the generator
                                                        ' settings. If reading the settings carried the
                                                        ' cursor past the entry end, the password and the
                                                        ' fields after it are skipped.
                                                        iStartPos = sLoadFile.IndexOf(sPasswordBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPasswordBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPasswordEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The stored password uses the same two-layer
                                                                    ' decryption as the other text fields. A value that
                                                                    ' fails to decrypt fails the whole load.
                                                                    oSPM.PasswordList(iCnt).Password = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sPasswordEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get PwdDateCreated
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sPwdDateCreatedBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPwdDateCreatedBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPwdDateCreatedEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The password has its own creation date, separate
                                                                    ' from NameDateCreated. It is decrypted text,
                                                                    ' assigned with the same run-time conversion rules.
                                                                    oSPM.PasswordList(iCnt).PwdDateCreated = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sPwdDateCreatedEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get PwdDaysToChange
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sPwdDaysToChangeBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPwdDaysToChangeBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPwdDaysToChangeEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    ' PwdDaysToChange is plain text converted to
                                                                    ' Integer; for example, 30 loads as 30, and
                                                                    ' non-numeric text fails the load.
                                                                    oSPM.PasswordList(iCnt).PwdDaysToChange = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                    iPos = iEndPos + sPwdDaysToChangeEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get PwdDispDaysLeft
                                                    If iPos < iEndListEntriesPos Then
                                                        iStartPos = sLoadFile.IndexOf(sPwdDispDaysLeftBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPwdDispDaysLeftBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPwdDispDaysLeftEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    ' PwdDispDaysLeft is a plain-text flag converted
                                                                    ' with CBool, the password counterpart of
                                                                    ' NameDispDaysLeft.
                                                                    oSPM.PasswordList(iCnt).PwdDispDaysLeft = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                    iPos = iEndPos + sPwdDispDaysLeftEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get PwdGenSetup
                                                    If iPos < iEndListEntriesPos Then
                                                        ' PwdGenSetup repeats the NameGenSetup reading
                                                        ' marker by marker; only the target changes to
                                                        ' PwdGenSetup. The two blocks read the same marker
                                                        ' sequence, so both have to match the layout of the
                                                        ' file.
                                                        iStartPos = sLoadFile.IndexOf(sPwdGenSetupBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPwdGenSetupBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPwdGenSetupEnd, iPos)
                                                                ' As in NameGenSetup, the end marker is only checked
                                                                ' for existence, and the nested values are bounded
                                                                ' by the end of the entry.
                                                                If iEndPos >= iPos Then

                                                                    'Get MinLength
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMinLengthBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMinLengthBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMinLengthEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MinLength for the password generator comes from
                                                                                    ' the first MinLength marker after the PwdGenSetup
                                                                                    ' begin marker.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.MinLength = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMinLengthEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get MaxLength
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMaxLengthBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMaxLengthBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMaxLengthEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MaxLength is stored as read, with no comparison
                                                                                    ' against MinLength.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.MaxLength = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMaxLengthEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get Mix
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMixBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMixBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMixEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' The Mix flag of the password generator is
                                                                                    ' converted with CBool, like its NameGenSetup
                                                                                    ' counterpart.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.Mix = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sMixEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get MixLevel
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sMixLevelBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sMixLevelBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sMixLevelEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' MixLevel is stored without a range check; any
                                                                                    ' convertible integer is accepted.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.MixLevel = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                    iPos = iEndPos + sMixLevelEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeLetters
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeLettersBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeLettersBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeLettersEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeLetters for the password generator is read
                                                                                    ' on its own, separate from the name generator's
                                                                                    ' value.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.IncludeLetters = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeLettersEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get UseUpperCase
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sUseUpperCaseBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sUseUpperCaseBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sUseUpperCaseEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' UseUpperCase for the password generator uses the
                                                                                    ' same CBool rules as the other flags.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.UseUpperCase = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sUseUpperCaseEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get UseLowerCase
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sUseLowerCaseBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sUseLowerCaseBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sUseLowerCaseEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' UseLowerCase is read after UseUpperCase, in the
                                                                                    ' same order as in the name block.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.UseLowerCase = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sUseLowerCaseEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get LettersConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' LettersConfig positions the cursor for the
                                                                        ' password generator's letters Percent, as in the
                                                                        ' name block.
                                                                        iStartPos = sLoadFile.IndexOf(sLettersConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sLettersConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sLettersConfigEnd, iPos)
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' This Percent goes to PwdGenSetup.LettersConfig. A
                                                                                                    ' value such as 50 loads as 50, with no check
                                                                                                    ' against the other two percentages.
                                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.LettersConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sLettersConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeDigits
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeDigitsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeDigitsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeDigitsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeDigits for the password generator is a
                                                                                    ' CBool flag; numeric text 0 gives False.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.IncludeDigits = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeDigitsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get DigitsConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' DigitsConfig positions the cursor for the digits
                                                                        ' Percent of the password generator.
                                                                        iStartPos = sLoadFile.IndexOf(sDigitsConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sDigitsConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sDigitsConfigEnd, iPos)
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' The digits Percent of the password generator is
                                                                                                    ' plain text converted to Integer.
                                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.DigitsConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sDigitsConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get IncludeSpecials
                                                                    If iPos < iEndListEntriesPos Then
                                                                        iStartPos = sLoadFile.IndexOf(sIncludeSpecialsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sIncludeSpecialsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sIncludeSpecialsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    ' IncludeSpecials for the password generator is read
                                                                                    ' with the same CBool rules.
                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.IncludeSpecials = CBool(sLoadFile.Substring(iPos, iEndPos - iPos))
                                                                                    iPos = iEndPos + sIncludeSpecialsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get SpecialsConfig
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' SpecialsConfig positions the cursor for the last
                                                                        ' Percent of this block.
                                                                        iStartPos = sLoadFile.IndexOf(sSpecialsConfigBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sSpecialsConfigBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                iEndPos = sLoadFile.IndexOf(sSpecialsConfigEnd, iPos)
                                                                                If iEndPos >= iPos Then

                                                                                    'Get Percent
                                                                                    If iPos < iEndListEntriesPos Then
                                                                                        iStartPos = sLoadFile.IndexOf(sPercentBeg, iPos)
                                                                                        If iStartPos >= iPos Then
                                                                                            iPos = iStartPos + sPercentBeg.Length
                                                                                            If iPos < iEndListEntriesPos Then
                                                                                                iEndPos = sLoadFile.IndexOf(sPercentEnd, iPos)
                                                                                                If iEndPos >= iPos Then
                                                                                                    ' The specials Percent goes to
                                                                                                    ' PwdGenSetup.SpecialsConfig; a number beyond the
                                                                                                    ' Integer range throws OverflowException and ends
                                                                                                    ' the load.
                                                                                                    oSPM.PasswordList(iCnt).PwdGenSetup.SpecialsConfig.Percent = CType(sLoadFile.Substring(iPos, iEndPos - iPos), Integer)
                                                                                                    iPos = iEndPos + sPercentEnd.Length
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    iPos = iEndPos + sSpecialsConfigEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Get ExcludeChars
                                                                    If iPos < iEndListEntriesPos Then
                                                                        ' The password generator's excluded items use the
                                                                        ' same loop as the name generator's, with their own
                                                                        ' local counter and limit.
                                                                        iStartPos = sLoadFile.IndexOf(sExcludeCharsBeg, iPos)
                                                                        If iStartPos >= iPos Then
                                                                            iPos = iStartPos + sExcludeCharsBeg.Length
                                                                            If iPos < iEndListEntriesPos Then
                                                                                '.. Find the corresponding end tag.
                                                                                iEndPos = sLoadFile.IndexOf(sExcludeCharsEnd, iPos)
                                                                                If iEndPos >= iPos Then
                                                                                    'Get the ExcludeChar entries.
                                                                                    Dim iEndExcludeCharsPos As Integer = iEndPos
                                                                                    ' iECCnt starts again at -1 here, so
                                                                                    ' PwdGenSetup.ExcludeChars is filled from index 0 no
                                                                                    ' matter how many items NameGenSetup held.
                                                                                    Dim iECCnt As Integer = -1
                                                                                    bLeaveExcChars = False
                                                                                    ' The exit conditions are the same as in the
                                                                                    ' NameGenSetup loop, and bLeaveExcChars is reset to
                                                                                    ' False just before it.
                                                                                    Do Until bLeaveExcChars
                                                                                        If iPos <= iEndExcludeCharsPos Then
                                                                                            'Find the actual start tag.
                                                                                            iStartPos = sLoadFile.IndexOf(sExcCharBeg, iPos)
                                                                                            If iStartPos >= iPos Then
                                                                                                iPos = iStartPos + sExcCharBeg.Length
                                                                                                'Find the corresponding end tag.
                                                                                                If iPos <= iEndExcludeCharsPos Then
                                                                                                    iEndPos = sLoadFile.IndexOf(sExcCharEnd, iPos)
                                                                                                    If iEndPos >= iPos Then
                                                                                                        'Increment the Exclude Characters (ECs) Counter and Increase the list.
                                                                                                        iECCnt += 1 : ReDim Preserve oSPM.PasswordList(iCnt).PwdGenSetup.ExcludeChars(iECCnt)
                                                                                                        sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                                                        ' Each excluded item is decrypted with GVar.Pwd and
                                                                                                        ' then GVar.HomeSite and stored in its slot of
                                                                                                        ' PwdGenSetup.ExcludeChars.
                                                                                                        oSPM.PasswordList(iCnt).PwdGenSetup.ExcludeChars(iECCnt) = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                                                        ' A decryption error in any excluded item returns
                                                                                                        ' Nothing and discards everything read so far.
                                                                                                        If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                                                        iPos = iEndPos + sExcCharEnd.Length
                                                                                                    Else
                                                                                                        'EndTag not found for this entry.
                                                                                                        bLeaveExcChars = True
                                                                                                    End If
                                                                                                Else
                                                                                                    'Start postion is beyond the ExcludeChars end position
                                                                                                    bLeaveExcChars = True
                                                                                                End If
                                                                                            Else
                                                                                                'There is no next Exclude Characters (ECs) entry.
                                                                                                bLeaveExcChars = True
                                                                                            End If
                                                                                        Else
                                                                                            '..current position is beyond the last Exclude Characters (ECs) entry.
                                                                                            bLeaveExcChars = True
                                                                                        End If
                                                                                    Loop
                                                                                    'Set the position past the ExcludeChars End Tag.
                                                                                    iPos = iEndPos + sExcludeCharsEnd.Length
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Set the position past the PwdGenSetup End Tag.
                                                                    iPos = iEndPos + sPwdGenSetupEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get PasswordNote
                                                    If iPos < iEndListEntriesPos Then
                                                        ' PasswordNote and ChangeHistory come last in an
                                                        ' entry. Both are decrypted text fields and follow
                                                        ' the same all-or-nothing rule on errors.
                                                        iStartPos = sLoadFile.IndexOf(sPasswordNoteBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sPasswordNoteBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sPasswordNoteEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The note is taken with one Substring and decrypted
                                                                    ' whole, so line breaks or other characters inside
                                                                    ' it stay as Decrypt returns them.
                                                                    oSPM.PasswordList(iCnt).PasswordNote = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sPasswordNoteEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Get ChangeHistory
                                                    If iPos < iEndListEntriesPos Then
                                                        ' ChangeHistory is read only if the cursor is still
                                                        ' inside the entry after the note.
                                                        iStartPos = sLoadFile.IndexOf(sChangeHistoryBeg, iPos)
                                                        If iStartPos >= iPos Then
                                                            iPos = iStartPos + sChangeHistoryBeg.Length
                                                            If iPos < iEndListEntriesPos Then
                                                                iEndPos = sLoadFile.IndexOf(sChangeHistoryEnd, iPos)
                                                                If iEndPos >= iPos Then
                                                                    sXML = sLoadFile.Substring(iPos, iEndPos - (iPos))
                                                                    ' The history text is decrypted with both passes
                                                                    ' like the note and stored on the same element.
                                                                    oSPM.PasswordList(iCnt).ChangeHistory = SPMTool.Decrypt(SPMTool.Decrypt(sXML, "", GVar.Pwd, sInnerError), "", GVar.HomeSite, sOuterError)
                                                                    If Not String.Equals(sInnerError, String.Empty) OrElse Not String.Equals(sOuterError, String.Empty) Then Return Nothing
                                                                    iPos = iEndPos + sChangeHistoryEnd.Length
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    'Set the position past the ListEntry end Tag.
                                                    iPos = iEndPos + sListEntryEnd.Length
                                                Else
                                                    'EndTag not found for this entry.
                                                    bLeave = True
                                                End If
                                            Else
                                                'Start position is beyond the PasswordList end position
                                                bLeave = True
                                            End If
                                        Else
                                            'There is no next PasswordList entry.
                                            bLeave = True
                                        End If
                                    Else
                                        '..current position is beyond the last PasswordList entry.
                                        bLeave = True
                                    End If
                                Loop
                            End If
                        End If
                    End If
                End If

                ' ReminderCheck receives the object only after every section has been read and
                ' every decryption has succeeded. An exception from it reaches the inner Catch
                ' like a parse error, and the caller then gets Nothing.
                ReminderCheck(oSPM)
                ' This is the only statement that returns a filled object; every other exit
                ' returns Nothing.
                Return oSPM

            Catch ex As Exception
                ' Close is called again here because ReadToEnd may have thrown before the normal
                ' close ran. Closing an already closed reader or stream does not throw.
                If Not srLoad Is Nothing Then srLoad.Close()
                If Not fsLoad Is Nothing Then fsLoad.Close()
                ' Clearing oSPM drops the partly filled object, so the caller never receives a
                ' partly loaded result.
                oSPM = Nothing
                Return Nothing
            End Try
        Catch exOuter As Exception
            ' The outer Catch handles failures to open the file, such as a missing file, a bad
            ' path or denied access. It returns Nothing without showing any message.
            Return Nothing
        End Try

    End Function


End Module
