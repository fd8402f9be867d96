' Finds stored SQL text in the company databases that refers to a given database object, and
' either rewrites it to a new name or exports it to a file. RenameSQLObject first hands the object
' itself to ADOTools.RenameSQLObject. It then scans the user queries (OUQR joined to OQCN), and
' after that the table fields listed in RenameSQLObjectScope.xml. ExportParamsUsedBySQLObjects
' walks the same two sources for several object names and only writes the matches to a file. Both
' methods share the ADOcnSBO connection and switch its current database or schema while scanning;
' the Finally block switches it back to SBOcomp.CompanyDB.
Imports ObsaTix
Imports SAPquadaTec
Imports System.Xml

Partial Public Class SBOTools

    Partial Public Class ADO

        ''' <summary>
        ''' Shared ADO connection used for all direct SQL here. Both methods call VerifCnx before
        ''' touching it. Because they change its current database or schema, other code using it
        ''' sees that change until the Finally block restores the company database.
        ''' </summary>
        Public Shared ADOcnSBO As ADODB.Connection

        ''' -------------------------------------------------------------------------------
        ''' *********************  REMPLACEMENT D'OBJETS DE LA BD  ************************
        ''' OBJECTIFS : Renommer un objet de la BD SQL SI l'objet est UTILISE
        '''             1°) RENOMMER l'objet SI il est utilisé
        ''' entrées :
        '''             [pAncienNom] = nom DE l'objet    
        '''             [pNouveauNom] = nom par lequel elle est remplacé
        Public Shared Sub RenameSQLObject(ByVal pAncienNom As String, _
                                         ByVal pNouveauNom As String, _
                                         Optional ByVal pFichierSauvegardeObjetsSQL As String = "", _
                                         Optional ByVal pFichierCopieScriptDestinationObjetsSQL As String = "", _
                                         Optional ByVal pFichierSauvegardeObjetsAutres As String = "", _
                                         Optional ByVal pFichierCopieScriptDestinationAutres As String = "")
            ' sReqToDo holds the original text of the query or field being examined; TableOK holds
            ' the text after the old name has been replaced by the new one.
            Dim sReqToDo As String, TableOK As String

            Call VerifCnx()
            ' The first pair of script files goes to ADOTools for the object itself. Everything
            ' after this only rewrites stored query text that mentions the old name, and it logs
            ' to the second pair of files.
            Call ADOTools.RenameSQLObject(ADOcnSBO, SBOcomp.CompanyDB, pAncienNom, pNouveauNom, pFichierSauvegardeObjetsSQL, pFichierCopieScriptDestinationObjetsSQL, SBOcomp.DbServerType)

            'Partie SQL objects
            If pFichierSauvegardeObjetsAutres <> "" Then
                ' The backup file receives original texts and the copy-script file receives
                ' rewritten texts or the statements that apply them. Each file is written only
                ' when its path is non-empty, so leaving a path at "" disables that output.
                Call Objets.FileWrite(pFichierSauvegardeObjetsAutres, "-- ********************  USERQUERIES ***************************" & vbCrLf, True)
            End If
            If pFichierCopieScriptDestinationAutres <> "" Then
                Call Objets.FileWrite(pFichierCopieScriptDestinationAutres, "-- ********************  USERQUERIES ***************************" & vbCrLf, True)
            End If
            'modif 12/10/2017
            'Partie Userqueries
            Using oCmp As DI.BusinessObjectManager = New DI.BusinessObjectManager()
                Dim rs As SAPquadaTec.Recordset
                ' The recordset comes from the DI business object manager and is valid only inside
                ' the Using block. The query returns every user query with its category name,
                ' ordered by category.
                rs = oCmp.GetBusinessObject(BoObjectTypes.BoRecordset)
                rs.DoQuery("SELECT T0.""IntrnalKey"",  T0.""QName"" , T1.""CatName"",  T0.""QName"" , T0.""QString""  from OUQR T0 Inner JOIN OQCN T1 on T0.""QCategory"" = T1.""CategoryId"" ORDER BY T1.""CatName""")
                Do While Not rs.EoF
                    sReqToDo = rs.Fields.Item("QString").Value
                    ' Only queries that ExistsSQLObjectInReqSql reports as using the old name are
                    ' touched; all other queries are left exactly as they are.
                    If ADOTools.ExistsSQLObjectInReqSql(sReqToDo, pAncienNom) Then
                        TableOK = ADOTools.ReplaceSQLObjectInReqSql(sReqToDo, pAncienNom, pNouveauNom)
                        If pFichierSauvegardeObjetsAutres <> "" Then
                            Call Objets.FileWrite(pFichierSauvegardeObjetsAutres, "--Catégorie : " & rs.Fields.Item("CatName").Value.ToString & " / Requête : " & rs.Fields.Item("QName").Value.ToString & vbCrLf & sReqToDo & vbCrLf, True)
                        End If
                        If pFichierCopieScriptDestinationAutres <> "" Then
                            Call Objets.FileWrite(pFichierCopieScriptDestinationAutres, "--Catégorie : " & rs.Fields.Item("CatName").Value.ToString & " / Requête : " & rs.Fields.Item("QName").Value.ToString & vbCrLf & TableOK & vbCrLf, True)
                        End If
                        ' The rewritten text is passed to CheckFormatedSearch together with the
                        ' query's category and name. Both files are written before this call, so
                        ' they already hold the entry even if the call fails.
                        Call SBOTools.CheckFormatedSearch(rs.Fields.Item("CatName").Value.ToString, rs.Fields.Item("QName").Value.ToString, TableOK, Nothing, Nothing, "-1", Nothing, True)
                    End If
                    ' Without MoveNext, EoF never becomes true and the loop would run forever on
                    ' the first row.
                    rs.MoveNext()
                Loop
            End Using

            If pFichierSauvegardeObjetsAutres <> "" Then
                Call Objets.FileWrite(pFichierSauvegardeObjetsAutres, "-- ********************  REQSQL IN FIELDS ***************************" & vbCrLf, True)
            End If
            If pFichierCopieScriptDestinationAutres <> "" Then
                Call Objets.FileWrite(pFichierCopieScriptDestinationAutres, "-- ********************  REQSQL IN FIELDS ***************************" & vbCrLf, True)
            End If
            'Partie dans les tables Formatedsearch
            Dim rs1 As ADODB.Recordset
            Dim xDoc As System.Xml.XmlDocument
            rs1 = New ADODB.Recordset
            xDoc = New System.Xml.XmlDocument
            ' The scope file is loaded before the Try block. If it is missing or malformed, the
            ' exception is raised before any USE or SET SCHEMA has run, so the connection is still
            ' on the company database.
            xDoc.Load(My.Application.Info.DirectoryPath & "\RenameSQLObjectScope.xml")
            Dim xNode As XmlNode
            Dim xNodeName As String, xCurrentCompanyDB As String, xTableName As String
            Try
            ' Expected layout: each non-comment child of the root has a Name and a Tables element.
            ' Each table has a Name, optional PrimaryKeys and Filtre, and a Fields element whose
            ' children are column names. XML comment nodes are skipped at every level.
            For Each xNode In xDoc.DocumentElement.ChildNodes
                If xNode.NodeType <> XmlNodeType.Comment Then
                    xNodeName = xNode.SelectSingleNode("./Name").InnerText
                    xCurrentCompanyDB = xNode.SelectSingleNode("./Name").InnerText
                    ' The name "SBO" stands for the current company database. Any other name is
                    ' used literally, so <Name>SBO</Name> resolves to SBOcomp.CompanyDB and
                    ' <Name>OTHERDB</Name> to OTHERDB.
                    If xNodeName <> "SBO" Then
                        xCurrentCompanyDB = xNodeName
                    Else
                        xCurrentCompanyDB = SBOcomp.CompanyDB
                    End If
                    ' Databases not found on the server are skipped without error, so one scope
                    ' file can list databases that exist only on some installations.
                    If ADOTools.DataBaseExists(ADOcnSBO, xCurrentCompanyDB, SBOcomp.DbServerType) Then
                        Dim SqlUse As String
                        ' SQL Server uses USE with a bracketed name; HANA uses SET SCHEMA with a
                        ' quoted name. The same line is written to the copy script so that the
                        ' UPDATEs after it replay against the right database.
                        SqlUse = IIf(SBOcomp.DbServerType <> BoDataServerTypes.dst_HANADB, "USE [" & xCurrentCompanyDB & "];", "SET SCHEMA """ & xCurrentCompanyDB & """")
                        If pFichierCopieScriptDestinationAutres <> "" Then
                            Call Objets.FileWrite(pFichierCopieScriptDestinationAutres, SqlUse & vbCrLf, True)
                        End If
                        ' Table names in the SELECT and UPDATE below are unqualified, so they
                        ' depend on this switch of the shared connection.
                        ADOcnSBO.Execute(SqlUse)
                        For Each xNodeTable As XmlNode In xNode.SelectSingleNode("./Tables").ChildNodes
                            If xNodeTable.NodeType <> XmlNodeType.Comment Then
                                xTableName = xNodeTable.SelectSingleNode("./Name").InnerText
                                If ADOTools.TableExists(ADOcnSBO, xCurrentCompanyDB, xTableName, SBOcomp.DbServerType) Then
                                    ' Defaults used when the table element omits them: a single
                                    ' key column named Code and no extra filter.
                                    Dim xFieldPK As String = "Code", xFilter As String = "", sSqlPK() As String
                                    Try
                                        ' SelectSingleNode returns Nothing for a missing element,
                                        ' so reading InnerText throws. The Catch turns that into
                                        ' the default key.
                                        xFieldPK = xNodeTable.SelectSingleNode("./PrimaryKeys").InnerText
                                    Catch ex As Exception
                                        xFieldPK = "Code"
                                    End Try
                                    Try
                                        xFilter = xNodeTable.SelectSingleNode("./Filtre").InnerText
                                    Catch ex As Exception
                                        xFilter = ""
                                    End Try
                                    ' The $[DB] placeholder in the filter becomes the company
                                    ' database name, run through StrClean and wrapped in single
                                    ' quotes. It is always the company database, even while
                                    ' another database is being scanned.
                                    xFilter = xFilter.Replace("$[DB]", "'" & Objets.StrClean(SBOcomp.CompanyDB, False) & "'")
                                    ' A comma-separated key list becomes a select list with each
                                    ' key cast to text. For example, "Code, LineId" gives
                                    ' Cast("Code" as nvarchar(200)) as "Code",Cast("LineId" as
                                    ' nvarchar(200)) as "LineId". The aliases keep the original
                                    ' column names, which is how rs1.Fields(ChampPKx) finds them
                                    ' later.
                                    sSqlPK = xFieldPK.Split(",")
                                    xFieldPK = ""
                                    For k = 0 To sSqlPK.Length - 1
                                        If k > 0 Then
                                            xFieldPK &= ","
                                        End If
                                        xFieldPK &= "Cast(""" & sSqlPK(k).Trim & """ as nvarchar(200)) as """ & sSqlPK(k).Trim & """"
                                    Next
                                    'lecture des champs à verifier
                                    For Each xNodeField As XmlNode In xNodeTable.SelectSingleNode("./Fields").ChildNodes
                                        If xNodeField.NodeType <> XmlNodeType.Comment Then
                                            Dim sImport As String
                                            sImport = xNodeField.InnerText
                                            ' Listed columns that do not exist in this table are
                                            ' skipped, so the scope file may name fields that only
                                            ' some versions of the table have.
                                            If ObsaTix.ADOTools.ColumnExists(ADOcnSBO, xCurrentCompanyDB, xTableName, sImport, SBOcomp.DbServerType) Then
                                                'lecture de la fomatedsearch
                                                rs1.Open("SELECT " & xFieldPK & ",""" & sImport & """  from """ & xTableName & """  WHERE  NULLIF (CAST(""" & sImport & """ as NVARCHAR(4000)),'') is not null " + IIf(xFilter = "", "", " AND " & xFilter), ADOcnSBO, ADODB.CursorTypeEnum.adOpenUnspecified)
                                                Do While Not rs1.EOF
                                                    ' The row filter above excludes NULLs, so Value here
                                                    ' always holds text to search.
                                                    Dim sFieldText As String = rs1.Fields(sImport).Value
                                                    If ADOTools.ExistsSQLObjectInReqSql(sFieldText, pAncienNom) Then
                                                        TableOK = ADOTools.ReplaceSQLObjectInReqSql(sFieldText, pAncienNom, pNouveauNom)
                                                        ' ChampComp is a readable key description for the
                                                        ' script comments, and Condit is the WHERE clause
                                                        ' that targets this row. For keys Code and LineId
                                                        ' with values A1 and 3, they become "Code = A1 /
                                                        ' LineId = 3" and " WHERE Cast("Code" as
                                                        ' nvarchar(200)) = 'A1' AND Cast("LineId" as
                                                        ' nvarchar(200)) = '3'".
                                                        Dim ChampComp As String = "", Condit As Object = " WHERE "
                                                        For x As Integer = 0 To sSqlPK.Length - 1
                                                            If x > 0 Then
                                                                ChampComp = ChampComp & " / "
                                                                Condit += " AND "
                                                            End If
                                                            Dim ChampPKx As String = sSqlPK(x).Trim
                                                            ChampComp += ChampPKx + " = " + rs1.Fields(ChampPKx).Value
                                                            ' Keys are compared as text because the select list
                                                            ' cast them, so numeric and character keys are
                                                            ' matched the same way, as quoted strings.
                                                            Condit += "Cast(""" & sSqlPK(x).Trim & """ as nvarchar(200)) = '" + ObsaTix.Objets.StrClean(rs1.Fields(ChampPKx).Value.ToString, False) & "'"
                                                        Next
                                                        If pFichierSauvegardeObjetsAutres <> "" Then
                                                            ' The backup holds the original field text under its
                                                            ' key description, so the old value can be restored
                                                            ' by hand.
                                                            Call Objets.FileWrite(pFichierSauvegardeObjetsAutres, "--" & ChampComp & vbCrLf & sFieldText & vbCrLf, True)
                                                        End If
                                                        ' The new text goes through StrClean before being
                                                        ' placed between quotes. The statement updates every
                                                        ' row whose key values match Condit.
                                                        Dim sSql As String = "UPDATE """ & xTableName & """ SET """ & sImport & """= '" & ObsaTix.Objets.StrClean(TableOK, False) & "' " + Condit
                                                        If pFichierCopieScriptDestinationAutres <> "" Then
                                                            Call Objets.FileWrite(pFichierCopieScriptDestinationAutres, "--" & ChampComp & vbCrLf & sSql & vbCrLf, True)
                                                        End If
                                                        ADOcnSBO.Execute(sSql)
                                                    End If
                                                    rs1.MoveNext()
                                                Loop
                                                ' rs1 is reused for every field of every table, so
                                                ' it must be closed before the next Open.
                                                rs1.Close()
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            Finally
                ' This runs even after an error. It closes rs1 if it was left open and switches
                ' the shared connection back to the company database or schema.
                If rs1.State <> ADODB.ObjectStateEnum.adStateClosed Then rs1.Close()
                'retour BD en cours
                ADOcnSBO.Execute(IIf(SBOcomp.DbServerType <> BoDataServerTypes.dst_HANADB, "USE [" & SBOcomp.CompanyDB & "];" & vbCrLf, "SET SCHEMA """ & SBOcomp.CompanyDB & """"))
            End Try
        End Sub

        ''' -------------------------------------------------------------------------------
        ''' *********************  EXPORT DES REQUETES UTILISANT DES SQL OBJECTS ***********
        ''' OBJECTIFS : Sauvegarder dans un fichier les userqueries et les requêtes des champs
        '''             qui utilisent l'un des objets SQL donnés
        ''' entrées :
        '''             [pSQLObjects]        = noms des objets SQL cherchés
        '''             [pFichierSauvegarde] = fichier de sauvegarde
        Public Shared Sub ExportParamsUsedBySQLObjects(ByVal pSQLObjects() As String, _
                                         ByVal pFichierSauvegarde As String)
            ' Same two passes as RenameSQLObject, but nothing is rewritten. The only change made
            ' on the server is the temporary switch of the current database.
            Dim sReqToDo As String

            Call VerifCnx()
            If pFichierSauvegarde <> "" Then
                Call Objets.FileWrite(pFichierSauvegarde, "-- ********************  USERQUERIES ***************************" & vbCrLf, True)
            End If
            'Partie Userqueries
            Using oCmp As DI.BusinessObjectManager = New DI.BusinessObjectManager()
                Dim rs As SAPquadaTec.Recordset
                rs = oCmp.GetBusinessObject(BoObjectTypes.BoRecordset)
                rs.DoQuery("SELECT T0.""IntrnalKey"",  T0.""QName"" , T1.""CatName"",  T0.""QName"" , T0.""QString""  from OUQR T0 Inner JOIN OQCN T1 on T0.""QCategory"" = T1.""CategoryId"" ORDER BY T1.""CatName""")
                Do While Not rs.EoF
                    sReqToDo = rs.Fields.Item("QString").Value
                    ' A query is written once even when it mentions several of the objects: Exit
                    ' For stops at the first match. With objects {"A","B"} and a query using both,
                    ' the text appears once.
                    For i = 0 To pSQLObjects.Length - 1
                        If ADOTools.ExistsSQLObjectInReqSql(sReqToDo, pSQLObjects(i)) Then
                            If pFichierSauvegarde <> "" Then
                                Call Objets.FileWrite(pFichierSauvegarde, "--Catégorie : " & rs.Fields.Item("CatName").Value.ToString & " / Requête : " & rs.Fields.Item("QName").Value.ToString & vbCrLf & sReqToDo & vbCrLf, True)
                            End If
                            Exit For
                        End If
                    Next
                    rs.MoveNext()
                Loop
            End Using
            If pFichierSauvegarde <> "" Then
                Call Objets.FileWrite(pFichierSauvegarde, "-- ********************  REQSQL IN FIELDS ***************************" & vbCrLf, True)
            End If
            'Partie dans les tables Formatedsearch
            Dim rs1 As ADODB.Recordset
            Dim xDoc As System.Xml.XmlDocument
            rs1 = New ADODB.Recordset
            xDoc = New System.Xml.XmlDocument
            ' The same scope file as RenameSQLObject is used, so the export covers exactly the
            ' fields that a rename would rewrite.
            xDoc.Load(My.Application.Info.DirectoryPath & "\RenameSQLObjectScope.xml")
            Dim xNode As XmlNode
            Dim xNodeName As String, xCurrentCompanyDB As String, xTableName As String
            Try
            For Each xNode In xDoc.DocumentElement.ChildNodes
                If xNode.NodeType <> XmlNodeType.Comment Then
                    xNodeName = xNode.SelectSingleNode("./Name").InnerText
                    xCurrentCompanyDB = xNode.SelectSingleNode("./Name").InnerText
                    If xNodeName <> "SBO" Then
                        xCurrentCompanyDB = xNodeName
                    Else
                        xCurrentCompanyDB = SBOcomp.CompanyDB
                    End If
                    If ADOTools.DataBaseExists(ADOcnSBO, xCurrentCompanyDB, SBOcomp.DbServerType) Then
                        Dim SqlUse As String
                        SqlUse = IIf(SBOcomp.DbServerType <> BoDataServerTypes.dst_HANADB, "USE [" & xCurrentCompanyDB & "];", "SET SCHEMA """ & xCurrentCompanyDB & """")
                        ' No USE line is written here, since the file receives only the matching
                        ' texts and no executable script.
                        ADOcnSBO.Execute(SqlUse)
                        For Each xNodeTable As XmlNode In xNode.SelectSingleNode("./Tables").ChildNodes
                            If xNodeTable.NodeType <> XmlNodeType.Comment Then
                                xTableName = xNodeTable.SelectSingleNode("./Name").InnerText
                                If ADOTools.TableExists(ADOcnSBO, xCurrentCompanyDB, xTableName, SBOcomp.DbServerType) Then
                                    Dim xFieldPK As String = "Code", xFilter As String = "", sSqlPK() As String
                                    Try
                                        xFieldPK = xNodeTable.SelectSingleNode("./PrimaryKeys").InnerText
                                    Catch ex As Exception
                                        xFieldPK = "Code"
                                    End Try
                                    Try
                                        xFilter = xNodeTable.SelectSingleNode("./Filtre").InnerText
                                    Catch ex As Exception
                                        xFilter = ""
                                    End Try
                                    xFilter = xFilter.Replace("$[DB]", "'" & Objets.StrClean(SBOcomp.CompanyDB, False) & "'")
                                    sSqlPK = xFieldPK.Split(",")
                                    xFieldPK = ""
                                    For k = 0 To sSqlPK.Length - 1
                                        If k > 0 Then
                                            xFieldPK &= ","
                                        End If
                                        xFieldPK &= "Cast(""" & sSqlPK(k).Trim & """ as nvarchar(200)) as """ & sSqlPK(k).Trim & """"
                                    Next
                                    'lecture des champs à verifier
                                    For Each xNodeField As XmlNode In xNodeTable.SelectSingleNode("./Fields").ChildNodes
                                        If xNodeField.NodeType <> XmlNodeType.Comment Then
                                            Dim sImport As String
                                            sImport = xNodeField.InnerText
                                            If ObsaTix.ADOTools.ColumnExists(ADOcnSBO, xCurrentCompanyDB, xTableName, sImport, SBOcomp.DbServerType) Then
                                                'lecture de la fomatedsearch
                                                rs1.Open("SELECT " & xFieldPK & ",""" & sImport & """  from """ & xTableName & """ WHERE  NULLIF (CAST(""" & sImport & """ as NVARCHAR(4000)),'') is not null " + IIf(xFilter = "", "", " AND " & xFilter), ADOcnSBO, ADODB.CursorTypeEnum.adOpenUnspecified)
                                                ' Each row is tested against the object names in
                                                ' order. The first match writes the row and ends the
                                                ' test for that row.
                                                Do While Not rs1.EOF
                                                    Dim sFieldText As String = rs1.Fields(sImport).Value
                                                    For i = 0 To pSQLObjects.Length - 1
                                                        If ADOTools.ExistsSQLObjectInReqSql(sFieldText, pSQLObjects(i)) Then
                                                            Dim ChampComp As String = "", Condit As Object = " WHERE "
                                                            For x As Integer = 0 To sSqlPK.Length - 1
                                                                If x > 0 Then
                                                                    ChampComp = ChampComp & " / "
                                                                    Condit += " AND "
                                                                End If
                                                                Dim ChampPKx As String = sSqlPK(x).Trim
                                                                ' Only the readable key description is used in the
                                                                ' output, as the comment line placed before the
                                                                ' matching field text.
                                                                ChampComp += ChampPKx + " = " + rs1.Fields(ChampPKx).Value
                                                                Condit += "Cast(""" & sSqlPK(x).Trim & """ as nvarchar(200)) = '" + ObsaTix.Objets.StrClean(rs1.Fields(ChampPKx).Value.ToString, False) & "'"
                                                            Next
                                                            If pFichierSauvegarde <> "" Then
                                                                Call Objets.FileWrite(pFichierSauvegarde, "--" & ChampComp & vbCrLf & sFieldText & vbCrLf, True)
                                                            End If
                                                            Exit For
                                                        End If
                                                    Next
                                                    rs1.MoveNext()
                                                Loop
                                                ' rs1 is reused for every field of every table, so
                                                ' it must be closed before the next Open.
                                                rs1.Close()
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            Finally
                ' This runs even after an error. It closes rs1 if it was left open and switches
                ' the shared connection back to the company database or schema.
                If rs1.State <> ADODB.ObjectStateEnum.adStateClosed Then rs1.Close()
                'retour BD en cours
                ADOcnSBO.Execute(IIf(SBOcomp.DbServerType <> BoDataServerTypes.dst_HANADB, "USE [" & SBOcomp.CompanyDB & "];" & vbCrLf, "SET SCHEMA """ & SBOcomp.CompanyDB & """"))
            End Try
        End Sub

    End Class


    Partial Public Class ParamsStdO1

    End Class

End Class
