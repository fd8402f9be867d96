' Computes a buy price for the document line under the cursor of pDoc and writes it into that
' line's GrossBuyPrice. For each item it first caches a base price in ColofBasePrice. That price
' comes from the last purchase price, the last evaluated price or a named price list, with an
' optional second source when the first gives zero, and -1 is stored when no row is found. When
' lot-based updating is on and the document is not a quotation, it averages lot or serial prices
' weighted by quantity and fills any uncovered quantity with the cached base price. Otherwise, or
' when no lot rows are found, the base price times the line's units of measurement is used, and
' False is returned when that base price is negative.
Imports System.Data.SqlClient
Imports IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger
Imports ObsaTix.Objets
Partial Public Class B1PriceLists

    ''' <summary>
    ''' All queries share pTB, so each DoQuery replaces the previous result. The line table name is
    ''' built from the last three characters of pTableName plus "1", so a name ending in "POR" gives
    ''' "POR1". pInfos and pMyApp are only passed on to addlogs.
    ''' </summary>
    Private Function BasePriceUpdateFromListNum(ByRef pDoc As SAPquadaTec.Documents, ByRef pTB As SAPquadaTec.Recordset, ByVal pTableName As String, _
                                              Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                                              Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, Optional ByRef pMyApp As Object = Nothing) As Boolean
        '---------------------------------------------------------
        'Mise à jour du prix de base (Tout document d'achat)
        '---------------------------------------------------------
        Dim ItemCode As String = CType(pDoc.Lines(), SAPquadaTec.Document_Lines).ItemCode
        ' Once an item is cached, later lines of the same item skip every base-price query below.
        If Not ColofBasePrice.ContainsKey(ItemCode) Then  'Attention cette variable est remise a 0 à chauqe jeu de lignes par le programme principal
            Dim vSQL As String
            ' Converts the last purchase price to the company main currency using the rate of the
            ' last purchase date. With no rate row, COALESCE gives 1 and leaves the price
            ' unchanged. DirectRate 'Y' multiplies, otherwise it divides, and the result is
            ' rounded to PriceDec. Null or negative prices return no row.
            Dim vSQLLastBuy As String = "SELECT ROUND( CASE WHEN OITM.""LastPurCur"" <> OADM.""MainCurncy"" THEN CASE WHEN OADM.""DirectRate"" = 'Y' THEN OITM.""LastPurPrc"" * COALESCE(ORTT.""Rate"", 1) ELSE OITM.""LastPurPrc"" / COALESCE(ORTT.""Rate"", 1) END ELSE OITM.""LastPurPrc"" END , OADM.""PriceDec"") AS ""LastPurPrc"" FROM OITM INNER JOIN OADM ON 1 = 1 LEFT JOIN ORTT ON OITM.""LastPurCur"" = ORTT.""Currency"" AND OITM.""LastPurDat"" = ORTT.""RateDate"" WHERE OITM.""ItemCode"" = '" & StrClean(ItemCode, False) & "' AND COALESCE(OITM.""LastPurPrc"",-1) >= 0 "
            ' Same conversion for a price list row, but using the rate of the document date. The
            ' filter on the list name is appended by the caller of this string.
            Dim vSQLBasePrice As String = "SELECT ROUND( CASE WHEN T1.""Currency"" <> OADM.""MainCurncy"" THEN CASE WHEN OADM.""DirectRate"" = 'Y' THEN T1.""Price"" * COALESCE(ORTT.""Rate"", 1) ELSE T1.""Price"" / COALESCE(ORTT.""Rate"", 1) END ELSE T1.""Price"" END , OADM.""PriceDec"") AS ""Price"" FROM ITM1 T1 INNER JOIN OPLN T2 ON T2.""ListNum"" = T1.""PriceList"" INNER JOIN OADM ON 1 = 1 LEFT JOIN ORTT ON T1.""Currency"" = ORTT.""Currency"" AND ORTT.""RateDate"" = '" & pDoc.DocDate.ToString("yyyy-MM-dd") & "' WHERE T1.""ItemCode""='" & StrClean(ItemCode, False) & "' "
            Dim vBasePrice As Double

            '------------------------------
            'Dernier prix d'achat
            '------------------------------

            Select Case BasePriceListDoc
                ' The two parenthesised labels select special sources; any other value of
                ' BasePriceListDoc is taken as a price list name.
                Case "(Dernier Prix d'achat)"
                    vSQL = vSQLLastBuy
                Case "(Dernier Prix déterminé)"
                    ' The last evaluated price is returned without currency conversion.
                    vSQL = "Select ""LstEvlPric"" from OITM where ""ItemCode""='" & StrClean(ItemCode, False) & "' and COALESCE(""LstEvlPric"",-1)>=0"
                Case Else
                    vSQL = vSQLBasePrice & " AND T2.""ListName""='" & StrClean(BasePriceListDoc, False) & "'"
            End Select

            addlogs(vSQL, En_LogDetail.Débug, Nothing, Nothing)
            pTB.DoQuery(vSQL)
            ' No row stores -1, meaning "undefined". A row holding 0 is stored as 0, which the
            ' checks further down treat as a valid price.
            If Not pTB.EoF Then
                vBasePrice = pTB.Fields.Item(0).Value
                ' The second source is tried only when the first returns exactly 0. If it returns
                ' no row, the price stays 0.
                If vBasePrice = 0 AndAlso UseBasePriceListDoc2 Then
                    Select Case BasePriceListDoc2
                        Case "(Dernier Prix d'achat)"
                            vSQL = vSQLLastBuy
                        Case "(Dernier Prix déterminé)"
                            vSQL = "Select ""LstEvlPric"" from OITM where ""ItemCode""='" & StrClean(ItemCode, False) & "' and COALESCE(""LstEvlPric"",-1)>=0"
                        Case Else
                            vSQL = vSQLBasePrice & " AND T2.""ListName""='" & StrClean(BasePriceListDoc2, False) & "'"
                    End Select

                    addlogs(vSQL, En_LogDetail.Débug, Nothing, Nothing)
                    pTB.DoQuery(vSQL)
                    If Not pTB.EoF Then
                        vBasePrice = pTB.Fields.Item(0).Value
                    End If
                End If
                ColofBasePrice.Add(ItemCode, vBasePrice)
            Else
                ColofBasePrice.Add(ItemCode, -1)
            End If
        End If
        '---------------------------------------------------------
        'Calcul du prix unitaire moyen pondéré
        '---------------------------------------------------------
        If UpdateBasePriceDocsFromLots AndAlso pDoc.DocObjectCode <> SAPquadaTec.BoObjectTypes.oQuotations Then
            ' Lot pricing is skipped for quotations.
            Dim vSQL As String

            ' The management type is cached per item. Serial management wins over batch ('S'
            ' before 'L'), and an item with no OITM row is stored as 'N'.
            If Not ColofManageType.ContainsKey(ItemCode) Then
                'Gestion du lot
                pTB.DoQuery("Select Case when ""ManSerNum""='Y' then 'S' else case when ""ManBtchNum""='Y' then 'L' else 'N' end end FROM OITM where ""ItemCode""='" & StrClean(ItemCode, False) & "'")
                If Not pTB.EoF Then
                    ColofManageType.Add(ItemCode, pTB.Fields.Item(0).Value)
                Else
                    ColofManageType.Add(ItemCode, "N")
                End If
            End If

            ' 'N' clears vGereParLotSerie, so control falls through to the list price below.
            Dim vTableLotSerie As String = "OSRN"
            Dim vGereParLotSerie As Boolean = True
            Select Case ColofManageType(ItemCode)
                Case "S"
                    vTableLotSerie = "OSRN"
                Case "L"
                    vTableLotSerie = "OBTN"
                Case Else
                    vGereParLotSerie = False
            End Select

            If vGereParLotSerie Then
                Dim vColQteRef As String = "Quantity"
                ' Orders and reserve invoices read the allocated quantity from ITL1 instead of
                ' Quantity.
                If pDoc.DocObjectCode = SAPquadaTec.BoObjectTypes.oOrders OrElse pDoc.ReserveInvoice = SAPquadaTec.BoYesNoEnum.tYES Then
                    vColQteRef = "AllocQty"
                End If

                ' Sums the transaction quantities per lot or serial for this exact document line
                ' and reads the price from the column named by BasePriceZULots, with null mapped
                ' to -1. Groups whose summed quantity is zero are dropped.
                vSQL = "SELECT T0.""DocEntry"" , T0.""LineNum"", T3.""ItemCode"", T3.""SysNumber"", T1.""LocCode"" , Sum(T2.""" & vColQteRef & """ ) ""QTE"", COALESCE(T3.""" & BasePriceZULots & """,-1) ""PRIX"" " & vbCrLf & _
                     "FROM " & Right(pTableName, 3) & "1 T0  " & vbCrLf & _
                     "INNER JOIN OITL T1 on  T1.""ApplyEntry"" = T0.""DocEntry"" and T1.""ApplyLine"" = T0.""LineNum""  and T1.""DocEntry""  = T0.""DocEntry"" and T1.""DocLine""  = T0.""LineNum""  " & vbCrLf & _
                     "INNER JOIN ITL1 T2 on T1.""LogEntry"" = T2.""LogEntry"" and T1.""ItemCode"" = T2.""ItemCode"" " & vbCrLf & _
                     "INNER JOIN " & vTableLotSerie & " T3 on T3.""SysNumber"" = T2.""SysNumber"" and T3.""ItemCode"" = T2.""ItemCode""  " & vbCrLf & _
                     "where T0.""DocEntry"" = " & pDoc.DocEntry.ToString & " and T0.""LineNum"" =" & pDoc.Lines.LineNum.ToString & " and T1.""ApplyType"" = " & CInt(pDoc.DocObjectCode).ToString & " and T1.""DocType""  = " & CInt(pDoc.DocObjectCode).ToString & " " & vbCrLf & _
                     "group by T0.""DocEntry"" , T0.""LineNum"",  T3.""ItemCode"", T3.""SysNumber"",T1.""LocCode"" ,COALESCE(T3.""" & BasePriceZULots & """,-1)" & vbCrLf & _
                     "having Sum(T2.""" & vColQteRef & """) <>0 "

                addlogs(vSQL, En_LogDetail.Débug, Nothing, Nothing)

                ' Target quantity in inventory units, for example 5 × 12 = 60.
                Dim vQTERestante As Double = pDoc.Lines.Quantity * pDoc.Lines.UnitsOfMeasurment
                Dim vQTEd As Double = 0
                Dim vValeure As Double = 0

                pTB.DoQuery(vSQL)
                ' With no lot rows, control falls through to the list price below.
                If Not pTB.EoF Then
                    addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Mise à jour depuis " & vTableLotSerie & "." & BasePriceZULots & " (Liste de prix par défaut = " & BasePriceListDoc & ")", En_LogDetail.Medium, pInfos, pMyApp)

                    While Not pTB.EoF
                        Dim vPrix As Double = pTB.Fields.Item("PRIX").Value
                        Dim vQte As Double = pTB.Fields.Item("QTE").Value
                        ' A negative price, including a null mapped to -1, adds neither quantity
                        ' nor value.
                        If vPrix >= 0 Then
                            vQTEd = vQTEd + vQte
                            vValeure = vValeure + vQte * vPrix
                            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") SysNumber(" & pTB.Fields.Item("SysNumber").Value.ToString & ") : " & _
                                    vQte.ToString & "(Q)x" & vPrix.ToString & "(P)=" & (vQte * vPrix).ToString & "=>" & vValeure.ToString & "(V)", En_LogDetail.Medium, Nothing, Nothing)
                        Else
                            'Prix du lot en cours d'inventaire, on n'en tient pas compte dans le prix unitaire final
                            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") SysNumber(" & pTB.Fields.Item("SysNumber").Value.ToString & ") : Prix de revient non pris en compte pour " & vQte.ToString & "(Q)", En_LogDetail.Medium, Nothing, Nothing)
                        End If
                        pTB.MoveNext()
                    End While

                    'Le client n'a pas déclaré le prix de revient d'une partie de ces quantités (négoce , etc..), on utilise donc le prix de revient standard
                    If vQTEd <> vQTERestante Then
                        ' The quantity not covered by priced lots is valued at the cached base
                        ' price. For example, with 60 needed and 40 at 2.5 (value 100), the
                        ' remaining 20 at a base of 3 add 60, for 160. If the lots exceed the
                        ' target, the negative remainder subtracts value.
                        If ColofBasePrice(ItemCode) < 0 Then
                            'Prix de base non renseigné
                            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Abandon de la mise à jour , le prix de base article n'est pas défini", En_LogDetail.Medium, Nothing, Nothing)
                            Return False
                        Else
                            vValeure = vValeure + (vQTERestante - vQTEd) * ColofBasePrice(ItemCode)
                            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Application du prix de revient standard pour la quantité restante : " & (vQTERestante - vQTEd).ToString & "(Q)x" & ColofBasePrice(ItemCode).ToString & "(P)=" & ((vQTERestante - vQTEd) * ColofBasePrice(ItemCode)).ToString & " => " & vValeure.ToString & "(V)", En_LogDetail.Medium, Nothing, Nothing)
                        End If
                    End If
                    addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Calcul de la valeur unitaire " & vValeure.ToString & "(V)/" & vQTERestante.ToString & "(Q)=" & (vValeure / vQTERestante).ToString & "(P)", En_LogDetail.Medium, Nothing, Nothing)
                    ' The average per inventory unit is scaled back to the line unit: 160 / 60 ×
                    ' 12 = 32.
                    pDoc.Lines.GrossBuyPrice = vValeure / vQTERestante * pDoc.Lines.UnitsOfMeasurment
                    Return True
                End If
            End If
        End If
        ' Reached when lot pricing is off, the item has no lot or serial management, or no lot
        ' rows were found.
        If ColofBasePrice(ItemCode) >= 0 Then
            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Valeur unitaire issue de la liste de prix : " & ColofBasePrice(ItemCode).ToString & "(P)", En_LogDetail.Medium, Nothing, Nothing)
            ' For example, a base price of 3 with UnitsOfMeasurment 12 gives 36.
            pDoc.Lines.GrossBuyPrice = ColofBasePrice(ItemCode) * pDoc.Lines.UnitsOfMeasurment
            Return True
        Else  'Prix de base non renseigné
            addlogs("DocEntry (" & pDoc.DocEntry.ToString & ") LineNum(" & pDoc.Lines.LineNum.ToString & ") : Abandon de la mise à jour , le prix de base article n'est pas défini", En_LogDetail.Medium, Nothing, Nothing)
            Return False
        End If

    End Function
End Class
