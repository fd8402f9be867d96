' Rewrites the unit prices on open sales and purchase documents (quotations and orders) so that
' they match a configured price source. DoUnitPriceDocumentUpdate runs a sales pass and then a
' purchase pass. In each pass it selects the documents of each enabled table, walks their lines
' and asks getUnitPrice for a "price-currency" string. It changes only fully open lines whose
' price or currency differ, then saves each changed document once. Within one table, getUnitPrice
' caches fixed-source prices by item code in the ColofPrice hashtable that the caller passes in.
Partial Public Class B1PriceLists

    ''' <summary>
    ''' Returns False when the licence refuses the run, when any document update fails, or when an
    ''' exception occurs. It returns True otherwise, including when UpdateUnitPriceOnDoc is off.
    ''' When pProgressBar is given, pMyApp.doevents() is also called.
    ''' </summary>
    Public Function DoUnitPriceDocumentUpdate(Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing _
                                        , Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing _
                                        , Optional ByRef pMyApp As Object = Nothing) As Boolean
        Try
            Dim oCompany As SAPquadaTec.Company = B1AutoPriceLists_Tools.GetConnection(DBName, Nothing)
            LorriNo.SBOTools.SBOcomp = oCompany
            Using DI As New LorriNo.SBOTools.DI.BusinessObjectManager(Nothing)
                If UpdateUnitPriceOnDoc Then
                    ' The option list is upper-cased first, so the licence keyword matches in any
                    ' case.
                    If Not LorriNo.LicenseLib.Options.ToUpper.Contains("UPDATEUNITPRICE") Then
                        addlogs("Mise à jour des prix de base documents : Votre licence ne permet pas d'exécuter cette mise à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Always, pInfos, pMyApp)
                        Return False
                    End If
                    ' Counts failed document saves across both passes; the run keeps going after
                    ' each failure and only reports at the end.
                    Dim iErr As Integer = 0
                    ' Pass 1 uses the sales flags, filter and price settings; pass 2 uses the
                    ' purchase ones.
                    For IsSales As Integer = 1 To 2
                        addlogs("Début de la  mise à jour des prix unitaire des documents " & IIf(IsSales = 1, "de vente", "d'achat") & " sur " & DBName _
                                , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
                        ' Each key holds the four-letter table code, a dash, then a label; the
                        ' code and the label are split back out below. A Hashtable does not keep
                        ' insertion order, so the two tables of a pass can be processed in either
                        ' order.
                        Dim Tables As New Collections.Hashtable
                        If IsSales = 1 Then
                            If UpdateUnitPriceOnSalesQuotations Then Tables.Add("OQUT-Devis", SAPquadaTec.BoObjectTypes.oQuotations)
                            If UpdateUnitPriceOnSalesOrders Then Tables.Add("ORDR-Commande client", SAPquadaTec.BoObjectTypes.oOrders)
                        End If
                        If IsSales = 2 Then
                            If UpdateUnitPriceOnPurchaseQuotations Then Tables.Add("OPQT-Appel d'offres", SAPquadaTec.BoObjectTypes.oPurchaseQuotations)
                            If UpdateUnitPriceOnPurchaseOrders Then Tables.Add("OPOR-Commande fournisseur", SAPquadaTec.BoObjectTypes.oPurchaseOrders)
                        End If

                        Dim rsDocs As SAPquadaTec.Recordset = DI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                        Dim rsPrices As SAPquadaTec.Recordset = DI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                        For Each ptableName As String In Tables.Keys
                            Dim ptable As String = Strings.Left(ptableName, 4)
                            Dim DocName As String = ptableName.Substring(5)
                            Dim oDoc As SAPquadaTec.Documents = DI.GetBusinessObject(Tables(ptableName))
                            ' Only item-type documents ('I') are selected. The configured filter
                            ' is inserted verbatim in parentheses and can refer to the header
                            ' through alias T1.
                            rsDocs.DoQuery("Select ""DocEntry"" from " & ptable & " T1 where ""DocType""='I' and (" & IIf(IsSales = 1, Me.UnitPriceSalesDocumentToUpdate, Me.UnitPricePurchaseDocumentToUpdate) & ")")
                            addlogs("Traitement des " & DocName & " : " & rsDocs.RecordCount.ToString & " document à traiter" _
                                    , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
                            ' A new cache is made for each table, so a price read for a quotation
                            ' is not reused for an order.
                            Dim ColofPrice As New Collections.Hashtable
                            Dim UpdatePriceFromQuery As Boolean = IIf(IsSales = 1, Me.UnitPriceListSalesDocQueryMode, Me.UnitPriceListPurDocQueryMode)
                            Dim UpdatePriceQuery As String = IIf(IsSales = 1, Me.UnitPriceListSalesDocQuery, Me.UnitPriceListPurDocQuery)
                            Dim UpdatePriceLists As String = IIf(IsSales = 1, Me.UnitPriceListSalesDoc, Me.UnitPriceListPurDoc)
                            If Not rsDocs.EoF Then
                                ' Binding the recordset to the browser makes oDoc load each listed
                                ' document in turn as MoveNext is called.
                                oDoc.Browser.Recordset = rsDocs
                                oDoc.Browser.MoveFirst()
                                If Not pProgressBar Is Nothing Then
                                    pProgressBar.Minimum = 0
                                    pProgressBar.Maximum = oDoc.Browser.RecordCount
                                    pProgressBar.Value = 0
                                    pMyApp.doevents()
                                End If

                                Do Until oDoc.Browser.EoF
                                    addlogs("Traitement du document n°" & oDoc.DocNum.ToString & "(" & DocName & ")" _
                                            , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Details, pInfos, pMyApp)
                                    Dim PriceList As String
                                    Dim lUpdate As Boolean = False
                                    ' bIsKit carries over from line to line. A sales-tree header
                                    ' sets it, the ingredient lines that follow inherit it, and
                                    ' any other line type resets it to False.
                                    Dim bIsKit As Boolean = False
                                    For iline As Integer = 0 To oDoc.Lines.Count - 1
                                        oDoc.Lines.SetCurrentLine(iline)
                                        ' The header counts as a kit when the company setting
                                        ' TreePricOn is 'N' and no bill of materials with this
                                        ' code has HideComp set to 'Y'.
                                        If oDoc.Lines.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso
                                            LorriNo.SBOTools.GetSelect("Select 1 from oadm where ""TreePricOn""= 'N' and Not exists(Select 1 from OITT where ""HideComp""='Y' and ""Code""= '" & ObsaTix.Objets.StrClean(oDoc.Lines.ItemCode, False) & "')") = "1" Then
                                            bIsKit = True
                                        ElseIf oDoc.Lines.TreeType <> SAPquadaTec.BoItemTreeTypes.iIngredient Then
                                            bIsKit = False
                                        End If

                                        ' Equivalent to "kit header, or ingredient of a non-kit
                                        ' tree". For a kit, the components carry the price and the
                                        ' header is skipped; otherwise the header carries it and
                                        ' its ingredients are skipped.
                                        If (oDoc.Lines.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso bIsKit) OrElse
                                            Not (oDoc.Lines.TreeType <> SAPquadaTec.BoItemTreeTypes.iIngredient OrElse bIsKit) Then
                                            addlogs("Document n°" & oDoc.DocNum.ToString & "(" & DocName & ") : Ligne n°" & (oDoc.Lines.VisualOrder + 1).ToString() & " : non mise à jour en raison du paramétrage de la nomenclature" _
                                                    , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Details, pInfos, pMyApp)
                                            Continue For
                                        End If

                                        'Détermine si la mise à jour doit être effectuée
                                        PriceList = getUnitPrice(ColofPrice, oDoc.Lines.ItemCode, oDoc.DocObjectCode, oDoc.DocEntry, oDoc.Lines.LineNum, UpdatePriceFromQuery, UpdatePriceQuery, UpdatePriceLists, ptable)
                                        ' Only lines that are open and untouched are changed:
                                        ' Quantity must equal RemainingOpenQuantity, so partly
                                        ' processed lines keep their price.
                                        If PriceList <> "-1" AndAlso oDoc.Lines.LineStatus = SAPquadaTec.BoStatus.bost_Open AndAlso oDoc.Lines.Quantity = oDoc.Lines.RemainingOpenQuantity Then
                                            ' No change when both the price text and the currency
                                            ' already match the source.
                                            If oDoc.Lines.UnitPrice.ToString = PriceList.Split("-"c)(0) AndAlso _
                                                oDoc.Lines.Currency.ToString = PriceList.Split("-"c)(1) Then Continue For
                                            ' The price string is converted implicitly and
                                            ' multiplied by the units per line unit. For example,
                                            ' "12.5-EUR" with UnitsOfMeasurment 6 gives UnitPrice
                                            ' 75 and Currency EUR.
                                            oDoc.Lines.UnitPrice = PriceList.Split("-"c)(0) * oDoc.Lines.UnitsOfMeasurment
                                            oDoc.Lines.Currency = PriceList.Split("-"c)(1)
                                            lUpdate = True 'une ligne modifié
                                        End If
                                    Next
                                    'Documents sans ligne à mettre à jour...
                                    If lUpdate Then
                                        ' A non-zero return is a failure. Its text comes from the
                                        ' company object, and the document is counted in iErr.
                                        If oDoc.Update() <> 0 Then
                                            addlogs("Erreur en mise à jour du document n°" & oDoc.DocNum.ToString & "(" & DocName & ") : " & oCompany.GetLastErrorDescription _
                                                    , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
                                            iErr += 1
                                        Else
                                            addlogs("Traitement du document n°" & oDoc.DocNum.ToString & "(" & DocName & ") effectué avec succés" _
                                                    , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debugging, pInfos, pMyApp)
                                        End If
                                    End If
                                    If Not pProgressBar Is Nothing Then
                                        pProgressBar.Value += 1
                                        pMyApp.doevents()
                                    End If
                                    ' Advances on every path, including after a failed save, so
                                    ' one bad document does not stop the table.
                                    oDoc.Browser.MoveNext()

                                Loop
                            End If
                        Next
                    Next
                    ' Any failed document makes the whole run return False, even though the other
                    ' documents were saved.
                    If iErr > 0 Then
                        addlogs("Erreur lors de la mise à jour des prix unitaire des documents sur " & DBName & " : " & iErr.ToString & " documents en erreurs" _
                                , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Critical, pInfos, pMyApp)
                        Return False
                    Else
                        addlogs("Mise à jour des prix unitaire des documents effectuée sur " & DBName & "." _
                                , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
                        Return True
                    End If
                End If
            End Using
        Catch ex As Exception
            addlogs("Exception sur DoUnitPriceDocumentUpdate : " & ex.Message & " (" & ex.Source & ")" _
                    , IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Critical, pInfos, pMyApp)
            Return False
        End Try
        ' Reached only when UpdateUnitPriceOnDoc is False, because every other path returns
        ' earlier.
        Return True
    End Function

    ''' <summary>
    ''' Gives the source price of one line as "price-currency", or "-1" when none is found. When
    ''' UpdatePriceFromQuery is False, the price depends only on ItemCode and UpdatePriceLists.
    ''' Otherwise a user query receives the document and line identifiers.
    ''' </summary>
    Private Function getUnitPrice(ByRef ColofPrice As Collections.Hashtable _
                                  , ByVal ItemCode As String _
                                  , ByVal ObjType As Integer _
                                  , ByVal DocEntry As Integer _
                                  , ByVal LineNum As Integer _
                                  , ByVal UpdatePriceFromQuery As Boolean _
                                  , ByVal UpdatePriceQuery As String _
                                  , ByVal UpdatePriceLists As String _
                                  , ByVal ptableName As String _
                                  ) As String
        If UpdatePriceFromQuery = False Then
            Using DI As New LorriNo.SBOTools.DI.BusinessObjectManager(Nothing)
                Dim rs As SAPquadaTec.Recordset = DI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                ' A cached item returns before any query. Misses ("-1") are never cached, so an
                ' item without a price is queried again on each of its lines.
                If ColofPrice.Contains(ItemCode) Then
                    Return ColofPrice(ItemCode)
                End If
                Dim Query As String
                ' UpdatePriceLists either names one of two special sources in parentheses or is
                ' taken as the name of a price list.
                Select Case UpdatePriceLists
                    Case "(Dernier Prix d'achat)"
                        Query = "Select ""ItemCode"" , ""LastPurPrc"", ""LastPurCur"" " _
                                & "from OITM where ""ItemCode""='" & ObsaTix.Objets.StrClean(ItemCode, False) & "' " _
                                & " and COALESCE(""LastPurPrc"",-1)>=0"
                    Case "(Dernier Prix déterminé)"
                        ' This source has no currency column, so the currency is always EUR.
                        Query = "Select ""ItemCode"" , ""LstEvlPric"", 'EUR' " _
                                & " from OITM where ""ItemCode""='" & ObsaTix.Objets.StrClean(ItemCode, False) & "'" _
                                & " and COALESCE(""LstEvlPric"",-1)>=0"
                    Case Else
                        ' The price list is matched by its name in OPLN, not by its number.
                        Query = "Select T1.""ItemCode"" , ""Price"", ""Currency"" from ITM1 T1" _
                                     & " inner join OPLN T2 on T2.""ListNum""=T1.""PriceList""" _
                                     & " where T1.""ItemCode""='" & ObsaTix.Objets.StrClean(ItemCode, False) & "' " _
                                     & " and T2.""ListName""='" & ObsaTix.Objets.StrClean(UpdatePriceLists, False) & "'"

                End Select
                addlogs(Query, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Queries, Nothing, Nothing)
                rs.DoQuery(Query)
                If Not rs.EoF Then
                    ' Fields 1 and 2 are the price and the currency (field 0 is ItemCode). Only
                    ' the first row is used.
                    Dim PriceList As String = rs.Fields.Item(1).Value.ToString & "-" & rs.Fields.Item(2).Value.ToString
                    ColofPrice.Add(ItemCode, PriceList)
                    Return PriceList
                End If
                Return "-1"
            End Using
        Else
            Dim Query As String = UpdatePriceQuery
            ' "@@RDR" becomes the last three letters of the table code. For example, ORDR gives
            ' RDR and OPOR gives POR, so one query text can address the line tables of every
            ' document type.
            Query = Query.Replace("@@RDR", Strings.Right(ptableName, 3))
            Query = Query.Replace("@DocEntry", DocEntry.ToString)
            Query = Query.Replace("@LineNum", LineNum.ToString)
            Query = Query.Replace("@ObjType", ObjType.ToString)
            addlogs(Query, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Queries, Nothing, Nothing)
            ' This path runs through ADODB on DBName rather than the DI connection. The query must
            ' return columns named Price and Currency, and its results are not cached.
            Dim rs As ADODB.Recordset = B1AutoPriceLists_Tools.ExecuteRead(Query, DBName)
            If Not rs.EOF Then
                Return rs.Fields("Price").Value.ToString & "-" & rs.Fields("Currency").Value.ToString
            End If
            Return "-1"
        End If
    End Function

End Class
