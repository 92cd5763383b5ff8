' Stand-in for the Windows fax service (Interop.FxsComEx), which no registry serves and this machine
' does not have: a submitted fax is put in the outbox folder FaxOutbox under the user's local
' application data (~/.local/share/FaxOutbox under Mono), one folder per fax holding a copy of the
' document and Fax.txt with the server, sender, subject, note, cover page and recipients.
' Only the members Utility.vb uses.
Namespace Interop.FxsComEx

    Public Enum FAX_COVERPAGE_TYPE_ENUM
        fcptSERVER = 1
    End Enum

    Public Class FaxServer
        Friend ServerName As String
        Friend Connected As Boolean

        Public Sub Connect(ByVal strServerName As String)
            ServerName = strServerName
            Connected = True
        End Sub

        Public Sub Disconnect()
            Connected = False
        End Sub
    End Class

    Public Class FaxRecipients
        Friend Items As New ArrayList

        Public Sub Add(ByVal strFaxNumber As String, ByVal strName As String)
            Items.Add(strFaxNumber & ControlChars.Tab & strName)
        End Sub
    End Class

    ''' <summary>
    ''' LoadDefaultSender takes the signed-in user as the sender.
    ''' </summary>
    Public Class FaxSender
        Friend Name As String

        Public Sub LoadDefaultSender()
            Name = Environment.UserName
        End Sub
    End Class

    Public Class FaxDocument
        Public Recipients As New FaxRecipients
        Public Sender As New FaxSender
        Public Subject As String
        Public Note As String
        Public CoverPage As String
        Public CoverPageType As FAX_COVERPAGE_TYPE_ENUM
        ''' <summary>
        ''' Path of the document to send.
        ''' </summary>
        Public Body As String

        ''' <summary>
        ''' Puts the fax in the outbox.
        ''' </summary>
        Public Sub ConnectedSubmit(ByVal objFaxServer As FaxServer)
            If Not objFaxServer.Connected Then Throw New InvalidOperationException("The fax server is not connected.")
            If Recipients.Items.Count = 0 Then Throw New InvalidOperationException("The fax has no recipient.")
            Dim strFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), _
                                                      "FaxOutbox" & IO.Path.DirectorySeparatorChar & Now.ToString("yyyyMMddHHmmssfff") & "-" & Guid.NewGuid.ToString("N").Substring(0, 6))
            IO.Directory.CreateDirectory(strFolder)
            IO.File.Copy(Body, IO.Path.Combine(strFolder, IO.Path.GetFileName(Body)))
            Dim objText As New Text.StringBuilder
            objText.AppendLine("Server" & ControlChars.Tab & objFaxServer.ServerName)
            objText.AppendLine("Sender" & ControlChars.Tab & Sender.Name)
            objText.AppendLine("Subject" & ControlChars.Tab & Subject)
            objText.AppendLine("Note" & ControlChars.Tab & Note)
            If CoverPageType = FAX_COVERPAGE_TYPE_ENUM.fcptSERVER Then objText.AppendLine("CoverPage" & ControlChars.Tab & CoverPage)
            objText.AppendLine("Document" & ControlChars.Tab & IO.Path.GetFileName(Body))
            Dim strRecipient As String
            For Each strRecipient In Recipients.Items
                objText.AppendLine("Recipient" & ControlChars.Tab & strRecipient)
            Next
            IO.File.WriteAllText(IO.Path.Combine(strFolder, "Fax.txt"), objText.ToString)
        End Sub
    End Class

End Namespace
