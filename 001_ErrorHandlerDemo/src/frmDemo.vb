Public Class frmDemo

    Private Sub frmDemo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '///The bug report path will get an escaped syntax above from the ErrorProcesser.  Just put the syntax here with the <body>
        '///and <subject> tags anywhere you want them in the email body or subject.
        ErrorHandler.ErrorReporter.BugReportPath = "mailto:support@errordemo.example?subject=<subject>&body=<body>"

        '//For Processing Web & Email, this subject will be prepended with the AppName and Version of the calling app
        '///The automatic bug report subject will read:
        '///Demo Application: [ErrorType Information]
        ErrorHandler.ErrorReporter.SubjectPreface = "Demo Application: "

        '//If the message is RTF, IsRTF = True
        ErrorHandler.ErrorReporter.IsRTF = False


        'If ErrorHandler.ErrorReporter.IsRTF = True, you can set the Message property to a Resource string that has an RTF format.
        ErrorHandler.ErrorReporter.Message = "This is a message that can be an RTF reference. If you want to display an RTF reference here just set ErrorHandler.ErrorReporter.Message = My.Resources.[ResourceName]"

        '//These apply to both the email and web frontends
        ErrorHandler.ErrorReporter.WindowHeight = 500
        ErrorHandler.ErrorReporter.WindowWidth = 500


        '//Sends With email instead of the web.  This property will be false by default.
        ErrorHandler.ErrorReporter.SendEmail = True

        '//If you are sending an email, you'll need to add a from and to address
        ErrorHandler.ErrorReporter.ToAddress = New String() {"support@errordemo.example"}

        '//Prepend some information to the email body.  For the web, this gets put at the top of the table
        ErrorHandler.ErrorReporter.BodyPreface = _
            "Please include a detailed description of what you were doing when this error occured:" + Environment.NewLine + Environment.NewLine + Environment.NewLine + "========================================" + Environment.NewLine


        '///Set up our event handling
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf ErrorHandler.ErrorProcesser.UnhandledException
        ' Exceptions thrown inside a form's event handlers are raised on
        ' Application.ThreadException, not on the AppDomain event, so both are hooked. Errors
        ' raised before this form loads are not routed to the library.
        AddHandler Application.ThreadException, AddressOf ErrorHandler.ErrorProcesser.UnhandledException

    End Sub

    Private Sub btnHandled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHandled.Click
        ' "/" on Integers gives a Double, so 8 / 0 yields positive infinity rather than a
        ' DivideByZeroException. The exception actually comes from CInt, which overflows on
        ' infinity.
        Dim a As Integer = 8
        Dim b As Integer = 0

        Try
            'Do some bad math that will cause an exception to be thrown
            a = CInt(a / b)

        Catch ex As Exception
            ' The caught exception never reaches the handlers registered in Load; only its report
            ' text is shown.
            MessageBox.Show(ErrorHandler.ErrorProcesser.BuildExceptionMessage(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Nothing catches the CInt overflow here, so it reaches Application.ThreadException.
    ''' </summary>
    Private Sub btnUnhandled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnhandled.Click
        Dim a As Integer = 8
        Dim b As Integer = 0

        'Do some bad math that will cause an exception to be thrown
        a = CInt(a / b)

    End Sub

End Class
