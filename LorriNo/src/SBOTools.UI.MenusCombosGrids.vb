' Fills SAP Business One UI combo boxes and grid combo columns from SQL query results, reads and
' sets grid column state, and loads a UI DataTable from a query. Combo boxes can be filled two
' ways. The XML path runs the query on a shared ADO connection, builds one batch-actions document
' and sends it with LoadBatchActions. The inline path runs a DI Recordset and adds values one at a
' time. The UDF variants only build a CUFD/UFD1 query and hand it to those loaders. The DataTable
' wrapper keeps a SAP DataTable plus optional per-column type overrides; ExecuteQuery fills it
' directly or through ADO, and CopyFrom serializes rows into DataTable XML and loads it.
Imports System.Text
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

Imports System.Xml
Imports System.Data.SqlClient
Imports System.ComponentModel

Imports ObsaTix
Imports ObsaTix.Objets
Imports ObsaTix.ADOTools
Imports ObsaTix.clsChrono
Imports ObsaTix.clsZip
Imports ObsaTix.clsCrypt
Imports SAPquadaTec

Partial Public Class SBOTools
    Partial Public Class UI
        Partial Public Class Menus
            ''' <summary>
            ''' Active un menu
            ''' </summary>
            ''' <param name="pParentMenu">Collection menus Menus.Item(ByVal Item As Object)</param>
            ''' <param name="pMenuUID">ex : Xpert.Security.MenuID</param>
            ''' <param name="pEnabledFlag"></param>
            ''' <param name="pNoCheckIfExists">Mettre a TRUE pour ne pas vérifier l'existance du menu avant de l'activer (Pour gagner du temps)</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub Enable(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuUID As String, ByVal pEnabledFlag As Boolean, Optional ByVal pNoCheckIfExists As Boolean = False)
                ' A missing parent collection turns the call into a no-op instead of an error.
                If pParentMenu Is Nothing Then Exit Sub
                ' OrElse short-circuits, so Exists is never called when pNoCheckIfExists is True;
                ' the Item lookup then runs on the UID as given.
                If pNoCheckIfExists OrElse Exists(pParentMenu, pMenuUID) Then
                    pParentMenu.Item(pMenuUID).Enabled = pEnabledFlag
                End If
            End Sub
        End Class
        ''' <summary>
        ''' Combo box loaders: the ByXML methods address the control by form and item UID, while the
        ''' ByInLine methods take the ComboBox object itself.
        ''' </summary>
        Public Class ComboBox
            ''' <summary>
            ''' Charge les valeurs d'une combobox avec le resultat d'une requete
            ''' </summary>
            ''' <param name="pFormUID">IID du Formulaire</param>
            ''' <param name="pItemUID">UID de la combobox</param>
            ''' <param name="pReqSql">Requete Sql qui retourne OBLIGATOIREMENT 2 champs</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadValidValuesByXML(ByVal pFormUID As String, ByVal pItemUID As String, ByVal pReqSql As String, Optional ByVal pAppend As Boolean = False)
                ' Static: the connection is opened on the first call and again whenever the company
                ' database changes; the calls in between share it.
                Static bc As ADODB.Connection
                Static bcCompanyDB As String = ""
                Dim bVal1, bVal2 As String
                Dim bHas2Fields As Boolean = False

                If bc Is Nothing OrElse bcCompanyDB <> SBOcomp.CompanyDB Then
                    bc = GetADOcnx()
                    bcCompanyDB = SBOcomp.CompanyDB
                End If
                ' The recordset is obtained before the Try, so a failing Execute leaves nothing
                ' for the Finally block to close.
                Dim brs As ADODB.Recordset = bc.Execute(pReqSql)
                Try
                ' A one-column query is accepted: the single value then serves as both the stored
                ' value and the description.
                bHas2Fields = (brs.Fields.Count > 1)

                ' The control is reached through the live form's item Specific; with pAppend True
                ' the existing values stay and the batch adds after them.
                If Not pAppend Then Clear(SBOforms.Item(pFormUID).Items().Item(pItemUID).Specific)

                ' The document nests Application, forms update, form, items update, item and
                ' specific ValidValues add; the appends after the loop close these elements in
                ' exactly the reverse order.
                Dim bXMLBatch As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-16"" ?><Application>")
                bXMLBatch.Append("<forms><action type=""update"">")
                bXMLBatch.Append("<form uid=""" & pFormUID & """>")
                bXMLBatch.Append("<items><action type=""update"">")
                bXMLBatch.Append("<item uid=""" & pItemUID & """>")
                bXMLBatch.Append("<specific><ValidValues><action type=""add"">")

                While Not brs.EOF
                    ' Field 0 is the stored value and field 1, when present, the shown
                    ' description.
                    bVal1 = GetStr(brs.Fields(0).Value, False)
                    If bHas2Fields Then
                        bVal2 = GetStr(brs.Fields(1).Value, False)
                    Else
                        bVal2 = GetStr(brs.Fields(0).Value, False)
                    End If
                    ' Each row becomes one ValidValue element, with both strings passed through
                    ' StrCleanXML before being placed inside the attribute quotes.
                    bXMLBatch.Append("<ValidValue value=""" & StrCleanXML(bVal1) & """ description=""" & StrCleanXML(bVal2) & """ />")
                    brs.MoveNext()
                End While

                bXMLBatch.Append("</action></ValidValues></specific>")
                bXMLBatch.Append("</item>")
                bXMLBatch.Append("</action></items>")
                bXMLBatch.Append("</form>")
                bXMLBatch.Append("</action></forms>")
                bXMLBatch.Append("</Application>")

                ' The whole list goes to the client in a single call, rather than one
                ' ValidValues.Add per row as in LoadValidValuesByInLine.
                UI.SBOApp.LoadBatchActions(bXMLBatch.ToString)
                Dim bRetour As String = UI.SBOApp.GetLastBatchResults

                ' Success is recognised only by the empty errors element after spaces are removed,
                ' so "<result> <errors /> </result>" becomes "<result><errors/></result>" and
                ' passes; only spaces are stripped, and any other result text goes to the error
                ' branch.
                If Not bRetour.Replace(" ", "").Contains("<result><errors/></result>") Then
                    ' The XML that was sent is written to the temp folder, named after the item
                    ' UID via CleanNomChamp, before the batch result is raised in the exception
                    ' message.
                    FileWrite(My.Computer.FileSystem.SpecialDirectories.Temp & "\dbg_LoadValidValues_" & CleanNomChamp(pItemUID) & ".xml", bXMLBatch.ToString, False, False, Nothing)
                    Throw New Exception("Une erreur s'est produite lors du chargement des valeurs de la combobox " & pItemUID & vbNewLine & vbNewLine & "Détails : " & vbNewLine & bRetour)
                End If
                Finally
                    ' The recordset is closed only when its State has the open bit set; the shared
                    ' static connection stays open for later calls.
                    If (brs.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then brs.Close()
                End Try
            End Sub
            ''' <summary>
            ''' Charge les valeurs d'une combobox UDF
            ''' </summary>
            ''' <param name="pFormUID">IID du Formulaire</param>
            ''' <param name="pItemUID">UID de la combobox</param>
            ''' <param name="pTableID">Table concenées par l'UDF</param>
            ''' <param name="pZUName">Alias de l'UDF</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadUDFValidValuesByXML(ByVal pFormUID As String, ByVal pItemUID As String, ByVal pTableID As String, ByVal pZUName As String, Optional ByVal pAppend As Boolean = False)
                ' The query selects FldValue and Descr for the field matched by table ID and
                ' alias; with the LEFT JOIN, a field that has no entries in UFD1 still yields one
                ' row whose two values are null. Both parameters go through StrClean before being
                ' placed inside the quotes.
                LoadValidValuesByXML(pFormUID, pItemUID, "SELECT T2.""FldValue"" ,T2.""Descr"" FROM CUFD T1 LEFT JOIN UFD1 T2 ON T1.""TableID""=T2.""TableID"" AND T1.""FieldID""=T2.""FieldID"" WHERE T1.""TableID""='" & StrClean(pTableID, False) & "' AND T1.""AliasID""='" & StrClean(pZUName, False) & "'", pAppend)
            End Sub

            ''' <summary>
            ''' Charge les valeurs d'une combobox avec le resultat d'une requete
            ''' </summary>
            ''' <param name="pCB">ComboBox</param>
            ''' <param name="pReqSql">Requete Sql qui retourne OBLIGATOIREMENT 2 champs</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadValidValuesByInLine(ByVal pCB As SAPbouiCOM.ComboBox, ByVal pReqSql As String, Optional ByVal pAppend As Boolean = False)
                Dim bVal1, bVal2 As String
                ' The DI Recordset is a COM object; the Finally block releases it whether the
                ' query succeeds or throws.
                Dim brs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                Try
                Dim bHas2Fields As Boolean = False

                brs.DoQuery(pReqSql)
                bHas2Fields = (brs.Fields.Count > 1)

                ' With pAppend False the combo is emptied first, so the result replaces the list;
                ' with True the rows are added after the existing values.
                If Not pAppend Then Clear(pCB)

                While Not brs.EoF
                    bVal1 = brs.Fields.Item(0).Value
                    If bHas2Fields Then
                        bVal2 = brs.Fields.Item(1).Value
                    Else
                        bVal2 = brs.Fields.Item(0).Value
                    End If
                    ' Values are added one call per row; no batch result is checked here, so a
                    ' failing Add surfaces as an exception from the COM call.
                    pCB.ValidValues.Add(bVal1, bVal2)
                    brs.MoveNext()
                End While
                Finally
                    ' ReleaseComObject frees the recordset right away instead of leaving it until
                    ' garbage collection.
                    If Marshal.IsComObject(brs) Then Marshal.ReleaseComObject(brs)
                End Try
            End Sub
            ''' <summary>
            ''' Charge les valeurs d'une combobox UDF
            ''' </summary>
            ''' <param name="pCB">ComboBox</param>
            ''' <param name="pTableID">Table concenées par l'UDF</param>
            ''' <param name="pZUName">Alias de l'UDF</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadUDFValidValuesByInLine(ByVal pCB As SAPbouiCOM.ComboBox, ByVal pTableID As String, ByVal pZUName As String, Optional ByVal pAppend As Boolean = False)
                ' The same UDF valid-values query as LoadUDFValidValuesByXML, routed through the
                ' inline loader for a ComboBox object.
                LoadValidValuesByInLine(pCB, "SELECT T2.""FldValue"" ,T2.""Descr"" FROM CUFD T1 LEFT JOIN UFD1 T2 ON T1.""TableID""=T2.""TableID"" AND T1.""FieldID""=T2.""FieldID"" WHERE T1.""TableID""='" & StrClean(pTableID, False) & "' AND T1.""AliasID""='" & StrClean(pZUName, False) & "'", pAppend)
            End Sub
            ''' <summary>
            ''' Both combo loaders call this when pAppend is False; the removal itself is done by
            ''' SBOTools._ClearCombo.
            ''' </summary>
            Public Overloads Shared Sub Clear(ByVal pCB As SAPbouiCOM.ComboBox)
                SBOTools._ClearCombo(pCB)
            End Sub

        End Class
        ''' <summary>
        ''' Grid helpers for combo columns, collapse levels of grouped rows, editability and column
        ''' widths.
        ''' </summary>
        Public Class Grid
            ''' <summary>
            ''' Charge les valeurs d'une colonne de type combobox depuis le resultat d'une requete  
            ''' </summary>
            ''' <param name="pCB">ComboBox</param>
            ''' <param name="pReqSql">Requete Sql qui retourne OBLIGATOIREMENT 2 champs</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadValidValuesByInLine(ByVal pCB As SAPbouiCOM.ComboBoxColumn, ByVal pReqSql As String, Optional ByVal pAppend As Boolean = False)
                Dim bVal1, bVal2 As String
                ' Same flow as ComboBox.LoadValidValuesByInLine, but for a grid ComboBoxColumn,
                ' which is why clearing goes through ClearComboBoxColumn instead of Clear.
                Dim brs As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                Try
                Dim bHas2Fields As Boolean = False

                brs.DoQuery(pReqSql)
                bHas2Fields = (brs.Fields.Count > 1)

                If Not pAppend Then ClearComboBoxColumn(pCB)

                While Not brs.EoF
                    bVal1 = brs.Fields.Item(0).Value
                    If bHas2Fields Then
                        bVal2 = brs.Fields.Item(1).Value
                    Else
                        bVal2 = brs.Fields.Item(0).Value
                    End If
                    pCB.ValidValues.Add(bVal1, bVal2)
                    brs.MoveNext()
                End While
                Finally
                    If Marshal.IsComObject(brs) Then Marshal.ReleaseComObject(brs)
                End Try
            End Sub
            ''' <summary>
            ''' Charge les valeurs d'une colonne de type combobox UDF depuis le resultat d'une requete  
            ''' </summary>
            ''' <param name="pCB">ComboBox</param>
            ''' <param name="pTableID">Table concenées par l'UDF</param>
            ''' <param name="pZUName">Alias de l'UDF</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub LoadUDFValidValuesByInLine(ByVal pCB As SAPbouiCOM.ComboBoxColumn, ByVal pTableID As String, ByVal pZUName As String, Optional ByVal pAppend As Boolean = False)
                ' The UDF valid-values query again, applied to a grid combo column.
                LoadValidValuesByInLine(pCB, "SELECT T2.""FldValue"" ,T2.""Descr"" FROM CUFD T1 LEFT JOIN UFD1 T2 ON T1.""TableID""=T2.""TableID"" AND T1.""FieldID""=T2.""FieldID"" WHERE T1.""TableID""='" & StrClean(pTableID, False) & "' AND T1.""AliasID""='" & StrClean(pZUName, False) & "'", pAppend)
            End Sub
            ''' <summary>
            ''' Renvoie le niveau de collapse de la ligne si pRow n'est pas spécifié, si le Grid est vide renvoie -1 
            ''' </summary>
            ''' <param name="pGrid">Grid</param>
            ''' <param name="pRow">Ligne du grid dont on veut avoir le niveau de collapse 
            ''' Première ligne = 0</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Overloads Shared Function GetRowCollapseLevel(ByRef pGrid As SAPbouiCOM.Grid, Optional ByVal pRow As Integer = -1) As Integer
                ' The level is CollapseLevel minus the count of non-leaf rows from the start row
                ' down to the first leaf. Example: CollapseLevel 3, with rows 0 to 2 as group
                ' headers and row 3 as a leaf; starting at row 0 counts 3 and returns 0, while
                ' starting at row 2 counts 1 and returns 2. A start row that is already a leaf
                ' returns CollapseLevel.
                Dim bCountRows As Integer
                Dim bRowCount As Integer
                Try
                    bCountRows = 0
                    If pRow = -1 Then
                        ' Without pRow the first selected row is used, and -1 is returned when no
                        ' row is selected.
                        If pGrid.Rows.SelectedRows.Count = 0 Then Return -1
                        ' Item(0, ot_RowOrder) yields the grid row index of the first selection,
                        ' taken in row order.
                        For bRowCount = pGrid.Rows.SelectedRows.Item(0, SAPbouiCOM.BoOrderType.ot_RowOrder) To pGrid.Rows.Count - 1
                            If pGrid.Rows.IsLeaf(bRowCount) Then Exit For
                            bCountRows += 1
                        Next
                        Return (pGrid.CollapseLevel - bCountRows)
                    End If
                    For bRowCount = pRow To pGrid.Rows.Count - 1
                        If pGrid.Rows.IsLeaf(bRowCount) Then Exit For
                        bCountRows += 1
                    Next
                    Return (pGrid.CollapseLevel - bCountRows)
                Catch ex As Exception
                    ' Only the message is carried into the new exception, prefixed with the method
                    ' path.
                    Throw (New Exception("SBOTools.UI.Grid.GetRowCollapseLevel : " & ex.Message))
                End Try
            End Function
            '--------------------------------------------------------------------------------------------------------------------------------
            Public Overloads Shared Function GetLeafOfRow(ByRef pGrid As SAPbouiCOM.Grid, ByVal iGridRow As Integer) As Integer
                Dim i As Integer
                Try
                    ' Scans forward from iGridRow and returns the index of the first leaf found.
                    For i = iGridRow To pGrid.Rows.Count - 1
                        If pGrid.Rows.IsLeaf(i) Then Return i
                    Next
                    ' 0 is returned when no leaf follows, which is the same value as a leaf found
                    ' at row 0.
                    Return 0
                Catch ex As Exception
                    Throw (New Exception("SBOTools.UI.Grid.GetLeafOfRow : " & ex.Message))
                End Try
            End Function
            ''' <summary>
            ''' Pour (Dé)Activer l'édition de toute les colonnes
            ''' </summary>
            ''' <param name="pGrid"></param>
            ''' <param name="pVal">True pour activer, False pour désactiver</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub EditableAllColumns(ByRef pGrid As SAPbouiCOM.Grid, ByVal pVal As Boolean)
                Dim i As Integer
                Try
                    ' Every column, the first one included, receives the same Editable flag.
                    For i = 0 To pGrid.Columns.Count - 1
                        pGrid.Columns.Item(i).Editable = pVal
                    Next
                Catch ex As Exception
                    Throw (New Exception("SBOTools.UI.Grid.EnabledAllColumns : " & ex.Message))
                End Try
            End Sub
            ''' <summary>
            ''' Renvoie les largeurs des colonnes sous forme de chaine de caractéres séparé par des virgules
            ''' </summary>
            ''' <param name="pGrid">Grid</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Overloads Shared Function GetColumnsSizes(ByVal pGrid As SAPbouiCOM.Grid) As String
                Dim bi, bColCount As Integer
                Dim bRetour As String = ""
                bColCount = pGrid.Columns.Count
                ' Every column but the last is followed by a comma, and the last is appended
                ' alone; widths 80, 120 and 60 give "80,120,60", and a grid with no columns gives
                ' "".
                For bi = 0 To bColCount - 2
                    bRetour &= pGrid.Columns.Item(bi).Width.ToString & ","
                Next
                If bColCount > 0 Then bRetour &= pGrid.Columns.Item(bColCount - 1).Width.ToString
                Return bRetour
            End Function
            ''' <summary>
            ''' Redimensionne les colonnes à partir d'une chaine de caractéres de largeurs séparées par des virgules
            ''' </summary>
            ''' <param name="pGrid">Grid</param>
            ''' <param name="pSizes">Tableau de tailles séparées par des virgules pour chaque colonnes du grid</param>
            ''' <remarks></remarks>
            Public Overloads Shared Sub SetColumnsSize(ByVal pGrid As SAPbouiCOM.Grid, ByVal pSizes As String)
                ' Takes the format produced by GetColumnsSizes; entry i sets the width of column
                ' i, and columns beyond the last entry keep their width.
                Dim bSizes As String() = pSizes.Split(","c)
                Dim bColCount, i As Integer
                bColCount = bSizes.Length

                For i = 0 To bColCount - 1
                    ' CInt converts each entry, so an empty string such as "" (Split then yields
                    ' one empty entry) or non-numeric text throws.
                    pGrid.Columns.Item(i).Width = CInt(bSizes(i))
                Next
            End Sub
        End Class

        Partial Public Class DataTable
            ''' <summary>
            ''' The wrapped SAP UI DataTable that ExecuteQuery and CopyFrom fill.
            ''' </summary>
            Private datatable As SAPbouiCOM.DataTable
            ''' <summary>
            ''' Column-name keyed type overrides; CopyFrom uses an entry in place of the type
            ''' inferred from the .NET column type.
            ''' </summary>
            Private _SpecificColFormat As New Dictionary(Of String, SAPbouiCOM.BoFieldsType)
            Public Sub New(ByRef pDataTable As SAPbouiCOM.DataTable)
                datatable = pDataTable
            End Sub

            Public Sub New(ByVal pformUID As String, ByVal pDataTableUID As String)
                ' Looks the table up by form UID and data table UID among the form's DataSources.
                datatable = SBOforms.Item(pformUID).DataSources.DataTables.Item(pDataTableUID)
            End Sub

            Public Property SpecificColFormat() As Dictionary(Of String, SAPbouiCOM.BoFieldsType)
                Get
                    Return _SpecificColFormat
                End Get
                Set(ByVal value As Dictionary(Of String, SAPbouiCOM.BoFieldsType))
                    _SpecificColFormat = value
                End Set
            End Property

            Public Sub ExecuteQuery(ByVal pQuery As String, Optional ByVal pADOCN As ADODB.Connection = Nothing)
                Using bDBG As New DI.BusinessObjectManager(Nothing)
                    Dim bCrono As clsChrono
                    Dim bDT As System.Data.DataTable
                    bCrono = New clsChrono(True, True)

                    If pADOCN Is Nothing Then
                        ' With no ADO connection the SAP table runs the query itself; only when
                        ' overrides exist is the filled table passed back to CopyFrom so they take
                        ' effect.
                        datatable.ExecuteQuery(pQuery)
                        If SpecificColFormat.Count <> 0 Then CopyFrom(datatable)
                    Else
                        ' With an ADO connection the result is read into a .NET DataTable and then
                        ' serialized into the SAP table by CopyFrom.
                        bDT = ObsaTix.ADOTools.QueryToDataTable(pQuery, pADOCN, "")
                        Me.CopyFrom(bDT)
                    End If
                End Using
            End Sub

            Public Sub CopyFrom(ByVal pSrc As System.Data.DataTable)
                Dim bDRow As System.Data.DataRow
                Dim bColName As String
                Dim bValue As Object
                ' Builds a DataTable document with a Columns section and a Rows section; the load
                ' below uses dxs_All, so both the column definitions and the rows come from this
                ' XML.
                Dim bXMLBatch As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-16"" ?>")
                bXMLBatch.Append("<DataTable Uid=""" & datatable.UniqueID & """>")
                bXMLBatch.Append("<Columns>")

                ' Records the type chosen for each column so the row loop can format every cell of
                ' that column the same way.
                Dim bColFormat As New Dictionary(Of String, SAPbouiCOM.BoFieldsType)
                For bi As Integer = 0 To pSrc.Columns.Count - 1
                    Dim bColumn As System.Data.DataColumn = pSrc.Columns(bi)
                    If Not Me.SpecificColFormat.ContainsKey(bColumn.ColumnName) Then
                        'Determine Column Format
                        Select Case bColumn.DataType.ToString
                            Case GetType(DateTime).ToString
                                bColFormat.Add(bColumn.ColumnName, SAPbouiCOM.BoFieldsType.ft_Date)
                                bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(SAPbouiCOM.BoFieldsType.ft_Date).ToString & """ MaxLength=""0""/>")
                            Case GetType(Decimal).ToString, GetType(Double).ToString, GetType(Single).ToString
                                bColFormat.Add(bColumn.ColumnName, SAPbouiCOM.BoFieldsType.ft_Float)
                                bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(SAPbouiCOM.BoFieldsType.ft_Float).ToString & """ MaxLength=""0""/>")
                            Case GetType(Integer).ToString, GetType(Short).ToString, GetType(Byte).ToString, GetType(Int64).ToString, GetType(UInt16).ToString, GetType(UInteger).ToString, GetType(ULong).ToString, GetType(UInteger).ToString
                                bColFormat.Add(bColumn.ColumnName, SAPbouiCOM.BoFieldsType.ft_Integer)
                                bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(SAPbouiCOM.BoFieldsType.ft_Integer).ToString & """ MaxLength=""0""/>")
                            Case Else
                                ' Other types are treated as text: a MaxLength of 50 gives
                                ' ft_AlphaNumeric with MaxLength 50, while the DataColumn default
                                ' of -1 or anything over 254 gives ft_Text.
                                If bColumn.MaxLength < 0 OrElse bColumn.MaxLength > 254 Then
                                    bColFormat.Add(bColumn.ColumnName, SAPbouiCOM.BoFieldsType.ft_Text)
                                    bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(SAPbouiCOM.BoFieldsType.ft_Text).ToString & """ MaxLength=""0""/>")
                                Else
                                    bColFormat.Add(bColumn.ColumnName, SAPbouiCOM.BoFieldsType.ft_AlphaNumeric)
                                    bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(SAPbouiCOM.BoFieldsType.ft_AlphaNumeric).ToString & """ MaxLength=""" & bColumn.MaxLength.ToString & """/>")
                                End If
                        End Select
                    Else
                        ' An override wins over inference; its XML MaxLength is 254 for
                        ' ft_AlphaNumeric and 0 for every other type.
                        bColFormat.Add(bColumn.ColumnName, Me.SpecificColFormat(bColumn.ColumnName))
                        bXMLBatch.Append("<Column Uid=""" & StrCleanXML(bColumn.ColumnName) & """ Type=""" & CInt(Me.SpecificColFormat(bColumn.ColumnName)).ToString _
                                            & """ MaxLength=""" & IIf(Me.SpecificColFormat(bColumn.ColumnName) = SAPbouiCOM.BoFieldsType.ft_AlphaNumeric, "254", "0") & """/>")
                    End If
                Next
                bXMLBatch.Append("</Columns><Rows>")
                For Each bDRow In pSrc.Rows
                    bXMLBatch.Append("<Row><Cells>")
                    For bField As Integer = 0 To pSrc.Columns.Count - 1
                        bColName = pSrc.Columns(bField).ColumnName
                        bValue = bDRow.Item(bField)
                        If bValue IsNot DBNull.Value Then
                            ' Non-null cells are formatted according to their column type; the
                            ' Case lists also cover override types such as ft_Price or
                            ' ft_ShortNumber that inference never produces.
                            Select Case bColFormat(bColName)
                                Case SAPbouiCOM.BoFieldsType.ft_Date
                                    ' Dates are written as eight digits in year, month, day order.
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>" & Format(CDate(bValue), "yyyyMMdd") & "</Value></Cell>")
                                Case SAPbouiCOM.BoFieldsType.ft_Float, SAPbouiCOM.BoFieldsType.ft_Price, SAPbouiCOM.BoFieldsType.ft_Measure, SAPbouiCOM.BoFieldsType.ft_Percent, SAPbouiCOM.BoFieldsType.ft_Rate, SAPbouiCOM.BoFieldsType.ft_Sum, SAPbouiCOM.BoFieldsType.ft_Quantity
                                    ' Decimals are parsed by xVal, formatted with six decimals
                                    ' (12.5 gives "12.500000"), and then passed through ValClean.
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>" & ValClean(Format(xVal(CStr(bValue)), "0.000000"), False, True, True) & "</Value></Cell>")
                                Case SAPbouiCOM.BoFieldsType.ft_Integer, SAPbouiCOM.BoFieldsType.ft_ShortNumber
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>" & ValClean(CInt(bValue), False, True, True) & "</Value></Cell>")
                                Case Else
                                    ' Text is cleaned with StrCleanXML because it is placed inside
                                    ' the Value element.
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>" & StrCleanXML(CStr(bValue)) & "</Value></Cell>")
                            End Select
                        Else
                            ' DBNull cells get a type-dependent placeholder: the fixed value
                            ' 18991231 for dates, zero for numbers, and an empty value otherwise.
                            Select Case bColFormat(bColName)
                                Case SAPbouiCOM.BoFieldsType.ft_Date
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>18991231</Value></Cell>")
                                Case SAPbouiCOM.BoFieldsType.ft_Float, SAPbouiCOM.BoFieldsType.ft_Price, SAPbouiCOM.BoFieldsType.ft_Measure, SAPbouiCOM.BoFieldsType.ft_Percent, SAPbouiCOM.BoFieldsType.ft_Rate, SAPbouiCOM.BoFieldsType.ft_Sum, SAPbouiCOM.BoFieldsType.ft_Quantity
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>0.000000</Value></Cell>")
                                Case SAPbouiCOM.BoFieldsType.ft_Integer, SAPbouiCOM.BoFieldsType.ft_ShortNumber
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value>0</Value></Cell>")
                                Case Else
                                    bXMLBatch.Append("<Cell><ColumnUid>" & StrCleanXML(bColName) & "</ColumnUid><Value></Value></Cell>")
                            End Select
                        End If
                    Next
                    bXMLBatch.Append("</Cells></Row>")
                Next
                bXMLBatch.Append("</Rows></DataTable>")
                ' The "&apos;" entity is replaced with a literal apostrophe before the load; the
                ' string is then handed to LoadSerializedXML.
                datatable.LoadSerializedXML(SAPbouiCOM.BoDataTableXmlSelect.dxs_All, bXMLBatch.ToString.Replace("&apos;", "'"))
            End Sub
        End Class
    End Class
End Class
