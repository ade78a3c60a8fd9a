' Runs a registration dialog where the user types a name, an optional company and a serial split
' over four six-character boxes. The key boxes' KeyPress handlers insert typed letters and digits,
' upper-cased and passed through TextOnly, and cap each box at six characters. Every TextChanged
' handler enables OK only when the name is non-empty and all four boxes hold exactly six
' characters, and the key boxes also move focus onward once they fill. Enter in the name or
' company box jumps to the next field. On OK the inputs are cleaned and written into the shared
' globals gsRegName, gsRegCompany and gsSerial and checked with RegValid. The dialog then either
' closes with OK, or the earlier global values are put back and an error message is shown.
Option Explicit On

Public Class Registration

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Handles OK: validates the boxes, cleans the name and company, stores the new values in the
    ''' globals and asks RegValid to accept them.
    ''' </summary>
    Private Sub btnRegOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegOK.Click
        Dim bResult As Boolean
        Dim iChar, iLastChar, i, iLenName As Integer
        Dim sError, sErrTitle, sMessage, sDecryptRef As String
        Dim sName, sCompany, sRegSerial, sTempSerial As String
        Dim sKey1, sKey2, sKey3, sKey4 As String
        Dim sTempName, sTempCompany As String
        Dim sb As System.Text.StringBuilder

        ' These copies of the globals are the values restored on failure and the baseline used to
        ' tell whether anything changed.
        sName = gsRegName
        sCompany = gsRegCompany
        sRegSerial = gsSerial

        sTempName = Trim(tbxRegName.Text)
        sKey1 = Trim(tbxRegKey1.Text)
        sKey2 = Trim(tbxRegKey2.Text)
        sKey3 = Trim(tbxRegKey3.Text)
        sKey4 = Trim(tbxRegKey4.Text)

        bResult = False
        Try

            String.Intern(sName)
            String.Intern(sCompany)
            String.Intern(sRegSerial)

            String.Intern(gsRegName)
            String.Intern(gsRegCompany)
            String.Intern(gsSerial)

            ' check for empty fields
            If String.Equals(sTempName, String.Empty) = True OrElse String.Equals(sKey1, String.Empty) = True OrElse _
                    String.Equals(sKey2, String.Empty) = True OrElse String.Equals(sKey3, String.Empty) = True _
                    OrElse String.Equals(sKey4, String.Empty) = True Then bResult = True

            ' check for length
            If sTempName.Length < 3 OrElse sKey1.Length < 6 OrElse sKey2.Length < 6 OrElse _
                    sKey3.Length < 6 OrElse sKey4.Length < 6 Then bResult = True

            ' Both checks above only ever set bResult to True, so a name under three characters or
            ' any key under six lands in the final Else branch with the error message. The OK
            ' button can already be enabled with a one- or two-character name, so this is where
            ' such a name is rejected.
            If bResult = False Then
                '*** build registration serial from boxes
                sTempSerial = sKey1 & sKey2 & sKey3 & sKey4

                '############################################################################################################################################################
                '* Registration name
                ' * store name
                gsRegName = String.Empty
                ' build name (allow only ASCII chars 32-126 and remove double spaces
                sb = New System.Text.StringBuilder
                ' iLastChar starts at 0 so the first character is never treated as a repeated
                ' space.
                iLastChar = 0
                iLenName = sTempName.Length
                ' A character is kept only if its Asc code is 32 to 126, and a space is dropped
                ' when the raw character just before it was also a space. Example: Ann, three
                ' spaces, Lee becomes Ann Lee.
                For iChar = 0 To iLenName - 1
                    i = Asc(sTempName.Substring(iChar, 1))
                    If i >= 32 AndAlso i < 127 Then
                        If i = 32 AndAlso iLastChar = 32 Then
                            ' do not add: no double spaces
                        Else
                            sb.Append(Chr(i))
                        End If
                    End If
                    ' iLastChar records the raw previous character even when that character was
                    ' dropped, so a space, a tab and a space keep both spaces, because the tab
                    ' sits between them.
                    iLastChar = i
                Next
                ' gsRegName now holds the cleaned name, which is what RegValid receives and what
                ' is compared with the saved name.
                gsRegName = sb.ToString
                '############################################################################################################################################################
                '* Registration company
                sTempCompany = Trim(tbxRegCompany.Text)
                String.Intern(sTempCompany)
                ' * store company
                gsRegCompany = String.Empty
                ' The company is optional: when its box is empty the loop is skipped and
                ' gsRegCompany becomes an empty string; otherwise it is cleaned with the same
                ' rules as the name.
                sb = New System.Text.StringBuilder
                If String.Equals(sTempCompany, String.Empty) = False Then
                    iLastChar = 0
                    iLenName = sTempCompany.Length
                    For iChar = 0 To iLenName - 1
                        i = Asc(sTempCompany.Substring(iChar, 1))
                        If i >= 32 AndAlso i < 127 Then
                            If i = 32 AndAlso iLastChar = 32 Then
                                ' do not add: no double spaces
                            Else
                                sb.Append(Chr(i))
                            End If
                        End If
                        iLastChar = i
                    Next
                End If
                gsRegCompany = sb.ToString
                ' The serial is the four boxes joined in order, so ABC123, DEF456, GHI789 and
                ' JKL012 give ABC123DEF456GHI789JKL012. gbOkButtonClick marks that new values were
                ' stored.
                gsSerial = Trim(sTempSerial)
                gbOkButtonClick = True
            End If

            If bResult = False AndAlso gbOkButtonClick = True Then
                ' RegValid is consulted only when at least one of the trimmed name, company or
                ' serial differs from the value saved at entry. If all three match, nothing
                ' further happens and the dialog stays open with no message.
                If String.Equals(Trim(gsRegName), Trim(sName)) = False OrElse _
                        String.Equals(Trim(gsRegCompany), Trim(sCompany)) = False OrElse _
                        String.Equals(Trim(gsSerial), Trim(sRegSerial)) = False Then
                    ' On success the new globals stay in place, and setting DialogResult to OK
                    ' closes the modal dialog; Exit Sub leaves before any restore.
                    If RegValid(gsRegName, gsRegCompany, gsSerial, gsProduct) = True Then
                        gbOkButtonClick = True
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Exit Sub
                    Else
                        ' On failure the saved values are put back, so the globals are as they
                        ' were before OK was pressed, and both flags are cleared before the
                        ' message appears.
                        gsRegName = sName
                        gsRegCompany = sCompany
                        gsSerial = sRegSerial
                        gbOkButtonClick = False
                        gbRegValid = False
                        ' The title and message are stored encoded and turned into display text by
                        ' Decrypt before MsgWin shows them; both error branches use the same pair.
                        sError = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                        sErrTitle = Decrypt(sError, "", "", sDecryptRef)
                        sError = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                        sMessage = Decrypt(sError, "", "", sDecryptRef)
                        MsgWin(sErrTitle, sMessage, 0, 4)
                    End If
                End If
            Else
                ' Reached when a field was empty or too short. The globals were not changed on
                ' this path, so the restore leaves them as they were, while the flags are still
                ' cleared and the same message is shown.
                gsRegName = sName
                gsRegCompany = sCompany
                gsSerial = sRegSerial
                gbOkButtonClick = False
                gbRegValid = False
                sError = "WBa\]hPUOsbsc_iIep>BxBCxAfBu;nI]>m;a^sXdxueb`Ma[]"
                sErrTitle = Decrypt(sError, "", "", sDecryptRef)
                sError = "d@ImI?ji\c<lKemoiRQ>e@Lr_bfdt;?]y["
                sMessage = Decrypt(sError, "", "", sDecryptRef)
                MsgWin(sErrTitle, sMessage, 0, 4)
            End If

        Catch tE As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the dialog when it is shown modally; the globals are left
    ''' untouched.
    ''' </summary>
    Private Sub btnRegCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' OK is enabled only when the trimmed name is non-empty and each trimmed key box holds exactly
    ''' six characters. A box holding seven characters therefore keeps OK disabled.
    ''' </summary>
    Private Sub tbxRegKey1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey1.TextChanged
        Dim sVKey1, sVKey2, sVKey3, sVKey4, sTempName As String

        sTempName = Trim(tbxRegName.Text)
        sVKey1 = Trim(tbxRegKey1.Text)
        sVKey2 = Trim(tbxRegKey2.Text)
        sVKey3 = Trim(tbxRegKey3.Text)
        sVKey4 = Trim(tbxRegKey4.Text)

        If String.Equals(sTempName, String.Empty) = False AndAlso sVKey1.Length = 6 AndAlso _
                sVKey2.Length = 6 AndAlso sVKey3.Length = 6 AndAlso sVKey4.Length = 6 Then
            btnRegOK.Enabled = True
        Else
            btnRegOK.Enabled = False
        End If

        ' Once the first box reaches six characters, focus jumps to the second box with its
        ' existing text selected, so further typing replaces it. The KeyPress handlers set Text,
        ' so this runs after every accepted key.
        If sVKey1.Length = 6 AndAlso tbxRegKey2.Enabled = True AndAlso tbxRegKey2.Visible = True Then
            tbxRegKey2.SelectionStart = 0
            tbxRegKey2.SelectionLength = tbxRegKey2.TextLength
            tbxRegKey2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same OK rule as tbxRegKey1_TextChanged; a full second box moves focus to the third.
    ''' </summary>
    Private Sub tbxRegKey2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey2.TextChanged
        Dim sVKey1, sVKey2, sVKey3, sVKey4, sTempName As String

        sTempName = Trim(tbxRegName.Text)
        sVKey1 = Trim(tbxRegKey1.Text)
        sVKey2 = Trim(tbxRegKey2.Text)
        sVKey3 = Trim(tbxRegKey3.Text)
        sVKey4 = Trim(tbxRegKey4.Text)

        If String.Equals(sTempName, String.Empty) = False AndAlso sVKey1.Length = 6 AndAlso _
                sVKey2.Length = 6 AndAlso sVKey3.Length = 6 AndAlso sVKey4.Length = 6 Then
            btnRegOK.Enabled = True
        Else
            btnRegOK.Enabled = False
        End If

        If sVKey2.Length = 6 AndAlso tbxRegKey3.Enabled = True AndAlso tbxRegKey3.Visible = True Then
            tbxRegKey3.SelectionStart = 0
            tbxRegKey3.SelectionLength = tbxRegKey3.TextLength
            tbxRegKey3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same OK rule; a full third box moves focus to the fourth.
    ''' </summary>
    Private Sub tbxRegKey3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey3.TextChanged
        Dim sVKey1, sVKey2, sVKey3, sVKey4, sTempName As String

        sTempName = Trim(tbxRegName.Text)
        sVKey1 = Trim(tbxRegKey1.Text)
        sVKey2 = Trim(tbxRegKey2.Text)
        sVKey3 = Trim(tbxRegKey3.Text)
        sVKey4 = Trim(tbxRegKey4.Text)

        If String.Equals(sTempName, String.Empty) = False AndAlso sVKey1.Length = 6 AndAlso _
                sVKey2.Length = 6 AndAlso sVKey3.Length = 6 AndAlso sVKey4.Length = 6 Then
            btnRegOK.Enabled = True
        Else
            btnRegOK.Enabled = False
        End If

        If sVKey3.Length = 6 AndAlso tbxRegKey4.Enabled = True AndAlso tbxRegKey4.Visible = True Then
            tbxRegKey4.SelectionStart = 0
            tbxRegKey4.SelectionLength = tbxRegKey4.TextLength
            tbxRegKey4.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After the last box fills, OK is enabled and focused. The name-field branch runs only if the
    ''' OK button is hidden, since Enabled was just set True, and it places the caret at the end of
    ''' the name with nothing selected.
    ''' </summary>
    Private Sub tbxRegKey4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegKey4.TextChanged
        Dim sVKey1, sVKey2, sVKey3, sVKey4, sTempName As String

        sTempName = Trim(tbxRegName.Text)
        sVKey1 = Trim(tbxRegKey1.Text)
        sVKey2 = Trim(tbxRegKey2.Text)
        sVKey3 = Trim(tbxRegKey3.Text)
        sVKey4 = Trim(tbxRegKey4.Text)

        If String.Equals(sTempName, String.Empty) = False AndAlso sVKey1.Length = 6 AndAlso _
                sVKey2.Length = 6 AndAlso sVKey3.Length = 6 AndAlso sVKey4.Length = 6 Then
            btnRegOK.Enabled = True
            If btnRegOK.Visible = True AndAlso btnRegOK.Enabled = True Then
                btnRegOK.Focus()   ' set focus to OK button
            ElseIf tbxRegName.Visible = True AndAlso tbxRegName.Enabled = True Then
                tbxRegName.SelectionLength = 0
                tbxRegName.SelectionStart = tbxRegName.TextLength
                tbxRegName.Focus() ' set focus to registration name field
            End If
        Else
            btnRegOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asc of a carriage return is 13, the value of Keys.Enter, so Enter is swallowed and focus
    ''' moves to the company box with all its text selected. The selection is set even when that box
    ''' cannot take focus.
    ''' </summary>
    Private Sub tbxRegName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegName.KeyPress
        Try
            Dim i As Integer = Asc(e.KeyChar)
            If i = Keys.Enter Then
                e.Handled = True ' ignore entry of <cr> "finished"
                With tbxRegCompany
                    .SelectionStart = 0
                    .SelectionLength = .TextLength
                    If .Enabled = True AndAlso .Visible = True Then .Focus() ' set focus to next field
                End With
                Exit Sub
            End If
        Catch tE As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps the OK button in step when the name changes; unlike the key boxes, it does not move
    ''' focus.
    ''' </summary>
    Private Sub tbxRegName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegName.TextChanged
        Dim sVKey1, sVKey2, sVKey3, sVKey4, sTempName As String

        sTempName = Trim(tbxRegName.Text)
        sVKey1 = Trim(tbxRegKey1.Text)
        sVKey2 = Trim(tbxRegKey2.Text)
        sVKey3 = Trim(tbxRegKey3.Text)
        sVKey4 = Trim(tbxRegKey4.Text)

        If String.Equals(sTempName, String.Empty) = False AndAlso sVKey1.Length = 6 AndAlso _
                sVKey2.Length = 6 AndAlso sVKey3.Length = 6 AndAlso sVKey4.Length = 6 Then
            btnRegOK.Enabled = True
        Else
            btnRegOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enter in the company box is swallowed and moves focus to the first key box, selecting its
    ''' text.
    ''' </summary>
    Private Sub tbxRegCompany_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegCompany.KeyPress
        Try
            Dim i As Integer = Asc(e.KeyChar)
            If i = Keys.Enter Then
                e.Handled = True ' ignore entry of <cr> "finished"
                With tbxRegKey1
                    .SelectionStart = 0
                    .SelectionLength = .TextLength
                    If .Enabled = True AndAlso .Visible = True Then .Focus() ' set focus to next field
                End With
                Exit Sub
            End If
        Catch tE As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marking every non-control key as handled stops the text box inserting it itself. Letters and
    ''' digits are then inserted by this code, other printable characters are discarded, and control
    ''' keys such as Backspace stay unhandled so the text box still processes them.
    ''' </summary>
    Private Sub tbxRegKey1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey1.KeyPress
        Dim iCurrentTextEnd, iCurrentTextStart As Integer
        Dim sEnteredChar, sTextBefore, sTextAfter, sTextResult As String

        Try
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If

            ' only allow letters, digits and control characters
            If Char.IsLetterOrDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
                ' For a control key the rebuild below still runs with whatever TextOnly returns
                ' for it, and the text box then applies the key to the rebuilt text.
                With tbxRegKey1
                    iCurrentTextStart = .SelectionStart
                    iCurrentTextEnd = iCurrentTextStart + .SelectionLength

                    ' The trimmed result of TextOnly is what gets inserted, so its length,
                    ' possibly zero, decides how far the caret moves.
                    sEnteredChar = Trim(TextOnly(Char.ToUpper(e.KeyChar)))  ' better support for lowercase characters

                    ' The new text is the part before the selection, the entry, then the part
                    ' after, so a selection is replaced. Example: with AB12, caret at 2 and
                    ' nothing selected, entering X gives before AB and after 12, so ABX12 with the
                    ' caret at 3.
                    If iCurrentTextStart > 0 Then sTextBefore = .Text.Substring(0, iCurrentTextStart) Else sTextBefore = String.Empty
                    If iCurrentTextEnd < .Text.Length Then _
                            sTextAfter = .Text.Substring(iCurrentTextEnd, .Text.Length - iCurrentTextEnd) Else sTextAfter = String.Empty

                    sTextResult = sTextBefore & sEnteredChar & sTextAfter
                    ' An entry that would push the box past six characters is dropped, so a full
                    ' box accepts a one-character entry only when some text is selected. Setting
                    ' Text fires TextChanged, which may move focus to the next box.
                    If sTextResult.Length <= 6 Then
                        .Text = sTextResult
                        .SelectionLength = 0
                        .SelectionStart = iCurrentTextStart + sEnteredChar.Length
                    End If

                End With
            End If
        Catch tE As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filtering, upper-casing and six-character cap as tbxRegKey1_KeyPress, applied to the
    ''' second box.
    ''' </summary>
    Private Sub tbxRegKey2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey2.KeyPress
        Dim iCurrentTextEnd, iCurrentTextStart As Integer
        Dim sEnteredChar, sTextBefore, sTextAfter, sTextResult As String

        Try
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If

            ' only allow letters, digits and control characters
            If Char.IsLetterOrDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
                With tbxRegKey2
                    iCurrentTextStart = .SelectionStart
                    iCurrentTextEnd = iCurrentTextStart + .SelectionLength

                    sEnteredChar = Trim(TextOnly(Char.ToUpper(e.KeyChar)))  ' better support for lowercase characters

                    If iCurrentTextStart > 0 Then sTextBefore = .Text.Substring(0, iCurrentTextStart) Else sTextBefore = String.Empty
                    If iCurrentTextEnd < .Text.Length Then _
                            sTextAfter = .Text.Substring(iCurrentTextEnd, .Text.Length - iCurrentTextEnd) Else sTextAfter = String.Empty

                    sTextResult = sTextBefore & sEnteredChar & sTextAfter
                    If sTextResult.Length <= 6 Then
                        .Text = sTextResult
                        .SelectionLength = 0
                        .SelectionStart = iCurrentTextStart + sEnteredChar.Length
                    End If

                End With
            End If
        Catch tE As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filtering, upper-casing and six-character cap as tbxRegKey1_KeyPress, applied to the
    ''' third box.
    ''' </summary>
    Private Sub tbxRegKey3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey3.KeyPress
        Dim iCurrentTextEnd, iCurrentTextStart As Integer
        Dim sEnteredChar, sTextBefore, sTextAfter, sTextResult As String

        Try
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If

            ' only allow letters, digits and control characters
            If Char.IsLetterOrDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
                With tbxRegKey3
                    iCurrentTextStart = .SelectionStart
                    iCurrentTextEnd = iCurrentTextStart + .SelectionLength

                    sEnteredChar = Trim(TextOnly(Char.ToUpper(e.KeyChar)))

                    If iCurrentTextStart > 0 Then sTextBefore = .Text.Substring(0, iCurrentTextStart) Else sTextBefore = String.Empty
                    If iCurrentTextEnd < .Text.Length Then _
                            sTextAfter = .Text.Substring(iCurrentTextEnd, .Text.Length - iCurrentTextEnd) Else sTextAfter = String.Empty

                    sTextResult = sTextBefore & sEnteredChar & sTextAfter
                    If sTextResult.Length <= 6 Then
                        .Text = sTextResult
                        .SelectionLength = 0
                        .SelectionStart = iCurrentTextStart + sEnteredChar.Length
                    End If

                End With
            End If
        Catch tE As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same filtering, upper-casing and six-character cap, applied to the fourth box. Filling it
    ''' lets tbxRegKey4_TextChanged enable and focus OK.
    ''' </summary>
    Private Sub tbxRegKey4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxRegKey4.KeyPress
        Dim iCurrentTextEnd, iCurrentTextStart As Integer
        Dim sEnteredChar, sTextBefore, sTextAfter, sTextResult As String

        Try
            If Char.IsControl(e.KeyChar) = False Then
                e.Handled = True
            End If

            ' only allow letters, digits and control characters
            If Char.IsLetterOrDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
                With tbxRegKey4
                    iCurrentTextStart = .SelectionStart
                    iCurrentTextEnd = iCurrentTextStart + .SelectionLength

                    sEnteredChar = Trim(TextOnly(Char.ToUpper(e.KeyChar)))

                    If iCurrentTextStart > 0 Then sTextBefore = .Text.Substring(0, iCurrentTextStart) Else sTextBefore = String.Empty
                    If iCurrentTextEnd < .Text.Length Then _
                            sTextAfter = .Text.Substring(iCurrentTextEnd, .Text.Length - iCurrentTextEnd) Else sTextAfter = String.Empty

                    sTextResult = sTextBefore & sEnteredChar & sTextAfter
                    If sTextResult.Length <= 6 Then
                        .Text = sTextResult
                        .SelectionLength = 0
                        .SelectionStart = iCurrentTextStart + sEnteredChar.Length
                    End If

                End With
            End If
        Catch tE As Exception

        End Try
    End Sub

End Class
