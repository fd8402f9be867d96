' Converts a SAPbouiCOM grid into a .NET DataTable, strips layout attributes from SRF form XML,
' hands an install check to a metadata manager, and copies one SAPquadaTec object into another
' through reflection. Both the copy and the XML cleanup read the interface named "I" plus the type
' name. Both treat any property whose type is a SAPquadaTec type, not a Bo type and not an enum,
' as a sub-object and recurse into it with the same exclusion list. Both report failure through
' the shared LastErrorNum, LastErrorString and LastErrorSource fields instead of throwing.
' XMLRemoveReadOnly checks LastErrorNum after each recursive call to decide whether to stop.
Imports SAPquadaTec
Imports System.Web
Imports System.IO
Imports System.Xml
Imports ObsaTix

Partial Public Class SBOTools

    ''' <summary>
    ''' Builds a new DataTable with one column per grid column, typed from the grid column type,
    ''' then copies every cell row by row. The grid itself is only read.
    ''' </summary>
    Public Shared Function GridToDataTable(ByRef pGrid As SAPbouiCOM.Grid) As System.Data.DataTable

        Dim oTDatasource As SAPbouiCOM.DataTable
        Dim oColDst As System.Data.DataColumn
        Dim oTDst As New System.Data.DataTable
        Dim oLigneDst As System.Data.DataRow
        Dim idxNoLig As Integer
        Dim idxNoCol As Integer

        Dim nbCol As Integer
        Dim nbLigne As Integer

        oTDatasource = pGrid.DataTable
        ' nbCol and nbLigne hold the last index, not the count. A grid with no rows gives nbLigne
        ' = -1, so the row loop is skipped and the result has columns but no rows.
        nbCol = oTDatasource.Columns.Count - 1
        nbLigne = oTDatasource.Rows.Count - 1
        For idxNoCol = 0 To nbCol
            oColDst = New System.Data.DataColumn(oTDatasource.Columns.Item(idxNoCol).Name)
            ' Grid types not listed below keep the DataColumn default type, String. Columns.Add
            ' throws if two grid columns share a name.
            Select Case oTDatasource.Columns.Item(idxNoCol).Type
                Case SAPbouiCOM.BoFieldsType.ft_AlphaNumeric, SAPbouiCOM.BoFieldsType.ft_Text
                    oColDst.DataType = GetType(String)

                Case SAPbouiCOM.BoFieldsType.ft_Float, SAPbouiCOM.BoFieldsType.ft_Quantity, SAPbouiCOM.BoFieldsType.ft_Price, SAPbouiCOM.BoFieldsType.ft_Rate, SAPbouiCOM.BoFieldsType.ft_Measure, SAPbouiCOM.BoFieldsType.ft_Sum, SAPbouiCOM.BoFieldsType.ft_Percent
                    oColDst.DataType = GetType(Double)

                Case SAPbouiCOM.BoFieldsType.ft_Integer, SAPbouiCOM.BoFieldsType.ft_ShortNumber
                    oColDst.DataType = GetType(Integer)

                Case SAPbouiCOM.BoFieldsType.ft_Date
                    oColDst.DataType = GetType(DateTime)

            End Select
            oTDst.Columns.Add(oColDst)
        Next idxNoCol
        For idxNoLig = 0 To nbLigne
            oLigneDst = oTDst.NewRow
            For idxNoCol = 0 To nbCol
                ' GetValue takes the column index first and then the row index. The value is
                ' stored by column name, which matches the column created in the loop above.
                oLigneDst.Item(oTDatasource.Columns.Item(idxNoCol).Name) = oTDatasource.GetValue(idxNoCol, idxNoLig)
            Next idxNoCol

            oTDst.Rows.Add(oLigneDst)
        Next idxNoLig


        Return oTDst
    End Function
    ' Nettoie un srf avant de les utiliser sour une autre resolution
    Public Shared Function CleanSRF(pXmlSRF As XmlDocument) As XmlDocument
        CleanSRF = pXmlSRF
        Dim MyAttrOffset As XmlAttributeCollection
        ' Only the first form under /Application/forms/action is touched. If that path is absent,
        ' SelectSingleNode returns Nothing and reading Attributes throws.
        MyAttrOffset = CleanSRF.SelectSingleNode("/Application/forms/action/form").Attributes
        ' On supprime le background color
        MyAttrOffset.RemoveNamedItem("color")
        ' On supprime les width et height forcés 
        If MyAttrOffset("client_height") IsNot Nothing AndAlso MyAttrOffset("client_height").Value <> "" AndAlso MyAttrOffset("client_width") IsNot Nothing AndAlso MyAttrOffset("client_width").Value <> "" Then
            MyAttrOffset.RemoveNamedItem("height")
            MyAttrOffset.RemoveNamedItem("width")
        End If
        MyAttrOffset = Nothing
    End Function
    ''' <summary>
    ''' Load throws on a missing file or malformed XML before any cleaning happens.
    ''' </summary>
    Public Shared Function LoadAndCleanSRF(pfileName As String) As XmlDocument
        LoadAndCleanSRF = New XmlDocument
        LoadAndCleanSRF.Load(pfileName)
        LoadAndCleanSRF = CleanSRF(LoadAndCleanSRF)
    End Function
    ''' <summary>
    ''' la fonction vérifie si une mise à jour est necessaire
    ''' Et la lance si besoin
    ''' la mise à jour s'arrete avec l'affichage d'un message si pAskUserConfirmation = true
    ''' </summary>
    ''' <param name="pFichierO1UMD"></param>
    ''' <param name="pAskUserConfirmation"></param>
    ''' <returns>True si mise à jour, False sinon</returns>
    Public Shared Function CheckInstall(pFichierO1UMD As String, Optional pAskUserConfirmation As Boolean = True, Optional pWaitForB1Notif As Boolean = True, Optional pUseB1ProgressBar As Boolean = True, Optional pUseB1StatusBar As Boolean = True, Optional pWinFormProgressBar As System.Windows.Forms.ProgressBar = Nothing, Optional pWinFormLabel As System.Windows.Forms.Label = Nothing) As Boolean
        ' A new manager is created on every call and all options are passed through unchanged.
        Dim LocalManager As DI.UserMetaDataDefinitionsManager
        LocalManager = New DI.UserMetaDataDefinitionsManager
        Return LocalManager.DoCheckInstall(pFichierO1UMD, pAskUserConfirmation, pWaitForB1Notif, pUseB1ProgressBar, pUseB1StatusBar, pWinFormProgressBar, pWinFormLabel)
    End Function
    ''' <summary>
    ''' Removes from the XML every element that names a read-only or excluded property of the given
    ''' interop type, recursing into sub-object types under the same root.
    ''' </summary>
    Public Shared Sub XMLRemoveReadOnly(ByRef pXMLDoc As XmlDocument, pTypeObjSBO As String, Optional pRacineXML As String = "/BOM/BO", Optional ByRef exclusions As ArrayList = Nothing)
        Dim EmplacementXML As String
        Dim pinfoProperty As Reflection.PropertyInfo
        Dim objSboType As Type
        Try
            ' For example, type "Items_Prices" with the default root gives
            ' "/BOM/BO/Items_Prices/row".
            EmplacementXML = pRacineXML + "/" + pTypeObjSBO + "/row"
            ' The lookup is case-insensitive and does not throw. An unknown type yields Nothing,
            ' so the next line throws and the outer catch sets LastErrorNum to -1.
            objSboType = Type.GetType("SAPquadaTec." + pTypeObjSBO + ",Interop.SAPquadaTec", False, True)
            For Each pinfoProperty In objSboType.GetInterface("I" + pTypeObjSBO).GetProperties()
                ' ON suprime les readonly
                If pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") AndAlso Not pinfoProperty.PropertyType.ToString.EndsWith("Enum") Then
                    XMLRemoveReadOnly(pXMLDoc, pinfoProperty.PropertyType.ToString.Substring("SAPquadaTec.".Length), pRacineXML, exclusions)
                    ' The recursive call sets LastErrorNum to 0 on success and -1 on failure, so
                    ' this stops the walk as soon as any nested type fails.
                    If LastErrorNum <> 0 Then Exit Sub
                ElseIf Not pinfoProperty.CanWrite OrElse (exclusions IsNot Nothing AndAlso exclusions.Contains(pinfoProperty.Name)) Then
                    Try
                        ' L'élément est cherché dans chaque ligne de la section, sous la ligne elle-même
                        For Each oRow As XmlNode In pXMLDoc.SelectNodes(EmplacementXML)
                            ' Only direct children of each row are searched. Errors while removing
                            ' are ignored so the remaining properties are still handled.
                            If oRow.SelectSingleNode(pinfoProperty.Name) IsNot Nothing Then oRow.RemoveChild(oRow.SelectSingleNode(pinfoProperty.Name))
                        Next
                    Catch ex As Exception
                    End Try
                End If

            Next
            ' Reached only when every property, nested types included, was processed without an
            ' exception escaping.
            LastErrorNum = 0
        Catch ex As Exception
            LastErrorNum = -1
            LastErrorString = "Une exception s'est produite lors du nettoyage du XML pour l'objet " + pTypeObjSBO + " cherché à la racine " + pRacineXML + " : " + ex.Message
            LastErrorSource = ex.StackTrace
        End Try
    End Sub
    ''' <summary>
    ''' Copies values from pObjectSource onto pObjectDest by reflection over the interop interface.
    ''' Plain objects are copied property by property. Collections, detected by a Count property,
    ''' are copied line by line. Values can be translated through pConcordanceSrc and
    ''' pConcordanceDst. Errors go to LastError* and the optional log; a nested call's failure is
    ''' recorded but does not stop its caller.
    ''' </summary>
    Public Shared Sub UpdateSboObjectFromAnother(ByRef pObjectSource As Object, ByRef pObjectDest As Object, pTypeObjSBO As String, Optional exclusions As ArrayList = Nothing, Optional ByRef ofileLog As StreamWriter = Nothing, Optional ModifOnlyOne As Boolean = False, Optional ByVal pConcordanceSrc As Hashtable = Nothing, Optional ByVal pConcordanceDst As Hashtable = Nothing)
        Dim objIndexDst As Object
        Dim objLineDst As Object
        Dim ValueIndex As Integer
        Dim LibValue As String
        Dim clePart As String
        Dim trouve As Boolean
        Dim objSboType As Type
        Dim objSBOInterface As Type
            Dim ObjEmpty As Object
            Dim pinfoProperty As Reflection.PropertyInfo
            Dim MemberPropertyEnu1 As Hashtable
            Dim MemberPropertyEnu2 As Hashtable
            Dim i, j As Integer
            Dim objSubObjectSource As Object
            Dim objSubObjectDest As Object
            Dim objField1 As SAPquadaTec.Field
            Dim objField2 As SAPquadaTec.Field


        Try
            ObjEmpty = New Object
            trouve = False
            clePart = ""
            LibValue = ""
            ' Empty defaults let the lookups and recursive calls below run without null checks.
            ' The parameters are ByVal, so the caller's variables stay Nothing.
            If exclusions Is Nothing Then exclusions = New ArrayList
            If pConcordanceSrc Is Nothing Then pConcordanceSrc = New Hashtable
            If pConcordanceDst Is Nothing Then pConcordanceDst = New Hashtable

            ' Same case-insensitive, non-throwing lookup as in XMLRemoveReadOnly. An unknown type
            ' name ends in the outer catch.
            objSboType = Type.GetType("SAPquadaTec." + pTypeObjSBO + ",Interop.SAPquadaTec", False, True)
            objSBOInterface = objSboType.GetInterface("I" + pTypeObjSBO)
            If ofileLog IsNot Nothing Then ofileLog.WriteLine("Début de la copie de l'objet de type " + pTypeObjSBO)
            ' Without a Count property the object is treated as a single record. With one, the
            ' Else branch walks its lines.
            If objSBOInterface.GetProperty("Count") Is Nothing Then

                For Each pinfoProperty In objSBOInterface.GetProperties
                    'Traitement des UDF
                    If pinfoProperty.Name = "Properties" AndAlso Not exclusions.Contains(pinfoProperty.Name) Then
                        ' C'est un UDF 
                        For j = 1 To 64
                            ObjEmpty = New Object(0) {}
                            ObjEmpty(0) = j

                            pinfoProperty.SetValue(pObjectDest, pinfoProperty.GetValue(pObjectSource, ObjEmpty), ObjEmpty)
                            If ofileLog IsNot Nothing Then
                                ofileLog.WriteLine("Copie de " & pinfoProperty.Name & "(" & j.ToString & ")")
                            End If
                        Next
                    ElseIf pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") AndAlso Not pinfoProperty.PropertyType.ToString.EndsWith("Enum") Then
                        ' "Browser" is never followed. Any error while reading or copying a
                        ' sub-object is only logged, and the loop moves on.
                        If pinfoProperty.Name <> "Browser" AndAlso Not (exclusions.Contains(pinfoProperty.Name)) Then
                            ' C'est un sous objet 
                            If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet " + pinfoProperty.Name + " de l'objet " + pTypeObjSBO)
                            Try
                                objSubObjectSource = pinfoProperty.GetValue(pObjectSource, Nothing)
                                objSubObjectDest = pinfoProperty.GetValue(pObjectDest, Nothing)
                                ' The recursive call has its own outer catch, so a failure inside
                                ' it updates LastError* but does not stop the copy of this object.
                                UpdateSboObjectFromAnother(objSubObjectSource, objSubObjectDest, pinfoProperty.PropertyType.ToString.Substring("SAPquadaTec.".Length), exclusions, ofileLog, False, pConcordanceSrc, pConcordanceDst)
                            Catch ex As Exception
                                If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet " + pinfoProperty.Name + " de l'objet " + pTypeObjSBO + " : L'objet est inaccessible.")
                            End Try

                        End If
                        ' Récupération des propriétés actives en écriture 
                    ElseIf pinfoProperty.CanWrite AndAlso Not exclusions.Contains(pinfoProperty.Name) Then
                        Try
                            If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du membre " + pinfoProperty.Name + " de l'objet " + pTypeObjSBO)
                            ' A translation is used only when both maps hold an entry for this
                            ' property name. Otherwise the value is copied as is, and only when it
                            ' differs, so unchanged destination fields are not written.
                            If pConcordanceSrc(pinfoProperty.Name) Is Nothing OrElse pConcordanceDst(pinfoProperty.Name) Is Nothing Then
                                If pinfoProperty.GetValue(pObjectDest, Nothing) <> pinfoProperty.GetValue(pObjectSource, Nothing) Then
                                    ' C'est une simple propriete de l'objet
                                    'Récupération de la propriété 'pinfoProperty.Name' en source et affectation à la destination
                                    pinfoProperty.SetValue(pObjectDest, pinfoProperty.GetValue(pObjectSource, Nothing), Nothing)
                                End If
                            Else
                                ' On tente alors une conversion si la propriété est une liste (nom de la propriété de 1er niveau)
                                'Création d'une hashtable de concordance source
                                'Création d'une hashtable de concordance destination
                                'L'idée est d'avoir en clé valeur une clé permettant de retrouver la valeur de concordance
                                MemberPropertyEnu1 = pConcordanceSrc(pinfoProperty.Name)
                                MemberPropertyEnu2 = pConcordanceDst(pinfoProperty.Name)
                                ' Example: source value "3", pConcordanceSrc(name) = {"3" → "A"},
                                ' pConcordanceDst(name) = {"A" → "7"} gives destination value "7",
                                ' parsed to 7 when the property is Int32.
                                If pinfoProperty.GetValue(pObjectSource, Nothing).ToString <> "" Then
                                    clePart = pinfoProperty.GetValue(pObjectSource, Nothing).ToString
                                    LibValue = MemberPropertyEnu1(clePart)
                                    ' A source value missing from the first map, or a label
                                    ' missing from the second, leaves objIndexDst Nothing.
                                    objIndexDst = If(LibValue Is Nothing, Nothing, MemberPropertyEnu2(LibValue.ToString))
                                    If objIndexDst Is Nothing Then
                                        ' The "Index" message is the signal caught below. Every
                                        ' other exception in this block is swallowed.
                                        Throw New Exception("Index")
                                    End If
                                    If pinfoProperty.GetValue(pObjectDest, Nothing) <> objIndexDst Then
                                        ' Map values are taken as strings, so Int32 properties
                                        ' need an explicit parse before SetValue.
                                        Select Case pinfoProperty.PropertyType.Name.ToUpper
                                            Case "INT32"
                                                pinfoProperty.SetValue(pObjectDest, Int32.Parse(objIndexDst), Nothing)
                                            Case Else
                                                pinfoProperty.SetValue(pObjectDest, objIndexDst, Nothing)
                                        End Select

                                    End If
                                Else
                                    ' An empty source value leaves Int32 properties unchanged and
                                    ' clears every other type to an empty string.
                                    Select Case pinfoProperty.PropertyType.Name.ToUpper
                                        Case "INT32"
                                        Case Else
                                            pinfoProperty.SetValue(pObjectDest, "", Nothing)
                                    End Select

                                End If
                            End If
                        Catch ex As Exception
                            ' The rethrow leaves the property loop and lands in the outer catch,
                            ' so the remaining properties of this object are not copied and
                            ' LastErrorNum becomes -1.
                            If ex.Message = "Index" Then
                                Throw New Exception("La valeur n'existe pas (" + pinfoProperty.Name + ") (IdxSrc=" + clePart + ", LibSrc=" + LibValue + ") " + ex.StackTrace)
                            End If
                        End Try
                    End If
                Next
            Else
                ' On parcours le nombre de sous élements
                For i = 1 To objSBOInterface.GetProperty("Count").GetValue(pObjectSource, Nothing)
                    ' si le sous objet n'est pas un UDF objet mais un objet réel                    
                    If Not pTypeObjSBO.EndsWith("Fields") Then

                        ' With ModifOnlyOne, the copy stops at the start of the next line once any
                        ' line was added or had a value written. The "Fin" log line is then not
                        ' written.
                        If ModifOnlyOne And trouve Then Exit Sub
                        If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet indéxé " + pTypeObjSBO + " (" + i.ToString + ")")
                        ObjEmpty = New Object
                        ObjEmpty = New Object(0) {}
                        ' Count is 1-based here, but SetCurrentLine takes a 0-based index, hence i
                        ' - 1.
                        ObjEmpty(0) = i - 1
                        objSBOInterface.GetMethod("SetCurrentLine").Invoke(pObjectSource, ObjEmpty)
                        ' Price lines are matched by translated PriceList rather than by position,
                        ' so source and destination may hold their lists in different orders.
                        If pTypeObjSBO.EndsWith("Items_Prices") AndAlso pConcordanceSrc("PriceList") IsNot Nothing AndAlso pConcordanceDst("PriceList") IsNot Nothing Then
                            MemberPropertyEnu1 = pConcordanceSrc("PriceList")
                            MemberPropertyEnu2 = pConcordanceDst("PriceList")

                            ' A PriceList with no entry in the source map makes LibValue Nothing.
                            ' LibValue.ToString then throws and ends the copy through the outer
                            ' catch.
                            LibValue = MemberPropertyEnu1(objSBOInterface.GetProperty("PriceList").GetValue(pObjectSource, Nothing).ToString)
                            ValueIndex = MemberPropertyEnu2(LibValue.ToString)
                            objLineDst = New Object
                            objLineDst = New Object(0) {}
                            ' Each destination line is made current in turn. If the last one still
                            ' does not match, GoTo skips this source line entirely and no price
                            ' line is added.
                            For j = 1 To objSBOInterface.GetProperty("Count").GetValue(pObjectDest, Nothing)
                                objLineDst(0) = j - 1
                                objSBOInterface.GetMethod("SetCurrentLine").Invoke(pObjectDest, objLineDst)
                                If ValueIndex = objSBOInterface.GetProperty("PriceList").GetValue(pObjectDest, Nothing) Then
                                    Exit For
                                ElseIf j = objSBOInterface.GetProperty("Count").GetValue(pObjectDest, Nothing) Then
                                    GoTo AddNew2
                                End If
                            Next
                        ElseIf objSBOInterface.GetProperty("Count").GetValue(pObjectDest, Nothing) >= i Then
                            objSBOInterface.GetMethod("SetCurrentLine").Invoke(pObjectDest, ObjEmpty)
                        Else
                            ' Adding a line counts as a change for ModifOnlyOne.
                            objSBOInterface.GetMethod("Add").Invoke(pObjectDest, Nothing)
                            trouve = True
                        End If
                        ' Same per-property rules as the single-record branch, except that
                        ' "Browser" and "Properties" get no special handling here.
                        For Each pinfoProperty In objSBOInterface.GetProperties()
                            If pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not pinfoProperty.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") AndAlso Not pinfoProperty.PropertyType.ToString.EndsWith("Enum") Then
                                ' C'est un sous objet 
                                If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet indéxé " + pTypeObjSBO + " (" + i.ToString + ") : Copie du Sous Objet " + pinfoProperty.Name)
                                If Not (exclusions.Contains(pinfoProperty.Name)) Then
                                    Try
                                        objSubObjectSource = pinfoProperty.GetValue(pObjectSource, Nothing)
                                        objSubObjectDest = pinfoProperty.GetValue(pObjectDest, Nothing)
                                        UpdateSboObjectFromAnother(objSubObjectSource, objSubObjectDest, pinfoProperty.PropertyType.ToString.Substring("SAPquadaTec.".Length), exclusions, ofileLog, False, pConcordanceSrc, pConcordanceDst)
                                    Catch ex As Exception
                                        If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet indéxé " + pTypeObjSBO + " (" + i.ToString + ") : Copie du Sous Objet " + pinfoProperty.Name + "  : L'objet est inaccessible.")
                                    End Try
                                End If
                            ElseIf pinfoProperty.CanWrite AndAlso Not exclusions.Contains(pinfoProperty.Name) Then
                                Try
                                    If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du SousObjet indéxé " + pTypeObjSBO + " (" + i.ToString + ") : membre " + pinfoProperty.Name)
                                    If pConcordanceSrc(pinfoProperty.Name) Is Nothing OrElse pConcordanceDst(pinfoProperty.Name) Is Nothing Then

                                        ' Any value actually written marks the line as changed for
                                        ' the ModifOnlyOne check.
                                        If pinfoProperty.GetValue(pObjectDest, Nothing) <> pinfoProperty.GetValue(pObjectSource, Nothing) Then
                                            pinfoProperty.SetValue(pObjectDest, pinfoProperty.GetValue(pObjectSource, Nothing), Nothing)
                                            trouve = True
                                        End If
                                    Else
                                        ' On tente alors une conversion si la propriété est une liste
                                        MemberPropertyEnu1 = pConcordanceSrc(pinfoProperty.Name)
                                        MemberPropertyEnu2 = pConcordanceDst(pinfoProperty.Name)

                                        ' Same translation as in the single-record branch. A
                                        ' missing mapping raises "Index", which is turned into a
                                        ' named error below.
                                        If pinfoProperty.GetValue(pObjectSource, Nothing).ToString <> "" Then
                                            LibValue = MemberPropertyEnu1(pinfoProperty.GetValue(pObjectSource, Nothing).ToString)
                                            objIndexDst = If(LibValue Is Nothing, Nothing, MemberPropertyEnu2(LibValue.ToString))
                                            If objIndexDst Is Nothing Then
                                                Throw New Exception("Index")
                                            End If
                                            If pinfoProperty.GetValue(pObjectDest, Nothing) <> objIndexDst Then
                                                Select Case pinfoProperty.PropertyType.Name.ToUpper
                                                    Case "INT32"
                                                        pinfoProperty.SetValue(pObjectDest, Int32.Parse(objIndexDst), Nothing)
                                                    Case Else
                                                        pinfoProperty.SetValue(pObjectDest, objIndexDst, Nothing)
                                                End Select
                                                trouve = True
                                            End If
                                        Else
                                            Select Case pinfoProperty.PropertyType.Name.ToUpper
                                                Case "INT32"
                                                Case Else
                                                    pinfoProperty.SetValue(pObjectDest, "", Nothing)

                                            End Select
                                            ' An empty source value counts as a change even when
                                            ' an Int32 property was left as it was.
                                            trouve = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any other exception on this property is ignored, and the
                                    ' next property is tried.
                                    If ex.Message = "Index" Then
                                        ' Libre aux programmes appelant de intercepter cette erreur
                                        Throw New Exception("La valeur n'existe pas (" + pinfoProperty.Name + ")")
                                    End If
                                End Try
                            End If
                        Next

                    Else
                        ' Objet UDF
                        ObjEmpty = New Object
                        ObjEmpty = New Object(0) {}
                        ObjEmpty(0) = i - 1
                        objField1 = Nothing
                        objField2 = Nothing

                        ' Fields are read from the source by position, then looked up in the
                        ' destination by that field's name, so field order may differ between the
                        ' two objects.
                        objField1 = objSBOInterface.GetMethod("Item").Invoke(pObjectSource, ObjEmpty)
                        ObjEmpty = New Object
                        ObjEmpty = New Object(0) {}
                        ObjEmpty(0) = objField1.Name
                        If ofileLog IsNot Nothing Then ofileLog.WriteLine("Copie du UserFields " + objField1.Name)
                        Try
                            ' A name missing in the destination, or a failed write, is ignored.
                            ' Excluded names are never written.
                            objField2 = objSBOInterface.GetMethod("Item").Invoke(pObjectDest, ObjEmpty)
                            If objField2.Value <> objField1.Value AndAlso Not exclusions.Contains(objField1.Name) Then
                                objField2.Value = objField1.Value
                            End If
                        Catch ex As Exception
                        End Try
                        ' Each Field obtained through Invoke is a COM object and is released here,
                        ' once per line, so references do not build up across the loop.
                        If objField1 IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(objField1) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objField1)
                        If objField2 IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(objField2) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objField2)
                    End If
' Target of the price-line GoTo. Jumping here skips the property copy and continues with the next
' source line.
AddNew2:
                Next
            End If
            If ofileLog IsNot Nothing Then ofileLog.WriteLine("Fin de la copie de l'objet de type " + pTypeObjSBO)
        Catch ex As Exception
            ' Collects every failure that escapes the branches above, including the rethrown
            ' "Index" errors, into the shared LastError* fields. On success these fields are not
            ' touched.
            LastErrorNum = -1
            LastErrorString = "Une exception s'est produite lors de la copie de l'objet " + pTypeObjSBO + " : " + ex.Message
            LastErrorSource = ex.StackTrace
            If ofileLog IsNot Nothing Then
                ofileLog.WriteLine("Une exception s'est produite lors de la copie de l'objet " + pTypeObjSBO + " : " + ex.Message + ex.StackTrace)
            End If
        End Try
    End Sub
End Class
