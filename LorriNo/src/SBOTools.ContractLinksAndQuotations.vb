' Unlinks service contracts from a customer equipment card and later restores them, and updates or
' copies sales quotations. Unlinking stores what is needed to restore in the shared collections
' colBackupLinkServiceContract and colBackupLinkCustomerEquipmentCard, so a relink works only
' after an unlink in the same session of these shared fields. Quotation changes are applied in
' place when customer and series stay the same; otherwise the quotation is exported to XML,
' edited, and added as a new document. Failures are reported through the shared LastErrorNum,
' LastErrorString and LastErrorSource together with a False or empty-string result. Option Strict
' Off lets Integer and field values pass to String parameters without explicit conversion.
Option Strict Off
Option Explicit On

Imports ObsaTix
Imports SAPquadaTec

Partial Public Class SBOTools

    ''' <summary>
    ''' 
    ''' Variables collection pour nneresuage de relinkage
    ''' 
    ''' </summary>
#Region " Var relink "

#End Region

    ''' <summary>
    ''' Restores one contract from its backup entry: contract type, then one line per backed-up
    ''' serial, with dates clamped to the contract and line user fields copied back. Returns True
    ''' when there is nothing to restore or the update succeeds.
    ''' </summary>
    Public Shared Function ReLinkServiceContract(ByVal pContractID As String) As Boolean

        Dim oRset As Recordset = Nothing
        Dim myBackupLink As structBackupLinkServiceContract
        Dim oObj As ServiceContracts = Nothing
        Dim myLine As structBackupLinkServiceContract_Line
        Dim oField As Field

        LastErrorSource = "ReLinkServiceContract"

        Try

            ' A contract with no backup entry counts as success, so relinking a contract twice, or
            ' one never unlinked, does not fail the caller.
            If Not colBackupLinkServiceContract.Contains(pContractID.ToString) Then
                AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ") : Ce contrat n'a pas été précédemment délinké, ou les information de délinkage ne sont plus disponibles", 5)
                Return True
            End If


            oRset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
            AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ")", 5)
            oObj = SBOcomp.GetBusinessObject(BoObjectTypes.oServiceContracts)

            ' An unknown or inaccessible key is the only early exit that reports False before any
            ' change is made.
            If Not oObj.GetByKey(pContractID) Then
                LastErrorNum = -1
                LastErrorString = "Contrat N°" & pContractID.ToString & " introuvable ou inaccessible"
                ' ReleaseComObject drops the runtime wrapper's reference to the DI API object;
                ' each exit path repeats this pair for both objects.
                If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
                If System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)
                Return False
            End If

            ' Only a contract currently of item-group type is rebuilt; any other type returns True
            ' and its backup entry stays in the collection.
            If oObj.ContractType <> BoContractTypes.ct_ItemGroup Then
                Return True
            End If


            ' The backup is looked up by the contract ID as a string, the same key used when it
            ' was stored.
            myBackupLink = colBackupLinkServiceContract.Item(pContractID.ToString)
            oObj.ContractType = myBackupLink.ContractType

            For Each myLine In myBackupLink.ContractLines
                AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ") : ItemCode=" & myLine.ItemCode & ", Serial=" & myLine.InternalSerialNum, 5)
                ' A new line is added only when the current line already holds a serial, so the
                ' first backed-up line fills the current line when both its serial fields are
                ' empty, and later ones each get a new line.
                If oObj.Lines.InternalSerialNum <> "" OrElse oObj.Lines.ManufacturerSerialNum <> "" Then
                    oObj.Lines.Add()
                End If

                ' Backed-up lines without any serial are skipped and do not use up a line.
                If myLine.InternalSerialNum <> "" OrElse myLine.ManufacturerSerialNum <> "" Then

                    oObj.Lines.InternalSerialNum = myLine.InternalSerialNum
                    oObj.Lines.ManufacturerSerialNum = myLine.ManufacturerSerialNum
                    oObj.Lines.ItemCode = myLine.ItemCode
                    oObj.Lines.StartDate = myLine.StartDate
                    ' Line dates are capped at the contract's own dates: a line ending after the
                    ' contract's termination date is given the contract's termination date
                    ' instead, and the same holds for EndDate.
                    If myLine.TerminationDate <= oObj.TerminationDate Then
                        oObj.Lines.TerminationDate = myLine.TerminationDate
                    Else
                        oObj.Lines.TerminationDate = oObj.TerminationDate
                    End If
                    If myLine.EndDate <= oObj.EndDate Then
                        oObj.Lines.EndDate = myLine.EndDate
                    Else
                        oObj.Lines.EndDate = oObj.EndDate
                    End If
                    ' ItemGroup is cleared on every restored line.
                    oObj.Lines.ItemGroup = 0


                    ' Only user fields that exist on the line and have a non-Nothing value in the
                    ' backup dictionary are written; the others keep the values the line already
                    ' has.
                    If myLine.Userfields IsNot Nothing Then
                        ' Recopie champs DU lignes : si présent dans l'objet recopie, on recopie
                        For Each oField In oObj.Lines.UserFields.Fields
                            If myLine.Userfields.ContainsKey(oField.Name) AndAlso myLine.Userfields.Item(oField.Name) IsNot Nothing Then
                                oObj.Lines.UserFields.Fields.Item(oField.Name).Value = myLine.Userfields.Item(oField.Name)
                            End If
                        Next

                    End If

                End If ' ligne avec N° de série
            Next

            AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ") : Updating", 5)
            ' The return value of Update is not read; success is judged by GetLastErrorCode just
            ' below.
            oObj.Update()

            If SBOcomp.GetLastErrorCode = 0 Then

                ' The backup is removed only after a successful update, so a failed relink can be
                ' retried with the same data.
                colBackupLinkServiceContract.Remove(pContractID)
                AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ") Ok", 4)

                If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
                If System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)
                Return True
            Else
                ' GetLastError fills LastErrorNum and LastErrorString through its ByRef arguments.
                SBOcomp.GetLastError(LastErrorNum, LastErrorString)
                LastErrorSource = "ReLinkServiceContract"
                If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
                If System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)
                Return False
            End If

        Catch ex As Exception
            ' LastErrorSource is overwritten with the stack trace, replacing the method name set
            ' on entry.
            LastErrorNum = Err.Number
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            AddLog("SBOTools:ReLinkServiceContract(" & pContractID.ToString & ") FAILED : " & ex.Message, 0)

            ' The Nothing checks matter here because the exception may occur before either object
            ' was created.
            If oRset IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            If oObj IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Unlinks every contract that has a CTR1 line for the given InsID and records their IDs under
    ''' that InsID, so ReLinkCustomerEquipmentCard can restore them. Returns False at the first
    ''' failure.
    ''' </summary>
    Public Shared Function UnLinkCustomerEquipmentCard(ByVal pInsID As Integer) As Boolean

        Dim oRset As Recordset = Nothing
        Dim oObj As ServiceContracts = Nothing
        Dim theBackup As structBackupLinkCustomerEquipmentCard

        LastErrorSource = "UnLinkCustomerEquipmentCard"

        Try
            AddLog("SBOTools:UnLinkCustomerEquipmentCard(" & pInsID.ToString & ")", 5)
            oRset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
            oObj = SBOcomp.GetBusinessObject(BoObjectTypes.oServiceContracts)

            theBackup.InsID = pInsID
            theBackup.colContractID = New Collection


            ' The integer InsID is concatenated directly into the query; each returned row is one
            ' contract line, read in the order the database returns.
            oRset.DoQuery("SELECT ""ContractID"" FROM ""CTR1"" WHERE ""InsID""=" & pInsID.ToString)

            While (Not oRset.EoF)

                'Delinkage du contrat !

                If Not oObj.GetByKey(oRset.Fields.Item(0).Value) Then
                    ' A contract that cannot be loaded is recorded in the error fields, but the
                    ' loop continues and the contract is not added to the backup.
                    LastErrorNum = -1
                    LastErrorString = "Contrat N°" & oRset.Fields.Item(0).Value.ToString & " introuvable ou inaccessible"
                Else
                    ' IDs are keyed by their string form; if the query returns the same contract
                    ' twice, Collection.Add throws on the duplicate key and the Catch returns
                    ' False.
                    theBackup.colContractID.Add(oRset.Fields.Item(0).Value, oRset.Fields.Item(0).Value.ToString)
                    ' On failure the method returns at once: contracts unlinked earlier in this
                    ' loop stay unlinked, and no backup entry for this InsID is stored.
                    If Not UnLinkServiceContract(oRset.Fields.Item(0).Value) Then
                        Return False
                    End If

                End If

                oRset.MoveNext()
            End While

            ' The backup is keyed by the InsID string, so a second unlink of the same InsID before
            ' a relink throws on the duplicate key and ends in the Catch with False.
            colBackupLinkCustomerEquipmentCard.Add(theBackup, pInsID.ToString)

            AddLog("SBOTools:UnLinkCustomerEquipmentCard(" & pInsID.ToString & ") Ok", 5)

            If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            If System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)

            Return True

        Catch ex As Exception
            LastErrorNum = Err.Number
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            AddLog("SBOTools:UnLinkCustomerEquipmentCard(" & pInsID.ToString & ") FAILED : " & ex.Message, 0)

            If oRset IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            If oObj IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObj)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Relinks every contract recorded for the InsID, continuing past failures, and removes the
    ''' matching backup entries. Returns True when no contract failed, including when no backup
    ''' matches.
    ''' </summary>
    Public Shared Function ReLinkCustomerEquipmentCard(ByVal pInsID As Integer) As Boolean

        Dim i As Integer
        Dim theBackup As structBackupLinkCustomerEquipmentCard
        Dim myContractID As Integer
        Dim bStatusReLink As Boolean
        bStatusReLink = True

        Try
            AddLog("SBOTools:ReLinkCustomerEquipmentCard(" & pInsID.ToString & ")", 5)
            ' The loop walks backward over the one-based Collection because entries are removed by
            ' index: with Count 3, removing item 2 shifts item 3 down to 2, which was already
            ' visited.
            For i = colBackupLinkCustomerEquipmentCard.Count To 1 Step -1
                theBackup = colBackupLinkCustomerEquipmentCard(i)
                If theBackup.InsID = pInsID Then

                    For Each myContractID In theBackup.colContractID

                        ' A failing contract is shown on the status bar with the error fields
                        ' ReLinkServiceContract set, and the loop moves on to the next contract.
                        If Not ReLinkServiceContract(myContractID) Then
                            SetStatusBarMessage("IXVINOR_SBOTools : " & LastErrorSource & " : " & LastErrorString, SAPbouiCOM.BoMessageTime.bmt_Short, True)
                            bStatusReLink = False
                        End If

                    Next
                    ' The equipment backup is removed even when some contracts failed; those
                    ' contracts keep their own backup entries, so only ReLinkServiceContract can
                    ' still retry them.
                    colBackupLinkCustomerEquipmentCard.Remove(i)
                End If
            Next
            If bStatusReLink Then
                AddLog("SBOTools:ReLinkCustomerEquipmentCard(" & pInsID.ToString & ") Ok", 5)
                Return True
            Else
                AddLog("SBOTools:ReLinkCustomerEquipmentCard(" & pInsID.ToString & ") : au moins un contrat n'a pas pu être relinké", 5)
                Return False
            End If
        Catch ex As Exception
            LastErrorNum = Err.Number
            LastErrorString = ex.Message
            LastErrorSource = ex.StackTrace
            AddLog("SBOTools:ReLinkCustomerEquipmentCard(" & pInsID.ToString & ") FAILED : " & LastErrorString, 0)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies a new customer, series, ship-to, up to two user fields and optionally today's dates
    ''' to a quotation. Returns the DocEntry of the resulting quotation (the same one or a new
    ''' copy), or an empty string with the error fields set.
    ''' </summary>
    Public Shared Function QuotationSuperUpdate_ByDocEntry(ByVal pDocEntry As String, ByVal pNewCardCode As String, ByVal pKeepSalesPerson As Boolean, ByVal pKeepPaymentMethod As Boolean, Optional ByVal pShipTo As String = "<N/A>", Optional ByVal pUDFname As String = "", Optional ByVal pUDFvalue As String = "", Optional ByVal pNewSouche As Integer = -1, Optional ByVal pInitDate As Boolean = False, Optional ByVal pForceNouveauDevis As Boolean = False, Optional ByVal pUDF2name As String = "", Optional ByVal pUDF2value As String = "") As String

        Dim bSameCardCode As Boolean
        Dim oObjOri As Documents
        Dim oObjDest As Documents
        Dim oXmlDoc As New Xml.XmlDocument
        Dim oNodes As Xml.XmlNode
        Dim oNodes_Lines As Xml.XmlNode
        Dim oNode_Line As Xml.XmlNode

        LastErrorSource = "QuotationSuperUpdate_ByDocEntry(" & pDocEntry & "," & pNewCardCode & "," & _
                           pShipTo & "," & pUDFname & "," & pUDFvalue & "," & pNewSouche.ToString & ")"

        oObjOri = SBOcomp.GetBusinessObject(BoObjectTypes.oQuotations)
        oObjDest = SBOcomp.GetBusinessObject(BoObjectTypes.oQuotations)

        If Not oObjOri.GetByKey(pDocEntry) Then
            LastErrorNum = -1
            LastErrorString = "Devis " & pDocEntry & " inaccessible."
            Return ""
        End If

        bSameCardCode = (oObjOri.CardCode = pNewCardCode)

        ' The change stays in place only when no new quotation is forced, the customer is
        ' unchanged and the series is -1 or equal to the current one. For example, the same card
        ' with series -1 is updated in place, while a new card or a different series creates a new
        ' quotation.
        If Not pForceNouveauDevis AndAlso bSameCardCode AndAlso (pNewSouche = -1 OrElse pNewSouche = oObjOri.Series) Then

            'une mise à jour simple est possible
            If pInitDate Then
                ' DocDate, DocDueDate and TaxDate all take the current date and time.
                oObjOri.DocDate = Now
                oObjOri.DocDueDate = Now
                oObjOri.TaxDate = Now
            End If

            ' "<N/A>" is the marker for an unsupplied ship-to; an empty string is written as a
            ' real value.
            If pShipTo <> "<N/A>" Then
                'mise à jour de l'adresse de livraison
                oObjOri.ShipToCode = pShipTo
            End If

            ' Dates, adresse et champs utilisateurs sont enregistrés quelle que soit l'adresse de livraison
            If pUDFname <> "" Then
                oObjOri.UserFields.Fields.Item(pUDFname).Value = pUDFvalue
            End If
            If pUDF2name <> "" Then
                oObjOri.UserFields.Fields.Item(pUDF2name).Value = pUDF2value
            End If

            If oObjOri.Update <> 0 Then
                SBOcomp.GetLastError(LastErrorNum, LastErrorString)
                If System.Runtime.InteropServices.Marshal.IsComObject(oObjOri) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjOri)
                If System.Runtime.InteropServices.Marshal.IsComObject(oObjDest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjDest)
                Return ""
            End If


            If System.Runtime.InteropServices.Marshal.IsComObject(oObjOri) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjOri)
            If System.Runtime.InteropServices.Marshal.IsComObject(oObjDest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjDest)
            ' The in-place path returns the key it was given.
            Return pDocEntry

        End If

        ' These settings must be set before GetAsXML so that the export is a string in a format
        ' that can be read back; they are set again before ReadXml.
        SBOcomp.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
        SBOcomp.XMLAsString = True

        oXmlDoc.InnerXml = StrCleanInnerXML(oObjOri.GetAsXML, False)

        ' Read-only elements are stripped by XMLRemoveReadOnly, given the Documents object name
        ' and the /BOM/BO path.
        XMLRemoveReadOnly(oXmlDoc, "Documents", "/BOM/BO", Nothing)

        ' "//row" selects the first row in document order, the header row; these three children
        ' are removed without the presence check used for the removals below.
        oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//DocumentSubType"))
        oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//WareHouseUpdateType"))
        oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//NumberOfInstallments"))
        If pNewSouche <> -1 Then
            ' An XPath starting with "//" searches from the document root even when it is called
            ' on a node, so this finds the first Series element anywhere in the document.
            oXmlDoc.SelectSingleNode("//row").SelectSingleNode("//Series").InnerText = pNewSouche.ToString
        End If


        If Not bSameCardCode Then
            'changement du cardCode / fournisseur
            oXmlDoc.SelectSingleNode("//row").SelectSingleNode("//CardCode").InnerText = pNewCardCode

            ' When the customer changes, the name, addresses, pay-to code and contact are removed
            ' so the old customer's values are not carried onto the copy.
            If oXmlDoc.SelectSingleNode("//CardName") IsNot Nothing Then
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//CardName"))
            End If

            If oXmlDoc.SelectSingleNode("//Address") IsNot Nothing Then
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//Address"))
            End If

            If oXmlDoc.SelectSingleNode("//Address2") IsNot Nothing Then
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//Address2"))
            End If

            If oXmlDoc.SelectSingleNode("//PayToCode") IsNot Nothing Then
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//PayToCode"))
            End If

            If oXmlDoc.SelectSingleNode("//ContactPersonCode") IsNot Nothing Then
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//ContactPersonCode"))
            End If

            ' Sales person and payment method are dropped only when the caller asks not to keep
            ' them.
            If Not pKeepSalesPerson AndAlso oXmlDoc.SelectSingleNode("//SalesPersonCode") IsNot Nothing Then
                'Si on ne conserve pas le commercial, on reset la valeur
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//SalesPersonCode"))
            End If

            If Not pKeepPaymentMethod AndAlso oXmlDoc.SelectSingleNode("//PaymentMethod") IsNot Nothing Then
                'Si on ne conserve pas le mode de paiement, on reset la valeur
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//PaymentMethod"))
            End If


        End If

        ' When the header is not hand-written ("tNO"), DocNum is removed so the new quotation
        ' takes a number from its series; a hand-written quotation keeps its number in the XML.
        If oXmlDoc.SelectSingleNode("//row").SelectSingleNode("//HandWritten").InnerText = "tNO" Then
            oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//DocNum"))
        End If


        ' With no ship-to supplied and the same customer, the original ship-to codes stay as they
        ' are; with a new customer they are cleared.
        If pShipTo = "<N/A>" Then

            If Not bSameCardCode Then

                'on supprime l'adresse de livraison du document
                oXmlDoc.SelectSingleNode("//row").RemoveChild(oXmlDoc.SelectSingleNode("//ShipToCode"))

                'on supprime les adresses de livraison des lignes du document
                For Each oNode_Line In oXmlDoc.SelectSingleNode("/BOM/BO/Document_Lines/row").SelectNodes("//ShipToCode")
                    ' Because "//ShipToCode" is absolute, this visits every ShipToCode still left
                    ' in the document; the header one was removed just before, so only line codes
                    ' are blanked.
                    oNode_Line.InnerText = ""
                Next
            End If

        Else
            ' The supplied ship-to is written to the header and, through the absolute XPath below,
            ' to every line.
            oXmlDoc.SelectSingleNode("//row").SelectSingleNode("//ShipToCode").InnerText = pShipTo


            For Each oNodes_Lines In oXmlDoc.SelectSingleNode("/BOM/BO/Document_Lines/row").SelectNodes("//ShipToCode")
                oNodes_Lines.InnerText = pShipTo
            Next
            If oXmlDoc.SelectSingleNode("//Address2") IsNot Nothing Then
                ' Address2 is rebuilt from the new customer's ship-to address (AdresType 'S') as
                ' Street, Block, then ZipCode and city, joined by carriage return and line feed;
                ' both values are passed through StrClean before being concatenated into the SQL.
                oXmlDoc.SelectSingleNode("//Address2").InnerText = GetSelect("select isnull(Street,'')+char(13)+char(10)+isnull(Block,'')+char(13)+char(10)+isnull(ZipCode,'')+' '+isnull(city,'')from crd1 where cardcode='" & StrClean(pNewCardCode, False) & "' and AdresType='S' and Address='" & StrClean(pShipTo, False) & "'")
            End If
        End If



        ' TaxExtension and AddressExtension are direct children of /BOM/BO and are removed only
        ' when present.
        If oXmlDoc.SelectSingleNode("//TaxExtension") IsNot Nothing Then
            'suppression des informations LocationCode et CESC pouvant induire un rejet de transaction
            oXmlDoc.SelectSingleNode("/BOM/BO").RemoveChild(oXmlDoc.SelectSingleNode("//TaxExtension"))
        End If

        If oXmlDoc.SelectSingleNode("//AddressExtension") IsNot Nothing Then
            'suppression des informations LocationCode et CESC pouvant induire un rejet de transaction
            oXmlDoc.SelectSingleNode("/BOM/BO").RemoveChild(oXmlDoc.SelectSingleNode("//AddressExtension"))
        End If

        ' Relative paths here touch only each line row's own LineNum and LineStatus, so each
        ' copied line carries neither value.
        For Each oNodes In oXmlDoc.SelectNodes("/BOM/BO/Document_Lines/row")

            If oNodes.SelectSingleNode("LineNum") IsNot Nothing Then
                oNodes.RemoveChild(oNodes.SelectSingleNode("LineNum"))
            End If
            If oNodes.SelectSingleNode("LineStatus") IsNot Nothing Then
                oNodes.RemoveChild(oNodes.SelectSingleNode("LineStatus"))
            End If
        Next


        SBOcomp.XmlExportType = BoXmlExportTypes.xet_ExportImportMode
        SBOcomp.XMLAsString = True


        ' ReadXml with index 0 loads the edited XML into the empty quotation; user fields and
        ' dates are set afterwards, so they override whatever the XML carried.
        oObjDest.Browser.ReadXml(StrCleanInnerXMLForDIAPI(oXmlDoc.OuterXml), 0)

        If pUDFname <> "" Then
            oObjDest.UserFields.Fields.Item(pUDFname).Value = pUDFvalue
        End If
        If pUDF2name <> "" Then
            oObjDest.UserFields.Fields.Item(pUDF2name).Value = pUDF2value
        End If
        If pInitDate Then
            oObjDest.DocDate = Now
            oObjDest.DocDueDate = Now
            oObjDest.TaxDate = Now
        End If

        If oObjDest.Add() = 0 Then
            'returns the key of the record added, separated by tabs (for tables that have a two-part primary key) 
            If System.Runtime.InteropServices.Marshal.IsComObject(oObjOri) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjOri)
            If System.Runtime.InteropServices.Marshal.IsComObject(oObjDest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjDest)
            ' GetNewObjectKey returns the key of the quotation just added, which becomes the
            ' result.
            Return SBOcomp.GetNewObjectKey
        Else
            SBOcomp.GetLastError(LastErrorNum, LastErrorString)
            ' On failure the edited XML is saved as dbg_qut_xml.xml in the temp folder, replacing
            ' any earlier copy, for inspection.
            oXmlDoc.Save(My.Computer.FileSystem.SpecialDirectories.Temp & "\dbg_qut_xml.xml")
            If System.Runtime.InteropServices.Marshal.IsComObject(oObjOri) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjOri)
            If System.Runtime.InteropServices.Marshal.IsComObject(oObjDest) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oObjDest)
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Same operation addressed by DocNum: it resolves the DocEntry, delegates to
    ''' QuotationSuperUpdate_ByDocEntry and turns the resulting DocEntry back into a DocNum, or
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function QuotationSuperUpdate_ByDocNum(ByVal pDocNum As Integer, ByVal pNewCardCode As String, ByVal pKeepSalesPerson As Boolean, ByVal pKeepPaymentMethod As Boolean, Optional ByVal pShipTo As String = "<N/A>", Optional ByVal pUDFname As String = "", Optional ByVal pUDFvalue As String = "", Optional ByVal pNewSouche As Integer = -1, Optional ByVal pInitDate As Boolean = False, Optional ByVal pForceNouveauDevis As Boolean = False, Optional ByVal pUDF2name As String = "", Optional ByVal pUDF2value As String = "") As String

        Dim strDocEntry As String
        Dim strDocNum As String
        Dim oRset As Recordset

        LastErrorSource = "QuotationSuperUpdate(pDocNum=" & pDocNum.ToString & ", " & pNewCardCode & ", " & _
                           pShipTo & ")"

        oRset = SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
        ' If several quotations share the DocNum, the first row returned is used.
        oRset.DoQuery("SELECT ""DocEntry"" FROM ""OQUT"" WHERE ""DocNum""=" & StrClean(pDocNum, False))

        If oRset.EoF Then
            LastErrorString = "Devis N°" & pDocNum & " introuvable."
            LastErrorNum = -1
            If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            Return ""
        End If

        strDocEntry = QuotationSuperUpdate_ByDocEntry(oRset.Fields.Item("DocEntry").Value.ToString, pNewCardCode, pKeepSalesPerson, pKeepPaymentMethod, pShipTo, pUDFname, pUDFvalue, pNewSouche, pInitDate, pForceNouveauDevis, pUDF2name, pUDF2value)
        ' An empty result leaves the error fields as QuotationSuperUpdate_ByDocEntry set them.
        If strDocEntry = "" Then
            If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            Return ""
        End If
        ' After an in-place update the DocEntry is unchanged, so the same DocNum comes back; after
        ' a copy this is the new quotation's number.
        oRset.DoQuery("SELECT ""DocNum"" FROM ""OQUT"" WHERE ""DocEntry""=" & strDocEntry)
        If oRset.EoF Then
            LastErrorString = "Nouvau devis DocEntry=" & strDocEntry & " introuvable."
            LastErrorNum = -1
            If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
            Return ""
        End If
        ' The field value is assigned to a String through the implicit conversion Option Strict
        ' Off allows.
        strDocNum = oRset.Fields.Item("DocNum").Value
        If System.Runtime.InteropServices.Marshal.IsComObject(oRset) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRset)
        Return strDocNum

    End Function


End Class
