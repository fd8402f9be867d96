Imports IXVINOR_GeneralServiceSettings
Imports ObsaTix

''' <summary>
''' Outils du service : connexions DI et ADO aux sociétés (gardées par nom de base), journal,
''' contrôle de la licence et paramètres généraux.
''' </summary>
Public Module B1AutoPriceLists_Tools
    Friend _Logger As clsGeneralSetting.Logger
    Private _Settings As clsGeneralSetting
    Private ColCompanies As New Dictionary(Of String, SAPquadaTec.Company)(StringComparer.OrdinalIgnoreCase)
    Private ColADOcnx As New Dictionary(Of String, ADODB.Connection)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Paramètres généraux, relus du registre si pReload</summary>
    Public Function Settings(Optional ByVal pReload As Boolean = False) As clsGeneralSetting
        If _Settings Is Nothing OrElse pReload Then _Settings = New clsGeneralSetting
        Return _Settings
    End Function

    ''' <summary>Journal de l'exécution en cours, recréé après une remise à Nothing de _Logger</summary>
    Public ReadOnly Property logger As clsGeneralSetting.Logger
        Get
            If _Logger Is Nothing Then _Logger = New clsGeneralSetting.Logger(Settings(False).LogLevel, Settings(False).LogFile)
            Return _Logger
        End Get
    End Property

    ''' <summary>
    ''' Société DI connectée pour la base pDBName (avec les paramètres généraux, ou pSettings s'ils
    ''' sont donnés). Lève une exception si la connexion échoue.
    ''' </summary>
    Public Function GetConnection(ByVal pDBName As String, Optional ByVal pSettings As clsGeneralSetting = Nothing) As SAPquadaTec.Company
        Dim oComp As SAPquadaTec.Company = Nothing
        If pSettings Is Nothing AndAlso ColCompanies.TryGetValue(pDBName, oComp) AndAlso oComp.Connected Then Return oComp
        With If(pSettings, Settings(False))
            oComp = New SAPquadaTec.Company
            oComp.Server = .Server
            oComp.LicenseServer = .LicenseServer
            oComp.DbServerType = .ServerType
            oComp.UseTrusted = .UseTrusted
            oComp.DbUserName = .DBUser
            oComp.DbPassword = .DBPassword
            oComp.UserName = .B1User
            oComp.Password = .B1Password
            oComp.CompanyDB = pDBName
        End With
        If oComp.Connect() <> 0 Then Throw New Exception("Connexion à la société " & pDBName & " impossible : " & oComp.GetLastErrorDescription())
        ColCompanies(pDBName) = oComp
        Return oComp
    End Function

    Private Function GetADOcnx(ByVal pDBName As String) As ADODB.Connection
        Dim cnx As ADODB.Connection = Nothing
        If Not ColADOcnx.TryGetValue(pDBName, cnx) Then
            With Settings(False)
                cnx = ADOTools.CreateADOCnx(.Server, .ServerType, .DBUser, .DBPassword, .UseTrusted, pDBName)
            End With
            ColADOcnx(pDBName) = cnx
        End If
        Return cnx
    End Function

    ''' <summary>Recordset ADO en lecture seule sur la base pDBName</summary>
    Public Function ExecuteRead(ByVal pSQL As String, ByVal pDBName As String) As ADODB.Recordset
        Dim rs As New ADODB.Recordset
        rs.Open(pSQL, GetADOcnx(pDBName), ADODB.CursorTypeEnum.adOpenStatic)
        Return rs
    End Function

    ''' <summary>Exécute une requête (précalcul) sur la base pDBName, sans résultat</summary>
    Public Sub ExecuteProc(ByVal pSQL As String, ByVal pDBName As String)
        GetADOcnx(pDBName).Execute(pSQL)
    End Sub

    ''' <summary>"OK" si la licence (registre, application B1AutoPriceLists) est valide, sinon la raison</summary>
    Public Function CheckLicence() As String
        Try
            LorriNo.LicenseLib.AppName = "B1AutoPriceLists"
            Select Case LorriNo.LicenseLib.CheckLicense(LorriNo.LicenseLib.en_StorageType.Registre)
                Case LorriNo.LicenseLib.enLicenseStatut.Valid : Return "OK"
                Case LorriNo.LicenseLib.enLicenseStatut.Empty : Return "Licence absente"
                Case LorriNo.LicenseLib.enLicenseStatut.Corrupted : Return "Licence corrompue"
                Case LorriNo.LicenseLib.enLicenseStatut.Expired : Return "Licence expirée"
                Case LorriNo.LicenseLib.enLicenseStatut.InvalidInstallNr : Return "Numéro d'installation incorrect"
                Case LorriNo.LicenseLib.enLicenseStatut.InvalidUser : Return "L'utilisateur n'a pas de licence"
                Case LorriNo.LicenseLib.enLicenseStatut.TooManyUsers : Return "Licence affectée à trop d'utilisateurs"
                Case Else : Return "Licence non valide"
            End Select
        Catch ex As Exception
            Return "Erreur lors de la vérification de la licence : " & ex.Message
        End Try
    End Function
End Module
