' Refreshes SAP Business One price lists in the database named by DBName, in two optional passes
' that share one DI connection, one object manager and one error counter. The SQL pass takes items
' flagged 'Y' in a selection field and runs a configured query per item and list to get a price
' and a currency. It writes them to the item's price-list line and resets the flag to 'N'. The ZU
' pass, per configured list, selects items whose list price or currency differs from a user field
' on the item and copies that field into the list. Both passes need the UPDATELIST license option,
' and a missing price list ends the run with False.
Imports System.Runtime.Serialization
Imports ObsaTix
Imports LorriNo


Partial Class B1PriceLists
    Implements ISerializable

    ''' <summary>
    ''' Returns True only when no item update failed or threw. Returns False on a license refusal,
    ''' on a missing price list, or when an exception escapes to the outer handler. The SQL pass
    ''' catches errors per item and keeps going. The ZU pass has no per-item handler, so a single
    ''' exception there ends the whole run. pInfos and pMyApp are only handed to addlogs and used to
    ''' pump UI events; pProgressBar is reset at the start of each pass or list.
    ''' </summary>
    Public function DoPriceUpdate(Optional ByRef pInfos As ToolStripStatusLabel = Nothing, Optional ByRef pProgressBar As ToolStripProgressBar = Nothing, Optional ByRef pMyApp as object=nothing) As Boolean
        ' Counts failed or thrown item updates across both passes; the final result is ErrCount =
        ' 0.
        Dim ErrCount As Integer = 0
        Try
            Dim oComp As SAPquadaTec.Company = B1AutoPriceLists_Tools.GetConnection(Me.DBName, Nothing)
            ' Assigned before the object manager is built, so anything reading SBOTools.SBOcomp
            ' during this run sees this database's connection.
            SBOTools.SBOcomp = oComp

            Using oManager As New SBOTools.DI.BusinessObjectManager(Nothing)
                Dim oRec As SAPquadaTec.Recordset = oManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)

                Dim oSBOB As SAPquadaTec.SBObob = oManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)

                ' Maps each price list name to its number for the SQL pass. Hashtable.Add throws
                ' on a duplicate name, which the outer handler turns into a False result.
                Dim PriceListIDs As new Hashtable
                oRec.DoQuery("Select ""ListName"",  ""ListNum"" from OPLN ")
                While oRec.EoF=False
                  PriceListIDs.Add(orec.Fields.Item(0).Value, orec.Fields.Item(1).Value)
                  oRec.MoveNext()
                End While

                ' The license check applies only when at least one pass is enabled; with both off
                ' the method logs nothing and returns True.
                If Me.UpdatePricesFromSQL Or Me.UpdatePricesFromZU Then
                    If LicenseLib.Options.ToUpper.Contains("UPDATELIST")=False Then
                        addlogs("Mise à jour de liste de prix : Votre licence ne permet pas d'exécuter cette mise à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Critical, pInfos, pMyApp)
                        Return False
                    End If
                End If

                '#########################################################" Mise à jour depuis SQL "###########################################################"
                If Me.UpdatePricesFromSQL Then
                    ' The precalculation runs through ExecuteProc before item selection, so
                    ' whatever it changes is seen by the selection query below.
                    If Me.SQL_Do_Precalcul Then
                        addlogs("Mise à jour SQL : Exécution de la requete de précalcul", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)
                        addlogs("Mise à jour SQL : " & Me.SQL_precalcul, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Informations, Nothing, Nothing)
                        B1AutoPriceLists_Tools.ExecuteProc(Me.SQL_precalcul, Me.DBName)
                    End If
                    addlogs("Mise à jour SQL : Selection des articles à mettre à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)

                    ' When SQL_LoadItemSpecificZUMode is False, the fixed field
                    ' U_IXVINOR_B1APL_TOUPD marks the items to update. Only items with 'Y' in that
                    ' field are selected.
                    Dim ItemSelectionField as string = IIf(Me.SQL_LoadItemSpecificZUMode, Me.SQL_LoadItemSpecificZU, "U_IXVINOR_B1APL_TOUPD")

                    ' Example: with the fixed field and a complement of "ItmsGrpCod"=100, the
                    ' query becomes Select "ItemCode" from OITM where "U_IXVINOR_B1APL_TOUPD"='Y'
                    ' and "ItmsGrpCod"=100. A blank complement adds nothing.
                    oRec.DoQuery("Select ""ItemCode"" from OITM where """ & ItemSelectionField & """='Y'" + IIf(Me.SQL_LoadItemComplement.Trim<>"", " and " & Me.SQL_LoadItemComplement, ""))

                    Dim oItem As SAPquadaTec.Items = oManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.oItems)

                    If pProgressBar IsNot Nothing Then
                        ' The bar's range is the number of selected items, and it advances once
                        ' per item below.
                        pProgressBar.Maximum = oRec.RecordCount
                        pProgressBar.Minimum = 0
                        pProgressBar.Value = 0
                        If pMyApp IsNot Nothing Then pMyApp.doEvents()
                    End If

                    If oRec.EoF = False Then
                        ' Binding the recordset to the browser makes each MoveNext load the next
                        ' selected item into oItem.
                        oItem.Browser.Recordset = oRec
                        Do While oItem.Browser.EoF = False
                            Try
                                Dim mNow As DateTime = Now
                                For c As Integer = 0 To Me.SQL_ListCount - 1
                                    ' A name absent from the table yields Nothing, which CInt
                                    ' turns into 0, so no line matches and the check below returns
                                    ' False.
                                    Dim ListNum As Integer = CInt(PriceListIDs.Item(Me.SQL_ListName(c)))
                                    addlogs("Mise à jour SQL : Article " & oItem.ItemCode & "(" & Me.SQL_ListName(c) & ")", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)
                                    Dim CUR As String = oItem.PriceList.Currency
                                    Dim Price As Double = oItem.PriceList.Price

                                    ' When no line matches, the loop leaves the cursor on the last
                                    ' line, which is why the list number is checked again after
                                    ' it.
                                    For x As Integer = 0 To oItem.PriceList.Count - 1
                                        oItem.PriceList.SetCurrentLine(x)
                                        If oItem.PriceList.PriceList = ListNum Then Exit For
                                    Next

                                    If oItem.PriceList.PriceList <> ListNum Then
                                        addlogs("Mise à jour SQL : La liste de prix " & Me.SQL_ListName(c) & " est introuvable (Recherche liste de prix)", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
                                        ' Leaving here skips all remaining items and lists, and
                                        ' leaves this item's flag at 'Y'.
                                        Return False
                                    End If

                                    addlogs("Mise à jour SQL : " & Me.SQL_Src(c).Replace("$[ItemCode]", Objets.StrClean(oItem.ItemCode, False)), IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Informations, Nothing, Nothing)
                                    ' $[ItemCode] in the configured query is replaced by the item
                                    ' code. For item A1, "select prix, devise from T where
                                    ' code='$[ItemCode]'" runs with code='A1'. The result must
                                    ' expose columns named prix and devise.
                                    Dim oRead As ADODB.Recordset = B1AutoPriceLists_Tools.ExecuteRead(Me.SQL_Src(c).Replace("$[ItemCode]", Objets.StrClean(oItem.ItemCode, False)), Me.DBName)
                                    addlogs("Mise à jour SQL : " & Me.SQL_Src(c).Replace("$[ItemCode]", Objets.StrClean(oItem.ItemCode, False)) & " : Done ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Informations, Nothing, Nothing)

                                    ' With no row returned, the line keeps its price. The item is
                                    ' still updated below and its flag is cleared.
                                    If oRead.EOF = False Then
                                        oItem.PriceList.Price = oRead.Fields("prix").Value
                                        ' An empty currency from the query falls back to EUR.
                                        If Objets.GetStr(oRead.Fields("devise").Value, False) = "" Then
                                            oItem.PriceList.Currency = "EUR"
                                        Else
                                            oItem.PriceList.Currency = oRead.Fields("devise").Value
                                        End If

                                    End If
                                    oRead.Close()
                                Next

                                ' The flag is cleared in the same Update as the prices. If Update
                                ' fails or an exception comes first, the flag stays 'Y' in the
                                ' database and the item is selected again on the next run.
                                oItem.UserFields.Fields.Item(ItemSelectionField).Value = "N"
                                If oItem.Update <> 0 Then
                                    addlogs("Mise à jour SQL : La mise à jour de l'article " & oItem.ItemCode & " à échouée : " & oComp.GetLastErrorDescription & " (oItem.Update())", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Warnings, pInfos, pMyApp)
                                    ErrCount += 1
                                Else
                                    addlogs("Mise à jour SQL : La mise à jour de l'article " & oItem.ItemCode & " effectuée ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)
                                End If
                            Catch ex As Exception
                                addlogs("Mise à jour SQL : La mise à jour de l'article " & oItem.ItemCode & " à échouée : " & ex.Message & ex.StackTrace, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Warnings, pInfos, pMyApp)
                                ErrCount += 1
                            End Try

                            ' Both statements after Then belong to the single-line If, so events
                            ' are pumped only when the bar advances, and the bar never goes past
                            ' its maximum.
                            If pProgressBar IsNot Nothing AndAlso pProgressBar.Maximum > pProgressBar.Value Then pProgressBar.value += 1 : If pMyApp IsNot Nothing Then pMyApp.doEvents()
                            GC.collect()
                            oItem.Browser.MoveNext()


                        Loop
                        addlogs("Mise à jour des articles depuis SQL effectué sur " & Me.DBname & ".", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Traces, pInfos, pMyApp)
                    Else
                        addlogs("Mise à jour des articles depuis SQL sur " & Me.dbname & " : pas de MAJ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Traces, pInfos, pMyApp)
                    End If
                End If

                '#########################################################" Mise à jour depuis ZU "###########################################################"
                If Me.UpdatePricesFromZU Then
                    ' Unlike the SQL pass, this precalculation runs through the DI recordset, and
                    ' it reuses oRec, which is overwritten by the queries that follow.
                    If Me.ZU_Do_Precalcul Then
                        addlogs("Mise à jour depuis ZU : Exécution de la requete de précalcul", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)
                        addlogs("Mise à jour depuis ZU : " & Me.ZU_precalcul, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Informations, Nothing, Nothing)
                        oRec.DoQuery(Me.ZU_precalcul)
                    End If

                    For ListN As Integer = 0 To Me.ZU_ListCount - 1

                        Dim LocalCurrency As String = CType(oSBOB.GetLocalCurrency, SAPquadaTec.Recordset).Fields.Item(0).Value.ToString
                        ' The list name comes from the class's default indexed property for this
                        ' index and is matched against OPLN by name.
                        oRec.DoQuery("Select ""ListNum"" from OPLN where ""ListName""='" & Objets.StrClean(Me(listN), False) & "'")
                        If oRec.EoF Then
                            addlogs("Mise à jour depuis ZU : La liste de prix " & Me(ListN) & " est introuvable (Recherche liste de prix)", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
                            Return False
                        End If
                        Dim ListNum As Integer = CType(oRec.Fields.Item(0).Value, Integer)

                        Dim oItem2 As SAPquadaTec.Items = oManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.oItems)
                        addlogs("Mise à jour depuis ZU : Selection des articles à mettre à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)
                        Dim lPrecalcul As String
                        ' Selects items whose price on this list differs from the ZU field, with
                        ' nulls read as 0, or whose currency differs from ZU_Devise. A null
                        ' currency is coalesced to the target, so it counts as equal. Example: a
                        ' list price of 10 with the field at 12 is selected, while a null price
                        ' with a null field is not. The WHERE on ITM1 keeps only items that have a
                        ' line for this list.
                        lPrecalcul = "Select OITM.""ItemCode"" from OITM Left join ITM1 on ITM1.""ItemCode""=OITM.""ItemCode"" where ITM1.""PriceList""=" & ListNum.ToString & " and (coalesce(ITM1.""Price"",0)<>coalesce(OITM.""" & Me.ZU_Src(ListN) & """,0) or coalesce(ITM1.""Currency"",'" & Objets.StrClean(Me.ZU_Devise(ListN), False) & "')<>'" & Objets.StrClean(Me.ZU_Devise(ListN), False) & "')"
                        addlogs("Mise à jour depuis ZU : " & lPrecalcul, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Informations, Nothing, Nothing)
                        oRec.DoQuery(lPrecalcul)

                        If pProgressBar IsNot Nothing Then
                            pProgressBar.Maximum = oRec.RecordCount
                            pProgressBar.Minimum = 0
                            pProgressBar.Value = 0
                            If pMyApp IsNot Nothing Then pMyApp.doEvents()
                        End If

                        addlogs("Mise à jour depuis ZU : Articles à mettre à jour : " & oRec.RecordCount.ToString, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)

                        ' Reset for each list. The line index is found on the first item and
                        ' reused for every later item of this list, which assumes the list sits at
                        ' the same line index on each of them.
                        Dim LineNumPrice As Integer = -1
                        Dim Treat As Integer = 0

                        Dim Gtime As Double = 0

                        If oRec.EoF = False Then
                            oItem2.Browser.Recordset = oRec
                            Do While oItem2.Browser.EoF = False
                                Dim mNow As DateTime = Now
                                addlogs("Mise à jour depuis ZU : Mise à jour de l'article " & oItem2.ItemCode, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Minimal, pInfos, pMyApp)

                                If LineNumPrice = -1 Then
                                    For x As Integer = 0 To oItem2.PriceList.Count - 1
                                        oItem2.PriceList.SetCurrentLine(x)
                                        If oItem2.PriceList.Pricelist = ListNum Then LineNumPrice = x : Exit For
                                    Next
                                    ' Reached only while LineNumPrice is still -1; a missing list
                                    ' aborts the whole run, not just this list.
                                    If oItem2.PriceList.Pricelist <> ListNum Then
                                        addlogs("Mise à jour depuis ZU : La liste de prix " & Me(ListN) & " est introuvable (Recherche liste de prix)", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
                                        Return False
                                    End If
                                End If

                                oItem2.PriceList.SetCurrentLine(LineNumPrice)
                                ' The price is copied from the item's own user field, and the
                                ' currency is set to the configured ZU_Devise whatever it was
                                ' before.
                                oItem2.PriceList.Price = CDbl(oITem2.UserFields.Fields.Item(Me.ZU_Src(ListN)).Value)
                                oItem2.PriceList.Currency = Me.ZU_Devise(ListN)
                                ' Times only the Update call, adding the seconds to Gtime, while
                                ' Treat counts the items processed for this list.
                                Dim cChrono As new clsChrono(true, True)
                                If oItem2.Update <> 0 Then
                                    addlogs("Mise à jour depuis ZU : La mise à jour de l'article " & oItem2.ItemCode & " à échouée : " & oComp.GetLastErrorDescription & " (oItem.Update())", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Warnings, pInfos, pMyApp)
                                    ErrCount += 1
                                End If
                                Gtime += cChrono.ValueSeconds
                                Treat+=1

                                ' Same progress rule as the SQL pass: events are pumped only when
                                ' the bar actually advances.
                                If pProgressBar IsNot Nothing AndAlso pProgressBar.Maximum > pProgressBar.Value Then pProgressBar.value += 1 : If pMyApp IsNot Nothing Then pMyApp.doEvents()
                                GC.Collect()
                                oItem2.Browser.MoveNext()
                            Loop
                            addlogs("Mise à jour de la liste de prix " & Me(ListN) & " effectué a partir de la ZU " & Me.ZU_Src(ListN) & " sur " & Me.dbname & ".", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Traces, pInfos, pMyApp)
                        Else
                            addlogs("Mise à jour de la liste de prix " & Me(ListN) & " a partir de la ZU " & Me.ZU_Src(ListN) & " sur " & Me.dbname & " : pas de MAJ ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Traces, pInfos, pMyApp)
                        End If
                    Next
                End If
            End Using

            ' The summary is logged only when a pass ran, and it reports the combined error count.
            If Me.UpdatePricesFromZU = True Or Me.UpdatePricesFromSQL Then addlogs("Mise à jour des listes de prix sur " & Me.DBname & ". " & ErrCount.ToString & " erreur detectées", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Traces, pInfos, pMyApp)

        Catch ex As Exception
            ' Any exception escaping both passes, including ones from the ZU item loop, is logged
            ' with its stack trace and makes the result False.
            addlogs("Exception sur DoPriceUpdate : " & ex.Message & " (" & ex.Source & ")" & vbCrLf & ex.StackTrace, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
            Return False
        End Try
        ' True only if no item failed; items whose SQL query returned no row still count as
        ' successes.
        Return ErrCount = 0
    End Function

End Class
