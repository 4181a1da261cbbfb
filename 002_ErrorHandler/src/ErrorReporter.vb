Imports SendToMAPI.SendToMAPI


''' <summary>
''' Shared fields configure every instance, so set them before creating the dialog.
''' </summary>
Public Class ErrorReporter

  'Indicates whether or not you'll be sending email.  If false, BugReportPath is used
  Public Shared SendEmail As Boolean = False
  Public Shared Message As String = ""
  Public Shared BugReportPath As String = ""
  Public Shared IsRTF As Boolean = True
  Public Shared AddErrorAsSubject As Boolean = False
  Public Shared SubjectPreface As String = ""
  Public Shared BodyPreface As String = ""
  Public Shared IncludeDumpAttachment As Boolean = False
  Public Shared WindowHeight As Integer = 370
  Public Shared WindowWidth As Integer = 600
  Public Shared ToAddress(), CCAddress(), BCCAddress() As String

  Dim _strAdditionalInfo As String
  Dim _strMiniDumpLocation As String
  Dim _strErrorMessage As String
  Dim _strBugReportPath As String

  Private Sub ErrorReporter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    If IsRTF Then
      ' With IsRTF true, Message must be RTF markup, because the Rtf setter rejects invalid RTF.
      richtextMessage.Rtf = Message
    Else
      richtextMessage.Text = Message
    End If

    lblErrorMessage.Text = _strErrorMessage

    _strBugReportPath = BugReportPath
    If AddErrorAsSubject Then
      ' Runs at load, before any Report Bug click reads the path. Only this dialog's copy gets the
      ' subject; the shared BugReportPath stays as set for later dialogs.
      _strBugReportPath = BugReportPath & "?subject=" & Uri.EscapeDataString(SubjectPreface & _strErrorMessage)
    End If

  End Sub

  Public Sub New(Optional ByVal AdditionalInfo As String = "", Optional ByVal MiniDump As String = "", Optional ByVal ErrorMessage As String = "")

    MyBase.New()

    InitializeComponent()

    _strAdditionalInfo = AdditionalInfo
    _strMiniDumpLocation = MiniDump
    _strErrorMessage = ErrorMessage

    ' Set after InitializeComponent so the shared WindowWidth and WindowHeight replace the
    ' designer size.
    Me.Size = New System.Drawing.Size(WindowWidth, WindowHeight)

  End Sub

  Private Sub btnAdditionalInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdditionalInfo.Click

    'Copy the info to the clipboard; Clipboard.SetText rejects an empty string
    If _strAdditionalInfo = "" Then
      statuslblStatus.Text = "No additional error information to copy."
    Else
      Clipboard.SetText(_strAdditionalInfo)
      statuslblStatus.Text = "Additional error information copied to clipboard."
    End If

  End Sub

  Private Sub btnMiniDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMiniDump.Click

    'Copy the path to clipboard; an empty path means no dump was saved
    If _strMiniDumpLocation = "" Then
      statuslblStatus.Text = "No MiniDump file was saved."
    Else
      Clipboard.SetText(_strMiniDumpLocation)
      statuslblStatus.Text = "Path to MiniDump file copied to clipboard."
    End If

  End Sub

  Private Sub btnBug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBug.Click

    If SendEmail Then

      Dim mapiClient As MAPI = New MAPI()

      Dim strAddress As String

      If IncludeDumpAttachment Then
        mapiClient.AddAttachment(_strMiniDumpLocation)
      End If

      ' Recipient arrays are optional. A Nothing array adds no recipients.
      If Not ToAddress Is Nothing Then
        For Each strAddress In ToAddress
          mapiClient.AddRecipientTo(strAddress)
        Next
      End If

      If Not CCAddress Is Nothing Then
        For Each strAddress In CCAddress
          mapiClient.AddRecipientCC(strAddress)
        Next
      End If

      If Not BCCAddress Is Nothing Then
        For Each strAddress In BCCAddress
          mapiClient.AddRecipientBCC(strAddress)
        Next
      End If

      mapiClient.SendMailPopup(SubjectPreface & _strErrorMessage, BodyPreface & _strAdditionalInfo)
    Else

      'Send the user to our bug tracker
      Dim strPath As String = _strBugReportPath
      ' BugReportPath may contain <subject> and <body> placeholders, which take the escaped texts.
      ' Without them the path is opened unchanged.
      strPath = strPath.Replace("<subject>", Uri.EscapeDataString(SubjectPreface & _strErrorMessage))
      strPath = strPath.Replace("<body>", Uri.EscapeDataString(BodyPreface & _strAdditionalInfo))

      ' Mono on Unix never reaches xdg-open when it shell-executes an address, so it is started by name.
      If Environment.OSVersion.Platform = PlatformID.Unix Then
        Process.Start("xdg-open", """" & strPath & """")
      Else
        Process.Start(strPath)
      End If

      ' The form is TopMost, so minimizing keeps it from covering the page just opened.
      Me.WindowState = FormWindowState.Minimized

    End If
  End Sub

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

    Me.Close()

  End Sub
End Class
