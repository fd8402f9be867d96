' Helpers that act on a WinForms DataGridView: deleting rows, search and replace in cells,
' numbering row headers, converting the grid to a DataTable, and clipboard copy, cut and paste.
' The clipboard paste in ClipBoardTools reads tab-separated text, which is how
' DataGridView.GetClipboardContent lays out its text format. It inserts one new grid row per text
' line above the topmost selected row. Before each row is filled it calls an optional callback for
' default values, and after each row is filled it calls an optional callback for the modified row.
' The members are all Shared and keep no state between calls, except the StringFormat cached by
' DrawRowNum.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections

Public Class DataGridViewTools
    Public Shared Sub DeleteSelectedRows(ByVal pDataGridView As DataGridView)
        ' The uncommitted new-row placeholder is skipped because the grid does not allow it to be
        ' removed.
        For Each oRow As DataGridViewRow In pDataGridView.SelectedRows
            If Not (oRow.IsNewRow) Then
                pDataGridView.Rows.Remove(oRow)
            End If
        Next
    End Sub

    Public Shared Sub DeleteAllRow(ByVal pDataGridView As DataGridView, Optional ByVal pNoFail As Boolean = False)
        pDataGridView.Rows.Clear()
    End Sub

    Public Enum enSelectionLignes
        Toutes
        Selectionnes
    End Enum

    Public Enum enTypeRemplace
        RemplaceDansTexte
        RemplaceContenuCelluleEntier
    End Enum

    ''' <summary>
    ''' An empty column name applies the change to every column. An empty search matches every cell,
    ''' including cells with no value, and replaces the whole cell in either mode.
    ''' </summary>
    Public Shared Sub SearchAndReplace(ByVal pDG As DataGridView, ByVal pSelectionLignes As enSelectionLignes, ByVal pSelectionColonne As String, ByVal pRecherche As String, ByVal pRemplace As String, Optional pMethodeRemplace As enTypeRemplace = enTypeRemplace.RemplaceContenuCelluleEntier)
        ' Both DataGridViewRowCollection and DataGridViewSelectedRowCollection are enumerable, so
        ' one loop serves either scope.
        Dim pToWorkOn As IEnumerable
        If pSelectionLignes = enSelectionLignes.Toutes Then
            pToWorkOn = pDG.Rows
        Else
            pToWorkOn = pDG.SelectedRows
        End If
        For Each oRow As DataGridViewRow In pToWorkOn
            For Each oCell As DataGridViewCell In oRow.Cells
                If pSelectionColonne = "" OrElse oCell.OwningColumn.Name = pSelectionColonne Then
                    ' Matching uses String.IndexOf, which is case-sensitive, so searching "ab"
                    ' does not match a cell holding "AB".
                    If pRecherche = "" OrElse (Not oCell.Value Is Nothing AndAlso oCell.Value.ToString.IndexOf(pRecherche) >= 0) Then
                        If pMethodeRemplace = enTypeRemplace.RemplaceContenuCelluleEntier OrElse pRecherche = "" Then
                            oCell.Value = pRemplace
                        Else
                            ' Every occurrence is replaced: "abcab" with search "ab" and
                            ' replacement "x" becomes "xcx", while whole-cell mode would give "x".
                            ' Either way the cell receives a String, whatever the column's value
                            ' type.
                            oCell.Value = oCell.Value.ToString.Replace(pRecherche, pRemplace)
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores fixed text labels 1..RowCount in the header cells, so rows that are inserted, removed
    ''' or sorted later keep their old labels until this is called again.
    ''' </summary>
    Public Shared Sub NumeroteLignes(ByVal pDG As DataGridView)
        For i As Integer = 0 To (pDG.RowCount - 1)
            pDG.Rows(i).HeaderCell.Value = (i + 1).ToString
        Next i
    End Sub

    ''' <summary>
    ''' Meant as a RowPostPaint handler, it paints e.RowIndex + 1 centred in a rectangle as wide as
    ''' the row headers at the row's left edge. Because the number is recomputed on every paint, it
    ''' stays correct after inserts, deletes and sorts, unlike NumeroteLignes.
    ''' </summary>
    Public Shared Sub DrawRowNum(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Dim sIdx As String = (e.RowIndex + 1).ToString()
        Dim rect As Rectangle

        ' a static one.
        Static rowFmt As StringFormat
        If rowFmt Is Nothing Then
            rowFmt = New StringFormat()
            rowFmt.Alignment = StringAlignment.Center
            rowFmt.LineAlignment = StringAlignment.Center
        End If

        With e.RowBounds
            rect = New Rectangle(.Left, e.RowBounds.Top, dgv.RowHeadersWidth, e.RowBounds.Height)
            e.Graphics.DrawString(sIdx, dgv.Font, SystemBrushes.ControlText, rect, rowFmt)
        End With
    End Sub

    Public Class RowTools
        ''' <summary>
        ''' Concatenates cell texts through GetStr, stopping as soon as the text holds anything
        ''' besides commas, dots and zeros. For example, cells "0" then "1.5" give "01.5", which
        ''' stops the loop and is not empty in either mode.
        ''' </summary>
        Public Shared Function IsEmpty(ByVal pRow As DataGridViewRow, Optional ByVal pIgnoreVal0 As Boolean = False)
            Dim i As Integer
            Dim j As Integer
            Dim vStrRow As String = ""
            i = 0
            j = pRow.Cells.Count
            Do While (i < j AndAlso vStrRow.Replace(",", "").Replace(".", "").Replace("0", "") = "")
                vStrRow &= GetStr(pRow.Cells(i).Value, False)
                i += 1
            Loop
            ' With pIgnoreVal0, a row of "0" and "0,00" strips to "" and counts as empty; without
            ' it, the text "00,00" remains and the row is not empty.
            If pIgnoreVal0 Then vStrRow = vStrRow.Replace(",", "").Replace(".", "").Replace("0", "")
            Return vStrRow.Trim = ""
        End Function
    End Class

    'Obj : Gérer le presse papier 
    Public Class ClipBoardTools

        Public Shared Sub CopySelectedRows(ByVal pDataGridView As DataGridView)
            ' GetClipboardContent covers the selected cells whatever the selection mode, and the
            ' grid supplies text, HTML and CSV formats among others.
            Clipboard.SetDataObject(pDataGridView.GetClipboardContent)
        End Sub

        Public Shared Sub CutSelectedRows(ByVal pDataGridView As DataGridView)
            ' Copies first, then removes only fully selected rows; with a cell-only selection the
            ' data is copied but nothing is removed.
            CopySelectedRows(pDataGridView)
            DeleteSelectedRows(pDataGridView)
        End Sub

        Public Shared Function ClipBoardContainsRow() As Boolean
            Dim iData As System.Windows.Forms.IDataObject
            iData = Clipboard.GetDataObject()

            ' Checks for the CSV format that the grid's own clipboard content carries; the paste
            ' below reads the plain text format instead.
            Return iData.GetDataPresent("Csv")
        End Function

        Public Delegate Sub dlgCallEventModifiedRow(ByVal pRow As DataGridViewRow)

        Public Delegate Sub dlgCallEventDefaultValueNeeded(ByVal pRow As DataGridViewRow)

        Public Shared Sub InsertBeforeSelectedRow(ByVal pDataGridView As DataGridView, Optional ByVal CallEventModifiedRow As dlgCallEventModifiedRow = Nothing, Optional pRefreshEveryNbLines As Integer = 1, Optional CallEventEventDefaultValueNeeded As dlgCallEventDefaultValueNeeded = Nothing)
            Dim iData As System.Windows.Forms.IDataObject = Clipboard.GetDataObject()
            Dim strContents As String = iData.GetData(DataFormats.Text)
            ' Lines are split on CR+LF only; each line becomes one inserted row.
            Dim rows() As String = strContents.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Dim rowsplits() As String
            Dim isFirstRow As Boolean = True
            Dim i As Integer
            Dim vRowInserted As Integer = -1
            ' Finds the smallest row index among the selected cells, which is where the first
            ' pasted row goes; index 0 cannot be beaten, so the search stops early.
            For i = 0 To pDataGridView.SelectedCells.Count - 1
                If vRowInserted < 0 OrElse pDataGridView.SelectedCells(i).RowIndex < vRowInserted Then
                    vRowInserted = pDataGridView.SelectedCells(i).RowIndex
                    If vRowInserted = 0 Then Exit For
                End If
            Next
            Dim c As Integer
            c = 0
            ' Text with no tab is treated as a single value and goes into the current cell, with
            ' no rows inserted.
            If Not strContents.Contains(vbTab) Then
                pDataGridView.CurrentCell.Value = strContents
                Exit Sub
            End If
            pDataGridView.SuspendLayout()
            WinFormsTools.SuspendDrawing(pDataGridView)
            For Each str As String In rows
                ' The text up to and including the first tab is dropped, matching the row-header
                ' column that comes first in copied grid text: "h\ta\tb" yields {"a","b"}. A line
                ' without a tab is kept whole because IndexOf returns -1.
                rowsplits = str.Substring(str.IndexOf(vbTab) + 1).Split(CType(vbTab, Char()), StringSplitOptions.None)
                ' The remaining field count must equal the number of visible columns, because
                ' fields are mapped onto visible cells in order; on a mismatch, the rows already
                ' pasted stay and the rest are abandoned.
                If rowsplits.Length <> pDataGridView.Columns.Cast(Of DataGridViewColumn).Count(Function(oCol) oCol.Visible) Then
                    MsgBox("Impossible de coller les données du presse papier. Nombre de colones incorrectes", MsgBoxStyle.Exclamation, "Coller")
                    Exit For
                End If

                ' The default-value callback runs on the fresh row before the clipboard values are
                ' written, so pasted fields take precedence over defaults.
                pDataGridView.Rows.Insert(vRowInserted, 1)
                If Not (CallEventEventDefaultValueNeeded Is Nothing) Then
                    CallEventEventDefaultValueNeeded(pDataGridView.Rows(vRowInserted))
                End If
                Dim vIdxField As Integer = 0
                For Each oCell As DataGridViewCell In pDataGridView.Rows(vRowInserted).Cells
                    ' Hidden cells are skipped without consuming a field, which keeps field n
                    ' aligned with the n-th visible column.
                    If vIdxField < rowsplits.Length AndAlso oCell.Visible Then
                        If oCell.OwningColumn.CellType Is GetType(DataGridViewComboBoxCell) Then
                            Dim oCB As DataGridViewComboBoxCell = oCell
                            Dim vNbItems As Integer = oCB.Items.Count
                            Dim vIdxItem As Integer = 0
                            Dim vToFind As String = rowsplits(vIdxField)
                            ' For data-bound items the text may match any of the first four (or
                            ' fewer) item columns. The cell value is always taken from column 0.
                            If vNbItems > 0 AndAlso oCB.Items(0).GetType Is GetType(DataRowView) Then
                                While (vIdxItem < vNbItems AndAlso Not Enumerable.Range(0, Math.Min(4, CType(oCB.Items(vIdxItem), DataRowView).Row.Table.Columns.Count)).Any(Function(iCol) CType(oCB.Items(vIdxItem), DataRowView)(iCol).ToString = vToFind))
                                    vIdxItem += 1
                                End While
                                If vIdxItem < vNbItems Then
                                    oCB.Value = CType(oCB.Items(vIdxItem), DataRowView)(0).ToString
                                End If
                            Else
                                ' Non-bound combo items match on their ToString text; when nothing
                                ' matches, the cell keeps its current value and no error is
                                ' raised.
                                While (vIdxItem < vNbItems AndAlso oCB.Items(vIdxItem).ToString <> vToFind)
                                    vIdxItem += 1
                                End While
                                If vIdxItem < vNbItems Then
                                    oCB.Value = oCB.Items(vIdxItem)
                                End If
                            End If
                        Else
                            oCell.Value = rowsplits(vIdxField)
                        End If
                        vIdxField += 1
                    End If
                Next
                If Not (CallEventModifiedRow Is Nothing) Then
                    CallEventModifiedRow(pDataGridView.Rows(vRowInserted))
                End If
                ' Moving the insertion point down by one keeps the pasted rows in clipboard order:
                ' with a start at row 3, lines go to 3, 4, 5.
                vRowInserted += 1
                c += 1
                ' Drawing is resumed and suspended again every pRefreshEveryNbLines rows; with 10,
                ' the grid repaints after rows 10, 20 and so on, and once more after the loop.
                If c Mod pRefreshEveryNbLines = 0 Then
                    WinFormsTools.ResumeDrawing(pDataGridView)
                    WinFormsTools.SuspendDrawing(pDataGridView)
                End If
            Next
            WinFormsTools.ResumeDrawing(pDataGridView)
            pDataGridView.ResumeLayout()
        End Sub
    End Class

    ' Obj : Convertir un DataGridView en une Datatable
    Public Shared Function DGVToDataTable(ByRef pDGV As DataGridView, Optional ByVal pIgnoreHideColumns As Boolean = False) As DataTable
        Try
            ' A grid with no columns, or with no columns left after filtering at 215, yields
            ' Nothing rather than an empty table.
            If pDGV.ColumnCount = 0 Then Return Nothing
            Dim _dt As New DataTable(pDGV.Name)

            For Each _column As DataGridViewColumn In pDGV.Columns
                If pIgnoreHideColumns AndAlso Not _column.Visible Then Continue For
                If _column.Name = String.Empty Then Continue For
                ' Columns without a value type become String columns; the header text is kept as
                ' the DataColumn caption.
                If _column.ValueType Is Nothing Then
                    _dt.Columns.Add(_column.Name, GetType(String))
                Else
                    _dt.Columns.Add(_column.Name, _column.ValueType)
                End If
                _dt.Columns(_column.Name).Caption = _column.HeaderText
            Next

            If _dt.Columns.Count = 0 Then Return Nothing

            For Each _row As DataGridViewRow In pDGV.Rows
                If _row.IsNewRow Then Continue For ' ligne de saisie vide : non exportée
                Dim _drNewRow As DataRow = _dt.NewRow
                For Each _column As DataColumn In _dt.Columns
                    ' Null cell values are stored as DBNull, because DataRow fields do not accept
                    ' Nothing as a missing value.
                    _drNewRow(_column.ColumnName) = If(_row.Cells(_column.ColumnName).Value, DBNull.Value)
                Next
                _dt.Rows.Add(_drNewRow)
            Next
            Return _dt
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
