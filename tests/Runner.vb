Imports System.Diagnostics
Imports System.Reflection

''' <summary>
''' Runs every test, each in a child process of its own with a new folder as HOME and as working
''' folder, so that config.spd, the trial record and the registry start empty. A child passes when
''' it prints PASS and no FAIL; tests that end the program through End print PASS before.
''' </summary>
Module Runner

    <STAThread()> Function Main(ByVal args As String()) As Integer
        If args.Length = 2 AndAlso args(0) = "--case" Then Return RunCase(args(1))

        Dim iPassed, iFailed As Integer
        For Each oTest As MethodInfo In AllTests()
            Dim sDir As String = Path.Combine(Path.GetTempPath(), "spm-test-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sDir)
            Dim psi As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, _
                                            """" & Assembly.GetExecutingAssembly().Location & """ --case " & oTest.Name)
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.WorkingDirectory = sDir
            psi.EnvironmentVariables("HOME") = sDir
            psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
            Using oChild As Process = Process.Start(psi)
                Dim sOut As String = oChild.StandardOutput.ReadToEnd()
                oChild.WaitForExit()
                If sOut.Contains("PASS") AndAlso Not sOut.Contains("FAIL") Then
                    iPassed += 1
                    Console.WriteLine("ok     " & oTest.Name)
                Else
                    iFailed += 1
                    Console.WriteLine("FAILED " & oTest.Name & vbCrLf & sOut)
                End If
            End Using
            Directory.Delete(sDir, True)
        Next
        Console.WriteLine(iPassed & " passed, " & iFailed & " failed")
        Return If(iFailed = 0, 0, 1)
    End Function

    Private Function AllTests() As IEnumerable(Of MethodInfo)
        Return From t In GetType(Runner).Assembly.GetTypes()
               Where t.Name.EndsWith("Tests")
               From m In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
               Where m.GetParameters().Length = 0
               Select m
    End Function

    Private Function RunCase(ByVal sName As String) As Integer
        ' Ends a child that waits for a window that never comes.
        Dim oWatchdog As New Threading.Timer(Sub(o)
                                                 Console.WriteLine("FAIL: timed out; next step: " & Ui.NextStep())
                                                 Environment.Exit(3)
                                             End Sub, Nothing, 90000, Threading.Timeout.Infinite)
        Try
            AllTests().First(Function(m) m.Name = sName).Invoke(Nothing, Nothing)
            Ui.CheckDone()
            Console.WriteLine("PASS")
            Return 0
        Catch ex As Exception
            Console.WriteLine("FAIL: " & If(ex.InnerException, ex).ToString())
            Return 1
        End Try
    End Function

    Friend Sub Check(ByVal bCondition As Boolean, ByVal sWhat As String)
        If Not bCondition Then Throw New Exception("check failed: " & sWhat)
    End Sub

End Module

''' <summary>
''' Answers the program's windows the way a user would. Each queued step runs once, on the first
''' visible form of its type not yet answered, in the order queued; a step that opens a modal
''' window is answered by the steps queued after it while it waits.
''' </summary>
Module Ui

    Private ReadOnly qSteps As New Queue(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly hsAnswered As New HashSet(Of Form)
    Private WithEvents tmrSteps As New Timer With {.Interval = 100, .Enabled = True}

    Friend Sub [When](Of T As Form)(ByVal actStep As Action(Of T))
        qSteps.Enqueue(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) actStep(CType(f, T))))
    End Sub

    Friend Function NextStep() As String
        Return If(qSteps.Count = 0, "none", qSteps.Peek().Key.Name)
    End Function

    Friend Sub CheckDone()
        Check(qSteps.Count = 0, "every window came; still waiting for " & NextStep())
    End Sub

    Private Sub tmrSteps_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrSteps.Tick
        If qSteps.Count = 0 Then Exit Sub
        For Each oForm As Form In Application.OpenForms
            If oForm.GetType() Is qSteps.Peek().Key AndAlso oForm.Visible AndAlso hsAnswered.Add(oForm) Then
                Dim actStep As Action(Of Form) = qSteps.Dequeue().Value
                oForm.BeginInvoke(New MethodInvoker(Sub() RunStep(actStep, oForm)))
                Exit Sub
            End If
        Next
    End Sub

    Private Sub RunStep(ByVal actStep As Action(Of Form), ByVal oForm As Form)
        Try
            actStep(oForm)
        Catch ex As Exception
            Console.WriteLine("FAIL: in " & oForm.GetType().Name & ": " & ex.ToString())
            Environment.Exit(1)
        End Try
    End Sub

    '   Common answers
    Friend Sub AnswerYes(ByVal oMsg As clsMsgWin)
        oMsg.btnMsg1.PerformClick()
    End Sub

    Friend Sub AnswerNo(ByVal oMsg As clsMsgWin)
        oMsg.btnMsg2.PerformClick()
    End Sub

    '   Raises a protected On... event method of a control, as a click or a key press would.
    Friend Sub Raise(ByVal oControl As Control, ByVal sMethod As String, ByVal oArgs As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oControl, {oArgs})
    End Sub

End Module
