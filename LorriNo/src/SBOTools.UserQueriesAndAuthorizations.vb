Imports System.Globalization, System.Text.RegularExpressions
Imports ObsaTix
#If SBOFinal = False Then
Imports SAPquadaTec, SAPbouiCOM
#End If

Partial Public Class SBOTools

#Region "Déclarations"
    '--------------------------------------------------------------------------------------------------------------------------------------------------------
    'Déclarations
    '--------------------------------------------------------------------------------------------------------------------------------------------------------



#End Region

#Region "Requêtes utilisateur"

    ''' <summary>
    ''' Vérifie l'existence de la requête utilisateur, et crée ou corrige la requête et tous ses paramètres.
    ''' !!! ATTENTION !!! Les requêtes utilisateur à caractère administratif obligatoire doivent s'exécuter à la création de la société !!!!
    ''' </summary>
    ''' <param name="CatName">Intitulé de la catégorie de requêtes. (Créé sera la catégorie n'existe pas)</param>
    ''' <param name="QueryName">Intitulé de la requête utilisateur</param>
    ''' <param name="Query">Requête SQL utilisateur</param>
    ''' <param name="Form">Identifiant unique (FormUID) du formulaire dans lequel la requête sera affichée (par exemple 133 pour le retour de facture de vente), ou numéro de la table utilisateur préfixé par la chaîne arobase (par exemple '@MG2SPARAM') en création de ligne libre</param>
    ''' <param name="Item">Identifiant unique de l'objet dans le formulaire (bouton, champ) pour lequel la requête sera exécutée. L'exécution de la requête aura lieu sur le bouton indiqué. (ou identifiant unique (ItemUID) du champ dans le formulaire, si une table utilisateur (@UserTable) est indiquée dans Form. (Directement la colonne Sub-ItemID de la matrice en mode OK)</param>
    ''' <param name="Col">Identifiant (ColID) de la colonne dans le formulaire. Valeur par défaut <c>-1</c>. Pour la création de lien sur une en-tête, la valeur <c>-1</c> doit être conservée</param>
    ''' <param name="OnUpdatedItem">Identifiant unique de l'objet dans le formulaire (bouton, champ) pour lequel la requête sera exécutée en suite au changement d'un champ donné</param>
    ''' <param name="OverwriteQuery">Si <c>True</c>, la requête existante dans la base est écrasée par la requête indiquée en paramètre <paramref name="Query"></paramref>, si elle existe.</param>
    ''' <returns>0 si aucune erreur, -1 en cas d'erreur.</returns>
    Public Shared Function CheckFormatedSearch(ByVal CatName As String, ByVal QueryName As String, ByVal Query As String, Optional ByVal Form As String = Nothing, Optional ByVal Item As String = Nothing, Optional ByVal Col As String = "-1", Optional ByVal OnUpdatedItem As String = Nothing, Optional ByVal OverwriteQuery As Boolean = False) As Integer
        Dim oRS As SAPquadaTec.Recordset
        Dim oCat As SAPquadaTec.QueryCategories
        Dim oQuery As SAPquadaTec.UserQueries
        Dim oFormSearch As SAPquadaTec.FormattedSearches
        Dim CatID As Long
        Dim QueryID As Integer
        Dim RetCode As Integer

        oRS = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        oRS.DoQuery("SELECT ""CategoryId"" FROM ""OQCN"" WHERE ""CatName""='" & Objets.StrClean(CatName, False) & "'")
        '---Créer categorie s'il elle n'existe pas
        If oRS.EoF Then
            oCat = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oQueryCategories)
            oCat.Name = CatName

            If oCat.Add <> 0 Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
                If System.Runtime.InteropServices.Marshal.IsComObject(oCat) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCat)
                Return -1
            End If

            ' The category is looked up again after Add to get its CategoryId. If the row is still
            ' missing, the call returns -1 and nothing further is created.
            oRS.DoQuery("SELECT ""CategoryId"" FROM ""OQCN"" WHERE ""CatName""='" & Objets.StrClean(CatName, False) & "'")
            If oRS.EoF Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
                If System.Runtime.InteropServices.Marshal.IsComObject(oCat) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCat)
                Return -1
            Else
                If System.Runtime.InteropServices.Marshal.IsComObject(oCat) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oCat)
            End If
        End If
        ' CategoryId comes from whichever lookup ran last: the first one if the category existed,
        ' the second one if it was just created.
        CatID = oRS.Fields.Item("CategoryId").Value

        '---Inserer requete (maj si existe deja)

        oQuery = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserQueries)
        ' The query is identified by category and name together, so the same name in another
        ' category counts as a different query.
        oRS.DoQuery("SELECT ""IntrnalKey"" FROM ""OUQR"" WHERE ""QCategory""=" + CatID.ToString + " AND ""QName""='" & Objets.StrClean(QueryName, False) & "'")
        If oRS.EoF = False Then
            'La requete existe
            If oQuery.GetByKey(oRS.Fields.Item(0).Value, CatID) = False Then
                ' An existing query that cannot be loaded raises an exception instead of returning
                ' -1.
                Throw New Exception("La requête '" + QueryName + "' existe bien dans la base mais son accès est impossible.")
            End If
        End If


        oQuery.Query = Query
        oQuery.QueryCategory = CatID
        oQuery.QueryDescription = QueryName
        ' oRS still holds the result of the OUQR lookup above, so EoF here means the query is new.
        ' Running another query on oRS before this point would switch Add and Update.
        If oRS.EoF = False Then
            If OverwriteQuery Then
                RetCode = oQuery.Update
            Else
                ' An existing query that is not overwritten still counts as success, and it is
                ' still attached to the form below.
                RetCode = 0
            End If
        Else
            RetCode = oQuery.Add
        End If
        If RetCode <> 0 Then
            If System.Runtime.InteropServices.Marshal.IsComObject(oQuery) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oQuery)
            If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
            Return -1
        End If

        '---Affectation de requete à sa place

        'Recuperation internal key
        oRS.DoQuery("SELECT ""IntrnalKey"" FROM ""OUQR"" WHERE ""QCategory""=" + CatID.ToString + " AND ""QName""='" & Objets.StrClean(QueryName, False) & "'")
        If oRS.EoF Then
            If System.Runtime.InteropServices.Marshal.IsComObject(oQuery) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oQuery)
            If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
            Return -1
        End If
        QueryID = oRS.Fields.Item("IntrnalKey").Value

        'Affectation sur le soft
        If (Form Is Nothing = False) And (Item Is Nothing = False) Then

            'Verif si Form est une table utilisateur, recuperation formid,...
            If Form.StartsWith("@") Then
                Dim oRS2 As SAPquadaTec.Recordset = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
                ' A user table's form ID is 11000 plus its table number, so table 5 gives "11005".
                ' The caller's Item becomes the column and the item is fixed to "3".
                oRS2.DoQuery("SELECT CAST(11000+""TblNum"" AS VARCHAR(5)) AS ""FormID"" FROM ""OUTB"" WHERE ""TableName""='" & Objets.StrClean(Form.Substring(1), False) & "'")
                If oRS2.EoF Then
                    Throw New System.Exception("Impossible d'affecter la requête " + QueryName + " à la table " + Form + " : Table utilisateur inexistante")
                End If
                Form = oRS2.Fields.Item(0).Value
                Col = Item
                Item = "3"
            End If


            'Rechercher la doc d'index
            oFormSearch = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oFormattedSearches)
            ' A Col of "-1" marks a header field, so the existing attachment is looked up without
            ' a ColID filter.
            If Col <> "-1" Then
                oRS.DoQuery("SELECT ""IndexID"" FROM ""CSHS"" WHERE ""FormID""='" & Objets.StrClean(Form, False) & "' AND ""ItemID""='" & Objets.StrClean(Item, False) & "' AND ""ColID""='" & Objets.StrClean(Col, False) & "'")
            Else
                oRS.DoQuery("SELECT ""IndexID"" FROM ""CSHS"" WHERE ""FormID""='" & Objets.StrClean(Form, False) & "' AND ""ItemID""='" & Objets.StrClean(Item, False) & "'")
            End If

            ' If no attachment exists, oFormSearch stays empty and is added below. Otherwise it is
            ' loaded so Update can rewrite it.
            If oRS.EoF = False Then
                oFormSearch.GetByKey(oRS.Fields.Item("IndexID").Value)
            End If
            oFormSearch.Action = SAPquadaTec.BoFormattedSearchActionEnum.bofsaQuery
            oFormSearch.FormID = Form
            oFormSearch.ItemID = Item
            If Col <> "-1" Then oFormSearch.ColumnID = Col
            oFormSearch.QueryID = QueryID
            If OnUpdatedItem Is Nothing = False Then
                ' ByField is YES only for header fields. For a column, the trigger field is set
                ' with ByField NO.
                oFormSearch.ByField = IIf(Col = "-1", SAPquadaTec.BoYesNoEnum.tYES, SAPquadaTec.BoYesNoEnum.tNO)
                oFormSearch.Refresh = SAPquadaTec.BoYesNoEnum.tYES
                oFormSearch.FieldID = OnUpdatedItem
            End If

            ' This EoF refers to the CSHS lookup, not the query lookup. An existing attachment is
            ' changed only when OverwriteQuery is True.
            If oRS.EoF Then
                RetCode = oFormSearch.Add
            Else
                If OverwriteQuery Then
                    RetCode = oFormSearch.Update
                Else
                    RetCode = 0
                End If

            End If
            If RetCode <> 0 Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oQuery) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oQuery)
                If System.Runtime.InteropServices.Marshal.IsComObject(oFormSearch) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oFormSearch)
                If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
                Return -1
            End If

            If System.Runtime.InteropServices.Marshal.IsComObject(oFormSearch) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oFormSearch)
        End If

        If System.Runtime.InteropServices.Marshal.IsComObject(oQuery) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oQuery)
        If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
        Return 0
    End Function

    ''' <summary>
    ''' Exécute une requête utilisateur existante dans une catégorie donnée.
    ''' </summary>
    ''' <param name="CatName">Intitulé de la catégorie de requêtes</param>
    ''' <param name="QueryName">Intitulé de la requête utilisateur</param>
    Public Shared Sub ExecuteUserQuery(ByVal CatName As String, ByVal QueryName As String)

        ' The cache is Static, so every caller shares it for the life of the process. Keys keep
        ' the caller's casing, while menu matching ignores case.
        Static MenuCache As New Hashtable

        If MenuCache.ContainsKey(CatName & "->" & QueryName) Then
            SBOapp.ActivateMenuItem(MenuCache(CatName & "->" & QueryName))
            Exit Sub
        End If

        Dim CatFound, QuerFound As Boolean
        Dim oMenu As SAPbouiCOM.Menus
        Dim i, j As Integer
        CatFound = False
        QuerFound = False
        oMenu = SBOapp.Menus.Item("53248").SubMenus
        For i = 0 To oMenu.Count - 1
            Try
                If oMenu.Item(i).String.ToUpper = CatName.ToUpper Then
                    CatFound = True
                    Exit For
                End If
            Catch ex As Exception
                ' An unreadable category is reported on the status bar and skipped, and the search
                ' goes on with the next one.
                StatusBarSetText("Attention : La catégorie de requêtes utilisateur numéro " + (i + 1).ToString + " est inaccessible : " + ex.Message, SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            End Try
        Next

        If CatFound = False Then
            Throw New Exception("Le menu n'existe pas")        'Catégorie non trouvée
        Else
            ' i still holds the index of the matching category, because the loop was left with
            ' Exit For.
            oMenu = oMenu.Item(i).SubMenus
            For j = 0 To oMenu.Count - 1
                If oMenu.Item(j).String.ToUpper = QueryName.ToUpper Then
                    QuerFound = True
                    ' Only the menu UID is cached, so later calls go straight to ActivateMenuItem
                    ' without walking the menus.
                    MenuCache.Add(CatName & "->" & QueryName, oMenu.Item(j).UID)
                    oMenu.Item(j).Activate()
                    Exit For
                End If
            Next
            If QuerFound = False Then
                Throw New Exception("Le menu n'existe pas")    'Requête non trouvée
            End If
        End If

    End Sub

#End Region

#Region "Autorisations"

    ''' <summary>
    ''' Crée les autorisations systèmes liées à une version
    ''' </summary>
    ''' <param name="TableName">Nom de la table utilisateur</param>
    ''' <param name="ParentPermKey">Clé de l'autorisation parente</param>
    ''' <returns>0 si ok, code d'erreur de création sinon, -1 en cas d'annulation (table non existante)</returns>
    Public Shared Function CheckAuth(ByVal TableName As String, ByVal ParentPermKey As String) As Integer
        Dim oRS As SAPquadaTec.Recordset
        Dim oUPT As SAPquadaTec.UserPermissionTree
        oRS = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        oRS.DoQuery("Select * from ""OUTB"" where ""TableName""='" & Replace(TableName, "'", "''") & "'")

        If oRS.EoF = False Then
            oUPT = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserPermissionTree)
            ' The permission ID is the prefix plus the table number, so table 5 gives
            ' "IXVINOR_UDT5". HasAuthOnUDT builds the same ID and must stay in step with this one.
            If oUPT.GetByKey("IXVINOR_UDT" + oRS.Fields.Item("TblNum").Value.ToString) = False Then

                oUPT.PermissionID = "IXVINOR_UDT" + oRS.Fields.Item("TblNum").Value.ToString
                oUPT.Name = "Table " + TableName
                oUPT.ParentID = ParentPermKey
                ' The table number is padded to three digits, so table 5 gives form type "11005".
                ' This matches 11000 plus TblNum for tables numbered below 1000.
                oUPT.UserPermissionForms.FormType = "11" + oRS.Fields.Item("TblNum").Value.ToString.PadLeft(3, "0"c)
                oUPT.Options = SAPquadaTec.BoUPTOptions.bou_FullReadNone

                If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
                ' The return value is the result code of Add. An existing permission returns 0 and
                ' is left unchanged, and a missing table returns -1.
                Return oUPT.Add

            Else

                If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
                Return 0

            End If
        Else

            If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
            Return -1

        End If


    End Function

    ''' <summary>
    ''' Indique si l'utilisateur dispose de l'autorisation demandée.
    ''' </summary>
    ''' <param name="PermKey">Clé de l'autorisation demandée</param>
    ''' <returns>Valeur de la constantes BoPermission SAP</returns>
    Public Shared Function HasAuth(ByVal PermKey As String) As String
        Dim oSBObob As SAPquadaTec.SBObob
        Dim oRS As SAPquadaTec.Recordset
        oSBObob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
        oRS = oSBObob.GetSystemPermission(SBOcomp.UserName, PermKey)
        ' The raw BoPermission value is converted to its valid-value string. GetAuth returns the
        ' same value as the enum instead.
        Dim toRet As String = oSBObob.ConvertEnumValueToValidValue("BoPermission", oRS.Fields.Item(0).Value)
        If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
        Return toRet
    End Function

    ''' <summary>
    ''' Renvoie le niveau d'autorisation en tant que constante
    ''' </summary>
    ''' <param name="PermKey">Clé de l'autorisation</param>
    ''' <returns>Valeur de la constante</returns>
    Public Shared Function GetAuth(ByVal PermKey As String) As SAPquadaTec.BoPermission
        Dim oSBObob As SAPquadaTec.SBObob
        Dim oRS As SAPquadaTec.Recordset
        oSBObob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
        oRS = oSBObob.GetSystemPermission(SBOcomp.UserName, PermKey)
        Dim toRet As SAPquadaTec.BoPermission = oRS.Fields.Item(0).Value
        If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
        Return toRet
    End Function

    ''' <summary>
    ''' Indique si l'utilisateur dispose de l'autorisation demandée pour une table utilisateur.
    ''' </summary>
    ''' <param name="TableName">Nom de la table utilisateur</param>
    ''' <returns>Valeur de la constantes BoPermission SAP</returns>
    Public Shared Function HasAuthOnUDT(ByVal TableName As String) As String
        Dim oRS As SAPquadaTec.Recordset
        oRS = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        oRS.DoQuery("Select * from ""OUTB"" where ""TableName""='" & Replace(TableName, "'", "''") & "'")

        If oRS.EoF = False Then

            Dim toRet As String
            Dim oSBObob As SAPquadaTec.SBObob
            oSBObob = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoBridge)
            oRS = oSBObob.GetSystemPermission(SBOcomp.UserName, "IXVINOR_UDT" + oRS.Fields.Item("TblNum").Value.ToString)
            toRet = oSBObob.ConvertEnumValueToValidValue("BoPermission", oRS.Fields.Item(0).Value)
            If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
            Return toRet

        Else

            If System.Runtime.InteropServices.Marshal.IsComObject(oRS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRS)
            ' A table missing from OUTB is reported as "N".
            Return "N"

        End If
    End Function

#End Region

    ''' <summary>
    ''' Retourne le FormID d'une table utilisateur donnée.
    ''' </summary>
    ''' <param name="pUserTable">Table utilisateur</param>
    ''' <returns></returns>
    Public Shared Function GetUserTableFormID(ByVal pUserTable As String) As String
        Dim tbNom As String = pUserTable
        Dim oRs As SAPquadaTec.Recordset

        ' The table name is accepted with or without the leading "@". The form ID uses the same
        ' 11000 plus TblNum rule as CheckFormatedSearch.
        If tbNom.StartsWith("@") Then
            tbNom = tbNom.Substring(1)
        End If

        oRs = SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        oRs.DoQuery("SELECT CAST(11000+""TblNum"" AS VARCHAR(5)) AS ""FormID"" FROM ""OUTB"" WHERE ""TableName""='" & Objets.StrClean(tbNom, False) & "'")

        If oRs.EoF Then
            If System.Runtime.InteropServices.Marshal.IsComObject(oRs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
            Throw New System.Exception("Table utilisateur '" + pUserTable + "' inexistante")
        End If

        GetUserTableFormID = oRs.Fields.Item(0).Value
        If System.Runtime.InteropServices.Marshal.IsComObject(oRs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oRs)
    End Function

    ''' <summary>
    ''' Recharge la vue d'un formulaire
    ''' </summary>
    ''' <param name="pformUID"></param>
    Public Sub ReLoadForm(ByVal pformUID As String, Optional ByVal ItemKey As String = "8")
        Dim sKeyValue As String

        ' The form is reloaded only in OK or view mode. In any other mode it is left unchanged.
        If SBOforms.Item(pformUID).Mode = SAPbouiCOM.BoFormMode.fm_OK_MODE Or SBOforms.Item(pformUID).Mode = SAPbouiCOM.BoFormMode.fm_VIEW_MODE Then
            ' The key value is read before switching to find mode. It is then written back and
            ' item "1" is clicked, so the same record is searched for again.
            sKeyValue = SBOforms.Item(pformUID).Items.Item(ItemKey).Specific.String
            SBOforms.Item(pformUID).Select()
            SBOforms.Item(pformUID).Mode = SAPbouiCOM.BoFormMode.fm_FIND_MODE
            SBOforms.Item(pformUID).Items.Item(ItemKey).Specific.String = sKeyValue
            SBOforms.Item(pformUID).Items.Item("1").Click(SAPbouiCOM.BoCellClickType.ct_Regular)
        End If

    End Sub

#Region "Grid"

    ''' <summary>
    ''' Sélection classique d'une ligne de grille en fonction de la sélection.
    ''' </summary>
    ''' <param name="pGrid">Grille SBO</param>
    ''' <param name="pEvent">Evénement de la sélection (obligatoirement OnClick ou OnPressed, ou bien ajouter ou modifier la ligne de détection de l'event)</param>
    Public Shared Sub SelectGridRow(ByRef pGrid As SAPbouiCOM.Grid, ByVal pEvent As SAPbouiCOM.ItemEvent)

        'Deselectionne tout si on clique dans le vide
        If pEvent.Row = -1 AndAlso Not (pGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto AndAlso pEvent.ColUID = "RowsHeader") Then
            ' A click outside any row clears the whole selection, except on RowsHeader in ms_Auto mode (select all below).
            If pGrid.Rows.SelectedRows.Count > 0 Then
                pGrid.Rows.SelectedRows.Clear()
            End If

            'Mode ligne
        ElseIf pGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Single Then
            'Clic sur une ligne deja selectionnée : deselectionne
            If pGrid.Rows.IsSelected(pEvent.Row) Then
                pGrid.Rows.SelectedRows.Clear()
            Else
                'Déselectionne l'ancienne ligne et ajoute la nouvelle à la sélection
                pGrid.Rows.SelectedRows.Clear()
                pGrid.Rows.SelectedRows.Add(pEvent.Row)
            End If

        ElseIf pGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto Then
            'Selectionner tout
            If pEvent.Row = -1 AndAlso pEvent.ColUID = "RowsHeader" Then
                pGrid.Rows.SelectedRows.AddRange(0, pGrid.Rows.Count)

                'Selectionner une ligne       
            Else
                Dim DernOrig As Integer = -1
                'Recuperer la derniere ligne selectionnée
                If pEvent.Modifiers = SAPbouiCOM.BoModifiersEnum.mt_None Then
                    pGrid.Rows.SelectedRows.Clear()
                End If
                If pGrid.Rows.SelectedRows.Count >= 1 Then
                    ' The anchor for a range is the last entry in SelectedRows. It stays -1 when
                    ' nothing is selected, and then a range click does nothing.
                    DernOrig = pGrid.Rows.SelectedRows.Item(pGrid.Rows.SelectedRows.Count - 1, 0)
                End If
                If (pEvent.Modifiers <> 512) Then
                    If pGrid.Rows.IsSelected(pEvent.Row) Then
                        pGrid.Rows.SelectedRows.Remove(pEvent.Row)
                    Else
                        pGrid.Rows.SelectedRows.Add(pEvent.Row)
                    End If
                Else
                    'Touche shift enfoncée
                    If DernOrig <> -1 Then
                        If pEvent.Row < DernOrig Then
                            ' The range includes both ends. With anchor 4 and a click on row 1,
                            ' AddRange(1, 4) selects rows 1 to 4.
                            pGrid.Rows.SelectedRows.AddRange(pEvent.Row, 1 + DernOrig - pEvent.Row)
                        Else
                            ' With anchor 2 and a click on row 5, AddRange(2, 4) selects rows 2 to
                            ' 5.
                            pGrid.Rows.SelectedRows.AddRange(DernOrig, 1 + pEvent.Row - DernOrig)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sélection ou désélection d'une ligne et de ses lignes filles. Ne fonctionne pas avec la sélection multiple.
    ''' </summary>
    ''' <param name="pGrid">Grille sur laquelle effectuer la modification.</param>
    ''' <param name="pRow">Index de la ligne à modifier.</param>
    ''' <param name="pSelected">Modifier dans le sens de la sélection ou de la désélection.</param>
    Public Shared Sub SelectGridRow_Recurs(ByRef pGrid As SAPbouiCOM.Grid, ByVal pRow As Integer, ByVal pSelected As Boolean)

        ' Retrait de la sélection actuelle
        If pGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Single Then
            ' In single mode, only pRow itself is changed and its children are not visited.
            pGrid.Rows.SelectedRows.Clear()
        End If

        ' Modification de la ligne en cours
        If pSelected Then
            pGrid.Rows.SelectedRows.Add(pRow)
        ElseIf pGrid.Rows.IsSelected(pRow) Then
            pGrid.Rows.SelectedRows.Remove(pRow)
        End If

        ' Appel récursif
        If pGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto Then
            If Not pGrid.Rows.IsLeaf(pRow) Then
                If Not pGrid.Rows.IsExpanded(pRow) Then
                    ' The row is expanded before the loop so its children exist as grid rows.
                    pGrid.Rows.Expand(pRow)
                End If
                ' On part du principe que les lignes filles vont être placées après la ligne parente.
                ' Rows.Count est relu à chaque tour : l'expansion d'une ligne petite-fille ajoute des lignes.
                Dim i As Integer = pRow
                While i < pGrid.Rows.Count
                    ' Only direct children are handled here. Each recursive call then handles that
                    ' child's own children.
                    If pGrid.Rows.GetParent(i) = pRow Then
                        SelectGridRow_Recurs(pGrid, i, pSelected)
                    End If
                    i += 1
                End While
            End If
        End If

    End Sub

#End Region

#Region "Utilitaires"

    ''' <summary>
    ''' Convertit un recordset en datatable
    ''' </summary>
    ''' <param name="pTb">Recordset d'origine</param>
    ''' <returns>Datatable contenant les données</returns>
    Public Shared Function RecordsetToDatatable(ByVal pTb As SAPquadaTec.Recordset) As System.Data.DataTable
        Dim oTb As New System.Data.DataTable
        Dim oCol As System.Data.DataColumn
        Dim oFld As SAPquadaTec.Field
        Dim oFlds As SAPquadaTec.Fields
        Dim j As Integer
        Dim i As DataRow
        'Créer les colonnes
        oFlds = pTb.Fields
        For j = 0 To oFlds.Count - 1
            oFld = oFlds.Item(j)
            ' Field types not listed below keep the DataColumn default of String. Two fields with
            ' the same name make Columns.Add throw.
            oCol = New DataColumn(oFld.Name)
            Select Case oFld.Type
                Case SAPquadaTec.BoFieldTypes.db_Alpha, SAPquadaTec.BoFieldTypes.db_Memo : oCol.DataType = GetType(String)
                Case SAPquadaTec.BoFieldTypes.db_Float, SAPquadaTec.BoFieldTypes.db_Numeric : oCol.DataType = GetType(Double)
                Case SAPquadaTec.BoFieldTypes.db_Date : oCol.DataType = GetType(Date)
            End Select

            oTb.Columns.Add(oCol)
        Next

        'Remplir les colonnes
        pTb.MoveFirst()
        ' An empty recordset gives a table with columns and no rows.
        While pTb.EoF = False
            i = oTb.NewRow
            For j = 0 To oFlds.Count - 1
                oFld = oFlds.Item(j)
                i.Item(oFld.Name) = oFld.Value
            Next
            oTb.Rows.Add(i)
            pTb.MoveNext()
        End While
        Return oTb
    End Function

#End Region

End Class
