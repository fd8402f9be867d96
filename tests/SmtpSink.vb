Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks

''' <summary>
''' Serveur SMTP minimal sur 127.0.0.1 pour les tests : garde l'enveloppe et les données d'un message.
''' (netDumbster 3.1.1 ferme la connexion sous Mono dès qu'un message a plusieurs parties.)
''' </summary>
Public Class SmtpSink
    Implements IDisposable
    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port, and the Port property reads it back after
    ''' Start.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly worker As Task
    Public Property MailFrom As String
    Public ReadOnly Property Recipients As New List(Of String)
    Public Property Data As String

    Public Sub New()
        listener.Start()
        ' Serve runs on a pool thread and calls AcceptTcpClient once, so each sink serves a single
        ' SMTP session.
        worker = Task.Run(AddressOf Serve)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        Using client = listener.AcceptTcpClient(), stream = client.GetStream(),
              reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
            writer.WriteLine("220 sink")
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                If verb = "MAIL" Then MailFrom = line.Substring(line.IndexOf("<") + 1).TrimEnd(">"c)
                If verb = "RCPT" Then Recipients.Add(line.Substring(line.IndexOf("<") + 1).TrimEnd(">"c))
                If verb = "QUIT" Then writer.WriteLine("221 bye") : Exit Do
                If verb = "DATA" Then
                    writer.WriteLine("354 go")
                    Dim sb As New Text.StringBuilder
                    Do
                        line = reader.ReadLine()
                        ' A lone "." or a closed stream ends the data, and the terminator is not
                        ' stored.
                        If line Is Nothing OrElse line = "." Then Exit Do
                        sb.AppendLine(line)
                    Loop
                    Data = sb.ToString()
                End If
                ' Every other command, and the end of DATA, is answered with 250.
                writer.WriteLine("250 ok")
            Loop
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        ' Stopping the listener ends an accept that is still blocked, and the wait lasts at most
        ' five seconds.
        worker.Wait(5000)
    End Sub
End Class
