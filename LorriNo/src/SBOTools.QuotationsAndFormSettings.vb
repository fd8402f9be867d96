' Adds shared helpers to SBOTools for three jobs: copying a quotation by exporting it as XML,
' stripping fields that must not be carried over and adding the result as a new document;
' resetting a numbering counter from the highest existing contract ID; and remembering form
' geometry. FormSaveSettings writes a form's state under "FormsStates" and its position and size
' under "FormsSettings", with keys made of KeyName plus ".X", ".Y", ".W", ".H", ".client_W" and
' ".client_H". FormLoadSettings applies those values to an open form, while FormXMLLoadSettings
' writes them into a form's XML description before the form is created. The duplication functions
' report failure by returning an empty string and filling the shared LastErrorNum and
' LastErrorString.
Imports ObsaTix

Partial Public Class SBOTools

    ''' --------------------------------------------------------------------------------------------------
    ''' Dupliquer un devis fermé à partir d'un DocEntry
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Function DuplicateClosedQuotations_ByDocEntry(ByVal pDocEntry As String, Optional ByVal pNewSouche As Integer = -1, Optional ByVal pInitDate As Boolean = False) As String

        ' LastErrorSource is set first so that any error recorded below is tagged with the source
        ' entry and the requested series, which shows as -1 when it is left unchanged.
        LastErrorSource = "DuplicateClosedQuotations(" & pDocEntry & ", " & pNewSouche.ToString & ")"

        Dim oXMLDoc As New System.Xml.XmlDocument
        Dim oXMLNode As System.Xml.XmlNode
        Dim oSession As SAPquadaTec.Documents
        Dim oSessionTarget As SAPquadaTec.Documents

        ' Two separate objects are needed: oSession holds the loaded source quotation, and
        ' oSessionTarget receives the edited XML and is added as a new document, leaving the
        ' source untouched.
        oSession = CType(SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oQuotations), SAPquadaTec.Documents)
        oSessionTarget = CType(SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oQuotations), SAPquadaTec.Documents)

        ' pDocEntry goes through CInt, so a non-numeric string raises an exception here instead of
        ' taking the error return.
        If Not oSession.GetByKey(CInt(pDocEntry)) Then
            LastErrorNum = -1
            LastErrorString = "Devis " & pDocEntry & " inaccessible."
            Return ""
        End If

        ' Export mode and string output are set before GetAsXML so the XML comes back as a string
        ' in the import/export layout that ReadXml reads later.
        SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
        SBOcomp.XMLAsString = True
        oXMLDoc.InnerXml = Objets.StrCleanInnerXML(oSession.GetAsXML, False)

        ' Read-only fields are removed first so the exported document can be read back into a new
        ' object; the lines below then strip further header fields by name.
        XMLRemoveReadOnly(oXMLDoc, "Documents", "/BOM/BO", Nothing)

        ' Each "//" path finds the first matching element anywhere in the document, which is in
        ' the header row because that row precedes Document_Lines; the element is then removed
        ' from that row.
        oXMLDoc.SelectSingleNode("//row").RemoveChild(oXMLDoc.SelectSingleNode("//DocumentSubType"))
        oXMLDoc.SelectSingleNode("//row").RemoveChild(oXMLDoc.SelectSingleNode("//WareHouseUpdateType"))
        oXMLDoc.SelectSingleNode("//row").RemoveChild(oXMLDoc.SelectSingleNode("//NumberOfInstallments"))
        ' When pNewSouche is given, the copy is placed in that series instead of the source's;
        ' with the default of -1 the exported Series is kept.
        If pNewSouche <> -1 Then oXMLDoc.SelectSingleNode("//row").SelectSingleNode("//Series").InnerText = pNewSouche.ToString
        oXMLDoc.SelectSingleNode("//row").RemoveChild(oXMLDoc.SelectSingleNode("//SalesPersonCode"))
        ' DocNum is dropped only when the document is not hand-numbered ("tNO"), so the copy does
        ' not reuse the source's number; a hand-numbered quotation keeps its DocNum in the XML.
        If oXMLDoc.SelectSingleNode("//row").SelectSingleNode("//HandWritten").InnerText = "tNO" Then
            oXMLDoc.SelectSingleNode("//row").RemoveChild(oXMLDoc.SelectSingleNode("//DocNum"))
        End If

        ' Each line loses LineNum and LineStatus when they are present, so neither the source line
        ' numbers nor the status of its lines is carried into the copy.
        For Each oXMLNode In oXMLDoc.SelectNodes("/BOM/BO/Document_Lines/row")
            If Not oXMLNode.SelectSingleNode("LineNum") Is Nothing Then
                oXMLNode.RemoveChild(oXMLNode.SelectSingleNode("LineNum"))
            End If
            If Not oXMLNode.SelectSingleNode("LineStatus") Is Nothing Then
                oXMLNode.RemoveChild(oXMLNode.SelectSingleNode("LineStatus"))
            End If
        Next

        ' ReadXml reads with the same export mode and string setting that were used to produce the
        ' XML.
        SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
        SBOcomp.XMLAsString = True
        oSessionTarget.Browser.ReadXml(Objets.StrCleanInnerXMLForDIAPI(oXMLDoc.OuterXml), 0)

        ' With pInitDate, the document, due and tax dates are all set to the current moment,
        ' overriding the source's dates; otherwise the dates are kept from the source.
        If pInitDate Then
            oSessionTarget.DocDate = Now
            oSessionTarget.DocDueDate = Now
            oSessionTarget.TaxDate = Now
        End If

        ' Add returns 0 on success; the new document's key is then read from GetNewObjectKey and
        ' returned as a string.
        If oSessionTarget.Add() = 0 Then
            DuplicateClosedQuotations_ByDocEntry = SBOcomp.GetNewObjectKey
        Else
            ' On failure, the error code and text go to LastErrorNum and LastErrorString, and the
            ' edited XML is written to dbg_qut_xml.xml in the temp folder, replacing any earlier
            ' copy, so the rejected input can be inspected.
            SBOcomp.GetLastError(LastErrorNum, LastErrorString)
            oXMLDoc.Save(My.Computer.FileSystem.SpecialDirectories.Temp & "\dbg_qut_xml.xml")
            DuplicateClosedQuotations_ByDocEntry = ""
        End If

        ' Both objects are released on the success and failure paths alike.
        If System.Runtime.InteropServices.Marshal.IsComObject(oSession) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSession)
        If System.Runtime.InteropServices.Marshal.IsComObject(oSessionTarget) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oSessionTarget)

    End Function

    ''' --------------------------------------------------------------------------------------------------
    ''' Dupliquer un devis fermé à partir d'un numéro de devis
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Function DuplicateClosedQuotations_ByDocNum(ByVal pDocNum As Integer, Optional ByVal pNewSouche As Integer = -1, Optional ByVal pInitDate As Boolean = False) As String

        ' Looks up the quotation by its number, duplicates it by entry, and then returns the new
        ' quotation's number rather than its entry key; the call below overwrites this
        ' LastErrorSource with its own.
        LastErrorSource = "DuplicateClosedQuotations(pDocNum=" & pDocNum.ToString & ")"

        Dim Fld As String
        Dim DocEntryTarget As String
        ' One recordset serves both queries: first DocNum to DocEntry, then the new DocEntry back
        ' to its DocNum.
        Dim rs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

        ' The number is formatted with CStr and passed through StrClean before it is inserted into
        ' the query text; if several rows share the DocNum, the DocEntry of the first returned row
        ' is used.
        rs.DoQuery("SELECT ""DocEntry"" FROM ""OQUT"" WHERE ""DocNum""=" & Objets.StrClean(CStr(pDocNum), False))
        If rs.EoF Then
            LastErrorString = "Devis N°" & pDocNum & " introuvable."
            LastErrorNum = -1
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            Return ""
        End If

        ' When the duplication fails, the LastErrorNum, LastErrorString and LastErrorSource it set
        ' are left in place and only the empty string is passed on.
        DocEntryTarget = DuplicateClosedQuotations_ByDocEntry(rs.Fields.Item("DocEntry").Value.ToString, pNewSouche, pInitDate)
        If DocEntryTarget = "" Then
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            Return ""
        End If

        ' DocEntryTarget comes from GetNewObjectKey and is inserted into the query as is.
        rs.DoQuery("SELECT ""DocNum"" FROM ""OQUT"" WHERE ""DocEntry""=" & DocEntryTarget)
        If rs.EoF Then
            LastErrorString = "Nouvau devis DocEntry=" & DocEntryTarget & " introuvable."
            LastErrorNum = -1
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            Return ""
        End If

        ' Example: duplicating number 1204, whose entry is 315, might create entry 402, and the
        ' DocNum read here for entry 402 is what the caller receives.
        Fld = rs.Fields.Item("DocNum").Value
        If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
        Return Fld

    End Function

    ''' --------------------------------------------------------------------------------------------------
    ''' Réparer le prochain numéro de contrat d'intervention (Bug indexation base de données)
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Function CorrectServiceContractNextKey() As Boolean
        Dim rs As SAPquadaTec.Recordset = Nothing

        Try
            rs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            ' Sets the next key for object code '190' in ONNM to one more than the highest
            ' ContractID in OCTR; with a highest ID of 457 the next key becomes 458. The function
            ' returns True whenever DoQuery raises no exception.
            rs.DoQuery("UPDATE ""ONNM"" SET ""AutoKey""=(SELECT MAX(""ContractID"")+1 FROM ""OCTR"") WHERE ""ObjectCode""='190'")
            CorrectServiceContractNextKey = True
            If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
        Catch ex As Exception
            LastErrorNum = -1
            ' In the catch block, LastErrorSource receives the stack trace rather than a method
            ' name, and the message is prefixed with a French description.
            LastErrorSource = ex.StackTrace
            LastErrorString = "Echec à la correction du prochain numéro de contrat : " & ex.Message
            If Not rs Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
            Return False
        End Try

    End Function

    ''' --------------------------------------------------------------------------------------------------
    ''' SAUVEGARDER LES PREFERENCES D'UN FORMULAIRE ACTIF SAP (STOCKEES DANS LA BASE DE DONNEES)
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Sub FormSaveSettings(ByVal pAppName As String,
                                       ByVal pFormUID As String,
                                       Optional ByVal pOnlyIfNotCentered As Boolean = True,
                                       Optional ByVal pSaveInGlobal As Boolean = False,
                                       Optional ByVal pForceKeyName As String = "")

        ' The desktop and form sizes are read up front to compute the centred position for this
        ' form.
        Dim Ws_W As Integer = SBOapp.Desktop.Width
        Dim Ws_H As Integer = SBOapp.Desktop.Height
        Dim FRM As SAPbouiCOM.Form = SBOapp.Forms.Item(pFormUID)
        Dim FRMType As String = FRM.TypeEx
        Dim KeyName As String = IIf(pForceKeyName = "", FRMType, pForceKeyName)
        Dim FRM_W As Integer = FRM.Width
        Dim FRM_H As Integer = FRM.Height
        Dim FRM_cli_W As Integer = FRM.ClientWidth
        Dim FRM_cli_H As Integer = FRM.ClientHeight
        Dim FRM_X As Integer = FRM.Left
        Dim FRM_Y As Integer = FRM.Top
        ' The division yields a Double that is rounded when it is assigned to Integer; with a
        ' desktop 1920 wide and a form 801 wide, (1920 - 801) / 2 = 559.5, which is stored as 560.
        Dim posx As Integer = (Ws_W - FRM_W) / 2
        Dim posy As Integer = (Ws_H - FRM_H) / 2
        ' Centered is true only when both coordinates match the computed centre exactly, so a form
        ' moved by one pixel counts as not centred.
        Dim Centered As Boolean = FRM_X = posx And FRM_Y = posy

        ' A minimized form is ignored entirely, so a minimized state and minimized geometry are
        ' never stored.
        If FRM.State = SAPbouiCOM.BoFormStateEnum.fs_Minimized Then Exit Sub

        ' pSaveInGlobal selects GlobalSaveSetting, which takes an extra argument passed as
        ' Nothing, over LocalSaveSetting; both branches write the same sections and keys.
        If pSaveInGlobal Then
            Objets.GlobalSaveSetting(pAppName, "FormsStates", KeyName, CInt(FRM.State), Nothing)
            ' The state is saved before this check, so a maximized form records its state but
            ' leaves the last non-maximized position and size in place.
            If FRM.State = SAPbouiCOM.BoFormStateEnum.fs_Maximized Then Exit Sub
            ' With pOnlyIfNotCentered left at True, a form sitting exactly at the centre saves no
            ' geometry, and values from an earlier save, if any, stay in effect.
            If Not pOnlyIfNotCentered OrElse Not Centered Then
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X, Nothing)
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y, Nothing)
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".W", FRM_W, Nothing)
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".H", FRM_H, Nothing)
                ' Client width and height are stored beside the outer size; FormXMLLoadSettings
                ' reads them when the form XML has no width attribute.
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".client_W", FRM_cli_W, Nothing)
                Objets.GlobalSaveSetting(pAppName, "FormsSettings", KeyName & ".client_H", FRM_cli_H, Nothing)
            End If
        Else
            Objets.LocalSaveSetting(pAppName, "FormsStates", KeyName, CInt(FRM.State))
            If FRM.State = SAPbouiCOM.BoFormStateEnum.fs_Maximized Then Exit Sub
            If Not pOnlyIfNotCentered OrElse Not Centered Then
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X)
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y)
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".W", FRM_W)
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".H", FRM_H)
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".client_W", FRM_cli_W)
                Objets.LocalSaveSetting(pAppName, "FormsSettings", KeyName & ".client_H", FRM_cli_H)
            End If
        End If

    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' CHARGER LES PREFERENCES D'UN FORMULAIRE ACTIF SAP (STOCKEES DANS LA BASE DE DONNEES)
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Sub FormLoadSettings(ByVal pAppName As String,
                                       ByVal pFormUID As String,
                                       Optional ByVal pCenterByDefault As Boolean = True,
                                       Optional ByVal pLoadFromGlobal As Boolean = False,
                                       Optional ByVal pForceKeyName As String = "")

        Dim Ws_W As Integer = SBOapp.Desktop.Width
        Dim Ws_H As Integer = SBOapp.Desktop.Height
        ' Forms.Item with pFormUID expects an open form with that UID.
        Dim FRM As SAPbouiCOM.Form = SBOapp.Forms.Item(pFormUID)
        Dim FRMType As String = FRM.TypeEx
        ' KeyName must match the one used when saving, so callers that pass pForceKeyName to
        ' FormSaveSettings must pass the same name here; otherwise the form type is the key.
        Dim KeyName As String = IIf(pForceKeyName = "", FRMType, pForceKeyName)
        Dim FRM_W As Integer = FRM.Width
        Dim FRM_H As Integer = FRM.Height
        Dim posx As Integer = (Ws_W - FRM_W) / 2
        Dim posy As Integer = (Ws_H - FRM_H) / 2
        Dim FRM_X As Integer
        Dim FRM_Y As Integer

        If pLoadFromGlobal Then
            ' The stored state defaults to fs_Restore; any other stored value maximizes the form,
            ' and no position or size is applied in that case.
            If Objets.GlobalGetSetting(pAppName, "FormsStates", KeyName, SAPbouiCOM.BoFormStateEnum.fs_Restore, Nothing) <> SAPbouiCOM.BoFormStateEnum.fs_Restore Then
                FRM.State = SAPbouiCOM.BoFormStateEnum.fs_Maximized
            Else
                ' With pCenterByDefault, a form with no saved position is centred using posx and
                ' posy, which are computed from its current size.
                If pCenterByDefault Then
                    FRM.Left = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".X", posx, Nothing)
                    FRM.Top = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", posy, Nothing)
                Else
                    FRM.Left = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X, Nothing)
                    FRM.Top = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y, Nothing)
                End If
                ' Size is restored only for sizable forms; Resize receives the saved height first
                ' and then the width, each falling back to the current size.
                If FRM.BorderStyle = SAPbouiCOM.BoFormBorderStyle.fbs_Sizable Then
                    UI.Forms.Resize(FRM, Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".H", FRM_H, Nothing), Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".W", FRM_W, Nothing))
                End If
            End If
        Else
            If Objets.LocalGetSetting(pAppName, "FormsStates", KeyName, SAPbouiCOM.BoFormStateEnum.fs_Restore) <> SAPbouiCOM.BoFormStateEnum.fs_Restore Then
                FRM.State = SAPbouiCOM.BoFormStateEnum.fs_Maximized
            Else
                If pCenterByDefault Then
                    FRM.Left = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".X", posx)
                    FRM.Top = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", posy)
                Else
                    FRM.Left = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X)
                    FRM.Top = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y)
                End If
                If FRM.BorderStyle = SAPbouiCOM.BoFormBorderStyle.fbs_Sizable Then
                    UI.Forms.Resize(FRM, Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".H", FRM_H), Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".W", FRM_W))
                End If
            End If
        End If
        ' CorrigeFormSize runs after every branch, including the maximized one.
        UI.Forms.CorrigeFormSize(FRM)
    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' CHARGER LES PREFERENCES D'UN FORMULAIRE ACTIF SAP (STOCKEES DANS LE XML AVANT AFFICHAGE)
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Sub FormXMLLoadSettings(ByVal pAppName As String,
                                          ByRef pFormXML As System.Xml.XmlDocument,
                                          Optional ByVal pCenterByDefault As Boolean = True,
                                          Optional ByVal pLoadFromGlobal As Boolean = False,
                                          Optional ByVal pForceKeyName As String = "")

        Dim Ws_W As Integer = SBOapp.Desktop.Width
        Dim Ws_H As Integer = SBOapp.Desktop.Height
        ' The key defaults to the FormType attribute of the form element in the XML.
        Dim FRMType As String = pFormXML.SelectSingleNode("/Application/forms/action/form/@FormType").Value
        Dim KeyName As String = IIf(pForceKeyName = "", FRMType, pForceKeyName)

        Dim FRM_W As Integer
        Dim FRM_H As Integer
        Dim posx As Integer
        Dim posy As Integer
        Dim FRM_X As Integer
        Dim FRM_Y As Integer
        Dim KeyCliPrefix As String = ""
        ' When the form element has no width attribute, the size is taken from client_width and
        ' client_height instead, and the same "client_" prefix selects the ".client_W" and
        ' ".client_H" keys written by FormSaveSettings.
        If pFormXML.SelectSingleNode("/Application/forms/action/form/@width") Is Nothing Then KeyCliPrefix = "client_"
        FRM_W = pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "width").Value
        FRM_H = pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "height").Value

        ' Example: a desktop 1366 wide and an XML width of 600 give posx = (1366 - 600) / 2 = 383.
        posx = (Ws_W - FRM_W) / 2
        posy = (Ws_H - FRM_H) / 2

        ' Unlike FormLoadSettings, this method does not read the saved state, so a form saved
        ' while maximized opens at its last saved position and size.
        If pLoadFromGlobal Then
            ' The left and top attributes must already exist on the form element, because their
            ' Value is assigned directly.
            If pCenterByDefault Then
                pFormXML.SelectSingleNode("/Application/forms/action/form/@left").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".X", posx, Nothing)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@top").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", posy, Nothing)
            Else
                pFormXML.SelectSingleNode("/Application/forms/action/form/@left").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X, Nothing)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@top").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y, Nothing)
            End If
            ' The BorderStyle attribute is compared with the number 0; only forms with that border
            ' style have the saved width and height written back.
            If pFormXML.SelectSingleNode("/Application/forms/action/form/@BorderStyle").Value = 0 Then
                pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "width").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & "." & KeyCliPrefix & "W", FRM_W, Nothing)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "height").Value = Objets.GlobalGetSetting(pAppName, "FormsSettings", KeyName & "." & KeyCliPrefix & "H", FRM_H, Nothing)
            End If
        Else
            If pCenterByDefault Then
                pFormXML.SelectSingleNode("/Application/forms/action/form/@left").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".X", posx)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@top").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", posy)
            Else
                pFormXML.SelectSingleNode("/Application/forms/action/form/@left").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".X", FRM_X)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@top").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & ".Y", FRM_Y)
            End If
            If pFormXML.SelectSingleNode("/Application/forms/action/form/@BorderStyle").Value = 0 Then
                pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "width").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & "." & KeyCliPrefix & "W", FRM_W)
                pFormXML.SelectSingleNode("/Application/forms/action/form/@" & KeyCliPrefix & "height").Value = Objets.LocalGetSetting(pAppName, "FormsSettings", KeyName & "." & KeyCliPrefix & "H", FRM_H)
            End If
        End If
    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' Rendre visible ou non le formulaire dans le XML avant affichage
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Sub FormXMLSetVisible(ByRef pFormXML As System.Xml.XmlDocument, ByVal Visible As Boolean)
        ' The visible attribute must already exist on the form element; it is set to "1" or "0".
        If Visible Then
            pFormXML.SelectSingleNode("/Application/forms/action/form/@visible").Value = "1"
        Else
            pFormXML.SelectSingleNode("/Application/forms/action/form/@visible").Value = "0"
        End If
    End Sub

    ''' --------------------------------------------------------------------------------------------------
    ''' Charger un formulaire SAP avec ses préférences en arrière plan
    ''' --------------------------------------------------------------------------------------------------
    Public Shared Function LoadFormWithSettings(ByVal pAppName As String, ByRef pFormXML As System.Xml.XmlDocument,
                                                Optional ByVal pForceKeyName As String = "") As SAPbouiCOM.Form

        ' FormLoader receives the application name, the key name and the XML before its Load
        ' method starts on a separate thread.
        Dim TH As New SBOTools.FormLoader
        Dim TO_th As Integer = 50

        TH.AppName = pAppName
        TH.ForceKeyName = pForceKeyName
        TH.XML = pFormXML

        Dim thread As New Threading.Thread(AddressOf TH.Load)
        thread.Start()
        ' The caller polls every 200 ms for at most 50 rounds, about ten seconds; after that it
        ' stops waiting without stopping the thread and returns TH.Form as it stands at that
        ' moment.
        While thread.IsAlive AndAlso TO_th > 0
            Threading.Thread.Sleep(200)
            TO_th -= 1
        End While

        LoadFormWithSettings = TH.Form
    End Function

    ''' <summary>
    ''' Removes discount-group lines whose referenced item group, item property or manufacturer no
    ''' longer exists, and clears a default bank code of "-1"; changes are made only to the passed
    ''' object, and nothing is saved here.
    ''' </summary>
    Public Shared Sub CleanBP(ByRef oBP As SAPquadaTec.BusinessPartners)

        Dim ix As Integer
        Dim rs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        Dim blkQuery As String = ""
        ' The loop runs from the last line down to 0 so that deleting a line does not shift the
        ' indices that are still to be visited.
        For ix = oBP.DiscountGroups.Count - 1 To 0 Step -1
            oBP.DiscountGroups.SetCurrentLine(ix)
            Select Case oBP.DiscountGroups.BaseObjectType
                Case SAPquadaTec.DiscountGroupBaseObjectEnum.dgboItemGroups
                    ' Each base object type is checked against its own table by ObjectEntry; an
                    ' empty result means the referenced record is missing.
                    blkQuery = "SELECT 1 FROM ""OITB"" WHERE ""ItmsGrpCod""=" & oBP.DiscountGroups.ObjectEntry.ToString
                Case SAPquadaTec.DiscountGroupBaseObjectEnum.dgboItemProperties
                    blkQuery = "SELECT 1 FROM ""OITG"" WHERE ""ItmsTypCod""=" & oBP.DiscountGroups.ObjectEntry.ToString
                Case SAPquadaTec.DiscountGroupBaseObjectEnum.dgboManufacturer
                    blkQuery = "SELECT 1 FROM ""OMRC"" WHERE ""FirmCode""=" & oBP.DiscountGroups.ObjectEntry.ToString
                ' Other base object types run an unfiltered query on OADM, so they are kept
                ' whenever that table returns a row.
                Case Else
                    blkQuery = "SELECT 1 FROM ""OADM"""
            End Select
            rs.DoQuery(blkQuery)
            If rs.EoF Then oBP.DiscountGroups.Delete()
        Next

        ' Trim lets a padded "-1" be recognised as well before the code is cleared.
        If oBP.DefaultBankCode.Trim = "-1" Then oBP.DefaultBankCode = Nothing

        If System.Runtime.InteropServices.Marshal.IsComObject(rs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rs)
    End Sub


End Class
