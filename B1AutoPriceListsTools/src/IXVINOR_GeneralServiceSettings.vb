Imports System.IO
Imports System.Text
Imports ObsaTix.Objets

Namespace Global.IXVINOR_GeneralServiceSettings

    ''' <summary>
    ''' Paramètres généraux du service, lus dans le registre machine (B1AutoPriceLists\ConfigGénérale) :
    ''' serveur et comptes des sociétés, liste des sociétés, mail d'erreur et journal.
    ''' Les mots de passe y sont cryptés par ObsaTix.Objets.StrCrypt avec la clé "B1AutoPriceLists".
    ''' </summary>
    Public Class clsGeneralSetting
        ''' <summary>
        ''' AppName serves several purposes: it is the registry application name, the
        ''' StrCrypt/StrDecrypt key, the start of the mail subject and the default log file name.
        ''' </summary>
        Private Const AppName As String = "B1AutoPriceLists"
        Private Const Section As String = "ConfigGénérale"

        ''' <summary>
        ''' One company database, identified only by its name; Societes fills and reads these
        ''' entries.
        ''' </summary>
        Public Class DBSetting
            Public name As String
        End Class

        ''' <summary>
        ''' Backing store for Societes, DBCount and DBItem. It is kept private so that the list
        ''' changes only through the Societes setter.
        ''' </summary>
        Private Databases As New List(Of DBSetting)
        Public Server, LicenseServer, DBUser, DBPassword, B1User, B1Password As String
        Public ServerType As SAPquadaTec.BoDataServerTypes
        Public UseTrusted As Boolean
        Public ErrToMail, SMTPSSL As Boolean
        Public SMTPServer, SMTPLogin, SMTPPassword, MailFrom, MailTo, MailCC As String
        Public LogLevel As Logger.En_LogDetail
        Public LogFile As String
        Public LastErrorString As String = ""

        ''' <summary>
        ''' Each value is read with a default. Yes/no flags are true only for exactly "Y", and
        ''' passwords are decrypted with AppName.
        ''' </summary>
        Public Sub New()
            Server = Lire("Serveur") : LicenseServer = Lire("ServeurLicence")
            ServerType = LorriNo.SBOTools.Str2ServerType(Lire("TypeServeur", "MSSQL2016"))
            UseTrusted = Lire("AuthentificationWindows", "N") = "Y"
            DBUser = Lire("UtilisateurSQL") : DBPassword = StrDecrypt(Lire("MotDePasseSQL"), AppName)
            B1User = Lire("UtilisateurB1") : B1Password = StrDecrypt(Lire("MotDePasseB1"), AppName)
            Societes = Lire("Societes")
            ErrToMail = Lire("ErreurParMail", "N") = "Y"
            SMTPServer = Lire("ServeurSMTP") : SMTPSSL = Lire("SSL", "N") = "Y"
            SMTPLogin = Lire("LoginSMTP") : SMTPPassword = StrDecrypt(Lire("MotDePasseSMTP"), AppName)
            MailFrom = Lire("Expediteur") : MailTo = Lire("Destinataire") : MailCC = Lire("Copie")
            ' The name is parsed ignoring case, so "infos" and "Infos" both give level 5. A name
            ' that is not a member of En_LogDetail makes Enum.Parse throw, and construction fails.
            LogLevel = [Enum].Parse(GetType(Logger.En_LogDetail), Lire("NiveauLog", "Infos"), True)
            ' When no file is configured, the log goes to B1AutoPriceLists.log in the
            ' application's base directory.
            LogFile = Lire("FichierLog", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, AppName & ".log"))
        End Sub

        Private Function Lire(pCle As String, Optional pDefaut As String = "") As String
            Return GlobalGetSetting(AppName, Section, pCle, pDefaut, Nothing)
        End Function

        ''' <summary>Enregistre les paramètres là où New les lit (mots de passe cryptés de la même façon)</summary>
        Public Sub Save()
            Ecrire("Serveur", Server) : Ecrire("ServeurLicence", LicenseServer)
            Ecrire("TypeServeur", LorriNo.SBOTools.ServerType2Str(ServerType))
            Ecrire("AuthentificationWindows", If(UseTrusted, "Y", "N"))
            Ecrire("UtilisateurSQL", DBUser) : Ecrire("MotDePasseSQL", StrCrypt(DBPassword, AppName))
            Ecrire("UtilisateurB1", B1User) : Ecrire("MotDePasseB1", StrCrypt(B1Password, AppName))
            Ecrire("Societes", Societes)
            Ecrire("ErreurParMail", If(ErrToMail, "Y", "N"))
            Ecrire("ServeurSMTP", SMTPServer) : Ecrire("SSL", If(SMTPSSL, "Y", "N"))
            Ecrire("LoginSMTP", SMTPLogin) : Ecrire("MotDePasseSMTP", StrCrypt(SMTPPassword, AppName))
            Ecrire("Expediteur", MailFrom) : Ecrire("Destinataire", MailTo) : Ecrire("Copie", MailCC)
            Ecrire("NiveauLog", LogLevel.ToString) : Ecrire("FichierLog", LogFile)
        End Sub

        Private Sub Ecrire(pCle As String, pValeur As String)
            ' Nothing is written as "" so that every key gets a string value.
            GlobalSaveSetting(AppName, Section, pCle, If(pValeur, ""))
        End Sub

        ''' <summary>Bases des sociétés, séparées par « ; »</summary>
        Public Property Societes As String
            Get
                ' Joins the stored names with ";", e.g. the entries A and B give "A;B".
                Return String.Join(";", Databases.ConvertAll(Function(d) d.name))
            End Get
            Set(value As String)
                ' Replaces the whole list. Each piece is trimmed and blank pieces are skipped, so
                ' " A; ;B " becomes the two entries A and B.
                Databases.Clear()
                For Each s As String In value.Split(";"c)
                    If s.Trim <> "" Then Databases.Add(New DBSetting With {.name = s.Trim})
                Next
            End Set
        End Property

        Public ReadOnly Property DBCount As Integer
            Get
                Return Databases.Count
            End Get
        End Property

        ''' <summary>
        ''' Indexes run from 0 to DBCount - 1; any other index makes the List throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property DBItem(pIndex As Integer) As DBSetting
            Get
                Return Databases(pIndex)
            End Get
        End Property

        ''' <summary>Envoie le journal par mail ; False en cas d'échec (message dans LastErrorString et le journal)</summary>
        Public Function SendErrorMail(pLogger As Logger, Optional pFichierJoint As String = Nothing) As Boolean
            Try
                ' The mail body is the whole in-memory log. The subject carries the machine name,
                ' so mails from several servers can be told apart.
                Dim oMail As New DrariZa.MailTools(MailFrom, MailTo, AppName & " : erreur lors des mises à jour (" & Environment.MachineName & ")",
                                                   pLogger.Text, SMTPServer, SMTPLogin, SMTPPassword, False, MailCC, SMTPSSL)
                ' VB compares Nothing equal to "", so when no attachment is given the Attach step
                ' is skipped. A failed attachment or send becomes an exception, so both failures
                ' go through the same Catch.
                If pFichierJoint <> "" AndAlso Not oMail.Attach(pFichierJoint) Then Throw New Exception(oMail.LastErrorString)
                If Not oMail.Send() Then Throw New Exception(oMail.LastErrorString)
                Return True
            Catch ex As Exception
                LastErrorString = "Echec de l'envoi du mail d'erreur : " & ex.Message
                ' Critical is level 1, so this message is dropped only when LogLevel is
                ' None/Always (0).
                pLogger.AddLog(LastErrorString, Logger.En_LogDetail.Critical)
                Return False
            End Try
        End Function

        ''' <summary>Journal d'une exécution : gardé en mémoire (pour le mail d'erreur) et ajouté au fichier journal</summary>
        Public Class Logger
            ''' <summary>Niveaux de détail (plusieurs noms par niveau) : un message est gardé si son niveau ne dépasse pas LogLevel</summary>
            Public Enum En_LogDetail
                ''' <summary>
                ''' Several names share one value, so any of them can be used in the registry:
                ''' "Error", "Errors" and "Error_Only" all mean 2. A smaller value means a more
                ''' important message.
                ''' </summary>
                None = 0 : Always = 0
                Critical = 1
                [Error] = 2 : Errors = 2 : Error_Only = 2
                Warnings = 3
                Minimal = 4
                Information = 5 : Informations = 5 : Infos = 5 : Error_And_Info = 5
                Medium = 6
                Detail = 7 : Details = 7 : DetailAndInfos = 7
                Verbose = 8
                Traces = 9
                Queries = 10
                Onstack = 11
                Debug = 12 : Débug = 12 : Debugging = 12
                All = 13
            End Enum

            Public LogLevel As En_LogDetail
            Public LogFile As String
            Private _Log As New StringBuilder

            Public Sub New(pLogLevel As En_LogDetail, Optional pLogFile As String = "")
                LogLevel = pLogLevel : LogFile = pLogFile
            End Sub

            Public ReadOnly Property Text As String
                Get
                    Return _Log.ToString
                End Get
            End Property

            Public Sub AddLog(pMessage As String, pLevel As En_LogDetail)
                ' A message is kept only if its level is at most LogLevel. With LogLevel = Infos
                ' (5), Warnings (3) is kept and Detail (7) is dropped.
                If pLevel > LogLevel Then Exit Sub
                Dim sLigne As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & pMessage
                ' The lock makes concurrent callers append one at a time, so the memory text and
                ' the file keep the same line order.
                SyncLock _Log
                    _Log.AppendLine(sLigne)
                    If LogFile <> "" Then
                        Try
                            ' AppendAllText creates the file if it does not exist.
                            File.AppendAllText(LogFile, sLigne & vbCrLf)
                        Catch ex As Exception ' fichier journal inaccessible : le journal en mémoire reste
                        End Try
                    End If
                End SyncLock
            End Sub

            ''' <summary>
            ''' Only the in-memory text is cleared; the log file keeps its lines.
            ''' </summary>
            Public Sub ClearLog()
                SyncLock _Log
                    _Log.Clear()
                End SyncLock
            End Sub
        End Class
    End Class
End Namespace
