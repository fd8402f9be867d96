Imports System.Math
Imports System.Text
Imports System.Web

Imports ObsaTix
Imports ObsaTix.Objets

Imports SAPquadaTec
Imports SAP = SAPquadaTec

Partial Public Class SBOTools

    Partial Public Class UI
        Partial Public Class DataTable

            Public Sub CopyFrom(ByVal pSrc As SAPbouiCOM.DataTable)
                Dim sb As New System.Text.StringBuilder
                sb.Append("<?xml version=""1.0"" encoding=""UTF-16"" ?>")
                ' The target's own UniqueID goes into the XML so LoadSerializedXML accepts it
                ' for this table, not the source's.
                sb.Append("<DataTable Uid=""" & datatable.UniqueID & """>")
                Dim pSrcDoc As New System.Xml.XmlDocument
                ' dxs_All serializes both the columns and the rows, and both are read back
                ' below.
                pSrcDoc.InnerXml = ObsaTix.Objets.StrCleanInnerXML(pSrc.SerializeAsXML(SAPbouiCOM.BoDataTableXmlSelect.dxs_All), False)
                ' With no forced formats, the source column definitions are copied unchanged.
                If SpecificColFormat.Count = 0 Then
                    sb.Append("<Columns>")
                    sb.Append(pSrcDoc.SelectSingleNode("//DataTable/Columns").InnerXml)
                    sb.Append("</Columns>")
                    sb.Append("<Rows>")
                Else
                    sb.Append("<Columns>")
                    For i As Integer = 0 To pSrc.Columns.Count - 1
                        Dim col As SAPbouiCOM.DataColumn = pSrc.Columns.Item(i)
                        If Not SpecificColFormat.ContainsKey(col.Name) Then
                            ' Columns not listed in SpecificColFormat keep the source type.
                            ' MaxLength always comes from the source.
                            sb.Append("<Column Uid=""" & StrCleanXML(col.Name) & """ Type=""" & CInt(col.Type).ToString & """ MaxLength=""" & CInt(col.MaxLength).ToString & """/>")
                        Else
                            sb.Append("<Column Uid=""" & StrCleanXML(col.Name) & """ Type=""" & CInt(SpecificColFormat.Item(col.Name)).ToString & """ MaxLength=""" & CInt(col.MaxLength).ToString & """/>")
                        End If
                        col = Nothing
                    Next i
                    sb.Append("</Columns>")
                    sb.Append("<Rows>")
                End If
                ' Rows are copied as serialized, whatever column types were forced above. Each
                ' cell value must therefore still be valid under its new type.
                sb.Append(pSrcDoc.SelectSingleNode("//DataTable/Rows").InnerXml)
                sb.Append("</Rows></DataTable>")
                ' Every &apos; is turned back into an apostrophe before loading. Attributes
                ' are written with double quotes, so a bare apostrophe is valid there.
                datatable.LoadSerializedXML(SAPbouiCOM.BoDataTableXmlSelect.dxs_All, sb.ToString.Replace("&apos;", "'"))
            End Sub

        End Class

        Public Class UserQueries
            ''' <summary>
            ''' Vérifie si une définition de recherche formatée existe pour la requête spécifiée et crée l'association à l'écran/ champ si fourni
            ''' </summary>
            ''' <param name="QueryName">Nom de la requête</param>
            ''' <param name="Query">Contenu de la requête</param>
            ''' <param name="Form">Form ID ou table utilisateur (@...)</param>
            ''' <param name="Item">Item ou UID de la colonne dans le cas d'un formulaire de type lignes figées</param>
            ''' <param name="Col">ID de la colonne à affecter</param>
            ''' <param name="CatName">Nom de la catégorie dans laquelle placer les requêtes. Créée si nécessaire. Si non renseigné, aucune catégorie ne sera assignée à la requête</param>
            ''' <returns>0: OK; Sinon erreur</returns>
            ''' <remarks></remarks>
            Public Shared Function CheckFormatedSearch(ByVal CatName As String, ByVal QueryName As String,
                                           ByVal Query As String, Optional ByVal Form As String = Nothing,
                                           Optional ByVal Item As String = Nothing,
                                           Optional ByVal Col As String = "-1",
                                           Optional ByVal OnUpdatedItem As String = Nothing,
                                           Optional ByVal OverwriteQuery As Boolean = False) As Integer

                ' This delegates to the shared SBOTools.CheckFormatedSearch with its arguments
                ' in the same order.
                CheckFormatedSearch = SBOTools.CheckFormatedSearch(CatName, QueryName, Query, Form, Item, Col, OnUpdatedItem, OverwriteQuery)
            End Function

            ''' <summary>
            ''' Crée l'association d'une requête existante à un champ
            ''' </summary>
            ''' <param name="QueryName">Nom de la requête</param>
            ''' <param name="Form">Form ID ou table utilisateur (@...)</param>
            ''' <param name="Item">Item ou UID de la colonne dans le cas d'un formulaire de type lignes figées</param>
            ''' <param name="Col">ID de la colonne à affecter. -1 si pas sur une colonne de formulaire</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function AssignFormatedSearch(ByVal QueryName As String,
                                           ByVal Form As String, ByVal Item As String,
                                           Optional ByVal Col As String = "-1",
                                           Optional ByVal OnUpdatedItem As String = Nothing) As Integer
                Dim FS As SAP.FormattedSearches
                Dim rcdq As SAP.Recordset
                Dim QueryID As Integer
                Dim err As Integer


                rcdq = SBOcomp.GetBusinessObject(SAP.BoObjectTypes.BoRecordset)
                rcdq.DoQuery("SELECT IntrnalKey FROM OUQR WHERE QName='" & Objets.StrClean(QueryName, False) & "'")
                ' There is no saved query with this name, so release the recordset before
                ' returning -1.
                If rcdq.EoF Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(rcdq) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rcdq)
                    Return -1
                Else
                    ' If several queries share the name, the first returned row wins.
                    QueryID = rcdq.Fields.Item("IntrnalKey").Value
                End If

                ' If Form or Item is Nothing, nothing is assigned, and 0 is returned as long
                ' as the query exists.
                If Not Form Is Nothing And Not Item Is Nothing Then
                    If Form.StartsWith("@") Then
                        Dim RcdF As SAP.Recordset
                        RcdF = SBOcomp.GetBusinessObject(SAP.BoObjectTypes.BoRecordset)
                        ' A user table's form ID is 11000 plus its table number: TblNum 5
                        ' gives form "11005". The leading "@" is stripped before the lookup.
                        ' If no table matches, this throws instead of returning -1.
                        Dim FormTypeQuery As String = "SELECT CAST(11000+TblNum AS VARCHAR(5)) AS FormID FROM OUTB WHERE TableName='" & Objets.StrClean(Form.Substring(1), False) & "'"
                        RcdF.DoQuery(FormTypeQuery)
                        If Not RcdF.EoF Then
                            Form = RcdF.Fields.Item(0).Value
                            ' On a user table form, the caller's Item names the column, and
                            ' the matrix item is always "3". The swap must happen before the
                            ' CSHS lookup so the lookup uses these keys.
                            Col = Item
                            Item = "3"
                        Else
                            Throw New Exception("Impossible d'affecter la requête " & QueryName & " à la table " & Form & " : Table utilisateur inexistante")
                        End If
                    End If

                    FS = SBOcomp.GetBusinessObject(SAP.BoObjectTypes.oFormattedSearches)
                    rcdq.DoQuery("SELECT IndexID FROM CSHS WHERE FormID='" & Objets.StrClean(Form, False) & "' " &
                                                      "AND ItemID='" & Objets.StrClean(Item, False) & "' " &
                                                      "AND Colid='" & Objets.StrClean(Col, False) & "'")
                    If Not rcdq.EoF Then
                        FS.GetByKey(rcdq.Fields.Item("IndexID").Value)
                    End If

                    FS.Action = SAP.BoFormattedSearchActionEnum.bofsaQuery
                    FS.FormID = Form
                    FS.ItemID = Item
                    ' ColumnID is left unset only when Col is explicitly Nothing.
                    If Not Col Is Nothing Then FS.ColumnID = Col
                    FS.QueryID = QueryID
                    If Not OnUpdatedItem Is Nothing Then
                        ' ByField is yes only when Col was explicitly passed as Nothing. The
                        ' "-1" default counts as a column and gives no.
                        FS.ByField = IIf(Col Is Nothing, SAP.BoYesNoEnum.tYES, SAP.BoYesNoEnum.tNO)
                        FS.Refresh = SAP.BoYesNoEnum.tYES
                        FS.FieldID = OnUpdatedItem
                    End If

                    ' rcdq still holds the CSHS result here, since it is not requeried after
                    ' that lookup. An existing entry for the form, item and column is updated,
                    ' otherwise a new one is added.
                    If rcdq.EoF Then
                        err = FS.Add()
                    Else
                        err = FS.Update()
                    End If
                    ' The DI error code from Add or Update is not returned; callers only ever
                    ' see -1 or 0.
                    If err <> 0 Then
                        If System.Runtime.InteropServices.Marshal.IsComObject(FS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(FS)
                        If System.Runtime.InteropServices.Marshal.IsComObject(rcdq) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rcdq)
                        Return -1
                    Else
                        If System.Runtime.InteropServices.Marshal.IsComObject(FS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(FS)
                    End If
                End If
                If System.Runtime.InteropServices.Marshal.IsComObject(rcdq) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rcdq)
                Return 0
            End Function

            ''' <summary>
            ''' Retourne le nom de la requête associée à un champ via une option de champ géré
            ''' </summary>
            ''' <param name="Form">Form ID ou table utilisateur (@...)</param>
            ''' <param name="Item">Item ou UID de la colonne dans le cas d'un formulaire de type lignes figées</param>
            ''' <param name="Col">ID de la colonne à affecter. -1 si pas sur une colonne de formulaire</param>
            ''' <returns>Le nom de la requête ou vide</returns>
            ''' <remarks></remarks>
            Public Shared Function GetAssignedFormatedSearchName(ByVal Form As String, ByVal Item As String,
                                           Optional ByVal Col As String = "-1") As String
                Dim sQuery As String

                ' The LEFT JOIN keeps an assignment whose query no longer exists in OUQR,
                ' giving an empty name.
                sQuery = "SELECT QName FROM CSHS LEFT JOIN OUQR ON OUQR.IntrnalKey=CSHS.QueryId " &
                         "WHERE FormID='" & Objets.StrClean(Form, False) & "' " &
                         "AND ItemID='" & Objets.StrClean(Item, False) & "' " &
                         "AND Colid='" & Objets.StrClean(Col, False) & "'"

                Return SBOTools.GetSelect(sQuery)
            End Function

        End Class
    End Class

    Partial Public Class DI

        Public Shared DIMAP As DIPropertyDBFieldNameMapping = Nothing

        ''' <summary>
        ''' Copie des valeurs des champs utilisateurs d'un objet vers un autre
        ''' </summary>
        ''' <param name="pSrcObject"></param>
        ''' <param name="pDstObject"></param>
        ''' <param name="pOnlyFieldWithDefaultValue">Si vrai, ne copie que les champs ayant une valeur par défaut, dans le cas ou l'</param>
        ''' <remarks></remarks>
        Public Shared Sub UserFieldsCopy(ByRef pSrcObject As Object, ByRef pDstObject As Object, Optional ByVal pOnlyFieldWithDefaultValue As Boolean = True)
            ' Both objects are late-bound and must expose UserFields.Fields.
            Dim UserFieldsSrc As SAPquadaTec.Fields = pSrcObject.UserFields.Fields
            Dim UserFieldsDst As SAPquadaTec.Fields = pDstObject.UserFields.Fields

            For i As Integer = 0 To UserFieldsSrc.Count - 1
                ' Only fields with a non-empty default are copied, unless
                ' pOnlyFieldWithDefaultValue is False.
                If GetStr(UserFieldsSrc.Item(i).DefaultValue, False) <> "" Or Not pOnlyFieldWithDefaultValue Then
                    ' Null source values are never copied, so the destination keeps its own
                    ' value for them.
                    If UserFieldsSrc.Item(i).IsNull = SAP.BoYesNoEnum.tNO Then
                        ' The destination field is found by name, so both objects must expose
                        ' a user field with the same name.
                        UserFieldsDst.Item(UserFieldsSrc.Item(i).Name).Value = UserFieldsSrc.Item(i).Value
                    End If

                End If

            Next i
        End Sub

        ''' <summary>
        ''' Exporte la requete pReqSQL dans le fichier CSV pFileName avec comme séparation pSeparator 
        ''' </summary>
        ''' <param name="pReqSQL">Requete SQL</param>
        ''' <param name="pFileName">Nom du fichier CSV</param>
        ''' <param name="pAppend">Si VRAI, ajoute au fichier CSV existant. Par défaut, créé un nouveau fichier</param>
        ''' <param name="pSeparator">Separateur de champs; point-virgule par défaut</param>
        ''' <param name="pEncoding">Encoding, windows-1252 par défaut</param>
        ''' <param name="pIncludeFieldName">Si VRAI, ajoute en tete les noms de champs. Par défaut FAUX</param>
        ''' <remarks></remarks>
        Public Shared Sub ReqToCSVfile(ByVal pReqSQL As String, ByVal pFileName As String, Optional ByVal pAppend As Boolean = False,
                                       Optional ByVal pSeparator As String = ";", Optional ByVal pEncoding As System.Text.Encoding = Nothing,
                                       Optional ByVal pIncludeFieldName As Boolean = False)
            Dim rcd As SAP.Recordset
            Dim DT As System.Data.DataTable

            rcd = SBOcomp.GetBusinessObject(SAP.BoObjectTypes.BoRecordset)
            rcd.DoQuery(pReqSQL)

            DT = RecordsetToDatatable(rcd)
            ' The recordset is released as soon as it has been copied into a DataTable, before
            ' the file is written.
            If System.Runtime.InteropServices.Marshal.IsComObject(rcd) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(rcd)

            WriteDataTableInFile(DT, pFileName, pSeparator, pIncludeFieldName, pEncoding, pAppend)
        End Sub

        Public Shared Sub InitDIMAP()
            ' The mapping file is read once, on first use. Later calls reuse the same
            ' instance.
            If DIMAP Is Nothing Then
                DIMAP = New DIPropertyDBFieldNameMapping(Objets.AppPath(True) & "DIMAP.o1dimap")
            End If
        End Sub

        ''' <summary>
        ''' There is no As clause, so this returns Object.
        ''' </summary>
        Public Shared Function GetTableName(ByVal pDIObjectName As String)
            InitDIMAP()
            Return DIMAP.GetTableName(pDIObjectName)
        End Function

        Public Shared Function GetTableNameFromObjectID(ByVal pObjectID As Integer) As String
            InitDIMAP()
            Return DIMAP.GetTableNameFromObjectID(pObjectID)
        End Function

        ''' <summary>
        ''' There is no As clause, so this returns Object.
        ''' </summary>
        Public Shared Function GetDIObjectName(ByVal pTableName As String)
            InitDIMAP()
            Return DIMAP.GetDIObjectName(pTableName)
        End Function

        Public Shared Function GetDBFieldName(ByVal pDIObjectName As String, ByVal pDIPropertyName As String) As String
            InitDIMAP()
            Return DIMAP.GetDBFieldName(pDIObjectName, pDIPropertyName)
        End Function


        Public Shared Function GetDIPropertyName(ByVal pTableName As String, ByVal pFieldName As String) As String
            InitDIMAP()
            Return DIMAP.GetDIPropertyName(pTableName, pFieldName)
        End Function

        ''' <summary>
        ''' Permet d'affecter une valeur à une propriété d'un objet via la réflection API, en palliant les différences de nommage entre propriété de l'objet et champ dans la table sur laquelle il pointe
        ''' </summary>
        ''' <param name="pObject">L'objet à modifier</param>
        ''' <param name="pfieldName">Le nom de la propriété (Ex: CardCode) OU le nom du champ ZUser (Ex : U_IXVINOR_IDSER)</param>
        ''' <param name="pFieldValue">La valeur à donner au champ/propriété</param>
        ''' <param name="pTypeObjSBO">Le type de l'objet (Ex : partenaire -> "OBusinessPartners")</param>
        ''' <returns></returns>
        ''' <remarks>L'objet retourné devra être converti si nécessaire : CType(SetValueThroughReflector(...), String)</remarks>
        Public Shared Function SetValueThroughReflector(ByRef pObject As Object, _
                                                       ByVal pfieldName As String, _
                                                       ByVal pFieldValue As Object, _
                                                       ByVal pTypeObjSBO As String) As Object
            Dim retour As Object

            Dim BOM As BusinessObjectManager = New BusinessObjectManager(Nothing)

            Try
                Dim TableObjSBO As SBObob = BOM.GetBusinessObject(SAP.BoObjectTypes.BoBridge)
                ' pTypeObjSBO must name a class in Interop.SAPquadaTec, matched
                ' case-insensitively, that implements an interface named "I" plus that name.
                ' An unknown name makes GetType return Nothing, and GetInterface then fails.
                Dim typeObjSBO As Type = Type.GetType("SAPquadaTec." & pTypeObjSBO & ",Interop.SAPquadaTec", False, True).GetInterface("I" & pTypeObjSBO)

                ' The result is True only when a different value was actually written.
                retour = False

                ' Names starting with U_ are treated as user fields. Everything else must be a
                ' property on the object's interface.
                If Not pfieldName.StartsWith("U_") Then
                    Dim tmp As System.Reflection.PropertyInfo
                    Try
                        tmp = typeObjSBO.GetProperty(pfieldName)
                    Catch ex As Exception
                        Throw New Exception("Propriété " & pfieldName & " introuvable dans l'objet de type " & pTypeObjSBO)
                    End Try
                    If tmp Is Nothing Then Throw New Exception("Propriété " & pfieldName & " introuvable dans l'objet de type " & pTypeObjSBO)
                    If Not tmp.CanWrite Then Throw New Exception("Propriété " & pfieldName & " non modifiable")
                    Dim oldVal As Object = ""
                    ' A write-only property is compared against "", so almost any value counts
                    ' as a change.
                    If tmp.CanRead Then oldVal = tmp.GetValue(pObject, Nothing)
                    Dim ptType As Type = tmp.PropertyType
                    If tmp.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") OrElse tmp.PropertyType.ToString.EndsWith("Enum") Then
                        Dim Idx As Integer
                        Try
                            For i As Integer = 0 To System.Enum.GetNames(ptType).Length - 1
                                If System.Enum.GetNames(ptType)(i).ToUpper = pFieldValue.ToUpper Then
                                    ' Any failure while matching enum names is swallowed, and
                                    ' the value then goes through ConvertValidValueToEnumValue
                                    ' below. pFieldValue must therefore be a string for
                                    ' ToUpper to work.
                                    Idx = System.Enum.Parse(ptType, pFieldValue, True)
                                    pFieldValue = TableObjSBO.ConvertEnumValueToValidValue(ptType.ToString, Idx)
                                    Exit For
                                End If
                            Next
                        Catch
                        End Try
                        pFieldValue = TableObjSBO.ConvertValidValueToEnumValue(ptType.ToString.Replace("SAPquadaTec.", ""), pFieldValue.ToUpper.Trim)
                    End If
                    Select Case ptType.ToString
                        Case "System.Decimal", "System.Single", "System.Double"
                            pFieldValue = CDbl(pFieldValue)
                        Case "System.Int32", "System.Int16", "System.Int64"
                            ' CInt handles all three integer types, so an Int64 value outside
                            ' the Int32 range throws OverflowException. Fractions round to
                            ' even: 2.5 gives 2 and 3.5 gives 4.
                            pFieldValue = CInt(pFieldValue)
                    End Select
                    If oldVal <> pFieldValue Then
                        retour = True
                        SBOTools.AddLog("SetValueThroughReflector : " & pTypeObjSBO & "." & pfieldName & "=" & pFieldValue.ToString, 6)
                        tmp.SetValue(pObject, pFieldValue, Nothing)
                    Else
                        SBOTools.AddLog("SetValueThroughReflector : " & pTypeObjSBO & "." & pfieldName & " inchangé", 6)
                    End If
                Else
                    Dim tmp As SAPquadaTec.Field
                    Try
                        tmp = pObject.UserFields.Fields.Item(pfieldName)
                    Catch ex As Exception
                        Throw New Exception("ZU " & pfieldName & " introuvable dans l'objet de type " & pTypeObjSBO)
                    End Try
                    Dim oldVal As Object
                    oldVal = tmp.Value
                    ' Only float user fields are converted. Other types are assigned exactly
                    ' as passed.
                    If tmp.Type = BoFieldTypes.db_Float Then
                        pFieldValue = CDbl(pFieldValue)
                    End If
                    If oldVal <> pFieldValue Then
                        retour = True
                        SBOTools.AddLog("SetValueThroughReflector : " & pTypeObjSBO & "." & pfieldName & "=" & pFieldValue.ToString, 6)
                        tmp.Value = pFieldValue
                    Else
                        SBOTools.AddLog("SetValueThroughReflector : " & pTypeObjSBO & "." & pfieldName & " inchangé", 6)
                    End If
                End If
            Finally
                ' The manager is disposed on every path, including when an exception is thrown
                ' above.
                If Not BOM Is Nothing Then BOM.Dispose()
            End Try
            Return retour
        End Function

        ''' <summary>
        ''' Manipulation des documents : création, mise à jour
        ''' </summary>
        ''' <remarks></remarks>
        Partial Public Class Documents
            Private Shared _ObjTypeTable As New Generic.Dictionary(Of Integer, String)

            ''' <summary>
            ''' Table de correspondance ObjectType/TableName pour les types d'objets "document"
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared ReadOnly Property ObjTypeTable() As Generic.Dictionary(Of Integer, String)
                Get
                    ' The table is filled on first access only. Every later call returns the
                    ' same dictionary.
                    If _ObjTypeTable.Count = 0 Then
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oQuotations, "QUT")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oOrders, "RDR")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oDeliveryNotes, "DLN")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oInvoices, "INV")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oReturns, "RDN")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oCreditNotes, "RIN")
                        ' This type is entered as a literal number rather than a BoObjectTypes
                        ' member.
                        _ObjTypeTable.Add(540000006, "PQT")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oPurchaseOrders, "POR")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oPurchaseDeliveryNotes, "PDN")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oPurchaseInvoices, "PCH")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oPurchaseReturns, "RPD")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oPurchaseCreditNotes, "RPC")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oInventoryGenExit, "IGE")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oInventoryGenEntry, "IGN")
                        _ObjTypeTable.Add(SAP.BoObjectTypes.oDrafts, "DRF")
                    End If
                    Return _ObjTypeTable
                End Get
            End Property

            Public Shared Function ObjectTypeToTableName(ByVal pObjType As SAPquadaTec.BoObjectTypes) As String
                ' An object type not in the table throws KeyNotFoundException.
                Return ObjTypeTable(pObjType)
            End Function

            ''' <summary>
            ''' Retourne le SAPquadaTec.BoObjectTypes correspondant à un nom de table (Permet d'envoyer les propriétés UDO lors des transferts de document)
            ''' </summary>
            ''' <param name="pTableName"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function TableNameToObjType(ByVal pTableName As Object) As SAPquadaTec.BoObjectTypes
                ' The match is against the three-letter codes stored above, such as "INV". Any
                ' other string, including a full table name like "OINV", leaves -1, which is
                ' returned as a BoObjectTypes value.
                Dim ObjType As Integer = -1
                For Each CurKey As Integer In ObjTypeTable.Keys
                    If ObjTypeTable(CurKey) = pTableName Then
                        ObjType = CurKey
                        Exit For
                    End If
                Next
                Return CType(ObjType, SAPquadaTec.BoObjectTypes)

            End Function

            ''' <summary>
            ''' Créé un document
            ''' </summary>
            ''' <param name="pDoc">Le document</param>
            ''' <param name="pDoNotUpdateSalesTree">QUt doit être FALSE pour les retours et avoirs, VRAI sinon</param>
            ''' <returns>0 si OK, un code d'erreur sinon</returns>
            ''' <remarks></remarks>
            Public Shared Function Add(ByVal pDoc As SAPquadaTec.Documents, Optional ByVal pDoNotUpdateSalesTree As Boolean = False) As Integer
                Return AddOrUpdate(pDoc, enumAddOrUpdateMethode.Add, pDoNotUpdateSalesTree)
            End Function

            ''' <summary>
            ''' Met à jour un document
            ''' </summary>
            ''' <param name="pDoc">Le document</param>
            ''' <param name="pDoNotUpdateSalesTree">QUt doit être FALSE pour les retours et avoirs, VRAI sinon</param>
            ''' <returns>0 si OK, un code d'erreur sinon</returns>
            ''' <remarks></remarks>
            Public Shared Function Update(ByVal pDoc As SAPquadaTec.Documents, Optional ByVal pDoNotUpdateSalesTree As Boolean = False) As Integer
                Return AddOrUpdate(pDoc, enumAddOrUpdateMethode.Update, pDoNotUpdateSalesTree)
            End Function


        End Class

    End Class

End Class
