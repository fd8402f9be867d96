' Queues rows for a user table and inserts them with consecutive numeric codes. It also removes
' user fields and manages their valid values, keeps a two-way map between DI object properties and
' table fields, and seeds a service-contract status table after installation. InsertManager
' collects rows through Push. A Flush overload then picks either the DI company or an ADO
' connection and stores the choice in the shared RunQuery_* fields. RunQueries reads the highest
' Code and inserts each queued row, and Clear empties the queue. The mapping class fills four
' hashtables in LoadFile and rebuilds the XML from two of them in SaveFile, with the Gz* helpers
' compressing and optionally encrypting in an order their readers reverse.
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Web
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Threading
Imports SAPquadaTec
Imports ObsaTix

Partial Public Class SBOTools

#Region "DI"

    Partial Public Class DI

#Region "DI_UserTables"

        Partial Public Class UserTables
            Partial Public Class InsertManager

                ''' <summary>
                ''' Company that RunQueries uses to open and end its transaction on the DI path.
                ''' Only Flush(Company) assigns it, so the ADO overload leaves the previous value in
                ''' place.
                ''' </summary>
                Private RunQuery_SboComp As SAPquadaTec.Company

                ''' <summary>
                ''' Queues one row. The column list and the value list share the key U, which is the
                ''' current count, so keys run 0, 1, 2… as long as only Push and Clear change the
                ''' two collections, and RunQueries can pair them by index. Both strings go into the
                ''' INSERT text as they are, so values must already be SQL literals.
                ''' </summary>
                Public Sub Push(ByVal pListColPart As String, ByVal pValuePart As String)
                    Dim U As Integer = InsertListColPart.Count
                    InsertListColPart.Add(U, pListColPart)
                    InsertValuesPart.Add(U, pValuePart)
                End Sub

                ''' <summary>
                ''' Replaces text in every queued value list, leaving the column lists untouched. It
                ''' relies on the keys being 0 to Count-1, as Push assigns them.
                ''' </summary>
                Public Sub ReplaceInValues(ByVal pSearch As String, ByVal pReplace As String)
                    For U As Integer = 0 To InsertValuesPart.Count - 1
                        InsertValuesPart.Item(U) = InsertValuesPart.Item(U).Replace(pSearch, pReplace)
                    Next
                End Sub

                ''' <summary>
                ''' Runs a statement without a result on whichever channel Flush selected: the ADO
                ''' connection when one is set, otherwise the DI recordset. The recordset is created
                ''' from SBOTools.SBOcomp only if it is still Nothing. Flush(Company) creates it
                ''' from the chosen company first, so that fallback is not reached from there.
                ''' </summary>
                Private Sub RunQuery(ByVal pReqSql As String)
                    SBOTools.AddLog("RunQuery : " & pReqSql, 5)
                    If RunQuery_ADOcnSBO Is Nothing Then
                        If RunQuery_Tb Is Nothing Then RunQuery_Tb = SBOTools.SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
                        RunQuery_Tb.DoQuery(pReqSql)
                    Else
                        RunQuery_ADOcnSBO.Execute(pReqSql)
                    End If
                End Sub

                ''' <summary>
                ''' Returns the first column of the first row, or an empty string when the query
                ''' yields no row. The ADO branch also turns a database null into an empty string.
                ''' RunQueries uses this to read the current highest Code.
                ''' </summary>
                Private Function GetSelect(ByVal pReqSql As String) As String
                    If RunQuery_ADOcnSBO Is Nothing Then
                        If RunQuery_Tb Is Nothing Then RunQuery_Tb = SBOTools.SBOcomp.GetBusinessObject(BoObjectTypes.BoRecordset)
                        RunQuery_Tb.DoQuery(pReqSql)
                        If RunQuery_Tb.EoF Then Return ""
                        Return RunQuery_Tb.Fields.Item(0).Value
                    Else
                        RunQuery_ADOTb.Open(pReqSql, RunQuery_ADOcnSBO)
                        If RunQuery_ADOTb.EOF Then Return ""
                        If IsDBNull(RunQuery_ADOTb.Fields(0).Value) Then Return ""
                        Return RunQuery_ADOTb.Fields(0).Value
                    End If
                End Function

                ''' <summary>
                ''' On the IsB1HVersion path, codes are computed in .NET and each row is a separate
                ''' INSERT inside a transaction. Otherwise FlushToReqSql builds one batch that
                ''' numbers the rows in SQL, and that batch is sent in a single call.
                ''' </summary>
                Private Sub RunQueries()
                    If SBOTools.IsB1HVersion Then
                        ' StartedTrans records whether this method opened the transaction, so it
                        ' commits or rolls back only its own. When the DI company is already in a
                        ' transaction, the rows join the caller's transaction, which the caller
                        ' then ends.
                        Dim StartedTrans As Boolean = False
                        Try
                            ' On this path the exclusive lock keeps other writers out between
                            ' reading MAX("Code") and the inserts, so the numbered codes
                            ' cannot collide. The lock lasts until the transaction ends.
                            If RunQuery_ADOcnSBO IsNot Nothing Then
                                RunQuery_ADOcnSBO.BeginTrans()
                                StartedTrans = True
                            ElseIf Not RunQuery_SboComp.InTransaction Then
                                RunQuery_SboComp.StartTransaction()
                                StartedTrans = True
                            End If
                            RunQuery("LOCK TABLE ""@" & Me.TableName & """ IN EXCLUSIVE MODE")
                            ' The cast makes MAX compare numerically, so Code 10 ranks above 9
                            ' even though Code holds text.
                            Dim MaxCode As String = Me.GetSelect("SELECT MAX(cast(""Code"" as Integer)) FROM ""@" & Me.TableName & """")
                            ' Example: a highest Code of 41 gives NextCode 42, and the loop
                            ' assigns 42, 43, … to the queued rows in the order Push received
                            ' them.
                            Dim NextCode As Integer = CInt(xVal(MaxCode) + 1)
                            Dim Req As String
                            For u As Integer = 0 To Me.InsertListColPart.Count - 1
                                ' With CodeFixedSize 8, row u = 1 after NextCode 42 becomes
                                ' 00000043. When CodeFixedSize is 0 or not larger than the digit
                                ' count, PadLeft leaves the number unchanged. The same text fills
                                ' both Code and Name.
                                Dim sCode As String = (NextCode + u).ToString.PadLeft(CodeFixedSize, "0"c)
                                Req = "INSERT INTO ""@" & Me.TableName & """ (""Code"", ""Name"", " & Me.InsertListColPart(u) & ")VALUES ('" & sCode & "', '" & sCode & "', " & Me.InsertValuesPart(u) & ")"
                                Me.RunQuery(Req)
                            Next
                            If StartedTrans Then
                                ' Reset before committing, so a commit that throws does not send
                                ' the Catch block into a second end of the same transaction.
                                StartedTrans = False
                                If RunQuery_ADOcnSBO Is Nothing Then RunQuery_SboComp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit) Else RunQuery_ADOcnSBO.CommitTrans()
                            End If
                        Catch ex As Exception
                            ' Rolls back only a transaction this method began, then rethrows with
                            ' Throw so the original exception and stack reach the caller. Flush
                            ' then skips Clear, so the queued rows remain for another attempt.
                            If StartedTrans Then
                                If RunQuery_ADOcnSBO Is Nothing Then RunQuery_SboComp.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack) Else RunQuery_ADOcnSBO.RollbackTrans()
                            End If
                            Throw
                        End Try
                    Else
                        ' FlushToReqSql empties the queue while building the text, so a failure
                        ' here leaves nothing queued, unlike the other path.
                        RunQuery(FlushToReqSql())
                    End If
                End Sub

                ''' <summary>
                ''' Flushes through the DI API with pSboComp, or with SBOTools.SBOcomp when none is
                ''' given. Setting RunQuery_ADOcnSBO to Nothing is what routes RunQuery and
                ''' GetSelect to the recordset, so it must happen before RunQueries. The queue is
                ''' cleared only after RunQueries returns normally.
                ''' </summary>
                Public Sub Flush(Optional ByVal pSboComp As SAPquadaTec.Company = Nothing)
                    Dim UsedSboComp As SAPquadaTec.Company = CType(IIf(pSboComp Is Nothing, SBOTools.SBOcomp, pSboComp), SAPquadaTec.Company)
                    RunQuery_Tb = UsedSboComp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    RunQuery_SboComp = UsedSboComp
                    RunQuery_ADOcnSBO = Nothing
                    RunQueries()
                    Me.Clear()
                End Sub

                ''' <summary>
                ''' Flushes through the given ADO connection. RunQuery_Tb is dropped so nothing from
                ''' an earlier DI flush is reused, and the transaction on this path is the
                ''' connection's own BeginTrans and CommitTrans.
                ''' </summary>
                Public Sub Flush(ByVal pADOcnSBO As ADODB.Connection)
                    RunQuery_Tb = Nothing
                    RunQuery_ADOcnSBO = pADOcnSBO
                    RunQueries()
                    Me.Clear()
                End Sub

                ''' <summary>
                ''' Chooses the channel by flag: either the shared ADO connection after VerifCnx has
                ''' run on it, or the default company. Both branches end in one of the two overloads
                ''' above.
                ''' </summary>
                Public Sub Flush(ByVal pUseADOcnSBO As Boolean)
                    If pUseADOcnSBO Then
                        SBOTools.ADO.VerifCnx()
                        Flush(SBOTools.ADO.ADOcnSBO)
                    Else
                        Flush(SBOTools.SBOcomp)
                    End If
                End Sub

                Private Function FlushToReqSql() As String
                    Dim sb As New StringBuilder

                    If SBOTools.IsB1HVersion Then
                        ' RunQueries calls this only outside the IsB1HVersion path, since that
                        ' path numbers its codes itself.
                        Throw New Exception("B1H not supported by SBOTools.DI.UserTables.InsertManager.FlushToReqSql")
                    Else
                        sb.Append("Declare @NextCode as integer " & vbCrLf)
                        sb.Append("SELECT @NextCode = coalesce(max(cast(""Code"" as integer)+1),0) from ""@" & Me.TableName & """ " & vbCrLf)
                        ' Avec une taille fixe, le Code est complété de zéros à gauche (taille 8 : 42 → 00000042).
                        Dim sCode As String = If(CodeFixedSize > 0, "right(replicate('0', " & CodeFixedSize & ") + cast(@NextCode as varchar(" & CodeFixedSize & ")), " & CodeFixedSize & ")", "@NextCode")
                        ' The Code expression is repeated inside each VALUES list, so each row
                        ' reads the current @NextCode before the following SELECT increments it.
                        For ul As Integer = 0 To Me.InsertListColPart.Count - 1
                            sb.Append("Insert into ""@" & Me.TableName & """ (""Code"", ""Name"", " & Me.InsertListColPart(ul) & ")")
                            sb.Append("Values (" & sCode & ", " & sCode & ", " & Me.InsertValuesPart(ul) & ")" & vbCrLf)
                            sb.Append("SELECT @NextCode = @NextCode + 1" & vbCrLf)
                        Next
                    End If

                    ' Clears the queue as soon as the text exists, before that text is executed.
                    Me.Clear()

                    Return sb.ToString()
                End Function

                ''' <summary>
                ''' Empties both queued collections together, which keeps their keys aligned for the
                ''' next Push.
                ''' </summary>
                Public Sub Clear()
                    Me.InsertListColPart.Clear()
                    Me.InsertValuesPart.Clear()
                End Sub
            End Class
        End Class

#End Region

#Region "UserFields"

        Public Class UserFields
            ''' <summary>
            ''' Deletes a user field. The numeric FieldID is read from CUFD by table and alias,
            ''' where the alias is the name without the U_ prefix that the messages add. GetByKey
            ''' then loads the metadata object. Any exception in that lookup, including the one
            ''' raised when GetByKey fails, releases the COM object before it is rethrown, and each
            ''' later exit releases it too.
            ''' </summary>
            Public Shared Sub Remove(ByVal pTableID As String, ByVal pZUName As String)
                Dim mUDF As SAPquadaTec.UserFieldsMD = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)

                Try
                    If Not mUDF.GetByKey(pTableID, CInt(SBOTools.GetSelect("SELECT ""FieldID"" FROM ""CUFD"" WHERE ""TableID"" = '" & StrClean(pTableID, False) & "' AND ""AliasID"" = '" & StrClean(pZUName, False) & "'"))) Then Throw New Exception("La ZU " & pTableID & ".U_" & pZUName & " n'est pas accessible pour sa suppression")
                Catch
                    If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                    Throw
                End Try

                ' Remove returns 0 on success. Any other code becomes an exception carrying the
                ' company's last error text.
                If mUDF.Remove <> 0 Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                    Throw New Exception("Erreur lors de la suppression de la ZU " & pTableID & ".U_" & pZUName & " avec le message suivant : " & SBOTools.SBOcomp.GetLastErrorDescription)
                End If

                If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
            End Sub


            ''' <summary>
            ''' Adds pValidValue to a field's valid values unless an entry with the same Value
            ''' already exists. Returns True after a successful Update and an information message
            ''' box, which blocks until dismissed. Returns False when the value was already present.
            ''' A failed lookup or Update throws instead.
            ''' </summary>
            Public Shared Function AddValidValue(ByVal pTableID As String, ByVal pZUName As String, ByVal pValidValue As String, ByVal pDescription As String) As Boolean
                Dim mUDF As SAPquadaTec.UserFieldsMD = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
                Dim lp As SAPquadaTec.ValidValuesMD
                Dim i As Integer
                Dim Found As Boolean

                Try
                    If Not mUDF.GetByKey(pTableID, CInt(SBOTools.GetSelect("SELECT ""FieldID"" FROM ""CUFD"" WHERE ""TableID"" = '" & StrClean(pTableID, False) & "' AND ""AliasID"" = '" & StrClean(pZUName, False) & "'"))) Then Throw New Exception("La ZU " & pTableID & ".U_" & pZUName & " n'est pas accessible pour l'ajout d'une ValidValue")
                Catch
                    If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                    Throw
                End Try

                Found = False
                lp = mUDF.ValidValues
                ' Linear scan: SetCurrentLine moves to each entry so its Value can be compared,
                ' and Exit For stops at the first match.
                For i = 0 To lp.Count - 1
                    lp.SetCurrentLine(i)
                    If lp.Value = pValidValue Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    ' Value and Description are set after Add, for the entry it appends, and are
                    ' written by the Update call below.
                    lp.Add()
                    lp.Value = pValidValue
                    lp.Description = pDescription
                    If mUDF.Update <> 0 Then
                        If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                        Throw New Exception("L'élément '" & pValidValue & "' n'a pas pu être ajouté dans la ZU " & pTableID & ".U_" & pZUName)
                    End If
                    MsgBox("Ajout dans la ZU " & pTableID & ".U_" & pZUName & " de l'élément '" & pValidValue & "'", MsgBoxStyle.Information)
                    If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                    Return True
                End If

                lp = Nothing
                If System.Runtime.InteropServices.Marshal.IsComObject(mUDF) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mUDF)
                Return False
            End Function

            ''' <summary>
            ''' Returns the field's valid values as a Hashtable from FldValue to Descr, read from
            ''' CUFD joined to UFD1. The LEFT JOIN still returns one row for a field with no valid
            ''' values, with both columns empty. Hashtable.Add throws if a value repeats.
            ''' </summary>
            Public Shared Function GetValidValues(ByVal pTableID As String, ByVal pZUName As String) As Hashtable
                Using BOMan As New BusinessObjectManager(Nothing)
                    Dim rsZU As SAPquadaTec.Recordset = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                    rsZU.DoQuery("SELECT T2.""FldValue"" ,T2.""Descr"" FROM CUFD T1 LEFT JOIN UFD1 T2 ON T1.""TableID""=T2.""TableID"" AND T1.""FieldID""=T2.""FieldID"" WHERE T1.""TableID""='" & StrClean(pTableID, False) & "' AND T1.""AliasID""='" & StrClean(pZUName, False) & "'")
                    GetValidValues = New Hashtable
                    While Not rsZU.EoF
                        GetValidValues.Add(rsZU.Fields.Item(0).Value, rsZU.Fields.Item(1).Value)
                        rsZU.MoveNext()
                    End While
                End Using
            End Function

        End Class

#End Region

        ''' <summary>
        ''' Two-way lookup between DI objects and their properties on one side and tables and fields
        ''' on the other. Objects and tables are keyed by plain name. The property and field tables
        ''' use dotted keys: Object.Property maps to a field, and Table.Field maps back to a
        ''' property.
        ''' </summary>
        Public Class DIPropertyDBFieldNameMapping

            Public htDIObject_TableName As New Hashtable
            Public htTableName_DIObject As New Hashtable
            Public htDIObjectProperty_FieldName As New Hashtable
            Public htTableNameFieldName_DIProperty As New Hashtable

            ''' <summary>
            ''' An empty file name leaves the four tables empty, to be filled by LoadFile or through
            ''' the public hashtables.
            ''' </summary>
            Public Sub New(Optional ByVal pFileName As String = "")
                If pFileName <> "" Then Me.LoadFile(pFileName)
            End Sub

            ''' <summary>
            ''' Reads the shape SaveFile writes: an Objects root whose child elements are named
            ''' after each DI object, carry a Table attribute, and hold Property elements that have
            ''' a Name attribute and an Alias child. Keys already present are skipped, so repeated
            ''' loads merge files and the first entry for a key wins.
            ''' </summary>
            Public Sub LoadFile(ByVal pFileName As String)
                Dim DIObjectName As String
                Dim PropertyName As String
                Dim FieldName As String
                Dim TableName As String

                Dim XD As New System.Xml.XmlDocument
                ' The .o1dimap extension marks the compressed, encrypted form. It is decoded as
                ' UTF-16 text, with SBOTools._K passed as the password, before parsing. Any other
                ' file name is parsed as plain XML.
                If pFileName.EndsWith(".o1dimap") Then
                    XD.LoadXml(StrCleanInnerXML(GzFileToStr(pFileName, SBOTools._K), False))
                Else
                    XD.Load(pFileName)
                End If
                For Each xNode As System.Xml.XmlNode In XD.SelectSingleNode("/Objects").ChildNodes
                    DIObjectName = xNode.Name
                    ' An object element without a Table attribute, or a Property without an Alias
                    ' child, yields Nothing here or below, and reading Value or InnerText then
                    ' throws.
                    TableName = xNode.Attributes("Table").Value
                    If Not htDIObject_TableName.ContainsKey(DIObjectName) Then htDIObject_TableName.Add(DIObjectName, TableName)
                    If Not htTableName_DIObject.ContainsKey(TableName) Then htTableName_DIObject.Add(TableName, DIObjectName)
                    For Each xSubNode As System.Xml.XmlNode In xNode.SelectNodes("Property")
                        PropertyName = xSubNode.Attributes("Name").Value
                        FieldName = xSubNode.SelectSingleNode("Alias").InnerText
                        If Not htDIObjectProperty_FieldName.ContainsKey(DIObjectName & "." & PropertyName) Then htDIObjectProperty_FieldName.Add(DIObjectName & "." & PropertyName, FieldName)
                        ' The reverse key uses the field name, so when two properties of one table
                        ' map to the same field, only the first property is kept.
                        If Not htTableNameFieldName_DIProperty.ContainsKey(TableName & "." & FieldName) Then htTableNameFieldName_DIProperty.Add(TableName & "." & FieldName, PropertyName)
                    Next
                Next
            End Sub

            ''' <summary>
            ''' Writes one element per DI object from htDIObject_TableName, and under it every
            ''' property whose key starts with that object name and a dot. The two reverse tables
            ''' are not written, since LoadFile rebuilds them. Each object rescans all property
            ''' keys, so the cost grows with objects times properties.
            ''' </summary>
            Public Sub SaveFile(ByVal pFileName As String)
                Dim DIObjectName As String
                Dim PropertyName As String
                Dim FieldName As String

                Dim XD As New System.Xml.XmlDocument
                XD.LoadXml("<?xml version=""1.0"" encoding=""utf-16""?><Objects></Objects>")
                Dim xNode, xSubNode As System.Xml.XmlNode
                Dim A As System.Xml.XmlAttribute

                For Each sName As String In Me.htDIObject_TableName.Keys
                    DIObjectName = sName
                    xNode = XD.CreateNode(XmlNodeType.Element, DIObjectName, "")
                    A = XD.CreateAttribute("Table")
                    A.Value = Me.htDIObject_TableName.Item(DIObjectName)
                    xNode.Attributes.Append(A)
                    For Each sDIObjectProperty As String In Me.htDIObjectProperty_FieldName.Keys
                        If sDIObjectProperty.StartsWith(DIObjectName & ".") Then
                            ' The property name is the text after the first dot of the key: for
                            ' example, Items.ItemCode gives ItemCode.
                            PropertyName = sDIObjectProperty.Substring(sDIObjectProperty.IndexOf(".") + 1)
                            FieldName = Me.htDIObjectProperty_FieldName.Item(sDIObjectProperty)

                            xSubNode = XD.CreateNode(XmlNodeType.Element, "Property", "")
                            A = XD.CreateAttribute("Name")
                            A.Value = PropertyName
                            xSubNode.Attributes.Append(A)

                            Dim xAlias As System.Xml.XmlNode = XD.CreateNode(XmlNodeType.Element, "Alias", "")
                            xAlias.InnerText = FieldName
                            xSubNode.AppendChild(xAlias)

                            xNode.AppendChild(xSubNode)
                        End If
                    Next
                    XD.SelectSingleNode("Objects").AppendChild(xNode)
                Next
                ' Uses the same extension rule as LoadFile. A .o1dimap file is read back and
                ' parsed right after writing, so a file that cannot be decrypted, decompressed or
                ' parsed throws here. The parsed result is not kept.
                If pFileName.EndsWith(".o1dimap") Then
                    StrToGzFile(StrCleanInnerXML(XD.InnerXml, False), pFileName, SBOTools._K)
                    XD.LoadXml(StrCleanInnerXML(GzFileToStr(pFileName, SBOTools._K), False))
                Else
                    XD.Save(pFileName)
                End If
            End Sub

            ''' <summary>
            ''' Hashtable.Item returns Nothing for an unknown key, so this lookup and the name
            ''' lookups below return Nothing instead of throwing.
            ''' </summary>
            Public Function GetTableName(ByVal pDIObjectName As String) As String
                GetTableName = Me.htDIObject_TableName.Item(pDIObjectName)
            End Function

            ''' <summary>
            ''' Uses the enum member name of pObjectID without its first character as the object
            ''' key; a member named oOrders, for example, maps to Orders. An ID that is not a member
            ''' makes GetName return Nothing, and Substring then throws.
            ''' </summary>
            Public Function GetTableNameFromObjectID(ByVal pObjectID As Integer) As String
                GetTableNameFromObjectID = Me.htDIObject_TableName.Item(System.Enum.GetName(GetType(SAPquadaTec.BoObjectTypes), pObjectID).Substring(1))
            End Function

            Public Function GetDIObjectName(ByVal pTableName As String) As String
                GetDIObjectName = Me.htTableName_DIObject.Item(pTableName)
            End Function

            ''' <summary>
            ''' Builds the same Object.Property key that LoadFile stores.
            ''' </summary>
            Public Function GetDBFieldName(ByVal pDIObjectName As String, ByVal pDIPropertyName As String) As String
                Dim sPos As String = pDIObjectName & "." & pDIPropertyName
                GetDBFieldName = Me.htDIObjectProperty_FieldName.Item(sPos)
            End Function

            ''' <summary>
            ''' Reverse lookup on the Table.Field key. For a field, only the first property loaded
            ''' is found.
            ''' </summary>
            Public Function GetDIPropertyName(ByVal pTableName As String, ByVal pFieldName As String) As String
                Dim sPos As String = pTableName & "." & pFieldName
                GetDIPropertyName = Me.htTableNameFieldName_DIProperty.Item(sPos)
            End Function

            ''' <summary>
            ''' Reads a file written by BytesToGzFile. Without a password it only decompresses. With
            ''' one, it first decrypts the whole file with Triple DES, using a key derived from MD5
            ''' of the password wrapped in fixed marker strings, and then decompresses. This is the
            ''' reverse of the writer, which compresses before encrypting.
            ''' </summary>
            Private Shared Function GzFileToBytes(ByVal pSourceFile As String, Optional ByVal DecryptPassword As String = "") As Byte()
                Dim MyGZipStream As System.IO.Compression.GZipStream = Nothing
                Dim DecompressedContent As Byte()

                Dim MyFileStream As System.IO.FileStream = Nothing
                Dim MyFileInfo As System.IO.FileInfo

                Dim DecompressedContentCount As Integer
                Dim MyEncoder As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")

                Try
                    If DecryptPassword = "" Then
                        'open the file stream
                        MyFileStream = New System.IO.FileStream(pSourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                        'create a gzip stream
                        MyGZipStream = New System.IO.Compression.GZipStream(MyFileStream, System.IO.Compression.CompressionMode.Decompress)
                        MyFileInfo = New System.IO.FileInfo(pSourceFile)
                        ' The starting buffer is 20 times the compressed size plus one byte.
                        ' ReadAllBytesFromStream still grows it if the data expands further and
                        ' trims it to the bytes read, which is why it is passed ByRef and returned
                        ' directly.
                        ReDim DecompressedContent(Convert.ToInt32(MyFileInfo.Length) * 20)
                        DecompressedContentCount = ReadAllBytesFromStream(MyGZipStream, DecompressedContent)
                        If Not MyFileStream Is Nothing Then MyFileStream.Close()
                        If Not MyGZipStream Is Nothing Then MyGZipStream.Close()
                        Return DecompressedContent
                    Else
                        Dim realKey As String = MD5("¨$" & DecryptPassword & "¤ ", False)
                        Dim InitVB As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}
                        ' The key bytes are the characters of the MD5 result, one byte each in
                        ' ISO-8859-1. BytesToGzFile uses the same derivation, which is what lets
                        ' the two sides match.
                        Dim Key As Byte() = MyEncoder.GetBytes(realKey)
                        MyFileStream = New System.IO.FileStream(pSourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                        ' The array bound is the file length, so the array holds length + 1
                        ' elements, and FileContent.Length - 1 below writes exactly the file's
                        ' bytes.
                        Dim FileContent(CInt(MyFileStream.Length)) As Byte
                        MyFileStream.Read(FileContent, 0, CInt(MyFileStream.Length))
                        Dim tripleDesProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider
                        Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform = tripleDesProvider.CreateDecryptor(Key, InitVB)
                        Dim DestinationStream As New System.IO.MemoryStream
                        Dim MyCryptoStream As New System.Security.Cryptography.CryptoStream(DestinationStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)
                        MyCryptoStream.Write(FileContent, 0, FileContent.Length - 1)
                        MyCryptoStream.FlushFinalBlock()
                        ' Rewinds the decrypted data so the GZip stream reads it from the start.
                        DestinationStream.Position = 0
                        MyGZipStream = New System.IO.Compression.GZipStream(DestinationStream, System.IO.Compression.CompressionMode.Decompress)
                        ' A small placeholder: ReadAllBytesFromStream resizes it to at least 4096
                        ' bytes, then to the decompressed size, and this array is what gets
                        ' returned.
                        ReDim FileContent(1)
                        ReadAllBytesFromStream(MyGZipStream, FileContent)
                        MyCryptoStream.Close()
                        MyGZipStream.Close()
                        If Not MyFileStream Is Nothing Then MyFileStream.Close()
                        Return FileContent
                    End If

                Catch ex As Exception
                    ' Closes the file and GZip streams before the exception is rethrown.
                    If Not MyFileStream Is Nothing Then MyFileStream.Close()
                    If Not MyGZipStream Is Nothing Then MyGZipStream.Close()
                    Throw
                End Try
            End Function

            ''' <summary>
            ''' Decodes the bytes as UTF-16 little-endian, matching StrToGzFile, which encodes with
            ''' the same UnicodeEncoding.
            ''' </summary>
            Private Shared Function GzFileToStr(ByVal pSourceFile As String, Optional ByVal DecryptPassword As String = "") As String
                Dim ProcessREQ As New System.Text.UnicodeEncoding
                Return ProcessREQ.GetString(GzFileToBytes(pSourceFile, DecryptPassword))
            End Function

            ''' <summary>
            ''' Reads the GZip stream to its end into buffer. Before each Read, the buffer has at
            ''' least 4096 free bytes past offset i: it starts at 4096 or more and doubles whenever
            ''' the room drops below that. Example: with 4096 bytes, one full read leaves i = 4096,
            ''' so the buffer doubles to 8192. At the end the buffer is cut to the count read (0 for
            ''' an empty stream). i and TotalReadSize always hold the same value.
            ''' </summary>
            Private Shared Function ReadAllBytesFromStream(ByVal stream As System.IO.Compression.GZipStream, ByRef buffer As Byte()) As Integer
                Dim i As Integer = 0
                Dim ReadSize As Integer = 0
                Dim TotalReadSize As Integer = 0
                Const WantedSize As Integer = 4096

                If buffer.Length < WantedSize Then Array.Resize(buffer, WantedSize)

                While True
                    ReadSize = stream.Read(buffer, i, WantedSize)
                    If ReadSize = 0 Then Exit While
                    i += ReadSize
                    TotalReadSize += ReadSize
                    If buffer.Length < i + WantedSize Then Array.Resize(buffer, 2 * buffer.Length)
                End While

                Array.Resize(buffer, TotalReadSize)
                Return TotalReadSize
            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 little-endian without a byte-order mark and writes it
            ''' through BytesToGzFile.
            ''' </summary>
            Private Shared Sub StrToGzFile(ByRef pStr As String, ByVal pDestinationFile As String, Optional ByVal EncryptPassword As String = "")
                Dim ProcessREQ As New System.Text.UnicodeEncoding
                Dim b As Byte() = ProcessREQ.GetBytes(pStr)
                BytesToGzFile(b, pDestinationFile, EncryptPassword)
            End Sub

            ''' <summary>
            ''' Writes pBytes gzip-compressed. When a password is given, it compresses into memory
            ''' first and then encrypts the result with the same key derivation GzFileToBytes uses,
            ''' so only the password branch of that reader can open such a file.
            ''' </summary>
            Private Shared Sub BytesToGzFile(ByRef pBytes() As Byte, ByVal pDestinationFile As String, Optional ByVal EncryptPassword As String = "")
                Dim MyGZipStream As System.IO.Compression.GZipStream = Nothing
                Dim MyEncoder As System.Text.Encoding = System.Text.Encoding.GetEncoding("ISO-8859-1")
                Dim BytesToWrite() As Byte = pBytes
                If EncryptPassword = "" Then
                    Dim FST As FileStream = Nothing
                    FST = New FileStream(pDestinationFile, FileMode.Create, FileAccess.Write, FileShare.Read)
                    MyGZipStream = New System.IO.Compression.GZipStream(FST, System.IO.Compression.CompressionMode.Compress)
                    MyGZipStream.Write(BytesToWrite, 0, BytesToWrite.Length)
                    If Not MyGZipStream Is Nothing Then MyGZipStream.Close()
                    If Not FST Is Nothing Then FST.Close()
                Else
                    Dim realKey As String = MD5("¨$" & EncryptPassword & "¤ ", False)
                    Dim InitVB As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0}
                    Dim oMemStream As New System.IO.MemoryStream
                    MyGZipStream = New System.IO.Compression.GZipStream(oMemStream, System.IO.Compression.CompressionMode.Compress)
                    MyGZipStream.Write(BytesToWrite, 0, BytesToWrite.Length)
                    MyGZipStream.Flush()
                    ' Closing the GZip stream writes its final block into oMemStream. ToArray
                    ' still works on the closed memory stream, so the whole compressed data is
                    ' captured.
                    MyGZipStream.Close()
                    BytesToWrite = oMemStream.ToArray
                    Dim Key As Byte() = MyEncoder.GetBytes(realKey)
                    Dim tripleDesProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider
                    Dim cryptoTransform As System.Security.Cryptography.ICryptoTransform = tripleDesProvider.CreateEncryptor(Key, InitVB)
                    Dim FST As System.IO.FileStream = New System.IO.FileStream(pDestinationFile, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read)
                    Dim MyCryptoStream As New System.Security.Cryptography.CryptoStream(FST, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)
                    MyCryptoStream.Write(BytesToWrite, 0, BytesToWrite.Length)
                    ' FlushFinalBlock adds the padding of the last cipher block before the file is
                    ' closed.
                    MyCryptoStream.FlushFinalBlock()
                    FST.Close()
                    MyCryptoStream.Close()
                    oMemStream.Close()
                End If
            End Sub

        End Class

        Partial Public Class ServiceContracts

            Public Overloads Shared Function CheckInstall(Optional ByVal pAskUserConfirmation As Boolean = True, Optional ByVal pWaitForB1Notif As Boolean = True, Optional ByVal pUseB1ProgressBar As Boolean = True, Optional ByVal pUseB1StatusBar As Boolean = True, Optional ByVal pWinFormProgressBar As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal pWinFormLabel As System.Windows.Forms.Label = Nothing) As Boolean

                ' Runs the generic installer on DI_ServiceContracts.o1umd from the application
                ' directory, passing all the UI options through, and returns its result.
                CheckInstall = SBOTools.CheckInstall(My.Application.Info.DirectoryPath & "\" & "DI_ServiceContracts.o1umd", pAskUserConfirmation, pWaitForB1Notif, pUseB1ProgressBar, pUseB1StatusBar, pWinFormProgressBar, pWinFormLabel)

                ' This runs whatever CheckInstall returned, once the table exists (a refused
                ' installation leaves it missing). The insert happens only when the table is
                ' empty, which makes repeated calls harmless.
                Dim RS As SAPquadaTec.Recordset = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                If SBOTools.UDTExists("OPT1_CTR_STATUS") Then
                    RS.DoQuery("SELECT 1 from ""@OPT1_CTR_STATUS"" ")
                    If RS.EoF Then RS.DoQuery("Insert into ""@OPT1_CTR_STATUS"" (""Code"", ""Name"") values ('1','1')")
                End If
                ' Releases the recordset whether or not the table existed.
                If System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)

            End Function
        End Class

    End Class

#End Region

End Class
