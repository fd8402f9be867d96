Imports B1_AutoPriceLists_Tools
Imports ObsaTix
Imports System.ServiceProcess

Partial Class FrmMaster
    ''' <summary>
    ''' Special entries placed ahead of the real price-list names in several combos; they are saved
    ''' as plain text, the same way a list name is.
    ''' </summary>
    Private Const DernierPA As String = "(Dernier Prix d'achat)"
    Private Const DernierPD As String = "(Dernier Prix déterminé)"
    Private Const ListeNom As String = "(Liste définie dans la nomenclature)"
    ''' <summary>
    ''' Name of the Windows service that the Service box shows, starts and stops.
    ''' </summary>
    Private Const ServiceName As String = "B1AutoPriceLists"
    ''' <summary>
    ''' Instance codes kept index for index with cInstance.Items, so a selected position maps to its
    ''' instance code; refilled only by ChargeInstances.
    ''' </summary>
    Private vInstances As New List(Of Integer)

    ''' <summary>
    ''' Calls DoEvents so the status bar repaints even while a long synchronous operation holds the
    ''' UI thread.
    ''' </summary>
    Private Sub Statut(pMessage As String)
        tStatusText.Text = pMessage
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns 0 when no instance is selected. Elsewhere instance 0 is treated as the Standard one:
    ''' it cannot be made Standard, and it gets no suffix in the schedule key.
    ''' </summary>
    Private ReadOnly Property InstanceCourante As Integer
        Get
            Return If(cInstance.SelectedIndex < 0, 0, vInstances(cInstance.SelectedIndex))
        End Get
    End Property

    ''' <summary>
    ''' Guard used by the handlers that need both a company and an instance; it tells the user
    ''' before refusing.
    ''' </summary>
    Private Function SocieteChoisie() As Boolean
        If cSociete.SelectedIndex >= 0 AndAlso cInstance.SelectedIndex >= 0 Then Return True
        MessageBox.Show("Choisissez d'abord une société et une instance.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

    ''' <summary>
    ''' The enum combos are filled first so that AfficheParams can later select values in them.
    ''' RemplirListes(Nothing) leaves only the special entries, because Lire returns empty lists
    ''' without a database. No company is selected here, so no instance loads until the user picks
    ''' one. Modes then aligns the panels with the default radio buttons.
    ''' </summary>
    Private Sub FrmMaster_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cUpdateCompProd_CalculationMethod.Items.AddRange([Enum].GetNames(GetType(B1PriceLists.en_UpdateNomenclatureProdComp_CalculationMethod)))
        For Each v As B1PriceLists.en_DisassemblyBoM_VentilationType In [Enum].GetValues(GetType(B1PriceLists.en_DisassemblyBoM_VentilationType))
            cTypeVentilationNomDisassembly.Items.Add(B1PriceLists.en_DisassemblyBoM_VentilationType_ToString(v))
        Next
        ' Aucun code ne gère les packages de requêtes : ces contrôles restent inactifs.
        For Each c As Control In New Control() {cPackageList, bImportPackageSQL, cPackageList_Lot, bImportPackageLots}
            c.Enabled = False
        Next
        RemplirListes(Nothing)
        ChargeSocietes(False)
        Modes(Nothing, Nothing)
        RefreshService(False)
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' pRelire is passed straight to Settings. The general-settings menu passes True so the
    ''' companies list is rebuilt from the settings just edited.
    ''' </summary>
    Private Sub ChargeSocietes(pRelire As Boolean)
        cSociete.Items.Clear()
        Try
            With B1AutoPriceLists_Tools.Settings(pRelire)
                For i As Integer = 0 To .DBCount - 1
                    cSociete.Items.Add(.DBItem(i).name)
                Next
            End With
            ' The count is taken after the loop, so it is also 0 when no database is configured.
            Statut(cSociete.Items.Count & " société(s) paramétrée(s)")
        Catch ex As Exception
            Statut("Lecture des paramètres généraux impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub ParamètresGénérauxToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParamètresGénérauxToolStripMenuItem.Click
        Using f As New FrmParametresGeneraux(B1AutoPriceLists_Tools.Settings(True))
            ' Cancelling leaves the Using block, which disposes the dialog, and skips reloading
            ' the companies.
            If f.ShowDialog(Me) <> DialogResult.OK Then Return
        End Using
        ChargeSocietes(True)
    End Sub

#Region "Listes de choix"
    ''' <summary>
    ''' Returns the first column of each row as text, with pPrefixe in front. For example, AliasID
    ''' "Cost" with "U_" gives "U_Cost". On a read error the message goes to the status bar and the
    ''' rows read so far are returned, so the caller always gets a list.
    ''' </summary>
    Private Function Lire(pSQL As String, pDBName As String, Optional pPrefixe As String = "") As List(Of String)
        Dim vListe As New List(Of String)
        If pDBName Is Nothing Then Return vListe
        Try
            Dim rs As ADODB.Recordset = B1AutoPriceLists_Tools.ExecuteRead(pSQL, pDBName)
            While Not rs.EOF
                vListe.Add(pPrefixe & rs.Fields(0).Value.ToString)
                rs.MoveNext()
            End While
            rs.Close()
        Catch ex As Exception
            Statut("Lecture des listes de " & pDBName & " impossible : " & ex.Message)
        End Try
        Return vListe
    End Function

    ''' <summary>
    ''' Special entries always come first. For example, the document base-price combos end up as
    ''' DernierPA, DernierPD, then the price lists in OPLN number order.
    ''' </summary>
    Private Sub Remplir(pItems As IList, pValeurs As List(Of String), ParamArray pSpeciaux() As String)
        pItems.Clear()
        For Each s As String In pSpeciaux : pItems.Add(s) : Next
        For Each s As String In pValeurs : pItems.Add(s) : Next
    End Sub

    ''' <summary>
    ''' Called with Nothing at startup and with the company name once connected. Every combo and
    ''' grid column gets its choices for that database here, before any parameters are displayed.
    ''' </summary>
    Private Sub RemplirListes(pDBName As String)
        Dim vListes = Lire("SELECT ""ListName"" FROM OPLN ORDER BY ""ListNum""", pDBName)
        Dim vZU = Lire("SELECT ""AliasID"" FROM CUFD WHERE ""TableID""='OITM'", pDBName, "U_")
        ' The same alias can exist on both the batch table and the serial table, hence DISTINCT.
        Dim vZULots = Lire("SELECT DISTINCT ""AliasID"" FROM CUFD WHERE ""TableID"" IN ('OBTN','OSRN')", pDBName, "U_")
        Dim vDevises = Lire("SELECT ""CurrCode"" FROM OCRN", pDBName)
        Remplir(cZUPriceList.Items, vListes) : Remplir(cZUPriceListe.Items, vListes)
        Remplir(cZu.Items, vZU) : Remplir(cZuCurrency.Items, vDevises)
        Remplir(cSQLPriceList.Items, vListes) : Remplir(cLotsZU.Items, vZULots)
        Remplir(cBasePriceLotsFromZU.Items, vZULots)
        For Each c As ComboBox In New ComboBox() {cBasePriceListDoc, cBasePriceListDoc2, cUnitPriceListSalesDoc, cUnitPriceListPurDoc}
            Remplir(c.Items, vListes, DernierPA, DernierPD)
        Next
        Remplir(cBasePriceListNom.Items, vListes, DernierPA, DernierPD, ListeNom)
        Remplir(cBasePriceListNomVte.Items, vListes, DernierPA, DernierPD, ListeNom)
        Remplir(cPriceListNom.Items, vListes, ListeNom) : Remplir(cPriceListNomVte.Items, vListes, ListeNom)
        Remplir(cBasePriceListNomDisassembly.Items, vListes)
    End Sub

    ''' <summary>
    ''' Adds a saved value that the current database lists do not offer, so the combo column can
    ''' still display it. Empty values are skipped to keep blank choices out of the list.
    ''' </summary>
    Private Sub AjouteChoix(pCol As DataGridViewComboBoxColumn, pValeur As String)
        If pValeur <> "" AndAlso Not pCol.Items.Contains(pValeur) Then pCol.Items.Add(pValeur)
    End Sub

    ''' <summary>
    ''' A DataGridViewComboBoxColumn raises DataError when a cell value is not among its items.
    ''' Suppressing the exception keeps the grid usable instead of showing the default error dialog.
    ''' </summary>
    Private Sub Grilles_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles lPriceZU.DataError, lPriceSQL.DataError, lPriceLots.DataError
        e.ThrowException = False
    End Sub
#End Region

#Region "Société et instances"
    ''' <summary>
    ''' Passes 0 so the Standard instance is preferred, or the first instance when code 0 is not in
    ''' the list.
    ''' </summary>
    Private Sub cSociete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cSociete.SelectedIndexChanged
        ChargeInstances(0)
    End Sub

    ''' <summary>
    ''' Clears both the combo and vInstances together to keep them aligned. pInstance chooses which
    ''' instance to select afterwards.
    ''' </summary>
    Private Sub ChargeInstances(pInstance As Integer)
        cInstance.Items.Clear() : vInstances.Clear()
        If cSociete.SelectedIndex < 0 Then Return
        Me.Cursor = Cursors.WaitCursor
        Try
            Statut("Connexion à la société " & cSociete.Text & "…")
            ' Table des paramètres et champs utilisateur de l'extension, créés s'ils manquent
            LorriNo.SBOTools.SBOcomp = B1AutoPriceLists_Tools.GetConnection(cSociete.Text)
            LorriNo.SBOTools.CheckInstall(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "B1AutoPriceLists.o1umd"), False, False, False, False)
            ' Lists are refilled for this company before the instances load, so the selection
            ' below finds its choices ready.
            RemplirListes(cSociete.Text)
            For Each r As DataRow In B1PriceLists.LoadInstances(cSociete.Text).Rows
                vInstances.Add(CInt(r("Code"))) : cInstance.Items.Add(r("Name").ToString)
            Next
            ' IndexOf gives -1 when pInstance is absent, and Math.Max turns that into the first
            ' entry. For example, with codes {0, 3, 5}, pInstance 5 selects index 2 and pInstance
            ' 7 selects index 0. Changing SelectedIndex raises cInstance_SelectedIndexChanged,
            ' which loads that instance's parameters.
            cInstance.SelectedIndex = Math.Max(0, vInstances.IndexOf(pInstance))
        Catch ex As Exception
            Statut("Lecture des instances de " & cSociete.Text & " impossible : " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cInstance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cInstance.SelectedIndexChanged
        ' Nothing selected means there are no parameters to load.
        If cInstance.SelectedIndex < 0 Then Return
        Try
            Dim vParams As B1PriceLists = B1PriceLists.LoadFromUDT(cSociete.Text, InstanceCourante, Nothing)
            ' When nothing is stored for this company and instance, a fresh object carrying only
            ' DBName and Instance supplies the defaults shown on screen.
            If vParams Is Nothing Then
                vParams = New B1PriceLists With {.DBName = cSociete.Text, .Instance = InstanceCourante}
                lInfoLecture.Text = "Aucun paramètre enregistré : valeurs par défaut"
            Else
                lInfoLecture.Text = "Paramètres lus le " & Now.ToString("dd/MM/yyyy HH:mm")
            End If
            AfficheParams(vParams)
            Statut("Paramètres de " & cSociete.Text & " / " & cInstance.Text & " chargés")
        Catch ex As Exception
            Statut("Lecture des paramètres impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub bSaveSoc_Click(sender As Object, e As EventArgs) Handles bSaveSoc.Click
        If Not SocieteChoisie() Then Return
        Try
            ' Saves what the screen currently shows, rebuilt by LitParams, not the object that was
            ' loaded.
            LitParams().SaveToUDT()
            Statut("Paramètres de " & cSociete.Text & " / " & cInstance.Text & " enregistrés")
        Catch ex As Exception
            Statut("Enregistrement impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub bNewInstance_Click(sender As Object, e As EventArgs) Handles bNewInstance.Click
        If cSociete.SelectedIndex < 0 Then Return
        Try
            ' A negative result is the refusal case, reported as needing the Standard instance
            ' saved first. Otherwise the list is reloaded with the new instance selected.
            Dim vNo As Integer = B1PriceLists.CreateInstance(cSociete.Text)
            If vNo < 0 Then
                Statut("Enregistrez d'abord l'instance Standard")
            Else
                ChargeInstances(vNo)
                Statut("Instance " & vNo & " créée")
            End If
        Catch ex As Exception
            Statut("Création de l'instance impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub bDefineStandard_Click(sender As Object, e As EventArgs) Handles bDefineStandard.Click
        ' Instance 0 is skipped: it is already the one selected as Standard.
        If Not SocieteChoisie() OrElse InstanceCourante = 0 Then Return
        Try
            ' In this single-line If, both the reload and the message run only when
            ' SetStandardInstance returns True. The reload selects code 0 again.
            If B1PriceLists.SetStandardInstance(cSociete.Text, InstanceCourante) Then ChargeInstances(0) : Statut("L'instance est devenue l'instance Standard")
        Catch ex As Exception
            Statut("Changement de l'instance Standard impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub bDelete_Click(sender As Object, e As EventArgs) Handles bDelete.Click
        If Not SocieteChoisie() Then Return
        If MessageBox.Show("Supprimer les paramètres de " & cSociete.Text & " / " & cInstance.Text & " ?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Try
            ' LitParams supplies the company and instance to delete. Afterwards the reload falls
            ' back to instance 0 or the first remaining one.
            LitParams().DeleteFromUDT()
            ChargeInstances(0)
            Statut("Paramètres supprimés")
        Catch ex As Exception
            Statut("Suppression impossible : " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Contrôles <-> B1PriceLists"
    ''' <summary>
    ''' A DropDownList combo can only select one of its items, so the value is matched through
    ''' SelectedItem. Editable combos accept free text, and Nothing becomes "".
    ''' </summary>
    Private Sub Choix(pCombo As ComboBox, pValeur As String)
        If pCombo.DropDownStyle = ComboBoxStyle.DropDownList Then
            pCombo.SelectedItem = pValeur
        Else
            pCombo.Text = If(pValeur, "")
        End If
    End Sub

    ''' <summary>
    ''' An empty cell yields "" rather than Nothing, and surrounding spaces are removed before the
    ''' value is stored.
    ''' </summary>
    Private Function Cellule(pRow As DataGridViewRow, pCol As Integer) As String
        Return If(pRow.Cells(pCol).Value, "").ToString.Trim
    End Function

    ''' <summary>
    ''' Mirror of LitParams: every property written to a control here must be read back there, or it
    ''' is lost on save. Each grid row's values are first added to their combo columns through
    ''' AjouteChoix so the rows can display them.
    ''' </summary>
    Private Sub AfficheParams(p As B1PriceLists)
        chUpdateZU.Checked = p.UpdatePricesFromZU : chPrecalcZU.Checked = p.ZU_Do_Precalcul : tPrecalcZU.Text = p.ZU_Precalcul
        lPriceZU.Rows.Clear()
        For i As Integer = 0 To p.ZU_ListCount - 1
            AjouteChoix(cZUPriceList, p.ZU_ListName(i)) : AjouteChoix(cZu, p.ZU_Src(i)) : AjouteChoix(cZuCurrency, p.ZU_Devise(i))
            lPriceZU.Rows.Add(p.ZU_ListName(i), p.ZU_Src(i), p.ZU_Devise(i))
        Next
        chUpdateSQL.Checked = p.UpdatePricesFromSQL : chPrecalcSQL.Checked = p.SQL_Do_Precalcul : tPrecalcSQL.Text = p.SQL_Precalcul
        ' Each radio pair is set explicitly on both sides. LitParams reads back only one radio of
        ' each pair.
        crPriceSQLSpecific.Checked = p.SQL_LoadItemSpecificZUMode : crPriceSQLStandard.Checked = Not p.SQL_LoadItemSpecificZUMode
        tPriceSQLSpecificZU.Text = p.SQL_LoadItemSpecificZU : tPriceSQLComplement.Text = p.SQL_LoadItemComplement
        lPriceSQL.Rows.Clear()
        For i As Integer = 0 To p.SQL_ListCount - 1
            AjouteChoix(cSQLPriceList, p.SQL_ListName(i))
            lPriceSQL.Rows.Add(p.SQL_ListName(i), p.SQL_Src(i))
        Next
        chUpdateLots.Checked = p.UpdateZULots : chPrecalcLots.Checked = p.Lots_Do_Precalcul : tPrecalcLots.Text = p.Lots_Precalcul
        lPriceLots.Rows.Clear()
        For i As Integer = 0 To p.Lots_ZUCount - 1
            AjouteChoix(cLotsZU, p.Lots_ZUName(i))
            lPriceLots.Rows.Add(p.Lots_ZUName(i), p.Lots_Src(i))
        Next
        chUpdateBasePriceDocs.Checked = p.UpdateBasePriceOnDoc
        chDevis.Checked = p.UpdateQuotation : chCommandes.Checked = p.UpdateOrders : chBL.Checked = p.UpdateDeliveries
        chFactures.Checked = p.UpdateInvoices : chRetours.Checked = p.UpdateReturns : chAvoir.Checked = p.UpdateCreditNotes
        tFiltreDoc.Text = p.DocumentToUpdate : tPrecalcul.Text = p.BasePricePrecalcul
        crRequete.Checked = p.BasePriceFromQuery : crListe.Checked = Not p.BasePriceFromQuery : tQuery.Text = p.BasePriceQuery
        Choix(cBasePriceListDoc, p.BasePriceListDoc) : chUseBasePriceListDoc2.Checked = p.UseBasePriceListDoc2 : Choix(cBasePriceListDoc2, p.BasePriceListDoc2)
        chUpdateBasePriceDocsFromLots.Checked = p.UpdateBasePriceDocsFromLots : Choix(cBasePriceLotsFromZU, p.BasePriceZULots)
        chUpdateBasePriceNom.Checked = p.UpdateNomenclatureCostPrice : chBasePriceNomConvertDPA.Checked = p.UpdateNomenclatureConvertDPA
        Choix(cBasePriceListNom, p.BasePriceNomenclautreComponents) : Choix(cPriceListNom, p.TargetPriceListNomenclatures)
        chUpdateBasePriceNomVte.Checked = p.UpdateNomenclatureVteCostPrice : chBasePriceNomVteConvertDPA.Checked = p.UpdateNomenclatureVteConvertDPA
        Choix(cBasePriceListNomVte, p.BasePriceNomenclautreVteComponents) : Choix(cPriceListNomVte, p.TargetPriceListNomenclaturesVte)
        chUpdateCompPrice.Checked = p.UpdateNomenclatureCompPrice : chUpdateCompAss.Checked = p.UpdateNomenclatureAssComp
        chUpdateCompVentes.Checked = p.UpdateNomenclatureVentesComp : chUpdateCompModel.Checked = p.UpdateNomenclatureModelComp
        chUpdateCompProd.Checked = p.UpdateNomenclatureProdComp
        ' The combo holds the enum names added at load, so ToString of the enum value matches one
        ' of its items.
        Choix(cUpdateCompProd_CalculationMethod, p.UpdateNomenclatureProdComp_CalculationMethod.ToString)
        Choix(cBasePriceListNomDisassembly, p.DisassemblyBoM_BasePrice)
        ' The same conversion that filled the combo at load is used here, so the displayed text
        ' matches an item.
        Choix(cTypeVentilationNomDisassembly, B1PriceLists.en_DisassemblyBoM_VentilationType_ToString(p.DisassemblyBoM_VentilationType))
        chUpdateUnitPriceDocs.Checked = p.UpdateUnitPriceOnDoc
        chDevisUnitPrice.Checked = p.UpdateUnitPriceOnSalesQuotations : chCommandeUnitPrice.Checked = p.UpdateUnitPriceOnSalesOrders
        tFiltreSalesDocUnitPrice.Text = p.UnitPriceSalesDocumentToUpdate : Choix(cUnitPriceListSalesDoc, p.UnitPriceListSalesDoc)
        crSalesDocUnitPriceRequete.Checked = p.UnitPriceListSalesDocQueryMode : crSalesDocUnitPriceList.Checked = Not p.UnitPriceListSalesDocQueryMode
        tSalesDocUnitPriceRequete.Text = p.UnitPriceListSalesDocQuery
        chAOUnitPrice.Checked = p.UpdateUnitPriceOnPurchaseQuotations : chCommandeFUnitPrice.Checked = p.UpdateUnitPriceOnPurchaseOrders
        tFiltrePurDocUnitPrice.Text = p.UnitPricePurchaseDocumentToUpdate : Choix(cUnitPriceListPurDoc, p.UnitPriceListPurDoc)
        crPurDocUnitPriceRequete.Checked = p.UnitPriceListPurDocQueryMode : crPurDocUnitPriceList.Checked = Not p.UnitPriceListPurDocQueryMode
        tPurDocUnitPriceRequete.Text = p.UnitPriceListPurDocQuery
    End Sub

    ''' <summary>
    ''' Builds a new object from the controls alone. Any B1PriceLists member not assigned here keeps
    ''' the value that New gives it, whatever was loaded.
    ''' </summary>
    Private Function LitParams() As B1PriceLists
        Dim p As New B1PriceLists With {.DBName = cSociete.Text, .Instance = InstanceCourante}
        p.UpdatePricesFromZU = chUpdateZU.Checked : p.ZU_Do_Precalcul = chPrecalcZU.Checked : p.ZU_Precalcul = tPrecalcZU.Text
        For Each r As DataGridViewRow In lPriceZU.Rows
            ' The grid's placeholder row for new entries is skipped so that no empty list is
            ' added.
            If Not r.IsNewRow Then p.AddPriceList_FromZU(Cellule(r, 0), Cellule(r, 1), Cellule(r, 2))
        Next
        p.UpdatePricesFromSQL = chUpdateSQL.Checked : p.SQL_Do_Precalcul = chPrecalcSQL.Checked : p.SQL_Precalcul = tPrecalcSQL.Text
        p.SQL_LoadItemSpecificZUMode = crPriceSQLSpecific.Checked
        p.SQL_LoadItemSpecificZU = tPriceSQLSpecificZU.Text : p.SQL_LoadItemComplement = tPriceSQLComplement.Text
        For Each r As DataGridViewRow In lPriceSQL.Rows
            If Not r.IsNewRow Then p.AddPriceList_FromSQL(Cellule(r, 0), Cellule(r, 1))
        Next
        p.UpdateZULots = chUpdateLots.Checked : p.Lots_Do_Precalcul = chPrecalcLots.Checked : p.Lots_Precalcul = tPrecalcLots.Text
        For Each r As DataGridViewRow In lPriceLots.Rows
            If Not r.IsNewRow Then p.AddZULots(Cellule(r, 0), Cellule(r, 1))
        Next
        p.UpdateBasePriceOnDoc = chUpdateBasePriceDocs.Checked
        p.UpdateQuotation = chDevis.Checked : p.UpdateOrders = chCommandes.Checked : p.UpdateDeliveries = chBL.Checked
        p.UpdateInvoices = chFactures.Checked : p.UpdateReturns = chRetours.Checked : p.UpdateCreditNotes = chAvoir.Checked
        p.DocumentToUpdate = tFiltreDoc.Text : p.BasePricePrecalcul = tPrecalcul.Text
        p.BasePriceFromQuery = crRequete.Checked : p.BasePriceQuery = tQuery.Text
        ' Combos are read through Text, so a special entry such as DernierPA is stored as its
        ' label text.
        p.BasePriceListDoc = cBasePriceListDoc.Text : p.UseBasePriceListDoc2 = chUseBasePriceListDoc2.Checked : p.BasePriceListDoc2 = cBasePriceListDoc2.Text
        p.UpdateBasePriceDocsFromLots = chUpdateBasePriceDocsFromLots.Checked : p.BasePriceZULots = cBasePriceLotsFromZU.Text
        p.UpdateNomenclatureCostPrice = chUpdateBasePriceNom.Checked : p.UpdateNomenclatureConvertDPA = chBasePriceNomConvertDPA.Checked
        p.BasePriceNomenclautreComponents = cBasePriceListNom.Text : p.TargetPriceListNomenclatures = cPriceListNom.Text
        p.UpdateNomenclatureVteCostPrice = chUpdateBasePriceNomVte.Checked : p.UpdateNomenclatureVteConvertDPA = chBasePriceNomVteConvertDPA.Checked
        p.BasePriceNomenclautreVteComponents = cBasePriceListNomVte.Text : p.TargetPriceListNomenclaturesVte = cPriceListNomVte.Text
        p.UpdateNomenclatureCompPrice = chUpdateCompPrice.Checked : p.UpdateNomenclatureAssComp = chUpdateCompAss.Checked
        p.UpdateNomenclatureVentesComp = chUpdateCompVentes.Checked : p.UpdateNomenclatureModelComp = chUpdateCompModel.Checked
        p.UpdateNomenclatureProdComp = chUpdateCompProd.Checked
        ' Applied only when a method is selected; otherwise the new object's default stays. Parse
        ' succeeds because the items are exactly the enum names added at load.
        If cUpdateCompProd_CalculationMethod.SelectedIndex >= 0 Then p.UpdateNomenclatureProdComp_CalculationMethod = CType([Enum].Parse(GetType(B1PriceLists.en_UpdateNomenclatureProdComp_CalculationMethod), cUpdateCompProd_CalculationMethod.Text), B1PriceLists.en_UpdateNomenclatureProdComp_CalculationMethod)
        p.DisassemblyBoM_BasePrice = cBasePriceListNomDisassembly.Text
        ' Reverse of the display conversion used when filling the combo.
        p.DisassemblyBoM_VentilationType = B1PriceLists.en_DisassemblyBoM_VentilationType_ToEnum(cTypeVentilationNomDisassembly.Text)
        p.UpdateUnitPriceOnDoc = chUpdateUnitPriceDocs.Checked
        p.UpdateUnitPriceOnSalesQuotations = chDevisUnitPrice.Checked : p.UpdateUnitPriceOnSalesOrders = chCommandeUnitPrice.Checked
        p.UnitPriceSalesDocumentToUpdate = tFiltreSalesDocUnitPrice.Text : p.UnitPriceListSalesDoc = cUnitPriceListSalesDoc.Text
        p.UnitPriceListSalesDocQueryMode = crSalesDocUnitPriceRequete.Checked : p.UnitPriceListSalesDocQuery = tSalesDocUnitPriceRequete.Text
        p.UpdateUnitPriceOnPurchaseQuotations = chAOUnitPrice.Checked : p.UpdateUnitPriceOnPurchaseOrders = chCommandeFUnitPrice.Checked
        p.UnitPricePurchaseDocumentToUpdate = tFiltrePurDocUnitPrice.Text : p.UnitPriceListPurDoc = cUnitPriceListPurDoc.Text
        p.UnitPriceListPurDocQueryMode = crPurDocUnitPriceRequete.Checked : p.UnitPriceListPurDocQuery = tPurDocUnitPriceRequete.Text
        Return p
    End Function

    ''' <summary>
    ''' One radio of each pair is enough: checking its partner unchecks it, which also raises
    ''' CheckedChanged. Load calls this with Nothing so the panels match the default radios before
    ''' any user action.
    ''' </summary>
    Private Sub Modes(sender As Object, e As EventArgs) Handles crPriceSQLSpecific.CheckedChanged, crListe.CheckedChanged, crSalesDocUnitPriceList.CheckedChanged, crPurDocUnitPriceList.CheckedChanged
        tPriceSQLSpecificZU.Enabled = crPriceSQLSpecific.Checked
        pListe.Enabled = crListe.Checked : pQuery.Enabled = Not crListe.Checked
        pSalesDocUnitPriceList.Enabled = crSalesDocUnitPriceList.Checked : pSalesDocUnitPriceRequete.Enabled = Not crSalesDocUnitPriceList.Checked
        pPurDocUnitPriceList.Enabled = crPurDocUnitPriceList.Checked : pPurDocUnitPriceRequete.Enabled = Not crPurDocUnitPriceList.Checked
    End Sub
#End Region

#Region "Exécution et planification"
    ''' <summary>
    ''' One handler serves every Exécuter button, and sender picks which single update runs. vOk
    ''' stays False if no branch matches.
    ''' </summary>
    Private Sub bExec_Click(sender As Object, e As EventArgs) Handles bExecListe.Click, bExecZULots.Click, bExecDocs.Click, bExecNom.Click, bExecUnitPrice.Click
        If Not SocieteChoisie() Then Return
        Dim vOk As Boolean
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Charge la licence (options des mises à jour) et refuse l'exécution si elle n'est pas valide.
            Dim vLicence As String = B1AutoPriceLists_Tools.CheckLicence()
            ' The Return still passes through Finally, so the cursor is restored.
            If vLicence <> "OK" Then
                Statut("Mise à jour impossible : " & vLicence)
                Return
            End If
            Dim p As B1PriceLists = LitParams()
            ProgressBar.Value = 0
            Statut("Mise à jour en cours sur " & p.DBName & "…")
            ' My.Application sert de pMyApp (DoEvents) : addlogs l'appelle dès que pInfos est donné.
            If sender Is bExecListe Then vOk = p.DoPriceUpdate(tStatusText, ProgressBar, My.Application)
            If sender Is bExecZULots Then vOk = p.DoZULotsUpdate(tStatusText, ProgressBar, My.Application)
            If sender Is bExecDocs Then vOk = p.DoBasePriceDocumentUpdate(tStatusText, ProgressBar, My.Application)
            If sender Is bExecNom Then vOk = p.DoNomenclaturesUpdatePrice(tStatusText, ProgressBar, My.Application)
            If sender Is bExecUnitPrice Then vOk = p.DoUnitPriceDocumentUpdate(tStatusText, ProgressBar, My.Application)
            ' On failure the status text last written by the update routine is appended to the
            ' message.
            Statut(If(vOk, "Mise à jour terminée", "Mise à jour terminée avec des erreurs (voir le journal) : " & tStatusText.Text))
        Catch ex As Exception
            Statut("Erreur pendant la mise à jour : " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The section name follows the clicked button, with the price-list section as the default.
    ''' </summary>
    Private Sub bPlanif_Click(sender As Object, e As EventArgs) Handles bPlanifPriceList.Click, bPlanifZuLots.Click, bPlanifDocs.Click, bPlanifNom.Click, bPlanifUnitPrice.Click
        If Not SocieteChoisie() Then Return
        Dim vSection As String = "ConfigPlanifList"
        If sender Is bPlanifZuLots Then vSection = "ConfigPlanifLots"
        If sender Is bPlanifDocs Then vSection = "ConfigPlanifDoc"
        If sender Is bPlanifNom Then vSection = "ConfigPlanifNom"
        If sender Is bPlanifUnitPrice Then vSection = "ConfigPlanifUnitPrice"
        Try
            ' Même clé que DoAllUpdates : nom de la base, suivi de "-n" hors instance Standard.
            Dim vPlanif As New clsPlanifTools("B1AutoPriceLists", vSection, cSociete.Text & If(InstanceCourante = 0, "", "-" & InstanceCourante), False, False)
            If vPlanif.ShowParamsWindows() Then Statut("Planification enregistrée (" & vSection & ")")
        Catch ex As Exception
            Statut("Planification impossible : " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Service et menus"
    ''' <summary>
    ''' Green means running and red means stopped. Orange covers every other state, such as pending
    ''' start or stop. Gray means the status could not be read at all. Only the action valid for a
    ''' stable state is enabled.
    ''' </summary>
    Private Sub RefreshService(pAfficheErreur As Boolean)
        Try
            Using sc As New ServiceController(ServiceName)
                Dim vStatut As ServiceControllerStatus = sc.Status
                StatutService.BackColor = If(vStatut = ServiceControllerStatus.Running, Color.Green, If(vStatut = ServiceControllerStatus.Stopped, Color.Red, Color.Orange))
                toolsTip.SetToolTip(StatutService, "Service " & ServiceName & " : " & vStatut.ToString)
                bDemarrer.Enabled = (vStatut = ServiceControllerStatus.Stopped) : bArreter.Enabled = (vStatut = ServiceControllerStatus.Running)
            End Using
        Catch ex As Exception
            StatutService.BackColor = Color.Gray
            toolsTip.SetToolTip(StatutService, "Statut du service inconnu : " & ex.Message)
            ' Only callers passing True report the error in the status bar. The timer passes False
            ' so that status messages are not overwritten every tick.
            If pAfficheErreur Then Statut("Service " & ServiceName & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fires every 5000 ms, the interval set in InitializeComponent, so the indicator follows
    ''' changes made outside the form.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        RefreshService(False)
    End Sub

    Private Sub bService_Click(sender As Object, e As EventArgs) Handles bDemarrer.Click, bArreter.Click
        Try
            Using sc As New ServiceController(ServiceName)
                ' Start and Stop only send the request. The state read just after is often a
                ' pending one, which shows orange until a later tick.
                If sender Is bDemarrer Then sc.Start() Else sc.Stop()
            End Using
            Statut("Service " & ServiceName & If(sender Is bDemarrer, " : démarrage demandé", " : arrêt demandé"))
        Catch ex As Exception
            Statut("Service " & ServiceName & " : " & ex.Message)
        End Try
        ' Runs on success and on failure, so the buttons always reflect the state actually read.
        RefreshService(False)
    End Sub

    Private Sub QuitterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitterToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub LicenceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenceToolStripMenuItem.Click
        Try
            ' AppName is set before the window opens so that the license screen refers to this
            ' application.
            LorriNo.LicenseLib.AppName = "B1AutoPriceLists"
            LorriNo.LicenseLib.ShowWindowsFrmLicense()
        Catch ex As Exception
            Statut("Ouverture de la licence impossible : " & ex.Message)
        End Try
    End Sub

    Private Sub AProposToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AProposToolStripMenuItem1.Click
        ' The version shown is that of the assembly containing this form.
        MessageBox.Show("B1AutoPriceLists" & vbCrLf & "Version " & GetType(FrmMaster).Assembly.GetName().Version.ToString, "À propos", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region
End Class
