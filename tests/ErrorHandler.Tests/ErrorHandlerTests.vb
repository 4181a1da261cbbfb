''' <summary>
''' One test a job of ../shared/JOBS.md, through the forms as a user clicks them. The shared
''' ErrorReporter fields are reset before each test, and every form left open is disposed after.
''' </summary>
Public Class ErrorHandlerTests
    Implements IDisposable

    ''' <summary>
    ''' Expected reports are built with Environment.NewLine, so the assertions hold for whichever
    ''' line ending the platform uses.
    ''' </summary>
    Private Shared ReadOnly NL As String = Environment.NewLine

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this constructor runs before every test and
    ''' resets the Shared ErrorReporter fields that an earlier test or the demo form may have set.
    ''' WindowWidth and WindowHeight are not reset here.
    ''' </summary>
    Public Sub New()
        ErrorReporter.SendEmail = False
        ErrorReporter.Message = ""
        ErrorReporter.BugReportPath = ""
        ErrorReporter.IsRTF = False
        ErrorReporter.AddErrorAsSubject = False
        ErrorReporter.SubjectPreface = ""
        ErrorReporter.BodyPreface = ""
        ErrorReporter.IncludeDumpAttachment = False
        ErrorReporter.ToAddress = Nothing
        ErrorReporter.CCAddress = Nothing
        ErrorReporter.BCCAddress = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a copy first, because disposing a form removes it from OpenForms and would
        ' change the collection while it is being walked.
        For Each form As Form In Application.OpenForms.OfType(Of Form)().ToArray()
            form.Dispose()
        Next
    End Sub

    Private Shared Function FindControl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' Find with True also searches nested containers, and Single throws if the name matches no
        ' control or more than one, which fails the test.
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Sub ClickButton(ByVal form As Form, ByVal name As String)
        FindControl(Of Button)(form, name).PerformClick()
        ' DoEvents handles the window messages that the click queued before the caller asserts on
        ' the result.
        Application.DoEvents()
    End Sub

    Private Shared Function StatusText(ByVal form As Form) As String
        Return FindControl(Of StatusStrip)(form, "statusBar").Items("statuslblStatus").Text
    End Function

    Private Shared Function OpenReporter() As ErrorReporter
        ' Pumping messages first lets the window that the handler showed be created; Single then
        ' fails unless exactly one reporter is open.
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of ErrorReporter)().Single()
    End Function

    ''' <summary>Handles window events until the condition holds, for ten seconds at most.</summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        ' The condition is checked before each sleep, so a condition that is already true returns
        ' at once. After the deadline the loop ends silently, and the caller's next assertion
        ' reports the failure.
        Do Until condition() OrElse DateTime.Now > deadline
            Thread.Sleep(50)
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>Names the methods hooked to the one event field of the given handler type.</summary>
    Private Shared Function HookedMethods(ByVal owner As Type, ByVal target As Object, ByVal handlerType As Type) As String()
        ' Both static and instance non-public fields are searched, so the same helper works for
        ' the static Application event and the instance AppDomain event; Single fails if the type
        ' has zero or several fields of that delegate type.
        Dim field As FieldInfo = owner.GetFields(BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.NonPublic).
            Single(Function(f) f.FieldType Is handlerType)
        Dim handler As [Delegate] = CType(field.GetValue(target), [Delegate])
        ' Each entry reads DeclaringType.MethodName, the form compared against
        ' "ErrorProcesser.UnhandledException".
        Return handler.GetInvocationList().Select(Function(d) d.Method.DeclaringType.Name & "." & d.Method.Name).ToArray()
    End Function

    <Fact>
    Public Sub DemoLoadConfiguresReporterAndHooksBothEvents()
        ' The demo form is disposed before the checks, which shows that the settings live on in
        ' the Shared fields after the form is gone.
        Using demo As New ErrorHandlerDemo.frmDemo()
            demo.Show()
            Assert.Equal("Error Handling Demo", demo.Text)
        End Using

        Assert.True(ErrorReporter.SendEmail)
        Assert.False(ErrorReporter.IsRTF)
        Assert.Equal({"support@errordemo.example"}, ErrorReporter.ToAddress)
        Assert.Equal("mailto:support@errordemo.example?subject=<subject>&body=<body>", ErrorReporter.BugReportPath)
        Assert.Equal("Demo Application: ", ErrorReporter.SubjectPreface)
        Assert.Equal(New Size(500, 500), New Size(ErrorReporter.WindowWidth, ErrorReporter.WindowHeight))
        Assert.Contains("ErrorProcesser.UnhandledException",
                        HookedMethods(GetType(AppDomain), AppDomain.CurrentDomain, GetType(UnhandledExceptionEventHandler)))
        ' ThreadException is a static event, so the field is read with Nothing as the target.
        Assert.Contains("ErrorProcesser.UnhandledException",
                        HookedMethods(GetType(Application), Nothing, GetType(ThreadExceptionEventHandler)))
    End Sub

    <Fact>
    Public Sub HandledOverflowReportListsTheExceptionAndItsData()
        Dim a As Integer = 8
        Dim b As Integer = 0
        Dim report As String = Nothing
        Try
            ' The / operator divides as Double, so 8 / 0 gives positive infinity, and CInt of
            ' infinity throws OverflowException.
            a = CInt(a / b)
        Catch ex As Exception
            ex.Data("first") = "one"
            ex.Data("second") = Nothing
            report = ErrorProcesser.BuildExceptionMessage(ex)
        End Try

        Assert.StartsWith("Type: System.OverflowException" & NL & NL & "Exception Type: System.OverflowException" & NL & NL &
                          "Exception Message: Arithmetic operation resulted in an overflow." & NL & NL, report)
        ' Data entries are numbered by position, and the Nothing value prints as an empty text
        ' after its label.
        Assert.Contains(NL & NL & "Exception Data 0: one" & NL & "Exception Data 1: " & NL & NL & "Data: ", report)
    End Sub

    <Fact>
    Public Sub ThreadExceptionWithoutSenderOpensReporterThatCopiesTheReport()
        ' With IsRTF set, Message is loaded as RTF, so the rich text box shows only the plain
        ' text, "Something went wrong.".
        ErrorReporter.IsRTF = True
        ErrorReporter.Message = "{\rtf1\ansi Something went wrong.}"
        ErrorReporter.WindowWidth = 450
        ErrorReporter.WindowHeight = 420
        Dim ex As New OverflowException("Arithmetic operation resulted in an overflow.")

        ' The sender is Nothing, as it is for a ThreadException raised by Application.
        ErrorProcesser.UnhandledException(Nothing, New ThreadExceptionEventArgs(ex))

        Dim reporter As ErrorReporter = OpenReporter()
        Assert.Equal(ex.Message, FindControl(Of Label)(reporter, "lblErrorMessage").Text)
        Assert.Equal("Something went wrong.", FindControl(Of RichTextBox)(reporter, "richtextMessage").Text.Trim())
        Assert.Equal(New Size(450, 420), reporter.Size)

        ClickButton(reporter, "btnAdditionalInfo")
        Dim report As String = Clipboard.GetText()
        ' The copied report opens with two blank lines, then the product version, then the list of
        ' open forms, before the exception details.
        Assert.StartsWith(NL & NL & Application.ProductVersion & NL & NL & "Open Forms: ", report)
        Assert.Contains("Exception Type: System.OverflowException" & NL & NL & "Exception Message: " & ex.Message, report)
        Assert.Equal("Additional error information copied to clipboard.", StatusText(reporter))
    End Sub

    <Fact>
    Public Sub AppDomainExceptionKeepsReporterOpenAndCopiesTheMiniDumpPath()
        ErrorReporter.Message = "Plain message"
        Dim dumpPath As String = Nothing
        Dim status As String = Nothing

        ' The runtime raises the event on the failing thread, which has no message loop, and ends
        ' the process once the handlers return.
        Dim worker As New Thread(Sub() ErrorProcesser.UnhandledException(AppDomain.CurrentDomain, New UnhandledExceptionEventArgs(New InvalidOperationException("Lost"), True)))
        ' The handler runs on its own thread, so the test thread stays free to find the window and
        ' drive it.
        worker.Start()
        WaitFor(Function() Application.OpenForms.OfType(Of ErrorReporter)().Any())
        Dim reporter As ErrorReporter = Application.OpenForms.OfType(Of ErrorReporter)().Single()
        ' A one-second Join that times out proves the handler is still blocked while the window is
        ' open.
        Assert.False(worker.Join(1000), "The handler returned while the error window was open.")

        ' Invoke runs the block on the thread that owns the reporter's window handle, so the
        ' controls are read and Close is called from that thread.
        reporter.Invoke(Sub()
                            Assert.Equal("Plain message", FindControl(Of RichTextBox)(reporter, "richtextMessage").Text)
                            ClickButton(reporter, "btnMiniDump")
                            dumpPath = Clipboard.GetText()
                            status = StatusText(reporter)
                            reporter.Close()
                        End Sub)
        Assert.True(worker.Join(10000), "The handler did not return when the error window closed.")
        Assert.EndsWith(".mdmp", dumpPath)
        ' A valid minidump file begins with the ASCII signature MDMP in its first four bytes.
        Assert.Equal("MDMP", Text.Encoding.ASCII.GetString(File.ReadAllBytes(dumpPath), 0, 4))
        Assert.Equal("Path to MiniDump file copied to clipboard.", status)

        ' With no report and no dump (the dump failed), the copy buttons say so in the status bar.
        Using emptyReporter As New ErrorReporter()
            ' The parameterless constructor leaves both the report and the dump path empty.
            emptyReporter.Show()
            ClickButton(emptyReporter, "btnAdditionalInfo")
            Assert.Equal("No additional error information to copy.", StatusText(emptyReporter))
            ClickButton(emptyReporter, "btnMiniDump")
            Assert.Equal("No MiniDump file was saved.", StatusText(emptyReporter))
        End Using
    End Sub

    <Fact>
    Public Sub ReportBugByMailHandsMapiRecipientsDumpSubjectAndBody()
        ErrorReporter.SendEmail = True
        ErrorReporter.IncludeDumpAttachment = True
        ErrorReporter.ToAddress = {"to@example.test"}
        ErrorReporter.CCAddress = {"cc@example.test"}
        ErrorReporter.BCCAddress = {"bcc@example.test"}
        ErrorReporter.SubjectPreface = "App: "
        ErrorReporter.BodyPreface = "Steps: "
        Dim output As New StringWriter()
        Dim standardOutput As TextWriter = Console.Out
        ' Standard output is redirected so that the text SendMailPopup writes can be compared, and
        ' Finally restores it even if the click throws.
        Console.SetOut(output)
        Try
            ' The arguments are, in order, the report, the dump path and the error message. The
            ' assertion below shows them becoming the body after BodyPreface, the attachment, and
            ' the subject after SubjectPreface.
            Using reporter As New ErrorReporter("the report", "/tmp/crash.mdmp", "It broke")
                reporter.Show()
                ClickButton(reporter, "btnBug")
            End Using
        Finally
            Console.SetOut(standardOutput)
        End Try

        Assert.Equal("To: to@example.test" & NL & "Cc: cc@example.test" & NL & "Bcc: bcc@example.test" & NL &
                     "Subject: App: It broke" & NL & "Attachment: /tmp/crash.mdmp" & NL & NL & "Steps: the report" & NL,
                     output.ToString())
    End Sub

    <Fact>
    Public Sub ReportBugAtAddressOpensTheFilledAddressAndMinimizes()
        Dim tempFolder As String = Environment.GetEnvironmentVariable("TMPDIR")
        ' The opened address is expected in xdg-open.txt in the temp folder, with /tmp used when
        ' TMPDIR is unset or empty. The file is deleted first so that an old copy cannot satisfy
        ' the wait.
        Dim opened As String = Path.Combine(If(String.IsNullOrEmpty(tempFolder), "/tmp", tempFolder), "xdg-open.txt")
        File.Delete(opened)
        ErrorReporter.BugReportPath = "https://bugs.example/new?title=<subject>&text=<body>"
        ErrorReporter.SubjectPreface = "App: "
        ErrorReporter.BodyPreface = "Steps: "

        ' The ampersand and hash in the message test the percent-encoding.
        Using reporter As New ErrorReporter("the report", "", "It broke & #2")
            reporter.Show()
            ClickButton(reporter, "btnBug")
            ' The window manager minimizes the window a moment after it is asked to.
            WaitFor(Function() reporter.WindowState = FormWindowState.Minimized)
            Assert.Equal(FormWindowState.Minimized, reporter.WindowState)
        End Using
        ' Waiting for the closing newline keeps the test from reading a file that is only partly
        ' written.
        WaitFor(Function() File.Exists(opened) AndAlso File.ReadAllText(opened).EndsWith(NL))
        ' Percent-encoding "App: It broke & #2" turns the colon into %3A, each space into %20, the
        ' ampersand into %26 and the hash into %23.
        Assert.Equal("https://bugs.example/new?title=App%3A%20It%20broke%20%26%20%232&text=Steps%3A%20the%20report" & NL, File.ReadAllText(opened))

        ' With AddErrorAsSubject each window appends its own subject to BugReportPath when it loads.
        ErrorReporter.AddErrorAsSubject = True
        ' This address has no placeholders, so only a subject query is added and the body is left
        ' out.
        ErrorReporter.BugReportPath = "https://bugs.example/new"
        For Each errorMessage As String In {"First", "Second"}
            File.Delete(opened)
            Using reporter As New ErrorReporter("the report", "", errorMessage)
                reporter.Show()
                ClickButton(reporter, "btnBug")
            End Using
            WaitFor(Function() File.Exists(opened) AndAlso File.ReadAllText(opened).EndsWith(NL))
            ' The second pass checks that the first window's subject does not carry over into the
            ' next address.
            Assert.Equal("https://bugs.example/new?subject=App%3A%20" & errorMessage & NL, File.ReadAllText(opened))
        Next
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheReporter()
        ' This form is not in a Using block, so the assertions below show that closing a window
        ' shown without a modal loop also disposes it.
        Dim reporter As New ErrorReporter("the report", "", "It broke")
        reporter.Show()

        ClickButton(reporter, "btnClose")

        Assert.True(reporter.IsDisposed)
        Assert.DoesNotContain(reporter, Application.OpenForms.OfType(Of ErrorReporter)())
    End Sub

End Class
