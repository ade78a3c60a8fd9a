''' <summary>
''' Shows a password prompt, checks the typed password against GVar.FileHeader and closes the form
''' with DialogResult OK or Cancel. The OK button and the Enter key run the same check. Each try
''' increments the shared GVar.Count, stores the trimmed text in GVar.Pwd, and passes the header
''' through two nested SPMTool.Decrypt calls, first with the password and then with GVar.HomeSite. A
''' failed try shows a red message, and the third failure disables the input. The key and click
''' handlers clear red messages, labHints shows GVar.Hints in green, and the mouse handlers swap the
''' button image among img50x17 images 0 to 2.
''' </summary>
Friend Class clsLogin
    Inherits System.Windows.Forms.Form

#Region "窗体加载与关闭"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Image 1 is the resting look, which MouseLeave restores. MouseEnter and MouseUp use image
        ' 2, and MouseDown uses image 0.
        btnOK.BackgroundImage = Me.img50x17.Images(1)
    End Sub

    ''' <summary>
    ''' 窗体载入事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub clsLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
#End Region

#Region "控件响应事件"
    ''' <summary>
    ''' 判断用户密码是否正确,禁止不能装载的用户
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sHeader As String, sOuterError As String, sInnerError As String

        Try
            ' GVar.Count is shared and is not reset in this form. Starting from 0, the first try
            ' makes it 1 and the third makes it 3; a try made at 3 or more goes straight to
            ' Cancel.
            If GVar.Count < 3 Then

                GVar.Count += 1
                ' Leading and trailing spaces are dropped, so "  abc " and "abc" are checked as
                ' the same password.
                GVar.Pwd = Trim(tbxLoginPassword.Text)

                sOuterError = Nothing
                ' Two stages: the stored header is decrypted with the typed password, and that
                ' result is decrypted with GVar.HomeSite. The fourth argument is an error output;
                ' sInnerError reports the first stage and sOuterError the second.
                sHeader = SPMTool.Decrypt(SPMTool.Decrypt(GVar.FileHeader, "", GVar.Pwd, sInnerError), _
                                             "", GVar.HomeSite, sOuterError)
                If sInnerError = String.Empty AndAlso sHeader = "Simple Password Manager 1.0" Then
                    String.Intern(sHeader)
                    String.Intern(sInnerError)
                    String.Intern(sOuterError)
                End If

                ' Success rests only on both error outputs being blank after trimming. A run with
                ' no errors that yields an empty header still returns OK, but with GVar.Valid
                ' False.
                If Trim(sInnerError) = String.Empty AndAlso Trim(sOuterError) = String.Empty Then

                    If String.Equals(sHeader, String.Empty) Then GVar.Valid = False Else GVar.Valid = True

                    ' On a modal form, setting DialogResult closes it and returns OK to the
                    ' caller. Exit Sub skips the failure display below.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Exit Sub
                End If

                ' Red marks the error state. TextChanged, Click and KeyDown clear labError only
                ' when it is red, so the green hint text from labHints_Click survives typing.
                labError.ForeColor = System.Drawing.Color.Red

                ' The message is decrypted for display. sOuterError is reused here as its error
                ' output.
                labError.Text = SPMTool.Decrypt("[dettpLHRw@dHd@lQbo>\msjv>j>KEQJ[oywwDvMG]I[", "", "", sOuterError)
                ' Count was already incremented above. With Count starting at 0, the first two
                ' failures keep the box usable and the third (Count = 3) takes the Else branch.
                If GVar.Count < 3 Then
                    String.Intern(GVar.Hints)
                    ' The hints link appears only after a failure, and only when the hints are not
                    ' blank.
                    If Not Trim(GVar.Hints) = String.Empty Then
                        labHints.Visible = True
                    End If
                    ' The whole entry is selected so the user can retype it at once.
                    tbxLoginPassword.SelectionStart = 0
                    tbxLoginPassword.SelectionLength = tbxLoginPassword.TextLength
                    tbxLoginPassword.Focus()
                Else

                    ' This branch sets no DialogResult, so the form stays open with its input,
                    ' hints link and OK button disabled.
                    tbxLoginPassword.Enabled = False
                    labHints.Enabled = False
                    btnOK.Enabled = False
                End If
            Else
                ' Reached when a try is made with Count already at 3 or more.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            ' Any exception from decryption or from GVar access also closes the form with Cancel.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try

    End Sub

    ''' <summary>
    ''' 显示密码错误时,一按键就清空错误提示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbxLoginPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                       Handles tbxLoginPassword.TextChanged
        ' Trim makes whitespace-only text count as empty. Green hint text is left in place.
        If Not Trim(labError.Text) = String.Empty Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' 显示密码错误时,输入框获得用户焦点时,清除错误信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbxLoginPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles tbxLoginPassword.Click

        ' Clicking the box empties the password whenever labError holds any text, including green
        ' hint text. The label itself is cleared only when it is red.
        If Not Trim(labError.Text) = String.Empty Then tbxLoginPassword.Text = String.Empty

        If Not Trim(labError.Text) = String.Empty Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' 登录密码输入界面中,实现按回车键的OK效果(等同于点击OK按钮)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbxLoginPassword_KeyPress(ByVal sender As Object, _
                                                       ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                                       Handles tbxLoginPassword.KeyPress

        Dim sHeader As String, sOuterError As String, sInnerError As String

        Try
            ' Keys.Enter is 13, the carriage-return character Enter produces in KeyPress. Other
            ' characters fall through and are typed as usual.
            Select Case Asc(e.KeyChar)
                ' Enter repeats the OK button logic. Keep both handlers identical.
                Case Keys.Enter
                    ' Same steps as btnOK_Click, so GVar.Count rises the same way whichever of the
                    ' two is used.
                    If GVar.Count < 3 Then

                        GVar.Count += 1
                        GVar.Pwd = Trim(tbxLoginPassword.Text)

                        sOuterError = Nothing
                        sHeader = SPMTool.Decrypt(SPMTool.Decrypt(GVar.FileHeader, "", GVar.Pwd, sInnerError), _
                                                     "", GVar.HomeSite, sOuterError)
                        If sInnerError = String.Empty AndAlso sHeader = "Simple Password Manager 1.0" Then
                            String.Intern(sHeader)
                            String.Intern(sInnerError)
                            String.Intern(sOuterError)
                        End If

                        If Trim(sInnerError) = String.Empty AndAlso Trim(sOuterError) = String.Empty Then

                            If String.Equals(sHeader, String.Empty) Then GVar.Valid = False Else GVar.Valid = True

                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Exit Sub
                        End If

                        labError.ForeColor = System.Drawing.Color.Red

                        ' As in btnOK_Click, sOuterError is reused as the error output while the
                        ' message is decrypted.
                        labError.Text = SPMTool.Decrypt("[dettpLHRw@dHd@lQbo>\msjv>j>KEQJ[oywwDvMG]I[", "", "", sOuterError)
                        If GVar.Count < 3 Then
                            String.Intern(GVar.Hints)
                            If Not Trim(GVar.Hints) = String.Empty Then
                                labHints.Visible = True
                            End If
                            tbxLoginPassword.SelectionStart = 0
                            tbxLoginPassword.SelectionLength = tbxLoginPassword.TextLength
                            tbxLoginPassword.Focus()
                        Else

                            ' Disabling the box here means it receives no more keystrokes, so no
                            ' further Enter attempts can be made.
                            tbxLoginPassword.Enabled = False
                            labHints.Enabled = False
                            btnOK.Enabled = False
                        End If
                    Else
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    End If
            End Select
        Catch ex As Exception
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    ''' <summary>
    ''' 按钮美化的程序
    ''' 设置按钮的图片
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseEnter
        btnOK.BackgroundImage = Me.img50x17.Images(2)
    End Sub

    Private Sub btnOK_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.MouseLeave
        btnOK.BackgroundImage = Me.img50x17.Images(1)
    End Sub

    Private Sub btnOK_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseDown
        ' MouseUp switches to image 2 rather than 1 because the pointer is still over the button.
        btnOK.BackgroundImage = Me.img50x17.Images(0)
    End Sub

    Private Sub btnOK_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseUp
        btnOK.BackgroundImage = Me.img50x17.Images(2)
    End Sub

    ''' <summary>
    ''' 显示密码错误时,键盘被按下则清空密码输入框和错误提示框
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbxLoginPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                                       Handles tbxLoginPassword.KeyDown

        ' KeyDown fires before KeyPress and TextChanged. The first key pressed after a red error
        ' therefore empties both the message and the password box.
        If Not Trim(labError.Text) = String.Empty Then
            If labError.ForeColor.Equals(Color.Red) Then
                labError.Text = String.Empty
                tbxLoginPassword.Text = String.Empty
            End If
        End If

    End Sub

    Private Sub labHints_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles labHints.Click
        ' Green keeps this text apart from error messages, so the red-only clearing in the text
        ' box handlers leaves it visible.
        labError.ForeColor = System.Drawing.Color.Green
        labError.Text = GVar.Hints
        tbxLoginPassword.Text = String.Empty      'clear the input-edit inwhich answers alway inputed
        ' After the third failure the box is disabled. The hint is then shown without moving
        ' focus.
        If tbxLoginPassword.Visible AndAlso tbxLoginPassword.Enabled Then tbxLoginPassword.Focus()
    End Sub

#End Region

End Class
