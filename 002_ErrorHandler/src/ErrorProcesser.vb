' Collects diagnostics when an exception escapes application code and shows them to the user in an
' ErrorReporter window. Each UnhandledException handler (one for AppDomain events, one for Windows
' Forms thread events) builds a text report. The report holds the sender, the names of the open
' forms and the output of the matching BuildExceptionMessage overload. The handler then writes a
' minidump of the running process with SaveMiniDump and passes the report, the dump path and the
' exception message to ShowErrorForm. Every member is Shared and nothing is kept between calls, so
' each report is built from scratch.
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class ErrorProcesser

#Region "SaveMiniDump"

    ''' <summary>
    ''' Win32 entry point in dbghelp.dll; the handles go in as raw IntPtr and the Boolean result is
    ''' True when the dump was written. SaveMiniDump passes IntPtr.Zero for the last three pointers,
    ''' so no exception record, user streams or callback reach the dump.
    ''' </summary>
    Private Declare Function MiniDumpWriteDump Lib "dbghelp.dll" _
      (ByVal hProcess As IntPtr, _
       ByVal ProcessId As Integer, _
       ByVal hFile As IntPtr, _
       ByVal DumpType As MINIDUMP_TYPE, _
       ByVal ExceptionParam As IntPtr, _
       ByVal UserStreamParam As IntPtr, _
       ByVal CallbackParam As IntPtr) As Boolean


    ''' <summary>
    ''' Values are handed unchanged to MiniDumpWriteDump as its DumpType argument; SaveMiniDump
    ''' passes MiniDumpWithDataSegs.
    ''' </summary>
    Private Enum MINIDUMP_TYPE
        MiniDumpNormal = 0
        MiniDumpWithDataSegs = 1
        MiniDumpWithFullMemory = 2
        MiniDumpWithHandleData = 4
        MiniDumpFilterMemory = 8
        MiniDumpScanMemory = 10
        MiniDumpWithUnloadedModules = 20
        MiniDumpWithIndirectlyReferencedMemory = 40
        MiniDumpFilterModulePaths = 80
        MiniDumpWithProcessThreadData = 100
        MiniDumpWithPrivateReadWriteMemory = 200
        MiniDumpWithoutOptionalData = 400
        MiniDumpWithFullMemoryInfo = 800
        MiniDumpWithThreadInfo = 1000
        MiniDumpWithCodeSegs = 2000
    End Enum

    ''' <summary>
    ''' Returns the full path of the written .mdmp file, or an empty string when MiniDumpWriteDump
    ''' reports failure; callers pass either result straight to the form. Nothing is caught here, so
    ''' file errors propagate to the handler that called it.
    ''' </summary>
    Private Shared Function SaveMiniDump() As String

        ' grab a handle to the current process
        Using currentProcess As Process = Process.GetCurrentProcess()
            ' Declared outside the inner Using so the result is still readable after the file
            ' stream is closed.
            Dim minidumpWasSaved As Boolean

            ' generate path to write the minidump file to; GetTempFileName reserves the name with an
            ' empty .tmp file, which is deleted as only the .mdmp is kept
            Dim strTempFile As String = System.IO.Path.GetTempFileName()
            ' ChangeExtension keeps the folder and base name, so a reserved name such as
            ' tmpA1B2.tmp becomes tmpA1B2.mdmp in the same temp folder.
            Dim strMiniDumpFile As String = System.IO.Path.ChangeExtension(strTempFile, ".mdmp")
            System.IO.File.Delete(strTempFile)

            ' wrap the minidump file in using statement 
            'to ensure that it gets disposed of correctly
            Using fileStream As IO.FileStream = New IO.FileStream(strMiniDumpFile, IO.FileMode.Create)

                ' write the minidump file
                minidumpWasSaved = MiniDumpWriteDump(currentProcess.Handle, currentProcess.Id, fileStream.SafeFileHandle.DangerousGetHandle, MINIDUMP_TYPE.MiniDumpWithDataSegs, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
            End Using

            If minidumpWasSaved Then
                Return strMiniDumpFile
            End If
            Return ""
        End Using

    End Function

#End Region

#Region "Unhandled Exceptions Subs"

    ''' <summary>
    ''' Signature matches AppDomain.UnhandledException. The report is the sender text and a blank
    ''' line, then "Open Forms: " with each form name on its own line, a blank line, and the
    ''' event-args dump. The thrown object is cast to Exception for the short message, so this
    ''' expects ExceptionObject to be an Exception.
    ''' </summary>
    Public Shared Sub UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        'Catches all remaining unhandled exceptions in the current AppDomain.
        Dim strErrorMessage As String = ""
        strErrorMessage &= sender.ToString & Environment.NewLine & Environment.NewLine

        ' The first form name sits on the label's line, e.g. "Open Forms: MainForm" then
        ' "SettingsForm" below it; with no forms open the label is followed directly by the blank
        ' line.
        strErrorMessage &= "Open Forms: "
        ' With no open forms the upper bound is -1, so the loop body never runs.
        For i As Integer = 0 To Application.OpenForms.Count() - 1
            strErrorMessage &= Application.OpenForms(i).Name & Environment.NewLine
        Next
        strErrorMessage &= Environment.NewLine


        strErrorMessage &= BuildExceptionMessage(e)
        ' The dump is written while still inside the handler, before any window is shown.
        Dim strMiniDumpLocation As String = SaveMiniDump()

        ' Modal, so the window stays usable: the runtime ends the process once the handlers return.
        ShowErrorForm(strErrorMessage, strMiniDumpLocation, CType(e.ExceptionObject, Exception).Message, True)

    End Sub

    ''' <summary>
    ''' Signature matches Application.ThreadException. Unlike the AppDomain handler, this one adds
    ''' Application.ProductVersion after the sender and shows the form non-modally, so it returns
    ''' while the report window stays open.
    ''' </summary>
    Public Shared Sub UnhandledException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)

        'Catches all unhandled exceptions (in Thread Mode). Windows Forms throw several commonly ignorable exceptions on shutdown even in normal operation. Therefore, it is not recommended that you allow your application to continue execution after calling this method; instead terminate the application.
        Dim strErrorMessage As String = ""
        ' Mono raises Application.ThreadException with sender Nothing, which gives an empty line here.
        strErrorMessage &= Convert.ToString(sender) & Environment.NewLine & Environment.NewLine
        strErrorMessage &= Application.ProductVersion & Environment.NewLine & Environment.NewLine

        strErrorMessage &= "Open Forms: "
        For i As Integer = 0 To Application.OpenForms.Count() - 1
            strErrorMessage &= Application.OpenForms(i).Name & Environment.NewLine
        Next
        strErrorMessage &= Environment.NewLine

        strErrorMessage &= BuildExceptionMessage(e)
        Dim strMiniDumpLocation As String = SaveMiniDump()

        ' blnModal is left at its default of False, so Show is used.
        ShowErrorForm(strErrorMessage, strMiniDumpLocation, e.Exception.Message)

    End Sub

    ''' <summary>
    ''' Show is non-modal and returns at once, so the handler finishes while the form is still open.
    ''' ShowDialog, when blnModal is set, returns only once the form is closed.
    ''' </summary>
    Private Shared Sub ShowErrorForm(ByVal strAdditionalInfo As String, ByVal strMiniDumpLocation As String, ByVal strErrorMessage As String, Optional ByVal blnModal As Boolean = False)
        ' strMiniDumpLocation may be an empty string when the dump could not be written.
        Dim form As New ErrorReporter(strAdditionalInfo, strMiniDumpLocation, strErrorMessage)
        If blnModal Then form.ShowDialog() Else form.Show()
    End Sub

#End Region

#Region "Build Exception Message Subs"

    ''' <summary>
    ''' Every section is a label, its value and two line breaks. GetType here is the event-args
    ''' type, so exception details reach the report only through ExceptionObject.ToString().
    ''' IsTerminating records whether the runtime will end the process after the handlers return.
    ''' </summary>
    Public Shared Function BuildExceptionMessage(ByVal ex As System.UnhandledExceptionEventArgs) As String

        Dim strMessage As String = ""

        If ex.GetType() IsNot Nothing Then
            strMessage &= "Type: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If Not ex.ExceptionObject Is Nothing Then
            strMessage &= "ExceptionObject: " & ex.ExceptionObject.ToString() & Environment.NewLine & Environment.NewLine
        End If

        strMessage &= "IsTerminating: " & ex.IsTerminating.ToString() & Environment.NewLine & Environment.NewLine
        strMessage &= "HashCode: " & ex.GetHashCode().ToString() & Environment.NewLine & Environment.NewLine

        If ex.ToString() IsNot Nothing Then
            strMessage &= "To String: " & ex.ToString() & Environment.NewLine & Environment.NewLine
        End If

        Return strMessage

    End Function

    ''' <summary>
    ''' Follows the same section order as the Exception overload, reading everything through
    ''' ex.Exception, so reports from both line up. The HashCode, ToString and GetType lines
    ''' describe the event-args object rather than the exception, and ex.Exception must not be
    ''' Nothing.
    ''' </summary>
    Public Shared Function BuildExceptionMessage(ByVal ex As System.Threading.ThreadExceptionEventArgs) As String

        Dim strMessage As String = ""

        If ex.GetType() IsNot Nothing Then
            strMessage &= "Type: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If Not ex.Exception.GetType() Is Nothing Then
            strMessage &= "Exception Type: " & ex.Exception.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.Exception.Message IsNot Nothing Then
            strMessage &= "Exception Message: " & ex.Exception.Message & Environment.NewLine & Environment.NewLine
        End If

        If ex.Exception.TargetSite IsNot Nothing Then
            strMessage &= "Exception TargetSite: " & ex.Exception.TargetSite.ToString() & Environment.NewLine & Environment.NewLine
        End If

        ' Keys are copied into an ArrayList so they can be indexed by position. For example, Data
        ' {"Id": 5, "User": Nothing} gives "Exception Data 0: 5" and "Exception Data 1: ", because
        ' Convert.ToString(Nothing) returns an empty string; the key names themselves are not
        ' written.
        Dim dataKeys As New ArrayList(ex.Exception.Data.Keys)
        For i As Integer = 0 To ex.Exception.Data.Count() - 1
            strMessage &= "Exception Data " & i & ": " & Convert.ToString(ex.Exception.Data(dataKeys(i))) & Environment.NewLine
        Next
        ' A single blank line closes the list only when there was at least one entry.
        If ex.Exception.Data.Count <> 0 Then strMessage &= Environment.NewLine

        If ex.Exception.Data IsNot Nothing Then
            strMessage &= "Data: " & ex.Exception.Data.ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.Exception.Source IsNot Nothing Then
            strMessage &= "Exception Source: " & ex.Exception.Source & Environment.NewLine & Environment.NewLine
        End If

        If ex.Exception.InnerException IsNot Nothing Then
            strMessage &= "Exception InnerException: " & ex.Exception.InnerException.ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.Exception.StackTrace IsNot Nothing Then
            strMessage &= "Exception StackTrace: " & ex.Exception.StackTrace & Environment.NewLine & Environment.NewLine
        End If

        ' GetBaseException returns the innermost exception, or the exception itself when there is
        ' no inner one, so this section always appears.
        If ex.Exception.GetBaseException() IsNot Nothing Then
            strMessage &= "Exception BaseException: " & ex.Exception.GetBaseException().ToString() & Environment.NewLine & Environment.NewLine
        End If

        strMessage &= "Exception HashCode: " & ex.GetHashCode().ToString() & Environment.NewLine & Environment.NewLine

        If ex.ToString() IsNot Nothing Then
            strMessage &= "Exception ToString: " & ex.ToString() & Environment.NewLine & Environment.NewLine
        End If

        strMessage &= "GetHashCode: " & ex.GetHashCode().ToString() & Environment.NewLine & Environment.NewLine

        If ex.GetType() IsNot Nothing Then
            strMessage &= "GetType: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.ToString() IsNot Nothing Then
            strMessage &= "To String: " & ex.ToString() & Environment.NewLine & Environment.NewLine
        End If

        Return strMessage

    End Function

    ''' <summary>
    ''' Formats a plain Exception with the same section order as the thread overload, without the
    ''' event-args wrapper; here every line, including the hash code and ToString ones, comes from
    ''' the exception itself.
    ''' </summary>
    Public Shared Function BuildExceptionMessage(ByVal ex As System.Exception) As String

        Dim strMessage As String = ""


        If ex.GetType() IsNot Nothing Then
            strMessage &= "Type: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If Not ex.GetType() Is Nothing Then
            strMessage &= "Exception Type: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.Message IsNot Nothing Then
            strMessage &= "Exception Message: " & ex.Message & Environment.NewLine & Environment.NewLine
        End If

        If ex.TargetSite IsNot Nothing Then
            strMessage &= "Exception TargetSite: " & ex.TargetSite.ToString() & Environment.NewLine & Environment.NewLine
        End If

        ' Same position-indexed walk over Data as in the thread overload, writing values only, one
        ' per line.
        Dim dataKeys As New ArrayList(ex.Data.Keys)
        For i As Integer = 0 To ex.Data.Count() - 1
            strMessage &= "Exception Data " & i & ": " & Convert.ToString(ex.Data(dataKeys(i))) & Environment.NewLine
        Next
        If ex.Data.Count <> 0 Then strMessage &= Environment.NewLine

        If ex.Data IsNot Nothing Then
            strMessage &= "Data: " & ex.Data.ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.Source IsNot Nothing Then
            strMessage &= "Exception Source: " & ex.Source & Environment.NewLine & Environment.NewLine
        End If

        If ex.InnerException IsNot Nothing Then
            strMessage &= "Exception InnerException: " & ex.InnerException.ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.StackTrace IsNot Nothing Then
            strMessage &= "Exception StackTrace: " & ex.StackTrace & Environment.NewLine & Environment.NewLine
        End If

        ' As above, this yields ex itself when InnerException is Nothing, so the section is always
        ' written.
        If ex.GetBaseException() IsNot Nothing Then
            strMessage &= "Exception BaseException: " & ex.GetBaseException().ToString() & Environment.NewLine & Environment.NewLine
        End If

        strMessage &= "Exception HashCode: " & ex.GetHashCode().ToString() & Environment.NewLine & Environment.NewLine

        If ex.ToString() IsNot Nothing Then
            strMessage &= "Exception ToString: " & ex.ToString() & Environment.NewLine & Environment.NewLine
        End If

        strMessage &= "GetHashCode: " & ex.GetHashCode().ToString() & Environment.NewLine & Environment.NewLine

        If ex.GetType() IsNot Nothing Then
            strMessage &= "GetType: " & ex.GetType().ToString() & Environment.NewLine & Environment.NewLine
        End If

        If ex.ToString() IsNot Nothing Then
            strMessage &= "To String: " & ex.ToString() & Environment.NewLine & Environment.NewLine
        End If

        Return strMessage

    End Function

#End Region

End Class
