' Recomputes per-lot and per-serial user fields, and the gross buy price on sales document lines,
' in the company database named by DBName. Both routines check a feature flag and a licence
' option, optionally run a configured pre-calculation statement, then walk the rows to change and
' write the results. For lots and serials, user-field values come from configured SQL templates
' and are written with one UPDATE per row. For documents, each selected document is loaded through
' the DI browser, its lines are priced by a query or a price list, and the document is saved once.
' Progress goes to the optional status label and progress bar, with doEvents on pMyApp to keep the
' UI responsive.
Imports System.Net.Mail
Imports LorriNo
Imports System.Data.SqlClient
Imports ObsaTix
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports SAPquadaTec
Imports System.Windows.Forms
Imports LorriNo.SBOTools.DI


Partial Public Class B1PriceLists



#Region "Update Produit lots/Séries"



	''' <summary>
	''' Fills the configured user fields on flagged lot rows (OBTN) and then serial rows (OSRN),
	''' clearing each row's TOUPD flag in the same UPDATE. It returns False when the licence lacks
	''' UPDATESNLOTS or an exception occurs, and True otherwise, including when nothing was flagged
	''' or UpdateZULots is off.
	''' </summary>
	Public Function DoZULotsUpdate(Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, Optional ByRef pMyApp As Object = Nothing) As Boolean

		' The function's Boolean value is set to False and not changed later, so the comparison
		' with 0 at the end gives True on the normal path.
		DoZULotsUpdate = 0


		Try

			Dim lcmp = GetConnection(DBName, Nothing)
			' The shared SBOtools.SBOcomp is pointed at this database's connection before any DI
			' object is created.
			SBOtools.SBOcomp = lcmp


			Dim oCmp As SAPquadaTec.Company = Nothing


			Using oDIAPI As New BusinessObjectManager(oCmp)
				Dim oRs2, oRs As SAPquadaTec.Recordset
				Dim oApp As SBObob
				oRs2 = oDIAPI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
				oRs = oDIAPI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
				oApp = oDIAPI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)

				Dim TableName As String
				Dim TableFr As String

				Dim Count As Integer
				Dim w_LotNumer As String
				Dim ItemCode As String
				Dim w_MnfSerial As String
				Dim w_LotNumber As String
				Dim w_SysNumber As Integer
				Dim LotSerieDate As DateTime
				Dim WasTreat As Boolean



				If UpdateZULots Then
					If Not LicenseLib.Options.ToUpper.Contains("UPDATESNLOTS") Then
						addlogs("Mise à jour de ZU de lots : Votre licence ne permet pas d'exécuter cette mise à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.None, pInfos, pMyApp)
						Return False
					Else
						' The pre-calculation runs once, before either table is read, so the
						' Lots_Src queries below can use what it prepares.
						If Lots_Do_Precalcul Then
							addlogs("Mise à jour des ZU Lots et numéro de série : Exécution de la requete de précalcul", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)
							addlogs("Mise à jour des ZU Lots et numéro de série  : " & Lots_Precalcul, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)
							ExecuteProc(Lots_Precalcul, DBName)
						End If

						' The loop makes exactly two passes: OBTN first, then OSRN after the
						' switch at the bottom, and the test before that switch ends it on the
						' second pass.
						TableFr = "OBTN"
						TableName = "lot"
						WasTreat = False
						Do
							addlogs("Mise à jour des ZU de numéro de " & TableName & " : Selection des numéros à mettre à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)
							' Only rows flagged 'Y' are selected; the UPDATE built below sets the
							' flag to 'N', so a processed row is not picked up by the next run.
							oRs.DoQuery("Select ""ItemCode"", ""DistNumber"", ""MnfSerial"",""LotNumber"", ""SysNumber""  from " & TableFr & " where ""U_IXVINOR_B1APL_TOUPD""='Y'")
							If Not oRs.EoF Then
								WasTreat = True
								If Not pProgressBar Is Nothing Then
									pProgressBar.Maximum = oRs.RecordCount : pProgressBar.Minimum = 0 : pProgressBar.Value = 0
									If Not pMyApp Is Nothing Then pMyApp.doEvents()
								End If
								Dim uptt As String

								Do Until oRs.EoF
									LotSerieDate = Now
									ItemCode = oRs.Fields.Item(0).Value
									w_LotNumer = oRs.Fields.Item(1).Value
									w_MnfSerial = oRs.Fields.Item(2).Value
									w_LotNumber = oRs.Fields.Item(3).Value
									w_SysNumber = oRs.Fields.Item(4).Value

									addlogs("Mise à jour des ZU de numéro de " & TableName & " : Article " & ItemCode & " / " & TableName & " n° : " & w_LotNumer & " - " & w_MnfSerial & " - " & w_LotNumber,
											IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)
									' One UPDATE is built per lot or serial: it clears the flag,
									' then appends one assignment per configured user field.
									uptt = "UPDATE " & TableFr & " set U_IXVINOR_B1APL_TOUPD='N' "

									Dim rslots As ADODB.Recordset
									Dim myPrix As Double

									For Count = 0 To Lots_ZUCount - 1

										Dim LibZuLot = Lots_ZUName(Count)

										' The placeholders take the current row's values, with
										' text values passed through StrClean. Example: a template
										' containing $[SysNumber] for SysNumber 12 is run with 12
										' in its place.
										rslots = ExecuteRead(Lots_Src(Count).Replace("$[ItemCode]", StrClean(ItemCode, False)).Replace("$[DistNumber]", StrClean(w_LotNumer, False)).Replace("$[MnfSerial]", StrClean(w_MnfSerial, False)).Replace("$[LotNumber]", StrClean(w_LotNumber, False)).Replace("$[SysNumber]", w_SysNumber.ToString), DBName)

										If Not rslots.EOF Then
											' The template must return a column named "prix"; only
											' the first row is read.
											myPrix = rslots.Fields("prix").Value
											' The price goes through ValClean before it is put
											' into the SQL text.
											uptt &= ",""" & LibZuLot & """ = " & ValClean(myPrix, False, True, True)
										Else
											' When the template returns no row, the field is
											' assigned to itself, so its stored value is kept and
											' the statement stays valid.
											uptt &= ",""" & LibZuLot & """ = """ & LibZuLot & """"
										End If
										rslots.Close()
									Next

									' ItemCode together with SysNumber selects the single lot or
									' serial row just read.
									uptt &= " Where ""ItemCode""='" & StrClean(ItemCode, False) & "' and ""SysNumber""=" & w_SysNumber.ToString
									addlogs("Mise à jour des ZU de numéro de " & TableName & " : " & uptt, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)
									oRs2.DoQuery(uptt)
									' The increment is guarded by Maximum, so the bar never goes
									' past its range.
									If Not pProgressBar Is Nothing Then If pProgressBar.Maximum > pProgressBar.Value Then pProgressBar.Value += 1 : If Not pMyApp Is Nothing Then pMyApp.doEvents()
									System.GC.Collect()
									oRs.MoveNext()
								Loop

								addlogs("Mise à jour des ZU de numéro de " & TableName & " effectuée sur " & DBName, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
							Else
								addlogs("Mise à jour des ZU de numéro de " & TableName & " sur " & DBName & " : Pas de MAJ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
							End If
							If TableFr <> "OBTN" Then Exit Do
							TableFr = "OSRN"
							TableName = "série"
						Loop

					End If
					' WasTreat is True when either pass found flagged rows.
					If WasTreat Then
						addlogs("Mise à jour des ZU de numéro de Lots / Série effectuée sur " & DBName, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
					Else
						addlogs("Mise à jour des ZU de numéro de Lots / Série sur " & DBName & " : Pas de MAJ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
					End If
				End If
			End Using


		Catch ex As Exception
			addlogs("Exception sur DoZULotsUpdate : " & ex.Message & " (" & ex.Source & ")", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Error_Only, pInfos, pMyApp)
			Return False
		End Try

		Return (DoZULotsUpdate = 0)

	End Function

#End Region

#Region "MàJ des Prix de base des documents"


	''' <summary>
	''' Rewrites GrossBuyPrice on item lines of the selected document types and saves each document
	''' that changed. It returns False on a licence refusal, on any failed document save, or on an
	''' exception; otherwise it returns True, including when the feature flag is off.
	''' </summary>
	Public Function DoBasePriceDocumentUpdate(Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, Optional ByRef pMyApp As Object = Nothing) As Boolean

		Try

			Dim lcmp = GetConnection(DBName, Nothing)
			SBOtools.SBOcomp = lcmp

			Dim oCmp As SAPquadaTec.Company = Nothing

			Using oDIAPI As New BusinessObjectManager(oCmp)


				If UpdateBasePriceOnDoc Then

					' Updating documents needs UPDATEDOCS; pricing from lot costs also needs
					' UPDATESNLOTS.
					If Not LicenseLib.Options.ToUpper.Contains("UPDATEDOCS") Then
						addlogs("Mise à jour des prix de base documents : Votre licence ne permet pas d'exécuter cette mise à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.None, pInfos, pMyApp)
						Return False
					End If


					If UpdateBasePriceDocsFromLots Then
						If Not LicenseLib.Options.ToUpper.Contains("UPDATESNLOTS") Then
							addlogs("Mise à jour des prix de base documents : Votre licence ne permet pas d'éxécuter cette mise à jour depuis le prix de revient des lots.", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.None, pInfos, pMyApp)
							Return False
						End If
					End If

					Dim docHT As New Hashtable
					Dim Count As Integer = 0

					'Démarrage du traitement sur les documents. 
					addlogs("Début de la  mise à jour des prix de base documents sur " & DBName, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
					If BasePriceFromQuery Then
						addlogs("Mise à jour via requete : " & BasePriceQuery, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
					Else
						If UpdateBasePriceDocsFromLots Then
							addlogs("Mise à jour via Liste de prix " & BasePriceListDoc & " et ZU " & BasePriceZULots & " pour les numéros de lots / Séries", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
						Else
							addlogs("Mise à jour via Liste de prix " & BasePriceListDoc, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
						End If
					End If


					' Each key is a four-letter table name, a hyphen and a label; the loop below
					' splits it at those positions, so a new entry must keep this shape.
					If UpdateQuotation Then docHT.Add("OQUT-Devis", BoObjectTypes.oQuotations)
					If UpdateOrders Then docHT.Add("ORDR-Commande", BoObjectTypes.oOrders)
					If UpdateDeliveries Then docHT.Add("ODLN-BL", BoObjectTypes.oDeliveryNotes)
					If UpdateReturns Then docHT.Add("ORDN-Retour", BoObjectTypes.oReturns)
					If UpdateInvoices Then docHT.Add("OINV-Facture", BoObjectTypes.oInvoices)
					If UpdateCreditNotes Then docHT.Add("ORIN-Avoir", BoObjectTypes.oCreditNotes)

					' These shared collections are emptied at the start of each run.
					ColofBasePrice.Clear()
					ColofManageType.Clear()

					Dim oRs, oRs2 As SAPquadaTec.Recordset
					Dim oDoc As SAPquadaTec.Documents
					Dim TableFr As String
					Dim Doctype As String

					oRs = oDIAPI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
					oRs2 = oDIAPI.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)


					' Hashtable enumeration order does not follow the Add order, so document types
					' may be processed in any order.
					For Each myTable As String In docHT.Keys
						TableFr = Left(myTable, 4)
						Doctype = myTable.Substring(5)
						oDoc = oDIAPI.GetBusinessObject(docHT.Item(myTable))

						' Only item-type documents ('I') that match the configured
						' DocumentToUpdate condition are selected. That condition is inserted as
						' raw SQL and can use the alias T1.
						oRs.DoQuery("Select ""DocEntry"" from " & TableFr & " T1 where ""DocType""='I' and (" & DocumentToUpdate & ")")
						addlogs("Traitement des " & Doctype & " : " & oRs.RecordCount.ToString & " document à traiter", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
						If Not oRs.EoF Then
							' Assigning the recordset makes oDoc step through those DocEntry
							' values; each MoveNext loads the next document.
							oDoc.Browser.Recordset = oRs

							oDoc.Browser.MoveFirst()
							' The pre-calculation runs once per document type, before any line of
							' that type is priced.
							BasePriceExecPrecalcul(oDoc, DBName, TableFr, pInfos, pProgressBar, pMyApp)
							If Not pProgressBar Is Nothing Then
								pProgressBar.Minimum = 0
								pProgressBar.Maximum = oDoc.Browser.RecordCount
								pProgressBar.Value = 0
								If Not pMyApp Is Nothing Then pMyApp.doevents
							End If
							Do Until oDoc.Browser.EoF
								addlogs("Traitement du document n°" & oDoc.DocNum.ToString & "(" & Doctype & ")", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)


								Dim MyLine As Integer
								' Both flags are reset for each document. DoThisLine carries the
								' decision made on a sales-BOM parent line over to the component
								' lines after it.
								Dim DoDocUpdate As Boolean = False
								Dim DoThisLine As Boolean = False
								For MyLine = 0 To oDoc.Lines.Count - 1

									oDoc.Lines.SetCurrentLine(MyLine)
									' A sales-BOM parent sets DoThisLine when the company prices
									' trees on their components (TreePricOn='N') and that BOM does
									' not hide its components. Example: with both true, the parent
									' is skipped and its two components are repriced; otherwise
									' the parent is repriced and the components are skipped.
									If oDoc.Lines.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso SBOTools.GetSelect("Select 1 from oadm where ""TreePricOn""= 'N' and Not exists(Select 1 from OITT where ""HideComp""='Y' and ""Code""= '" & StrClean(oDoc.Lines.ItemCode, False) & "'" & ")") = "1" Then
										DoThisLine = True
									ElseIf oDoc.Lines.TreeType <> SAPquadaTec.BoItemTreeTypes.iIngredient Then
										DoThisLine = False
									End If

									If (oDoc.Lines.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso DoThisLine) OrElse (oDoc.Lines.TreeType = SAPquadaTec.BoItemTreeTypes.iIngredient AndAlso Not DoThisLine) Then

										addlogs("Document n°" & oDoc.DocNum.ToString & "(" & Doctype & ") : Ligne n°" & (oDoc.Lines.VisualOrder + 1).ToString & " : non mise à jour en raison du paramétrage de la nomenclature", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)
										Continue For
									End If


									If BasePriceFromQuery Then
										' Or is used rather than OrElse so that every line is
										' priced even after an earlier line has already changed.
										DoDocUpdate = DoDocUpdate Or BasePriceUpdateFromQuery(oDoc, DBName, TableFr, pInfos, pProgressBar, pMyApp)
									Else
										DoDocUpdate = DoDocUpdate Or BasePriceUpdateFromListNum(oDoc, oRs2, TableFr, pInfos, pProgressBar, pMyApp)
									End If
								Next

								If DoDocUpdate Then
									' Update returns a non-zero code on failure, which counts as
									' True here. The error text comes from the connection, and
									' each failed document adds one to Count.
									If oDoc.Update Then
										addlogs("Erreur en mise à jour du document n°" & oDoc.DocNum.ToString & "(" & Doctype & ") : " & lcmp.GetLastErrorDescription, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Error_And_Info, pInfos, pMyApp)
										Count += 1
									Else
										addlogs("Traitement du document n°" & oDoc.DocNum.ToString & "(" & Doctype & ") effectué avec succés", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.verbose, pInfos, pMyApp)
									End If
								End If

								If Not pProgressBar Is Nothing Then
									pProgressBar.Value += 1
									If Not pMyApp Is Nothing Then pMyApp.doevents
								End If

								oDoc.Browser.MoveNext()
							Loop

						End If

					Next
					' A single failed document makes the whole run return False, but the other
					' documents were still saved.
					If Count > 0 Then
						addlogs("Erreur lors de la mise à jour des documents sur " & DBName & " : " & Count.ToString & " documents en erreurs", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Error_Only, pInfos, pMyApp)
						Return False
					Else
						addlogs("Mise à jour des prix de base de la marge effectué sur " & DBName & ".", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Debug, pInfos, pMyApp)
					End If

				End If

			End Using

		Catch ex As Exception
			addlogs("Exception sur DoBasePriceDocumentUpdate : " & ex.Message & " (" & ex.Source & ")", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Error_Only, pInfos, pMyApp)
			Return False
		End Try

		Return True
	End Function


	''' <summary>
	''' Runs the BasePricePrecalcul statement once for a document type; when it is empty, nothing
	''' runs.
	''' </summary>
	Private Sub BasePriceExecPrecalcul(ByRef pDoc As SAPquadaTec.Documents, ByRef pSociete As String, pTableName As String, Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, Optional ByRef pMyApp As Object = Nothing)

		Dim MyReq As String = BasePricePrecalcul
		If MyReq = "" Then
			Exit Sub
		End If
		' @@RDR becomes the last three letters of the header table, for example "ORDR" gives "RDR"
		' and "OQUT" gives "QUT", so the template can name matching tables for each document type.
		MyReq = MyReq.Replace("@@RDR", Right(pTableName, 3))
		MyReq = MyReq.Replace("@ObjType", CStr(pDoc.DocObjectCode))
		addlogs("Précalcul : " & MyReq, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)
		ExecuteProc(MyReq, pSociete)
	End Sub
	''' <summary>
	''' Prices the current line of pDoc from BasePriceQuery, after filling in the table suffix,
	''' DocEntry, LineNum and object code. It returns True only when the line's GrossBuyPrice was
	''' changed, so the caller knows the document needs saving.
	''' </summary>
	Private Function BasePriceUpdateFromQuery(ByRef pDoc As SAPquadaTec.Documents, ByRef pSociete As String, pTableName As String, Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, Optional ByRef pMyApp As Object = Nothing) As Boolean

		Dim MyReq As String = BasePriceQuery
		MyReq = MyReq.Replace("@@RDR", Right(pTableName, 3))
		MyReq = MyReq.Replace("@DocEntry", CStr(pDoc.DocEntry))
		MyReq = MyReq.Replace("@LineNum", CStr(pDoc.Lines.LineNum))
		MyReq = MyReq.Replace("@ObjType", CStr(pDoc.DocObjectCode))
		addlogs(MyReq, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)

		Dim rs As ADODB.Recordset = ExecuteRead(MyReq, pSociete)

		If Not rs.EOF Then
			' Only the first column of the first row is used. An equal value leaves the line
			' untouched and returns False.
			If pDoc.Lines.GrossBuyPrice <> rs.Fields.Item(0).Value Then
				addlogs(MyReq & " : " & pDoc.Lines.GrossBuyPrice.ToString & " <= " & rs.Fields.Item(0).Value.ToString, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)

				pDoc.Lines.GrossBuyPrice = rs.Fields.Item(0).Value
				rs.Close()
				Return True
			Else
				addlogs(MyReq & " : Pas de modifications : " & rs.Fields.Item(0).Value.ToString, IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)
			End If
		Else
			' When the query returns no row, the line keeps its price.
			addlogs(MyReq & " : Aucune données ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Onstack, Nothing, Nothing)
		End If
		rs.Close()
		Return False

	End Function

#End Region

End Class
