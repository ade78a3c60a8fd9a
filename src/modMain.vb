' Starts the password manager and opens or saves its password files. Main checks that the first
' line of the config file in the working directory holds the hashed hints markers in order; if so
' it loads that file, otherwise it asks for a new main password and writes a fresh file. It then
' fills GlobalPM.PasswordManager from the loaded copy, shows a flash form, fills and runs the main
' form, and afterwards offers to save when anything changed. PwdFileOp opens or saves a file,
' depending on GVar.FileOpMode, using the same shared GlobalPM.PasswordManager and GVar state. It
' reports open failures through a ByRef error code.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Partial Module modMain

    '-------------------------------------------------------------------------------
    ' File name:    modMain.vb
    '
    ' Description:  This module contains the entry point of the application and some
    '               other public methods called by main forms.
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    '                         Global Data
    '-------------------------------------------------------------------------------
    Friend gsError As String
    '   Application version numbers
    ' These fields are set when the module is first used. Val reads text that is not a number,
    ' such as the empty string of a failed Decrypt, as 0, so the module always initializes.
    Friend giMajor As Integer = CInt(Val(Decrypt("KXYW=OJK<xKo^\CaJ]e[", "", "", gsError)))
    ''' <summary>
    ''' Decoded the same way as giMajor; gsError receives any decode error message from each of
    ''' these initializers in turn.
    ''' </summary>
    Friend giMinor As Integer = CInt(Val(Decrypt("[jhYb=PAJH;jRFlsi]z[", "", "", gsError)))
    Friend giBuild As Integer = CInt(Val(Decrypt("KXYW=OJK<xKo^\CaJ]e[", "", "", gsError)))
    '   Application Version
    Friend gsAppVersion As String = giMajor.ToString & "." & giMinor.ToString & "." & CStr(giBuild)
    '-------------------------------------------------------------------------------
    ' Procedure:       Main
    '
    ' Description:     Entry point of the application.
    '
    ' Called By:       External event
    '
    ' Parameters:      None
    '
    ' Returns:         Nothing
    '
    ' Error Conditions:None
    '
    ' Uses:            modMain.DefaultInit
    '                  clsPasswordManager.New
    '                  frmSimplePasswordManager.New
    '                  modMain.LoadPasswordManager
    '                  modMain.SaveSPMFile
    '                  clsSetMainPassword.New
    '                  frmFlash.New
    '-------------------------------------------------------------------------------
    <STAThread()> _
    Friend Sub Main()

        ' sHash and sHintsEndHash hold the hashed opening and closing hints markers searched for
        ' in the first line of the config file; iHashIndex and iEndIndex are where they were
        ' found.
        Dim sHash As String
        Dim iItemCount As Integer
        Dim iHashIndex As Integer
        Dim sHintsEndHash As String
        Dim iEndIndex As Integer

        ' bHintsFound means both markers were found in order. bItemFound alone decides whether the
        ' main form is shown. bNameFound marks that the record came from an existing file, which
        ' is the only case in which a saved window position is restored.
        Dim bHintsFound As Boolean
        Dim bNameFound As Boolean
        Dim bItemFound As Boolean

        ' Snapshot of GVar.Pwd taken just before the message loop, compared with GVar.Pwd
        ' afterwards to detect a changed main password.
        Dim sLoginPassword As String

        Dim sFileName As String
        ' Holds the manager as loaded or newly initialized; after the main form closes it is
        ' compared with GlobalPM.PasswordManager to decide whether to offer a save.
        Dim oPMTemp As clsPasswordManager
        Dim fConfig As FileStream
        Dim sReader As StreamReader

        Dim oSetMainPwd As clsSetMainPassword
        Dim oNewLogin As clsSetMainPassword

        Dim oFlash As frmFlash
        Dim oMainForm As frmSimplePasswordManager
        Dim rcWorkingArea As Rectangle
        Dim sBuild As StringBuilder

        '   Working variables
        Dim sError As String = Nothing
        Dim sTemp As String
        Dim iPos As Integer
        Dim iDataLength As Integer
        Dim sData As String
        Dim sTitle As String
        Dim sTAppName As String
        Dim sTAppVersion As String
        Dim iEntry As Integer
        Dim iAnswer As Integer
        ' Used only to cut the password list down during a trial run.
        Dim pwo As clsPasswordElement()

        ' Any exception from startup, the message loop or the shutdown save lands in the single
        ' handler at the end, which shows its message, and Main then returns.
        Try
            '-------------------------------------------------------------------------------
            '   Initialization - DO NOT MOVE THIS SECTION
            '-------------------------------------------------------------------------------
            sTemp = "cMroby?fXVixSGxXzO`aXgfRJ>Vv=Nr@XCUNm[]Fdn]lU>h[]"
            ' Both trial flags start as True here, before GetRegData runs, so its results are what
            ' the test after it sees.
            GVar.HomeSite = Decrypt(sTemp, "", "", sError)
            GVar.gbTrialRun = True
            GVar.gbTrialExpired = True
            GVar.gsProduct = "SPM 1.0"
            GVar.gsVersion = "1.0"
            GVar.DocumentPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            GVar.NewChange = False

            ' Cleared so that the Is Nothing check before the main form is shown creates a fresh
            ' manager object.
            GlobalPM.PasswordManager = Nothing

            Call GetRegData()
            ' With neither a valid registration nor an active trial period, Main returns before
            ' any file is touched or any form is shown.
            If (GVar.gbRegValid = False) AndAlso (GVar.gbTrialPeriod = False) Then
                Exit Sub
            End If
            '-------------------------------------------------------------------------------
            '   End of initialization
            '-------------------------------------------------------------------------------
            '   try to Gather Information from config based on hard-coded file name
            sFileName = "config.spd"
            '   Initialize flags
            bNameFound = False
            bHintsFound = False
            bItemFound = False
            '   Initialize a password manager object.
            oPMTemp = New clsPasswordManager

            ' The file name is relative, so it resolves against the process's current working
            ' directory, not the program folder.
            If File.Exists(sFileName) = True Then
                fConfig = New FileStream(sFileName, FileMode.Open, FileAccess.Read)
                sReader = New StreamReader(fConfig)

                ' Files shorter than 360 bytes are not searched, so bHintsFound stays False and
                ' the file is deleted and recreated through the new-password dialog further down.
                If fConfig.Length >= 360 Then
                    ' Only the first line is examined; an empty or whitespace-only first line
                    ' skips the marker search.
                    sData = Trim(sReader.ReadLine)
                    If String.Equals(sData, String.Empty) = False Then
                        '   search for hint hash as a substring
                        sHash = SPMTool.Hash("<Hints>")
                        sHintsEndHash = SPMTool.Hash("</Hints>")
                        iDataLength = sData.Length
                        iHashIndex = sData.IndexOf(sHash)
                        If iHashIndex >= 0 AndAlso iHashIndex + sHash.Length <= iDataLength Then
                            ' The end marker is searched for only after the start marker. For
                            ' example, a start marker at index 10 with a hash length of 32 makes
                            ' the search begin at index 42, so an end marker placed before the
                            ' start does not count.
                            iEndIndex = sData.IndexOf(sHintsEndHash, iHashIndex + sHash.Length)
                            If iEndIndex >= 0 Then
                                bHintsFound = True
                            End If
                        End If
                    End If
                End If

                ' Both the reader and the stream are closed here, on the normal path, before
                ' LoadPasswordManager opens the same file again.
                If sReader IsNot Nothing Then
                    sReader.Close()
                End If

                If fConfig IsNot Nothing Then
                    fConfig.Close()
                End If
            End If

            '   If Hints was found, get the main form record
            If bHintsFound = True Then
                ' No password is passed here. bItemFound, given as the third argument, is what is
                ' read after the call, so a True return that leaves it False still keeps the main
                ' form closed.
                If LoadPasswordManager(sFileName, oPMTemp, bItemFound, Nothing) = True Then
                    '   Password load worked, flag record as found
                    If bItemFound = True Then
                        '   data item loaded
                        bNameFound = True
                    End If
                Else
                    '   An error occued during load
                    sTemp = ";Oq^\VZU\iSDyElZ[Fx]cvoBEArxRqnRgHRlMuotLMotwuXZmz=Bu;BNgPOxEFCXMdlQSIL[]]h["
                    sData = Decrypt(sTemp, "", "", sError) & vbCrLf
                    sTemp = "K\mShJ<HUIt`ugAkXFvM@Hc\qDafH\en>q@hegObrFTI;]G_BrE[l]=X@nxf[]g["
                    sData = sData & Decrypt(sTemp, "", "", sError) & vbCrLf
                    sTemp = "q]LRDHJOouY;NCSqWELCtT<_]qV]M^NQX`t]S["
                    sData = sData & Decrypt(sTemp, "", "", sError)
                    sTemp = "cYaRBSHkWIugNqDCwRAMLZZIkyLw[`m`tFxi__QmmrCcsEp?Cwa]Q["
                    sTitle = Decrypt(sTemp, "", "", sError)
                    ' Only the result compared with DialogResult.Yes matters here.
                    iAnswer = MsgWin(sData, sTitle, 4, 1)
                    ' The file is deleted and recreated only when the answer is Yes. Any other
                    ' answer leaves bItemFound False, so the main form is never opened and Main
                    ' returns.
                    If iAnswer = DialogResult.Yes Then
                        '   file should be deleted and a new one written with new data
                        '   provided by operator, otherwise exit
                        File.Delete(sFileName)   'delete the existing file
                        '   create the password dialog
                        oSetMainPwd = New clsSetMainPassword()
                        ' Same dialog texts as the new-file branch below, so the two branches
                        ' present the same dialog.
                        sTemp = "[sWT^=tJfBdTPLhsd;eNTi`I>Wh\kvPOXt=_al>hA]x["
                        oSetMainPwd.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                        sTemp = "?>naK>LX^uHT>RBfam]SfFv@ezw^UPkvgokeBy;MPHUAK^VFrNBXDJUoYwdHEFvzZ`I]D=dhJyeXJeLgvf=PIkYIbOO;^OysG`XgAc@[]"
                        oSetMainPwd.labInstruction.Text = Decrypt(sTemp, "", "", sError)
                        sTemp = "I_MifnmGw\??psOzkdv>U@<gxugmkEk<fbd]J["
                        oSetMainPwd.labPassword.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                        sTemp = "UbE;CU]aZ?`nubwAT]zJcv[iszCoHI;ZwYR@ezfHdJbPkGLDe_M]E["
                        oSetMainPwd.labConfirm.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                        sTemp = "?kxSOaabPgwAv]Ad\fB^eBmQ]]FngGbP=tkNekXW>b=]z["
                        oSetMainPwd.labHints.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                        oSetMainPwd.labError.Text = String.Empty
                        oSetMainPwd.StartPosition = FormStartPosition.CenterScreen
                        ' Any result other than OK leaves bItemFound False, so Main ends without
                        ' showing the main form.
                        If oSetMainPwd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            GVar.Pwd = Trim(oSetMainPwd.tbxLoginPassword.Text)
                            GVar.Hints = Trim(oSetMainPwd.tbxHints.Text)
                            '   initialize the password object and set the password obj data
                            If oPMTemp Is Nothing Then
                                oPMTemp = New clsPasswordManager()
                            End If
                            ' Hints are assigned after DefaultInit so the value typed in the
                            ' dialog is what gets saved.
                            Call DefaultInit(oPMTemp)
                            oPMTemp.Hints = GVar.Hints
                            '   Call routine to write password file to hold new main password
                            If SaveSPMFile(sFileName, oPMTemp) = True Then
                                bItemFound = True
                            Else
                                bItemFound = False
                            End If
                        End If
                        '   release dialog object
                        oSetMainPwd = Nothing
                    Else
                        bItemFound = False
                    End If
                End If
            Else
                '   Config file not found, run the initial load dialog
                If File.Exists(sFileName) = True Then
                    ' This branch covers a missing file, a file under 360 bytes, an empty first
                    ' line and markers not found in order. Any existing file is deleted before the
                    ' dialog is shown, so cancelling the dialog still leaves no config file.
                    File.Delete(sFileName)   'delete the existing file
                End If

                oNewLogin = New clsSetMainPassword()
                sTemp = "[sWT^=tJfBdTPLhsd;eNTi`I>Wh\kvPOXt=_al>hA]x["
                oNewLogin.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "?>naK>LX^uHT>RBfam]SfFv@ezw^UPkvgokeBy;MPHUAK^VFrNBXDJUoYwdHEFvzZ`I]D=dhJyeXJeLgvf=PIkYIbOO;^OysG`XgAc@[]"
                oNewLogin.labInstruction.Text = Decrypt(sTemp, "", "", sError)
                sTemp = "I_MifnmGw\??psOzkdv>U@<gxugmkEk<fbd]J["
                oNewLogin.labPassword.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "UbE;CU]aZ?`nubwAT]zJcv[iszCoHI;ZwYR@ezfHdJbPkGLDe_M]E["
                oNewLogin.labConfirm.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "?kxSOaabPgwAv]Ad\fB^eBmQ]]FngGbP=tkNekXW>b=]z["
                oNewLogin.labHints.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                oNewLogin.labError.Text = String.Empty
                oNewLogin.StartPosition = FormStartPosition.CenterScreen
                If oNewLogin.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                    GVar.Pwd = Trim(oNewLogin.tbxLoginPassword.Text)
                    GVar.Hints = Trim(oNewLogin.tbxHints.Text)
                    '   initialize the password object and set the password obj data
                    DefaultInit(oPMTemp)
                    oPMTemp.Hints = GVar.Hints
                    '   set the flag that the initial load occurred
                    bItemFound = True
                    '   Call routine to write password file to hold new main password
                    If SaveSPMFile(sFileName, oPMTemp) = True Then
                        bItemFound = True
                    Else
                        bItemFound = False
                    End If

                End If
                '   release new login form object
                oNewLogin = Nothing
            End If
            '-------------------------------------------------------------------------------
            '   End of configuration load
            '-------------------------------------------------------------------------------
            If bItemFound = True Then
                '   Initialize Password Manager object
                If GlobalPM.PasswordManager Is Nothing Then
                    ' Always runs on this path, because the manager was cleared during
                    ' initialization.
                    GlobalPM.PasswordManager = New clsPasswordManager()
                End If

                '   Set Other Window Parameters
                rcWorkingArea = Screen.PrimaryScreen.WorkingArea
                oMainForm = New frmSimplePasswordManager
                sBuild = New StringBuilder
                '   Flash Form
                oFlash = New frmFlash
                sTemp = "kRmkyweR[W>NfhiMyLXBIRPjs]q["
                sBuild.Append(SPMTool.Decrypt(sTemp, "", "", sError))
                sBuild.Append(vbCrLf)
                sTemp = ";dNpLHDZ>DPiwyDgPNKtGW@f?IVclcWaskC@?hFjbB`GJ]F["
                sBuild.Append(SPMTool.Decrypt(sTemp, "", "", sError))
                sBuild.Append(vbCrLf)
                sTemp = "gWRzSiQnuY\pL?^oqwhAEf`dw;nsUzU?imO[]"
                sBuild.Append(SPMTool.Decrypt(sTemp, "", "", sError))
                oFlash.labFlash.Text = sBuild.ToString
                ' The flash form is centred over the spot where the main form will appear. For
                ' example, with LeftPos 100, a main form width of 800 and a flash width of 300,
                ' Left is 100 + (800 - 300) \ 2 = 350.
                If bNameFound = True AndAlso oPMTemp.LeftPos <> 0 AndAlso oPMTemp.TopPos <> 0 _
                AndAlso ((oPMTemp.LeftPos + oMainForm.Width) <= rcWorkingArea.Width) _
                AndAlso ((oPMTemp.TopPos + oMainForm.Height) <= rcWorkingArea.Height) Then
                    oFlash.Left = oPMTemp.LeftPos + (oMainForm.Width - oFlash.Width) \ 2
                    oFlash.Top = oPMTemp.TopPos + (oMainForm.Height - oFlash.Height) \ 2
                Else
                    oFlash.StartPosition = FormStartPosition.CenterScreen
                End If
                oFlash.Show()
                ' Refresh paints the flash form at once, because no message loop is running yet to
                ' process its paint events.
                oFlash.Refresh()

                ' Fills GlobalPM.PasswordManager from oPMTemp. From here on the main form works on
                ' the global object, and oPMTemp stays as loaded for the comparison after the run.
                CopyPMO(GlobalPM.PasswordManager, oPMTemp)
                ' In a trial run, a list of 15 entries is cut to 10. ReDim Preserve pwo(9) keeps
                ' indexes 0 to 9 in a new array, which is why it is assigned back to PasswordList.
                If GVar.gbTrialRun = True AndAlso Not GlobalPM.PasswordManager.PasswordList Is Nothing _
                AndAlso GlobalPM.PasswordManager.PasswordList.Length > 10 Then
                    '   restrict list to 10 items
                    With GlobalPM.PasswordManager
                        pwo = .PasswordList
                        ReDim Preserve pwo(9)
                        .PasswordList = pwo
                    End With
                End If

                With oMainForm
                ' Main form caption and edit-panel labels are set from decoded strings before the
                ' form is shown.
                sTemp = "@a@FbGy@PnTy>sLJ_IA\edCAVFvg?lo@YSiRQ`?Akz;_t>s]^["
                .Text = SPMTool.Decrypt(sTemp, "", "", sError)

                '   Edit Panel
                sTemp = "gXVjTbJMn?ZiQd=rHQk>`]r_<<juDyOJaID[]"
                .labPwdNotes.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "[w_zE]b[FxiUNTEN<qJAbpyg_Mntc]q["
                .labLoginName.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "[uc<TR[tIuxXwjcmn\Y;??czG\;=vkqsYIx[]"
                .labLoginPassword.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "[iS_tHoivsl;X_ivXppsqGekeZ`gOTTlnut[]"
                .labHistoryEntry.Text = SPMTool.Decrypt(sTemp, "", "", sError)
                sTemp = "KGueUzk\t;an\`laEf_]dL>qNobQUBZ>LQIFGvxy]kj[jk[]Z]N["
                .labPwdHistory.Text = SPMTool.Decrypt(sTemp, "", "", sError)

                    ' With a valid registration the registration menu item and its separator are
                    ' hidden; otherwise they keep their designer visibility.
                    If GVar.gbRegValid = True Then
                        .mnuHlpReg.Visible = False
                        .mnuHlpSeparator2.Visible = False
                    End If
                End With
                '   see if the Main Window dimensions match to avoid putting it
                '   off screen
                If bNameFound = True AndAlso GlobalPM.PasswordManager.LeftPos > 0 _
                AndAlso GlobalPM.PasswordManager.TopPos > 0 _
                AndAlso ((GlobalPM.PasswordManager.LeftPos + oMainForm.Width) <= rcWorkingArea.Width) _
                AndAlso ((GlobalPM.PasswordManager.TopPos + oMainForm.Height) <= rcWorkingArea.Height) Then
                    '   saved window location valid, restore
                    oMainForm.Left = GlobalPM.PasswordManager.LeftPos
                    ' The saved position is used only if both values are positive and the form
                    ' fits. For example, LeftPos 1200 with a form width of 800 needs a working
                    ' width of at least 2000, otherwise the form is centred.
                    oMainForm.Top = GlobalPM.PasswordManager.TopPos
                Else
                    '   Center on the screen
                    oMainForm.StartPosition = FormStartPosition.CenterScreen
                End If
                '   Show controls appropriate to the state
                oMainForm.ShowPanel(0)
                '   Initialize Password List Data
                iItemCount = 0
                ' -1 leaves the list box with no selection when there are no entries.
                iPos = -1
                oMainForm.lbxPwdList.Items.Clear()
                If GlobalPM.PasswordManager.PasswordList Is Nothing = False Then
                    iItemCount = GlobalPM.PasswordManager.PasswordList.Length
                    If iItemCount > 0 Then
                        For iEntry = 0 To (iItemCount - 1)
                            oMainForm.lbxPwdList.Items.Add(GlobalPM.PasswordManager.PasswordList(iEntry).EntryName)
                        Next iEntry
                        ' An out-of-range saved index falls back to the first entry. For example,
                        ' with 5 entries and a saved index of 7, entry 0 is selected.
                        If GlobalPM.PasswordManager.PasswordListIndex >= 0 AndAlso _
                           GlobalPM.PasswordManager.PasswordListIndex < iItemCount Then
                            iPos = GlobalPM.PasswordManager.PasswordListIndex
                        Else
                            iPos = 0
                        End If
                    End If
                End If
                ' Setting SelectedIndex before Run lets the form's selection handling show the
                ' chosen entry when it opens.
                oMainForm.lbxPwdList.SelectedIndex = iPos

                sLoginPassword = GVar.Pwd
                '-------------------------------------------------------------------------------
                '   Start the application - Call the message loop ..
                '-------------------------------------------------------------------------------
                oFlash.Close()
                ' Application.Run blocks until the main form closes; everything after it is
                ' shutdown handling.
                System.Windows.Forms.Application.Run(oMainForm)

                GlobalPM.PasswordManager.NoSaveOnExit = False ' (debug purpose)
                If GlobalPM.PasswordManager.NoSaveOnExit Then Exit Sub
                ' The app name and version are refreshed from decoded values before the comparison
                ' below, so they are part of the state it compares.
                sTemp = "kUkqkeErFKXYwfmbiEgnMrZy]<plN_YACZ@GrfOl=J`YTeY[]"
                sTAppName = SPMTool.Decrypt(sTemp, "", "", sError)
                If GlobalPM.PasswordManager.AppName <> sTAppName Then
                    GlobalPM.PasswordManager.AppName = sTAppName
                End If

                sTemp = "k[AC>lZ;LW=t<AcUFq?]f["
                sTAppVersion = SPMTool.Decrypt(sTemp, "", "", sError)
                If GlobalPM.PasswordManager.AppVersion <> sTAppVersion Then
                    GlobalPM.PasswordManager.AppVersion = sTAppVersion
                End If
                '   end of handling for update information
                '   Save parameters and password values if changed
                If ((GVar.NewChange = True AndAlso Not String.Equals(sLoginPassword, GVar.Pwd)) OrElse _
                       PMOEqual(oPMTemp, GlobalPM.PasswordManager) = False) Then
                    ' The final window position is copied into GVar before the prompt.
                    GVar.LeftPos = GlobalPM.PasswordManager.LeftPos
                    GVar.TopPos = GlobalPM.PasswordManager.TopPos

                    '   Display dialog asking the user if they want to save the changes
                    sTemp = "kDxrdW^YRuHEtxz\m_GKaL\STQS?VZDvwMqqGK[OxWPFxiebpTXtcp[;^PD]RLg]e["
                    sData = Decrypt(sTemp, "", "", sError) & vbCrLf
                    sTemp = "?G]>nIrqKl[shqJnZOX[<>p^NULmn@IXOcsRcXCm>P_vzolYPvNMwsXti[HcGdw[]"
                    sData = sData & Decrypt(sTemp, "", "", sError)
                    sTemp = "?Px=WyawLqLWbTF?OW?RkHxzse[PiOdD>@`cFYNCNcAelgs[]"
                    sTitle = Decrypt(sTemp, "", "", sError)
                    iAnswer = MsgWin(sData, sTitle, 4, 0)
                    If iAnswer = DialogResult.Yes Then
                        ' The save always targets the config file in the working directory,
                        ' whatever file was opened during the run; a failed save is not retried.
                        If SaveSPMFile(sFileName, GlobalPM.PasswordManager) = False Then
                            '   no further action now, dialog was put up
                        End If
                    End If

                End If
                '-------------------------------------------------------------------------------
                ' Unit Shutdown - DO NOT MOVE THIS SECTION
                '-------------------------------------------------------------------------------
            End If
            '-------------------------------------------------------------------------------
            '   End of unit shutdown
            '-------------------------------------------------------------------------------
        Catch ex As Exception
            ' The exception text is shown with an empty title; nothing is saved after an
            ' exception.
            MsgWin(ex.Message, String.Empty, 0, 1)
        End Try

    End Sub

    '-------------------------------------------------------------------------------
    ' Procedure:      PwdFileOp
    '
    ' Description:    Opens or saves the passed password file
    '
    ' Calls To:       clsPasswordManager.New
    '                 modMain.LoadPasswordManager
    '                 modMain.SaveSPMFile
    '                 frmFlash.New
    '
    ' Parameters:     sFileName As String - file name to load or save.
    '                 sPassword As String - password used to open the file.
    '                 ByRef iError As Integer - error code of an open failure.
    '
    ' Returns:        Boolean - True for success, false for failure.
    '                 ByRef iError - if -1 on entry, set to a positive value on
    '                 an open failure.
    '
    ' Error Conditions: None
    '-------------------------------------------------------------------------------
    Friend Function PwdFileOp(Optional ByVal sFileName As String = "", _
                              Optional ByVal sPassword As String = Nothing, _
                              Optional ByRef iError As Integer = 0) As Boolean

        Dim pm As clsPasswordManager
        Dim fdLoad As frmFlash
        Dim sError As String = Nothing
        Dim sTemp As String
        Dim sData As String
        Dim sTitle As String
        Dim sTAppName As String
        Dim sTAppVersion As String
        Dim bTUpdated As Boolean
        Dim i As Integer
        Dim iPosition As Integer
        Dim sBuild As StringBuilder
        Dim sTFileName As String

        Try

            ' A blank or whitespace-only name returns False at once, without touching iError.
            If Trim(sFileName) = "" Then
                Return False
            End If
            ' GVar.FileOpMode picks the action: 1 opens, 2 saves, and any other value returns
            ' False.
            Select Case GVar.FileOpMode
                Case 1
                    '   Open the file
                    bTUpdated = False
                    '   initialize a temporary password manager to hold the file contents
                    pm = New clsPasswordManager()
                    '   Check that the file exists and load the information.
                    If File.Exists(sFileName) = True Then
                        '   file name was supplied and the file exists, load the data
                        If LoadPasswordManager(sFileName, pm, bTUpdated, sPassword) = True Then
                            If bTUpdated Then
                                sTemp = ";vaOECAXnH<pA>b[B\oSDYBsweySFjFlT_@JK>?s@zO>CUT=EiTtan^GUDBhq=Mb@hGOv]p["
                                sData = Decrypt(sTemp, "", "", sError) & vbCrLf
                                sTemp = "[iQXoIDeBChN=xk\QOlIKrk`wVsLnxVBAEiTcgv_kgWm@WqYATc]O["
                                sData = sData & Decrypt(sTemp, "", "", sError) & vbCrLf
                                sTemp = "[oB<sRpcHMGxMwLXoOTPDFDQmq\h<<?nl[gByryrUxr^M^xgT]k["
                                sData = sData & Decrypt(sTemp, "", "", sError)
                                sTemp = "kvrjBhovlQfgPOYj>RXBvs<W<;hQW^_lQF;[DE]XmLKxeCcTManMp@?MI]\["
                                sTitle = Decrypt(sTemp, "", "", sError)
                                ' The display option passed to MsgWin depends only on whether a
                                ' global manager already exists.
                                If GlobalPM.PasswordManager Is Nothing Then
                                    iPosition = 1
                                Else
                                    iPosition = 4
                                End If
                                If MsgWin(sData, sTitle, 4, iPosition) = DialogResult.Yes Then
                                    '   Create and initialize the simple file load form
                                    sTFileName = Path.GetFileNameWithoutExtension(sFileName)
                                    sBuild = New StringBuilder()
                                    fdLoad = New frmFlash
                                    sTemp = "KVfqcrFdHAU<IDGuZPwTLPC]R<NNKj<jl]]["
                                    sBuild.Append(SPMTool.Decrypt(sTemp, "", "", sError))
                                    sBuild.Append(vbCrLf)
                                    sBuild.Append(sTFileName)
                                    sBuild.Append(vbCrLf)
                                    sTemp = "gWRzSiQnuY\pL?^oqwhAEf`dw;nsUzU?imO[]"
                                    sBuild.Append(SPMTool.Decrypt(sTemp, "", "", sError))
                                    fdLoad.labFlash.Text = sBuild.ToString
                                    ' The flash form is centred on the position stored in GVar.
                                    ' For example, a LeftPos of 500 and a flash width of 300 give
                                    ' a Left of 350.
                                    fdLoad.Left = GVar.LeftPos - fdLoad.Width \ 2
                                    fdLoad.Top = GVar.TopPos - fdLoad.Height \ 2
                                    fdLoad.Show()
                                    fdLoad.Refresh()
                                    ' end of simple file load form initialization
                                    CopyPMO(GlobalPM.PasswordManager, pm)
                                    i = GlobalPM.PasswordManager.PasswordListIndex
                                    If GlobalPM.PasswordManager.PasswordList Is Nothing Then
                                        i = -1
                                        GVar.PasswordEntry = Nothing
                                    Else
                                        ' A saved index outside the list falls back to entry 0
                                        ' before that entry is copied into GVar.PasswordEntry; if
                                        ' the copy fails, the current entry is cleared.
                                        If i < 0 OrElse i >= GlobalPM.PasswordManager.PasswordList.Length Then
                                            i = 0
                                        End If
                                        If modMain.CopyPwdEntry(GVar.PasswordEntry, GlobalPM.PasswordManager.PasswordList(i)) = False Then
                                            GVar.PasswordEntry = Nothing
                                        End If
                                    End If
                                    fdLoad.Close()
                                    Return True
                                Else ' Do not continue, just exit
                                    ' Each error code is written only when the caller passed -1,
                                    ' so a caller using the default of 0 gets no code. Code 9
                                    ' means the user declined, 3 means the load gave no update
                                    ' flag, 2 means the load failed and 1 means the file is
                                    ' missing.
                                    If iError = -1 Then iError = 9
                                End If
                            Else ' Password Not correct for opening, 
                                If iError = -1 Then iError = 3
                            End If
                        Else ' File read failure
                            If iError = -1 Then iError = 2
                        End If
                    Else ' File name not found
                        If iError = -1 Then iError = 1
                    End If
                    Return False   ' End of Opening Case
                Case 2
                    '   Save the file
                    If File.Exists(sFileName) Then  ' If file does not exist, save without asking for overwrite permission
                        ' An existing file is overwritten only after a Yes to this prompt; any
                        ' other answer returns False and nothing is written.
                        sTemp = "hLPE`mTjO=e`WH;YCDQ`m=mN`jwGNxgdzCsN`w<]U["
                        sData = "DM^KXLL`kqgBF?FLpy@>mkeH`eezAXoe^?hHP_Ir[NeNyWptk@?SW]pBiVYDFQWj;dn]n["
                        If MsgWin(Decrypt(sData, "", "", sError), Decrypt(sTemp, "", "", sError), 4, 4) = DialogResult.Yes Then
                            sTemp = "kUkqkeErFKXYwfmbiEgnMrZy]<plN_YACZ@GrfOl=J`YTeY[]"
                            sTAppName = SPMTool.Decrypt(sTemp, "", "", sError)
                            String.Intern(GlobalPM.PasswordManager.AppName)
                            String.Intern(sTAppName)
                            ' String.Equals is an ordinal comparison, so a difference in case
                            ' alone also replaces the stored app name.
                            If String.Equals(GlobalPM.PasswordManager.AppName, sTAppName) = False Then
                                GlobalPM.PasswordManager.AppName = sTAppName
                            End If

                            sTemp = "k[AC>lZ;LW=t<AcUFq?]f["
                            sTAppVersion = SPMTool.Decrypt(sTemp, "", "", sError)
                            String.Intern(GlobalPM.PasswordManager.AppVersion)
                            String.Intern(sTAppVersion)
                            If String.Equals(GlobalPM.PasswordManager.AppVersion, sTAppVersion) = False Then
                                GlobalPM.PasswordManager.AppVersion = sTAppVersion
                            End If

                            '   end of handling for update information
                            If SaveSPMFile(sFileName, GlobalPM.PasswordManager) = True Then
                                ' Only a successful save marks the file as saved and clears
                                ' GVar.NewLoginPass; a failed save returns False and leaves both
                                ' as they were.
                                GVar.FileSaved = True
                                GVar.NewLoginPass = Nothing
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        ' File does not exist, save file without checking.
                        sTemp = "kUkqkeErFKXYwfmbiEgnMrZy]<plN_YACZ@GrfOl=J`YTeY[]"
                        sTAppName = SPMTool.Decrypt(sTemp, "", "", sError)
                        String.Intern(GlobalPM.PasswordManager.AppName)
                        String.Intern(sTAppName)
                        If String.Equals(GlobalPM.PasswordManager.AppName, sTAppName) = False Then
                            GlobalPM.PasswordManager.AppName = sTAppName
                        End If

                        sTemp = "k[AC>lZ;LW=t<AcUFq?]f["
                        sTAppVersion = SPMTool.Decrypt(sTemp, "", "", sError)
                        String.Intern(GlobalPM.PasswordManager.AppVersion)
                        String.Intern(sTAppVersion)
                        If String.Equals(GlobalPM.PasswordManager.AppVersion, sTAppVersion) = False Then
                            GlobalPM.PasswordManager.AppVersion = sTAppVersion
                        End If

                        '   end of handling for update information
                        If SaveSPMFile(sFileName, GlobalPM.PasswordManager) = True Then
                            GVar.FileSaved = True
                            GVar.NewLoginPass = Nothing
                        Else
                            Return False
                        End If
                    End If
                    '   Get here - success!
                    Return True
                ' No file operation is attempted for an unknown mode.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            '   exception occured
            If fdLoad IsNot Nothing Then fdLoad.Close()
        End Try
        ' Reached only after an exception, so any exception ends in False; iError is not set on
        ' this path.
        Return False
    End Function

End Module 'modMain
