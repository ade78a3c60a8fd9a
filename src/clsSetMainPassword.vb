' A dialog that asks for a password twice and accepts it only when both entries match exactly.
' Clicking OK, or pressing Enter in the hints box, runs the same check: a match sets DialogResult
' to OK, and an empty match first asks for confirmation through modMain.MsgWin. A mismatch writes
' a red message into labError. The text-box handlers treat red labError text as the sign of a
' pending error and clear it, and sometimes the fields, once the user edits or clicks. The buttons
' swap between three images from img50x17 as the mouse moves over them and presses them.
Option Strict On

Friend Class clsSetMainPassword

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.btnOK.BackgroundImage = Me.img50x17.Images.Item(1)
        Me.btnCancel.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub

    ''' <summary>
    ''' Validates the two entries and sets DialogResult, which closes the dialog when it is shown
    ''' modally. When the entries differ, the form stays open with an error shown.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        String.Intern(Me.tbxLoginPassword.Text)
        String.Intern(Me.tbxConfirm.Text)

        Dim strTmpMsg As String
        Dim strTmpResult As String
        Dim strError As String

        Try
            ' String.Equals compares ordinally and is case-sensitive, so "abc" against "ABC" takes
            ' the mismatch branch.
            If String.Equals(Me.tbxLoginPassword.Text, Me.tbxConfirm.Text) Then
                If String.Equals(Me.tbxLoginPassword.Text, String.Empty) Then
                    ' Builds a four-line prompt. Each decoded piece except the last is followed by
                    ' a newline.
                    strTmpMsg = "gmTN_>AOP=@O<P\qlCRGLk?@_`emRRhtnoo@u\>vepw>JFsYgH@PlI]VttQlLRF[]"
                    strTmpResult = modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                    strTmpMsg = "W<mo]`CsCesXG];E?EnEr_?unPlRvJplkNR?[ak@Q?aaYT=BolbGH>kZk>NNl?nsPlc[]"
                    strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                    strTmpMsg = "kqCUkJwbxHXxwKkv_oJUn?csOmPikNo?t`yuqHi=fb<cD?WmX>[vPiF`U]p["
                    strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                    strTmpMsg = "kdqMk<cliJE;NKjI;OLWYM`zr>=IzNwk>SQAVOVdZGKpfBOo_]e["
                    strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError)
                    ' An OK answer accepts the empty password and closes the dialog. Any other
                    ' answer keeps the dialog open and puts the caret back in the first field.
                    If modMain.MsgWin(strTmpResult, "Set Login Password", 1, 4) = DialogResult.OK Then
                        Me.DialogResult = DialogResult.OK
                        Exit Sub
                    Else
                        Me.tbxLoginPassword.Focus()
                        Exit Sub
                    End If
                End If
                ' Reached only when both entries match and are not empty.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                strTmpMsg = "wgSPmBNPON?IoUfP]PoEfT^ntwWUxkwCszfUItu<fShac\]CvVsAgb\]mZcGluF[]"
                ' The red colour is what the other handlers test before clearing labError, so only
                ' this validation message is removed by later edits.
                Me.labError.ForeColor = Color.Red
                Me.labError.Text = modMain.Decrypt(strTmpMsg, "", "", strError)
                ' Selecting the whole confirmation text lets the next typed character replace it.
                Me.tbxConfirm.SelectionStart = 0
                Me.tbxConfirm.SelectionLength = Me.tbxConfirm.TextLength
                Me.tbxConfirm.Focus()
            End If
        Catch objEx As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult to Cancel closes the dialog without any validation.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub tbxLoginPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxLoginPassword.TextChanged
        ' Trim makes a whitespace-only label count as empty. The label is cleared only when it
        ' holds red error text, so a message in another colour survives typing.
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the handler above for the confirmation field.
    ''' </summary>
    Private Sub tbxConfirm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxConfirm.TextChanged
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty

            End If
        End If
    End Sub

    ''' <summary>
    ''' The first test does not check the colour, so any non-blank label text clears both entries on
    ''' click. The second test then removes the text only if it is red, which means a message in
    ''' another colour stays visible.
    ''' </summary>
    Private Sub tbxLoginPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxLoginPassword.Click
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            Me.tbxLoginPassword.Text = String.Empty
            Me.tbxConfirm.Text = String.Empty
        End If

        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only the confirmation entry and leaves the first password as typed.
    ''' </summary>
    Private Sub tbxConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxConfirm.Click
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            Me.tbxConfirm.Text = String.Empty
        End If

        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to the confirmation field only when that field can take focus.
    ''' </summary>
    Private Sub tbxLoginPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxLoginPassword.KeyPress
        Dim intKeyChar As Integer
        ' Asc gives the character code, and Enter arrives as a carriage return whose code equals
        ' Keys.Enter (13).
        intKeyChar = Asc(e.KeyChar)

        If intKeyChar = Keys.Enter Then
            ' When the confirmation box is hidden or disabled, Enter does nothing here.
            If Me.tbxConfirm.Enabled = True AndAlso Me.tbxConfirm.Visible = True Then
                Me.tbxConfirm.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub tbxConfirm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxConfirm.KeyPress
        Dim intKeyChar As Integer
        intKeyChar = Asc(e.KeyChar)

        If intKeyChar = Keys.Enter Then
            ' Enter in the confirmation box moves on to the hints box, where a further Enter
            ' submits.
            If Me.tbxHints.Enabled = True AndAlso Me.tbxHints.Visible = True Then
                Me.tbxHints.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        ' Hover image. MouseUp also returns to this image because the pointer is still over the
        ' button.
        Me.btnOK.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        Me.btnOK.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        ' Pressed image, shown until MouseUp or MouseLeave.
        Me.btnOK.BackgroundImage = Me.img50x17.Images.Item(0)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        Me.btnOK.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
        ' The Cancel button uses the same three-image scheme as OK.
        Me.btnCancel.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
        Me.btnCancel.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub

    Private Sub btnCancel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseDown
        Me.btnCancel.BackgroundImage = Me.img50x17.Images.Item(0)
    End Sub

    Private Sub btnCancel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseUp
        Me.btnCancel.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    ''' <summary>
    ''' KeyDown fires before the key's character is inserted. After a mismatch, the first key wipes
    ''' the message and the old text, and the typed character then starts a fresh entry.
    ''' </summary>
    Private Sub tbxLoginPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxLoginPassword.KeyDown
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty
                Me.tbxLoginPassword.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as above for the confirmation box, leaving the first password untouched.
    ''' </summary>
    Private Sub tbxConfirm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxConfirm.KeyDown
        If String.Equals(Trim(Me.labError.Text), String.Empty) = False Then
            If Me.labError.ForeColor.Equals(Drawing.Color.Red) = True Then
                Me.labError.Text = String.Empty
                Me.tbxConfirm.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter here runs the same checks and outcomes as btnOK_Click, and other keys pass through
    ''' unchanged. Hints text takes no part in the comparison.
    ''' </summary>
    Private Sub tbxHints_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxHints.KeyPress

        Dim strError As String
        Dim strTmpResult As String
        Dim strTmpMsg As String

        Try
            Dim intKeyChar As Integer
            intKeyChar = Asc(e.KeyChar)

            If intKeyChar = Keys.Enter Then
                ' Both entries must match before the empty check. For example, "" and "" reach the
                ' confirmation prompt, while "" and "x" report a mismatch.
                If Me.tbxLoginPassword.Text = Me.tbxConfirm.Text Then
                    String.Intern(Me.tbxLoginPassword.Text)
                    If String.Equals(Me.tbxLoginPassword.Text, String.Empty) Then
                        strTmpMsg = "gmTN_>AOP=@O<P\qlCRGLk?@_`emRRhtnoo@u\>vepw>JFsYgH@PlI]VttQlLRF[]"
                        strTmpResult = modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                        strTmpMsg = "W<mo]`CsCesXG];E?EnEr_?unPlRvJplkNR?[ak@Q?aaYT=BolbGH>kZk>NNl?nsPlc[]"
                        strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                        strTmpMsg = "kqCUkJwbxHXxwKkv_oJUn?csOmPikNo?t`yuqHi=fb<cD?WmX>[vPiF`U]p["
                        strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError) & ControlChars.NewLine
                        strTmpMsg = "kdqMk<cliJE;NKjI;OLWYM`zr>=IzNwk>SQAVOVdZGKpfBOo_]e["
                        strTmpResult = strTmpResult & modMain.Decrypt(strTmpMsg, "", "", strError)
                        If modMain.MsgWin(strTmpResult, "Set Login Password", 1, 4) = DialogResult.OK Then
                            Me.DialogResult = DialogResult.OK
                            Exit Sub
                        Else
                            Me.tbxLoginPassword.Focus()
                            Exit Sub
                        End If
                    End If
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    ' The explicit exit leaves the dialog open with the confirmation text selected
                    ' for retyping.
                    strTmpMsg = "wgSPmBNPON?IoUfP]PoEfT^ntwWUxkwCszfUItu<fShac\]CvVsAgb\]mZcGluF[]"
                    Me.labError.ForeColor = Color.Red
                    Me.labError.Text = modMain.Decrypt(strTmpMsg, "", "", strError)
                    Me.tbxConfirm.SelectionStart = 0
                    Me.tbxConfirm.SelectionLength = Me.tbxConfirm.TextLength
                    Me.tbxConfirm.Focus()
                    Exit Sub
                End If
            End If
        Catch objEx As Exception
        End Try
    End Sub

    Private Sub tbxHints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxHints.TextChanged

    End Sub
End Class
