' Adds or updates a DI API document inside a transaction, then reloads what was saved and restores
' values that differ from a copy taken before the save. AddOrUpdate takes two XML copies of the
' incoming document and saves it. It then reloads one copy by DocEntry and, depending on whether
' the line counts match, either copies five pricing fields line by line or hands the copies to
' CorrigeDocFromSource. If anything changed, it updates the document a second time.
' CorrigeDocFromSource aligns destination lines to source lines by ItemCode, copies line
' properties through reflection and copies user fields. ClearLines and RemoveFisrtLines delete
' lines from the top of a document, and all of these work through the shared SBOcomp object.
Imports ObsaTix

Partial Public Class SBOTools
    Partial Public Class DI
        Partial Public Class Documents

#Region "DI API"

#Region "Private function pour Business Objects"
        ''' <summary>
        ''' Returns 0 on success or the nonzero DI code from whichever Add or Update failed. On
        ''' failure, only a transaction opened by this call is rolled back, which also undoes the
        ''' first save when the correcting update fails.
        ''' </summary>
        Private Shared Function AddOrUpdate(ByVal pDoc As SAPquadaTec.Documents, _
                                     ByVal pAddOrUpdate As enumAddOrUpdateMethode, _
                                     Optional ByVal pDoNotUpdateSalesTree As Boolean = False) As Integer
            Dim InnerTrans As Boolean = False
            Dim w_DocSource As SAPquadaTec.Documents = Nothing
            Dim w_DocToAddBisDoc As SAPquadaTec.Documents = Nothing
            Dim ret As Integer
            Dim w_DocEntry As Integer

            ' Any file left at this temp path by an earlier run is deleted before work starts.
            Dim cXmlExportTempFile As String = Environment.GetEnvironmentVariable("TEMP") & "\" & My.Application.Info.AssemblyName & "_doctmp.xml"
            Try
                If My.Computer.FileSystem.FileExists(cXmlExportTempFile) Then My.Computer.FileSystem.DeleteFile(cXmlExportTempFile)

                ' Export-import mode with XMLAsString set to True lets GetAsXML output go straight
                ' back into GetBusinessObjectFromXML. The caller's XMLAsString setting is put back
                ' right after the two copies are built.
                SBOcomp.XmlExportType = SAPquadaTec.BoXmlExportTypes.xet_ExportImportMode
                Dim w_XmlAsString As Boolean = SBOcomp.XMLAsString
                SBOcomp.XMLAsString = True
                ' Both copies are made before the save, so they hold the caller's values.
                ' w_DocSource stays as the reference, while w_DocToAddBisDoc is reloaded from the
                ' database below and becomes the object that is corrected.
                w_DocSource = SBOcomp.GetBusinessObjectFromXML(StrCleanInnerXMLForDIAPI(pDoc.GetAsXML), 0)
                w_DocToAddBisDoc = SBOcomp.GetBusinessObjectFromXML(StrCleanInnerXMLForDIAPI(pDoc.GetAsXML), 0)
                SBOcomp.XMLAsString = w_XmlAsString

                ' InnerTrans records whether this call owns the transaction. A call made while a
                ' transaction is already open joins it, leaving commit and rollback to the outer
                ' owner.
                If Not SBOcomp.InTransaction Then
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : Start Transaction", 5)
                    SBOcomp.StartTransaction()
                    InnerTrans = True
                Else
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : Already in transaction", 5)
                End If

                If pAddOrUpdate = enumAddOrUpdateMethode.Add Then
                    ret = pDoc.Add
                    ' The new key is read straight after a successful Add. When Add fails,
                    ' w_DocEntry stays 0.
                    If ret = 0 Then w_DocEntry = SBOcomp.GetNewObjectKey
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : Add : ret=" & ret.ToString() & ", DocEntry=" & w_DocEntry.ToString, 5)
                Else
                    ' For an update, the key comes from the caller's document, because Update does
                    ' not produce a new one.
                    w_DocEntry = pDoc.DocEntry
                    ret = pDoc.Update
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : Update : ret=" & ret.ToString, 5)
                End If

                ' A failed save skips all correction, and the DI error code goes back to the
                ' caller unchanged.
                If ret <> 0 Then
                    If InnerTrans Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                    Return ret
                End If
                ' Reloading by key makes the comparison run against what the database actually
                ' stored rather than what was sent.
                w_DocToAddBisDoc.GetByKey(w_DocEntry)
                Dim w_HasBeenCorrected As Boolean = False
                ' Lines can only be paired by index when both copies have the same count.
                ' Otherwise the full reflection-based reconciliation is used.
                If w_DocToAddBisDoc.Lines.Count <> w_DocSource.Lines.Count Then
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : CorrigeDocFromSource", 5)
                    w_HasBeenCorrected = CorrigeDocFromSource(w_DocSource, w_DocToAddBisDoc, pDoNotUpdateSalesTree)
                Else
                    AddLog(My.Application.Info.ProductName & " : AddOrUpdate : Not CorrigeDocFromSource", 5)
                    Dim w_Line As Integer
                    Dim w_UPrice As Double
                    Dim w_Price As Double
                    Dim w_TotalFrgn As Double
                    Dim w_Disc As Double
                    Dim w_Weight1 As Double

                    ' Each field is restored on its own, and only when the source value is
                    ' nonzero. For example, source UnitPrice 12.5 against a stored 10 sets 12.5
                    ' and flags a correction, while a source DiscountPercent of 0 leaves the
                    ' stored discount as it is.
                    For w_Line = 0 To w_DocSource.Lines.Count - 1
                        With w_DocSource.Lines
                            .SetCurrentLine(w_Line)
                            w_UPrice = .UnitPrice
                            w_TotalFrgn = .LineTotal
                            w_Price = .Price
                            w_Disc = .DiscountPercent
                            w_Weight1 = .Weight1
                        End With
                        With w_DocToAddBisDoc.Lines
                            .SetCurrentLine(w_Line)
                            If w_UPrice <> 0 AndAlso w_UPrice <> .UnitPrice Then
                                w_HasBeenCorrected = True
                                .UnitPrice = w_UPrice
                            End If
                            If w_TotalFrgn <> 0 AndAlso w_TotalFrgn <> .LineTotal Then
                                w_HasBeenCorrected = True
                                .LineTotal = w_TotalFrgn
                            End If
                            If w_Price <> 0 AndAlso w_Price <> .Price Then
                                w_HasBeenCorrected = True
                                .Price = w_Price
                            End If
                            If w_Disc <> 0 AndAlso w_Disc <> .DiscountPercent Then
                                w_HasBeenCorrected = True
                                .DiscountPercent = w_Disc
                            End If
                            If w_Weight1 <> 0 AndAlso w_Weight1 <> .Weight1 Then
                                w_HasBeenCorrected = True
                                .Weight1 = w_Weight1
                            End If
                        End With
                    Next
                End If
                AddLog(My.Application.Info.ProductName & " : AddOrUpdate : HasBeenCorrected : " & w_HasBeenCorrected.ToString, 5)
                ' A second Update runs only when some value was restored. If it fails, the
                ' corrected document is written to errdoc.xml in the temp folder before the
                ' rollback.
                If w_HasBeenCorrected Then
                    ret = w_DocToAddBisDoc.Update
                    If ret <> 0 Then
                        w_DocToAddBisDoc.SaveXML(My.Computer.FileSystem.SpecialDirectories.Temp & "\errdoc.xml")
                        If InnerTrans Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                        Return ret
                    End If
                End If


                ' The commit happens only when this call opened the transaction, so an outer
                ' transaction stays open for its owner.
                If InnerTrans Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit)

                ' The two XML copies are released here, but pDoc is not, because it belongs to the
                ' caller.
                If Not w_DocSource Is Nothing Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(w_DocSource) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(w_DocSource)
                End If
                If Not w_DocToAddBisDoc Is Nothing Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(w_DocToAddBisDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(w_DocToAddBisDoc)
                End If

                Return ret
            Catch ex As Exception
                ' Rolls back the transaction opened here (an outer one is left to its owner) and
                ' rethrows, so the caller still sees the original exception.
                If InnerTrans AndAlso SBOcomp.InTransaction Then SBOcomp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack)
                Throw
            End Try
        End Function

#End Region


        '******************************************************************************
        '** Compare le document de base avec celui qui est en cours de sauvegarde
        '** Corrige les champs (qté, prix, ...) s'ils ont été changés
        '** Permet de corriger le comportement bug de DI pour les documents avec BaseRef
        '** Parametre : pDocSource : est un objet Documents qui sert de référence
        '** Parametre : pDocDest : est un objet Documents qui doit être corrigé d'après pDocSource
        '** Paramètre : doit être passé par référence ! (ex: CorrigeDocFromSource(w_DocSource, ref w_Doc))
        '** Remarque : w_Doc doit être un objet déjà chargé par DI !
        '******************************************************************************
        Public Shared Function CorrigeDocFromSource(ByVal pDocSource As SAPquadaTec.Documents, ByRef pDocDest As SAPquadaTec.Documents, Optional ByVal pDoNotUpdateSalesTree As Boolean = False) As Boolean
            ' Returns True once any line was deleted, any compared property differed, or a special
            ' line was moved. The caller uses this result to decide whether pDocDest needs an
            ' Update.
            Dim w_Line As Integer
            Dim w_T As System.Type

            ' The type is resolved with throwOnError and ignoreCase both set to True. Its
            ' IDocument_Lines interface supplies the list of line properties copied below.
            w_T = System.Type.GetType("SAPquadaTec.Document_Lines,Interop.SAPquadaTec", True, True)

            Dim w_LineSource As SAPquadaTec.Document_Lines = pDocSource.Lines
            Dim w_LineDest As SAPquadaTec.Document_Lines = pDocDest.Lines
            ' The loop bound is fixed at the source count, while the destination count changes as
            ' lines are deleted or added.
            Dim w_NB As Integer = w_LineSource.Count
            Dim w_LineDestNum As Integer = 0
            Dim w_ModifOnce As Boolean = False
            ' These names are always skipped. The check at the inclusion step tests whether the
            ' joined string contains the property name, so any property whose name appears
            ' anywhere inside this string is skipped too. The same list is the fallback when the
            ' parameter query fails.
            Dim w_ExclDef As String = "LineVendor;ReturnCost;EnableReturnCost"
            Dim w_SpecLineSource As SAPquadaTec.IDocument_SpecialLines
            Dim w_SpecLineDest As SAPquadaTec.IDocument_SpecialLines

            Dim w_Explo As System.Reflection.PropertyInfo
            'Boucle pour mettre à jour les prop qui existe dans le source et à blanc ou 0 sur dest
            AddLog("CorrigeDoc : DocSource.Lines.Count=" & w_LineSource.Count.ToString & ", DocDest.Lines.Count=" & w_LineDest.Count.ToString, 6)
            Dim sExclu As String() = {}
            Try
                ' The parameter column holds a semicolon-separated list of property names that are
                ' excluded for sales-tree parents and their ingredients.
                sExclu = GetSelect("Select ""U_CORRDOC_EXCL"" from ""@IXVINOR_SBOTPARAMS""").Split(";"c)
            Catch ex As Exception
                AddLog("Impossible de récupérer les champs à exclure du CorrigeDocFromSource ([@IXVINOR_SBOTPARAMS].U_CorrDoc_Excl). " & _
                    "Exclusion automatique de " & w_ExclDef & ". : " & ex.Message, 2)
                sExclu = w_ExclDef.Split(";"c)
            End Try
            ' Entries are trimmed and uppercased so they match the uppercased property names
            ' tested later.
            Dim w_ExcluMod As New ArrayList
            For Each tst As String In sExclu
                w_ExcluMod.Add(tst.Trim.ToUpper)
            Next
            ' The mode carries over between iterations. It is set on a sales-tree parent, kept
            ' unchanged on ingredient lines, and reset on any other line, so each ingredient
            ' inherits the mode of the parent before it.
            Dim w_restoreParentChildMode As Boolean = False
            For w_Line = 0 To w_NB - 1
                Dim w_cs As New clsChrono(True, True)
                Dim w_cd As New clsChrono(True, True)
                AddLog("CorrigeDoc : Ligne #" & w_Line.ToString & " : DocSource.SetCurrentLine", 6)
                w_LineSource.SetCurrentLine(w_Line)
                AddLog("CorrigeDoc : Ligne #" & w_Line.ToString & " : DocDest.SetCurrentLine", 6)
                ' The destination can be shorter than the source, so a line is selected only when
                ' one exists at this index.
                If w_LineDestNum < w_LineDest.Count Then w_LineDest.SetCurrentLine(w_LineDestNum)
                ' The destination index moves separately from the source. Destination lines whose
                ' ItemCode (case-insensitive) differs from the source line are deleted until they
                ' match. Delete shifts later lines up, so the index stays put and the line is
                ' reselected. When no destination line is left to match, a line is added for the
                ' source line.
                While w_LineDest.ItemCode.ToUpper <> w_LineSource.ItemCode.ToUpper AndAlso w_LineDestNum < w_LineDest.Count
                    AddLog("Suppr ligne " & w_LineDest.LineNum.ToString & " (VisOrder=" & w_LineDest.VisualOrder.ToString & _
                           ") ItemCodeSource=" & w_LineSource.ItemCode & ", ItemCodeDest=" & w_LineDest.ItemCode & ", Qte=" & w_LineDest.Quantity.ToString & _
                           ", TreeType=" & w_LineDest.TreeType.ToString, 6)
                    ' Ingredient lines cannot be deleted, so the index steps past them and the
                    ' next destination line is compared instead.
                    If w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iIngredient Then
                        'Afin d'eviter sapquadatec.utilexception object is not valid ou Object not found
                        AddLog("Impossible de supprimer une ligne avec un TreeType=iIngredient ; on saute la ligne (#" & _
                               w_LineDest.LineNum.ToString & ", ItemCode=" & w_LineDest.ItemCode & ")", 2)
                        w_LineDestNum += 1
                    Else
                        w_LineDest.Delete()
                    End If
                    If w_LineDestNum < w_LineDest.Count Then w_LineDest.SetCurrentLine(w_LineDestNum)
                    w_ModifOnce = True
                End While
                ' When every destination line has been used, a new line is added, and the property
                ' copy below fills it from the source.
                If w_LineDestNum >= w_LineDest.Count Then w_LineDest.Add()

                ' Restore mode is switched on for a sales-tree parent when the OADM row has
                ' TreePricOn = 'N' and the item's OITT entry has no HideComp = 'Y'. The item code
                ' goes through StrClean before being concatenated into the query.
                If w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree AndAlso GetSelect("Select 1 from oadm where ""TreePricOn""= 'N' and Not exists(Select 1 from OITT where ""HideComp""='Y' and ""Code""= '" & StrClean(w_LineDest.ItemCode, False) & "')") = "1" Then
                    'on ne veut pas ecraser/ recalculer les parents children 
                    w_restoreParentChildMode = True
                ElseIf w_LineDest.TreeType <> SAPquadaTec.BoItemTreeTypes.iIngredient Then
                    w_restoreParentChildMode = False
                End If
                Dim w_changeSalesTree As Double = 0
                Dim w_changeDiffSalesTree As Double = 0
                ' Properties are copied unless pDoNotUpdateSalesTree is True and the line is a
                ' sales-tree parent or ingredient. For example, with the flag True an ingredient
                ' line keeps its own values, while a regular item line is still copied.
                If Not pDoNotUpdateSalesTree OrElse Not (w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree OrElse w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iIngredient) Then


                    ' These checks turn a failed type lookup into a named exception instead of a
                    ' null reference further down.
                    If w_T Is Nothing Then Throw New Exception("w_T is nothing !")
                    If w_T.GetInterface("IDocument_Lines") Is Nothing Then Throw New Exception("w_T.GetInterface(""IDocument_Lines"") is nothing !")
                    If w_T.GetInterface("IDocument_Lines").GetProperties Is Nothing Then Throw New Exception("w_T.GetInterface(""IDocument_Lines"").GetProperties is nothing !")
                    For Each w_Explo In w_T.GetInterface("IDocument_Lines").GetProperties
                        Dim w_nameProp As String = w_Explo.Name
                        ' Properties starting with Base are never copied, so the link to the base
                        ' document stays as the DI API set it.
                        If w_nameProp.StartsWith("Base") Then
                            'Rien à faire pour les proriétés de lignes de la table de base
                        Else
                            '20141008 : Vérifier qu'il n'y a pas des champs à ne jamais inclure dans cette fonction => Dans EXCLU
                            Dim w_includeThisProp As Boolean = True
                            If w_ExclDef.ToUpper.Contains(w_nameProp.ToUpper) Then w_includeThisProp = False
                            ' With PRICE in the parameter list, a sales-tree parent in restore
                            ' mode keeps its destination Price, and an ingredient whose parent is
                            ' not in restore mode keeps its destination Price too.
                            If w_includeThisProp AndAlso w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iSalesTree Then
                                If w_restoreParentChildMode AndAlso w_ExcluMod.Contains(w_nameProp.ToUpper) Then
                                    w_includeThisProp = False
                                End If
                            End If
                            If w_includeThisProp AndAlso w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iIngredient Then
                                If Not w_restoreParentChildMode AndAlso w_ExcluMod.Contains(w_nameProp.ToUpper) Then
                                    w_includeThisProp = False
                                End If
                            End If
                            If w_includeThisProp AndAlso w_Explo.CanRead AndAlso w_Explo.CanWrite Then
                                ' SAPquadaTec object properties such as sub-collections are
                                ' skipped. Only SAPquadaTec types starting with Bo or ending in
                                ' Enum, and non-SAPquadaTec types, are copied.
                                If w_Explo.PropertyType.ToString.StartsWith("SAPquadaTec") Then
                                    'SAPquadaTec.BoReferenceDocumentTypeEnum
                                    If w_Explo.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") OrElse w_Explo.PropertyType.ToString.EndsWith("Enum") Then
                                        'ok
                                    Else
                                        Continue For
                                    End If
                                End If
                                Try
                                    Dim w_cgetSource As New clsChrono(True, True)
                                    Dim w_pconteneur As Object
                                    w_pconteneur = w_T.GetInterface("IDocument_Lines").GetProperty(w_Explo.Name)
                                    ' Both values are read through the same PropertyInfo and
                                    ' compared as strings. A read failure on either side is logged
                                    ' and skips only this property.
                                    Dim w_Source As Object = w_pconteneur.GetValue(w_LineSource, Nothing)
                                    w_changeDiffSalesTree = w_changeDiffSalesTree + w_cgetSource.ValueSeconds
                                    Dim w_ValeurSource As String = w_Source
                                    Try
                                        w_cgetSource.ToString()
                                        Dim w_ValeurDest As String = w_pconteneur.GetValue(w_LineDest, Nothing)
                                        w_changeDiffSalesTree = w_changeDiffSalesTree + w_cgetSource.ValueSeconds
                                        ' Once True, w_ModifOnce stays True. It is set from this
                                        ' string comparison alone, whether or not the value is
                                        ' written below.
                                        w_ModifOnce = If(Not w_ModifOnce AndAlso w_ValeurDest = w_ValeurSource, False, True)

                                        Try
                                            ' Only non-empty, nonzero source values are written,
                                            ' so a blank or 0 in the source never clears the
                                            ' destination. A rejected setter is logged and the
                                            ' loop moves on to the next property.
                                            If w_Source IsNot Nothing AndAlso w_Source.ToString <> "" AndAlso w_Source.ToString <> "0" Then
                                                w_pconteneur.SetValue(w_LineDest, w_Source, Nothing)
                                                w_changeSalesTree = w_changeSalesTree + w_cgetSource.ValueSeconds
                                            End If
                                        Catch ex As Exception
                                            AddLog("CorrigeDocFromSource : Impossible d'affecter la valeur " & w_Source.ToString & " à la propriété " & w_nameProp & " : " & ex.Message, 5)
                                        End Try
                                    Catch ex As Exception
                                        AddLog("CorrigeDocFromSource : Impossible de lire le champ Document_Lines." & w_nameProp & " du document destination : " & ex.Message, 5)
                                    End Try
                                Catch ex As Exception
                                    AddLog("CorrigeDocFromSource : Impossible de lire le champ Document_Lines." & w_nameProp & " du document source : " & ex.Message, 5)
                                End Try
                            End If
                        End If
                    Next
                End If
                '================================================
                Dim w_FieldsSource As SAPquadaTec.Fields = w_LineSource.UserFields.Fields
                Dim w_FieldsDest As SAPquadaTec.Fields = w_LineDest.UserFields.Fields
                ' User fields are copied by position, including empty values and whatever
                ' pDoNotUpdateSalesTree says. This relies on both Fields collections having the
                ' same layout.
                For w_field As Integer = 0 To w_FieldsSource.Count - 1
                    w_FieldsDest.Item(w_field).Value = w_FieldsSource.Item(w_field).Value
                Next
                ' The destination index advances once per source line, and any ingredient lines
                ' stepped over earlier stay behind it.
                w_LineDestNum += 1
                If w_LineDestNum < w_LineDest.Count Then w_LineDest.SetCurrentLine(w_LineDestNum)
            Next
            ' Destination lines left after the last source line are deleted, except ingredient
            ' lines, which are stepped over and kept.
            While w_LineDestNum < w_LineDest.Count 'au cas ou qu'on l'a allongé à la main
                AddLog("CorrigeDoc : Suppr ligne en trop #" & w_LineDestNum.ToString, 6)
                w_LineDest.SetCurrentLine(w_LineDestNum)
                If w_LineDest.TreeType = SAPquadaTec.BoItemTreeTypes.iIngredient Then
                    AddLog("CorrigeDoc : Suppr ligne en trop #" & w_LineDestNum.ToString & ", ItemCode=" & w_LineDest.ItemCode & " : Impossible ; composant de nomenclature", 2)
                    w_LineDestNum += 1  'on ne supprime pas la ligne
                Else
                    AddLog("CorrigeDoc : Suppr ligne en trop #" & w_LineDestNum.ToString & ", ItemCode=" & w_LineDest.ItemCode, 6)
                    w_LineDest.Delete()
                    w_ModifOnce = True
                End If
            End While

            '******************************************************************************
            '** Spécial Line
            '******************************************************************************
            w_SpecLineDest = pDocDest.SpecialLines
            w_SpecLineSource = pDocSource.SpecialLines

            ' Special lines are paired by index up to the shorter collection, and only
            ' AfterLineNumber is synchronised.
            Dim w_maxSpec As Integer = Min(w_SpecLineDest.Count, w_SpecLineSource.Count)
            ' Because the bound is the smaller count, extra special lines on either side are left
            ' untouched.
            For w_specLignes As Integer = 0 To w_maxSpec - 1
                w_SpecLineDest.SetCurrentLine(w_specLignes)
                If w_specLignes < w_SpecLineSource.Count Then w_SpecLineSource.SetCurrentLine(w_specLignes)
                If w_SpecLineDest.AfterLineNumber <> w_SpecLineSource.AfterLineNumber Then
                    w_SpecLineDest.AfterLineNumber = w_SpecLineSource.AfterLineNumber
                    w_ModifOnce = True
                End If
            Next
            Return w_ModifOnce
        End Function

        '******************************************************************************
        '** Vide le document (pour les document toujours avec ligne vide)
        '** Supprime toutes les lignes du document
        '******************************************************************************
        Public Shared Sub ClearLines(ByRef pDoc As SAPquadaTec.Documents)
            While pDoc.Lines.Count > 1
                pDoc.Lines.SetCurrentLine(0)
                pDoc.Lines.Delete()
            End While
            If pDoc.Lines.Count > 0 Then
                pDoc.Lines.SetCurrentLine(0)
                pDoc.Lines.Delete()
            End If
        End Sub

        '******************************************************************************
        '** Supprime les x premières lignes d'un document de facture ou de commande
        '** en début de table d'écriture (comportement spécifique ; cas DashBoard IXVINOR)
        '******************************************************************************
        Public Shared Sub RemoveFisrtLines(ByRef pDoc As SAPquadaTec.Documents, ByVal pCount As Integer)
            ' The target count is computed once before deleting. For example, 5 lines with pCount
            ' 2 gives 3, and two deletions at index 0 remove the first two lines. A pCount of 0 or
            ' less deletes nothing.
            Dim w_finalCount As Integer = pDoc.Lines.Count - pCount
            While pDoc.Lines.Count > w_finalCount
                pDoc.Lines.SetCurrentLine(0)
                pDoc.Lines.Delete()
            End While
        End Sub
#End Region

        End Class
    End Class
End Class
