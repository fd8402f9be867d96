' Keeps SBO company data in step in three ways: it copies addresses from a base document onto a
' target document, tracks business objects so their COM references can be released together, and
' collects user metadata definitions (tables, fields, valid values, keys) in a DataSet.
' UpdateAdressesfromBaseDocument works alone and saves the target itself. BusinessObjectManager
' hands out objects from one company and remembers each one until Dispose.
' UserMetaDataDefinitionsManager must first build empty tables from the database schema in its
' constructor. The AddDef_ methods or LoadDefs then fill those tables, and both rely on the table
' and column names that the constructor created.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq
Imports ObsaTix.Objets
Imports SAPquadaTec


Partial Public Class SBOTools

    Partial Public Class DI

        Partial Public Class Documents
            '/// <summary>
            '/// Copy les adresses depuis le documetn de base et met a jour le document de destination
            '/// </summary>
            '/// <param name="pBaseDoc"></param>
            '/// <param name="ptargetDoc"></param>
            '/// <param name="pCheck_billTo"></param>
            '/// <param name="pCheck_ShipTo"></param>
            '/// <returns></returns>
            '/// <remarks></remarks>
            Public Shared Function UpdateAdressesfromBaseDocument(ByRef pBaseDoc As SAPquadaTec.Documents, ByRef ptargetDoc As SAPquadaTec.Documents, Optional ByVal pCheck_billTo As Boolean = True, Optional ByVal pCheck_ShipTo As Boolean = True) As Integer

                ' Both documents are changed in place through their AddressExtension objects. The
                ' target is saved at most once, at the end, and only if one of the checked address
                ' texts differed.
                Dim baseAddressExtension As AddressExtension = pBaseDoc.AddressExtension
                Dim targetAddressExtension As AddressExtension = ptargetDoc.AddressExtension

                ' Becomes True as soon as either checked address text differs, even when the copy
                ' then takes the plain-text branch.
                Dim needUpdate As Boolean = False
                If pCheck_ShipTo Then
                    ' The Address2 text decides whether anything is done. If the texts are equal,
                    ' the ship-to extension fields are not compared and nothing is copied.
                    If pBaseDoc.Address2 <> ptargetDoc.Address2 Then
                        needUpdate = True

                        ' When the base has a ship-to city, the structured ship-to fields are
                        ' copied one by one and the target's Address2 text is not assigned here.
                        ' With an empty city, only the Address2 text is copied.
                        If baseAddressExtension.ShipToCity <> "" Then
                            targetAddressExtension.ShipToAddress2 = baseAddressExtension.ShipToAddress2
                            targetAddressExtension.ShipToAddress3 = baseAddressExtension.ShipToAddress3
                            targetAddressExtension.ShipToBlock = baseAddressExtension.ShipToBlock
                            targetAddressExtension.ShipToBuilding = baseAddressExtension.ShipToBuilding
                            targetAddressExtension.ShipToCity = baseAddressExtension.ShipToCity
                            targetAddressExtension.ShipToCountry = baseAddressExtension.ShipToCountry
                            targetAddressExtension.ShipToCounty = baseAddressExtension.ShipToCounty
                            targetAddressExtension.ShipToGlobalLocationNumber = baseAddressExtension.ShipToGlobalLocationNumber
                            targetAddressExtension.ShipToState = baseAddressExtension.ShipToState
                            targetAddressExtension.ShipToStreet = baseAddressExtension.ShipToStreet
                            targetAddressExtension.ShipToStreetNo = baseAddressExtension.ShipToStreetNo
                            targetAddressExtension.ShipToZipCode = baseAddressExtension.ShipToZipCode
                        Else
                            ' Fallback for a base document whose ship-to extension has no city:
                            ' only the composed address text is carried over.
                            ptargetDoc.Address2 = pBaseDoc.Address2
                        End If
                    End If
                End If
                ' The bill-to side follows the same rules as the ship-to side, keyed on Address
                ' and BillToCity. It is checked independently, so either side or both can trigger
                ' the save.
                If pCheck_billTo Then
                    If pBaseDoc.Address <> ptargetDoc.Address Then
                        needUpdate = True

                        ' A non-empty BillToCity selects the field-by-field copy. Otherwise only
                        ' the Address text is assigned to the target.
                        If baseAddressExtension.BillToCity <> "" Then
                            targetAddressExtension.BillToAddress2 = baseAddressExtension.BillToAddress2
                            targetAddressExtension.BillToAddress3 = baseAddressExtension.BillToAddress3
                            targetAddressExtension.BillToBlock = baseAddressExtension.BillToBlock
                            targetAddressExtension.BillToBuilding = baseAddressExtension.BillToBuilding
                            targetAddressExtension.BillToCity = baseAddressExtension.BillToCity
                            targetAddressExtension.BillToCountry = baseAddressExtension.BillToCountry
                            targetAddressExtension.BillToCounty = baseAddressExtension.BillToCounty
                            targetAddressExtension.BillToGlobalLocationNumber = baseAddressExtension.BillToGlobalLocationNumber
                            targetAddressExtension.BillToState = baseAddressExtension.BillToState
                            targetAddressExtension.BillToStreet = baseAddressExtension.BillToStreet
                            targetAddressExtension.BillToStreetNo = baseAddressExtension.BillToStreetNo
                            targetAddressExtension.BillToZipCode = baseAddressExtension.BillToZipCode
                        Else
                            ' Only the text is copied in this branch; the target's bill-to
                            ' extension fields keep their previous values.
                            ptargetDoc.Address = pBaseDoc.Address
                        End If

                    End If
                End If

                ' Example: if only Address2 differs and Update returns 0, the function returns 0.
                ' Any non-zero Update result becomes -1. When nothing differed, Update is not
                ' called and 0 is returned.
                If needUpdate = True Then
                    If ptargetDoc.Update() <> 0 Then
                        Return -1
                    End If
                End If

                ' 0 covers both "saved successfully" and "nothing to save"; callers cannot tell
                ' these apart from the return value.
                Return 0
            End Function

            ''' <summary>
            ''' Private enum with the values Add = 0 and Update = 1, visible only inside Documents.
            ''' </summary>
            Private Enum enumAddOrUpdateMethode As Integer
                Add = 0
                Update = 1
            End Enum
        End Class

        '/// <summary>
        '/// Gestion du PooLing des objets utilisés par l'application
        '/// </summary>
        '/// <remarks></remarks>
        Public Class BusinessObjectManager
            Implements IDisposable

            ''' <summary>
            ''' Set after the first Dispose call, so a second call skips the release loop.
            ''' </summary>
            Private disposedValue As Boolean = False        ' Pour détecter les appels redondants
            ''' <summary>
            ''' Holds every object returned by GetBusinessObject, in the order requested, so Dispose
            ''' can release them all.
            ''' </summary>
            Private ColObject As New Collection
            ''' <summary>
            ''' Company used to create every object handed out by this manager; it is never released
            ''' by Dispose.
            ''' </summary>
            Private Sbocomp As SAPquadaTec.Company

            ''' <summary>
            ''' Releases each collected object that is a COM object. The disposing flag is not
            ''' consulted, so the same release loop runs whatever the caller passes.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    For Each ObjIterator As Object In Me.ColObject
                        Try
                            ' Each release is wrapped in its own Try, so an object that fails to
                            ' release does not stop the remaining ones from being released.
                            ' Non-COM entries are skipped.
                            If System.Runtime.InteropServices.Marshal.IsComObject(ObjIterator) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ObjIterator)
                        Catch ex As Exception

                        End Try

                    Next

                End If
                ' Set even on the first pass, after the loop, so repeated Dispose calls do
                ' nothing.
                Me.disposedValue = True
            End Sub


            ''' <summary>
            ''' The object is stored before it is returned, so the caller gets a reference that
            ''' Dispose will later release. It must not be used after the manager is disposed.
            ''' </summary>
            Public Function GetBusinessObject(ByVal Obj As SAPquadaTec.BoObjectTypes) As Object
                Dim ObjReturn As Object = Me.Sbocomp.GetBusinessObject(Obj)
                Me.ColObject.Add(ObjReturn)
                Return ObjReturn
            End Function

            ''' <summary>
            ''' With no company argument, the shared SBOTools.SBOcomp is used, which must already be
            ''' set when the manager is created.
            ''' </summary>
            Public Sub New(Optional ByRef pSbocomp As SAPquadaTec.Company = Nothing)
                If pSbocomp Is Nothing Then
                    Me.Sbocomp = Global.LorriNo.SBOTools.SBOcomp
                Else
                    Me.Sbocomp = pSbocomp
                End If
            End Sub

            ' Ce code est ajouté par Visual Basic pour implémenter correctement le modèle Pattern pour les objets jetables.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Ne modifiez pas ce code. Mettez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
                Dispose(True)
                ' Dispose(True) does all the cleanup, so finalization is suppressed.
                GC.SuppressFinalize(Me)
            End Sub

        End Class

        '/// <summary>
        '/// Mettre à jour les MetaData
        '/// </summary>
        '/// <remarks></remarks>
        Partial Public Class UserMetaDataDefinitionsManager

            ''' <summary>
            ''' Holds the five tables OUTB, CUFD, UFD1, OUKD and UKD1, whose columns come from the
            ''' database in Init_ds. Every AddDef_ method and LoadDefs look up these tables by name.
            ''' </summary>
            Public ds As DataSet = Nothing
            Public ColTablesToCreate As New Collection
            Public ColFieldsToCreate As New Collection
            Public ColIndexsToCreate As New Collection

            ''' <summary>
            ''' Appends one OUTB row built from the table definition object. Columns not assigned
            ''' here keep their DataTable defaults.
            ''' </summary>
            Public Sub AddDef_UserTableMD(ByRef SBOudt As SAPquadaTec.UserTablesMD)
                Dim DTable As DataTable = Me.ds.Tables("OUTB")
                Dim DRow As DataRow = DTable.NewRow
                With SBOudt
                    DRow("TableName") = .TableName
                    DRow("Descr") = .TableDescription
                    ' The table type enum is stored as its integer value.
                    DRow("ObjectType") = CInt(SBOudt.TableType)
                    ' Reading Archivable is guarded. Any exception while reading or converting it
                    ' records "N" instead of aborting the row.
                    Try
                        DRow("Archivable") = IIf(.Archivable = SAPquadaTec.BoYesNoEnum.tYES, "Y", "N")
                    Catch ex As Exception
                        DRow("Archivable") = "N"
                    End Try

                End With
                DTable.Rows.Add(DRow)
            End Sub

            ''' <summary>
            ''' Appends one CUFD row for the field and one UFD1 row for each non-empty valid value,
            ''' linked by TableID and FieldID.
            ''' </summary>
            Public Sub AddDef_UserFieldMD(ByRef SBOudf As SAPquadaTec.UserFieldsMD)
                Dim DTable As DataTable = Me.ds.Tables("CUFD")
                Dim DtableVV As DataTable = Me.ds.Tables("UFD1")
                Dim DRow As DataRow
                Dim DRowVV As DataRow
                Dim i As Integer
                DRow = DTable.NewRow
                With SBOudf
                    DRow("TableID") = .TableName
                    ' FieldID is the CUFD row count before this row is added, so it numbers fields
                    ' across all tables in the DataSet. Example: with two rows already present,
                    ' including rows from LoadDefs, the new field gets FieldID 2.
                    DRow("FieldID") = DTable.Rows.Count
                    DRow("AliasID") = .Name
                    DRow("Descr") = .Description
                    ' Field types other than the five listed leave TypeID unassigned.
                    Select Case .Type
                        Case SAPquadaTec.BoFieldTypes.db_Alpha
                            DRow("TypeID") = "A"
                        Case SAPquadaTec.BoFieldTypes.db_Date
                            DRow("TypeID") = "D"
                        Case SAPquadaTec.BoFieldTypes.db_Float
                            DRow("TypeID") = "B"
                        Case SAPquadaTec.BoFieldTypes.db_Memo
                            DRow("TypeID") = "M"
                        Case SAPquadaTec.BoFieldTypes.db_Numeric
                            DRow("TypeID") = "N"
                    End Select
                    'Liste des EditTypes
                    '     Column
                    'No value, any value is acceptable
                    '#
                    'Only numbers, no sign
                    '?,
                    'Alphabetic Acharacters (A,B,C...) and numbers
                    '%[SMC]
                    'Percents
                    '$, &, /
                    'Money (the number will be formatted according to the symbol defined in the Regional Settings...
                    'I
                    'Integers
                    ','
                    'Comma separated numbers, e.g. 12,345,678
                    'B-[999]-[999]-[B999]
                    'Button used as a hyperlink to launch the Business Partner's web page...
                    'M
                    'Multi-line free text
                    'P
                    'Price
                    'T
                    'Time
                    'R
                    'Rate
                    'S
                    'SUM

                    Select Case .SubType
                        ' Maps each field subtype to a one-character EditType code. A subtype not
                        ' listed leaves EditType unassigned.
                        Case SAPquadaTec.BoFldSubTypes.st_None
                            DRow("EditType") = ""
                        Case SAPquadaTec.BoFldSubTypes.st_Address
                            DRow("EditType") = "?"
                        Case SAPquadaTec.BoFldSubTypes.st_Quantity
                            DRow("EditType") = "Q"
                        Case SAPquadaTec.BoFldSubTypes.st_Percentage
                            DRow("EditType") = "%"
                        Case SAPquadaTec.BoFldSubTypes.st_Image
                            DRow("EditType") = "I"
                        Case SAPquadaTec.BoFldSubTypes.st_Link
                            DRow("EditType") = "B"
                        Case SAPquadaTec.BoFldSubTypes.st_Measurement
                            DRow("EditType") = "M"
                        Case SAPquadaTec.BoFldSubTypes.st_Phone
                            DRow("EditType") = "#"
                        Case SAPquadaTec.BoFldSubTypes.st_Price
                            DRow("EditType") = "P"
                        Case SAPquadaTec.BoFldSubTypes.st_Time
                            DRow("EditType") = "T"
                        Case SAPquadaTec.BoFldSubTypes.st_Rate
                            DRow("EditType") = "R"
                        Case SAPquadaTec.BoFldSubTypes.st_Sum
                            DRow("EditType") = "S"
                    End Select


                    ' Size, edit size, default value and linked table are copied unchanged.
                    ' Mandatory becomes "Y" or "N".
                    DRow("SizeID") = .Size
                    DRow("EditSize") = .EditSize
                    DRow("Dflt") = .DefaultValue
                    DRow("NotNull") = IIf(.Mandatory = SAPquadaTec.BoYesNoEnum.tYES, "Y", "N")
                    DRow("RTable") = .LinkedTable
                End With
                DTable.Rows.Add(DRow)
                ' Valid values are read by moving the collection's current line. Entries with an
                ' empty Value are skipped.
                With SBOudf.ValidValues
                    For i = 0 To .Count - 1
                        .SetCurrentLine(i)
                        If .Value <> "" Then
                            DRowVV = DtableVV.NewRow
                            ' The CUFD row's keys are reused, so each valid value points back to
                            ' its field.
                            DRowVV("TableID") = DRow("TableID")
                            DRowVV("FieldID") = DRow("FieldID")
                            ' IndexID is the position in the source list, not a count of written
                            ' rows. Example: if entry 0 is blank and entry 1 holds "A", the row
                            ' for "A" gets IndexID 1, leaving a gap at 0.
                            DRowVV("IndexID") = i
                            DRowVV("FldValue") = .Value
                            DRowVV("Descr") = .Description
                            DtableVV.Rows.Add(DRowVV)
                        End If
                    Next
                End With
            End Sub

            ''' <summary>
            ''' Appends one OUKD row for the key and one UKD1 row for each key element, tied
            ''' together by TableName and KeyId.
            ''' </summary>
            Public Sub AddDef_UserKeysMD(ByRef SBOudk As SAPquadaTec.UserKeysMD)
                Dim DTable As DataTable = Me.ds.Tables("OUKD")
                Dim DTableCol As DataTable = Me.ds.Tables("UKD1")
                Dim DRow As DataRow
                Dim DRowCol As DataRow
                Dim iCol As Integer
                DRow = DTable.NewRow
                With SBOudk
                    ' KeyId is the OUKD row count before the add, numbering keys across all tables
                    ' in the DataSet, starting at 0 for an empty table.
                    DRow("KeyId") = DTable.Rows.Count
                    DRow("TableName") = .TableName
                    DRow("KeyName") = .KeyName
                    DRow("UniqueKey") = IIf(.Unique = SAPquadaTec.BoYesNoEnum.tYES, "Y", "N")
                    ' The key row is added before the element loop, but the element rows read
                    ' KeyId from the DRow variable, so the order is not required for that.
                    DTable.Rows.Add(DRow)
                End With

                With SBOudk.Elements
                    ' SubKeyId is the element's position. Example: a key on two columns yields
                    ' SubKeyId 0 and 1.
                    For iCol = 0 To .Count - 1
                        .SetCurrentLine(iCol)
                        DRowCol = DTableCol.NewRow
                        DRowCol("TableName") = SBOudk.TableName
                        DRowCol("KeyId") = DRow("KeyId")
                        DRowCol("SubKeyId") = iCol
                        DRowCol("ColAlias") = .ColumnAlias
                        DTableCol.Rows.Add(DRowCol)
                    Next
                End With
            End Sub

            ''' <summary>
            ''' The DataSet is ready right after construction, so SBOTools.SBOcomp must be connected
            ''' before this class is created.
            ''' </summary>
            Public Sub New()
                Init_ds()
            End Sub

            ''' <summary>
            ''' Each "WHERE 1=2" query returns no rows but still carries the columns, so each
            ''' DataTable starts empty with the database's column set and types. That lets LoadDefs
            ''' test column names and DateTime types.
            ''' </summary>
            Private Sub Init_ds()
                Dim DTable As DataTable
                ' One recordset is reused for all five queries and released once at the end.
                Dim RS As SAPquadaTec.Recordset = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                Me.ds = New DataSet
                RS.DoQuery("SELECT * FROM OUTB WHERE 1=2")
                DTable = SBOTools.RecordsetToDatatable(RS)
                DTable.TableName = "OUTB"
                Me.ds.Tables.Add(DTable)
                RS.DoQuery("SELECT * FROM CUFD WHERE 1=2")
                DTable = SBOTools.RecordsetToDatatable(RS)
                DTable.TableName = "CUFD"
                Me.ds.Tables.Add(DTable)
                RS.DoQuery("SELECT * FROM UFD1 WHERE 1=2")
                DTable = SBOTools.RecordsetToDatatable(RS)
                DTable.TableName = "UFD1"
                Me.ds.Tables.Add(DTable)
                RS.DoQuery("SELECT * FROM OUKD WHERE 1=2")
                DTable = SBOTools.RecordsetToDatatable(RS)
                DTable.TableName = "OUKD"
                Me.ds.Tables.Add(DTable)
                RS.DoQuery("SELECT * FROM UKD1 WHERE 1=2")
                DTable = SBOTools.RecordsetToDatatable(RS)
                DTable.TableName = "UKD1"
                Me.ds.Tables.Add(DTable)
                ' If an earlier query or conversion throws, this release is not reached.
                If System.Runtime.InteropServices.Marshal.IsComObject(RS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(RS)
            End Sub

            '/// <summary>
            '/// Chargement des définitions
            '/// </summary>
            '/// <param name="pFileName">Fichier issu de la matrice de gestion des formats</param>
            '/// <remarks></remarks>
            Public Sub LoadDefs(ByVal pFileName As String)
                ' Reads a UTF-8 file of lines split on ";" by StrSplitWithDblQuote. A TABLE line
                ' sets the column order, and later lines whose first field names one of the five
                ' tables add one row each.
                Dim l As String
                Dim p() As String
                Dim ix As Integer
                ' The reader is opened before the Try, so a missing file throws here and nothing
                ' needs closing.
                Dim st As StreamReader = New StreamReader(pFileName, System.Text.Encoding.UTF8)
                Dim DMap As Hashtable = Nothing
                Dim drow As DataRow
                Dim dtable As DataTable
                Try
                ' Every line is read to the end of the file; no line stops the loop early.
                While st.EndOfStream = False
                    l = st.ReadLine()
                    ' Every raw line is logged at level 6 before it is parsed.
                    LorriNo.SBOTools.AddLog("SBOTools.UserMetaDataDefinitionsManager.LoadDefs : " & l, 6)
                    p = StrSplitWithDblQuote(l, ";")
                    ' Lines with fewer than five fields are ignored, including a TABLE header with
                    ' fewer than four column names.
                    If p.Length > 4 Then
                        Select Case p(0)
                            ' Builds the map from field position to column name. Example:
                            ' "TABLE;TableName;Descr;ObjectType;Archivable" maps "1" to TableName
                            ' through "4" to Archivable. A later TABLE line replaces the map. A
                            ' data line seen before any TABLE line finds DMap Nothing and throws.
                            Case "TABLE"
                                ' on mémorise l'ordre des champs
                                DMap = New Hashtable
                                For ix = 1 To p.Length - 1
                                    DMap.Add(ix.ToString, p(ix))
                                Next
                            ' Example: with the header above, "OUTB;T1;My table;0;N" adds an OUTB
                            ' row with TableName "T1", Descr "My table", ObjectType "0" and
                            ' Archivable "N".
                            Case "OUTB"
                                dtable = ds.Tables("OUTB")
                                ' The row is added to the table before its values are set, so a
                                ' failing assignment leaves a partly filled row in the table.
                                drow = dtable.Rows.Add()
                                For ix = 1 To p.Length - 1
                                    ' Mapped names that are not columns of this table are skipped,
                                    ' so one header can serve several tables.
                                    If dtable.Columns.Contains(DMap(ix.ToString)) Then
                                        ' DateTime columns are filled through Str2DateFr; other
                                        ' values are assigned as strings and left to the column
                                        ' type's conversion.
                                        If dtable.Columns.Item(DMap(ix.ToString)).DataType Is GetType(DateTime) Then
                                            drow.Item(DMap(ix.ToString)) = Str2DateFr(p(ix))
                                        Else
                                            drow.Item(DMap(ix.ToString)) = p(ix)
                                        End If
                                    End If
                                Next
                            ' Same position-to-column mapping as OUTB, applied to CUFD.
                            Case "CUFD"
                                dtable = ds.Tables("CUFD")
                                drow = dtable.Rows.Add()
                                For ix = 1 To p.Length - 1
                                    If dtable.Columns.Contains(DMap(ix.ToString)) Then
                                        If dtable.Columns.Item(DMap(ix.ToString)).DataType Is GetType(DateTime) Then
                                            drow.Item(DMap(ix.ToString)) = Str2DateFr(p(ix))
                                        Else
                                            drow.Item(DMap(ix.ToString)) = p(ix)
                                        End If
                                    End If
                                Next
                            ' Same mapping, applied to UFD1.
                            Case "UFD1"
                                dtable = ds.Tables("UFD1")
                                drow = dtable.Rows.Add()
                                For ix = 1 To p.Length - 1
                                    If dtable.Columns.Contains(DMap(ix.ToString)) Then
                                        If dtable.Columns.Item(DMap(ix.ToString)).DataType Is GetType(DateTime) Then
                                            drow.Item(DMap(ix.ToString)) = Str2DateFr(p(ix))
                                        Else
                                            drow.Item(DMap(ix.ToString)) = p(ix)
                                        End If
                                    End If
                                Next
                            ' Same mapping, applied to OUKD.
                            Case "OUKD"
                                dtable = ds.Tables("OUKD")
                                drow = dtable.Rows.Add()
                                For ix = 1 To p.Length - 1
                                    If dtable.Columns.Contains(DMap(ix.ToString)) Then
                                        If dtable.Columns.Item(DMap(ix.ToString)).DataType Is GetType(DateTime) Then
                                            drow.Item(DMap(ix.ToString)) = Str2DateFr(p(ix))
                                        Else
                                            drow.Item(DMap(ix.ToString)) = p(ix)
                                        End If
                                    End If
                                Next
                            ' Same mapping, applied to UKD1. Any other first field adds nothing.
                            Case "UKD1"
                                dtable = ds.Tables("UKD1")
                                drow = dtable.Rows.Add()
                                For ix = 1 To p.Length - 1
                                    If dtable.Columns.Contains(DMap(ix.ToString)) Then
                                        If dtable.Columns.Item(DMap(ix.ToString)).DataType Is GetType(DateTime) Then
                                            drow.Item(DMap(ix.ToString)) = Str2DateFr(p(ix))
                                        Else
                                            drow.Item(DMap(ix.ToString)) = p(ix)
                                        End If
                                    End If
                                Next

                        End Select
                    End If
                End While
                Finally
                ' The reader is closed even when parsing or a row assignment throws; the exception
                ' still reaches the caller.
                st.Close()
                End Try

            End Sub
        End Class
    End Class
End Class
