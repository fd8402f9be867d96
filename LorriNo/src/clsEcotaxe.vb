' Installs the ecotax rules of the add-on and answers runtime questions about them. CheckInstall
' runs the setup in a fixed order: user tables and fields, the OPT1_ECOTAXE user object, migration
' of old DEEE and SORECOP rows, the item rule fields, SQL functions and procedures, then formatted
' searches. Each step relies on what the earlier steps created. The runtime helpers load the
' formatted-search SQL kept in resources, replace its form placeholders with literal values and
' run it, so expense codes, unit prices, amounts and VAT codes can be computed outside a form.
' Every member is Shared and works through the shared SBOcomp company object and the ADO
' connection held by SBOTools.
Imports System.Windows.Forms
Imports ADODB
Imports ObsaTix

''' <summary>
''' Has no instance state, so callers use it only through its Shared members.
''' </summary>
Public Class clsEcotaxe
    ''' <summary>
    ''' Used both as the category of every formatted search registered here and as the prefix of the
    ''' item fields, so that appending 1 to 3 gives OPT1_Ecotaxe1, OPT1_Ecotaxe2 and OPT1_Ecotaxe3.
    ''' </summary>
    Private Const CategoryFMS As String = "OPT1_Ecotaxe"

    ''' <summary>
    ''' The implicit values are None = 0, DEEE_SORECOP_UDT = 1 and Ecotaxe_UDO = 2. Stored or
    ''' compared values depend on this member order.
    ''' </summary>
    Public Enum en_EcotaxeManagement
        None = 0
        DEEE_SORECOP_UDT
        Ecotaxe_UDO
    End Enum

#Region "Installation de l'addon"
    ''' <summary>
    ''' Returns True when any step changed metadata. The result is an OR across the UMD and UDO
    ''' steps. Formatted searches are reinstalled only when that result is True and
    ''' pCheckInstallFMSIfMetaDataModified allows it, or when pOverridesFMS forces it.
    ''' </summary>
    Public Shared Function CheckInstall(Optional ByVal pCheckInstallFMSIfMetaDataModified As Boolean = True, Optional pOverridesFMS As Boolean = False) As Boolean
        Dim blnOutput As Boolean

        SBOTools.AddLog("Installation de la gestion de l'Ecotaxe", 3)
        ' Makes sure the shared ADO connection is open, because SwitchParams and CheckInstallSQL
        ' below run queries on it directly.
        ADO.VerifCnx()

        SBOTools.AddLog("Installation des TUs / ZUs (1ère passe)", 4)
        ' The first pass must come before the UDO. It creates the tables and fields that the UDO
        ' definition and the later migration use.
        blnOutput = CheckInstallUMD(1)

        SBOTools.AddLog("Installation de l'UDO", 4)
        ' Or-ed rather than assigned, so a change found by the first UMD pass is not lost when the
        ' UDO already exists.
        blnOutput = blnOutput Or CheckInstallUDO()

        SBOTools.AddLog("Récupération des règles d'ecotaxe (ancien système vers le nouveau)", 4)
        ' Copies the old DEEE and SORECOP rows into the new rule object. This needs the UDO from
        ' the step above, and it does nothing when OPT1_ECOTAXE already holds rows.
        SwitchParams(SBOTools.ADO.ADOcnSBO, 1)

        SBOTools.AddLog("Installation des TUs / ZUs (2ème passe)", 4)
        ' The second pass adds the item fields U_OPT1_Ecotaxe1 to 3 linked to the rule object. It
        ' must run after the UDO exists, because the field size is read from the "@OPT1_ECOTAXE"
        ' Code column.
        blnOutput = blnOutput Or CheckInstallUMD(2)

        SBOTools.AddLog("Réplication du paramétrage DEEE/SORECOP dans les articles avec les règles d'Ecotaxe", 4)
        ' Must follow the second UMD pass, because the UPDATE it runs writes the U_OPT1_Ecotaxe
        ' fields that pass creates.
        SwitchParams(SBOTools.ADO.ADOcnSBO, 2)

        SBOTools.AddLog("Installation des fonctions SQL", 4)
        CheckInstallSQL(SBOTools.ADO.ADOcnSBO)

        SBOTools.AddLog("Installation des FMS", 4)
        ' Example: a rerun on an installed database gives blnOutput = False, so searches are
        ' skipped unless pOverridesFMS is True.
        If (pCheckInstallFMSIfMetaDataModified AndAlso blnOutput) OrElse pOverridesFMS Then
            CheckInstallFMS()
        End If


        Return blnOutput
    End Function

    ''' <summary>
    ''' Vérifie l'installation des TUs et ZUs
    ''' </summary>
    ''' <param name="pNumPasse">Numéro de la passe :
    ''' <list type="bullet">
    ''' <item>1 : contrôle d'existence (ajout si nécessaire)</item>
    ''' <item>2 : suppression des TUs/ZUs non usités (à ne faire qu'une fois switchparams exécuté)</item>
    ''' </list>
    ''' </param>
    Public Shared Function CheckInstallUMD(ByVal pNumPasse As Integer, Optional ByRef pPBWinForm As System.Windows.Forms.ProgressBar = Nothing, Optional ByRef pLabelWinForm As System.Windows.Forms.Label = Nothing) As Boolean
        Try
            Dim blnOutput As Boolean = False

            ' Any pass number other than 1 takes the Else branch and is handled as the second
            ' pass.
            If pNumPasse = 1 Then

                ' Installs the user tables and fields described in the Ecotaxe\Ecotaxes.o1umd file
                ' under the application path. Its Boolean result starts the "metadata changed"
                ' flag.
                blnOutput = SBOTools.CheckInstall(Objets.AppPath(True) & "Ecotaxe\Ecotaxes.o1umd", True, False, False, False, pPBWinForm, pLabelWinForm)

                'Traduction
                If GetUDFDescription("OEXD", "OPT1_EcoAddress") <> "Ecotaxe : Appl. en vente" Then
                    ' A return of 0 from RenameUDF is read as a successful rename, which counts as
                    ' a metadata change.
                    If RenameUDF("OEXD", "OPT1_EcoAddress", "Ecotaxe : Appl. en vente") = 0 Then
                        blnOutput = True
                    End If
                End If

                ' Adds the "N" valid value only when it is missing, so repeated installs do not
                ' add duplicates.
                If Not ValidValueExists("OEXD", "OPT1_EcoAddress", "N") Then
                    Dim oUserFieldsMD As SAPquadaTec.UserFieldsMD
                    ' Loads the field by table and field ID through the metadata object, because
                    ' valid values can only be added to an existing field definition.
                    oUserFieldsMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

                    If oUserFieldsMD.GetByKey("OEXD", GetFieldID("OEXD", "OPT1_EcoAddress")) Then
                        oUserFieldsMD.ValidValues.Add()
                        oUserFieldsMD.ValidValues.Value = "N"
                        oUserFieldsMD.ValidValues.Description = "Ne pas appliquer"
                        ' A failed Update raises the company's last error text. The outer Catch
                        ' then wraps it with the pass number.
                        If oUserFieldsMD.Update() <> 0 Then Throw New Exception(SBOcomp.GetLastErrorDescription)
                        blnOutput = True
                    End If
                    ' Releases the COM metadata object right away. Metadata objects left alive can
                    ' block later metadata changes in the same session.
                    If System.Runtime.InteropServices.Marshal.IsComObject(oUserFieldsMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUserFieldsMD)
                End If
            Else
                'Suppression des champs en trop
                Dim oUMD As SAPquadaTec.UserFieldsMD
                ' Creates each missing item field OPT1_Ecotaxe1, 2 and 3. Fields that already
                ' exist are left unchanged, so the pass can be rerun.
                For i As Integer = 1 To 3
                    If Not UDFExists("OITM", CategoryFMS & i.ToString) Then
                        oUMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

                        oUMD.TableName = "OITM"
                        oUMD.Name = CategoryFMS & i.ToString
                        oUMD.Description = "Règle Ecotaxe " & i.ToString
                        oUMD.Type = SAPquadaTec.BoFieldTypes.db_Alpha
                        ' Sizes the item field from the Code column of "@OPT1_ECOTAXE", so any
                        ' rule code fits into it.
                        oUMD.Size = ADOTools.ColumnSize(ADO.ADOcnSBO, SBOcomp.CompanyDB, "@OPT1_ECOTAXE", "Code", SBOcomp.DbServerType)

                        'v9.2 : ajout des UDF en UDO au lieu des UDT
                        If SBOcomp.Version > 920000 Then
                            ' Only above version 920000 is the field linked to the rule object
                            ' here. Below that, the message box after the loop asks for the link
                            ' to be made by hand.
                            oUMD.LinkedUDO = "OPT1_ECOTAXE"
                        End If

                        ' The exception names the field being created. This identifies which of
                        ' the three failed, because fields created earlier in the loop stay in
                        ' place.
                        If oUMD.Add() <> 0 Then Throw New Exception("Impossible de créer le champ '" & CategoryFMS & i.ToString & "' pour la table 'OITM' : " & SBOcomp.GetLastErrorDescription)

                        If System.Runtime.InteropServices.Marshal.IsComObject(oUMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUMD)
                        blnOutput = True
                    End If
                Next


                ' Shown only when at least one field was created in this pass and the version is
                ' below 920000.
                If blnOutput AndAlso SBOcomp.Version < 920000 Then
                    frmMessageBoxOO.ShowMsg("ATTENTION : Pour les ZUs OITM.U_OPT1_Ecotaxe1 (2 et 3), vous devez faire le lien avec l'UDO OPT1_ECOTAXE", 1, "OK", Nothing, Nothing, "Installation manuelle", frmMessageBoxOO.en_TypeMsg.AddLib)
                End If
            End If

            Return blnOutput
        Catch ex As Exception
            ' The IIf picks the French ordinal suffix, so pass 1 reads "1ère" and pass 2 reads
            ' "2ème". The stack trace is appended to the message.
            Throw New Exception("Erreur lors de l'installation des TUs / ZUs (" & pNumPasse.ToString & IIf(pNumPasse = 1, "ère", "ème") & " passe) : " & ex.Message & vbNewLine & ex.StackTrace, ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates the OPT1_ECOTAXE user object when it is absent and returns True only in that case.
    ''' It then always (re)registers the two formatted searches on the object's form.
    ''' </summary>
    Public Shared Function CheckInstallUDO() As Boolean
        Try
            Dim oUDOMD As SAPquadaTec.UserObjectsMD
            Dim blnOutput As Boolean = False
            Dim strFormCaption As String
            oUDOMD = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserObjectsMD)

            ' GetByKey loads the object definition when it exists. A False result means the object
            ' has to be created from XML.
            If Not CBool(oUDOMD.GetByKey("OPT1_ECOTAXE")) Then
                ' Import/export mode and string output must be set on the company before
                ' GetBusinessObjectFromXML can read the XML text from the resource.
                SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
                SBOcomp.XMLAsString = True
                Dim xDoc As New Xml.XmlDocument

                'Ajout réplication des nouveaux champs
                If SBOcomp.Version > 910200 Then
                    ' The version threshold 910200 selects which of the two XML resources defines
                    ' the object.
                    xDoc.InnerXml = My.Resources.resEcotaxes.XML_UDO_v9_1
                Else
                    xDoc.InnerXml = My.Resources.resEcotaxes.XML_UDO_v9_0
                End If

                ' The empty metadata object is released before the variable is reused for the one
                ' built from XML.
                If System.Runtime.InteropServices.Marshal.IsComObject(oUDOMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUDOMD)
                ' Builds a new metadata object from the first element of the XML. Its Add call
                ' then creates the user object.
                oUDOMD = SBOcomp.GetBusinessObjectFromXML(xDoc.InnerXml, 0)
                If oUDOMD.Add <> 0 Then Throw New Exception("Impossible de créer l'UDO OPT1_ECOTAXE : " & SBOcomp.GetLastErrorDescription)
                blnOutput = True
            End If
            ' Runs on both paths, so the metadata object is released whether or not it was
            ' created.
            If System.Runtime.InteropServices.Marshal.IsComObject(oUDOMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUDOMD)
            oUDOMD = Nothing

            'Ajout du champ formaté de liaison de l'UDO à Fret SAP
            strFormCaption = "UDO \ Fret SAP associé"
            ' Both searches are registered on the "UDO_FT_OPT1_ECOTAXE" form with the FMS
            ' category. A nonzero return raises the company's last error text under the caption.
            If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_UDOExpnsCode, "UDO_FT_OPT1_ECOTAXE", "18_U_E", "-1", Nothing, True) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

            strFormCaption = "UDO \ Fret SAP Name associé"
            If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_UDOExpnsName, "UDO_FT_OPT1_ECOTAXE", "19_U_E", "-1", Nothing, True) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

            Return blnOutput
        Catch ex As Exception
            Throw New Exception("Erreur lors de l'installation de l'UDO : " & ex.Message & vbNewLine & ex.StackTrace, ex)
        End Try
    End Function


    ''' <summary>
    ''' Install / transfert des données des tables DEEE/SORECOP en UDO / ou réplication dans champ non vitaux de la table Article 
    ''' </summary>
    ''' <param name="ADOcomp">La connexion ADO</param>
    Public Shared Sub SwitchParams(ByRef ADOcomp As Connection, pNumPasse As Integer)
        ' Pass 1 migrates old rule rows into the rule object. Any other value runs the item UPDATE
        ' in the Else branch.
        If pNumPasse = 1 Then
            Try
                'Install / transfert des données des tables DEEE/SORECOP en UDO / ou réplication dans champ non vitaux de la table Article
                Dim oGS As SAPquadaTec.GeneralService = SBOcomp.GetCompanyService().GetGeneralService("OPT1_ECOTAXE")

                'Récupération du DT
                Dim SReq As String
                Dim dt As DataTable
                ' Counts the rows already in the rule table. Migration happens only when it is
                ' empty, which makes this pass a no-op on reruns.
                SReq = "SELECT COUNT(""Code"") AS ""Nb"" FROM ""@OPT1_ECOTAXE"""
                dt = QueryToDataTable(SReq, ADOcomp, "")

                ' The count is compared to 0 through late binding on the first row's first column.
                If dt.Rows(0).Item(0) = 0 Then
                    ' Each code stays 0 when its GetFretCode call throws, because those exceptions
                    ' are caught and ignored.
                    Dim DEEEExpnsCode, SORECOPExpnsCode As Integer

                    Try
                        DEEEExpnsCode = ParamsStdO1.GetFretCode(ParamsStdO1.en_ParamStdO1Type.DEEE)
                    Catch exDEEE As Exception
                    End Try
                    Try
                        SReq = "SELECT * FROM ""@OPT1_DEEE"""
                        Try
                            ' A failing query is turned into the fixed message "Pas de table
                            ' DEEE". The outer Catch recognises that exact text and treats it as a
                            ' missing old table rather than a copy error.
                            dt = QueryToDataTable(SReq, ADOcomp, "DEEE")
                        Catch ex As Exception
                            Throw New Exception("Pas de table DEEE")
                        End Try

                        'Ajout dans la table Ecotaxes
                        For Each odr As DataRow In dt.Rows
                            ' One rule record per DEEE row. Each gets header fields plus a single
                            ' child line in OPT1_ECOTAXEL that holds the price type and amount.
                            Dim oGD As SAPquadaTec.GeneralData = oGS.GetDataInterface(SAPquadaTec.GeneralServiceDataInterfaces.gsGeneralData)
                            ' GeneralDataSetProperty skips DBNull columns, so null source values
                            ' leave the record's default in place.
                            GeneralDataSetProperty(oGD, "Code", odr.Item("Code"))
                            GeneralDataSetProperty(oGD, "Name", odr.Item("Name"))
                            GeneralDataSetProperty(oGD, "U_Description", odr.Item("U_Description"))
                            GeneralDataSetProperty(oGD, "U_PallierBas", odr.Item("U_PallierBas"))
                            GeneralDataSetProperty(oGD, "U_PallierHaut", odr.Item("U_PallierHaut"))
                            GeneralDataSetProperty(oGD, "U_Categorie", odr.Item("U_Categorie"))
                            GeneralDataSetProperty(oGD, "U_Flux", odr.Item("U_Flux"))
                            GeneralDataSetProperty(oGD, "U_ExpnsCode", DEEEExpnsCode)

                            Dim oGDColl As SAPquadaTec.GeneralDataCollection = oGD.Child("OPT1_ECOTAXEL")
                            Dim oGDLine As SAPquadaTec.GeneralData = oGDColl.Add()
                            GeneralDataSetProperty(oGDLine, "U_TypePrix", odr.Item("U_TypePrix"))
                            GeneralDataSetProperty(oGDLine, "U_MontantS", odr.Item("U_MontantS"))

                            ' A failing Add raises from the loop. Rows added before it stay in the
                            ' rule object.
                            oGS.Add(oGD)
                        Next
                    Catch badExDEEE As Exception
                        ' The test on the exact sentinel text is what separates "no old table"
                        ' from a real copy failure. Changing the message in one place and not the
                        ' other breaks this routing.
                        If badExDEEE.Message <> "Pas de table DEEE" Then
                            Throw New Exception("Erreur sur la copie de la DEEE : " & badExDEEE.Message & vbNewLine & badExDEEE.StackTrace, badExDEEE)
                        Else
                            ' With no old table, a modal dialog asks for the expense code to use,
                            ' and the standard DEEE rules are then loaded from the CSV file.
                            Dim o As New frmEcotaxe_FretChoice("DEEE")
                            o.ShowDialog()
                            DEEEExpnsCode = o.ExpnsCode

                            ' A code of 0 or less, which is the dialog result when nothing is
                            ' chosen, skips loading the standard rules.
                            If DEEEExpnsCode > 0 Then CheckInstallDEEE(oGS, DEEEExpnsCode)
                        End If
                    End Try

                    'SORECOP
                    Try
                        ' Same flow as DEEE, using the SORECOP table, dialog and CSV loader.
                        SORECOPExpnsCode = ParamsStdO1.GetFretCode(ParamsStdO1.en_ParamStdO1Type.SORECOP)
                    Catch exSORECOP As Exception
                    End Try
                    Try
                        SReq = "SELECT * FROM ""@OPT1_SORECOP"""
                        Try
                            dt = QueryToDataTable(SReq, ADOcomp, "SORECOP")
                        Catch ex As Exception
                            Throw New Exception("Pas de table SORECOP")
                        End Try

                        'Ajout dans la table Ecotaxes
                        For Each oDr As DataRow In dt.Rows
                            Dim oGD As SAPquadaTec.GeneralData = oGS.GetDataInterface(SAPquadaTec.GeneralServiceDataInterfaces.gsGeneralData)
                            GeneralDataSetProperty(oGD, "Code", oDr.Item("Code"))
                            GeneralDataSetProperty(oGD, "Name", oDr.Item("Name"))
                            GeneralDataSetProperty(oGD, "U_Description", oDr.Item("U_Description"))
                            GeneralDataSetProperty(oGD, "U_PallierBas", oDr.Item("U_PallierBas"))
                            GeneralDataSetProperty(oGD, "U_PallierHaut", oDr.Item("U_PallierHaut"))
                            ' SORECOP rows have no category or flow columns, so both fields are
                            ' set to the literal "SORECOP".
                            GeneralDataSetProperty(oGD, "U_Categorie", "SORECOP")
                            GeneralDataSetProperty(oGD, "U_Flux", "SORECOP")
                            GeneralDataSetProperty(oGD, "U_ExpnsCode", SORECOPExpnsCode)

                            Dim oGDColl As SAPquadaTec.GeneralDataCollection = oGD.Child("OPT1_ECOTAXEL")
                            Dim oGDLine As SAPquadaTec.GeneralData = oGDColl.Add()
                            GeneralDataSetProperty(oGDLine, "U_TypePrix", oDr.Item("U_TypePrix"))
                            GeneralDataSetProperty(oGDLine, "U_MontantS", oDr.Item("U_MontantS"))

                            oGS.Add(oGD)
                        Next
                    Catch badExSORECOP As Exception
                        ' Uses the same sentinel-message routing as the DEEE block, with the text
                        ' "Pas de table SORECOP".
                        If badExSORECOP.Message <> "Pas de table SORECOP" Then
                            Throw New Exception("Erreur sur la copie de la SORECOP : " & badExSORECOP.Message & vbNewLine & badExSORECOP.StackTrace, badExSORECOP)
                        Else
                            Dim o As New frmEcotaxe_FretChoice("SORECOP")
                            o.ShowDialog()
                            SORECOPExpnsCode = o.ExpnsCode

                            If SORECOPExpnsCode > 0 Then CheckInstallSORECOP(oGS, SORECOPExpnsCode)
                        End If
                    End Try
                End If

                ' The general service is released only when no exception reached this point.
                If System.Runtime.InteropServices.Marshal.IsComObject(oGS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGS)

            Catch ex As Exception
                Throw New Exception("Erreur lors de la récupération des règles d'ecotaxe (ancien système vers le nouveau) : " & ex.Message, ex)
            End Try
        Else
            Try
                ' Runs only when both old item fields exist. Otherwise there is nothing to copy.
                If UDFExists("OITM", "OPT1_DEEE") AndAlso UDFExists("OITM", "OPT1_SORECOP") Then
                    ' Copies old DEEE and SORECOP settings into rule fields 1 and 2, only for
                    ' items whose three rule fields are all NULL. Items already set up are never
                    ' overwritten. Example: an item with U_OPT1_Ecotaxe3 filled keeps all its
                    ' values.
                    Dim sql As String = "UPDATE ""OITM"" SET ""U_OPT1_Ecotaxe1"" = ""U_OPT1_DEEE"", ""U_OPT1_Ecotaxe2"" = ""U_OPT1_SORECOP"" WHERE ""U_OPT1_Ecotaxe1"" IS NULL AND ""U_OPT1_Ecotaxe2"" IS NULL AND ""U_OPT1_Ecotaxe3"" IS NULL"
                    ADOcomp.Execute(sql)
                End If
            Catch ex As Exception
                Throw New Exception("Erreur lors de la réplication du paramétrage DEEE/SORECOP dans les articles avec les règles d'Ecotaxe : " & ex.Message & vbNewLine & ex.StackTrace, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates each ecotax SQL function and procedure that is missing. It upgrades fnGetExpnsCode,
    ''' fnGetUnitPrice and spCheckDocument when their parameter count shows an older signature. Each
    ''' script exists in two resource variants, and IsB1HVersion picks between them.
    ''' </summary>
    Public Shared Sub CheckInstallSQL(ByRef pADOComp As ADODB.Connection)
        ' Holds the name of the object being installed. The inner Catch blocks use it to prefix
        ' error messages with the failing function or procedure.
        Dim strFuncName As String = ""
        Dim strOldFuncName As String = ""
        Dim strSourceFuncName As String = ""

        Try


#Region "Fonctions"
            Try
                Dim strDefinition As String

                'fnGetUnitPrice_Weight - Récupération du calcul de tarification poids
                strFuncName = "OPT1_Ecotaxe_fnGetUnitPrice_Weight"
                AddLog("Création de la fonction " & strFuncName, 5)
                ' Functions are created only when absent. An existing function keeps its current
                ' body unless a parameter-count upgrade below applies.
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_Weight_HANA, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_Weight_MSSQL))
                End If


                'fnGetUnitPrice_CapStockage - Récupération du calcul de tarification par capacité de stockage
                strFuncName = "OPT1_Ecotaxe_fnGetUnitPrice_CapStockage"
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_CapStockage_HANA, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_CapStockage_MSSQL))
                End If

                'fnGetExpnsCode :Retourne le code Fret SAP associé à la facture
                strOldFuncName = ""
                strSourceFuncName = ""
                strFuncName = "OPT1_Ecotaxe_fnGetExpnsCode"
                strSourceFuncName = strFuncName
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_HANA, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_MSSQL))
                Else
                    ' Fewer than 5 parameters marks the older signature. The old definition is
                    ' first re-created under a dated name as a backup, then the function is
                    ' dropped and re-created from the resource.
                    If GetParametersOfFunction(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType).Count < 5 Then 'OPT1_CatalogNum, OPT1_CardGroup
                        strDefinition = ObjectDefinition(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType)
                        ' The backup name is the function name plus "_" and today's date in
                        ' yyyyMMdd form.
                        strOldFuncName = strFuncName & "_" & Format(Now, "yyyyMMdd")
                        ' Renames by plain text replacement of the function name inside its own
                        ' definition, so every occurrence of that name in the body is renamed as
                        ' well.
                        pADOComp.Execute(strDefinition.Replace(strFuncName, strOldFuncName))
                        DropFunction(pADOComp, SBOcomp.CompanyDB, strFuncName, 1)
                        pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_HANA, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_MSSQL))
                    End If
                End If

                'fnGetExpnsCode_Val : Retourne le code Fret SAP associé à la facture (variante selon les valeurs)
                strFuncName = "OPT1_Ecotaxe_fnGetExpnsCode_Val"
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_Val_HANA, My.Resources.resEcotaxes.SQL_fnGetExpnsCode_Val_MSSQL))
                End If

                'fnGetUnitPrice : Retourne le prix unitaire de l'ecotaxe
                strFuncName = "OPT1_Ecotaxe_fnGetUnitPrice"
                strSourceFuncName = strFuncName
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_HANA, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_MSSQL))
                Else
                    ' Same backup-drop-recreate upgrade as fnGetExpnsCode, triggered when fewer
                    ' than 6 parameters are found.
                    If GetParametersOfFunction(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType).Count < 6 Then 'OPT_U_NewCalc
                        strDefinition = ObjectDefinition(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType)
                        strOldFuncName = strFuncName & "_" & Format(Now, "yyyyMMdd")
                        pADOComp.Execute(strDefinition.Replace(strSourceFuncName, strOldFuncName))
                        DropFunction(pADOComp, SBOcomp.CompanyDB, strFuncName, 1)
                        pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_HANA, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_MSSQL))
                    End If
                End If

                'fnGetUnitPrice_Val : Retourne le prix unitaire de l'ecotaxe (variante selon les valeurs)
                strFuncName = "OPT1_Ecotaxe_fnGetUnitPrice_Val"
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_Val_HANA, My.Resources.resEcotaxes.SQL_fnGetUnitPrice_Val_MSSQL))
                End If

            Catch badFuncEx As Exception
                Throw New Exception(strFuncName & " : " & badFuncEx.Message & vbNewLine & badFuncEx.StackTrace, badFuncEx)
            End Try
#End Region

#Region "Procédures"
            'spCheckDocument
            Try
                ' Creating this procedure is not enough on its own. The installer must add a call
                ' to it inside TransactionNotification, so the user is shown the snippet to paste.
                strFuncName = "OPT1_Ecotaxe_spCheckDocument"
                strSourceFuncName = strFuncName
                If Not ProcedureExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_spCheckDocument_HANA, My.Resources.resEcotaxes.SQL_spCheckDocument_MSSQL))

                    ' Builds the call snippet in the dialect chosen by IsB1HVersion. It runs only
                    ' for the listed object-type codes and passes through the key, object type,
                    ' transaction type and error outputs.
                    Dim strMsgEN As String = "ATTENTION : L'appel de la procédure """ & strFuncName & """ doit être ajouté la TransactionNotification avec le script suivant :" & vbNewLine
                    Dim strMsgFR As String = "-- OPT1_Ecotaxe : Blocage des documents non conformes (montant de fret en ligne avec exclusion)" & vbNewLine
                    If IsB1HVersion Then
                        strMsgFR &= "IF LEFT(:object_type, 20) = '23' OR LEFT(:object_type, 20) = '17' OR LEFT(:object_type, 20) = '22' OR LEFT(:object_type, 20) = '540000006' THEN" & vbNewLine & vbTab & "CALL """ & strFuncName & """ (CAST(:list_of_cols_val_tab_del AS INTEGER), LEFT(:object_type, 20), transaction_type, :error, :error_message);" & vbNewLine & "END IF;"
                    Else
                        strMsgFR &= "IF @object_type IN ('23', '17', '22', '540000006')" & vbNewLine & "BEGIN" & vbNewLine & vbTab & "EXEC """ & strFuncName & """ @list_of_cols_val_tab_del, @object_type, @transaction_type, @error, @error_message" & vbNewLine & "END"
                    End If

                    Dim strTitre As String = "Installation de la procédure " & strFuncName
                    ' A result of 1 means the first button ("Oui") was pressed, and the snippet is
                    ' then copied to the clipboard.
                    If frmMessageBoxOO.ShowMsg("Voulez-vous mettre la partie d'instruction SQL dans votre presse papier pour procéder à la modification de la TransactionNotification ?", 1, "Oui", "Non", Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.Question) = 1 Then
                        Dim sClipboard = My.Computer.Clipboard
                        ' The clipboard needs a single-threaded apartment, so the text is set on a
                        ' new STA thread. This works whatever apartment the calling thread uses.
                        Dim t As New Threading.Thread(New Threading.ParameterizedThreadStart(Sub(a0) sClipboard.SetText(a0)))
                        t.SetApartmentState(Threading.ApartmentState.STA)
                        t.Start(strMsgFR)
                        ' This second modal message holds installation until the user confirms
                        ' that TransactionNotification was edited.
                        frmMessageBoxOO.ShowMsg("Une fois la TransactionNotification modifiée, veuillez cliquer sur le bouton ""OK"" pour continuer.", 1, "OK", Nothing, Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.AddLib)
                    Else
                        frmMessageBoxOO.ShowMsg(strMsgEN & strMsgFR, 1, "OK", Nothing, Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.AddLib)
                    End If

                Else
                    ' The parameter count is reduced by 2 on the non-IsB1HVersion dialect before
                    ' the comparison with 3. Example: 4 reported parameters give 2, which is below
                    ' 3, so the procedure is upgraded with a dated backup.
                    If (GetParametersOfProcedure(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType).Count - IIf(IsB1HVersion, 0, 2)) < 3 Then 'OCR_Id
                        Dim strDefinition As String = ObjectDefinition(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType)
                        strOldFuncName = strFuncName & "_" & Format(Now, "yyyyMMdd")
                        pADOComp.Execute(strDefinition.Replace(strSourceFuncName, strOldFuncName))

                        DropProcedure(pADOComp, SBOcomp.CompanyDB, strFuncName, 1)
                        pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_spCheckDocument_HANA, My.Resources.resEcotaxes.SQL_spCheckDocument_MSSQL))
                    End If
                End If

            Catch badProcedure As Exception
                Throw New Exception(strFuncName & " : " & badProcedure.Message & vbNewLine & badProcedure.StackTrace, badProcedure)
            End Try


            'spCheckItem
            Try
                ' Created only when absent. There is no upgrade path for an existing version.
                strFuncName = "OPT1_Ecotaxe_spCheckItem"
                If Not ProcedureExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    ' As with spCheckDocument, a TransactionNotification snippet is offered, here
                    ' limited to object type '4'.
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_spCheckItem_HANA, My.Resources.resEcotaxes.SQL_spCheckItem_MSSQL))

                    Dim strMsgEN As String = "ATTENTION : L'appel de la procédure """ & strFuncName & """ doit être ajouté la TransactionNotification avec le script suivant :" & vbNewLine
                    Dim strMsgFR As String = "-- OPT1_Ecotaxe : Blocage des articles non conformes (Au moins 2 Ecotaxes sur frets non cumulables)" & vbNewLine
                    If IsB1HVersion Then
                        strMsgFR &= "IF LEFT(:object_type, 20) = '4' THEN" & vbNewLine & vbTab & "CALL """ & strFuncName & """ (:list_of_cols_val_tab_del, LEFT(:object_type, 20), :error, :error_message);" & vbNewLine & "END IF;"
                    Else
                        strMsgFR &= "IF @object_type = '4'" & vbNewLine & "BEGIN" & vbNewLine & vbTab & "EXEC """ & strFuncName & """ @list_of_cols_val_tab_del, @object_type, @error, @error_message" & vbNewLine & "END"
                    End If

                    Dim strTitre As String = "Installation de la procédure " & strFuncName
                    If frmMessageBoxOO.ShowMsg("Voulez-vous mettre la partie d'instruction SQL dans votre presse papier pour procéder à la modification de la TransactionNotification ?", 1, "Oui", "Non", Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.Question) = 1 Then
                        Dim sClipboard = My.Computer.Clipboard
                        Dim t As New Threading.Thread(New Threading.ParameterizedThreadStart(Sub(a0) sClipboard.SetText(a0)))
                        t.SetApartmentState(Threading.ApartmentState.STA)
                        t.Start(strMsgFR)
                        frmMessageBoxOO.ShowMsg("Une fois la TransactionNotification modifiée, veuillez cliquer sur le bouton ""OK"" pour continuer.", 1, "OK", Nothing, Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.AddLib)
                    Else
                        frmMessageBoxOO.ShowMsg(strMsgEN & strMsgFR, 1, "OK", Nothing, Nothing, strTitre, frmMessageBoxOO.en_TypeMsg.AddLib)
                    End If

                End If
            Catch badProcedure As Exception
                Throw New Exception(strFuncName & " : " & badProcedure.Message & vbNewLine & badProcedure.StackTrace, badProcedure)
            End Try
#End Region

#Region "Declaration"
            'Declaration
            Try
                ' The declaration function is only ever created when missing. It is never
                ' upgraded.
                strFuncName = "OPT1_Ecotaxe_fnDeclaration"
                If Not FunctionExists(pADOComp, SBOcomp.CompanyDB, strFuncName, SBOcomp.DbServerType) Then
                    pADOComp.Execute(IIf(IsB1HVersion, My.Resources.resEcotaxes.SQL_fnDeclaration_HANA, My.Resources.resEcotaxes.SQL_fnDeclaration_MSSQL))
                End If
            Catch badFuncEx As Exception
                Throw New Exception(strFuncName & " : " & badFuncEx.Message & vbNewLine & badFuncEx.StackTrace, badFuncEx)
            End Try
#End Region


        Catch ex As Exception
            ' Wraps whichever inner error escaped, which already carries the failing object's
            ' name.
            Throw New Exception("Erreur lors de l'installation des fonctions SQL : " & ex.Message, ex)
        End Try
    End Sub

    Public Shared Sub CheckInstallFMS()
        Try
            'Déclaration des différents éléments à vérifier
            Dim colNumFac As New Collection
            ' The Collections are keyed by the strings "1" to "3". Lookups use numFac.ToString, so
            ' they resolve by key to the item ID of each fret line.
            colNumFac.Add("111", "1")
            colNumFac.Add("115", "2")
            colNumFac.Add("119", "3")
            Dim colPriceFac As New Collection
            colPriceFac.Add("112", "1")
            colPriceFac.Add("116", "2")
            colPriceFac.Add("120", "3")
            Dim colTCGroupFac As New Collection
            colTCGroupFac.Add("127", "1")
            colTCGroupFac.Add("133", "2")
            colTCGroupFac.Add("145", "3")

            ' Each Duplet pairs a form code with the header table that the query placeholders
            ' refer to. "OINV" is listed twice, so the same searches go onto two forms.
            Dim colTables As New Collection
            colTables.Add(New Duplet("149", "OQUT"))
            colTables.Add(New Duplet("139", "ORDR"))
            colTables.Add(New Duplet("142", "OPOR"))
            colTables.Add(New Duplet("540000988", "OPQT"))
            colTables.Add(New Duplet("140", "ODLN"))
            colTables.Add(New Duplet("180", "ORDN"))
            colTables.Add(New Duplet("133", "OINV"))
            colTables.Add(New Duplet("60090", "OINV"))
            colTables.Add(New Duplet("179", "ORIN"))

            Dim strFormCaption As String = ""

            'OPT1_Ecotaxe_fnGetExpnsCode : Retourne le code Fret SAP associé à la facture
            For Each odr As Duplet In colTables
                ' Each form gets three searches per fret number, which gives nine per form plus
                ' the exclusion search below.
                For numFac As Integer = 1 To 3
                    'Ajout des fonctions de récupérations des valeurs de TaxType et Ecotaxe
                    strFormCaption = odr.Value & " / Fret " & numFac.ToString
                    ' @[Table12] becomes the table name without its first letter followed by "12".
                    ' Example: "ORDR" gives "RDR12", and @[FretNum] 2 gives the Fret 2 query.
                    If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_GetExpnsCode.Replace("@[FretNum]", numFac.ToString).Replace("@[Table]", odr.Value).Replace("@[Table12]", Right(odr.Value, odr.Value.Length - 1) & "12"), odr.Code, "38", colNumFac(numFac.ToString), "1", False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

                    'Ajout des fonctions de récupérations des valeurs de prix à taxer
                    strFormCaption = odr.Value & " / Fret " & numFac.ToString & " (DI)"
                    ' Uses the same placeholder substitution as the expense-code search, on the
                    ' unit-price query, with the item IDs from colPriceFac.
                    If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_GetUnitPrice.Replace("@[FretNum]", numFac.ToString).Replace("@[Table]", odr.Value).Replace("@[Table12]", Right(odr.Value, odr.Value.Length - 1) & "12"), odr.Code, "38", colPriceFac(numFac.ToString), "21", False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

                    'Ajout des fonctions de récupérations des Code TVA de la ligne
                    strFormCaption = odr.Value & " / Fret" & numFac.ToString & " - code TVA"
                    ' The caption has the fret digit removed, so "ORDR / Fret2 - code TVA" becomes
                    ' "ORDR / Fret - code TVA". The three fret numbers therefore share one
                    ' caption. The VAT search passes the colNumFac item ID where the other two
                    ' searches pass "1" and "21".
                    If CheckFormatedSearch(CategoryFMS, strFormCaption.Replace(numFac.ToString, ""), IIf(IsB1HVersion, My.Resources.resEcotaxes.FMS_GetVATCode_HANA, My.Resources.resEcotaxes.FMS_GetVATCode_MSSQL).Replace("@[Table]", odr.Value), odr.Code, "38", colTCGroupFac(numFac.ToString), colNumFac(numFac.ToString), False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

                Next

                strFormCaption = "Doc / Exclusion Ecotaxe"
                ' Registered once per form, outside the fret loop, on the header field
                ' U_OPT1_EcoExclu.
                If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_CardIsExclusion, odr.Code, "U_OPT1_EcoExclu", "-1", "12", False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

            Next

            'OPT1_Ecotaxe_fnGetExpnsCode_Value : Retourne le code Fret SAP associé à la facture
            strFormCaption = "Pays d'application / FretSAP"
            ' The country form ID is looked up at run time from the user table OPT1_ECOTAXEP, not
            ' hard-coded like the document forms.
            If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_UDOExpnsCode, GetUserTableFormID("OPT1_ECOTAXEP"), "3", "U_FretSAP", Nothing, False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

            'OPT1_Ecotaxe_fnGetCardCode_Value
            strFormCaption = "Pays d'application / Pays"
            If CheckFormatedSearch(CategoryFMS, strFormCaption, My.Resources.resEcotaxes.FMS_CountryList, GetUserTableFormID("OPT1_ECOTAXEP"), "3", "U_Pays", Nothing, False) <> 0 Then Throw New Exception("Erreur sur " & strFormCaption & " : " & SBOcomp.GetLastErrorDescription)

        Catch ex As Exception
            Throw New Exception("Erreur lors de l'installation des FMS : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one property of a rule record. pNewValue must not be Nothing, because GetType is
    ''' called on it.
    ''' </summary>
    Private Shared Sub GeneralDataSetProperty(ByRef pGD As SAPquadaTec.GeneralData, ByVal pPropertyName As String, ByVal pNewValue As Object)
        ' Decimal values from DataTable columns are converted to Double before being passed to the
        ' COM SetProperty.
        If pNewValue.GetType Is GetType(Decimal) Then pNewValue = CDbl(pNewValue)
        ' DBNull values are skipped, so the record keeps its default for that property.
        If pNewValue IsNot System.DBNull.Value Then pGD.SetProperty(pPropertyName, pNewValue)
    End Sub

    Private Shared Sub CheckInstallDEEE(ByRef pGS As SAPquadaTec.GeneralService, ByVal pExpnsCode As Integer)
        Try
            Dim iCount As Integer
            iCount = 0
            Try
                ' A failing count query is ignored and leaves iCount at 0, so a missing table also
                ' leads to loading the CSV.
                iCount = SBOTools.GetSelect("SELECT COUNT(""Code"") FROM ""@OPT1_DEEE""")
            Catch ex2 As Exception

            End Try

            If iCount = 0 Then
                ' The file under the application directory is read whole into one string, then
                ' parsed line by line.
                Dim sLines As String = FileRead(My.Application.Info.DirectoryPath & "\Ecotaxe\ParamsStdO1_DEEE.csv", False, True, Nothing, True)

                Dim strToParse As New IO.StringReader(sLines)
                ' The first line is read and discarded as the header. The next ReadLine gets the
                ' first data line.
                Dim line As String = strToParse.ReadLine()
                Dim colonne() As String

                line = strToParse.ReadLine()
                ' Fields are tab-separated. Column order: 0 Code, 1 Name, 2 Description, 3 and 4
                ' thresholds, 5 price type, 6 amount, 7 category, 8 flow.
                colonne = line.Split(vbTab)
                While line <> ""
                    Dim oGD As SAPquadaTec.GeneralData = pGS.GetDataInterface(SAPquadaTec.GeneralServiceDataInterfaces.gsGeneralData)
                    GeneralDataSetProperty(oGD, "Code", colonne(0))
                    GeneralDataSetProperty(oGD, "Name", colonne(1))
                    GeneralDataSetProperty(oGD, "U_Description", colonne(2))
                    GeneralDataSetProperty(oGD, "U_PallierBas", colonne(3))
                    GeneralDataSetProperty(oGD, "U_PallierHaut", colonne(4))
                    GeneralDataSetProperty(oGD, "U_Categorie", colonne(7))
                    GeneralDataSetProperty(oGD, "U_Flux", colonne(8))
                    GeneralDataSetProperty(oGD, "U_ExpnsCode", pExpnsCode)

                    Dim oGDColl As SAPquadaTec.GeneralDataCollection = oGD.Child("OPT1_ECOTAXEL")
                    Dim oGDLine As SAPquadaTec.GeneralData = oGDColl.Add()
                    ' Columns 5 and 6 go to the child line in OPT1_ECOTAXEL, not to the header
                    ' record.
                    GeneralDataSetProperty(oGDLine, "U_TypePrix", colonne(5))
                    GeneralDataSetProperty(oGDLine, "U_MontantS", colonne(6))

                    Try
                        ' The exception message quotes the raw CSV line, which points to the exact
                        ' row that was rejected.
                        pGS.Add(oGD)
                    Catch badExDEEEL As Exception
                        Throw New Exception("Erreur lors de l'ajout de la ligne suivante dans l'UDO 'OPT1_ECOTAXE' : '" & line & "'" & vbNewLine & "Avec le message suivant : " & badExDEEEL.Message, badExDEEEL)
                    End Try

                    ' The loop ends at end of input (Nothing) or at the first empty line, which
                    ' the While test checks.
                    line = strToParse.ReadLine()
                    If line Is Nothing Then Exit While

                    colonne = line.Split(vbTab)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oGDLine) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGDLine)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oGDColl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGDColl)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oGD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGD)
                End While
            End If

        Catch ex As Exception
            Throw New Exception("Erreur lors de l'installation du paramétrage standard ZalteRen de la DEEE via le message suivant : " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same CSV load as CheckInstallDEEE, from ParamsStdO1_SORECOP.csv. Category and flow are fixed
    ''' to "SORECOP" because that file has no such columns.
    ''' </summary>
    Private Shared Sub CheckInstallSORECOP(ByRef pGS As SAPquadaTec.GeneralService, ByVal pExpnsCode As Integer)
        Try
            Dim iCount As Integer
            iCount = 0
            Try
                iCount = SBOTools.GetSelect("SELECT COUNT(""Code"") FROM ""@OPT1_SORECOP""")
            Catch ex2 As Exception

            End Try

            ' Runs only when "@OPT1_SORECOP" is empty or the count query failed.
            If iCount = 0 Then

                Dim sLines As String = FileRead(My.Application.Info.DirectoryPath & "\Ecotaxe\ParamsStdO1_SORECOP.csv", False, True, Nothing, True)
                Dim strToParse As New IO.StringReader(sLines)
                Dim line As String = strToParse.ReadLine()
                Dim colonne() As String
                line = strToParse.ReadLine()
                colonne = line.Split(vbTab)
                While line <> ""
                    Dim oGD As SAPquadaTec.GeneralData = pGS.GetDataInterface(SAPquadaTec.GeneralServiceDataInterfaces.gsGeneralData)
                    GeneralDataSetProperty(oGD, "Code", colonne(0))
                    GeneralDataSetProperty(oGD, "Name", colonne(1))
                    GeneralDataSetProperty(oGD, "U_Description", colonne(2))
                    GeneralDataSetProperty(oGD, "U_PallierBas", colonne(3))
                    GeneralDataSetProperty(oGD, "U_PallierHaut", colonne(4))
                    GeneralDataSetProperty(oGD, "U_Categorie", "SORECOP")
                    GeneralDataSetProperty(oGD, "U_Flux", "SORECOP")
                    GeneralDataSetProperty(oGD, "U_ExpnsCode", pExpnsCode)

                    Dim oGDColl As SAPquadaTec.GeneralDataCollection = oGD.Child("OPT1_ECOTAXEL")
                    Dim oGDLine As SAPquadaTec.GeneralData = oGDColl.Add()
                    GeneralDataSetProperty(oGDLine, "U_TypePrix", colonne(5))
                    GeneralDataSetProperty(oGDLine, "U_MontantS", colonne(6))

                    Try
                        pGS.Add(oGD)
                    Catch badEx As Exception
                        Throw New Exception("Erreur lors de l'ajout de la ligne suivante dans l'UDO 'OPT1_ECOTAXE' : '" & line & "'" & vbNewLine & "Avec le message suivant : " & badEx.Message, badEx)
                    End Try

                    ' Reads the next line before releasing the current COM objects, so the loop
                    ' stops at end of input or at a blank line.
                    line = strToParse.ReadLine()
                    If line Is Nothing Then Exit While

                    colonne = line.Split(vbTab)

                    If System.Runtime.InteropServices.Marshal.IsComObject(oGDLine) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGDLine)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oGDColl) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGDColl)
                    If System.Runtime.InteropServices.Marshal.IsComObject(oGD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oGD)
                End While
            End If

        Catch ex As Exception
            Throw New Exception("Erreur lors de l'installation du paramétrage standard ZalteRen de la SORECOP via le message suivant : " & ex.Message, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs the expense-code formatted-search query outside a form. Each form placeholder is
    ''' replaced with a quoted literal, and the scalar result is converted to Integer through xVal.
    ''' </summary>
    Public Shared Function GetFretCode(pItemCode As String, pFretNum As Integer, pCountryS As String, pCountryB As String, pU_OPT1_EcoExclu As Boolean, pObjType As Integer) As Integer
        Dim sReq As String = My.Resources.resEcotaxes.FMS_GetExpnsCode
        ' Every text argument passes through StrClean before being quoted into the SQL.
        sReq = sReq.Replace("$[$38.1.0]", "'" & Objets.StrClean(pItemCode, False) & "'")
        sReq = sReq.Replace("@[FretNum]", pFretNum.ToString)
        sReq = sReq.Replace("$[@[Table12].CountryS]", "'" & Objets.StrClean(pCountryS, False) & "'")
        sReq = sReq.Replace("$[@[Table12].CountryB]", "'" & Objets.StrClean(pCountryB, False) & "'")
        ' The Boolean exclusion flag becomes the literal 'Y' or 'N', which matches the values of
        ' the document's U_OPT1_EcoExclu field.
        sReq = sReq.Replace("$[@[Table].U_OPT1_EcoExclu]", "'" & IIf(pU_OPT1_EcoExclu, "Y", "N") & "'")
        sReq = sReq.Replace("$[@[Table].ObjType]", "'" & pObjType.ToString & "'")

        ' xVal turns the single returned value into a number, and CInt then converts it to
        ' Integer.
        Return CInt(Objets.xVal(SBOTools.GetSelect(sReq)))
    End Function

    ''' <summary>
    ''' Uses the same placeholder substitution as GetFretCode, on the unit-price query. It also
    ''' fills the document date and two numeric form placeholders.
    ''' </summary>
    Public Shared Function GetUnitPrice(pItemCode As String, pFretNum As Integer, pDocDate As Date, pCountryS As String, pCountryB As String, pU_OPT1_EcoExclu As Boolean, pObjType As Integer) As Double
        Dim sReq As String = My.Resources.resEcotaxes.FMS_GetUnitPrice

        ' Both numeric placeholders are set to the literal 1 before the query runs.
        sReq = sReq.Replace("$[$38.11.NUMBER]", "1")
        sReq = sReq.Replace("$[$38.213.NUMBER]", "1")
        sReq = sReq.Replace("$[$38.1.0]", "'" & Objets.StrClean(pItemCode, False) & "'")
        sReq = sReq.Replace("@[FretNum]", pFretNum.ToString)
        ' The document date is formatted by Date2Str and quoted as a SQL literal.
        sReq = sReq.Replace("$[$10.0.DATE]", "'" & Date2Str(pDocDate) & "'")
        sReq = sReq.Replace("$[@[Table12].CountryS]", "'" & Objets.StrClean(pCountryS, False) & "'")
        sReq = sReq.Replace("$[@[Table12].CountryB]", "'" & Objets.StrClean(pCountryB, False) & "'")
        sReq = sReq.Replace("$[@[Table].U_OPT1_EcoExclu]", "'" & IIf(pU_OPT1_EcoExclu, "Y", "N") & "'")
        sReq = sReq.Replace("$[@[Table].ObjType]", "'" & pObjType.ToString & "'")

        ' The full SQL is logged at level 6, which shows the exact values substituted.
        SBOTools.AddLog("clsEcotaxe.GetUnitPrice : Requête : " & sReq, 6)

        ' xVal converts the returned value to a Double.
        Return Objets.xVal((SBOTools.GetSelect(sReq)))
    End Function

    ''' <summary>
    ''' Multiplies the unit price by the quantity and rounds to 2 decimals. Example: a unit price of
    ''' 0.333 and a quantity of 2 give 0.666, which becomes 0.67. Math.Round uses to-even rounding
    ''' at exact midpoints.
    ''' </summary>
    Public Shared Function GetAmount(pItemCode As String, pFretNum As Integer, pDocDate As Date, pCountryS As String, pCountryB As String, pU_OPT1_EcoExclu As Boolean, pQuantity As Double, pObjType As Integer) As Double
        Return Math.Round(GetUnitPrice(pItemCode, pFretNum, pDocDate, pCountryS, pCountryB, pU_OPT1_EcoExclu, pObjType) * pQuantity, 2)
    End Function

    ''' <summary>
    ''' Picks the VAT group for an ecotax line. It needs every optional argument to use the
    ''' expense-code path. Otherwise it falls back to the business partner's own group.
    ''' </summary>
    Public Shared Function GetVatCode(pCardCode As String, Optional pItemCode As String = "", Optional pFretnum As Integer = 0, Optional pCountryS As String = "", Optional pCountryB As String = "", Optional pObjType As Integer = 0) As String
        Dim sReq As String = ""

        ' The full path is taken only when the item code and both countries are non-empty and the
        ' fret number and object type are nonzero.
        If pItemCode <> "" AndAlso pFretnum <> 0 AndAlso pCountryS <> "" AndAlso pCountryB <> "" AndAlso pObjType <> 0 Then
            ' Uses the partner's ECVatGroup when its VatStatus is not 'Y', and otherwise the
            ' VatGroupI of the expense code returned by OPT1_Ecotaxe_fnGetExpnsCode.
            sReq = "SELECT CASE WHEN c.""VatStatus"" <>'Y' THEN c.""ECVatGroup"" ELSE f.""VatGroupI"" END AS ""VatGroupI"" "
            sReq &= "FROM ""OPT1_Ecotaxe_fnGetExpnsCode""('" & Objets.StrClean(pItemCode, False) & "', " & pFretnum.ToString & ", '" & Objets.StrClean(pCountryS, False) & "', '" & Objets.StrClean(pCountryB, False) & "', " & pObjType.ToString & ") expns "
            sReq &= "INNER join OCRD c ON c.""CardCode""= '" & Objets.StrClean(pCardCode, False) & "' "
            sReq &= "INNER JOIN OEXD f ON f.""ExpnsCode"" = expns.""ExpnsCode"""
        Else
            ' Fallback: reads the partner's ECVatGroup only.
            sReq = "SELECT ""ECVatGroup"" FROM OCRD WHERE ""CardCode"" = '" & Objets.StrClean(pCardCode, False) & "'"
        End If

        ' Returns whatever single value GetSelect yields for the query built above.
        Return SBOTools.GetSelect(sReq)
    End Function

    ''' <summary>
    ''' Returns True only when the exclusion query gives exactly "Y" for the card code. Any other
    ''' value, including an empty result, counts as not excluded.
    ''' </summary>
    Public Shared Function CardCodeIsExclude(pCardCode As String) As Boolean
        Dim sReq As String = My.Resources.resEcotaxes.FMS_CardIsExclusion

        ' Fills the one form placeholder of the exclusion search with the cleaned, quoted card
        ' code.
        sReq = sReq.Replace("$[$4.0.0]", "'" & Objets.StrClean(pCardCode, False) & "'")
        Return SBOTools.GetSelect(sReq) = "Y"
    End Function

    ''' <summary>
    ''' Opens a modal dialog for the given database and returns the management mode chosen in it.
    ''' </summary>
    Public Shared Function PromptEcotaxeManagement(pDBName As String) As en_EcotaxeManagement
        Dim o As New frmEcotaxePromptManagement(pDBName)

        o.ShowDialog()
        ' Read after ShowDialog returns, so the value reflects the user's final choice.
        Return o.ReturnValue
    End Function

    ''' <summary>
    ''' Detects which ecotax system the company uses, checking in order: the OPT1_ECOTAXE user
    ''' object means Ecotaxe_UDO, else the OPT1_DEEE user table means DEEE_SORECOP_UDT, else None.
    ''' </summary>
    Public Shared Function GetEcotaxeManagementInCompany(ByRef pComp As SAPquadaTec.Company) As en_EcotaxeManagement
        AddLog("Vérification du système d'Ecotaxe ZalteRen embarqué dans la base", 6)
        Dim oUMD As SAPquadaTec.UserObjectsMD = pComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserObjectsMD)

        AddLog("Vérification par présence de l'UDO ""OPT1_ECOTAXE""", 6)
        ' The user object is checked first, so a database that has both the object and the old
        ' table reports Ecotaxe_UDO.
        If Not CBool(oUMD.GetByKey("OPT1_ECOTAXE")) Then
            AddLog("L'UDO ""OPT1_ECOTAXE"" n'existe pas => vérification par présence de l'UDT ""OPT1_DEEE""", 6)
            If System.Runtime.InteropServices.Marshal.IsComObject(oUMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUMD)
            ' Reached only when the object is absent. The metadata object has already been
            ' released on this path.
            If UDTExists("OPT1_DEEE") Then
                AddLog("L'UDT ""OPT1_DEEE"" existe => mode de gestion = " & en_EcotaxeManagement.DEEE_SORECOP_UDT.ToString, 6)
                Return en_EcotaxeManagement.DEEE_SORECOP_UDT
            Else
                AddLog("L'UDT ""OPT1_DEEE"" n'existe pas => nothing", 6)
                Return en_EcotaxeManagement.None
            End If
        Else
            AddLog("L'UDO ""OPT1_ECOTAXE"" existe => mode de gestion = " & en_EcotaxeManagement.Ecotaxe_UDO.ToString, 6)
            If System.Runtime.InteropServices.Marshal.IsComObject(oUMD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oUMD)
            Return en_EcotaxeManagement.Ecotaxe_UDO
        End If
    End Function

    ''' <summary>
    ''' Opens the fret application-country settings as a modal dialog on the given connection.
    ''' </summary>
    Public Shared Sub ShowApplicationCountryParams(ByRef pADOcn As ADODB.Connection)
        Dim o As New frmEcotaxeFretApplicationCountry(pADOcn)
        o.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns every expense code with its name, keyed by the integer code. Rows are added in name
    ''' order.
    ''' </summary>
    Public Shared Function GetFretsSAPList(ByRef pADOcn As ADODB.Connection) As Dictionary(Of Integer, String)
        Dim dict As New Dictionary(Of Integer, String)
        Dim dt As DataTable = ADOTools.QueryToDataTable("SELECT ""ExpnsCode"", ""ExpnsName"" FROM OEXD /*WHERE ""U_OPT1_EcoTypeCalc"" <> '-'*/ ORDER BY ""ExpnsName""", pADOcn, "")

        For Each odr As DataRow In dt.Rows
            ' Dictionary.Add throws if the query returns the same code twice.
            dict.Add(CInt(odr("ExpnsCode")), CStr(odr("ExpnsName")))
        Next

        Return dict
    End Function

    ''' <summary>
    ''' Finds which of the item's three rule fields, 1 to 3, points to a rule whose U_ExpnsCode
    ''' equals pFretSAP. It returns 0, the Integer value of Nothing, when none match.
    ''' </summary>
    Public Shared Function GetFretLineNum(pItemCode As String, pFretSAP As Integer) As Integer
        ' Each step appends a timestamped line to WebconnectDebug.log in the temp folder, tracing
        ' the query, the connection state and every row compared.
        FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "GetFretLineNum début" & vbNewLine, True, False, Nothing)
        Dim sReq As String = _
            "SELECT CAST(1 AS INTEGER) AS ""FretNum"", ""U_ExpnsCode"" FROM OITM art INNER JOIN ""@OPT1_ECOTAXE"" eco ON eco.""Code"" = art.""U_OPT1_Ecotaxe1"" WHERE art.""ItemCode"" = '" & Objets.StrClean(pItemCode, False) & "' " & _
            "UNION ALL " & _
            "SELECT CAST(2 AS INTEGER) AS ""FretNum"", ""U_ExpnsCode"" FROM OITM art INNER JOIN ""@OPT1_ECOTAXE"" eco ON eco.""Code"" = art.""U_OPT1_Ecotaxe2"" WHERE art.""ItemCode"" = '" & Objets.StrClean(pItemCode, False) & "' " & _
            "UNION ALL " & _
            "SELECT CAST(3 AS INTEGER) AS ""FretNum"", ""U_ExpnsCode"" FROM OITM art INNER JOIN ""@OPT1_ECOTAXE"" eco ON eco.""Code"" = art.""U_OPT1_Ecotaxe3"" WHERE art.""ItemCode"" = '" & Objets.StrClean(pItemCode, False) & "'"

        FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "GetFretLineNum sReq= " & sReq & vbNewLine, True, False, Nothing)

        ' Reopens the shared connection through VerifCnx when it is missing. The second check only
        ' logs whether that worked.
        If ADO.ADOcnSBO Is Nothing Then
            FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "PAS DE CONNECTION 1" & vbNewLine, True, False, Nothing)
            ADO.VerifCnx()
        Else
            FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "CONNECTION 1 OK" & vbNewLine, True, False, Nothing)
        End If
        If ADO.ADOcnSBO Is Nothing Then
            FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "PAS DE CONNECTION 2" & vbNewLine, True, False, Nothing)
        End If
        ' The three UNION ALL branches return one row per filled rule field whose code exists in
        ' "@OPT1_ECOTAXE". Empty or unknown codes yield no row.
        Dim dt As DataTable = ADOTools.QueryToDataTable(ADO.ADOcnSBO, sReq, "")
        FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "fIN REQUETE" & vbNewLine, True, False, Nothing)
        FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "GetFretLineNum dt.Rows.Count= " & dt.Rows.Count.ToString & vbNewLine, True, False, Nothing)

        For Each dr As DataRow In dt.Rows
            FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\WebconnectDebug.log", Format(Now, "HH:mm:ss : ") & "GetFretLineNum dr(""U_ExpnsCode"") , dr(""FretNum"") = " & dr("U_ExpnsCode").ToString & " , " & dr("FretNum").ToString & vbNewLine, True, False, Nothing)
            ' Compares as strings. Example: pFretSAP 5 matches a row whose U_ExpnsCode prints as
            ' "5", and that row's FretNum is returned.
            If dr("U_ExpnsCode").ToString = pFretSAP.ToString Then
                Return CInt(dr("FretNum"))
            End If
        Next

        ' Returning Nothing from an Integer function yields 0, which is outside the valid fret
        ' numbers 1 to 3.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the VatGroupI of an expense code given as text.
    ''' </summary>
    Public Shared Function GetVatCodeFromOEXD(pExpenseCode As String) As String
        Dim iExpnsCode As Integer
        ' A non-numeric input leaves iExpnsCode at 0, so the query looks up ExpnsCode 0. The text
        ' is never placed into the SQL.
        Integer.TryParse(pExpenseCode, iExpnsCode)
        Dim sReq As String = "SELECT ""VatGroupI"" FROM OEXD WHERE ""ExpnsCode"" = " & iExpnsCode.ToString
        Return SBOTools.GetSelect(sReq)
    End Function

    ''' <summary>
    ''' Same lookup as GetVatCodeFromOEXD, but it returns the VatGroupO column.
    ''' </summary>
    Public Shared Function GetVatCodeOFromOEXD(pExpenseCode As String) As String
        Dim iExpnsCode As Integer
        Integer.TryParse(pExpenseCode, iExpnsCode)
        ' Only the parsed integer is concatenated into the SQL, so the query text contains digits
        ' only.
        Dim sReq As String = "SELECT ""VatGroupO"" FROM OEXD WHERE ""ExpnsCode"" = " & iExpnsCode.ToString
        Return SBOTools.GetSelect(sReq)
    End Function
End Class
