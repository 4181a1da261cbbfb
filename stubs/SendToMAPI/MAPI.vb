' Stand-in for the outside SendToMAPI mail library, which hands a message to the system's
' MAPI mail client. This machine has no mail client, so SendMailPopup writes the message that
' the client would pop up to standard output. Only the members ErrorReporter calls are here.
Namespace SendToMAPI

    Public Class MAPI

        Private ReadOnly _recipientsTo As New List(Of String)
        Private ReadOnly _recipientsCC As New List(Of String)
        Private ReadOnly _recipientsBCC As New List(Of String)
        Private ReadOnly _attachments As New List(Of String)

        Public Sub AddRecipientTo(ByVal email As String)
            _recipientsTo.Add(email)
        End Sub

        Public Sub AddRecipientCC(ByVal email As String)
            _recipientsCC.Add(email)
        End Sub

        Public Sub AddRecipientBCC(ByVal email As String)
            _recipientsBCC.Add(email)
        End Sub

        Public Sub AddAttachment(ByVal strAttachmentFileName As String)
            _attachments.Add(strAttachmentFileName)
        End Sub

        Public Sub SendMailPopup(ByVal strSubject As String, ByVal strBody As String)
            Console.WriteLine("To: " & String.Join("; ", _recipientsTo))
            Console.WriteLine("Cc: " & String.Join("; ", _recipientsCC))
            Console.WriteLine("Bcc: " & String.Join("; ", _recipientsBCC))
            Console.WriteLine("Subject: " & strSubject)
            For Each strAttachment As String In _attachments
                Console.WriteLine("Attachment: " & strAttachment)
            Next
            Console.WriteLine()
            Console.WriteLine(strBody)
        End Sub

    End Class

End Namespace
