Partial Module modMain

    ''' <summary>
    ''' Hands on to SPMTool.Decrypt, for the callers that name it through modMain.
    ''' </summary>
    Friend Function Decrypt(ByVal sText As String, ByVal sSalt As String, ByVal sKey As String, ByRef sError As String) As String
        Return SPMTool.Decrypt(sText, sSalt, sKey, sError)
    End Function

    ''' <summary>
    ''' Shows sMessage in the message window and returns the DialogResult as Integer (OK 1, Cancel
    ''' 2, Yes 6, No 7). iButtons: 0 OK, 1 OK and Cancel, 3 Yes, No and Cancel, 4 Yes and No.
    ''' iPosition 1 centres the window on the screen, any other value over the active window.
    ''' </summary>
    Friend Function MsgWin(ByVal sMessage As String, ByVal sTitle As String, ByVal iButtons As Integer, ByVal iPosition As Integer) As Integer
        Dim oMsgWin As New clsMsgWin
        Dim iResult As Integer

        With oMsgWin
            .Text = sTitle
            .rtbMessage.Text = sMessage
            .ButtonChoice = iButtons
            Select Case iButtons
                Case 0
                    .btnMsg1.Text = "OK"
                Case 1
                    .btnMsg1.Text = "OK"
                    .btnMsg2.Text = "Cancel"
                    .btnMsg2.Visible = True
                Case 3
                    .btnMsg2.Visible = True
                    .btnMsg3.Visible = True
                Case 4
                    .btnMsg2.Visible = True
            End Select
            If iPosition = 1 Then
                .StartPosition = FormStartPosition.CenterScreen
            Else
                .StartPosition = FormStartPosition.CenterParent
            End If
            iResult = CInt(.ShowDialog(Form.ActiveForm))
            .Dispose()
        End With
        Return iResult
    End Function

    ''' <summary>
    ''' The Julian day number of the date, so 1900-01-01 gives 2415021.
    ''' </summary>
    Friend Function JulianDay(ByVal dDate As Date) As Integer
        Return (dDate.Date - New Date(1900, 1, 1)).Days + 2415021
    End Function

End Module
