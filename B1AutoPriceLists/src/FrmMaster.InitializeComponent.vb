Partial Class FrmMaster

    ' Place un contrôle dans son conteneur, avec position, taille et libellé.
    Private Function Pl(Of T As Control)(pCtl As T, pParent As Control, pX As Integer, pY As Integer, pW As Integer, pH As Integer, Optional pText As String = Nothing) As T
        ' Bounds and text are applied before the control joins its parent.
        pCtl.SetBounds(pX, pY, pW, pH)
        If pText IsNot Nothing Then pCtl.Text = pText
        pParent.Controls.Add(pCtl)
        Return pCtl
    End Function

    Private Function Col(Of T As DataGridViewColumn)(pCol As T, pHeader As String, pName As String) As T
        pCol.HeaderText = pHeader
        pCol.Name = pName
        pCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Fill columns share width by FillWeight, and the default is 100. In a grid with one combo
        ' column and one query column, the query column gets 100 of 130 parts, about 77%.
        If TypeOf pCol Is DataGridViewComboBoxColumn Then pCol.FillWeight = 30
        Return pCol
    End Function

    Private Function Grid(pParent As Control, pX As Integer, pY As Integer, pW As Integer, pH As Integer, ParamArray pCols() As DataGridViewColumn) As DataGridView
        Dim vGrid As DataGridView = Pl(New DataGridView, pParent, pX, pY, pW, pH)
        ' Row headers are narrowed and row resizing is disabled, keeping the grids compact.
        vGrid.AllowUserToResizeRows = False
        vGrid.RowHeadersWidth = 25
        vGrid.Columns.AddRange(pCols)
        Return vGrid
    End Function

    Private Function Page(pTabs As TabControl, pText As String) As TabPage
        Dim vPage As New TabPage(pText)
        ' Pages appear in the order they are added.
        pTabs.TabPages.Add(vPage)
        Return vPage
    End Function

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        ImageList1 = New ImageList(components)
        Timer1 = New Timer(components) With {.Interval = 5000}
        toolsTip = New ToolTip(components)
        Me.SuspendLayout()
        Me.Text = "B1 AutoPriceLists - Configuration"
        Me.ClientSize = New Size(880, 720)
        Me.StartPosition = FormStartPosition.CenterScreen

        ' Menus
        MenuStrip1 = New MenuStrip
        FichierToolStripMenuItem = New ToolStripMenuItem("&Fichier")
        ParamètresGénérauxToolStripMenuItem = New ToolStripMenuItem("&Paramètres généraux")
        LicenceToolStripMenuItem = New ToolStripMenuItem("&Licence")
        QuitterToolStripMenuItem = New ToolStripMenuItem("&Quitter")
        ToolStripMenuItem1 = New ToolStripMenuItem("&?")
        AProposToolStripMenuItem1 = New ToolStripMenuItem("&À propos")
        FichierToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ParamètresGénérauxToolStripMenuItem, LicenceToolStripMenuItem, New ToolStripSeparator, QuitterToolStripMenuItem})
        ToolStripMenuItem1.DropDownItems.Add(AProposToolStripMenuItem1)
        MenuStrip1.Items.AddRange(New ToolStripItem() {FichierToolStripMenuItem, ToolStripMenuItem1})

        ' Barre d'état
        StatusStrip1 = New StatusStrip
        ProgressBar = New ToolStripProgressBar With {.Size = New Size(200, 16)}
        tStatusText = New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        StatusStrip1.Items.AddRange(New ToolStripItem() {ProgressBar, tStatusText})

        ' Société, instance et service
        GroupBox2 = Pl(New GroupBox, Me, 5, 28, 660, 80, "Société")
        Label3 = Pl(New Label, GroupBox2, 8, 22, 60, 20, "Société :")
        cSociete = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, GroupBox2, 70, 19, 200, 21)
        Label13 = Pl(New Label, GroupBox2, 280, 22, 60, 20, "Instance :")
        cInstance = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, GroupBox2, 340, 19, 150, 21)
        bNewInstance = Pl(New Button, GroupBox2, 495, 18, 75, 23, "Nouvelle")
        bDefineStandard = Pl(New Button, GroupBox2, 575, 18, 78, 23, "Standard")
        bSaveSoc = Pl(New Button, GroupBox2, 70, 48, 100, 23, "Enregistrer")
        bDelete = Pl(New Button, GroupBox2, 175, 48, 100, 23, "Supprimer")
        lInfoLecture = Pl(New Label, GroupBox2, 280, 52, 370, 20, "")
        GroupBox1 = Pl(New GroupBox, Me, 670, 28, 205, 80, "Service")
        StatutService = Pl(New PictureBox With {.BorderStyle = BorderStyle.FixedSingle, .BackColor = Color.Gray}, GroupBox1, 10, 25, 32, 32)
        bDemarrer = Pl(New Button, GroupBox1, 50, 18, 145, 23, "Démarrer")
        bArreter = Pl(New Button, GroupBox1, 50, 46, 145, 23, "Arrêter")

        TabControl1 = Pl(New TabControl, Me, 5, 112, 870, 580)
        TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' Listes de prix : depuis ZU ou requête SQL
        TabPage2 = Page(TabControl1, "Listes de prix")
        TabControl2 = Pl(New TabControl, TabPage2, 5, 5, 850, 510)
        TabPage4 = Page(TabControl2, "Depuis ZU")
        chUpdateZU = Pl(New CheckBox, TabPage4, 10, 10, 400, 20, "Mettre à jour les listes de prix depuis des ZU")
        chPrecalcZU = Pl(New CheckBox, TabPage4, 10, 35, 150, 20, "Précalcul")
        Label14 = Pl(New Label, TabPage4, 10, 60, 150, 20, "Requête de précalcul :")
        tPrecalcZU = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, TabPage4, 160, 35, 670, 80)
        cZUPriceList = Col(New DataGridViewComboBoxColumn, "Liste de prix", "cZUPriceList")
        cZu = Col(New DataGridViewComboBoxColumn, "ZU", "cZu")
        cZuCurrency = Col(New DataGridViewComboBoxColumn, "Devise", "cZuCurrency")
        cZUPriceListe = Col(New DataGridViewComboBoxColumn With {.Visible = False}, "Liste", "cZUPriceListe")
        lPriceZU = Grid(TabPage4, 10, 125, 820, 340, cZUPriceList, cZu, cZuCurrency, cZUPriceListe)

        TabPage5 = Page(TabControl2, "Depuis requête SQL")
        chUpdateSQL = Pl(New CheckBox, TabPage5, 10, 10, 400, 20, "Mettre à jour les listes de prix depuis des requêtes")
        chPrecalcSQL = Pl(New CheckBox, TabPage5, 10, 35, 150, 20, "Précalcul")
        tPrecalcSQL = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, TabPage5, 160, 35, 670, 60)
        crPriceSQLStandard = Pl(New RadioButton With {.Checked = True}, TabPage5, 10, 102, 400, 20, "Articles marqués (U_IXVINOR_B1APL_TOUPD = 'Y')")
        crPriceSQLSpecific = Pl(New RadioButton, TabPage5, 10, 125, 150, 20, "ZU spécifique")
        Label34 = Pl(New Label, TabPage5, 160, 127, 40, 20, "ZU :")
        tPriceSQLSpecificZU = Pl(New TextBox, TabPage5, 200, 124, 200, 20)
        Label35 = Pl(New Label, TabPage5, 410, 127, 130, 20, "Complément (AND …) :")
        tPriceSQLComplement = Pl(New TextBox, TabPage5, 540, 124, 290, 20)
        Label4 = Pl(New Label, TabPage5, 10, 152, 820, 20, "Requêtes par liste ($[ItemCode] ; colonnes prix et devise) :")
        cSQLPriceList = Col(New DataGridViewComboBoxColumn, "Liste de prix", "cSQLPriceList")
        tSQLExpression = Col(New DataGridViewTextBoxColumn, "Requête", "tSQLExpression")
        lPriceSQL = Grid(TabPage5, 10, 172, 820, 265, cSQLPriceList, tSQLExpression)
        Label9 = Pl(New Label, TabPage5, 10, 448, 70, 20, "Package :")
        cPackageList = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, TabPage5, 80, 445, 250, 21)
        bImportPackageSQL = Pl(New Button, TabPage5, 340, 444, 100, 23, "Importer")
        bExecListe = Pl(New Button, TabPage2, 650, 522, 100, 25, "Exécuter")
        bPlanifPriceList = Pl(New Button, TabPage2, 755, 522, 100, 25, "Planifier")

        ' ZU des lots et numéros de série
        TabPage7 = Page(TabControl1, "ZU lots / séries")
        chUpdateLots = Pl(New CheckBox, TabPage7, 10, 10, 400, 20, "Mettre à jour les ZU des lots et numéros de série")
        chPrecalcLots = Pl(New CheckBox, TabPage7, 10, 35, 150, 20, "Précalcul")
        Label10 = Pl(New Label, TabPage7, 10, 60, 150, 20, "Requête de précalcul :")
        tPrecalcLots = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, TabPage7, 160, 35, 690, 80)
        cLotsZU = Col(New DataGridViewComboBoxColumn, "ZU", "cLotsZU")
        tLotsExpression = Col(New DataGridViewTextBoxColumn, "Requête ($[ItemCode], $[DistNumber], $[MnfSerial], $[LotNumber], $[SysNumber])", "tLotsExpression")
        lPriceLots = Grid(TabPage7, 10, 125, 840, 360, cLotsZU, tLotsExpression)
        Label12 = Pl(New Label, TabPage7, 10, 497, 70, 20, "Package :")
        cPackageList_Lot = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, TabPage7, 80, 494, 250, 21)
        bImportPackageLots = Pl(New Button, TabPage7, 340, 493, 100, 23, "Importer")
        bExecZULots = Pl(New Button, TabPage7, 650, 522, 100, 25, "Exécuter")
        bPlanifZuLots = Pl(New Button, TabPage7, 755, 522, 100, 25, "Planifier")

        ' Prix de base des documents
        TabPage3 = Page(TabControl1, "Prix de base documents")
        chUpdateBasePriceDocs = Pl(New CheckBox, TabPage3, 10, 10, 400, 20, "Mettre à jour le prix de base des lignes de documents")
        GroupBox3 = Pl(New GroupBox, TabPage3, 10, 35, 840, 50, "Documents")
        chDevis = Pl(New CheckBox, GroupBox3, 10, 20, 120, 20, "Devis")
        chCommandes = Pl(New CheckBox, GroupBox3, 140, 20, 120, 20, "Commandes")
        chBL = Pl(New CheckBox, GroupBox3, 270, 20, 120, 20, "Livraisons")
        chFactures = Pl(New CheckBox, GroupBox3, 400, 20, 120, 20, "Factures")
        chRetours = Pl(New CheckBox, GroupBox3, 530, 20, 120, 20, "Retours")
        chAvoir = Pl(New CheckBox, GroupBox3, 660, 20, 120, 20, "Avoirs")
        Label19 = Pl(New Label, TabPage3, 10, 95, 150, 20, "Filtre (WHERE sur T1) :")
        tFiltreDoc = Pl(New TextBox, TabPage3, 160, 92, 690, 20)
        Label20 = Pl(New Label, TabPage3, 160, 115, 690, 18, "ex : T1.""DocStatus""='O'")
        Label21 = Pl(New Label, TabPage3, 10, 140, 150, 20, "Précalcul :")
        tPrecalcul = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, TabPage3, 160, 137, 690, 60)
        crListe = Pl(New RadioButton With {.Checked = True}, TabPage3, 10, 205, 300, 20, "Depuis une liste de prix")
        pListe = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, TabPage3, 30, 228, 820, 85)
        Label15 = Pl(New Label, pListe, 5, 8, 150, 20, "Liste de prix :")
        cBasePriceListDoc = Pl(New ComboBox, pListe, 160, 5, 250, 21)
        chUseBasePriceListDoc2 = Pl(New CheckBox, pListe, 420, 6, 140, 20, "Sinon, liste :")
        cBasePriceListDoc2 = Pl(New ComboBox, pListe, 560, 5, 250, 21)
        chUpdateBasePriceDocsFromLots = Pl(New CheckBox, pListe, 5, 35, 400, 20, "Prix depuis les lots / numéros de série")
        Label11 = Pl(New Label, pListe, 5, 60, 150, 20, "ZU du coût des lots :")
        cBasePriceLotsFromZU = Pl(New ComboBox, pListe, 160, 57, 250, 21)
        crRequete = Pl(New RadioButton, TabPage3, 10, 320, 300, 20, "Depuis une requête")
        pQuery = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, TabPage3, 30, 343, 820, 170)
        Label16 = Pl(New Label, pQuery, 5, 5, 150, 20, "Requête :")
        Label17 = Pl(New Label, pQuery, 160, 5, 650, 20, "1re colonne = prix ; @@RDR, @DocEntry, @LineNum, @ObjType")
        tQuery = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, pQuery, 5, 28, 808, 135)
        bExecDocs = Pl(New Button, TabPage3, 650, 522, 100, 25, "Exécuter")
        bPlanifDocs = Pl(New Button, TabPage3, 755, 522, 100, 25, "Planifier")

        ' Nomenclatures
        TabPage6 = Page(TabControl1, "Nomenclatures")
        gbBoM_ProductionPrices = Pl(New GroupBox, TabPage6, 10, 5, 840, 80, "Prix des nomenclatures de production")
        chUpdateBasePriceNom = Pl(New CheckBox, gbBoM_ProductionPrices, 10, 20, 300, 20, "Mettre à jour le prix des parents")
        chBasePriceNomConvertDPA = Pl(New CheckBox, gbBoM_ProductionPrices, 420, 20, 300, 20, "Convertir le dernier prix d'achat")
        Label18 = Pl(New Label, gbBoM_ProductionPrices, 10, 50, 120, 20, "Prix composants :")
        cBasePriceListNom = Pl(New ComboBox, gbBoM_ProductionPrices, 130, 47, 270, 21)
        Label22 = Pl(New Label, gbBoM_ProductionPrices, 420, 50, 120, 20, "Liste cible :")
        cPriceListNom = Pl(New ComboBox, gbBoM_ProductionPrices, 540, 47, 280, 21)
        gbBoM_SalesPrices = Pl(New GroupBox, TabPage6, 10, 90, 840, 80, "Prix des nomenclatures de vente")
        chUpdateBasePriceNomVte = Pl(New CheckBox, gbBoM_SalesPrices, 10, 20, 300, 20, "Mettre à jour le prix des parents")
        chBasePriceNomVteConvertDPA = Pl(New CheckBox, gbBoM_SalesPrices, 420, 20, 300, 20, "Convertir le dernier prix d'achat")
        Label23 = Pl(New Label, gbBoM_SalesPrices, 10, 50, 120, 20, "Prix composants :")
        cBasePriceListNomVte = Pl(New ComboBox, gbBoM_SalesPrices, 130, 47, 270, 21)
        Label24 = Pl(New Label, gbBoM_SalesPrices, 420, 50, 120, 20, "Liste cible :")
        cPriceListNomVte = Pl(New ComboBox, gbBoM_SalesPrices, 540, 47, 280, 21)
        gbBoM_IngredientsPrices = Pl(New GroupBox, TabPage6, 10, 175, 840, 220, "Prix des composants dans les nomenclatures")
        chUpdateCompPrice = Pl(New CheckBox, gbBoM_IngredientsPrices, 10, 20, 400, 20, "Mettre à jour le prix des composants")
        chUpdateCompAss = Pl(New CheckBox, gbBoM_IngredientsPrices, 30, 45, 150, 20, "Assemblage")
        chUpdateCompVentes = Pl(New CheckBox, gbBoM_IngredientsPrices, 190, 45, 150, 20, "Ventes")
        chUpdateCompModel = Pl(New CheckBox, gbBoM_IngredientsPrices, 350, 45, 150, 20, "Modèle")
        chUpdateCompProd = Pl(New CheckBox, gbBoM_IngredientsPrices, 510, 45, 150, 20, "Production")
        gbBoM_IngredientsPrices_Production = Pl(New GroupBox, gbBoM_IngredientsPrices, 10, 72, 820, 50, "Production")
        Label27 = Pl(New Label, gbBoM_IngredientsPrices_Production, 10, 22, 150, 20, "Méthode de calcul :")
        cUpdateCompProd_CalculationMethod = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, gbBoM_IngredientsPrices_Production, 160, 19, 200, 21)
        gbBoM_IngredientsPrices_Disassembly = Pl(New GroupBox, gbBoM_IngredientsPrices, 10, 127, 820, 80, "Désassemblage")
        Label25 = Pl(New Label, gbBoM_IngredientsPrices_Disassembly, 10, 22, 150, 20, "Prix du parent :")
        cBasePriceListNomDisassembly = Pl(New ComboBox, gbBoM_IngredientsPrices_Disassembly, 160, 19, 270, 21)
        Label26 = Pl(New Label, gbBoM_IngredientsPrices_Disassembly, 10, 50, 150, 20, "Ventilation :")
        cTypeVentilationNomDisassembly = Pl(New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}, gbBoM_IngredientsPrices_Disassembly, 160, 47, 200, 21)
        bExecNom = Pl(New Button, TabPage6, 650, 522, 100, 25, "Exécuter")
        bPlanifNom = Pl(New Button, TabPage6, 755, 522, 100, 25, "Planifier")

        ' Prix unitaires des documents ouverts
        TabPage1 = Page(TabControl1, "Prix unitaires documents")
        chUpdateUnitPriceDocs = Pl(New CheckBox, TabPage1, 10, 10, 400, 20, "Mettre à jour le prix unitaire des documents ouverts")
        TabControl3 = Pl(New TabControl, TabPage1, 5, 35, 850, 480)
        TabPage8 = Page(TabControl3, "Ventes")
        GroupBox4 = Pl(New GroupBox, TabPage8, 5, 5, 830, 440, "Documents de vente")
        chDevisUnitPrice = Pl(New CheckBox, GroupBox4, 10, 20, 150, 20, "Devis")
        chCommandeUnitPrice = Pl(New CheckBox, GroupBox4, 170, 20, 150, 20, "Commandes")
        Label1 = Pl(New Label, GroupBox4, 10, 50, 150, 20, "Filtre (WHERE) :")
        tFiltreSalesDocUnitPrice = Pl(New TextBox, GroupBox4, 160, 47, 660, 20)
        Label2 = Pl(New Label, GroupBox4, 160, 70, 660, 18, "Lignes ouvertes non livrées uniquement")
        crSalesDocUnitPriceList = Pl(New RadioButton With {.Checked = True}, GroupBox4, 10, 95, 300, 20, "Depuis une liste de prix")
        pSalesDocUnitPriceList = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, GroupBox4, 30, 118, 790, 55)
        Label5 = Pl(New Label, pSalesDocUnitPriceList, 5, 8, 120, 20, "Liste de prix :")
        cUnitPriceListSalesDoc = Pl(New ComboBox, pSalesDocUnitPriceList, 130, 5, 270, 21)
        Label28 = Pl(New Label, pSalesDocUnitPriceList, 130, 30, 650, 18, "ou (Dernier Prix d'achat) / (Dernier Prix déterminé)")
        crSalesDocUnitPriceRequete = Pl(New RadioButton, GroupBox4, 10, 180, 300, 20, "Depuis une requête")
        pSalesDocUnitPriceRequete = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, GroupBox4, 30, 203, 790, 225)
        Label29 = Pl(New Label, pSalesDocUnitPriceRequete, 5, 5, 120, 20, "Requête :")
        Label30 = Pl(New Label, pSalesDocUnitPriceRequete, 130, 5, 650, 20, "Colonnes Price, Currency ; @@RDR, @DocEntry, @LineNum, @ObjType")
        tSalesDocUnitPriceRequete = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, pSalesDocUnitPriceRequete, 5, 28, 778, 190)
        TabPage9 = Page(TabControl3, "Achats")
        GroupBox5 = Pl(New GroupBox, TabPage9, 5, 5, 830, 440, "Documents d'achat")
        chAOUnitPrice = Pl(New CheckBox, GroupBox5, 10, 20, 150, 20, "Offres (devis)")
        chCommandeFUnitPrice = Pl(New CheckBox, GroupBox5, 170, 20, 150, 20, "Commandes")
        Label6 = Pl(New Label, GroupBox5, 10, 50, 150, 20, "Filtre (WHERE) :")
        tFiltrePurDocUnitPrice = Pl(New TextBox, GroupBox5, 160, 47, 660, 20)
        Label7 = Pl(New Label, GroupBox5, 160, 70, 660, 18, "Lignes ouvertes non livrées uniquement")
        crPurDocUnitPriceList = Pl(New RadioButton With {.Checked = True}, GroupBox5, 10, 95, 300, 20, "Depuis une liste de prix")
        pPurDocUnitPriceList = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, GroupBox5, 30, 118, 790, 55)
        Label8 = Pl(New Label, pPurDocUnitPriceList, 5, 8, 120, 20, "Liste de prix :")
        cUnitPriceListPurDoc = Pl(New ComboBox, pPurDocUnitPriceList, 130, 5, 270, 21)
        Label31 = Pl(New Label, pPurDocUnitPriceList, 130, 30, 650, 18, "ou (Dernier Prix d'achat) / (Dernier Prix déterminé)")
        crPurDocUnitPriceRequete = Pl(New RadioButton, GroupBox5, 10, 180, 300, 20, "Depuis une requête")
        pPurDocUnitPriceRequete = Pl(New Panel With {.BorderStyle = BorderStyle.FixedSingle}, GroupBox5, 30, 203, 790, 225)
        Label32 = Pl(New Label, pPurDocUnitPriceRequete, 5, 5, 120, 20, "Requête :")
        Label33 = Pl(New Label, pPurDocUnitPriceRequete, 130, 5, 650, 20, "Colonnes Price, Currency ; @@RDR, @DocEntry, @LineNum, @ObjType")
        tPurDocUnitPriceRequete = Pl(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, pPurDocUnitPriceRequete, 5, 28, 778, 190)
        bExecUnitPrice = Pl(New Button, TabPage1, 650, 522, 100, 25, "Exécuter")
        bPlanifUnitPrice = Pl(New Button, TabPage1, 755, 522, 100, 25, "Planifier")

        Me.Controls.Add(StatusStrip1)
        Me.Controls.Add(MenuStrip1)
        Me.MainMenuStrip = MenuStrip1
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
