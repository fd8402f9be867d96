' A selection dialog for the SAP Business One UI API: each instance opens a form from an embedded
' .srf, fills its grid from a query, and hands the chosen key values back to a parent form through
' shared events. Call New first, because it creates sboform and ZeGrid. Then set SQL_Select, and
' set KeyColumn before any selection is confirmed. The shared colForms table maps each form UID to
' its instance, so the shared ItemEvents handler can route every item event to the right dialog.
' Header clicks re-run the stored query with ORDER BY, and the select button gathers the checked
' or selected keys.
Imports SAPbouiCOM

Public Class frmSelect

    ''' <summary>
    ''' Suffix of the form type and of the saved-settings key; ItemEvents reuses it on close so
    ''' settings are saved under the same key they were loaded from.
    ''' </summary>
    Dim MyType As String

    ''' <summary>
    ''' Raised after the dialog has closed; cancel also raises it, with an empty collection. Because
    ''' the event is Shared, every subscriber receives every dialog's result and must filter on
    ''' ParentFormUid.
    ''' </summary>
    Public Shared Event SelectCompleted(ByVal ParentFormUid As String, ByVal Colselected As Collection)
    ''' <summary>
    ''' Raised instead of SelectCompleted when the SeqSel data source is "Y"; the dialog stays open
    ''' for further selections.
    ''' </summary>
    Public Shared Event SelectComplete_Continue(ByVal ParentFormUid As String, ByVal Colselected As Collection)

    Private sboform As SAPbouiCOM.Form
    Private ZeGrid As SAPbouiCOM.Grid
    Public formUID As String
    Private parentformUID As String
    Public KeyColumn As String

    Property title() As String
        Get
            Return sboform.Title
        End Get
        Set(ByVal Value As String)
            sboform.Title = Value
        End Set
    End Property

    ''' <summary>
    ''' Form UID to instance; an entry is added in New and removed before the form closes.
    ''' </summary>
    Private Shared colForms As New Hashtable
    ''' <summary>
    ''' Form types already added to the application's event filter; entries are never removed, so
    ''' each type is registered once per session.
    ''' </summary>
    Private Shared ColOfManagedType As New Hashtable
    ''' <summary>
    ''' Shared UID counter; it only moves forward, skipping UIDs of forms that still exist.
    ''' </summary>
    Private Shared IXVINOR_Select As Int32 = 1

    Private _SQL_Select As String = "" 'stockage de la clause SELECT de la requete d'origine pour compléter
    ''' <summary>
    ''' Kept with _multiselect so header sorting can re-run the query the same way.
    ''' </summary>
    Private _Adocn As ADODB.Connection = Nothing
    Private _multiselect As Boolean = False
    ''' <summary>
    ''' In multi-select mode without a "Sélectionné" column, the setter assigns itself again with
    ''' the query wrapped to add an 'N' column, then exits. For example "SELECT ItemCode FROM OITM"
    ''' with Fin becomes: Select *, 'N' as "Sélectionné" from(SELECT ItemCode FROM OITM)V.
    ''' _SQL_Select then holds the wrapped query, so sorting keeps the column.
    ''' </summary>
    WriteOnly Property SQL_Select(Optional ByVal multiSelect As Boolean = False, Optional ByVal pAdocn As ADODB.Connection = Nothing) As String
        Set(ByVal value As String)
            _SQL_Select = value
            _multiselect = multiSelect
            _Adocn = pAdocn

            Dim Col As GridColumn
            sboform.Freeze(True)
            ' With a connection, the query runs through the SBOTools DataTable wrapper on that ADO
            ' connection; otherwise it runs through the grid's own DataTable.
            If pAdocn IsNot Nothing Then
                With ZeGrid
                    Dim oDataTable As New SBOTools.UI.DataTable(.DataTable)

                    oDataTable.ExecuteQuery(value, pAdocn)
                End With
            Else
                ZeGrid.DataTable.ExecuteQuery(value)
            End If
            ' Multi-select relies on the checkbox column, so row selection is turned off;
            ' ItemEvents later tells the two modes apart by this SelectionMode.
            If multiSelect Then
                ZeGrid.SelectionMode = BoMatrixSelect.ms_None
            Else
                ZeGrid.SelectionMode = BoMatrixSelect.ms_Auto
            End If

            Dim trouve As Boolean = False
            ' Only the checkbox column is editable; it is shown only in multi-select mode.
            For Each Col In ZeGrid.Columns
                If Col.UniqueID = "Sélectionné" Then
                    Col.Editable = True
                    Col.Type = BoGridColumnType.gct_CheckBox
                    trouve = True
                    If multiSelect = True Then
                        Col.Visible = True
                    Else
                        Col.Visible = False
                    End If

                Else
                    Col.Editable = False
                End If
            Next
            sboform.Freeze(False)
            sboform.Items.Item("ZeGrid").Refresh()
            ' The recursion ends because the second pass finds the added column; that inner pass
            ' binds the settings below.
            If trouve = False Then
                If multiSelect = True Then
                    SQL_Select(True, pAdocn) = "Select " & IIf(SelectColumnPosition = ColumnPosition.Debut, "'N' as ""Sélectionné"", *", "*, 'N' as ""Sélectionné""") & " from(" & value & ")V"
                    Exit Property
                End If
            End If
            sboform.Settings.MatrixUID = "ZeGrid"
            sboform.Settings.Enabled = True

        End Set
    End Property

    ''' <summary>
    ''' Marks rows whose KeyColumn value equals pVal, mapping each grid row to its DataTable row. In
    ''' single mode each match clears the selection first, so the last match wins. Call it after
    ''' SQL_Select.
    ''' </summary>
    Public Sub AddSelectedValue(ByVal pVal)
        Dim row As Int32
        For row = 0 To ZeGrid.Rows.Count() - 1
            Dim Idx As Integer = ZeGrid.GetDataTableRowIndex(row)
            If ZeGrid.DataTable.GetValue(KeyColumn, Idx) = pVal Then
                If _multiselect Then
                    ZeGrid.DataTable.SetValue("Sélectionné", Idx, "Y")
                Else
                    ZeGrid.Rows.SelectedRows.Clear()
                    ZeGrid.Rows.SelectedRows.Add(row)
                End If
            End If
        Next
    End Sub

    ReadOnly Property visible() As Boolean
        Get
            ' Returns False once the form no longer exists, without touching sboform.
            If SBOTools.FormExists(formUID) Then
                If sboform.Visible Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Where the added checkbox column goes; set SelectColumnPosition before SQL_Select for it to
    ''' apply.
    ''' </summary>
    Enum ColumnPosition As Int32
        Debut = 0
        Fin = 1
    End Enum
    Public SelectColumnPosition As ColumnPosition = ColumnPosition.Fin

    ''' <summary>
    ''' "%" matches no column UID, so the first header click always sorts ascending.
    ''' </summary>
    Private lastorderby As String = "%"
    Private LastOrderByDesc As Boolean = False

    ''' <summary>
    ''' Registers the instance in colForms at the end, so ItemEvents can find it only after
    ''' construction succeeds.
    ''' </summary>
    Public Sub New(ByVal pformUID As String, Optional ByVal ConserveAffichageFenetreAvailable As Boolean = False, Optional ByVal pType As String = "")
        MyType = pType

        Dim xmlDoc As New System.Xml.XmlDocument

        parentformUID = pformUID

        formUID = "IXVINOR_Sel" & IXVINOR_Select.ToString
        ' If IXVINOR_Sel1 is open, this tries IXVINOR_Sel2, and so on.
        While SBOTools.FormExists(formUID)
            IXVINOR_Select += 1
            formUID = "IXVINOR_Sel" & IXVINOR_Select.ToString
        End While
        xmlDoc = SBOTools.LoadAndCleanSRF(SBOTools.GetEmbeddedFile("frmSelect.srf"))
        xmlDoc.SelectSingleNode("/Application/forms/action/form/@uid").Value = formUID
        ' Each pType gets its own form type, and therefore its own filter entry and saved
        ' settings.
        Dim FormType As String = "IXVINOR-SEL" & My.Application.Info.ProductName & pType
        If Not ColOfManagedType.ContainsKey(FormType) Then
            ColOfManagedType.Add(FormType, FormType)
            Dim Filtres As EventFilters
            Filtres = SBOapp.GetFilter
            ' Nothing changes when the single filter already covers all events for all forms.
            ' Otherwise the type is added to an existing ALL_EVENTS filter, or a new one is
            ' created, because the handler receives events only for filtered types.
            If Filtres.Count <> 1 OrElse Filtres.Item(0).EventType <> BoEventTypes.et_ALL_EVENTS OrElse Filtres.Item(0).Item(0).StringValue <> "ALL_FORMS" Then
                Dim FiltreTrouve As Boolean = False
                For i As Integer = 0 To Filtres.Count - 1
                    If Filtres.Item(i).EventType = BoEventTypes.et_ALL_EVENTS Then
                        Filtres.Item(i).AddEx(FormType)
                        FiltreTrouve = True
                        Exit For
                    End If
                Next
                If Not FiltreTrouve Then
                    Filtres.Add(BoEventTypes.et_ALL_EVENTS).AddEx(FormType)
                End If
                SBOapp.SetFilter(Filtres)
            End If
        End If
        xmlDoc.SelectSingleNode("/Application/forms/action/form/@FormType").Value = FormType
        SBOapp.LoadBatchActions(ObsaTix.Objets.StrCleanInnerXML(xmlDoc.InnerXml, False))


        ' The key matches the one used in FormSaveSettings when the form closes.
        SBOTools.FormLoadSettings(My.Application.Info.ProductName & "-CFL" & pType, formUID, True, False, "")
        sboform = SBOforms.Item(formUID)
        sboform.AutoManaged = True
        sboform.Items.Item("chConsAff").Visible = ConserveAffichageFenetreAvailable

        ZeGrid = sboform.Items.Item("ZeGrid").Specific
        ZeGrid.SelectionMode = BoMatrixSelect.ms_None

        colForms.Add(formUID, Me)
    End Sub

    ''' <summary>
    ''' Must be called from the application's item-event handler; events from form types not created
    ''' here return at once. Exceptions end up as a status-bar message rather than propagating.
    ''' </summary>
    Public Shared Sub ItemEvents(ByRef pformUID As String, ByRef pevent As SAPbouiCOM.ItemEvent, ByRef pbubbleEvent As Boolean)
        Try
            If ColOfManagedType.Contains(pevent.FormTypeEx) = False Then
                Exit Sub
            End If

            ' Hashtable.Item gives Nothing for an unknown UID, so forms that are not registered
            ' are ignored.
            Dim objfrmSelect As frmSelect = CType(colForms.Item(pformUID), frmSelect)
            If objfrmSelect Is Nothing Then
                Exit Sub
            End If
            ' After removal, later events for this UID stop at the Nothing check.
            If pevent.BeforeAction AndAlso pevent.EventType = BoEventTypes.et_FORM_CLOSE Then
                SBOTools.FormSaveSettings(My.Application.Info.ProductName & "-CFL" & objfrmSelect.MyType, pformUID, True, False, "")
                colForms.Remove(pformUID)
            End If
            If pevent.BeforeAction AndAlso pevent.EventType = BoEventTypes.et_ITEM_PRESSED Then
                If pevent.ItemUID = "chConsAff" Then
                    objfrmSelect.sboform.Items.Item("chConsAff").Enabled = False
                End If

                If pevent.ItemUID = "bSelect" Then
                    Dim collSelectedKey As New Collection
                    Dim RowKey As Integer
                    ' ms_None is multi-select mode, so keys come from rows marked "Y". Each key is
                    ' also the Collection key, so a duplicate value throws and is reported by the
                    ' outer Catch.
                    If objfrmSelect.ZeGrid.SelectionMode = BoMatrixSelect.ms_None Then
                        For RowKey = 0 To objfrmSelect.ZeGrid.DataTable.Rows.Count - 1
                            If objfrmSelect.ZeGrid.DataTable.GetValue("Sélectionné", RowKey).ToString = "Y" Then
                                collSelectedKey.Add(objfrmSelect.ZeGrid.DataTable.GetValue(objfrmSelect.KeyColumn, RowKey), objfrmSelect.ZeGrid.DataTable.GetValue(objfrmSelect.KeyColumn, RowKey))
                            End If
                        Next
                    Else
                        ' Single mode needs exactly one selected row; otherwise the press is
                        ' cancelled with a message.
                        If objfrmSelect.ZeGrid.Rows.SelectedRows.Count = 1 Then
                            RowKey = objfrmSelect.ZeGrid.GetDataTableRowIndex(objfrmSelect.ZeGrid.Rows.SelectedRows.Item(0, BoOrderType.ot_RowOrder))
                            collSelectedKey.Add(objfrmSelect.ZeGrid.DataTable.GetValue(objfrmSelect.KeyColumn, RowKey), objfrmSelect.ZeGrid.DataTable.GetValue(objfrmSelect.KeyColumn, RowKey))
                        Else
                            SBOapp.SetStatusBarMessage("Veuillez sélectionner un enregistrement", BoMessageTime.bmt_Short, True)
                            pbubbleEvent = False
                            Exit Sub
                        End If
                    End If

                    ' The form closes before SelectCompleted is raised, and the close event
                    ' removes it from colForms. The local reference still keeps parentformUID
                    ' readable.
                    If objfrmSelect.sboform.DataSources.UserDataSources.Item("SeqSel").ValueEx = "Y" Then
                        RaiseEvent SelectComplete_Continue(objfrmSelect.parentformUID, collSelectedKey)
                    Else
                        objfrmSelect.sboform.Close() 'close "moi-même" : la fiche de sélection
                        RaiseEvent SelectCompleted(objfrmSelect.parentformUID, collSelectedKey)
                    End If

                End If

                ' Item "2" is cancel: it closes the dialog, reports an empty collection and stops
                ' default handling.
                If pevent.ItemUID = "2" Then
                    Dim collSelectedKey As New Collection
                    objfrmSelect.sboform.Close() 'close "moi-même" : la fiche de sélection
                    RaiseEvent SelectCompleted(objfrmSelect.parentformUID, collSelectedKey)
                    pbubbleEvent = False
                End If

            End If

            If pevent.ItemUID = "ZeGrid" AndAlso pevent.BeforeAction Then
                If pevent.EventType = BoEventTypes.et_ITEM_PRESSED OrElse pevent.EventType = BoEventTypes.et_CLICK OrElse pevent.EventType = BoEventTypes.et_DOUBLE_CLICK Then
                    ' Row < 0 is the header. A click on a column title sorts, while Ctrl-click
                    ' (modifier 4096) gets default handling.
                    If pevent.Row < 0 Then
                        If pevent.EventType = BoEventTypes.et_CLICK AndAlso pevent.ColUID <> "RowsHeader" Then
                            If pevent.Modifiers = 4096 Then Exit Sub 'sortie si control-clic
                            objfrmSelect.sboform.Freeze(True)
                            Try
                            ' Clicking A, then A again, then B gives A ascending, A descending,
                            ' then B ascending.
                            If objfrmSelect.lastorderby = pevent.ColUID Then
                                objfrmSelect.LastOrderByDesc = Not objfrmSelect.LastOrderByDesc
                            Else
                                objfrmSelect.lastorderby = pevent.ColUID
                                objfrmSelect.LastOrderByDesc = False
                            End If

                            If objfrmSelect._Adocn IsNot Nothing Then
                                With objfrmSelect.ZeGrid
                                    Dim oDataTable As New SBOTools.UI.DataTable(.DataTable)

                                    ' The column UID is quoted as an identifier after the stored
                                    ' query, so it must name a column of that query's result.
                                    oDataTable.ExecuteQuery(objfrmSelect._SQL_Select & vbCrLf & " ORDER BY """ & objfrmSelect.lastorderby & """" & IIf(objfrmSelect.LastOrderByDesc, " DESC", ""), objfrmSelect._Adocn)
                                End With
                            Else
                                objfrmSelect.ZeGrid.DataTable.ExecuteQuery(objfrmSelect._SQL_Select & vbCrLf & " ORDER BY """ & objfrmSelect.lastorderby & """" & IIf(objfrmSelect.LastOrderByDesc, " DESC", ""))
                            End If
                            objfrmSelect.sboform.Settings.MatrixUID = "ZeGrid"
                            objfrmSelect.sboform.Settings.Enabled = True

                            ' Repeats the column setup from SQL_Select so the reloaded grid keeps
                            ' its checkbox and read-only columns.
                            Dim trouve As Boolean = False
                            For Each Col As GridColumn In objfrmSelect.ZeGrid.Columns
                                If Col.UniqueID = "Sélectionné" Then
                                    Col.Editable = True
                                    Col.Type = BoGridColumnType.gct_CheckBox
                                    trouve = True
                                    If objfrmSelect._multiselect = True Then
                                        Col.Visible = True
                                    Else
                                        Col.Visible = False
                                    End If

                                Else
                                    Col.Editable = False
                                End If
                            Next
                            Catch
                                objfrmSelect.sboform.Freeze(False)
                                Throw
                            End Try
                        End If
                        objfrmSelect.sboform.Freeze(False)
                        ' Header presses and clicks never reach default handling, sorted or not.
                        pbubbleEvent = False
                    Else
                        ' In single mode a click selects only that row. A double-click presses
                        ' bSelect, which comes back through this handler's bSelect branch.
                        If objfrmSelect.ZeGrid.SelectionMode = BoMatrixSelect.ms_Auto Then
                            Dim colkey As New Collection
                            objfrmSelect.ZeGrid.Rows.SelectedRows.Clear()
                            objfrmSelect.ZeGrid.Rows.SelectedRows.Add(pevent.Row)
                            If pevent.EventType = BoEventTypes.et_DOUBLE_CLICK Then
                                objfrmSelect.sboform.Items.Item("bSelect").Click(BoCellClickType.ct_Regular)
                            End If
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            ' Error messages are prefixed with "Selection : ".
            SBOapp.SetStatusBarMessage("Selection : " & ex.Message, BoMessageTime.bmt_Short, True)
        End Try

    End Sub
End Class
