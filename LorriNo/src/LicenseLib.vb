Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Xml

Partial Public Class LicenseLib

    ''' <summary>
    ''' Starting at 1 leaves 0 in LicenceLocation to mean that no storage has been chosen yet.
    ''' ShowFrmLicense and ShowWindowsFrmLicense test for that 0.
    ''' </summary>
    Public Enum en_StorageType
        Database = 1
        Registre = 2
    End Enum

    ''' <summary>
    ''' Loaded once by the shared constructor and used by every RSAVerifySignature call in this
    ''' class.
    ''' </summary>
    Private Shared RSAPublicKey As String = "BgIAAACkAABSU0ExAAQAAAEAAQBxVjAqW9z4OWj49fc0kPDF7ovVWjE4GhldcLjZQlZyoOKey5rpZWeBn4Ybn5EiAiV7/JzOe6QFf5dbGV1+/PBR2pCd/oGa89JQviCPE0/4qo9j4qNSDjbkpoJ6DocwQTB84pXPK1BFR9RcxJyyUFCDwZAqe13LKxaq61614CqR1Q=="
    ' Adresse du serveur de licences : paramètre global URLServeur de la section Licence, l'hôte d'origine par défaut
    Private Shared ReadOnly Property BaseURL As String
        Get
            ' Read again on each access, so a changed URLServeur setting takes effect on the next
            ' request without a restart.
            Return ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "URLServeur", "http://licenses.example/", Nothing)
        End Get
    End Property

    ' Données
    Private Const S As String = vbCrLf
    ''' <summary>
    ''' Line positions in the signed licence text, which ImporteLicence splits on CRLF. Position 0
    ''' (company) is never read back. It only takes part in the signature, where IsSignatureValid
    ''' puts "*" or the company name.
    ''' </summary>
    Private Const PosCompany As Integer = 0
    Private Const PosInstallNr As Integer = 1
    Private Const PosLogiciel As Integer = 2
    Private Const PosNbUsers As Integer = 3
    Private Const PosExpire As Integer = 4
    Private Const PosOptions As Integer = 5

    ''' <summary>
    ''' Set by CheckLicense to the storage it read from. ImporteLicence saves to the database only
    ''' when this is Database; any other value, including 0, goes to the settings store.
    ''' </summary>
    Private Shared LicenceLocation As en_StorageType = 0

    Private Shared _AppName As String = Application.ProductName
    ''' <summary>
    ''' Per-application flag column on OUSR: the prefix plus the application name with hyphens
    ''' turned into underscores, cut to 18 characters. Example: "Abc-Def" gives "IXVINOR_Lic" (11)
    ''' plus "Abc_Def" (7), so exactly 18 and nothing is cut.
    ''' </summary>
    Private Shared _ZUName_sans_U As String = Strings.Left("IXVINOR_Lic" & _AppName.Replace("-", "_"), 18)
    Private Shared _ZUName_avec_U As String = "U_" & _ZUName_sans_U

    ''' <summary>
    ''' ForValidate marks a licence that was loaded with a signature but has not been through
    ''' CheckLicense yet. Valid is only set at the end of CheckLicense.
    ''' </summary>
    Public Enum enLicenseStatut
        Valid
        Corrupted
        Empty
        Expired
        InvalidUser
        InvalidInstallNr
        TooManyUsers
        ForValidate
    End Enum

    ''' <summary>
    ''' The setter recomputes both column names, so they always follow the current name. The loaders
    ''' and ImporteLicence assign through this property, not the field, for that reason.
    ''' </summary>
    Public Shared Property AppName() As String
        Get
            Return _AppName
        End Get
        Set(value As String)
            _AppName = value
            _ZUName_sans_U = Strings.Left("IXVINOR_Lic" & _AppName.Replace("-", "_"), 18)
            _ZUName_avec_U = "U_" & _ZUName_sans_U
        End Set
    End Property
    Public Shared ReadOnly Property NbUsers() As Integer
        Get
            Return _NbUsers
        End Get
    End Property

    Public Shared ReadOnly Property ExpirationDate() As Date
        Get
            Return _ExpirationDate
        End Get
    End Property

    ''' <summary>
    ''' Keeps the last loaded or checked status until the next load or CheckLicense. Both licence
    ''' forms display it.
    ''' </summary>
    Public Shared ReadOnly Property Statut() As enLicenseStatut
        Get
            Return _Statut
        End Get
    End Property

    Public Shared ReadOnly Property Options() As String
        Get
            Return _Options
        End Get
    End Property

    Public Shared ReadOnly Property InstallNr() As String
        Get
            Return _InstallNr
        End Get
    End Property

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so the public key is in place before
    ''' any signature is checked.
    ''' </summary>
    Shared Sub New()
        ObsaTix.Objets.RSALoadKeys(LicenseLib.RSAPublicKey)
    End Sub

#Region "Licence storage and import"

    ''' <summary>
    ''' Shared licence state. It is filled by LoadFromDB, LoadFromReg or ImporteLicence, checked by
    ''' CheckLicense and shown by the forms, so the last load or import wins.
    ''' </summary>
    Private Shared _NbUsers As Integer
    Private Shared _ExpirationDate As Date
    Private Shared _Statut As enLicenseStatut
    Private Shared _Options As String
    Private Shared _InstallNr As String
    Private Shared _Signature As String

    ''' <summary>
    ''' The first read uses the current AppName as both key and default; the later reads use the
    ''' name just loaded. A missing date defaults to 1980, which CheckLicense then treats as
    ''' expired.
    ''' </summary>
    Friend Shared Sub LoadFromReg()
        AppName = ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "Name", _AppName, Nothing)
        _InstallNr = ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "InstallNr", "", Nothing)
        ' The stored value is converted implicitly to Integer, with 0 when the setting is absent.
        _NbUsers = ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "NbUsers", 0, Nothing)
        _ExpirationDate = ObsaTix.Objets.Str2DateFr(ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "ExpirationDate", "01/01/1980 00:00:00", Nothing))
        _Options = ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "Options", "", Nothing)
        _Signature = ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "Signature", "", Nothing)
        ' Reads the signature setting a second time instead of testing _Signature; either way, an
        ' empty signature gives Empty and anything else gives ForValidate.
        If ObsaTix.Objets.GlobalGetSetting(LicenseLib.AppName, "Licence", "Signature", "", Nothing) = "" Then
            _Statut = enLicenseStatut.Empty
        Else
            _Statut = enLicenseStatut.ForValidate
        End If
    End Sub

    ''' <summary>
    ''' Needs a connected company and the table that CheckInstall creates. It deletes the
    ''' application's row and inserts a new one, so each application keeps at most one row.
    ''' </summary>
    Friend Shared Sub SaveInDb()
        Dim RS As SAPquadaTec.Recordset
        Dim Tmp1, Tmp2 As String

        RS = SBOtools.SBOComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        ' On supprime les éventuels enregistrements correspondant au même logiciel
        ' (pour éviter de devoir écrire une instruction UPDATE alors que l'Enregistrement n'existe pas forcément) 
        RS.DoQuery("DELETE FROM ""@IXVINOR_LIC"" WHERE REPLACE(""Name"",'-','_')='" & ObsaTix.Objets.StrClean(_AppName.Replace("-", "_"), False) & "'")
        ' Code is cast to int, so every existing Code must be numeric text. The new code is the
        ' highest remaining code plus one, e.g. codes 1 and 4 give 5.
        RS.DoQuery("select MAX(CAST(""Code"" as int)) from ""@IXVINOR_LIC"" ")
        Tmp1 = "0"
        ' Tmp1 stays "0" only when the query returns no row at all.
        If Not RS.EoF Then Tmp1 = (RS.Fields.Item(0).Value + 1).ToString
        ' The date goes in as yyyyMMdd, the form LoadFromDB parses back when the field does not
        ' come back as a Date. String values go through StrClean before being put into the SQL
        ' text.
        Tmp2 = "INSERT INTO ""@IXVINOR_LIC"" (""Code"", ""Name"", ""U_InstallNr"", ""U_NbUsers"", ""U_Expire"", ""U_Options"", ""U_Signature"") VALUES ( '" & _
                Tmp1 & "', '" & _
                ObsaTix.Objets.StrClean(_AppName, False) & "', '" & _
                ObsaTix.Objets.StrClean(_InstallNr, False) & "', " & _
                ObsaTix.Objets.ValClean(_NbUsers, False, True, True) & ", '" & _
                Format(_ExpirationDate, "yyyyMMdd") & "', '" & _
                ObsaTix.Objets.StrClean(_Options, False) & "', '" & _
                ObsaTix.Objets.StrClean(_Signature, False) & "')"
        RS.DoQuery(Tmp2)
        ' The recordset is released at once instead of waiting for the garbage collector.
        If System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
    End Sub

    ''' <summary>
    ''' Writes under the current AppName key. The date is stored as French text by Date2StrFr, which
    ''' LoadFromReg reads back with Str2DateFr.
    ''' </summary>
    Friend Shared Sub SaveInReg()
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "Name", _AppName, Nothing)
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "InstallNr", _InstallNr, Nothing)
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "NbUsers", _NbUsers, Nothing)
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "ExpirationDate", ObsaTix.Objets.Date2StrFr(_ExpirationDate), Nothing)
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "Options", _Options, Nothing)
        ObsaTix.Objets.GlobalSaveSetting(LicenseLib.AppName, "Licence", "Signature", _Signature, Nothing)
    End Sub

    ''' <summary>
    ''' Expects the data lines, then CRLF, then "sign=" and the signature. It throws "Invalid
    ''' license data" if the marker is missing or the signature fails, and the licence fields change
    ''' only after verification. It then saves to the storage picked by LicenceLocation.
    ''' </summary>
    Friend Shared Sub ImporteLicence(pDataAvecSign As String)
        Dim Donnees() As String
        Dim Tmp As String = pDataAvecSign

        ' IndexOf below 1 rejects both a missing marker (-1) and a marker at position 0, since
        ' signed data must come before it.
        If pDataAvecSign.IndexOf("sign=") < 1 Then Throw New Exception("Invalid license data")

        ' Example: "A" CRLF "B" CRLF "sign=XYZ" puts the marker at index 6, so the signature is
        ' "XYZ".
        _Signature = Tmp.Substring(Tmp.IndexOf("sign=") + "sign=".Length)
        ' S.Length is 2, so the CRLF before the marker is dropped: 6 - 2 = 4 characters gives "A"
        ' CRLF "B" as the signed text.
        Tmp = Tmp.Substring(0, Tmp.IndexOf("sign=") - S.Length)

        ' The text is verified exactly as received, before it is split, so any change to a field
        ' line fails here.
        If ObsaTix.Objets.RSAVerifySignature(Tmp, _Signature) Then
            ' Fields are read by the Pos constants; text with fewer than six lines throws an index
            ' error here, and that error reaches the caller.
            Donnees = Split(Tmp, S)
            AppName = Donnees(PosLogiciel)
            _InstallNr = Donnees(PosInstallNr)
            ' The users line is converted implicitly from string to Integer.
            _NbUsers = Donnees(PosNbUsers)
            _ExpirationDate = ObsaTix.Objets.Str2DateFr(Donnees(PosExpire))
            _Options = Donnees(PosOptions)
            ' _Signature : déja chargée plus haut
        Else
            Throw New Exception("Invalid license data")
        End If

        ' LicenceLocation is still 0 if neither CheckLicense nor a Show method ran first, and then
        ' the licence goes to the settings store.
        If LicenceLocation = en_StorageType.Database Then
            SaveInDb()
        Else
            SaveInReg()
        End If
    End Sub

    ''' <summary>
    ''' Runs CheckLicense again on the same storage to report on an import. Valid and InvalidUser
    ''' both mean the signature was accepted; every other status is reported as not valid.
    ''' </summary>
    Friend Shared Sub VerifieImport()
        Dim MsgErr As String = ""
        Select Case CheckLicense(LicenceLocation)
            Case enLicenseStatut.Valid
                ' In settings-store mode without a company connection, CheckLicense skips the
                ' installation number check, hence the warning.
                If LicenceLocation = en_StorageType.Registre AndAlso SBOtools.SBOComp Is Nothing Then
                    MsgErr = "La licence a été correctement validée. Attention, le numéro d'installation ne pourra être vérifié que lors de la connection aux bases de données SAP."
                Else
                    MsgErr = "La licence a été correctement validée."
                End If
            Case enLicenseStatut.InvalidUser
                MsgErr = "La licence a été correctement validée." & vbCrLf & _
                         "Veuillez affecter la licence aux utilisateurs puis relancer " & LicenseLib.AppName
            Case Else
                MsgErr = "La licence n'est pas valide."
        End Select


        If MsgErr <> "" Then
            ' Uses the client's message box when a UI connection exists, and the Windows Forms
            ' MsgBox otherwise, e.g. when called from the Windows licence window.
            If Not SBOtools.SBOApp Is Nothing Then
                SBOtools.SBOApp.MessageBox(MsgErr, 1)
            Else
                MsgBox(MsgErr, , LicenseLib.AppName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the signed text from the current fields: an empty company slot followed by
    ''' CRLF-joined install number, name, users, date and options, in ImporteLicence's order. The
    ''' date must format to the same text that was signed.
    ''' </summary>
    Private Shared Function IsSignatureValid(Optional ByVal CompanyName As String = Nothing) As Boolean
        ' Contrôle de la signature
        Dim Data As String = vbCrLf & _InstallNr & vbCrLf & _AppName & vbCrLf & NbUsers.ToString & vbCrLf & ObsaTix.Objets.Date2StrFr(ExpirationDate) & vbCrLf & Options
        ' First tries "*" in the company slot, a signature not tied to a company. Only if that
        ' fails and a company name is given does it try with the actual name.
        Dim OK As Boolean = ObsaTix.Objets.RSAVerifySignature("*" & Data, _Signature)
        If Not OK AndAlso CompanyName IsNot Nothing Then
            ' Tentative de vérification de la bonne signature dite "Client"
            OK = ObsaTix.Objets.RSAVerifySignature(CompanyName & Data, _Signature)
        End If
        Return OK
    End Function

#End Region

#Region "Vérification de la licence"

    ''' <summary>
    ''' Records the storage, loads from it, then runs the checks in this order: empty, signature,
    ''' installation number, expiry, user count, current user. The first check that fails sets
    ''' _Statut and returns it, releasing RS first; passing every check gives Valid.
    ''' </summary>
    Public Shared Function CheckLicense(Optional ByVal pReadFrom As en_StorageType = en_StorageType.Database) As LicenseLib.enLicenseStatut
        ' On lit les données de la licence
        ' On vérifie que SBOComp n'est pas nothing
        ' On vérifie si le statut n'est pas Empty
        ' on vérifie la signature

        Dim RS As SAPquadaTec.Recordset = Nothing

        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification de la licence => START", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
        LicenceLocation = pReadFrom

        ' RS exists only with a company connection. In Database mode, LoadFromDB returns Empty
        ' without one, so the early return below is taken before RS or SBOComp is used.
        If Not SBOtools.SBOComp Is Nothing Then RS = SBOtools.SBOComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        Select Case pReadFrom
            Case en_StorageType.Database
                LicenseLib.LoadFromDB()
            Case en_StorageType.Registre
                SBOtools.AddLog("LicenseLib.CheckLicense : LoadFromReg() => on la charge du registre (vs database)", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                LicenseLib.LoadFromReg()
        End Select

        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du statut de la licence", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        ' Only a loader leaves Empty here, when no signature was found; otherwise it leaves
        ' ForValidate.
        If _Statut = enLicenseStatut.Empty Then
            SBOtools.AddLog("LicenseLib.CheckLicense : enLicenseStatut.Empty => Licence non trouvée", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
            If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
            Return _Statut
        End If
        ' On intialise le statut, et on va procéder aux différents contrôles
        _Statut = enLicenseStatut.Empty
        SBOtools.AddLog("LicenseLib.CheckLicense : Statut de la licence OK", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification de la signature de la licence => START", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        ' In Database mode, a failed signature on a company whose name contains TEST (in any case)
        ' only raises a warning and the checks continue; any other company gets Corrupted.
        If pReadFrom = en_StorageType.Database Then
            If Not IsSignatureValid(SBOtools.SBOComp.CompanyName) Then
                If SBOtools.SBOComp.CompanyName.ToUpper.IndexOf("TEST") >= 0 Then
                    If Not SBOtools.SBOApp Is Nothing Then
                        ' Envoi d'un message si possible
                        SBOtools.SBOApp.MessageBox(LicenseLib.AppName & " : Base de TEST détectée. Votre licence permet l'utilisation d'une base de test. Cette base de données ne doit pas être utilisée en production.", 1)
                    Else
                        MsgBox(LicenseLib.AppName & " : Base de TEST détectée. Votre licence permet l'utilisation d'une base de test. Cette base de données ne doit pas être utilisée en production.")
                    End If
                Else
                    _Statut = enLicenseStatut.Corrupted
                    If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
                    Return _Statut
                End If
            End If
        Else
            SBOtools.AddLog("LicenseLib.CheckLicense : Vérification de la signature de la licence => mode de stockage registre (vs database)", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
            Dim IsValid As Boolean = False
            ' In settings-store mode without a company, only the "*" form of the signature is
            ' tried.
            If Not SBOtools.SBOComp Is Nothing Then
                IsValid = IsSignatureValid(SBOtools.SBOComp.CompanyName)
            Else
                IsValid = IsSignatureValid(Nothing)
            End If
            If Not IsValid Then
                ' Test infructueux
                SBOtools.AddLog("LicenseLib.CheckLicense : Signature de la licence n'est pas valide", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                _Statut = enLicenseStatut.Corrupted
                If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
                Return _Statut
            End If
        End If

        SBOtools.AddLog("LicenseLib.CheckLicense : Signature de la licence OK", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        ' Skipped without a company connection or for a TEST company, so such licences pass
        ' without an installation number match.
        If Not SBOtools.SBOComp Is Nothing AndAlso Not SBOtools.SBOComp.CompanyName.ToUpper.Contains("TEST") Then
            SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : START ", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
            Dim InstallId As String = ""
            ' The installation id comes from the UI connection when there is one; otherwise CINF
            ' is queried through RS, which exists here because SBOComp does.
            If Not SBOtools.SBOApp Is Nothing Then
                SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : SBOapp IsNot Nothing et InstallId = " & SBOtools.SBOApp.Company.InstallationId, SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                InstallId = SBOtools.SBOApp.Company.InstallationId
            Else
                Dim Query As String = "select  ""InstallNo""  from CINF "
                SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : SBOapp Is Nothing et requête = " & Query, SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                RS.DoQuery(Query)
                If Not RS.EoF Then
                    SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : SBOapp Is Nothing et InstallId = " & RS.Fields.Item(0).Value.ToString, SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                    InstallId = RS.Fields.Item(0).Value
                End If
            End If
            ' Exact string comparison; an id that cannot be read leaves InstallId empty and fails
            ' unless the licence number is empty too.
            If InstallId <> _InstallNr Then
                SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : InstallId <> _InstallNr => Numéro d'installation non valide (_InstallNr = " & _InstallNr & ")", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
                _Statut = enLicenseStatut.InvalidInstallNr
                If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
                Return _Statut
            End If
        End If
        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification du numéro d'installation : OK ", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification que la licence n'a pas expirée : START ", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
        ' Expired once the date is at or before now minus one day. For an expiry at midnight of
        ' day D, the licence stays valid through day D and becomes Expired at midnight of day D+1.
        If LicenseLib.ExpirationDate <= Date.Now.AddDays(-1) Then
            ' Licence expirée
            SBOtools.AddLog("LicenseLib.CheckLicense : Vérification que la licence n'a pas expirée => La licence a expirée", SBOTools.SBOlogLevel.SBOlvl_DEBUG)
            _Statut = enLicenseStatut.Expired
            If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
            Return _Statut
        ElseIf (LicenseLib.ExpirationDate - Now()).TotalDays < 15 AndAlso pReadFrom = en_StorageType.Database Then
            ' Licence presque expirée.. devons ajouter un avertissement
            If Not SBOtools.SBOApp Is Nothing Then
                ' Envoi d'un message si possible
                SBOtools.SBOApp.MessageBox("Attention la licence de " & LicenseLib.AppName & " va expirer dans " & CInt((LicenseLib.ExpirationDate - Now()).TotalDays).ToString & " jours", 1)
            Else
                ' The under-15-days warning appears only in Database mode. CInt rounds the days,
                ' so 3.6 days left shows as 4.
                MsgBox("Attention la licence de " & LicenseLib.AppName & " va expirer dans " & CInt((LicenseLib.ExpirationDate - Now()).TotalDays).ToString & " jours")
            End If
        End If
        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification que la licence n'a pas expirée : OK ", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        ' Counts users flagged Y in this application's column, leaving out SUPPORT. Example:
        ' NbUsers 5 with 6 flagged users gives TooManyUsers; 5 flagged passes.
        If pReadFrom = en_StorageType.Database Then
            ' Vérification du nombre d'utilisaters
            RS.DoQuery("SELECT Count(*) FROM OUSR WHERE """ & _ZUName_avec_U & """='Y' AND UPPER(""USER_CODE"")<>'SUPPORT' ")
            If RS.Fields.Item(0).Value > NbUsers Then
                _Statut = enLicenseStatut.TooManyUsers
                If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
                Return _Statut
            End If
            ' SUPPORT passes without a flag, but every other user needs Y in this application's
            ' column.
            If SBOtools.SBOComp.UserName.ToUpper <> "SUPPORT" Then
                RS.DoQuery("SELECT 1 FROM OUSR WHERE """ & _ZUName_avec_U & """='Y' AND ""USER_CODE""='" & ObsaTix.Objets.StrClean(SBOtools.SBOComp.UserName, False) & "'")
                If RS.EoF Then
                    ' L'utilisateur ne détient pas une licence et ce n'est pas SUPPORT (qui est toujours OK)
                    _Statut = enLicenseStatut.InvalidUser
                    If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
                    Return _Statut
                End If
            End If
        End If

        SBOtools.AddLog("LicenseLib.CheckLicense : Vérification de la licence => OK ", SBOTools.SBOlogLevel.SBOlvl_DEBUG)

        ' Reached only after every check that applies to the chosen storage has passed.
        _Statut = enLicenseStatut.Valid
        If Not RS Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
        Return _Statut
    End Function

    ''' <summary>
    ''' Defaults the storage to Database when nothing has chosen one yet. It loads the embedded form
    ''' definition under a new UID, opens it through LoadBatchActions, fills it and installs the
    ''' event filter.
    ''' </summary>
    Public Shared Sub ShowFrmLicense()
        If LicenceLocation = 0 Then
            LicenceLocation = en_StorageType.Database
        End If

        Dim S As String
        ' Static keeps the counter between calls, so each opening gets a new UID
        ' (IXVINOR_Licence1, IXVINOR_Licence2, and so on) even if an earlier form is still open.
        Static Compteur As Integer = 1

        Dim XmlDoc As New XmlDocument
        Try
            ' on ajoute un compteur au cas ou le formulaire (qui ne doit pas se fermer) ne se soit pas fermé.
            ' Pas conforme aux bonnes pratiques, mais accepté par SAP/B1
            S = "IXVINOR_Licence" & Compteur.ToString
            Compteur += 1
            XmlDoc = SBOtools.LoadAndCleanSRF(SBOtools.GetEmbeddedFile("frmLicence.srf"))
            ' A fixed image folder path in the form XML is replaced with the application path, so
            ' the form's images load from where the program runs.
            XmlDoc.InnerXml = ObsaTix.Objets.StrCleanInnerXML(XmlDoc.InnerXml.Replace("E:\Dev\Common_Library\trunk\Images\", ObsaTix.Objets.AppPath(True)), False)
            ' The form uid is rewritten before loading; FrmLicense_Refresh and the click handlers
            ' then find the form by this UID.
            XmlDoc.SelectSingleNode("/Application/forms/action/form/@uid").Value = S
            SBOtools.FormXMLLoadSettings(LicenseLib.AppName, XmlDoc, True, False, "")
            SBOtools.SBOApp.LoadBatchActions(ObsaTix.Objets.StrCleanInnerXML(XmlDoc.InnerXml, False))
            LicenseLib.FrmLicense_Refresh(S)

            ' Activation du filtre sur les evenements
            Dim MyFilters As New SAPbouiCOM.EventFilters
            ' The filter is keyed on the form type "IXVINOR_Licence", not on the numbered UID, so
            ' it covers every opened copy.
            MyFilters.Add(SAPbouiCOM.BoEventTypes.et_ALL_EVENTS).AddEx("IXVINOR_Licence")
            SBOtools.SBOApp.SetFilter(MyFilters)

        Catch ex As Exception
            ' Errors only go to the status bar with their stack trace; nothing is thrown to the
            ' caller.
            SBOtools.SetStatusBarMessage(LicenseLib.AppName & " : ShowFrmLicense : " & ex.Message & " (Stacktrace=" & ex.StackTrace & ")", SAPbouiCOM.BoMessageTime.bmt_Long, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Windows counterpart of ShowFrmLicense: it defaults the storage to the settings store and
    ''' shows the form modally, after filling it once from the current state.
    ''' </summary>
    Public Shared Sub ShowWindowsFrmLicense()
        If LicenceLocation = 0 Then
            LicenceLocation = en_StorageType.Registre
        End If
        Dim MyForm As New FrmLicServ
        MyForm.FrmLicServ_Refresh()
        MyForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Needs both SBOComp and SBOApp. The company name and installation id shown come from the live
    ''' connection, not from the loaded licence.
    ''' </summary>
    Friend Shared Sub FrmLicense_Refresh(ByVal pFormUID As String)
        Dim SBOFrm As SAPbouiCOM.Form = SBOtools.SBOforms.Item(pFormUID)
        With SBOFrm.Items
            CType(.Item("lSociete").Specific, SAPbouiCOM.StaticText).Caption = SBOtools.SBOComp.CompanyName
            CType(.Item("lInstallNr").Specific, SAPbouiCOM.StaticText).Caption = SBOtools.SBOApp.Company.InstallationId
            CType(.Item("lNbUsers").Specific, SAPbouiCOM.StaticText).Caption = LicenseLib.NbUsers.ToString
            CType(.Item("lDateExpir").Specific, SAPbouiCOM.StaticText).Caption = Format(LicenseLib.ExpirationDate, "dd/MM/yyyy")
            ' Every status gets the &H80 colour first; only Valid overwrites it with &H8000.
            .Item("lStatus").ForeColor = &H80
            Select Case LicenseLib.Statut
                Case enLicenseStatut.Valid
                    ' Licence permanante
                    .Item("lStatus").ForeColor = &H8000 ' GREEN 
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Valide"
                Case enLicenseStatut.Empty
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Licence absente"
                Case enLicenseStatut.Corrupted
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Licence corrompue"
                Case enLicenseStatut.Expired
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Licence expirée"
                Case enLicenseStatut.InvalidInstallNr
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Numéro d'installation incorrect"
                Case enLicenseStatut.InvalidUser
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "L'utilisateur n'a pas de licence"
                Case enLicenseStatut.TooManyUsers
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "Licence affectée à trop d'utilisateurs"
                Case Else
                    CType(.Item("lStatus").Specific, SAPbouiCOM.StaticText).Caption = "-"
            End Select

        End With

        SBOFrm.Title = "Licence " & LicenseLib.AppName
    End Sub

    ''' <summary>
    ''' Creates the licence table, its five fields and the OUSR flag column for this application,
    ''' skipping each one that exists. Modif is only ever set to True, so the caller starts it at
    ''' False. Any Add failure throws with the company's last error text.
    ''' </summary>
    Public Shared Sub CheckInstall(ByRef Modif As Boolean)
        ' True si RAS

        Dim RetVal As Integer

        With SBOtools.SBOComp
            ' TTables
            If SBOtools.UDTExists("IXVINOR_Lic") = False Then
                Dim oUserTablesMD As SAPquadaTec.UserTablesMD
                oUserTablesMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)
                oUserTablesMD.TableName = "IXVINOR_Lic"
                oUserTablesMD.TableDescription = "Licences add-ons ZalteRen"
                oUserTablesMD.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject
                ' Add returns 0 on success; anything else throws before Modif is set.
                RetVal = oUserTablesMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer la table IXVINOR_Lic : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserTablesMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserTablesMD)
                Modif = True
            End If

            ' TFields
            If SBOtools.UDFExists("IXVINOR_Lic", "InstallNr") = False Then
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "IXVINOR_Lic"
                oUserFieldsMD.Name = "InstallNr"
                oUserFieldsMD.Description = "Numéro d'installation"
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                oUserFieldsMD.Size = 30
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ 'InstallNr' pour la table 'IXVINOR_Lic' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If
            If SBOtools.UDFExists("IXVINOR_Lic", "NbUsers") = False Then
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "IXVINOR_Lic"
                oUserFieldsMD.Name = "NbUsers"
                oUserFieldsMD.Description = "Nombre d'utilisateurs"
                ' NbUsers is a numeric quantity field and U_NbUsers is read back through GetVal.
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Numeric
                oUserFieldsMD.SubType = SAPquadaTec.BoFldSubTypes.st_Quantity
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ 'NbUsers' pour la table 'IXVINOR_Lic' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If
            If SBOtools.UDFExists("IXVINOR_Lic", "Expire") = False Then
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "IXVINOR_Lic"
                oUserFieldsMD.Name = "Expire"
                oUserFieldsMD.Description = "Date d'expiration"
                ' Expire is a date column, which is why LoadFromDB accepts the value either as a
                ' Date or as yyyyMMdd text.
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Date
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ 'Expire' pour la table 'IXVINOR_Lic' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If
            If SBOtools.UDFExists("IXVINOR_Lic", "Options") = False Then
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "IXVINOR_Lic"
                oUserFieldsMD.Name = "Options"
                oUserFieldsMD.Description = "Options"
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Memo
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ 'Options' pour la table 'IXVINOR_Lic' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If
            If SBOtools.UDFExists("IXVINOR_Lic", "Signature") = False Then
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "IXVINOR_Lic"
                oUserFieldsMD.Name = "Signature"
                oUserFieldsMD.Description = "Signature"
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Memo
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ 'Signature' pour la table 'IXVINOR_Lic' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If

            ' UFields
            If SBOtools.UDFExists("OUSR", _ZUName_sans_U) = False Then
                ' FieldName is alphanum (IXVINOR_LicIXVINOR_Monitor into 18 chars)) and multi-company
                Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                oUserFieldsMD = .GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                oUserFieldsMD.TableName = "OUSR"
                oUserFieldsMD.Name = _ZUName_sans_U
                oUserFieldsMD.Description = "Licence " & LicenseLib.AppName
                oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha : oUserFieldsMD.Size = 1
                ' The first value pair is committed with ValidValues.Add; the second is left in
                ' the current entry when the field is added.
                oUserFieldsMD.ValidValues.Value = "Y" : oUserFieldsMD.ValidValues.Description = "Activée" : oUserFieldsMD.ValidValues.Add()
                oUserFieldsMD.ValidValues.Value = "N" : oUserFieldsMD.ValidValues.Description = "Non activée"
                RetVal = oUserFieldsMD.Add
                If RetVal <> 0 Then Throw New Exception("Impossible de créer le champ '" & _ZUName_sans_U & "' pour la table 'OUSR' : " & .GetLastErrorDescription)
                If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                Modif = True
            End If
        End With

    End Sub


#End Region

#Region "http server connexion"

    ''' <summary>
    ''' Normalises the key: lowercase, no hyphens or spaces, i and l become 1, o becomes 0. Example:
    ''' "AB-Lo 1i" becomes "ab1011". The result is then fetched from the licence server and passed
    ''' to ImporteLicence.
    ''' </summary>
    Friend Shared Sub HttpGetLicense(pNumber As String)
        Try
            Dim Donnees As String
            Dim Tmp As String = pNumber.ToLower.Replace("-", "").Replace(" ", "").Replace("i", "1").Replace("l", "1").Replace("o", "0")

            ' GET on BaseURL plus "data/" plus the normalised key, with a 10-second timeout.
            Dim wr As HttpWebRequest = CType(WebRequest.Create(LicenseLib.BaseURL & "data/" & Tmp), HttpWebRequest)
            wr.Timeout = 10000
            Dim ws As HttpWebResponse = CType(wr.GetResponse(), HttpWebResponse)
            ' The response is read as ISO-8859-1 and trimmed before being parsed.
            Dim sr As New StreamReader(ws.GetResponseStream(), System.Text.Encoding.GetEncoding("iso-8859-1"))

            Donnees = sr.ReadToEnd.Trim

            ImporteLicence(Donnees)
        Catch ex As Exception
            ' Any error text containing "404" becomes "Numéro de licence invalide"; other errors
            ' are thrown again with only their message.
            If ex.Message.Contains("404") Then
                Throw New Exception("Numéro de licence invalide")
            Else
                Throw New Exception(ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request from the e-mail, application name, company name, installation id and d=Y
    ''' or d=N. It returns True only when the trimmed reply is exactly "Ok". It needs both a company
    ''' and a UI connection.
    ''' </summary>
    Friend Shared Function SndDemande(ByVal EMail As String, Optional ByVal Demo As Boolean = False) As Boolean
        Dim wr As HttpWebRequest
        Dim sr As StreamReader
        Dim ws As HttpWebResponse
        Dim TmpS As String
        Dim Donnees As String
        ' The values are put into the URL as they are.
        TmpS = LicenseLib.BaseURL & "reqlic.php?e=" & EMail & "&a=" & LicenseLib.AppName & "&c=" & SBOtools.SBOComp.CompanyName & "&i=" & SBOtools.SBOApp.Company.InstallationId & "&d="
        If Demo = True Then
            TmpS = TmpS & "Y"
        Else
            TmpS = TmpS & "N"
        End If

        wr = WebRequest.Create(TmpS)
        wr.Timeout = 10000
        ws = wr.GetResponse()
        sr = New StreamReader(ws.GetResponseStream())

        Donnees = sr.ReadToEnd.Trim

        SndDemande = (Donnees = "Ok")

    End Function

    ''' <summary>
    ''' Same request as SndDemande, but with c=* and a caller-supplied installation id, so it needs
    ''' no company or UI connection.
    ''' </summary>
    Friend Shared Function SndServiceDemande(ByVal EMail As String, ByVal installationId As String, Optional ByVal Demo As Boolean = False) As Boolean
        Dim wr As HttpWebRequest
        Dim sr As StreamReader
        Dim ws As HttpWebResponse
        Dim TmpS As String
        Dim Donnees As String
        TmpS = LicenseLib.BaseURL & "reqlic.php?e=" & EMail & "&a=" & LicenseLib.AppName & "&c=*&i=" & installationId & "&d="
        If Demo = True Then
            TmpS = TmpS & "Y"
        Else
            TmpS = TmpS & "N"
        End If

        wr = WebRequest.Create(TmpS)
        wr.Timeout = 10000
        ws = wr.GetResponse()
        sr = New StreamReader(ws.GetResponseStream())

        Donnees = sr.ReadToEnd.Trim

        SndServiceDemande = (Donnees = "Ok")

    End Function

#End Region

#Region "Gestion du formulaire Licence"

    ''' <summary>
    ''' Reacts only after the action (BeforeAction False). Clicks are routed by item UID, and item
    ''' "2" or closing the form ends the Windows Forms message loop.
    ''' </summary>
    Public Shared Sub FrmLicense_ItemEvent(ByVal pFormUID As String, ByRef pEvent As SAPbouiCOM.ItemEvent, ByRef pBubbleEvent As Boolean)
        ' Gestion du formulaire
        If Not pEvent.BeforeAction Then
            If pEvent.EventType = SAPbouiCOM.BoEventTypes.et_CLICK Then
                If pEvent.ItemUID = "bActiver" Then
                    bValider_Click(pFormUID)
                End If
                If pEvent.ItemUID = "bParcourir" Then
                    bParcourir_Click(pFormUID)
                End If
                If pEvent.ItemUID = "bImporter" Then
                    bImporter_Click(pFormUID)
                End If
                If pEvent.ItemUID = "bDemande" Then
                    bDemande_Click(pFormUID)
                End If
                If pEvent.ItemUID = "bDemo" Then
                    bDemo_Click(pFormUID)
                End If
                If pEvent.ItemUID = "2" Then
                    ' Application.Exit ends the Windows Forms message loop of this process.
                    System.Windows.Forms.Application.Exit()
                End If
            End If
            If pEvent.EventType = SAPbouiCOM.BoEventTypes.et_FORM_CLOSE Then
                System.Windows.Forms.Application.Exit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A key shorter than 32 characters is rejected before any request. A longer key is fetched,
    ''' then the form is refreshed and CheckLicense runs through VerifieImport.
    ''' </summary>
    Private Shared Sub bValider_Click(pFormUID As String)
        Dim Tmp As String

        Try
            Dim Frm As SAPbouiCOM.Form = SBOtools.SBOforms.Item(pFormUID)
            Dim Items As SAPbouiCOM.Items = Frm.Items
            Tmp = CType(Items.Item("tLicNumber").Specific, SAPbouiCOM.EditText).Value
            If Tmp.Length < 32 Then
                SBOtools.SBOApp.MessageBox("Numéro de licence invalide", 1)
            Else
                ' The saved copy goes where LicenceLocation points, which ShowFrmLicense set to
                ' Database when nothing had chosen a storage.
                LorriNo.LicenseLib.HttpGetLicense(Tmp)
                LorriNo.LicenseLib.FrmLicense_Refresh(pFormUID)
                LorriNo.LicenseLib.VerifieImport()
            End If
        Catch ex As Exception
            SBOtools.SBOApp.MessageBox(ex.Message, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a hint bubble, then the file dialog, and writes the chosen path into tLicFile for
    ''' bImporter_Click to read.
    ''' </summary>
    Private Shared Sub bParcourir_Click(pFormUID As String)

        Dim FileName As System.Windows.Forms.OpenFileDialog
        Dim FrmInfo As New frmMessageBulle

        FrmInfo.frmMessageBulle_Load(Nothing, Nothing)
        FrmInfo.OpaciteNominale = 128
        FrmInfo.SetOpacite(0)
        FrmInfo.Top = Screen.PrimaryScreen.WorkingArea.Height - FrmInfo.Height - 100
        FrmInfo.Left = ((Screen.PrimaryScreen.WorkingArea.Width - FrmInfo.Width) / 2) - 200
        FrmInfo.SetInfos("Veuillez sélectionner le fichier de licence")
        FrmInfo.BackGround_Move((Screen.PrimaryScreen.WorkingArea.Width - FrmInfo.Width) / 2, Screen.PrimaryScreen.WorkingArea.Height - FrmInfo.Height - 100, 3)
        FrmInfo.GoUp()
        FrmInfo.TopMost = True
        FrmInfo.Show()
        ' 91 passes of about 10 ms each pump messages for roughly 0.9 seconds, so the bubble is
        ' drawn before the modal dialog blocks the thread.
        For I As Integer = 0 To 90
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next


        FileName = New System.Windows.Forms.OpenFileDialog
        FileName.Title = "Sélectionner le fichier de licence"
        FileName.Filter = "Tous les fichiers (*.*)|*.*"
        FileName.AutoUpgradeEnabled = False
        If FileName.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim Frm As SAPbouiCOM.Form = SBOtools.SBOforms.Item(pFormUID)
            Dim Items As SAPbouiCOM.Items = Frm.Items
            CType(Items.Item("tLicFile").Specific, SAPbouiCOM.EditText).Value = FileName.FileName
            ' The dialog is disposed only when the user picks a file with OK.
            FileName.Dispose()
        End If
        FrmInfo.GoAway()

    End Sub

    ''' <summary>
    ''' Reads the file named in tLicFile, then imports, refreshes and verifies in the same order as
    ''' bValider_Click; any error is shown in a message box.
    ''' </summary>
    Private Shared Sub bImporter_Click(pFormUID As String)
        Dim Donnees As String
        Dim Frm As SAPbouiCOM.Form

        Try
            Frm = SBOtools.SBOforms.Item(pFormUID)
            Dim Items As SAPbouiCOM.Items = Frm.Items
            Donnees = ObsaTix.Objets.FileRead(CType(Items.Item("tLicFile").Specific, SAPbouiCOM.EditText).Value, False, True, Nothing, True)

            LorriNo.LicenseLib.ImporteLicence(Donnees)
            LorriNo.LicenseLib.FrmLicense_Refresh(pFormUID)
            LorriNo.LicenseLib.VerifieImport()
        Catch ex As Exception
            SBOtools.SBOApp.MessageBox(ex.Message, 1)
        End Try

    End Sub

    Private Shared Sub bDemande_Click(pFormUID As String)
        Dim Tmp As String
        Dim Frm As SAPbouiCOM.Form
        Try
            Frm = SBOtools.SBOforms.Item(pFormUID)
            Dim Items As SAPbouiCOM.Items = Frm.Items
            Tmp = CType(Items.Item("tEmailDmd").Specific, SAPbouiCOM.EditText).Value
            ' Accepts any text containing both "@" and "." (And evaluates both sides). Anything
            ' else is refused before a request is sent.
            If Tmp.Contains("@") And Tmp.Contains(".") Then
                If LicenseLib.SndDemande(Tmp) Then
                    SBOtools.SBOApp.MessageBox("Demande envoyée.", 1)
                Else
                    SBOtools.SBOApp.MessageBox("Une erreur s'est produite lors de la demande.", 1)
                End If
            Else
                SBOtools.SBOApp.MessageBox("Adresse email incorrecte.", 1)
            End If
        Catch ex As Exception
            SBOtools.SBOApp.MessageBox("Un exception s'est produite lors de la demande : " & ex.Message, 1)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as bDemande_Click, but it reads tEMailDemo and sends the demo flag as True.
    ''' </summary>
    Private Shared Sub bDemo_Click(pFormUID As String)
        Dim Tmp As String
        Dim Frm As SAPbouiCOM.Form
        Try
            Frm = SBOtools.SBOforms.Item(pFormUID)
            Dim Items As SAPbouiCOM.Items = Frm.Items
            Tmp = CType(Items.Item("tEMailDemo").Specific, SAPbouiCOM.EditText).Value
            If Tmp.Contains("@") And Tmp.Contains(".") Then
                If LicenseLib.SndDemande(Tmp, True) Then
                    SBOtools.SBOApp.MessageBox("Demande envoyée.", 1)
                Else
                    SBOtools.SBOApp.MessageBox("Une erreur s'est produite lors de la demande.", 1)
                End If
            Else
                SBOtools.SBOApp.MessageBox("Adresse email incorrecte.", 1)
            End If
        Catch ex As Exception
            SBOtools.SBOApp.MessageBox("Une exception s'est produite lors de la demande : " & ex.Message, 1)
        End Try

    End Sub
#End Region

End Class
