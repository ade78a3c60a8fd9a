' Decides at startup whether the program runs as registered, runs in trial mode or must ask for
' registration, and records the outcome in module-level globals such as gbRegValid, gbTrialPeriod,
' giDaysLeft, gsRegName, gsRegCompany, gsSerial and gsJInstallDay. It compares a registration
' record stored as a value under HKEY_CURRENT_USER with a record file in the directory from
' GetRegDatDirStr; BuildRegDataStr packs both records and DecodeRegDataStr unpacks them, and trial
' days are counted in day numbers from JulianDay. Whenever new details are needed it shows the
' Registration dialog modally, then checks the global name, company and serial with RegValid. A
' valid entry rewrites both the file and the registry value, while an invalid entry or Cancel
' stops the application with End. All key names, file names and message texts come from Decrypt.
Imports System.IO
Imports Microsoft.Win32

Partial Module modMain

    '========================================================================================
    '
    '   GetRegData  -   This procedure looks for the data file. If one does not exists, 
    '                   then it creates a new data file with "Trial" registration. If
    '                   trial period expires (after 31 days), this procedure prompts the
    '                   registration information for this software.
    '
    '                   01/03/97    - added code to store/get trail period expiration
    '                                 date instead of using the file date/time.
    '                   01/31/97    - added code to terminate the application if the user
    '                                 doesn't user want to use the trial period.
    '                   05/29/97    - added code to fix the defect where it prompts for 
    '                                 registration data even though the trail period has not 
    '                                 not expired ( if it had already expired ).
    '                   06/03/03    - added code to recreate .dat file if the registry file 
    '                                 exists but the .dat file was deleted.
    '
    '========================================================================================
    Friend Sub GetRegData()

        ' Any exception raised anywhere below is caught at the end of the procedure, which then
        ' returns quietly with whatever globals had been set by then.
        Try
            ' gsWinPath is the directory that holds the record file, gsSysPath is searched for the
            ' reference system file, and gsComputerName is compared with the computer name stored
            ' inside each record.
            gsWinPath = GetRegDatDirStr()
            gsSysPath = GetSystemDirStr()
            gsComputerName = GetComputerNameStr()
            gsUserName = GetUserNameStr()
            ' Both flags start False so that a failure before any branch sets them reports neither
            ' a valid registration nor a running trial; each branch below sets them again.
            gbTrialPeriod = False
            gbRegValid = False

            Dim iMinDate, iMaxDate As Integer
            ' Inclusive bounds for a plausible day number: a day value read from the registry or
            ' the file counts only when it lies between these two, on the same scale as the values
            ' returned by JulianDay.
            iMinDate = 2415021
            iMaxDate = 2488434

            ' The record fields start out as empty strings so they hold a defined value before
            ' DecodeRegDataStr fills them.
            Dim sName As String = String.Empty
            Dim sCompany As String = String.Empty
            Dim sSerial As String = String.Empty
            Dim sInstallDay As String = String.Empty
            Dim sKeyExpireDay As String = String.Empty
            Dim sCurrentDay As String = String.Empty
            Dim sComputerName As String
            Dim sRegData As String = String.Empty

            Dim sKeyName As String
            Dim sFileName, _
                sFilePath As String
            Dim sDelim As String
            Dim sTemp As String
            Dim sTitle As String

            Dim sCrypt As String
            Dim sKey As String

            sCrypt = "jymWsK>;Pw=i>EMjzASgHbI]\qoQz_wmfFdsygzKsYg\LCKV]hdcrgA<Kj>\dIAZAIb<FBi]z["
            ' The key name is the decrypted text followed by a space and gsVersion, so each value
            ' of gsVersion reads and writes its own key; sKey, decrypted next, is the value name
            ' inside that key.
            sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
            sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
            sKey = Decrypt(sCrypt, "", "", sDelim)
            ' GetKeyValue returns True when the value exists under HKEY_CURRENT_USER and puts its
            ' contents in sRegData; the False branch further down handles a first run or a
            ' registry value that has been removed.
            If GetKeyValue(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                'Yes! get key value (i.e. registration date, name, etc...
                Call DecodeRegDataStr(sRegData, sName, sCompany, sSerial, sInstallDay, sComputerName)
                ' gsJInstallDay keeps the install day from the registry record, and every later
                ' BuildRegDataStr call in this branch writes it back unchanged, so re-registering
                ' does not move the install day.
                gsJInstallDay = sInstallDay
                ' cd%`-Registration`is`valid.`
                ' Registration is `
                ' `
                ' `valid.`
                If RegValid(sName, sCompany, sSerial, gsProduct) AndAlso (sComputerName = gsComputerName) Then
                    ' Reached only when the stored name, company and serial pass RegValid for
                    ' gsProduct and the stored computer name equals this computer's name; a record
                    ' copied from another computer, or a trial record, goes to the outer Else
                    ' instead.
                    gsRegName = sName
                    gsRegCompany = sCompany
                    gsSerial = sSerial
                    sCrypt = "klmccjfGZ@ooUg]@RXCqSjEPi]W["
                    sFileName = Decrypt(sCrypt, "", "", sDelim)
                    ' The record file sits directly in gsWinPath; a registered copy needs both the
                    ' registry value and this file, and only then does the procedure set
                    ' gbRegValid and return.
                    sFilePath = gsWinPath + "\" + sFileName
                    If File.Exists(sFilePath) Then
                        gbRegValid = True
                        ' Returning here leaves gbTrialPeriod False, as set at the top, and leaves
                        ' giDaysLeft untouched.
                        Exit Sub
                    Else
                        ' registration is corrupted.
                        ' Let the user re-register the 
                        ' product.
                        ' cd%`-This`copy`is`previously`registered`on`a`different`computer.
                        ' cd%`-This`is`a`multi-user`registration`data`and`can`only`be`used`on`
                        ' one`computer`at`a`time.
                        ' Scheck`your`word`processor`for`more`information`on`Multi-`
                        ' user`registration`data.
                        gsRegName = String.Empty
                        ' The globals are blanked before the dialog opens so that leftover values
                        ' from the stored record cannot pass the RegValid check that follows it.
                        gsRegCompany = String.Empty
                        gsSerial = String.Empty
                        ' The three decrypted parts are joined with CR/LF into a single note that
                        ' is shown in the dialog's rich text box.
                        sCrypt = "kzLSeeyAgbUgclDdur`CHtiw_]ktBKEQq\SDZaVE`SSeo`MQ[rTOUgCrN?[SowA`][Hyjfe[]"
                        sTemp = Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "k_NlIQcKoGGzbrnWgYPkLlal<v@Ow]M>nBpBH;VQN@wYJN<QnhK^cuLjUdPV=zaEAxi=pVUbq]d["
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "O[F[FuNqJtWPfN]BEfcE\Lu>vt`TOYXiPUPBiuJmV_v[]"
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        ' A new Registration form is created for each prompt; the RegValid check
                        ' after it reads the global name, company and serial rather than any
                        ' property of the form.
                        Dim frmReg2 As New Registration()
                        frmReg2.rtbRegNote.Text = sTemp
                        ' Set Ok to False so we can tell what Ok actually returns.
                        gbOkButtonClick = False
                        ' ShowDialog is modal, so the test on gbOkButtonClick below runs only
                        ' after the form has closed.
                        frmReg2.ShowDialog()
                        ' Any value other than True, including the False set just before the
                        ' dialog when the form closes some other way, takes the Cancel branch and
                        ' ends the application.
                        If gbOkButtonClick = True Then
                            ' If user clicks OK
                            If (RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct)) Then
                                ' cd-Store`new`registration`data.`
                                sCrypt = "K=xXYT>a\RGON[gtVV@;@EtGF]]["
                                ' The record file is written before the registry value; the new
                                ' record keeps gsJInstallDay and stores this computer's name, so
                                ' the next start passes the computer-name test.
                                sFileName = Decrypt(sCrypt, "", "", sDelim)
                                sFilePath = gsWinPath + "\" + sFileName
                                ' BuildRegDataStr packs name, company, serial, install day and
                                ' computer name, the same five fields that DecodeRegDataStr
                                ' returns at the next start.
                                sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                                ' A MakeFile failure shows no message; the code carries straight
                                ' on to the registry write.
                                If (Not MakeFile(sFilePath, sRegData)) Then
                                    ' cd%`-Unable`to`create`%1`file!`
                                    ' Cannot`save`new`registration`data.
                                    ' Contact`your`software`vendor.
                                End If
                                sCrypt = "WL_O\?aduAwzaeQXUBg`LN]GLHaPJ^RSD[Uds\axmfyd@_LpUWgd@EPpzxQTfQp^zvLIOlt]f["
                                ' The key name again gets a space and gsVersion appended, and the
                                ' value name below is decrypted from the same ciphertext as at the
                                ' first lookup.
                                sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                sKey = Decrypt(sCrypt, "", "", sDelim)
                                ' A failed registry write is not reported either; the success
                                ' message still appears and gbRegValid is still set.
                                If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                    'MsgBox actual reg error code: RC.
                                    ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                    ' saved`until`this`problem`is`resolved.
                                    ' Your`Windows`registry`may`be`full.
                                End If
                                sCrypt = "S>;QfFigPclJz]aEQF[UJlaWxy?NdUtQfPY_TxXNxdQHYzMTdGqAT?=Wj@QKxMJ;OR?[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "WClc]WAxLyVUAMSbJxAGtxB_w\OE[vyJcqKiGPhZUAs^eqx[]"
                                sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                                ' The confirmation title is decrypted text followed by a space and
                                ' gsAppVersion.
                                MsgWin(sTemp, sTitle, 0, 1)
                                gbRegValid = True
                            Else
                                ' An entry that fails RegValid clears both flags, shows a message
                                ' and then reaches End, which stops the whole application, so no
                                ' caller code runs after this procedure.
                                gbRegValid = False
                                gbTrialPeriod = False
                                sCrypt = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                                sTitle = Decrypt(sCrypt, "", "", sDelim)
                                MsgWin(sTemp, sTitle, 0, 1)
                                End
                            End If
                        Else
                            ' If the user clicks CANCEL, terminate the application.
                            gbRegValid = False
                            ' Cancel stops the application with End right after the flags are
                            ' cleared.
                            gbTrialPeriod = False
                            End
                        End If
                    End If
                Else
                    ' cd%`-This`copy`is`previously`registered`on`a`different`computer.
                    ' cd%`-This`is`a`multi-user`registration`data`and`can`only`be`used`on`
                    ' one`computer`at`a`time.
                    ' Scheck`your`word`processor`for`more`information`on`Multi-`
                    ' user`registration`data.
                    sCrypt = "s`RhulTMu>=`uPnEYXfcsUPJE<`?gq?]X["
                    ' The record is treated as a trial: the name becomes a decrypted text from the
                    ' same ciphertext used when a fresh trial record is created in the branch
                    ' where no registry value exists.
                    gsRegName = Decrypt(sCrypt, "", "", sDelim)
                    gsRegCompany = String.Empty
                    gsSerial = String.Empty
                    ' In a trial record the serial field carries a day number (a fresh trial
                    ' stores its install day there), so the stored serial is reused as the last
                    ' recorded trial day.
                    sKeyExpireDay = sSerial
                    ' TrialExpired is given the install day and this stored day and fills
                    ' giDaysLeft by reference; the expiry rule itself lives in TrialExpired.
                    If TrialExpired(gsJInstallDay, sKeyExpireDay, giDaysLeft) Then
                        ' cd$`-Thank`you`for`using`this`software`package.``We`at`%1`hope`that`
                        ' you`have`found`it`both`useful`and`valuable.`If`you`wish`to`continue`using`
                        ' this`software,`you`must`register`it`with`%1.`Registration`will`entitle`
                        ' you`to`free`updates`and`access`to`our`product`help`line.
                        gsRegName = String.Empty
                        gsRegCompany = String.Empty
                        gsSerial = String.Empty
                        sCrypt = "Gb@w^?RYwXqrx?oI`wCnwpMzcwh_iI<afOljkZOzytk]iNf\ahypZKm<dg]oVXVAaQM[mzI[]"
                        sTemp = Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "o]YXltkFVTN^aw`XjTgFTq?Pjf?p>rkPKnw?L[>fz\vvfNRnl<HKZzaU^`Z[]"
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "`YwB]RGFFF?R>LXFUhwfDbkx[<JNXJ]jYDGBSosPXnT`E@Eh?jhu]mlAi_D]=["
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        Dim frmReg2 As New Registration()
                        frmReg2.rtbRegNote.Text = sTemp
                        ' The name box is prefilled with the Windows user name, and selecting its
                        ' full length means that typing replaces the suggestion.
                        frmReg2.tbxRegName.Text = Environment.UserName
                        frmReg2.tbxRegName.SelectionLength = frmReg2.tbxRegName.TextLength
                        ' Set Ok to False so we can tell what Ok actually returns.
                        gbOkButtonClick = False
                        frmReg2.ShowDialog()
                        If gbOkButtonClick = True Then
                            ' If user clicks OK
                            If (RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct)) Then
                                ' cd-Store`new`registration`data.`
                                sCrypt = ";AbSp\YBBLyXWlh[Qk[[fyUUN]d["
                                sFileName = Decrypt(sCrypt, "", "", sDelim)
                                sFilePath = gsWinPath + "\" + sFileName
                                sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                                If (Not MakeFile(sFilePath, sRegData)) Then
                                    ' cd%`-Unable`to`create`%1`file!`
                                    ' Cannot`save`new`registration`data.
                                    ' Contact`your`software`vendor.
                                End If
                                sCrypt = "r?NSE@A]=gSm^MzxHUnmdcXCMqqviUJ>nbrRifXsNYzrNQfEiC=>CFzpT<>zFQmkq[u@TT`]o["
                                sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                sKey = Decrypt(sCrypt, "", "", sDelim)
                                If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                    'MsgBox actual reg error code: RC.
                                    ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                    ' saved`until`this`problem`is`resolved.
                                    ' Your`Windows`registry`may`be`full.
                                End If
                                sCrypt = "S>;QfFigPclJz]aEQF[UJlaWxy?NdUtQfPY_TxXNxdQHYzMTdGqAT?=Wj@QKxMJ;OR?[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "cGLYJIvhAA<<gv_Ff=K?Ou<xcYzjc`UwBzUst[ew;JK`[Cl[]"
                                sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                                MsgWin(sTemp, sTitle, 0, 1)
                                gbRegValid = True
                            Else
                                gbRegValid = False
                                gbTrialPeriod = False
                                sCrypt = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                                sTitle = Decrypt(sCrypt, "", "", sDelim)
                                MsgWin(sTemp, sTitle, 0, 1)
                                End
                            End If
                        Else
                            ' If the user clicks CANCEL, terminate the application.
                            gbRegValid = False
                            gbTrialPeriod = False
                            End
                        End If
                    Else
                        ' Registration is valid (in trial)...
                        gbRegValid = False
                        ' The flags mark trial mode before the consistency checks run; a later
                        ' prompt can still change them or end the program.
                        gbTrialPeriod = True
                        sCrypt = "[C<?ngf\MIRRkK=q@dcKKEmJj][["
                        sFileName = Decrypt(sCrypt, "", "", sDelim)
                        sFilePath = gsWinPath + "\" + sFileName
                        Dim bCreateFile As Boolean
                        ' bCreateFile True means the trial data looks reset or inconsistent, which
                        ' leads to the registration prompt further down instead of the days-left
                        ' message.
                        If File.Exists(sFilePath) Then
                            ' ** Code added to fix the bug where it prompts for registration
                            '    info because the GetFileDateTime will return an invalid date
                            '    if the product is installed on the network drive (5/29/97).
                            bCreateFile = True
                            ' The result of GetFile is not acted on; the decode below runs on
                            ' whatever sRegData holds afterwards.
                            If GetFile(sFilePath, sRegData) Then
                            End If
                            Dim sFileSerial As String
                            Dim sFileInstallDay As String
                            ' The file's serial and install day go into their own variables, while
                            ' sName, sCompany and sComputerName are overwritten with the file's
                            ' values.
                            Call DecodeRegDataStr(sRegData, sName, sCompany, sFileSerial, sFileInstallDay, sComputerName)
                            ' check for invalid install date (or some user has deleted out the hidden trial info file).
                            Dim iExpireDay, iInstallDay, iSerialDay, iFileInstallDay As Integer
                            ' iInstallDay stays 0 when the registry's install day is not numeric,
                            ' which also disables the clock-set-back test further down; a numeric
                            ' string beyond the Integer range makes CInt throw, ending the
                            ' procedure through the Catch.
                            iInstallDay = 0
                            If IsNumeric(sInstallDay) Then
                                iInstallDay = CInt(sInstallDay)
                                ' Example: install day "abc" is skipped here, but a registry day
                                ' of "2450010" clears the flag in the next check; the file is
                                ' rebuilt only when all four values are non-numeric or out of
                                ' range.
                                If iInstallDay >= iMinDate AndAlso iInstallDay <= iMaxDate Then
                                    If bCreateFile Then
                                        bCreateFile = False
                                    End If
                                End If
                            End If
                            iExpireDay = 0
                            ' iExpireDay keeps the registry's stored trial day, or 0 when it is
                            ' not numeric, for the comparisons with the reference day below.
                            If IsNumeric(sKeyExpireDay) Then
                                iExpireDay = CInt(sKeyExpireDay)
                                If iExpireDay >= iMinDate AndAlso iExpireDay <= iMaxDate Then
                                    If bCreateFile Then
                                        bCreateFile = False
                                    End If
                                End If
                            End If
                            ' ** Check the install day and the serial number in the trial file.
                            iFileInstallDay = 0
                            ' The install day stored in the file is checked against the same
                            ' bounds, and its value is used later to count the remaining days.
                            If (IsNumeric(sFileInstallDay)) Then
                                iFileInstallDay = CInt(sFileInstallDay)
                                If (iFileInstallDay >= iMinDate) AndAlso (iFileInstallDay <= iMaxDate) Then
                                    If (bCreateFile = True) Then
                                        bCreateFile = False
                                    End If
                                End If
                            End If
                            iSerialDay = 0
                            ' The file's serial field is read as a day number in the same way, and
                            ' later shows whether the file's day lies past the reference day.
                            If (IsNumeric(sFileSerial)) Then
                                iSerialDay = CInt(sFileSerial)
                                If (iSerialDay >= iMinDate) AndAlso (iSerialDay <= iMaxDate) Then
                                    ' Serial number is valid.
                                    If (bCreateFile = True) Then
                                        bCreateFile = False
                                    End If
                                End If
                            End If
                            ' Now compare the file creation times with the current
                            ' windows date to see if the time has been set back
                            ' from when the product was installed.
                            Dim dSysFileCTime, dSysFileATime, dSysFileMTime As Date
                            Dim sSysFilePath As String
                            Dim iFileCTime As Integer
                            ' Get the system file creation time (i.e. C:\WINDOWS\SYSTEM\WINS.EXE)
                            sSysFilePath = gsSysPath + "\WINS.EXE"
                            ' The reference day for the checks below comes from a system file's
                            ' timestamp when that file exists in gsSysPath.
                            If File.Exists(sSysFilePath) Then
                                If GetFileDateTime(sSysFilePath, dSysFileCTime, dSysFileATime, dSysFileMTime) Then
                                    ' The reference day is taken from the modification time
                                    ' (dSysFileMTime), even though creation and access times are
                                    ' fetched as well.
                                    iFileCTime = JulianDay(dSysFileMTime)
                                    ' This makes the reference day the later of the file's day and
                                    ' today: a file modified 10 days ago gives today, while a file
                                    ' modified 5 days ahead keeps that future day.
                                    If iFileCTime < JulianDay(Now) Then
                                        ' ** This avoid the bug in hour-glassing the time's worth when the computer
                                        '    is not up and running.
                                        iFileCTime = JulianDay(Now)
                                    End If
                                Else
                                    ' When GetFileDateTime fails, today's day number is used
                                    ' instead.
                                    iFileCTime = JulianDay(Now)
                                End If
                            Else
                                ' File not found... we'll take a guess here.
                                iFileCTime = JulianDay(Now)
                            End If
                            ' sCurrentDay is the text form of the reference day and becomes the
                            ' new stored trial day in the writes below.
                            sCurrentDay = CStr(iFileCTime)
                            If (Not bCreateFile) Then
                                ' A reference day earlier than the registry install day means the
                                ' clock reads a day before installation, so the data is treated as
                                ' reset; e.g. install 2450020 with reference 2450015 sets the
                                ' flag.
                                If (iFileCTime < iInstallDay) Then
                                    bCreateFile = True
                                End If
                            End If
                            ' ** Check if the file serial value is less that the file system date value. If so
                            '    if the system date is not modified, then continue to use the serial date value.
                            '    If the system date is modified, use it to find out how many days have been used.
                            '    Else condition added to disallow change in the system date forward passed the
                            '    install day + 31 days (5/29/97).
                            If (Not bCreateFile) Then
                                ' Only do this if the file does not appear to be reset.
                                If (iExpireDay < iFileCTime) Then
                                    ' Don't allow a user to reset the serial number back
                                    ' into the past. We'll reset the serial number to the
                                    ' current file date value.
                                    sRegData = BuildRegDataStr(gsRegName, gsRegCompany, sKeyExpireDay, gsJInstallDay, gsComputerName)
                                    ' When the stored day is behind the reference day, the file
                                    ' gets the old stored day and the registry then gets the
                                    ' reference day; e.g. stored 2450010 with reference 2450012
                                    ' writes 2450010 to the file and 2450012 to the registry.
                                    If (Not MakeFile(sFilePath, sRegData)) Then
                                        ' cd%`-Unable`to`create`%1`file!`
                                        ' Cannot`save`new`registration`data.
                                        ' Contact`your`software`vendor.
                                    End If
                                    ' From here sKeyExpireDay holds the reference day, so the
                                    ' record built next carries it instead of the old stored day.
                                    sKeyExpireDay = sCurrentDay
                                    sRegData = BuildRegDataStr(gsRegName, gsRegCompany, sKeyExpireDay, gsJInstallDay, gsComputerName)
                                    sCrypt = "EJ[LleYELzQ=[oO>KVUCa;Noefyuvig?CIBy=r_[;aa>>aZ_HzFKo_]@SZO;d@ANQs^WvKl]O["
                                    sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                    sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                    sKey = Decrypt(sCrypt, "", "", sDelim)
                                    If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                        'MsgBox actual reg error code: RC.
                                        ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                        ' saved`until`this`problem`is`resolved.
                                        ' Your`Windows`registry`may`be`full.
                                    End If
                                ElseIf iExpireDay > iFileCTime Then
                                    ' System time has been reset by the end user.
                                    If iSerialDay <= iFileCTime Then
                                        ' The stored day is ahead of the reference day; as long as
                                        ' the file's serial day is not after the reference day as
                                        ' well, the registry day is set back to the reference day,
                                        ' and otherwise the data is treated as reset.
                                        sKeyExpireDay = sCurrentDay
                                        sRegData = BuildRegDataStr(gsRegName, gsRegCompany, sKeyExpireDay, gsJInstallDay, gsComputerName)
                                        sCrypt = "EJ[LleYELzQ=[oO>KVUCa;Noefyuvig?CIBy=r_[;aa>>aZ_HzFKo_]@SZO;d@ANQs^WvKl]O["
                                        sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                        sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                        sKey = Decrypt(sCrypt, "", "", sDelim)
                                        If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                            'MsgBox actual reg error code: RC.
                                            ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                            ' saved`until`this`problem`is`resolved.
                                            ' Your`Windows`registry`may`be`full.
                                        End If
                                        ' Days left are recounted from the file's install day:
                                        ' e.g. file install 2450000 with reference 2450012 gives
                                        ' 30 - 12 = 18; a file install day after the reference day
                                        ' sets bCreateFile instead.
                                        If iFileInstallDay <= iFileCTime Then
                                            giDaysLeft = 30 - (iFileCTime - iFileInstallDay)
                                        Else
                                            bCreateFile = True
                                        End If
                                    Else
                                        ' Recreate file.
                                        bCreateFile = True
                                    End If
                                End If
                            End If
                        Else
                            ' With no trial file present the data counts as reset, and the user is
                            ' prompted to register.
                            bCreateFile = True
                        End If
                        ' A reset or inconsistent trial opens the same registration prompt and
                        ' follows the same rules as the invalid-record case above: a valid entry
                        ' rewrites the file and the registry, anything else ends the application.
                        If bCreateFile Then
                            ' cd%`-This`software`requires`updated`registration`information`-`possibly`you`have`restored`from`a`backup`or`have`not`registered`your`
                            ' software.`You`now`have`%2`days`to`continue`running`Password`Manager.`For`
                            ' more`information`please`refer`to`your`word`processor`documentation`on`
                            ' updating`registration`information.`Select`Update`to`re-register`the`product`
                            ' at`this`time.
                            gsRegName = String.Empty
                            gsRegCompany = String.Empty
                            gsSerial = String.Empty
                            sCrypt = "kzLSeeyAgbUgclDdur`CHtiw_]ktBKEQq\SDZaVE`SSeo`MQ[rTOUgCrN?[SowA`][Hyjfe[]"
                            sTemp = Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "k_NlIQcKoGGzbrnWgYPkLlal<v@Ow]M>nBpBH;VQN@wYJN<QnhK^cuLjUdPV=zaEAxi=pVUbq]d["
                            sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "O[F[FuNqJtWPfN]BEfcE\Lu>vt`TOYXiPUPBiuJmV_v[]"
                            sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                            Dim frmReg2 As New Registration()
                            frmReg2.rtbRegNote.Text = sTemp
                            ' Set Ok to False so we can tell what Ok actually returns.
                            gbOkButtonClick = False
                            frmReg2.ShowDialog()
                            If gbOkButtonClick = True Then
                                ' If user clicks OK
                                If (RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct)) Then
                                    ' cd-Store`new`registration`data.`
                                    sCrypt = "Kv\dpgmnVsoQQq\ztWMvWbrKm]h["
                                    ' The new record keeps gsJInstallDay and this computer's name,
                                    ' and it replaces the trial record in both the file and the
                                    ' registry.
                                    sFileName = Decrypt(sCrypt, "", "", sDelim)
                                    sFilePath = gsWinPath + "\" + sFileName
                                    sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                                    If (Not MakeFile(sFilePath, sRegData)) Then
                                        ' cd%`-Unable`to`create`%1`file!`
                                        ' Cannot`save`new`registration`data.
                                        ' Contact`your`software`vendor.
                                    End If
                                    sCrypt = "zfjkoGm@WnG^CW=Xz]PyqKT@rct^jkhh=Y>FeGBHmDNKfRcMXUh<osRV_tP_hZG]TSc;`h`]T["
                                    sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                    sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                    sKey = Decrypt(sCrypt, "", "", sDelim)
                                    If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                        'MsgBox actual reg error code: RC.
                                        ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                        ' saved`until`this`problem`is`resolved.
                                        ' Your`Windows`registry`may`be`full.
                                    End If
                                    sCrypt = "S>;QfFigPclJz]aEQF[UJlaWxy?NdUtQfPY_TxXNxdQHYzMTdGqAT?=Wj@QKxMJ;OR?[]"
                                    sTemp = Decrypt(sCrypt, "", "", sDelim)
                                    sCrypt = "o=;V\eYcVsEXtDoiN@JTuDHuepaq=QV_LUBr`h@l^>g=HfC[]"
                                    sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                                    MsgWin(sTemp, sTitle, 0, 1)
                                    gbRegValid = True
                                Else
                                    gbRegValid = False
                                    gbTrialPeriod = False
                                    sCrypt = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                                    sTemp = Decrypt(sCrypt, "", "", sDelim)
                                    sCrypt = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                                    sTitle = Decrypt(sCrypt, "", "", sDelim)
                                    MsgWin(sTemp, sTitle, 0, 1)
                                    End
                                End If
                            Else
                                ' If the user clicks CANCEL, terminate the application.
                                gbRegValid = False
                                gbTrialPeriod = False
                                End
                            End If
                        Else
                            ' Registration is valid (in trial)...
                            gbRegValid = False
                            gbTrialPeriod = True
                            ' The plural is used only for more than one day, so 1, 0 or a negative
                            ' count gets "day"; e.g. 18 gives " 18 days".
                            If giDaysLeft > 1 Then
                                sTemp = " " & giDaysLeft.ToString & " days"
                            Else
                                sTemp = " " & giDaysLeft.ToString & " day"
                            End If
                            sCrypt = "KAO^h]ePloMbCZnkCcLxQ>VMEUvAYg]GcwKkpli\azNE=]R["
                            ' The decrypted text is appended after the count, so the message
                            ' starts with the number of days.
                            sTemp = sTemp + Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "WClc]WAxLyVUAMSbJxAGtxB_w\OE[vyJcqKiGPhZUAs^eqx[]"
                            sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                            MsgWin(sTemp, sTitle, 0, 1)
                        End If
                    End If
                End If
            Else
                ' No registry value was found; the record file, if present, is read, and otherwise
                ' a fresh trial is started.
                sCrypt = "kLcZ[JfOR;WXBRnageS`FQn\z]O["
                sFileName = Decrypt(sCrypt, "", "", sDelim)
                sFilePath = gsWinPath + "\" + sFileName
                If File.Exists(sFilePath) Then
                    ' The result of GetFile is not acted on; the decode below runs on whatever
                    ' sRegData holds afterwards.
                    If GetFile(sFilePath, sRegData) Then
                    End If
                    Call DecodeRegDataStr(sRegData, sName, sCompany, sSerial, sInstallDay, sComputerName)
                    ' The globals take the file's values here, so a file record that fails the
                    ' check below keeps them and is written to the registry further down.
                    gsJInstallDay = sInstallDay
                    gsRegName = sName
                    gsRegCompany = sCompany
                    gsSerial = sSerial
                    ' cd%`-Registration`is`valid.`
                    ' Registration is `
                    ' `
                    ' `valid.`
                    If RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct) AndAlso (sComputerName = gsComputerName) Then
                        ' A file record valid for this computer, with no registry value, is
                        ' cleared and prompted for again; a record that fails the check skips this
                        ' block and goes on to the registry write with the file data and the key
                        ' name decrypted at the start.
                        gsRegName = String.Empty
                        gsRegCompany = String.Empty
                        gsSerial = String.Empty
                        sCrypt = "kzLSeeyAgbUgclDdur`CHtiw_]ktBKEQq\SDZaVE`SSeo`MQ[rTOUgCrN?[SowA`][Hyjfe[]"
                        sTemp = Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "k_NlIQcKoGGzbrnWgYPkLlal<v@Ow]M>nBpBH;VQN@wYJN<QnhK^cuLjUdPV=zaEAxi=pVUbq]d["
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        sCrypt = "O[F[FuNqJtWPfN]BEfcE\Lu>vt`TOYXiPUPBiuJmV_v[]"
                        sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                        Dim frmReg2 As New Registration()
                        frmReg2.rtbRegNote.Text = sTemp
                        ' Set Ok to False so we can tell what Ok actually returns.
                        gbOkButtonClick = False
                        frmReg2.ShowDialog()
                        If gbOkButtonClick = True Then
                            ' If user clicks OK
                            If (RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct)) Then
                                ' cd-Store`new`registration`data.`
                                sCrypt = ";zvLt@sWO\weXczLp;pRMWV_M]T["
                                sFileName = Decrypt(sCrypt, "", "", sDelim)
                                sFilePath = gsWinPath + "\" + sFileName
                                ' The re-entered details are stored with the install day taken
                                ' from the file, and this computer's name.
                                sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                                If (Not MakeFile(sFilePath, sRegData)) Then
                                    ' cd%`-Unable`to`create`%1`file!`
                                    ' Cannot`save`new`registration`data.
                                    ' Contact`your`software`vendor.
                                End If
                                sCrypt = "zsyapdAuKjYI<JlHiqnF=PJEqPV?zf_b=Z\NhtGxgTESBco;k;`JwrcBdahZnoOu]PzEi<h]d["
                                sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                sKey = Decrypt(sCrypt, "", "", sDelim)
                                If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                    'MsgBox actual reg error code: RC.
                                    ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                    ' saved`until`this`problem`is`resolved.
                                    ' Your`Windows`registry`may`be`full.
                                End If
                                sCrypt = "S>;QfFigPclJz]aEQF[UJlaWxy?NdUtQfPY_TxXNxdQHYzMTdGqAT?=Wj@QKxMJ;OR?[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "[ZkJ]OZsvlwDlvPlc^qARWrVUPj]RJQGUxRCQigagKDpsSv[]"
                                sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                                MsgWin(sTemp, sTitle, 0, 1)
                                gbRegValid = True
                            Else
                                gbRegValid = False
                                gbTrialPeriod = False
                                sCrypt = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                                sTemp = Decrypt(sCrypt, "", "", sDelim)
                                sCrypt = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                                sTitle = Decrypt(sCrypt, "", "", sDelim)
                                MsgWin(sTemp, sTitle, 0, 1)
                                End
                            End If
                        Else
                            ' If the user clicks CANCEL, terminate the application.
                            gbRegValid = False
                            gbTrialPeriod = False
                            End
                        End If
                    End If
                Else
                    ' Trial period only in beta version.
                    sInstallDay = CStr(JulianDay(Now))
                    ' A fresh trial uses today's day number as both install day and serial; e.g.
                    ' today 2450000 stores "2450000" in both fields, which the trial checks above
                    ' later read as install day and stored day.
                    gsJInstallDay = sInstallDay
                    sCrypt = "s`RhulTMu>=`uPnEYXfcsUPJE<`?gq?]X["
                    ' The record name is a decrypted text that marks the record as a trial, and
                    ' the company is left empty.
                    gsRegName = Decrypt(sCrypt, "", "", sDelim)
                    gsRegCompany = String.Empty
                    gsSerial = sInstallDay
                    sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                    ' The file goes to sFilePath, the same path whose absence led to this branch.
                    If Not MakeFile(sFilePath, sRegData) Then
                        ' cd%`-Unable`to`create`%1`file!`
                        ' Cannot`save`new`registration`data.
                        ' Contact`your`software`vendor.
                    End If
                    ' Change registry key to a developer name rather than
                    ' the product name. In the future, we may create a family of
                    ' products by name that share the same registration file
                    ' and registration information.
                    ' The value will be a set of developernames delimited by
                    ' the '|' character.
                    ' One, will always be the developer name, the second and later
                    ' will be the product names. That way you only need to enter
                    ' for all your products.
                    sCrypt = "dVgqsdwWcOCUYpT@YAFRC`ILK\?ke[e[Va=GfWMlE]wTPvJjDN?VllGLjyxG@_VNaBUlq>x]p["
                    ' The key name is built for this fresh record, and the value name below comes
                    ' from the same ciphertext as every other registry access.
                    sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                    sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                    sKey = Decrypt(sCrypt, "", "", sDelim)
                End If
                ' Every route through this branch that does not end the application reaches this
                ' registry write; if it fails, the trial check is skipped and the flags keep the
                ' values they had at this point.
                If UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                    ' The trial check is skipped when a registration just entered in the dialog
                    ' passed RegValid and set gbRegValid.
                    If Not gbRegValid Then
                        ' Check to see if the trial period is expired.
                        If TrialExpired(gsJInstallDay, gsSerial, giDaysLeft) Then
                            ' cd$`-Thank`you`for`using`this`software`package.``We`at`%1`hope`that`
                            ' you`have`found`it`both`useful`and`valuable.`If`you`wish`to`continue`using`
                            ' this`software,`you`must`register`it`with`%1.`Registration`will`entitle`
                            ' you`to`free`updates`and`access`to`our`product`help`line.
                            gsRegName = String.Empty
                            gsRegCompany = String.Empty
                            gsSerial = String.Empty
                            sCrypt = "Gb@w^?RYwXqrx?oI`wCnwpMzcwh_iI<afOljkZOzytk]iNf\ahypZKm<dg]oVXVAaQM[mzI[]"
                            sTemp = Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "o]YXltkFVTN^aw`XjTgFTq?Pjf?p>rkPKnw?L[>fz\vvfNRnl<HKZzaU^`Z[]"
                            sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "`YwB]RGFFF?R>LXFUhwfDbkx[<JNXJ]jYDGBSosPXnT`E@Eh?jhu]mlAi_D]=["
                            sTemp = sTemp + vbCrLf + Decrypt(sCrypt, "", "", sDelim)
                            ' An expired trial opens the registration prompt; a valid entry
                            ' rewrites the file and the registry, and any other outcome ends the
                            ' application.
                            Dim frmReg2 As New Registration()
                            frmReg2.rtbRegNote.Text = sTemp
                            ' Set Ok to False so we can tell what Ok actually returns.
                            gbOkButtonClick = False
                            frmReg2.ShowDialog()
                            If gbOkButtonClick = True Then
                                ' If user clicks OK
                                If (RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct)) Then
                                    ' cd-Store`new`registration`data.`
                                    sCrypt = "KxIFWI[PsnTPqVbnIcW<PuxuB]w["
                                    sFileName = Decrypt(sCrypt, "", "", sDelim)
                                    sFilePath = gsWinPath + "\" + sFileName
                                    ' The new record keeps gsJInstallDay, so the install day of
                                    ' the trial carries over into the registered record.
                                    sRegData = BuildRegDataStr(gsRegName, gsRegCompany, gsSerial, gsJInstallDay, gsComputerName)
                                    If (Not MakeFile(sFilePath, sRegData)) Then
                                        ' cd%`-Unable`to`create`%1`file!`
                                        ' Cannot`save`new`registration`data.
                                        ' Contact`your`software`vendor.
                                    End If
                                    sCrypt = "p?vDaQ\;F]`F;XVtcZ^gELnStEgPmZyek`Yi<euxrI@BEB<fqxaOfOK>Uw[ac_s;xDb;SsP]m["
                                    sKeyName = Decrypt(sCrypt, "", "", sDelim) + " " + gsVersion
                                    sCrypt = "K_rTOgCHAe=]EBD\pppM^HCmA]@["
                                    sKey = Decrypt(sCrypt, "", "", sDelim)
                                    If Not UpdateKey(Registry.CurrentUser, sKeyName, sKey, sRegData) Then
                                        'MsgBox actual reg error code: RC.
                                        ' cd7%`-Unable`to`#1`Registry`key`for`validation`of`software!`Your`registration`information`will`not`be`
                                        ' saved`until`this`problem`is`resolved.
                                        ' Your`Windows`registry`may`be`full.
                                    End If
                                    sCrypt = "S>;QfFigPclJz]aEQF[UJlaWxy?NdUtQfPY_TxXNxdQHYzMTdGqAT?=Wj@QKxMJ;OR?[]"
                                    sTemp = Decrypt(sCrypt, "", "", sDelim)
                                    sCrypt = "kpwMeEMpmQQ<HxNyjwITTNR`FqRCies^AoHSehuOJIjOw_x[]"
                                    sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                                    MsgWin(sTemp, sTitle, 0, 1)
                                    gbRegValid = True
                                Else
                                    ' An entry that fails RegValid shows a message and then stops
                                    ' the application with End.
                                    gbRegValid = False
                                    sCrypt = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                                    sTemp = Decrypt(sCrypt, "", "", sDelim)
                                    sCrypt = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                                    sTitle = Decrypt(sCrypt, "", "", sDelim)
                                    MsgWin(sTemp, sTitle, 0, 1)
                                    End
                                End If
                            Else
                                ' If the user clicks CANCEL, terminate the application.
                                gbRegValid = False
                                gbTrialPeriod = False
                                End
                            End If
                        Else
                            ' Registration is valid (in trial)...
                            gbRegValid = False
                            ' A trial still running shows the days left from TrialExpired, worded
                            ' with the same plural rule as the other trial message.
                            gbTrialPeriod = True
                            If giDaysLeft > 1 Then
                                sTemp = " " & giDaysLeft.ToString & " days"
                            Else
                                sTemp = " " & giDaysLeft.ToString & " day"
                            End If
                            sCrypt = "KAO^h]ePloMbCZnkCcLxQ>VMEUvAYg]GcwKkpli\azNE=]R["
                            sTemp = sTemp + Decrypt(sCrypt, "", "", sDelim)
                            sCrypt = "kpwMeEMpmQQ<HxNyjwITTNR`FqRCies^AoHSehuOJIjOw_x[]"
                            sTitle = Decrypt(sCrypt, "", "", sDelim) + " " + gsAppVersion
                            MsgWin(sTemp, sTitle, 0, 1)
                        End If
                    End If
                End If
            End If

        Catch exError As Exception
            ' Any exception in the procedure ends it here without a message; flags already set
            ' keep their values, and a failure before any branch leaves both flags False.
            Exit Sub
        End Try

    End Sub
End Module
