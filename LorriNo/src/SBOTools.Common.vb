Partial Public Class SBOTools

    ' Connexions UI et DI partagées (affectées par Connect, ConnectOnlyUI, clsExtensionBase ou l'appelant)
    Private Shared WithEvents _SBOapp As SAPbouiCOM.Application
    ''' <summary>Application UI connectée ; UI.SBOApp la suit, et ses événements vont aux gestionnaires de UI.</summary>
    Public Shared Property SBOapp As SAPbouiCOM.Application
        Get
            Return _SBOapp
        End Get
        Set(value As SAPbouiCOM.Application)
            _SBOapp = value
            UI.SBOApp = value
        End Set
    End Property
    Public Shared SBOcomp As SAPquadaTec.Company

    ''' <summary>
    ''' Formulaire actif du client SAP ; Nothing sans connexion UI.
    ''' </summary>
    Public Shared ReadOnly Property SboActiveForm As SAPbouiCOM.Form
        Get
            If SBOapp Is Nothing Then Return Nothing
            Return SBOapp.Forms.ActiveForm
        End Get
    End Property

    ' Niveaux de log (AddLog garde les niveaux <= LogLevel)
    Public Enum SBOlogLevel
        SBOlvl_DEBUG = 6
    End Enum

    Public Enum SboLogType
        MESSAGE_ERREUR = 0
    End Enum

    ''' <summary>
    ''' Ecrit dans le journal d'événements Windows (source SBOTools) ; un journal indisponible est ignoré.
    ''' </summary>
    Public Shared Sub AddEventLog(ByVal pMessage As String, ByVal pType As EventLogEntryType)
        Try
            EventLog.WriteEntry("SBOTools", pMessage, pType)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Crée la table IXVINOR_SBOTSQL (U_SQLLogin, U_SQLPass) si elle n'existe pas.
    ''' False si une création échoue (voir SBOcomp.GetLastErrorDescription).
    ''' </summary>
    Public Shared Function InitIXVINOR_SBOTSQL() As Boolean
        Return InitTableAlpha("IXVINOR_SBOTSQL", "Connexion SQL", {"SQLLogin", "Login SQL"}, {"SQLPass", "Mot de passe SQL"})
    End Function

    ''' <summary>
    ''' Crée la table IXVINOR_SBOTALTCNXPRM (U_UserSAP, U_PassSAP) des connexions alternatives de
    ''' ConnectSboAlt si elle n'existe pas. False si une création échoue (voir SBOcomp.GetLastErrorDescription).
    ''' </summary>
    Public Shared Function InitIXVINOR_SBOTALTCNXPRM() As Boolean
        Return InitTableAlpha("IXVINOR_SBOTALTCNXPRM", "Connexions alternatives", {"UserSAP", "Utilisateur SAP"}, {"PassSAP", "Mot de passe SAP"})
    End Function

    ''' <summary>Crée la table pTableName sans objet et ses champs alphanumériques (nom, description) si elle n'existe pas.</summary>
    Private Shared Function InitTableAlpha(pTableName As String, pDescription As String, ParamArray pChamps As String()()) As Boolean
        If UDTExists(pTableName) Then Return True

        Dim oUserTablesMD As SAPquadaTec.UserTablesMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)
        oUserTablesMD.TableName = pTableName
        oUserTablesMD.TableDescription = pDescription
        oUserTablesMD.TableType = SAPquadaTec.BoUTBTableType.bott_NoObject
        Dim eRetour As Integer = oUserTablesMD.Add()
        If eRetour <> 0 Then Return False

        For Each sChamp As String() In pChamps
            Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            oUserFieldsMD.TableName = pTableName
            oUserFieldsMD.Name = sChamp(0)
            oUserFieldsMD.Description = sChamp(1)
            oUserFieldsMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
            oUserFieldsMD.EditSize = 254
            eRetour = oUserFieldsMD.Add()
            If eRetour <> 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copie la ressource intégrée pFileName (frmSelect.srf, resObjectTypesNames.txt...) dans %TEMP%
    ''' et renvoie le chemin du fichier.
    ''' </summary>
    Public Shared Function GetEmbeddedFile(ByVal pFileName As String) As String
        Dim oAsm As Reflection.Assembly = GetType(SBOTools).Assembly
        Dim sRes As String = oAsm.GetManifestResourceNames().FirstOrDefault(Function(n) n.EndsWith("." & pFileName, StringComparison.OrdinalIgnoreCase))
        If sRes Is Nothing Then Throw New IO.FileNotFoundException("Ressource intégrée introuvable : " & pFileName)

        Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), oAsm.GetName().Name & "_" & pFileName)
        Using sIn As IO.Stream = oAsm.GetManifestResourceStream(sRes), sOut As IO.FileStream = IO.File.Create(sPath)
            sIn.CopyTo(sOut)
        End Using
        Return sPath
    End Function

    ''' <summary>
    ''' Boîte de message Windows, affichée à la création (SetMessageBox).
    ''' </summary>
    Public Class MessageBox
        Public Result As DialogResult

        Public Sub New(ByVal pMessage As String, ByVal pTitre As String)
            Result = System.Windows.Forms.MessageBox.Show(pMessage, pTitre)
        End Sub
    End Class

    Partial Public Class UI
        ''' <summary>
        ''' CFL gérée automatiquement : la première valeur choisie est recopiée dans la UserDataSource
        ''' liée à l'item (comme pour le mode PCL de SBOapp_ItemEvent).
        ''' </summary>
        Private Shared Sub ManageCFLEvent(ByVal pVal As SAPbouiCOM.ItemEvent)
            Dim oDT As SAPbouiCOM.DataTable = CType(pVal, SAPbouiCOM.ChooseFromListEvent).SelectedObjects
            If oDT Is Nothing OrElse oDT.Rows.Count = 0 Then Exit Sub

            Dim oForm As SAPbouiCOM.Form = SBOTools.SBOforms.Item(pVal.FormUID)
            Dim oEdit As Object = oForm.Items.Item(pVal.ItemUID).Specific
            If oEdit.DataBind.DataBound AndAlso oEdit.DataBind.TableName = "" Then
                oForm.DataSources.UserDataSources.Item(oEdit.DataBind.Alias).ValueEx = GetStr(oDT.GetValue(0, 0), False)
            End If
        End Sub
    End Class

End Class

''' <summary>
''' Types de message de AddLog (niveau : 0 erreur, 1 avertissement).
''' </summary>
Public Module Constantes
    Public Enum TYPE_MESSAGE
        ERREUR = 0
        WARNING = 1
    End Enum
End Module
