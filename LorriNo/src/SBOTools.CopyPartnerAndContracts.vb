Imports LorriNo.Constantes
Imports LorriNo.ConstantesTraduction

Imports System.Windows.Forms
Imports System.Web
Imports SAPquadaTec
Imports System
Imports System.Reflection
Imports System.Math
Imports SAPbouiCOM
Imports System.Collections
Imports System.Xml
Imports System.Diagnostics
Imports System.Security.Cryptography
Imports LorriNo.MG_SBOTools

Partial Public Class SBOTools


    Public Shared oItemGroupsDeLink As Integer


#Region "FuncCopy"

#Region "Check Functions"


    ''' <summary>
    ''' Returns the zero-based index of the first destination line whose compared properties equal
    ''' the source's, or -1 when none match or the interface has no Count property.
    ''' </summary>
    Public Shared Function checkAllLines(ByRef pObjectSource As Object, ByRef pObjectDest As Object, ByVal pTypeObjSBO As String, ByVal exlusions As System.Collections.ArrayList) As Integer
        ' Recherche si une des lignes du destinataire est exactement la même que celle de la source (ou passe au travers des erreurs si une line est dans le désordre - aléatoire)
        ' Retour : La ligne trouvée sans erreur 
        ' -1 si pas de ligne OK
        '
        ' NON TESTE

        Dim i As Integer
        Dim j As New Object
        Dim isOk As Boolean

        Dim pObjectDest_Type As Type
        Dim pObjectInterface_Type As Type

        ' One-element argument array for SetCurrentLine, reused on every pass with the new index.
        j = New Object(0) {}

        pObjectDest_Type = Type.GetType("SAPquadaTec." & pTypeObjSBO & ",Interop.SAPquadaTec", False, True)

        pObjectInterface_Type = pObjectDest_Type.GetInterface("I" & pTypeObjSBO)
        If pObjectInterface_Type.GetProperty("Count") Is Nothing Then
            Return -1
        End If

        For i = 1 To pObjectInterface_Type.GetProperty("Count").GetValue(pObjectDest, Nothing)
            ' On parcours toutes les lignes du destinataire
            j(0) = i - 1
            isOk = True

            pObjectInterface_Type.GetMethod("SetCurrentLine").Invoke(pObjectDest, j)

            For Each pinfo As Reflection.PropertyInfo In pObjectInterface_Type.GetProperties

                ' Compares only writable properties whose type is not a SAPquadaTec sub-object;
                ' SAPquadaTec.Bo* enum properties are still compared, and names in exlusions are
                ' skipped.
                If Not (pinfo.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not pinfo.PropertyType.ToString.StartsWith("SAPquadaTec.Bo")) And pinfo.CanWrite And Not exlusions.Contains(pinfo.Name) Then
                    ' Teste si tout est identique
                    Try
                        ' A property that throws when read is ignored rather than counted as a
                        ' difference, so a line can match even when some values could not be
                        ' compared. The source is read at its current line and is never
                        ' repositioned.
                        If pObjectInterface_Type.GetProperty(pinfo.Name).GetValue(pObjectDest, Nothing) <> pObjectInterface_Type.GetProperty(pinfo.Name).GetValue(pObjectSource, Nothing) Then
                            ' Erreur
                            isOk = False
                        End If
                    Catch

                    End Try
                End If

            Next

            ' The first matching line wins: when several lines are identical, the lowest index is
            ' returned.
            If isOk Then
                ' on a trouver une ligne qui répond à la question
                Return i - 1
            End If

        Next

        Return -1

    End Function

#End Region

#Region "BP"
    ''' <summary>
    ''' The source defaults to SBOcomp, and the destination defaults to the source, so with no
    ''' companies given the copy stays in the same database. Returns an unsaved object, or Nothing
    ''' with LastErrorNum, LastErrorString and LastErrorSource set.
    ''' </summary>
    Public Shared Function CopyBusinessPartner(ByVal pBusinessPartner As BusinessPartners, Optional ByRef pSBOCompSource As SAPquadaTec.Company = Nothing, Optional ByRef pSBOCompDestination As SAPquadaTec.Company = Nothing) As BusinessPartners
        ' Permet de copier une affaire
        '
        ' Retour  : Un pointeur sur l'objet copié


        Dim oXmlDocument As New XmlDocument
        Dim oBP_Dest As BusinessPartners

        Try


            If pSBOCompSource Is Nothing Then pSBOCompSource = SBOcomp
            If pSBOCompDestination Is Nothing Then pSBOCompDestination = pSBOCompSource

            ' Init du BO destination
            oBP_Dest = pSBOCompDestination.GetBusinessObject(BoObjectTypes.oBusinessPartners)

            ' //////////////////////////
            ' Init du flux Source
            ' //////////////////////////

            pSBOCompSource.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
            ' Export mode must be set on the source company before GetAsXML, because it decides
            ' the XML format produced.
            pSBOCompSource.XMLAsString = True

            oXmlDocument.InnerXml = ObsaTix.Objets.StrCleanInnerXML(pBusinessPartner.GetAsXML, False)

            XMLRemoveReadOnly(oXmlDocument, "BusinessPartners", "/BOM/BO", Nothing)
            ' Suppression des clés générées sur Businesspartners (Bug de la V8 à la MaJ)
            If pSBOCompDestination.Version > 882000 Then
                ' Series is removed so it is not imported onto the destination partner.
                oXmlDocument.SelectSingleNode("//BOM/BO/BusinessPartners/row").RemoveChild(oXmlDocument.SelectSingleNode("//BOM/BO/BusinessPartners/row/Series"))

            End If

            ' On a un bug si l'affaire destination est en version 8.82 => C'est moche !
            If LastErrorNum = 0 Then
                'Les donnees eclates sont ajoutees au flux 

                oXmlDocument.Save(My.Computer.FileSystem.SpecialDirectories.Temp & "\tmp_import.xml")
                ' After 8.81 the XML string is read into the existing object. Older versions build
                ' a new object from the temp file saved just above, which replaces oBP_Dest.
                If pSBOCompDestination.Version > 881000 Then
                    ' Charge le flux dans l'objet destination
                    pSBOCompDestination.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
                    pSBOCompDestination.XMLAsString = True
                    oBP_Dest.Browser.ReadXml(ObsaTix.Objets.StrCleanInnerXMLForDIAPI(oXmlDocument.OuterXml), 0)
                Else
                    oBP_Dest = pSBOCompDestination.GetBusinessObjectFromXML(My.Computer.FileSystem.SpecialDirectories.Temp & "\tmp_import.xml", 0)

                End If
            End If


            ' FIN V540
            Return oBP_Dest


        Catch ex As Exception
            ' The XML that failed is written to CopyFailed.xml in the temp folder and replaces the
            ' file from any earlier failure.
            oXmlDocument.Save(My.Computer.FileSystem.SpecialDirectories.Temp & "\CopyFailed.xml")
            LastErrorNum = -1
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            Return Nothing

        End Try

    End Function
#End Region

#Region "FE"
    ''' <summary>
    ''' Source and destination are both SBOcomp. On failure only LastErrorString and LastErrorSource
    ''' are set; LastErrorNum is left as it was.
    ''' </summary>
    Public Shared Function CopyCustomerEquipmentCards(ByVal pCustomerEquipmentCards As CustomerEquipmentCards) As CustomerEquipmentCards
        ' Permet de copier une fiche équipement "core function"
        '
        ' Retour  : Un pointeur sur l'objet copié

        Dim oXmlDocument As Xml.XmlDocument
        Dim oCustomerEquipmentCards_Dest As CustomerEquipmentCards

        Try

            ' Init du flux Source
            oXmlDocument = New Xml.XmlDocument

            ' Init du BO destination
            oCustomerEquipmentCards_Dest = SBOcomp.GetBusinessObject(BoObjectTypes.oCustomerEquipmentCards)

            SBOcomp.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
            SBOcomp.XMLAsString = True

            oXmlDocument.InnerXml = ObsaTix.Objets.StrCleanInnerXML(pCustomerEquipmentCards.GetAsXML, False)

            ' EXPLICATION :
            ' Enleve les infos en read only... ce qui peut poser probleme lorsque l'est ecrit (erreur interne)
            ' Exemple de clause pour identifier les infos en readOnly : "oXmlDocument.SelectSingleNode("//" & pinfo.Name) IsNot Nothing"
            Dim gettingAttribute2 As System.Type

            gettingAttribute2 = System.Type.GetType("SAPquadaTec.CustomerEquipmentCards,Interop.SAPquadaTec", False, True)

            ' Each property the interface exposes as read-only has its XML element removed from
            ' the row before the load.
            For Each pinfo As Reflection.PropertyInfo In gettingAttribute2.GetInterface("ICustomerEquipmentCards").GetProperties
                If Not pinfo.CanWrite Then
                    If oXmlDocument.SelectSingleNode("/BOM/BO/CustomerEquipmentCards/row").SelectSingleNode(pinfo.Name) IsNot Nothing Then
                        oXmlDocument.SelectSingleNode("/BOM/BO/CustomerEquipmentCards/row").RemoveChild(oXmlDocument.SelectSingleNode("/BOM/BO/CustomerEquipmentCards/row/" & pinfo.Name))
                    End If

                End If
            Next

            ' Charge le flux dans l'objet destination
            oCustomerEquipmentCards_Dest.Browser.ReadXml(ObsaTix.Objets.StrCleanInnerXMLForDIAPI(oXmlDocument.OuterXml), 0)

            ' FIN V540
            Return oCustomerEquipmentCards_Dest


        Catch ex As Exception
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            Return Nothing

        End Try

    End Function
#End Region

#Region "CS"

    ''' <summary>
    ''' Works like CopyCustomerEquipmentCards: same company, read-only elements stripped, and the
    ''' returned object is not saved.
    ''' </summary>
    Public Shared Function CopyServiceContracts(ByVal pServiceContracts As ServiceContracts) As ServiceContracts
        ' Permet de copier un contrat de maintenance
        '
        ' Retour  : Un pointeur sur l'objet copié
        '
        ' NON TESTE

        Dim oXmlDocument As Xml.XmlDocument
        Dim oServiceContracts_Dest As ServiceContracts

        Try

            ' Init du flux Source
            oXmlDocument = New Xml.XmlDocument

            ' Init du BO destination
            oServiceContracts_Dest = SBOcomp.GetBusinessObject(BoObjectTypes.oServiceContracts)

            SBOcomp.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
            SBOcomp.XMLAsString = True

            oXmlDocument.InnerXml = ObsaTix.Objets.StrCleanInnerXML(pServiceContracts.GetAsXML, False)

            ' EXPLICATION :
            ' Enleve les infos en read only... ce qui peut poser probleme lorsque l'est ecrit (erreur interne)
            ' Exemple de clause pour identifier les infos en readOnly : "oXmlDocument.SelectSingleNode("//" & pinfo.Name) IsNot Nothing"
            Dim gettingAttribute2 As System.Type

            gettingAttribute2 = System.Type.GetType("SAPquadaTec.ServiceContracts,Interop.SAPquadaTec", False, True)

            For Each pinfo As Reflection.PropertyInfo In gettingAttribute2.GetInterface("IServiceContracts").GetProperties
                If Not pinfo.CanWrite Then
                    If oXmlDocument.SelectSingleNode("/BOM/BO/ServiceContracts/row").SelectSingleNode(pinfo.Name) IsNot Nothing Then
                        oXmlDocument.SelectSingleNode("/BOM/BO/ServiceContracts/row").RemoveChild(oXmlDocument.SelectSingleNode("/BOM/BO/ServiceContracts/row/" & pinfo.Name))
                    End If

                End If
            Next

            ' Charge le flux dans l'objet destination
            oServiceContracts_Dest.Browser.ReadXml(ObsaTix.Objets.StrCleanInnerXMLForDIAPI(oXmlDocument.OuterXml), 0)

            ' FIN V540
            Return oServiceContracts_Dest


        Catch ex As Exception
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Copies header fields only. Lines, user fields and the business partner are not touched, and
    ''' neither argument is reassigned.
    ''' </summary>
    Public Shared Sub CopyInfosOfCS(ByRef CSSource As ServiceContracts, ByRef CSDestination As ServiceContracts)

        ' Rempli les information du contrat de maintenace à partir de la source
        CSDestination.Description = CSSource.Description
        CSDestination.ContractType = CSSource.ContractType
        CSDestination.EndDate = CSSource.EndDate
        CSDestination.FridayEnabled = CSSource.FridayEnabled
        CSDestination.FridayEnd = CSSource.FridayEnd
        CSDestination.FridayStart = CSSource.FridayStart
        CSDestination.IncludeHolidays = CSSource.IncludeHolidays
        CSDestination.IncludeLabor = CSSource.IncludeLabor
        CSDestination.IncludeParts = CSSource.IncludeParts
        CSDestination.IncludeTravel = CSSource.IncludeTravel
        CSDestination.MondayEnabled = CSSource.MondayEnabled
        CSDestination.MondayEnd = CSSource.MondayEnd
        CSDestination.MondayStart = CSSource.MondayStart
        CSDestination.ReminderTime = CSSource.ReminderTime
        CSDestination.RemindUnit = CSSource.RemindUnit
        CSDestination.Renewal = CSSource.Renewal
        CSDestination.ResolutionTime = CSSource.ResolutionTime
        CSDestination.ResolutionUnit = CSSource.ResolutionUnit
        CSDestination.ResponseTime = CSSource.ResponseTime
        CSDestination.ResponseUnit = CSSource.ResponseUnit
        CSDestination.SaturdayEnabled = CSSource.SaturdayEnabled
        CSDestination.SaturdayEnd = CSSource.SaturdayEnd
        CSDestination.SaturdayStart = CSSource.SaturdayStart
        CSDestination.ServiceType = CSSource.ServiceType
        CSDestination.Status = CSSource.Status
        CSDestination.StartDate = CSSource.StartDate
        CSDestination.SundayEnabled = CSSource.SundayEnabled
        CSDestination.SundayEnd = CSSource.SundayEnd
        CSDestination.SundayStart = CSSource.SundayStart
        CSDestination.TerminationDate = CSSource.TerminationDate
        CSDestination.ThursdayEnabled = CSSource.ThursdayEnabled
        CSDestination.ThursdayEnd = CSSource.ThursdayEnd
        CSDestination.ThursdayStart = CSSource.ThursdayStart
        CSDestination.TuesdayEnabled = CSSource.TuesdayEnabled
        CSDestination.TuesdayEnd = CSSource.TuesdayEnd
        CSDestination.TuesdayStart = CSSource.TuesdayStart
        CSDestination.WednesdayEnabled = CSSource.WednesdayEnabled
        CSDestination.WednesdayEnd = CSSource.WednesdayEnd
        CSDestination.WednesdayStart = CSSource.WednesdayStart

    End Sub

    ''' <summary>
    ''' Returns False when the contract cannot be read, and True without any backup when it is
    ''' already an item-group or customer contract. pContractID must convert with CInt.
    ''' </summary>
    Public Shared Function UnLinkServiceContract(ByVal pContractID As String) As Boolean
        ' Délie un contrat de maintenance pour le passer à un groupe d'article
        ' Conserve toutes les infos dans une collection globale afin de la relinker ensuite.

        LastErrorSource = "UnLinkServiceContract"

        Dim oRs As Recordset
        Dim oContract As ServiceContracts
        Dim structBackupServiceContract As structBackupLinkServiceContract
        Dim structBackupServiceContract_line As structBackupLinkServiceContract_Line

        Dim oField As SAPquadaTec.Field
        Dim i As Integer

        oRs = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)

        AddLog("SBOTools:UnLinkServiceContract(" & pContractID.ToString & ")", TYPE_MESSAGE.WARNING)

        oContract = SBOcomp.GetBusinessObject(BoObjectTypes.oServiceContracts)
        If oContract.GetByKey(CInt(pContractID)) = False Then
            LastErrorNum = -1
            LastErrorString = "Contrat N°" & pContractID.ToString & " introuvable ou inaccessible"
            If Runtime.InteropServices.Marshal.IsComObject(oRs) Then Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
            If Runtime.InteropServices.Marshal.IsComObject(oContract) Then Runtime.InteropServices.Marshal.ReleaseComObject(oContract)
            Return False
        End If

        ' Vérife qu'il est en FE
        If oContract.ContractType = BoContractTypes.ct_ItemGroup = True Or oContract.ContractType = BoContractTypes.ct_Customer = True Then
            AddLog("SBOTools:UnLinkServiceContract(" & pContractID.ToString & ") : Contrat déjà de type groupe d'article ou client ; délinkage inutile", TYPE_MESSAGE.WARNING)
            If Runtime.InteropServices.Marshal.IsComObject(oRs) Then Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
            If Runtime.InteropServices.Marshal.IsComObject(oContract) Then Runtime.InteropServices.Marshal.ReleaseComObject(oContract)
            Return True
        End If


        ' BACKUP DES INFOS
        structBackupServiceContract.ContractID = CInt(pContractID)
        structBackupServiceContract.ContractType = oContract.ContractType
        structBackupServiceContract.ContractLines = New Collection

        ' Déclanche une erreur si propriété non renseigné ... a voir
        If oContract.Lines.Count > 0 Then
            For i = 0 To (oContract.Lines.Count - 1)
                structBackupServiceContract_line = New structBackupLinkServiceContract_Line
                oContract.Lines.SetCurrentLine(i)
                structBackupServiceContract_line.InternalSerialNum = oContract.Lines.InternalSerialNum
                structBackupServiceContract_line.ManufacturerSerialNum = oContract.Lines.ManufacturerSerialNum
                structBackupServiceContract_line.ItemCode = oContract.Lines.ItemCode
                structBackupServiceContract_line.StartDate = oContract.Lines.StartDate
                structBackupServiceContract_line.TerminationDate = oContract.Lines.TerminationDate
                structBackupServiceContract_line.EndDate = oContract.Lines.EndDate
                For Each oField In oContract.Lines.UserFields.Fields
                    ' The hashtable is created only when a line has at least one user field;
                    ' otherwise Userfields stays Nothing.
                    If structBackupServiceContract_line.Userfields Is Nothing Then structBackupServiceContract_line.Userfields = New Hashtable

                    structBackupServiceContract_line.Userfields.Add(oField.Name, oField.Value)
                Next
                ' Each line keeps its serial numbers, item code, dates and user-field name/value
                ' pairs so that it can be linked again later.
                structBackupServiceContract.ContractLines.Add(structBackupServiceContract_line)
            Next
        Else
            AddLog("SBOTools:UnLinkServiceContract(" & pContractID.ToString & ") : Infos : Aucune FE à délinker, le contrat sera simplement passé en type ""groupe d'articles""", TYPE_MESSAGE.WARNING)
        End If

        ' AU TRAVAIL
        ' A backup left by an earlier call whose update failed is replaced rather than added twice.
        If colBackupLinkServiceContract.Contains(pContractID.ToString()) Then colBackupLinkServiceContract.Remove(pContractID.ToString())
        colBackupLinkServiceContract.Add(structBackupServiceContract, pContractID.ToString()) ' Ajout du contrat à la collection pour traitement ultérieur

        ' The type and the item group of every line must be set before Update. oItemGroupsDeLink
        ' must hold the target group beforehand.
        oContract.ContractType = BoContractTypes.ct_ItemGroup

        For i = 0 To (oContract.Lines.Count - 1)
            oContract.Lines.SetCurrentLine(i)
            oContract.Lines.ItemGroup = oItemGroupsDeLink
        Next

        oContract.Update()

        ' The SQL cleanup runs only after the DI update succeeded. It blanks the equipment columns
        ' of CTR1 for this contract, then deletes every row with Line greater than 1. CInt turns
        ' the ID back into digits before it goes into the query text.
        If SBOcomp.GetLastErrorCode = 0 Then
            ' On vide les données liées aux fiches équipements dans la table CTR1
            oRs.DoQuery("Update ""CTR1"" set ""ManufSN""=null, ""InternalSN""=null, ""ItemCode""=Null,""ItemName""=null,""InsID""=null WHERE ""ContractID""=" & CInt(pContractID).ToString)
            ' On supprime toutes les lignes d'ordre > 1
            oRs.DoQuery("DELETE FROM ""CTR1"" WHERE ""ContractID""=" & CInt(pContractID).ToString & " and Line>1")

            AddLog("SBOTools:UnLinkServiceContract(" & pContractID.ToString & ") Ok", TYPE_MESSAGE.WARNING)

            If Runtime.InteropServices.Marshal.IsComObject(oRs) Then Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
            If Runtime.InteropServices.Marshal.IsComObject(oContract) Then Runtime.InteropServices.Marshal.ReleaseComObject(oContract)
            Return True
        Else
            ' GetLastError fills LastErrorNum and LastErrorString from the DI API's last failure.
            SBOcomp.GetLastError(LastErrorNum, LastErrorString)
            LastErrorSource = "UnLinkServiceContract"

            AddLog("SBOTools:UnLinkServiceContract(" & pContractID.ToString & ") FAILED : " & LastErrorString, TYPE_MESSAGE.ERREUR)

            If Runtime.InteropServices.Marshal.IsComObject(oRs) Then Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
            If Runtime.InteropServices.Marshal.IsComObject(oContract) Then Runtime.InteropServices.Marshal.ReleaseComObject(oContract)

            Return False
        End If

    End Function

#End Region

#End Region

End Class
