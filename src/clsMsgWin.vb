' A custom message box form whose three image buttons close it with a DialogResult picked by the
' ButtonChoice mode. The caller sets ButtonChoice before showing the form, and each click handler
' maps the clicked button and that mode to a result. Setting DialogResult is what ends a modal
' ShowDialog call. The mouse handlers switch each button's background among images 0, 1 and 2 of
' img50x17, so that list must hold at least three images.
Partial Friend Class clsMsgWin
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        btnMsg1.BackgroundImage = img50x17.Images.Item(1)
        btnMsg2.BackgroundImage = img50x17.Images.Item(1)
        btnMsg3.BackgroundImage = img50x17.Images.Item(1)
    End Sub

    ''' <summary>
    ''' Backing value for ButtonChoice; an Integer starts at 0, which makes button 1 return OK.
    ''' </summary>
    Private mButtonChoice As Integer

    Public Property ButtonChoice() As Integer
        Get
            Return mButtonChoice
        End Get
        Set(ByVal value As Integer)
            mButtonChoice = value
        End Set
    End Property

    ''' <summary>
    ''' Modes 0 and 1 give OK, and modes 3 and 4 give Yes; for any other mode, such as 2, no result
    ''' is set and the form stays open.
    ''' </summary>
    Private Sub btnMsg1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg1.Click
        Select Case ButtonChoice
            Case 0, 1
                DialogResult = System.Windows.Forms.DialogResult.OK
            Case 3, 4
                DialogResult = System.Windows.Forms.DialogResult.Yes
        End Select
    End Sub

    ''' <summary>
    ''' Mode 1 gives Cancel, and modes 3 and 4 give No; in modes 0 and 2 a click leaves the form
    ''' open.
    ''' </summary>
    Private Sub btnMsg2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg2.Click
        Select Case ButtonChoice
            Case 1
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case 3, 4
                DialogResult = System.Windows.Forms.DialogResult.No
        End Select
    End Sub

    ''' <summary>
    ''' Unlike the other two buttons, this one returns Cancel whatever ButtonChoice holds.
    ''' </summary>
    Private Sub btnMsg3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsg3.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Hovering shows index 2 and pressing shows index 0. Releasing goes back to index 2 because
    ''' the pointer is still over the button. The handlers for btnMsg2 and btnMsg3 repeat this
    ''' pattern.
    ''' </summary>
    Private Sub btnMsg1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg1.MouseEnter
        btnMsg1.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub
    Private Sub btnMsg1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg1.MouseLeave
        btnMsg1.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub
    Private Sub btnMsg1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg1.MouseDown
        btnMsg1.BackgroundImage = Me.img50x17.Images.Item(0)
    End Sub

    Private Sub btnMsg1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg1.MouseUp
        btnMsg1.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnMsg2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg2.MouseEnter
        btnMsg2.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnMsg2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg2.MouseLeave
        btnMsg2.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub

    Private Sub btnMsg2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg2.MouseDown
        btnMsg2.BackgroundImage = Me.img50x17.Images.Item(0)
    End Sub

    Private Sub btnMsg2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg2.MouseUp
        btnMsg2.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnMsg3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg3.MouseEnter
        btnMsg3.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub

    Private Sub btnMsg3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMsg3.MouseLeave
        btnMsg3.BackgroundImage = Me.img50x17.Images.Item(1)
    End Sub

    Private Sub btnMsg3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg3.MouseDown
        btnMsg3.BackgroundImage = Me.img50x17.Images.Item(0)
    End Sub

    Private Sub btnMsg3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMsg3.MouseUp
        btnMsg3.BackgroundImage = Me.img50x17.Images.Item(2)
    End Sub
End Class
