' Recomputes bill-of-materials prices in SAP Business One and runs the scheduled price jobs.
' DoNomenclatureUpdatePrice walks a tree recursively, sums each component's quantity times its
' base price and writes the total to one price list line of the parent item. UpdateDisassemblyBoM
' works the other way: it spreads a given parent price over the tree's component lines.
' DoAllUpdates is the scheduled entry point. It connects to each configured database, loads every
' parameter instance and runs up to five update jobs, each gated by its own schedule.
Imports LorriNo
Imports ObsaTix
Imports IXVINOR_GeneralServiceSettings

''' <summary>
''' Classe pour la mise à jour des articles
''' </summary>
Partial Public Class B1PriceLists

    ''' <summary>
    ''' Prices one tree, recursing into sub-trees first, and returns False if any item update fails.
    ''' pColAlreadyUpdated is shared across the whole recursion. An item is added to it only after
    ''' its own pass ends, so a sub-assembly used in several parents is priced once. Currency
    ''' mismatches and unknown price lists throw rather than return False.
    ''' </summary>
    Private Function DoNomenclatureUpdatePrice(ByVal pMode As Char, ByRef pComp As SAPquadaTec.Company, _
                                               ByVal pItemCode As String, ByRef pColAlreadyUpdated As Collection, _
                                               ByVal pinfos As Object, ByVal pmyapp As Object) As Boolean

        Dim BasePriceNomenclautreComponents As String
        Dim TargetPriceListNomenclatures As String
        Dim UpdateNomenclatureConvertDPA As Boolean

        ' Production settings are the default; only mode "V" (either case) switches to sales trees
        ' ("S") and the sales-specific settings.
        Dim resCFL As String = "production"
        Dim treetype As String = "P"
        BasePriceNomenclautreComponents = Me.BasePriceNomenclautreComponents
        UpdateNomenclatureConvertDPA = Me.UpdateNomenclatureConvertDPA
        TargetPriceListNomenclatures = Me.TargetPriceListNomenclatures

        Select Case Char.ToUpper(pMode)
            Case "V"c
                resCFL = "ventes"
                treetype = "S"
                BasePriceNomenclautreComponents = Me.BasePriceNomenclautreVteComponents
                UpdateNomenclatureConvertDPA = Me.UpdateNomenclatureVteConvertDPA
                TargetPriceListNomenclatures = Me.TargetPriceListNomenclaturesVte
        End Select

        Using oCompany = New SBOTools.DI.BusinessObjectManager(pComp)
            Dim ors As SAPquadaTec.Recordset
            Dim ors2 As SAPquadaTec.Recordset
            ors = oCompany.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            ors2 = oCompany.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            ' Column 2 is non-empty only when the component itself heads a tree of the same type,
            ' because of the left join on TreeType. Column 3 is the line's own price list, used
            ' when the source list is defined per line.
            ors.DoQuery("Select T0.""Code"", t0.""Quantity"", T1.""Code"", T0.""PriceList"" from ITT1 T0 left join OITT T1 on T1.""Code""=T0.""Code"" and T1.""TreeType""='" & treetype & "' where T0.""Father""='" & Objets.StrClean(pItemCode, False) & "'")
            addlogs("Mise à jour de la nomenclature de " & resCFL & """" & pItemCode & """", clsGeneralSetting.Logger.En_LogDetail.All, pinfos, pmyapp)
            Dim TotalPrice As Double = 0
            Dim Quantity As Integer
            Dim MainCurrency As String = ""
            While Not ors.EoF
                ' Sub-trees are priced before their price is read below, so the parent total uses
                ' the freshly computed component price.
                If ors.Fields.Item(2).Value <> "" AndAlso Not pColAlreadyUpdated.Contains(ors.Fields.Item(2).Value) Then
                    If Not DoNomenclatureUpdatePrice(pMode, pComp, ors.Fields.Item(2).Value, pColAlreadyUpdated, pinfos, pmyapp) Then
                        Return False
                    End If
                End If

                Dim query As String
                ' With the sentinel text, each line's own price list field picks the source: "-1"
                ' for last purchase price, "-2" for last evaluated price, any other value for a
                ' price list number. Otherwise the setting names the source for every line.
                If BasePriceNomenclautreComponents <> "(Liste définie dans la nomenclature)" Then
                    Select Case BasePriceNomenclautreComponents
                        Case "(Dernier Prix d'achat)"
                            If UpdateNomenclatureConvertDPA Then
                                ' When the last purchase currency is not the system currency, the
                                ' price is converted with the rate of the last purchase date. It
                                ' is multiplied under direct quotation and divided otherwise, then
                                ' rounded to the company's price decimals. For example, 10 at rate
                                ' 1.1 gives 11 with DirectRate 'Y' and about 9.09 without it.
                                query = "Select ROUND(
	CASE WHEN  OITM.""LastPurCur"" <> OADM.""SysCurrncy"" then 
		case when OADM.""DirectRate""='Y' then  OITM.""LastPurPrc""* ORTT.""Rate"" else  OITM.""LastPurPrc""/ ORTT.""Rate"" end 
	else OITM.""LastPurPrc"" end
	, OADM.""PriceDec"")  ""LastPurPrc"" , OADM.""SysCurrncy"" as ""LastPurCur""
from OITM 
INNER JOIN OADM on 1=1
LEFT JOIN ORTT on OITM.""LastPurCur""=ORTT.""Currency"" and OITM.""LastPurDat""= ORTT.""RateDate""
Where OITM.""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and COALESCE(OITM.""LastPurPrc"",-1)>=0 "
                            Else
                                ' COALESCE(...,-1)>=0 drops items with no price, so such a
                                ' component returns no row and adds nothing to the total.
                                query = "Select ""LastPurPrc"", ""LastPurCur"" from OITM where ""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and COALESCE(""LastPurPrc"",-1)>=0"
                            End If
                        Case "(Dernier Prix déterminé)"
                            query = "Select ""LstEvlPric"", (SELECT ""SysCurrncy"" from OADM) from OITM where ""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and COALESCE(""LstEvlPric"",-1)>=0"
                        Case Else 'Liste
                            ' Here the price list is matched by its name, whereas the per-line
                            ' branch below matches by list number.
                            query = "Select ""Price"" , ""Currency"" from ITM1 T1 inner join OPLN T2 on T2.""ListNum""=T1.""PriceList"" where T1.""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and T2.""ListName""='" & StrClean(BasePriceNomenclautreComponents, False) & "'"
                    End Select
                Else
                    Select Case ors.Fields.Item(3).Value.ToString
                        Case "-1" 'Dernier Prix d'achat
                            If UpdateNomenclatureConvertDPA Then
                                query = "Select ROUND(
	CASE WHEN  OITM.""LastPurCur"" <> OADM.""SysCurrncy"" then 
		case when OADM.""DirectRate""='Y' then  OITM.""LastPurPrc""* ORTT.""Rate"" else  OITM.""LastPurPrc""/ ORTT.""Rate"" end 
	else OITM.""LastPurPrc"" end
	, OADM.""PriceDec"")  ""LastPurPrc"" , OADM.""SysCurrncy"" as ""LastPurCur""
from OITM 
INNER JOIN OADM on 1=1
LEFT JOIN ORTT on OITM.""LastPurCur""=ORTT.""Currency"" and OITM.""LastPurDat""= ORTT.""RateDate""
Where OITM.""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and  COALESCE(OITM.""LastPurPrc"",-1)>=0 "
                            Else
                                query = "Select ""LastPurPrc"", ""LastPurCur"" from OITM where ""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and COALESCE(""LastPurPrc"",-1)>=0"
                            End If
                        Case "-2" 'Dernier Prix déterminé
                            query = "Select ""LstEvlPric"", (SELECT ""SysCurrncy"" from OADM) from OITM where ""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and COALESCE(""LstEvlPric"",-1)>=0"
                        Case Else 'Liste
                            query = "Select ""Price"", ""Currency""  from ITM1 T0 where T0.""ItemCode""='" & StrClean(ors.Fields.Item(0).Value.ToString, False) & "' and T0.""PriceList""='" & StrClean(ors.Fields.Item(3).Value.ToString, False) & "'"
                    End Select
                End If

                addlogs(query, clsGeneralSetting.Logger.En_LogDetail.Debug, Nothing, Nothing)
                ors2.DoQuery(query)
                ' A component with no price row is skipped silently; it neither adds to the total
                ' nor sets the currency.
                If Not ors2.EoF Then
                    TotalPrice += ors.Fields.Item(1).Value * ors2.Fields.Item(0).Value
                    ' Only a positive price sets a currency, so zero-priced components cannot
                    ' cause a mismatch. For example, components priced in two different currencies
                    ' throw, but a zero-priced line in another currency does not.
                    Dim tmpMainCurrency As String = IIf(ors2.Fields.Item(0).Value > 0, ors2.Fields.Item(1).Value, "")
                    If MainCurrency <> "" AndAlso tmpMainCurrency <> "" AndAlso MainCurrency <> tmpMainCurrency Then
                        Throw New Exception("La mise à jour de l'article " & pItemCode & " est impossible. Les devises des prix de base sont différentes pour les composants.")
                    End If
                    If tmpMainCurrency <> "" Then MainCurrency = tmpMainCurrency
                End If
                ors.MoveNext()
            End While
            ' Reads the tree header to get the batch quantity and the tree's default price list.
            ors.DoQuery("Select ""Qauntity"", ""PriceList"" from OITT where ""Code"" ='" & StrClean(pItemCode, False) & "'")

            If Not ors.EoF Then
                ' Turns the batch total into a unit price. For example, components totaling 120
                ' for a tree quantity of 4 give 30. If the header is missing, the total stays
                ' undivided and the target list number stays 0.
                TotalPrice = TotalPrice / ors.Fields.Item(0).Value
                Quantity = ors.Fields.Item(1).Value
            End If

            ' A named target list overrides the tree's own price list; the variable Quantity
            ' carries the price list number from here on.
            If TargetPriceListNomenclatures <> "(Liste définie dans la nomenclature)" Then
                ors.DoQuery("Select ""ListNum"" from OPLN where ""ListName""='" & StrClean(TargetPriceListNomenclatures, False) & "'")
                If ors.EoF Then
                    Throw New Exception("La liste de prix " & TargetPriceListNomenclatures & " est introuvable (Recherche liste de prix)")
                End If
                Quantity = ors.Fields.Item(0).Value
            End If

            Dim oItem As SAPquadaTec.Items
            oItem = oCompany.GetBusinessObject(SAPquadaTec.BoObjectTypes.oItems)
            ' If the item cannot be read, no price is written, yet the item is still marked as
            ' updated and True is returned.
            If oItem.GetByKey(pItemCode) Then
                Dim i As Integer
                ' Moves the price list cursor to the target list. If none matches, the cursor is
                ' left on the last line and the check below throws.
                For i = 0 To oItem.PriceList.Count - 1
                    oItem.PriceList.SetCurrentLine(i)
                    If oItem.PriceList.PriceList = Quantity Then Exit For
                Next

                If oItem.PriceList.PriceList <> Quantity Then
                    Throw New Exception("La liste de prix n°" & Quantity.ToString & " est introuvable (Recherche liste de prix)")
                End If

                oItem.PriceList.Price = TotalPrice
                oItem.PriceList.Currency = MainCurrency
                If oItem.Update <> 0 Then
                    addlogs("La mise à jour de l'article " & oItem.ItemCode & " a échouée : " & SBOcomp.GetLastErrorDescription & " (oItem.Update())", clsGeneralSetting.Logger.En_LogDetail.Errors, pinfos, pmyapp)
                    Return False
                Else
                    addlogs("Mise à jour de l'article " & oItem.ItemCode & " effectuée", clsGeneralSetting.Logger.En_LogDetail.Verbose, pinfos, pmyapp)
                End If
            End If

            If Not pColAlreadyUpdated.Contains(pItemCode) Then
                pColAlreadyUpdated.Add(pItemCode, pItemCode)
            End If
            Return True
        End Using
    End Function

    Public Enum en_UpdateNomenclatureProdComp_CalculationMethod
        Standard
        Désassemblage
    End Enum
    ''' <summary>
    ''' Quantity weights each line by its quantity, and UDF_Coeff weights it by the
    ''' U_SYMETIX_APL_Coef user field.
    ''' </summary>
    Public Enum en_DisassemblyBoM_VentilationType
        Quantity
        UDF_Coeff
    End Enum
    'Propriétés de stockage pour accélérer les traitements
    'Propriétés communes
    ' Propriétés spécifiques à la vente
    ' Mode de calcul de la ventilation lors du désassemblage

    Public Sub UpdateDisassemblyBoM(ByVal pBoMItemCode As String, ByVal pBoMPrice As Double, ByVal pBoMCurrency As String,
    ByVal pBoMCoef100 As Double, ByRef ocomp As SBOTools.DI.BusinessObjectManager)

        Dim oBoM As SAPquadaTec.ProductTrees
        oBoM = ocomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oProductTrees)
        If oBoM.GetByKey(pBoMItemCode) Then
            Dim Distributed As Double = 0
            Dim NewQuantity As Double = 0
            NewQuantity = pBoMCoef100
            For i As Integer = 0 To oBoM.Items.Count - 1
                oBoM.Items.SetCurrentLine(i)
                Dim clcPriceBased As Double = pBoMPrice - Distributed
                Dim clcCoef As Double = 0
                Select Case DisassemblyBoM_VentilationType
                    Case en_DisassemblyBoM_VentilationType.UDF_Coeff
                        clcCoef = oBoM.Items.UserFields.Fields.Item("U_SYMETIX_APL_Coef").Value
                    Case Else
                        clcCoef = oBoM.Items.Quantity
                End Select
                ' Negative weights are refused because the remaining-share formula assumes the
                ' weights only reduce the remaining total.
                If clcCoef < 0 Then Throw New Exception("Echec lors de la mise à jour : la valorisation des composants en mode désassemblage n'est pas géré si un composant dispose d'un coefficient négatif")
                Dim clcPrice As Double = Math.Round(clcPriceBased * clcCoef / NewQuantity / oBoM.Items.Quantity, SBOcomp.GetCompanyService.GetAdminInfo.PriceAccuracy)
                If i = oBoM.Items.Count - 1 Then
                    clcPrice = Math.Round(clcPriceBased / oBoM.Items.Quantity, SBOcomp.GetCompanyService.GetAdminInfo.PriceAccuracy)
                    oBoM.Items.Price = clcPrice
                Else
                    Distributed += clcPrice * oBoM.Items.Quantity
                    oBoM.Items.Price = clcPrice
                End If
                NewQuantity -= clcCoef
                oBoM.Items.Currency = pBoMCurrency
            Next
            ' All line prices are saved in a single tree update; a failure throws with the
            ' company's last error text.
            If oBoM.Update <> 0 Then
                Throw New System.Exception("Echec lors de la mise à jour : " & SBOcomp.GetLastErrorDescription())
            End If
        Else
            Throw New System.Exception("Acces Impossible. ")
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when an error occurred and error mail is enabled. In every other case the
    ''' log is cleared and True is returned.
    ''' </summary>
    Public Shared Function DoAllUpdates() As Boolean
        Dim HasError As Boolean
        B1AutoPriceLists_Tools._Logger = Nothing
        HasError = False
        Try
            Dim LicenceStatus As String = B1AutoPriceLists_Tools.CheckLicence()
            ' A licence failure skips all databases but still reaches the error mail step after
            ' the Try block.
            If LicenceStatus <> "OK" Then
                B1AutoPriceLists_Tools.logger.AddLog("La licence n'est pas valide : " & LicenceStatus, clsGeneralSetting.Logger.En_LogDetail.Critical)
                HasError = True
                Exit Try
            End If
            For DbIndex As Integer = 0 To B1AutoPriceLists_Tools.Settings(False).DBCount - 1
                Dim oCompany As SAPquadaTec.Company = B1AutoPriceLists_Tools.GetConnection(B1AutoPriceLists_Tools.Settings(False).DBItem(DbIndex).name, Nothing)
                ' The shared company field is set per database before any instance of that
                ' database is processed.
                SBOcomp = oCompany
                Dim Instances As New List(Of Integer)
                Using oBOM As New SBOTools.DI.BusinessObjectManager(Nothing)
                    Dim ors As SAPquadaTec.Recordset = oBOM.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    ' Each distinct U_Instance value in the parameters table is a separate
                    ' configuration run against the same database.
                    ors.DoQuery("SELECT Distinct ""U_Instance"" FROM ""@SYMETIX_B1APL_PARAMS""  ")
                    While Not ors.EoF
                        Instances.Add(CInt(ors.Fields.Item(0).Value))
                        ors.MoveNext()
                    End While
                End Using
                For Each Instance As Integer In Instances
                    Dim oPriceLists As B1PriceLists = LoadFromUDT(B1AutoPriceLists_Tools.Settings(False).DBItem(DbIndex).name, Instance, Nothing)
                    If oPriceLists IsNot Nothing Then
                        Dim oPlanif As clsPlanifTools
                        ' The schedule key is the database name, plus "-" and the instance number
                        ' when the instance is not 0. Instance 2 thus uses a key ending in "-2",
                        ' while instance 0 uses the name alone. The last execution date is
                        ' recorded even when the job fails.
                        oPlanif = New clsPlanifTools("B1AutoPriceLists", "ConfigPlanifList", oPriceLists.DBName + IIf(Not (Instance = 0), "-" & Instance.ToString, ""), False, False)
                        If oPlanif.IsExecutable() Then
                            If Not oPriceLists.DoPriceUpdate(Nothing, Nothing, Nothing) Then
                                HasError = True
                            End If
                            oPlanif.SetLastExecDate(Now)
                        End If
                        ' The remaining jobs follow the same pattern, each with its own schedule
                        ' section. They run in a fixed order: price lists, lots, base price
                        ' documents, trees and unit price documents.
                        oPlanif = New clsPlanifTools("B1AutoPriceLists", "ConfigPlanifLots", oPriceLists.DBName + IIf(Not (Instance = 0), "-" & Instance.ToString, ""), False, False)
                        If oPlanif.IsExecutable() Then
                            If Not oPriceLists.DoZULotsUpdate(Nothing, Nothing, Nothing) Then
                                HasError = True
                            End If
                            oPlanif.SetLastExecDate(Now)
                        End If
                        oPlanif = New clsPlanifTools("B1AutoPriceLists", "ConfigPlanifDoc", oPriceLists.DBName + IIf(Not (Instance = 0), "-" & Instance.ToString, ""), False, False)
                        If oPlanif.IsExecutable() Then
                            If Not oPriceLists.DoBasePriceDocumentUpdate(Nothing, Nothing, Nothing) Then
                                HasError = True
                            End If
                            oPlanif.SetLastExecDate(Now)
                        End If
                        oPlanif = New clsPlanifTools("B1AutoPriceLists", "ConfigPlanifNom", oPriceLists.DBName + IIf(Not (Instance = 0), "-" & Instance.ToString, ""), False, False)
                        If oPlanif.IsExecutable() Then
                            If Not oPriceLists.DoNomenclaturesUpdatePrice(Nothing, Nothing, Nothing) Then
                                HasError = True
                            End If
                            oPlanif.SetLastExecDate(Now)
                        End If
                        oPlanif = New clsPlanifTools("B1AutoPriceLists", "ConfigPlanifUnitPrice", oPriceLists.DBName + IIf(Not (Instance = 0), "-" & Instance.ToString, ""), False, False)
                        If oPlanif.IsExecutable() Then
                            If Not oPriceLists.DoUnitPriceDocumentUpdate(Nothing, Nothing, Nothing) Then
                                HasError = True
                            End If
                            oPlanif.SetLastExecDate(Now)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any exception stops the remaining databases and instances; it is logged as critical
            ' and counted as an error.
            B1AutoPriceLists_Tools.logger.AddLog("Une erreur est survenu lors de la mise à jour des liste de prix : " & vbCrLf & ex.Message & "(" & ex.Source & ")", clsGeneralSetting.Logger.En_LogDetail.Critical)
            HasError = True
        End Try
        If HasError AndAlso B1AutoPriceLists_Tools.Settings(False).ErrToMail Then
            B1AutoPriceLists_Tools.Settings(False).SendErrorMail(B1AutoPriceLists_Tools.logger, Nothing)
            Return False
        End If
        B1AutoPriceLists_Tools.logger.ClearLog()
        Return True
    End Function
End Class
