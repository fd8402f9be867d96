Imports System.Net.Mail
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.x509Certificates

''' <summary>
''' Builds one message and its SMTP client. The constructor throws on bad input, while Attach and
''' Send report failures through the LastError fields and return False.
''' </summary>
Public Class MailTools
    Private message As MailMessage
    Private server As SmtpClient

    ''' <summary>
    ''' Message d'erreur de la dernière erreur levée
    ''' </summary>
    Public LastErrorString As String
    ''' <summary>
    ''' Code erreur du dernier problème signalé
    ''' </summary>
    Public LastErrorCode As Integer
    ''' <summary>
    ''' Source erreur du dernier problème signalé
    ''' </summary>
    Public LastErrorSource As String

    ''' <summary>
    ''' Routine de création du mail
    ''' </summary>
    ''' <param name="pFrom">Expéditeur de l'e-mail</param>
    ''' <param name="pTo">Destinataire</param>
    ''' <param name="pSubject">Sujet e-mail</param>
    ''' <param name="pBody">Corps de l'e-mail</param>
    ''' <param name="pServerSMTP">Serveur STMP (ajouter port avec 127.0.0.1:587)</param>
    ''' <param name="pLoginSMTP">Compte SMTP pour authentification SMTP</param>
    ''' <param name="pPassSMTP">Passe SMTP pour authentification SMTP</param>
    ''' <param name="pFormatHTML">Type du corps du message : True pour HTML , False pour Texte</param>
    ''' <param name="pCopy">Copie à</param>
    ''' <param name="pUseSSL">True pour utilisation SSL</param>
    Public Sub New(ByVal pFrom As String, ByVal pTo As String, ByVal pSubject As String, ByVal pBody As String, ByVal pServerSMTP As String, Optional ByVal pLoginSMTP As String = "", Optional ByVal pPassSMTP As String = "", Optional ByVal pFormatHTML As Boolean = False, Optional ByVal pCopy As String = Nothing, Optional ByVal pUseSSL As Boolean = False)
        Try
            ' In VB a Nothing string compares equal to "", so an empty or missing recipient sends
            ' the mail to the sender.
            message = New MailMessage(pFrom, IIf(pTo = "", pFrom, pTo), pSubject, pBody)
            If pCopy IsNot Nothing AndAlso pCopy.Trim <> "" Then
                message.CC.Add(pCopy)
            End If
            message.IsBodyHtml = pFormatHTML

            If pServerSMTP.Contains(":") Then
                server = New SmtpClient(pServerSMTP.Substring(0, pServerSMTP.IndexOf(":")), CInt(pServerSMTP.Substring(pServerSMTP.IndexOf(":") + 1)))
            Else
                server = New SmtpClient(pServerSMTP)
            End If
            If pUseSSL Then
                server.EnableSsl = pUseSSL
                ' ServicePointManager is process-wide, so this callback covers every SSL
                ' connection in the application, not only this client. It accepts a certificate
                ' only when there are no policy errors.
                ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf myCertificateValidation)
            End If

            If pLoginSMTP <> "" Then
                server.Credentials = New NetworkCredential(pLoginSMTP, pPassSMTP)
            Else
                server.Credentials = New NetworkCredential()
            End If
        Catch ex As Exception
            ' These cases match the exact French framework wording, including the non-breaking
            ' space ChrW(160). Messages in any other language fall through to Case Else.
            Select Case ex.Message
                Case "Le paramètre 'from' ne peut pas être une chaîne vide." & vbCrLf & "Nom du paramètre" & ChrW(160) & ": from"
                    LastErrorString = "L'expéditeur du mail n'est pas renseigné."
                Case "La chaîne spécifiée n'est pas de la forme requise pour une adresse de messagerie."
                    LastErrorString = ex.Message & vbCrLf & "Expéditeur : " & pFrom & vbCrLf & "Destinataire : " & pTo
                    If pCopy IsNot Nothing Then
                        LastErrorString &= vbCrLf & "CC : " & pCopy
                    End If
                Case Else
                    LastErrorString = ex.Message
            End Select
            ' LastErrorCode and LastErrorSource are left unchanged here. Callers only get the
            ' text, in the new exception.
            Throw New Exception(LastErrorString)
        End Try
    End Sub

    Private Function myCertificateValidation(ByVal sender As Object, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal Errors As SslPolicyErrors) As Boolean
        Return Errors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' En option : changement du sujet du message
    ''' </summary>
    ''' <param name="pSubject">Sujet du message</param>
    Public Sub SetSubject(ByVal pSubject As String)
        message.Subject = pSubject
    End Sub

    ''' <summary>
    ''' En option : changement du corps du message
    ''' </summary>
    ''' <param name="pBody">Body</param>
    Public Sub SetBody(ByVal pBody As String)
        message.Body = pBody
    End Sub

    ''' <summary>
    ''' En option : ajout d'une pièce jointe 
    ''' </summary>
    ''' <param name="pfilename">Fichier à attacher</param>
    ''' <returns>False en cas de problème (message d'erreur dans LastErrorString)</returns>
    Public Function Attach(ByVal pfilename As String) As Boolean
        Try
            ' The file is opened here, so a missing or locked file makes this return False instead
            ' of throwing.
            Dim pieceJointe As New Attachment(pfilename)
            message.Attachments.Add(pieceJointe)
            Return True
        Catch ex As Exception
            LastErrorSource = ex.Source
            LastErrorString = ex.Message
            LastErrorCode = -1
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ajouter un destinataire en complément de celui saisi à la création du message
    ''' </summary>
    ''' <param name="pEmailAddress">E-mail du destinataire en plus</param>
    ''' <param name="pReset">Effacer l'éventuel destinataire déjà saisi</param>
    Public Sub AddRecipient(ByVal pEmailAddress As String, Optional ByVal pReset As Boolean = False)
        ' Clearing also removes the recipient given to the constructor.
        If pReset Then message.To.Clear()
        message.To.Add(pEmailAddress)
    End Sub

    ''' <summary>
    ''' Ajouter un destinataire en complément de celui saisi à la création du message
    ''' </summary>
    ''' <param name="pEmailAddress">E-mail du destinataire à ajouter à la copie</param>
    ''' <param name="pReset">Effacer l'éventuel destinataire déjà saisi</param>
    Public Sub AddCC(ByVal pEmailAddress As String, Optional ByVal pReset As Boolean = False)
        If pReset Then message.CC.Clear()
        message.CC.Add(pEmailAddress)
    End Sub

    ''' <summary>
    ''' Ajouter un destinataire en complément de celui saisi à la création du message
    ''' </summary>
    ''' <param name="pEmailAddress">E-mail du destinataire à ajouter à la copie cachée</param>
    ''' <param name="pReset">Effacer l'éventuel destinataire déjà saisi</param>
    Public Sub AddBCC(ByVal pEmailAddress As String, Optional ByVal pReset As Boolean = False)
        If pReset Then message.Bcc.Clear()
        message.Bcc.Add(pEmailAddress)
    End Sub

    ''' <summary>
    ''' Envoi du message
    ''' </summary>
    ''' <param name="pAutoDispose">Faire le ménage automatiquement entre chaque e-mail</param>
    ''' <returns>False en cas de problème (message d'erreur dans LastErrorString)</returns>
    Public Function Send(Optional ByVal pAutoDispose As Boolean = True) As Boolean
        Try
            ' 300000 ms is five minutes, and it is applied again on every send.
            server.Timeout = 300000
            server.Send(message)

            ' After this the instance holds no message. Pass False to send again or keep changing
            ' the message, then call Release.
            If pAutoDispose Then
                message.Dispose()
                message = Nothing
                server.Dispose()
            End If

            Return True
        Catch ex As Exception
            LastErrorSource = ex.Source
            LastErrorString = ex.Message
            LastErrorCode = -1
            If pAutoDispose Then
                message.Dispose()
                server.Dispose()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Libèrer les pièces jointes
    ''' </summary>
    Public Sub Release()
        If message IsNot Nothing Then
            If message.Attachments IsNot Nothing Then
                ' Disposing the attachments closes the files they opened. Clearing the field makes
                ' a second call do nothing.
                message.Attachments.Dispose()
            End If
            message.Dispose()
            message = Nothing
        End If
        If server IsNot Nothing Then server.Dispose()
    End Sub
End Class
