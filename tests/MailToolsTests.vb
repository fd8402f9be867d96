Imports System.Net
Imports System.Net.Sockets

Public Class MailToolsTests

    ''' <summary>
    ''' Binding to port 0 lets the system choose a free port, which is then released, so nothing
    ''' listens there and a send to it fails to connect.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    <Fact>
    Public Sub Send_DeliversEveryPartToTheSmtpServer()
        Dim file As String = Path.GetTempFileName()
        Using sink As New SmtpSink()
            IO.File.WriteAllText(file, "contenu joint")
            ' The server is given as host:port text built from the sink's port, and the copy
            ' address is passed by name.
            Dim mail As New DrariZa.MailTools("from@test.local", "to@test.local", "Sujet", "<b>Corps</b>", "127.0.0.1:" & sink.Port, pFormatHTML:=True, pCopy:="cc@test.local")
            mail.AddBCC("bcc@test.local")
            Assert.True(mail.Attach(file))
            Assert.True(mail.Send(), mail.LastErrorString)
            mail.Release()
            ' The sink is disposed inside the Using, before the checks, so the recorded envelope
            ' and data are read after the session has ended.
            sink.Dispose()

            Assert.Equal("from@test.local", sink.MailFrom)
            Assert.Equal({"to@test.local", "cc@test.local", "bcc@test.local"}, sink.Recipients.OrderBy(Function(a) a.Length).ToArray())
            Assert.Contains("Subject: Sujet", sink.Data)
            Assert.Contains("Cc: cc@test.local", sink.Data, StringComparison.OrdinalIgnoreCase)
            ' The blind copy must be an envelope recipient (checked above) but must not appear
            ' anywhere in the message text.
            Assert.DoesNotContain("bcc@", sink.Data)
            Assert.Contains("text/html", sink.Data)
            Assert.Contains("<b>Corps</b>", sink.Data)
            Assert.Contains("filename=" & Path.GetFileName(file), sink.Data)
            ' The attachment content is expected as base64, so the same text is encoded here to
            ' build the expected fragment.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("contenu joint")), sink.Data)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Send_EmptyRecipientGoesToSender()
        Using sink As New SmtpSink()
            ' An empty recipient string is expected to send the message to the sender alone.
            Dim mail As New DrariZa.MailTools("moi@test.local", "", "S", "B", "127.0.0.1:" & sink.Port)
            Assert.True(mail.Send(), mail.LastErrorString)
            sink.Dispose()
            Assert.Equal({"moi@test.local"}, sink.Recipients.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Errors_AreReportedThroughLastErrorString()
        ' An unparsable sender address makes the constructor throw, instead of recording the error
        ' in LastErrorString.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() New DrariZa.MailTools("pas une adresse", "to@test.local", "S", "B", "127.0.0.1:25"))
        Assert.False(String.IsNullOrEmpty(ex.Message))

        Dim mail As New DrariZa.MailTools("from@test.local", "to@test.local", "S", "B", "127.0.0.1:" & FreePort())
        ' A missing file makes Attach return False, set a message, and set the code -1.
        Assert.False(mail.Attach(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".absent")))
        Assert.False(String.IsNullOrEmpty(mail.LastErrorString))
        Assert.Equal(-1, mail.LastErrorCode)

        ' The message is cleared so the next check proves that Send itself wrote one when the
        ' connection to the closed port failed.
        mail.LastErrorString = Nothing
        Assert.False(mail.Send())
        Assert.False(String.IsNullOrEmpty(mail.LastErrorString))
    End Sub
End Class
