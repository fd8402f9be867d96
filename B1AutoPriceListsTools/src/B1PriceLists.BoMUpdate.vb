' Recalculates bill-of-materials prices in the company database named by DBName, covering the
' trees' own prices and the prices stored on their component lines. DoNomenclaturesUpdatePrice is
' the entry point: it checks the license, opens the connection, runs DoUpdatePriceOfBoM once per
' enabled mode, then rewrites component prices by one of two calculations. The "standard"
' calculation copies current item prices onto component lines. The "désassemblage" calculation
' relies on UpdateDisassemblyBoM, which can descend into nested trees. Every step adds to one
' error counter, and the global SBOTools.SBOcomp is set before any per-tree update runs.
Imports LorriNo
Imports LorriNo.SBOTools.DI
Imports IXVINOR_GeneralServiceSettings
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap

Partial Public Class B1PriceLists
    Implements ISerializable
    '
    '---------------------------------

#Region "Update NomenclatureValues"


    ''' <summary>
    ''' Returns True only when no step reported an error. The optional status label, progress bar
    ''' and application object are used only for display and event pumping, so each may be Nothing.
    ''' </summary>
    Public Function DoNomenclaturesUpdatePrice(Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                        Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, _
                        Optional ByRef pMyApp As Object = Nothing) As Boolean
        Try

            ' The license is only checked when cost prices or component prices are requested. The
            ' check is a case-insensitive substring search in the license options, so any option
            ' text containing UPDATENOM passes.
            If UpdateNomenclatureCostPrice OrElse UpdateNomenclatureCompPrice Then
                If Not LorriNo.LicenseLib.Options.ToUpper.Contains("UPDATENOM") Then
                    ' Si la license n'autorise pas la mise à jour des prix nomenclatures , l'action est ignorée
                    addlogs("Mise à jour des prix nomenclature : Votre licence ne permet pas d'exécuter cette mise à jour", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Critical, pInfos, pMyApp)
                    Return False
                End If
            End If

            Dim MyErrors As Integer = 0
            ' The connection is also stored in SBOTools.SBOcomp, because DoUpdatePriceOfBoM passes
            ' that shared object to DoNomenclatureUpdatePrice. It must be set before the calls
            ' below.
            Dim myComp As SAPquadaTec.Company = GetConnection(DBName, Nothing)
            LorriNo.SBOTools.SBOcomp = myComp

            '
            If UpdateNomenclatureCostPrice Then
                ' Each mode adds the number of trees that failed to the running total, so a run
                ' can end with several errors without stopping early.
                MyErrors += DoUpdatePriceOfBoM("P"c, pInfos, pProgressBar, pMyApp)
            End If
            '
            If UpdateNomenclatureVteCostPrice Then
                MyErrors += DoUpdatePriceOfBoM("V"c, pInfos, pProgressBar, pMyApp)
            End If

            'Mise à jour des composants des nomenclatures de fabrication et de production.
            If UpdateNomenclatureCompPrice Then
                addlogs("Mise à jour des composants des nomenclatures sur """ & DBName & """ avec le calcul ""standard"". ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
                Using DIManager As New BusinessObjectManager
                    '
                    Dim rs As SAPquadaTec.Recordset = DIManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    Dim myTree As SAPquadaTec.ProductTrees = DIManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.oProductTrees)

                    ' Only the keys are used, as a distinct, ordered-by-query list of father
                    ' codes. The values stay empty.
                    Dim lstBom As New Dictionary(Of String, String) '--DictBOMProduct
                    'Dict.ListComponent ( BOMProduct, CompComponent) --> CompPrice
                    Dim DictComponent As New Dictionary(Of String, Dictionary(Of Integer, Double))
                    'Dict.ListComponent ( BOMProduct, CompComponent) --> CompCurrency
                    Dim DictComponentCur As New Dictionary(Of String, Dictionary(Of Integer, String))
                    '
                    Dim sqlval As String = "SELECT V.""Father"", V.""Code"",V.""PriceList"",COALESCE(V.""ITMPrice"", 0) ""Price"", COALESCE(V.""ITMCur"",OADM.""SysCurrncy"" ) ""Currency"" FROM ( " & vbCrLf _
                            & "SELECT T0.""Father"", T0.""Code"", T0.""Price"", NULLIF(T0.""Currency"",'') ""Currency"" , T0.""PriceList""," & vbCrLf _
                            & "Case  T0.""PriceList"" when -2 then T1.""LstEvlPric"" when -1 then T1.""LastPurPrc"" else T2.""Price"" end as ""ITMPrice"", " & vbCrLf _
                            & "NULLIF(Case  T0.""PriceList"" when -2 then OADM.""SysCurrncy"" when -1 then T1.""LastPurCur"" else T2.""Currency"" end,'') as ""ITMCur""" & vbCrLf _
                            & "FROM ITT1 T0 " & vbCrLf _
                            & "INNER JOIN OADM on 1=1" & vbCrLf _
                            & "INNER JOIN OITM T1 On T0.""Code""=T1.""ItemCode""" & vbCrLf _
                            & "Left JOIN ITM1 T2 on T2.""ItemCode"" = T1.""ItemCode"" and T2.""PriceList""=T0.""PriceList"")V" & vbCrLf _
                            & "INNER JOIN OADM on 1=1" & vbCrLf _
                            & "Where (COALESCE(V.""ITMPrice"", 0)<>COALESCE(V.""Price"", 0)" & vbCrLf _
                            & "or COALESCE(V.""ITMCur"",OADM.""SysCurrncy"" )<>COALESCE(V.""Currency"",OADM.""SysCurrncy""))" & vbCrLf _
                            & "and V.""Father"" in (Select ""Code"" from OITT where ""TreeType"" in ('Z' " & IIf(UpdateNomenclatureAssComp = True, ",'A'", "") & IIf(UpdateNomenclatureVentesComp = True, ",'S'", "") & IIf(UpdateNomenclatureModelComp = True, ",'T'", "")
                    'Mise à jour des composant ayant le type de calcul standard
                    If UpdateNomenclatureProdComp AndAlso UpdateNomenclatureProdComp_CalculationMethod = en_UpdateNomenclatureProdComp_CalculationMethod.Standard Then
                        ' 'P' trees join the standard calculation only when their method is
                        ' Standard. Otherwise they are handled by the disassembly block further
                        ' down.
                        sqlval += IIf(UpdateNomenclatureProdComp = True, ",'P'", "")
                    End If
                    ' Closes the type list and the IN subquery. GROUP BY merges lines that carry
                    ' the same component, list, price and currency under one father.
                    sqlval += " ) )" & vbCrLf _
                        & "GROUP BY V.""Father"", V.""Code"",V.""PriceList"", COALESCE(V.""ITMPrice"", 0), COALESCE(V.""ITMCur"",OADM.""SysCurrncy"" )" & vbCrLf _
                        & "ORDER BY V.""Father"""
                    '
                    addlogs(sqlval, clsGeneralSetting.Logger.En_LogDetail.Debug, Nothing, Nothing)
                    ' The recordset is reused by the disassembly query later, so these rows must
                    ' be fully read into the dictionaries first.
                    rs.DoQuery(sqlval)
                    '
                    While Not rs.EoF
                        '
                        If Not lstBom.ContainsKey(CStr(rs.Fields.Item("Father").Value)) Then
                            lstBom.Add(CStr(rs.Fields.Item("Father").Value), "")
                        End If
                        '
                        If Not DictComponent.ContainsKey(CStr(rs.Fields.Item("Code").Value)) Then
                            DictComponent.Add(CStr(rs.Fields.Item("Code").Value), New Dictionary(Of Integer, Double))
                            DictComponentCur.Add(CStr(rs.Fields.Item("Code").Value), New Dictionary(Of Integer, String))
                        End If
                        ' Prices are keyed by component and price list, not by father, since the
                        ' item price does not depend on the tree. For example, component C on list
                        ' 1 appearing under fathers F1 and F2 gives one entry, and the first row
                        ' read wins.
                        If Not DictComponent(CStr(rs.Fields.Item("Code").Value)).ContainsKey(CInt(rs.Fields.Item("PriceList").Value)) Then
                            DictComponent(CStr(rs.Fields.Item("Code").Value)).Add(CInt(rs.Fields.Item("PriceList").Value), CDbl(rs.Fields.Item("Price").Value))
                            DictComponentCur(CStr(rs.Fields.Item("Code").Value)).Add(CInt(rs.Fields.Item("PriceList").Value), CStr(rs.Fields.Item("Currency").Value))
                        End If
                        rs.MoveNext()
                    End While
                    '
                    '
                    If Not pProgressBar Is Nothing Then
                        ' The bar counts distinct fathers, matching the iterations of the loop
                        ' below.
                        pProgressBar.Maximum = lstBom.Count
                        pProgressBar.Minimum = 0
                        pProgressBar.Value = 0
                        ' pMyApp is typed Object, so doEvents is resolved late-bound at run time.
                        If Not pMyApp Is Nothing Then pMyApp.doEvents()
                    End If
                    addlogs("Mise à jour des composants des nomenclatures sur """ & DBName & """ avec le calcul ""standard"" : " & lstBom.Count.ToString & " nomenclatures trouvées" _
                            , clsGeneralSetting.Logger.En_LogDetail.Detail, pInfos, pMyApp)

                    '
                    For Each bom As String In lstBom.Keys
                        ' Forces a full collection and waits for finalizers before each tree is
                        ' loaded.
                        GC.Collect()
                        GC.WaitForPendingFinalizers()
                        '
                        addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""standard"" ... " _
                            , clsGeneralSetting.Logger.En_LogDetail.DetailAndInfos, pInfos, pMyApp)

                        '
                        If myTree.GetByKey(bom) Then

                            ' Every line of the loaded tree is visited, but only lines whose
                            ' component and price list pair was collected are rewritten. Other
                            ' lines keep their values. A pair collected under another father still
                            ' applies here, since its value is the same.
                            For i As Integer = 0 To myTree.Items.Count - 1
                                myTree.Items.SetCurrentLine(i)
                                Dim lstnumber As Integer = myTree.Items.PriceList
                                Dim cmpcode As String = myTree.Items.ItemCode
                                '
                                If DictComponent.ContainsKey(cmpcode) AndAlso DictComponent(cmpcode).ContainsKey(lstnumber) Then
                                    '
                                    myTree.Items.Price = DictComponent(cmpcode)(lstnumber)
                                    myTree.Items.Currency = DictComponentCur(cmpcode)(lstnumber)
                                    '
                                End If

                            Next
                            ' A non-zero return from Update counts as one error, and the company's
                            ' last error text is logged. The loop then moves on to the next tree.
                            If myTree.Update() <> 0 Then
                                MyErrors += 1
                                addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""standard"" : Echec lors de la mise à jour : " & myComp.GetLastErrorDescription _
                                        , clsGeneralSetting.Logger.En_LogDetail.Errors _
                                        , pInfos, pMyApp)
                            Else
                                addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""standard"" : Mise à jour effectuée" _
                                , clsGeneralSetting.Logger.En_LogDetail.DetailAndInfos, pInfos, pMyApp)
                            End If
                        Else
                            ' A father returned by the query that cannot be loaded by key is also
                            ' counted as one error.
                            MyErrors += 1
                            addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""standard"" : Acces Impossible. " _
                                        , clsGeneralSetting.Logger.En_LogDetail.Errors _
                                        , pInfos, pMyApp)
                        End If

                        '
                        If Not pProgressBar Is Nothing AndAlso pProgressBar.Maximum > pProgressBar.Value Then
                            pProgressBar.Value += 1
                            If Not pMyApp Is Nothing Then pMyApp.doEvents()
                        End If
                        '
                    Next
                    '
                    ' Mise à jour des composants des nomenclatures par la méthode désassemblage
                    If UpdateNomenclatureProdComp AndAlso UpdateNomenclatureProdComp_CalculationMethod = en_UpdateNomenclatureProdComp_CalculationMethod.Désassemblage Then
                        addlogs("Mise à jour des composants des nomenclatures sur """ & DBName & """ avec le calcul ""désassemblage"". ", IXVINOR_GeneralServiceSettings.clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
                        '
                        Dim ListId As Integer = LorriNo.SBOTools.GetListNum(DisassemblyBoM_BasePrice, False)
                        If ListId <> -1 Then ListId += 1
                        '
                        Dim sqlcode As String = "SELECT itt.""Code"", p.""Price"", p.""Currency"", v.""SumQty"", v.""SumCoef"" " & _
                        "FROM OITT itt " & _
                        "INNER JOIN ITM1 p ON p.""ItemCode"" = itt.""Code"" AND p.""PriceList"" = " & ObsaTix.Objets.ValClean(ListId, False, True, True) & " " & _
                        "INNER JOIN (SELECT itt.""Code"", SUM(itt1.""Quantity"") AS ""SumQty"", SUM(COALESCE(itt1.""U_SYMETIX_APL_Coef"", 0)) AS ""SumCoef""" & vbTab & _
                        "FROM OITT itt INNER JOIN ITT1 itt1 ON itt1.""Father"" = itt.""Code"" AND itt.""TreeType"" = 'P'" & vbTab & _
                        "GROUP BY itt.""Code"") v ON v.""Code"" = itt.""Code"" " & _
                        "WHERE itt.""TreeType"" = 'P'"
                        '
                        addlogs(sqlcode, clsGeneralSetting.Logger.En_LogDetail.Debug, Nothing, Nothing)
                        ' Replaces the standard-calculation results held in rs, which are no
                        ' longer needed at this point.
                        rs.DoQuery(sqlcode)
                        '
                        If Not pProgressBar Is Nothing Then
                            pProgressBar.Maximum = rs.RecordCount
                            pProgressBar.Minimum = 0
                            pProgressBar.Value = 0
                            If Not pMyApp Is Nothing Then pMyApp.doEvents()
                        End If
                        addlogs("Mise à jour des composants des nomenclatures sur """ & DBName & """ avec le calcul ""désassemblage"" : " & rs.RecordCount.ToString & " nomenclatures trouvées" _
                                , clsGeneralSetting.Logger.En_LogDetail.Detail, pInfos, pMyApp)

                        While Not rs.EoF
                            GC.Collect()
                            GC.WaitForPendingFinalizers()
                            '
                            Dim bom As String = rs.Fields.Item("Code").Value.ToString

                            addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""désassemblage"" ... " _
                            , clsGeneralSetting.Logger.En_LogDetail.DetailAndInfos, pInfos, pMyApp)
                            ' A failure on one tree is counted and logged, and the loop continues
                            ' with the next row.
                            Try
                                ' Nested trees are not followed here, because this loop already
                                ' visits every 'P' tree in the query.
                                UpdateDisassemblyBoM(bom, DIManager, False)
                                addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""désassemblage"" : Mise à jour effectuée" _
                                , clsGeneralSetting.Logger.En_LogDetail.DetailAndInfos, pInfos, pMyApp)

                            Catch ex As Exception
                                MyErrors += 1
                                addlogs("Mise à jour des composants de la nomenclature """ & bom & """ avec le calcul ""désassemblage"" : " & ex.Message _
                                        , clsGeneralSetting.Logger.En_LogDetail.Errors _
                                        , pInfos, pMyApp)
                            End Try
                            '
                            If Not pProgressBar Is Nothing AndAlso pProgressBar.Maximum > pProgressBar.Value Then
                                pProgressBar.Value += 1
                                If Not pMyApp Is Nothing Then pMyApp.doEvents()
                            End If
                            '
                            '
                            rs.MoveNext()
                            '
                        End While
                    End If
                End Using
            End If
            '
            If MyErrors > 0 Then
                ' The count in the message is the number of failed trees across all modes, and any
                ' failure makes the whole call return False.
                addlogs("Erreur lors de la mise à jour des nomenclatures sur " & DBName & " : " & MyErrors.ToString & " nomenclatures en erreurs" _
                    , clsGeneralSetting.Logger.En_LogDetail.Errors _
                    , pInfos, pMyApp)
                Return False
            End If
            addlogs("Mise à jour des nomenclatures effectué sur " & DBName & ".", clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
            Return True
        Catch ex As Exception

            ' Any exception not caught per tree ends the run and returns False. The Using blocks
            ' still dispose their managers.
            addlogs("Exception sur DoNomenclaturesUpdatePrice : " & ex.Message & " (" & ex.Source & ")", clsGeneralSetting.Logger.En_LogDetail.Errors, pInfos, pMyApp)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reads the tree's base price and a distribution total, then passes them to the five-argument
    ''' overload. Nothing happens when the tree is not type 'P', has no components, or has no price
    ''' in the chosen list. With pUpdNestedBoM set, it calls itself for each component that is
    ''' itself a 'P' tree, passing True so the descent continues to every depth.
    ''' </summary>
    Public Sub UpdateDisassemblyBoM(ByVal pItemCode As String, ByRef pComp As SBOTools.DI.BusinessObjectManager, Optional ByVal pUpdNestedBoM As Boolean = False)
        '
        Dim ListId As Integer = LorriNo.SBOTools.GetListNum(DisassemblyBoM_BasePrice, False)
        ' Uses the same list number shift as the batch query, so both paths read the same price
        ' list.
        If ListId <> -1 Then ListId += 1
        '
        Dim myrs As SAPquadaTec.Recordset
        Dim sqlcode As String = "SELECT itt.""Code"", p.""Price"", p.""Currency"", v.""SumQty"", v.""SumCoef"" " & _
        "FROM OITT itt " & _
        "INNER JOIN ITM1 p ON p.""ItemCode"" = itt.""Code"" AND p.""PriceList"" = " & ObsaTix.Objets.ValClean(ListId, False, True, True) & " " & _
        "INNER JOIN (SELECT itt.""Code"", SUM(itt1.""Quantity"") AS ""SumQty"", SUM(COALESCE(itt1.""U_SYMETIX_APL_Coef"", 0)) AS ""SumCoef""" & vbTab & _
        "FROM OITT itt INNER JOIN ITT1 itt1 ON itt1.""Father"" = itt.""Code"" AND itt.""TreeType"" = 'P'" & vbTab & _
        "GROUP BY itt.""Code"") v ON v.""Code"" = itt.""Code"" " & _
        "WHERE itt.""TreeType"" = 'P' AND itt.""Code"" = '" & ObsaTix.Objets.StrClean(pItemCode, False) & "'"
        '
        myrs = pComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        myrs.DoQuery(sqlcode)
        '
        If Not myrs.EoF Then
            Dim myprice As Double = CDbl(myrs.Fields.Item("Price").Value)
            Dim myqty As Double = 0
            ' The total depends on the distribution setting. With quantities 2 and 3 the total is
            ' 5; with UDF_Coeff and coefficients 0.4 and 0.6 it is 1.0. Null coefficients add 0.
            Select Case DisassemblyBoM_VentilationType
                Case en_DisassemblyBoM_VentilationType.UDF_Coeff
                    myqty = CDbl(myrs.Fields.Item("SumCoef").Value)

                Case Else
                    myqty = CDbl(myrs.Fields.Item("SumQty").Value)

            End Select
            Dim mycurr As String = myrs.Fields.Item("Currency").Value.ToString
            ' Price, currency and total are read into locals before this call, because the
            ' recordset is reused for the nested query below.
            UpdateDisassemblyBoM(pItemCode, myprice, mycurr, myqty, pComp)
            '
            If pUpdNestedBoM Then
                ' Selects only components of this father that are themselves 'P' trees.
                sqlcode = "SELECT itt1.""Code"" FROM ITT1 itt1 INNER JOIN OITT itt2 ON itt2.""Code"" = itt1.""Code"" AND itt2.""TreeType"" = 'P' WHERE itt1.""Father"" = '" & ObsaTix.Objets.StrClean(pItemCode, False) & "'"
                myrs.DoQuery(sqlcode)
                While Not myrs.EoF
                    Dim mycode As String = myrs.Fields.Item("Code").Value.ToString
                    '
                    UpdateDisassemblyBoM(mycode, pComp, True)
                    '
                    myrs.MoveNext()
                End While
            End If
            '
        End If

    End Sub

    ''' <summary>
    ''' Returns the number of trees for which DoNomenclatureUpdatePrice reported failure, not a
    ''' success flag. pMode 'V' in either case selects type 'S' trees and the "ventes" label. Any
    ''' other character selects type 'P' and "production".
    ''' </summary>
    Private Function DoUpdatePriceOfBoM(ByVal pMode As Char, _
                        Optional ByRef pInfos As System.Windows.Forms.ToolStripStatusLabel = Nothing, _
                        Optional ByRef pProgressBar As System.Windows.Forms.ToolStripProgressBar = Nothing, _
                        Optional ByRef pMyApp As Object = Nothing) As Integer

        '
        Dim MyErrors As Integer = 0
        '
        Dim modeProd As String = "production"
        Dim modeCode As String = "P"
        Select Case Char.ToUpper(pMode)
            Case "V"c
                modeCode = "S"
                modeProd = "ventes"
        End Select
        '
        '#################################################################################################################
        '
        Using DIManager As New BusinessObjectManager
            ' bomList holds the codes to visit. bomListComplete is handed to
            ' DoNomenclatureUpdatePrice, so it can record trees that should not be processed
            ' again.
            Dim bomList As New Collection
            Dim bomListComplete As New Collection
            '
            Dim rs As SAPquadaTec.Recordset = DIManager.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
            '
            addlogs("Mise à jour des prix nomenclatures de " & modeProd & " sur " & DBName & ". ", clsGeneralSetting.Logger.En_LogDetail.Infos, pInfos, pMyApp)
            '
            rs.DoQuery("Select ""Code"" from OITT where ""TreeType"" = '" & modeCode & "'")
            '
            While Not rs.EoF
                ' Codes are stored as items without keys, so the Contains check below cannot match
                ' entries from this list.
                bomList.Add(rs.Fields.Item(0).Value.ToString, Nothing, Nothing, Nothing)
                rs.MoveNext()
            End While
            '
            If Not pProgressBar Is Nothing Then
                pProgressBar.Maximum = bomList.Count
                pProgressBar.Minimum = 0
                pProgressBar.Value = 0
                If Not pMyApp Is Nothing Then pMyApp.doEvents()
            End If

            addlogs("Mise à jour des prix nomenclatures de " & modeProd & " sur " & DBName & " : " & bomList.Count.ToString & " nomenclatures trouvées" _
                    , clsGeneralSetting.Logger.En_LogDetail.Detail, pInfos, pMyApp)
            '
            For Each bom As String In bomList
                GC.Collect()
                GC.WaitForPendingFinalizers()
                '
                If Not bomListComplete.Contains(bom) Then
                    If Not DoNomenclatureUpdatePrice(pMode, SBOTools.SBOcomp, bom, bomListComplete, pInfos, pMyApp) Then
                        MyErrors += 1
                    End If
                End If
                '
                If Not pProgressBar Is Nothing AndAlso pProgressBar.Maximum > pProgressBar.Value Then
                    pProgressBar.Value += 1
                    If Not pMyApp Is Nothing Then pMyApp.doEvents()
                End If
                '
            Next

        End Using

        ' Zero means every tree visited in this mode reported success.
        Return MyErrors
    End Function


#End Region


End Class
