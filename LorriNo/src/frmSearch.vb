' A search dialog opens over a grid on an SAP Business One form. It lets the user pick a visible
' text or combo column, a match method and a value, then selects the next matching grid row.
' NewSearch builds an instance, which loads the dialog from an embedded form definition, fills the
' column list from the parent grid and is stored in a shared collection under its dialog UID. The
' shared ItemEvents entry routes events to that instance until the form-close event removes it.
' Each instance remembers the last column and row found, so repeated presses move down the grid,
' and the last column and method are saved to settings for the next dialog.
Imports System.Windows.Forms
Imports SAPbouiCOM
Imports ObsaTix
Imports ObsaTix.Objets

Public Class frmSearch

    #Region "Champs de Classe"
    ''' <summary>
    ''' The constructor loads the dialog only for Grid and throws for Matrix.
    ''' </summary>
    Public Enum en_TypeGrid
        Grid
        Matrix
    End Enum

    Private Form As SAPbouiCOM.Form
    Private FormUid As String

    Private parentForm As SAPbouiCOM.Form
    Private parentGrid As SAPbouiCOM.Grid
    Private ParentMatrix As SAPbouiCOM.Matrix

    ''' <summary>
    ''' This shared counter gives each dialog a distinct UID suffix. It is never decremented, so a
    ''' suffix is not reused within the process.
    ''' </summary>
    Private Shared FormCount As Integer = 0

    ''' <summary>
    ''' LastColUid and LastPosition hold the column and the grid row of the previous hit. They are
    ''' the starting point of the next search.
    ''' </summary>
    Private LastColUid As String = ""
    Private LastPosition As Integer = 0

    ''' <summary>
    ''' Maps each offered column's UniqueID to its BoGridColumnType. It decides whether the value
    ''' comes from tVal or cVal.
    ''' </summary>
    Private ColUids As New Hashtable

    Private Shared Forms As New Collection
    #End Region

    #Region "Création de la forme"
    Public Shared Sub NewSearch(pFormUID As String, pItemUID As String, pType As en_TypeGrid)
        Dim NewForm = New frmSearch(pFormUID, pItemUID, pType)

        ' The shared collection keeps each instance reachable after NewSearch returns, under the UID of
        ' its dialog for ItemEvents.
        Forms.Add(NewForm, NewForm.FormUid)
    End Sub

    ''' <summary>
    ''' Load runs only when the parent form is open and the type is Grid.
    ''' </summary>
    Private Sub New(ByVal pFormUID As String, ByVal pItemUID As String, pType As en_TypeGrid)
        If SBOTools.FormExists(pFormUID) Then
            parentForm = SBOTools.SBOforms.Item(pFormUID)

            If pType = en_TypeGrid.Grid Then
                parentGrid = DirectCast(DirectCast(parentForm.Items.Item(pItemUID), SAPbouiCOM.Item).Specific, SAPbouiCOM.Grid)
                Load()
            Else
                Throw New Exception("La recherche dans les matrix n'est actuellement pas géré")
            End If
        End If
    End Sub

    Private Sub Load()
        Dim oXmlDoc = SBOTools.LoadAndCleanSRF(SBOTools.GetEmbeddedFile("frmSearch.srf"))

        ' The UID must be written into the XML before LoadBatchActions, because the form is
        ' created under that UID and then looked up by it.
        FormUid = "IXVINOR_Search" & FormCount.ToString
        FormCount += 1

        oXmlDoc.SelectSingleNode("/Application/forms/action/form/@uid").Value = FormUid

        SBOTools.SBOapp.LoadBatchActions(StrCleanInnerXML(oXmlDoc.InnerXml, False))

        Form = SBOTools.SBOforms.Item(FormUid)

        Form.Items.Item("cColUid").DisplayDesc = True
        Form.Items.Item("cVal").DisplayDesc = True

        Form.Items.Item("tVal").Visible = True

        Form.Items.Item("cMethode").DisplayDesc = True

        ' ExpandType is set only when the version string compares at or above "882000".
        If SBOTools.SBOcomp.Version >= "882000" Then
            DirectCast(Form.Items.Item("cMethode").Specific, SAPbouiCOM.ComboBox).ExpandType = SAPbouiCOM.BoExpandType.et_ValueDescription
        End If

        With DirectCast(Form.Items.Item("cMethode").Specific, SAPbouiCOM.ComboBox).ValidValues
            .Add("Egale", "Egale")
            .Add("Like", "Contient")
        End With
        ' Preselects the saved method, and "Egale" when nothing was saved.
        DirectCast(Form.Items.Item("cMethode").Specific, SAPbouiCOM.ComboBox).Select(LocalGetSetting(My.Application.Info.ProductName, "Search", "LastMet", "Egale"), SAPbouiCOM.BoSearchKey.psk_ByValue)

        Dim Last As String = LocalGetSetting(My.Application.Info.ProductName, "Search", "LastCol", "")

        If SBOTools.SBOcomp.Version >= "882000" Then
            DirectCast(Form.Items.Item("cColUid").Specific, SAPbouiCOM.ComboBox).ExpandType = SAPbouiCOM.BoExpandType.et_ValueDescription
        End If

        ' Only visible edit-text and combo columns are offered. The saved column is reselected
        ' only if it is still among them.
        For I As Integer = 0 To parentGrid.Columns.Count - 1
            If parentGrid.Columns.Item(I).Visible Then
                If parentGrid.Columns.Item(I).Type = SAPbouiCOM.BoGridColumnType.gct_EditText OrElse parentGrid.Columns.Item(I).Type = SAPbouiCOM.BoGridColumnType.gct_ComboBox Then
                    ColUids.Add(parentGrid.Columns.Item(I).UniqueID, parentGrid.Columns.Item(I).Type)
                    DirectCast(Form.Items.Item("cColUid").Specific, SAPbouiCOM.ComboBox).ValidValues.Add(parentGrid.Columns.Item(I).UniqueID, parentGrid.Columns.Item(I).TitleObject.Caption)
                    If Last = parentGrid.Columns.Item(I).UniqueID Then DirectCast(Form.Items.Item("cColUid").Specific, SAPbouiCOM.ComboBox).Select(parentGrid.Columns.Item(I).UniqueID, SAPbouiCOM.BoSearchKey.psk_ByValue)
                End If
            End If
        Next
    End Sub
    #End Region

    #Region "Gestion du Formulaire"
    ''' <summary>
    ''' Événements des fenêtres de recherche (type IXVINOR_Search), reçus de SBOTools.SBOapp_ItemEvent et
    ''' passés à l'instance de la fenêtre.
    ''' </summary>
    Public Shared Sub ItemEvents(ByVal pFormUID As String, ByRef pEvent As SAPbouiCOM.ItemEvent, ByRef pBubbleEvent As Boolean)
        Try
            ' Events for UIDs not in the collection are ignored. Exceptions go to the status bar
            ' instead of propagating.
            If Forms.Contains(pFormUID) Then DirectCast(Forms(pFormUID), frmSearch).ItemEvent(pEvent, pBubbleEvent)
        Catch ex As Exception
            SBOTools.SetStatusBarMessage("Recherche : " & ex.Message, BoMessageTime.bmt_Short, True)
        End Try
    End Sub

    Private Sub ItemEvent(ByRef pEvent As SAPbouiCOM.ItemEvent, ByRef pBubbleEvent As Boolean)
        ' Setting pBubbleEvent to False stops the default button handling.
        If pEvent.BeforeAction AndAlso pEvent.EventType = BoEventTypes.et_ITEM_PRESSED Then
            ' Les deux boutons sont traités ici : "1" ne valide pas la fenêtre, "2" la ferme.
            If pEvent.ItemUID = "1" Then Rechercher() : pBubbleEvent = False
            If pEvent.ItemUID = "2" Then Form.Close() : pBubbleEvent = False
        End If

        ' Colonne choisie : valeur saisie dans tVal (texte) ou choisie dans cVal parmi les valeurs de la colonne (liste).
        If Not pEvent.BeforeAction AndAlso pEvent.EventType = BoEventTypes.et_COMBO_SELECT AndAlso pEvent.ItemUID = "cColUid" Then
            Dim ColUid As String = SBOTools.GetValComboBox(FormUid, "cColUid")
            Dim EstListe As Boolean = (CInt(ColUids(ColUid)) = BoGridColumnType.gct_ComboBox)
            Form.Items.Item("tVal").Visible = Not EstListe
            Form.Items.Item("cVal").Visible = EstListe
            With DirectCast(Form.Items.Item("cVal").Specific, SAPbouiCOM.ComboBox).ValidValues
                ' Entries are removed at index 0 until the list is empty, so no values from the
                ' previous column remain.
                While .Count > 0
                    .Remove(0, BoSearchKey.psk_Index)
                End While
                If EstListe Then
                    For Each oValeur As SAPbouiCOM.ValidValue In DirectCast(parentGrid.Columns.Item(ColUid), SAPbouiCOM.ComboBoxColumn).ValidValues
                        .Add(oValeur.Value, oValeur.Description)
                    Next
                End If
            End With
        End If

        ' After close the instance leaves the collection, so later events for that UID are
        ' ignored.
        If Not pEvent.BeforeAction AndAlso pEvent.EventType = BoEventTypes.et_FORM_CLOSE Then
            Forms.Remove(FormUid)
        End If
    End Sub

    ''' <summary>
    ''' Sélectionne dans parentGrid la première ligne, après LastPosition (depuis le haut si la colonne a changé),
    ''' dont la valeur égale ou contient (sans tenir compte de la casse) la valeur cherchée ; sans autre ligne, un
    ''' message, et la recherche suivante repart du haut.
    ''' </summary>
    Private Sub Rechercher()
        Dim ColUid As String = SBOTools.GetValComboBox(FormUid, "cColUid")
        Dim Methode As String = SBOTools.GetValComboBox(FormUid, "cMethode")
        ' Upper-casing both this value and each row value makes the comparison case-insensitive.
        Dim Valeur As String = If(CInt(ColUids(ColUid)) = BoGridColumnType.gct_ComboBox, SBOTools.GetValComboBox(FormUid, "cVal"), SBOTools.GetValEditText(FormUid, "tVal")).ToUpper

        ' The choices are saved before searching, even when no row is found.
        LocalSaveSetting(My.Application.Info.ProductName, "Search", "LastMet", Methode)
        LocalSaveSetting(My.Application.Info.ProductName, "Search", "LastCol", ColUid)

        ' Example: after a hit at row 4 in the same column the loop starts at 5. After a column
        ' change LastPosition becomes -1, so the loop starts at row 0.
        If ColUid <> LastColUid Then LastPosition = -1
        For Row As Integer = LastPosition + 1 To parentGrid.Rows.Count - 1
            ' Row is a grid row; GetDataTableRowIndex maps it to the DataTable row that holds its
            ' value.
            Dim ValLigne As String = parentGrid.DataTable.GetValue(ColUid, parentGrid.GetDataTableRowIndex(Row)).ToString.ToUpper
            ' Example: with "Like", the value "ab" matches "CAB"; with "Egale", it matches only
            ' "AB".
            If If(Methode = "Like", ValLigne.Contains(Valeur), ValLigne = Valeur) Then
                parentGrid.Rows.SelectedRows.Clear()
                parentGrid.Rows.SelectedRows.Add(Row)
                LastColUid = ColUid
                LastPosition = Row
                Exit Sub
            End If
        Next

        ' Clearing the column makes the next search with a chosen column restart from row 0.
        LastColUid = ""
        SBOTools.SetStatusBarMessage("Recherche : aucune autre ligne trouvée", BoMessageTime.bmt_Short, True)
    End Sub
    #End Region

End Class
