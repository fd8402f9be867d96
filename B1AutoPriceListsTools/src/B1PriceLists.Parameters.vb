' Holds the price-update settings of one B1PriceLists configuration and moves them between three
' stores: .NET serialization, a per-company registry setting, and rows of a parameters table keyed
' by instance number. The serialization constructor restores the flags, strings and parameter
' collections, and most groups have their own Try block so data written without those keys still
' loads with defaults. The registry and table loaders both pass an XML string to FromXML, and the
' savers write the string produced by ToXML. Each table method sets the shared SBOTools.SBOcomp
' connection before its queries, and most then open a BusinessObjectManager around them.
Imports System.Runtime.Serialization
Imports IXVINOR_GeneralServiceSettings
Imports LorriNo
Imports ObsaTix.Objets
Partial Public Class B1PriceLists
    Implements ISerializable

#Region "Propriétés de la tables B1専Liens_nomenclature_ZU"
#End Region

#Region "Propriétés de la tables Params"
    ''' <summary>
    ''' Selects the row of the parameters table that this object loads from, saves to and deletes.
    ''' Instance 0 is the one LoadInstances lists as "Standard" and the one SetStandardInstance
    ''' reassigns.
    ''' </summary>
    Public Instance As Integer = 0
#Region "ZU"
    Public UpdatePricesFromZU As Boolean = False
    ''' <summary>
    ''' Restored whole from serialized data. When the key is missing, the outer Catch leaves the
    ''' empty collection created here.
    ''' </summary>
    Private ListZUParams As New Collection
#End Region
#Region "SQL"
    Public UpdatePricesFromSQL As Boolean = False
    Private ListSQLParams As New Collection
    Public SQL_LoadItemSpecificZUMode As Boolean = False
#End Region
#Region "Documents commerciaux"
    Public UpdateBasePriceOnDoc As Boolean = False
    Public UpdateQuotation As Boolean = False
    Public UpdateOrders As Boolean = False
    Public UpdateDeliveries As Boolean = False
    Public UpdateInvoices As Boolean = False
    Public UpdateReturns As Boolean = False
    Public UpdateCreditNotes As Boolean = False

    ' Liste UDF pour Mise ？ Jours Base
    Public UseBasePriceListDoc2 As Boolean = False
#End Region
#Region "Documents Lots"
    Public UpdateBasePriceDocsFromLots As Boolean = False
    ' Liste UDF pour Mise ？ Jours via Lots
#End Region

#Region "Depuis Requete"
    Public BasePriceFromQuery As Boolean = False
#End Region

#Region "Depuis..."
    ' Numéros de listes tarifaires pour le pré-calcul des nomenclatures
#End Region

#Region "Nomenclatures"
    Public UpdateNomenclatureCostPrice As Boolean = False
    ' Numéro de listes tarifaires pour MAJ par les coûts
    ' Numéro de listes tarifaires ？ Mettre ？ Jour par les coûts
#Region "Mise à jour du prix de vente"
    Public UpdateNomenclatureConvertDPA As Boolean = False
    Public UpdateNomenclatureVteCostPrice As Boolean = False
    ' Numéro de listes tarifaires pour MAJ par les coûts
    ' Numéro de listes tarifaires ？ Mettre ？ Jour par les coûts

    Public UpdateNomenclatureVteConvertDPA As Boolean = False
#End Region

    Public UpdateNomenclatureCompPrice As Boolean = False
    Public UpdateNomenclatureAssComp As Boolean = False
    Public UpdateNomenclatureModelComp As Boolean = False
    Public UpdateNomenclatureVentesComp As Boolean = False
    Public UpdateNomenclatureProdComp As Boolean = False

    Public UpdateNomenclatureProdComp_CalculationMethod As en_UpdateNomenclatureProdComp_CalculationMethod = en_UpdateNomenclatureProdComp_CalculationMethod.Standard

    Public DisassemblyBoM_VentilationType As en_DisassemblyBoM_VentilationType = en_DisassemblyBoM_VentilationType.Quantity
#End Region

#Region "Maj prix Unitaire"
    Public UpdateUnitPriceOnDoc As Boolean = False
    Public UpdateUnitPriceOnSalesQuotations As Boolean = False
    Public UpdateUnitPriceOnSalesOrders As Boolean = False
    Public UpdateUnitPriceOnPurchaseQuotations As Boolean = False
    Public UpdateUnitPriceOnPurchaseOrders As Boolean = False

    Public UnitPriceListSalesDocQueryMode As Boolean = False
    Public UnitPriceListPurDocQueryMode As Boolean = False
#End Region

    Public ZU_Do_Precalcul As Boolean = False
    Public ZU_Precalcul As String = ""
    Public SQL_Do_Precalcul As Boolean = False
    Public SQL_Precalcul As String = ""

#Region "Lots"
    Public UpdateZULots As Boolean = False
    Public Lots_Do_Precalcul As Boolean = False
    Public Lots_Precalcul As String = ""
    Private ListLotsParams As New Collection
#End Region

#End Region


    ''' <summary>
    ''' Dictionaries keyed by string. They are neither read nor written in this part of the class.
    ''' </summary>
    Private ColofBasePrice As New Dictionary(Of String, Double)
    Private ColofManageType As New Dictionary(Of String, String)

#Region "Initialisation..."
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Fields are read in a fixed order. The unguarded reads (DBName, the ZU/SQL lists, the
    ''' document flags, the base price lists and the first nomenclature group) sit only under the
    ''' outer Try. If one of them fails, every later field keeps its initializer default.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            DBName = info.GetString("DBName")

            UpdatePricesFromZU = info.GetBoolean("UpdatePricesFromZU")
            ListZUParams = info.GetValue("ListZUParams", GetType(Collection))
            UpdatePricesFromSQL = info.GetBoolean("UpdatePricesFromSQL")
            ListSQLParams = info.GetValue("ListSQLParams", GetType(Collection))

            UpdateBasePriceOnDoc = info.GetBoolean("UpdateBasePriceOnDoc")
            UpdateQuotation = info.GetBoolean("UpdateQuotation")
            UpdateOrders = info.GetBoolean("UpdateOrders")
            UpdateDeliveries = info.GetBoolean("UpdateDeliveries")
            UpdateInvoices = info.GetBoolean("UpdateInvoices")
            UpdateReturns = info.GetBoolean("UpdateReturns")
            UpdateCreditNotes = info.GetBoolean("UpdateCreditNotes")
            DocumentToUpdate = info.GetString("DocumentToUpdate")

            BasePriceListDoc = info.GetString("BasePriceListDoc")
            ' Keys added after the first format are read inside their own Try. A missing key then
            ' falls back to defaults for that group only, and reading continues with the next
            ' group.
            Try
                ' The stored value is read as a string and converted to Boolean by Visual Basic,
                ' so "True" or "False" convert. Any other text raises and lands in the Catch,
                ' which resets both fields.
                UseBasePriceListDoc2 = info.GetString("UseBasePriceListDoc2")
                BasePriceListDoc2 = info.GetString("BasePriceListDoc2")
            Catch ex As Exception
                UseBasePriceListDoc2 = False
                BasePriceListDoc2 = ""
            End Try

            Try
                BasePriceFromQuery = info.GetBoolean("BasePriceFromQuery")
                BasePriceQuery = info.GetString("BasePriceQuery")
            Catch ex As Exception
                BasePriceFromQuery = False
                BasePriceQuery = ""
            End Try
            Try
                BasePricePrecalcul = info.GetString("BasePricePrecalcul")
            Catch ex As Exception
                BasePricePrecalcul = ""
            End Try


            Try
                UpdateBasePriceDocsFromLots = info.GetBoolean("UpdateBasePriceDocsFromLots")
                BasePriceZULots = info.GetString("BasePriceZULots")
            Catch ex As Exception
                UpdateBasePriceDocsFromLots = False
                BasePriceZULots = ""
            End Try

            UpdateNomenclatureCostPrice = info.GetBoolean("UpdateNomenclatureCostPrice")
            BasePriceNomenclautreComponents = info.GetString("BasePriceNomenclautreComponents")
            TargetPriceListNomenclatures = info.GetString("TargetPriceListNomenclatures")
            ' Only the flag is reset in the Catch. Strings read before the failing key keep the
            ' values already assigned.
            Try
                UpdateNomenclatureVteCostPrice = info.GetBoolean("UpdateNomenclatureVteCostPrice")
                BasePriceNomenclautreVteComponents = info.GetString("BasePriceNomenclautreVteComponents")
                TargetPriceListNomenclaturesVte = info.GetString("TargetPriceListNomenclaturesVte")
                UpdateNomenclatureVteConvertDPA = info.GetBoolean("UpdateNomenclatureVteConvertDPA")
            Catch ex As Exception
                UpdateNomenclatureVteCostPrice = False
            End Try
            Try
                UpdateNomenclatureConvertDPA = info.GetBoolean("UpdateNomenclatureConvertDPA")
                UpdateNomenclatureCompPrice = info.GetBoolean("UpdateNomenclatureCompPrice")
                UpdateNomenclatureAssComp = info.GetBoolean("UpdateNomenclatureAssComp")
                UpdateNomenclatureModelComp = info.GetBoolean("UpdateNomenclatureModelComp")
                UpdateNomenclatureVentesComp = info.GetBoolean("UpdateNomenclatureVentesComp")
                UpdateNomenclatureProdComp = info.GetBoolean("UpdateNomenclatureProdComp")
            Catch ex As Exception
                UpdateNomenclatureConvertDPA = False
                UpdateNomenclatureCompPrice = False
                UpdateNomenclatureAssComp = False
                UpdateNomenclatureModelComp = False
                UpdateNomenclatureVentesComp = False
                UpdateNomenclatureProdComp = False
            End Try
            Try
                ' The Int16 value is converted to the enum. A missing key leaves the Standard
                ' default because the Catch is empty.
                UpdateNomenclatureProdComp_CalculationMethod = info.GetInt16("UpdateNomenclatureProdComp_CalculationMethod")
            Catch ex As Exception
            End Try
            Try
                ' If the base price key is missing, the ventilation type is never read and keeps
                ' Quantity.
                DisassemblyBoM_BasePrice = info.GetString("DisassemblyBoM_BasePrice")
                DisassemblyBoM_VentilationType = info.GetInt16("DisassemblyBoM_VentilationType")
            Catch ex As Exception
            End Try

            Try
                UpdateUnitPriceOnDoc = info.GetBoolean("UpdateUnitPriceOnDoc")
                UpdateUnitPriceOnSalesQuotations = info.GetBoolean("UpdateUnitPriceOnSalesQuotations")
                UpdateUnitPriceOnSalesOrders = info.GetBoolean("UpdateUnitPriceOnSalesOrders")
                UpdateUnitPriceOnPurchaseQuotations = info.GetBoolean("UpdateUnitPriceOnPurchaseQuotations")
                UpdateUnitPriceOnPurchaseOrders = info.GetBoolean("UpdateUnitPriceOnPurchaseOrders")
                UnitPriceSalesDocumentToUpdate = info.GetString("UnitPriceSalesDocumentToUpdate")
                UnitPricePurchaseDocumentToUpdate = info.GetString("UnitPricePurchaseDocumentToUpdate")
                UnitPriceListSalesDoc = info.GetString("UnitPriceListSalesDoc")
                UnitPriceListPurDoc = info.GetString("UnitPriceListPurDoc")
            Catch ex As Exception
                UpdateUnitPriceOnDoc = False
                UpdateUnitPriceOnSalesQuotations = False
                UpdateUnitPriceOnSalesOrders = False
                UpdateUnitPriceOnPurchaseQuotations = False
                UpdateUnitPriceOnPurchaseOrders = False
                UnitPriceSalesDocumentToUpdate = ""
                UnitPricePurchaseDocumentToUpdate = ""
                UnitPriceListSalesDoc = ""
                UnitPriceListPurDoc = ""
            End Try
            ' The four precalculation fields form one group. One missing key resets all four,
            ' including any already read.
            Try
                ZU_Do_Precalcul = info.GetBoolean("ZU_Do_Precalcul")
                ZU_Precalcul = info.GetString("ZU_Precalcul")
                SQL_Do_Precalcul = info.GetBoolean("SQL_Do_Precalcul")
                SQL_Precalcul = info.GetString("SQL_Precalcul")
            Catch ex As Exception
                ZU_Do_Precalcul = False
                ZU_Precalcul = ""
                SQL_Do_Precalcul = False
                SQL_Precalcul = ""
            End Try
            Try
                UpdateZULots = info.GetBoolean("UpdateZULots")
                ' A missing key yields a fresh empty collection rather than the default instance,
                ' so the lots list is never Nothing after this block.
                ListLotsParams = info.GetValue("ListLotsParams", GetType(Collection))
                Lots_Do_Precalcul = info.GetBoolean("Lots_Do_Precalcul")
                Lots_Precalcul = info.GetString("Lots_Precalcul")
            Catch ex As Exception
                UpdateZULots = False
                ListLotsParams = New Collection()
                Lots_Do_Precalcul = False
                Lots_Precalcul = ""
            End Try
            Try
                UnitPriceListSalesDocQueryMode = info.GetBoolean("UnitPriceListSalesDocQueryMode")
                UnitPriceListPurDocQueryMode = info.GetBoolean("UnitPriceListPurDocQueryMode")
                UnitPriceListSalesDocQuery = info.GetString("UnitPriceListSalesDocQuery")
                UnitPriceListPurDocQuery = info.GetString("UnitPriceListPurDocQuery")
            Catch ex As Exception
                UnitPriceListSalesDocQueryMode = False
                UnitPriceListPurDocQueryMode = False
            End Try
            Try
                SQL_LoadItemSpecificZUMode = info.GetBoolean("SQL_LoadItemSpecificZUMode")
                SQL_LoadItemSpecificZU = info.GetString("SQL_LoadItemSpecificZU")
                SQL_LoadItemComplement = info.GetString("SQL_LoadItemComplement")
            Catch ex As Exception
                SQL_LoadItemSpecificZUMode = False
                SQL_LoadItemSpecificZU = ""
                SQL_LoadItemComplement = ""
            End Try
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Chargement/Sauvegarde dans la base de registre"
    ''' <summary>
    ''' Returns Nothing when the company has no saved setting. "/" is the default passed to
    ''' GlobalGetSetting and is also the marker DeleteFromRegistry writes, so both cases read as
    ''' absent.
    ''' </summary>
    Public Shared Function LoadFromRegistry(pSocieteName As String) As B1PriceLists
        Dim ValStr As String

        If GlobalGetSetting("B1AutoPriceLists", "ConfigSociété", pSocieteName, "/", Nothing) = "/" Then Return Nothing

        ' The setting is read a second time to get the actual XML. The first call served only as
        ' the existence test.
        ValStr = GlobalGetSetting("B1AutoPriceLists", "ConfigSociété", pSocieteName, "/", Nothing)

        Return FromXML(ValStr)
    End Function
#End Region

#Region "Chargement/Sauvegarde dans l'UDT"
    ''' <summary>
    ''' A caller-supplied company is reused; otherwise a connection is opened for pSocieteName.
    ''' pComp is never assigned back.
    ''' </summary>
    Public Shared Function LoadFromUDT(pSocieteName As String, ByVal pInstanceNo As Integer, Optional ByRef pComp As SAPquadaTec.Company = Nothing) As B1PriceLists
        Dim oComp As SAPquadaTec.Company = Nothing
        If pComp Is Nothing Then
            oComp = B1AutoPriceLists_Tools.GetConnection(pSocieteName, Nothing)
        Else
            oComp = pComp
        End If

        ' GetSelect and BusinessObjectManager work through this shared company, so it must be set
        ' before them. This also changes the connection used by any later SBOTools call elsewhere.
        SBOTools.SBOcomp = oComp
        Using bobm As New SBOTools.DI.BusinessObjectManager(Nothing)
            Dim sql As String
            sql = SBOTools.GetSelect("SELECT TOP 1 ""U_Params"" FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance""=" & pInstanceNo.ToString())
            ' GetSelect gives "" when no row exists for the instance. That is reported as Nothing,
            ' just as LoadFromRegistry reports a missing setting.
            If sql = "" Then

                Return Nothing
            Else
                Dim Parameters As B1PriceLists = B1PriceLists.FromXML(sql)
                ' Instance and DBName come from the call, not from the stored XML. A copy stays
                ' tied to the row and company it was read from, even if its XML carries other
                ' values.
                Parameters.Instance = pInstanceNo
                Parameters.DBName = pSocieteName

                Return Parameters
            End If
        End Using
    End Function
    ''' <summary>
    ''' Builds a list of instances for selection, Standard first. For example, rows with instances
    ''' 0, 2 and 5 give (0, "Standard"), (2, "Instance 2"), (5, "Instance 5").
    ''' </summary>
    Public Shared Function LoadInstances(pSocieteName As String) As DataTable
        Dim oComp As SAPquadaTec.Company = Nothing
        oComp = B1AutoPriceLists_Tools.GetConnection(pSocieteName, Nothing)

        Dim rslt As New DataTable
        rslt.Columns.Add("Code", GetType(Integer))
        rslt.Columns.Add("Name", GetType(String))
        ' Row 0 is added even if the table has no instance 0 row. The query below excludes 0 so it
        ' is not listed twice.
        rslt.Rows.Add(0, "Standard")


        SBOTools.SBOcomp = oComp
        Using bobm As New SBOTools.DI.BusinessObjectManager(Nothing)
            Dim recUDT As SAPquadaTec.Recordset = Nothing
            Dim sql As String
            sql = "SELECT Distinct ""U_Instance"" FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance"" <> 0 "
            recUDT = bobm.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            recUDT.DoQuery(sql)
            While Not recUDT.EoF
                rslt.Rows.Add(recUDT.Fields.Item(0).Value, "Instance " & recUDT.Fields.Item(0).Value.ToString())
                recUDT.MoveNext()
            End While
        End Using

        Return rslt
    End Function
    ''' <summary>
    ''' Returns -1 when no Standard (instance 0) row exists yet. Otherwise it stores a new default
    ''' configuration under the next number and returns that number.
    ''' </summary>
    Public Shared Function CreateInstance(pSocieteName As String) As Integer
        Dim oComp As SAPquadaTec.Company = Nothing
        oComp = B1AutoPriceLists_Tools.GetConnection(pSocieteName, Nothing)

        SBOTools.SBOcomp = oComp
        Using bobm As New SBOTools.DI.BusinessObjectManager(Nothing)
            Dim recUDT As SAPquadaTec.Recordset = Nothing
            Dim sql As String

            sql = "SELECT 1 FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance"" = 0 "
            recUDT = bobm.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            recUDT.DoQuery(sql)
            If recUDT.EoF Then
                Return -1
            End If
            ' The new number is the table maximum plus one. With instances 0, 1 and 3 stored, the
            ' new instance is 4.
            sql = "SELECT MAX(""U_Instance"") FROM ""@SYMETIX_B1APL_PARAMS"""
            recUDT.DoQuery(sql)
            If Not recUDT.EoF Then
                Dim Parameters As New B1_AutoPriceLists_Tools.B1PriceLists
                Parameters.DBName = pSocieteName
                Parameters.Instance = recUDT.Fields.Item(0).Value + 1

                ' SaveToUDT finds no row for the new number, so it inserts one holding the default
                ' settings and reserves the number.
                Parameters.SaveToUDT()

                Return Parameters.Instance
            End If
        End Using

    End Function
    ''' <summary>
    ''' Swaps instance numbers between the current Standard row and the chosen instance. For
    ''' example, if instance 0 has Code "1" and instance 3 has Code "4", Code "4" becomes 0 and Code
    ''' "1" becomes 3.
    ''' </summary>
    Public Shared Function SetStandardInstance(pSocieteName As String, ByVal pInstanceNo As Integer) As Boolean
        Dim oComp As SAPquadaTec.Company = Nothing
        oComp = B1AutoPriceLists_Tools.GetConnection(pSocieteName, Nothing)

        SBOTools.SBOcomp = oComp
        ' Both codes are read before either UPDATE runs. Reading after the first update would find
        ' the promoted row under instance 0 and lose the old Standard row's code.
        Dim VCode As String = SBOTools.GetSelect("SELECT TOP 1 ""Code"" FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance""=0")
        Dim VNewCode As String = SBOTools.GetSelect("SELECT TOP 1 ""Code"" FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance""=" & pInstanceNo.ToString())
        ' Returns False without changes when there is no Standard row.
        If VCode <> "" Then
            SBOTools.SQLExec("UPDATE ""@SYMETIX_B1APL_PARAMS"" set ""U_Instance"" = 0 where ""Code"" = '" & StrClean(VNewCode, False) & "'")
            SBOTools.SQLExec("UPDATE ""@SYMETIX_B1APL_PARAMS"" set ""U_Instance"" = " & pInstanceNo.ToString() & " where ""Code"" = '" & StrClean(VCode, False) & "'")
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub SaveToRegistry()
        ' Stores the whole configuration as XML under the company name, which is the key
        ' LoadFromRegistry reads.
        GlobalSaveSetting("B1AutoPriceLists", "ConfigSociété", DBName, ToXML, Nothing)
    End Sub
    Public Sub SaveToUDT()
        Dim oComp As SAPquadaTec.Company = Nothing
        oComp = B1AutoPriceLists_Tools.GetConnection(DBName, Nothing)

        SBOTools.SBOcomp = oComp
        Using bobm As New SBOTools.DI.BusinessObjectManager(Nothing)
            Dim recUDT As SAPquadaTec.Recordset = Nothing
            Dim Code As String
            Dim sql As String

            ' An existing row for this instance is updated in place. Otherwise a new row is
            ' inserted.
            Code = SBOTools.GetSelect("SELECT TOP 1 ""Code"" FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance"" = " & Instance.ToString())
            sql = ""
            If Code = "" Then
                ' Code and Name are both set to the largest numeric Code plus one, stored as text.
                ' Existing codes "1", "2" and "7" give "8", and an empty table gives "1" through
                ' COALESCE. Every existing Code must cast to integer for this to run.
                sql = "INSERT INTO ""@SYMETIX_B1APL_PARAMS""(""Code"", ""Name"", ""U_Params"", ""U_Instance"")" _
                        & " SELECT CAST(COALESCE(MAX(CAST(""Code"" as integer)),0)+1 as nvarchar(30)), CAST(COALESCE(MAX(CAST(""Code"" as integer)),0)+1 as nvarchar(30)), '" & StrCleanInnerXML(ToXML(), False) & "'," & Instance.ToString() & " FROM ""@SYMETIX_B1APL_PARAMS"""
            Else
                ' The XML passes through StrCleanInnerXML before it is placed between the quotes
                ' of the SQL literal. The insert above does the same.
                sql = "UPDATE ""@SYMETIX_B1APL_PARAMS"" SET ""U_Params"" = '" & StrCleanInnerXML(ToXML(), False) & "' WHERE ""Code"" = '" & Code & "'"
            End If
            recUDT = bobm.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            recUDT.DoQuery(sql)
        End Using
    End Sub

    ''' <summary>
    ''' With the default True, the setting is overwritten with the "/" marker that LoadFromRegistry
    ''' treats as absent. With False, the setting is dropped entirely.
    ''' </summary>
    Public Sub DeleteFromRegistry(Optional ByVal pOldVersion As Boolean = True)
        If pOldVersion = True Then
            GlobalSaveSetting("B1AutoPriceLists", "ConfigSociété", DBName, "/", Nothing)
        Else
            GlobalDropSetting("B1AutoPriceLists", "ConfigSociété", DBName, False, Nothing)
        End If
    End Sub
    Public Sub DeleteFromUDT()
        Dim oComp As SAPquadaTec.Company = Nothing
        oComp = B1AutoPriceLists_Tools.GetConnection(DBName, Nothing)

        SBOTools.SBOcomp = oComp
        Using bobm As New SBOTools.DI.BusinessObjectManager(Nothing)
            Dim recUDT As SAPquadaTec.Recordset = Nothing
            Dim sql As String

            ' Removes every row carrying this instance number, including the Standard row when
            ' Instance is 0.
            sql = "DELETE FROM ""@SYMETIX_B1APL_PARAMS"" where ""U_Instance"" = " & Instance.ToString()
            recUDT = bobm.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            recUDT.DoQuery(sql)
        End Using
    End Sub
#End Region


    ''' <summary>
    ''' Shows the message on the status label only when one is given. The late-bound doevents call
    ''' on pMyApp lets the UI repaint during long runs. Every message is also sent to the shared
    ''' logger at the given level, whether or not a label exists.
    ''' </summary>
    Sub addlogs(ByVal pmessage As String, ByVal plevel As clsGeneralSetting.Logger.En_LogDetail, ByVal pInfos As System.Windows.Forms.ToolStripStatusLabel, ByVal pMyApp As Object)
        If pInfos IsNot Nothing Then
            pInfos.Text = pmessage
            pMyApp.doevents()
        End If
        B1AutoPriceLists_Tools.logger.AddLog(pmessage, plevel)

    End Sub
End Class
