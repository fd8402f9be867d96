Imports System.Linq
Imports System.Windows.Forms
Imports LorriNo
Imports SAPquadaTec

''' <summary>LorriNo : conversions et recherches, listes WinForms, autorisations, combos/grilles/DataTable, adresses et noms d'objets.</summary>
Public Class LorriNoDataTests

    ''' <summary>
    ''' Runs the given statements one after another through SBOTools.SQLExec.
    ''' </summary>
    Private Shared Sub Sql(ParamArray pReqs As String())
        For Each s As String In pReqs
            SBOTools.SQLExec(s)
        Next
    End Sub

    ''' <summary>Crée la table utilisateur pNom par le DI et rend son TblNum.</summary>
    Private Shared Function NewUDT(pNom As String) As String
        ' Add returns 0 on success, which is asserted. TblNum is then read from OUTB as a string.
        ' The name is concatenated into that query.
        Dim oUT As UserTablesMD = SBOTools.SBOcomp.GetBusinessObject(BoObjectTypes.oUserTables)
        oUT.TableName = pNom
        oUT.TableDescription = pNom
        Assert.Equal(0, oUT.Add())
        Return SBOTools.GetSelect("SELECT TblNum FROM OUTB WHERE TableName = '" & pNom & "'")
    End Function

    ''' <summary>Formulaire du client avec une combo "cb" et une grille "g" sur la DataTable "DT".</summary>
    Private Shared Function NewForm(pUID As String) As SAPbouiCOM.Form
        ' The tests find the combo and grid by the ids cb and g; the grid is bound to the form
        ' DataTable DT.
        Dim oForm As SAPbouiCOM.Form = SBOTools.SBOapp.Forms.Add(pUID)
        oForm.Items.Add("cb", SAPbouiCOM.BoFormItemTypes.it_COMBO_BOX)
        Dim oGrid As SAPbouiCOM.Grid = oForm.Items.Add("g", SAPbouiCOM.BoFormItemTypes.it_GRID).Specific
        oGrid.DataTable = oForm.DataSources.DataTables.Add("DT")
        Return oForm
    End Function

    Private Shared Sub Click(pForm As SAPbouiCOM.Form, pRow As Integer, Optional pCol As String = "ItemCode", Optional pMod As SAPbouiCOM.BoModifiersEnum = SAPbouiCOM.BoModifiersEnum.mt_None)
        ' Raises a before-action click on grid g at the given row and column with an optional
        ' modifier. Row -1 with an empty column or RowsHeader stands for header clicks.
        SBOTools.SBOapp.RaiseItemEvent(pForm.UniqueID, SAPbouiCOM.BoEventTypes.et_CLICK, "g", True, pCol, pRow, pMod)
    End Sub

    Private Shared Function Selected(pGrid As SAPbouiCOM.Grid) As String
        ' Returns the selected row indices joined by commas, or an empty string when none is
        ' selected.
        Dim l As New List(Of Integer)
        For i As Integer = 0 To pGrid.Rows.Count - 1
            If pGrid.Rows.IsSelected(i) Then l.Add(i)
        Next
        Return String.Join(",", l)
    End Function

    <Fact>
    Public Sub ConversionsAndMasterDataLookups()
        Dim oComp As Company = ConnectAddOn("DAT_CONV")
        Sql("INSERT INTO OADM (DecSep, ThousSep) VALUES (',', '.')",
            "INSERT INTO OUSR VALUES (1, '" & oComp.UserName & "', 'Y')",
            "INSERT INTO ONNM VALUES ('23', 1, 7)", "INSERT INTO NNM1 VALUES ('23', 7, 'DEVIS')",
            "INSERT INTO OWGT VALUES (3, 'kg')", "INSERT INTO OPLN VALUES (2, 'Tarif public')",
            "INSERT INTO OCRD (CardCode, ListNum) VALUES ('C1', 2)", "INSERT INTO ITM1 VALUES ('A1', 2, 12.5, 'EUR')")
        ' OADM sets a comma as decimal separator and a dot for thousands, so "1.234,5" reads as
        ' 1234.5. SBOStr writes it back with no thousands separator.
        Assert.Equal(1234.5, SBOTools.SBOVal("1.234,5"))
        Assert.Equal("1234,5", SBOTools.SBOStr(1234.5))
        Assert.Equal(New Date(2024, 3, 15), SBOTools.DStr2Date("20240315"))
        ' A date string that is not eight digits yields Date.MinValue instead of an exception.
        Assert.Equal(Date.MinValue, SBOTools.DStr2Date("2024"))
        Assert.Equal("20240315", SBOTools.Date2Str(New Date(2024, 3, 15)))
        Assert.Equal(New TimeSpan(14, 30, 0), SBOTools.TStr2Time("14:30").TimeOfDay)
        ' 930 splits into 9 hours and 30 minutes, and the hour has no leading zero.
        Assert.Equal("9:30", SBOTools.Int2StrTime(930))
        ' An underscore is escaped as [_] and * becomes %. With True, True, the quote is doubled
        ' and a % is appended.
        Assert.Equal("AB[_]1%", SBOTools.Recherche2SQL("AB_1*", False, False))
        Assert.Equal("O''B%", SBOTools.Recherche2SQL("O'B", True, True))
        ' ONNM gives series 7 as the default for object 23, and NNM1 names it DEVIS; an unknown
        ' series gives N/A.
        Assert.Equal(7, SBOTools.GetDefaultSerie(BoObjectTypes.oQuotations))
        Assert.Equal("DEVIS", SBOTools.GetIntituleSerie(7, BoObjectTypes.oQuotations))
        Assert.Equal("N/A", SBOTools.GetIntituleSerie(8))
        ' With True the name is matched as a pattern, so k% finds kg (3); g matches no unit
        ' exactly, giving -1.
        Assert.Equal(3, SBOTools.GetUnitCode("k%", True))
        Assert.Equal(-1, SBOTools.GetUnitCode("g"))
        Assert.Equal(1, SBOTools.GetListNum("Tarif public")) ' ListNum - 1 : B1PriceLists ajoute 1
        Assert.Equal(-1, SBOTools.GetListNum("Absent"))
        ' The customer C1 uses list 2, whose ITM1 row gives the price 12.5 and the currency EUR.
        Assert.Equal(12.5, SBOTools.GetItemPrice("A1", "C1"))
        Assert.Equal("EUR", SBOTools.GetItemDevise("A1", "C1"))
        Assert.True(SBOTools.IsSuperUser())
        ' The form id of a user table is 11000 plus its TblNum, so TblNum 5 gives 11005. An
        ' unknown table throws.
        Assert.Equal((11000 + CInt(NewUDT("DAT_T"))).ToString, SBOTools.GetUserTableFormID("@DAT_T"))
        Assert.Throws(Of Exception)(Function() SBOTools.GetUserTableFormID("DAT_ABSENTE"))
    End Sub

    <Fact>
    Public Sub SBOValAndSBOStr_ReadTheSeparatorsOfEachCompany()
        ' The separators are read from each company in turn, so replacing SBOcomp changes both
        ' parsing and formatting. With a space for thousands, "1 234,5" reads as 1234.5.
        SBOTools.SBOcomp = NewDiCompany("DAT_SEP1")
        Sql("INSERT INTO OADM (DecSep, ThousSep) VALUES (',', ' ')")
        Assert.Equal(1234.5, SBOTools.SBOVal("1 234,5"))
        Assert.Equal("0,5", SBOTools.SBOStr(0.5))
        SBOTools.SBOcomp = NewDiCompany("DAT_SEP2")
        Sql("INSERT INTO OADM (DecSep, ThousSep) VALUES ('.', ',')")
        Assert.Equal(1234.5, SBOTools.SBOVal("1,234.5"))
        Assert.Equal("0.5", SBOTools.SBOStr(0.5))
    End Sub

    <Fact>
    Public Sub WinFormsListsFromTheCompany()
        ConnectAddOn("DAT_LISTES")
        Sql("INSERT INTO OWHS VALUES ('01', 'Principal'), ('02', 'Annexe')", "INSERT INTO OPLN VALUES (1, 'Base'), (2, 'Public')",
            "INSERT INTO CUFD (TableID, FieldID, AliasID, Descr) VALUES ('OITM', 0, 'Coul', 'Couleur'), ('OCRD', 0, 'Zone', 'Zone')")
        Using cbSQL As New ComboBox, cbHANA As New ComboBox, clbWhs As New CheckedListBox, clbZU As New CheckedListBox, cbPL As New ComboBox
            SBOTools.CBLoadServerType(cbSQL)
            ' Loading twice still gives six entries, so the list is emptied before each load. The
            ' entries are sorted before comparison, so their order is not checked.
            SBOTools.CBLoadServerType(cbSQL)
            Assert.Equal({"MSSQL", "MSSQL2005", "MSSQL2008", "MSSQL2012", "MSSQL2014", "MSSQL2016"}, cbSQL.Items.Cast(Of String).OrderBy(Function(s) s).ToArray)
            SBOTools.CBLoadServerType(cbHANA, SBOTools.SupportedServerType.HANA)
            Assert.Equal({"HANADB"}, cbHANA.Items.Cast(Of String).ToArray)
            Assert.Equal(BoDataServerTypes.dst_MSSQL2012, SBOTools.Str2ServerType("MSSQL2012"))
            Assert.Equal("HANADB", SBOTools.ServerType2Str(BoDataServerTypes.dst_HANADB))
            ' Warehouse names come in table order, and none is checked.
            SBOTools.CLBLoadStores(clbWhs)
            Assert.Equal({"Principal", "Annexe"}, clbWhs.Items.Cast(Of String).ToArray)
            Assert.Equal(0, clbWhs.CheckedItems.Count)
            ' Only user fields of the given table are listed, so OCRD's Zone is left out.
            SBOTools.CLBLoadZU(clbZU, "OITM")
            Assert.Equal({"Couleur"}, clbZU.Items.Cast(Of String).ToArray)
            SBOTools.CBLoadListePrix(cbPL)
            Assert.Equal({"Base", "Public"}, cbPL.Items.Cast(Of String).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub PermissionsOfTheUserAndOnUserTables()
        Dim oComp As Company = ConnectAddOn("DAT_DROITS")
        ' The user is not a superuser ('N'), so the permission rows decide access.
        Sql("INSERT INTO OUSR VALUES (1, '" & oComp.UserName & "', 'N')")
        ' Creates permission DAT_P linked to form type DAT_F and returns 0.
        Assert.Equal(0, SBOTools.CheckAuth("DAT_P", "Droits DAT", BoUPTOptions.bou_FullReadNone, Nothing, "DAT_F"))
        ' The same id with another name is renamed because RenamePermIfDiff is True.
        Assert.Equal(0, SBOTools.CheckAuth("DAT_P", "Droits DAT 2", BoUPTOptions.bou_FullReadNone, RenamePermIfDiff:=True))
        Assert.Equal("Droits DAT 2", SBOTools.GetSelect("SELECT Name FROM OUPT WHERE AbsId = 'DAT_P'"))
        Assert.Equal("DAT_F", SBOTools.GetSelect("SELECT FormType FROM UPT1 WHERE PermId = 'DAT_P'"))
        ' With no USR3 row the answer is N; with an 'R' row HasAuth gives R and GetAuth maps it to
        ' read-only.
        Assert.Equal("N", SBOTools.HasAuth("DAT_P"))
        Sql("INSERT INTO USR3 VALUES (1, 'DAT_P', 'R')")
        Assert.Equal("R", SBOTools.HasAuth("DAT_P"))
        Assert.Equal(BoPermission.boper_ReadOnly, SBOTools.GetAuth("DAT_P"))

        Dim sNum As String = NewUDT("DAT_T")
        ' For a user table, the permission id is IXVINOR_UDT plus its TblNum, with DAT_P as
        ' parent. Its form type is 11 plus TblNum padded to three digits, for example TblNum 5
        ' gives 11005.
        Assert.Equal(0, SBOTools.CheckAuth("DAT_T", "DAT_P"))
        Assert.Equal("DAT_P", SBOTools.GetSelect("SELECT ParentId FROM OUPT WHERE AbsId = 'IXVINOR_UDT" & sNum & "'"))
        Assert.Equal("11" & sNum.PadLeft(3, "0"c), SBOTools.GetSelect("SELECT FormType FROM UPT1 WHERE PermId = 'IXVINOR_UDT" & sNum & "'"))
        ' An unknown table gives -1 here, and HasAuthOnUDT returns N for it.
        Assert.Equal(-1, SBOTools.CheckAuth("DAT_ABSENTE", "DAT_P"))
        Sql("INSERT INTO USR3 VALUES (1, 'IXVINOR_UDT" & sNum & "', 'F')")
        Assert.Equal("F", SBOTools.HasAuthOnUDT("DAT_T"))
        Assert.Equal("N", SBOTools.HasAuthOnUDT("DAT_ABSENTE"))

        ' After RemoveAuth returns 0 the OUPT row is gone, and GetSelect returns an empty string
        ' for the missing row.
        Assert.Equal(0, SBOTools.RemoveAuth("DAT_P"))
        Assert.Equal("", SBOTools.GetSelect("SELECT AbsId FROM OUPT WHERE AbsId = 'DAT_P'"))
    End Sub

    <Fact>
    Public Sub ComboAndGridColumnValidValues()
        ConnectAddOn("DAT_COMBO")
        Sql("INSERT INTO CUFD (TableID, FieldID, AliasID, Descr) VALUES ('OITM', 0, 'Coul', 'Couleur')",
            "INSERT INTO UFD1 VALUES ('OITM', 0, 0, 'R', 'Rouge'), ('OITM', 0, 1, 'V', 'Vert')",
            "INSERT INTO OWHS VALUES ('01', 'Principal')", "INSERT INTO ITM1 VALUES ('A1', 1, 2, 'EUR')")
        Dim oForm As SAPbouiCOM.Form = NewForm("DAT_COMBO")
        Dim oCB As SAPbouiCOM.ComboBox = oForm.Items.Item("cb").Specific
        ' With True the second load keeps the UDF values already present. A one-column query uses
        ' the value as its own description, giving 01=01.
        SBOTools.UI.ComboBox.LoadUDFValidValuesByInLine(oCB, "OITM", "Coul")
        SBOTools.UI.ComboBox.LoadValidValuesByInLine(oCB, "SELECT WhsCode FROM OWHS", True)
        Assert.Equal({"R=Rouge", "V=Vert", "01=01"}, oCB.ValidValues.Cast(Of SAPbouiCOM.ValidValue).Select(Function(v) v.Value & "=" & v.Description).ToArray)
        ' Without the flag the combo is emptied first, leaving only the warehouse with its name.
        SBOTools.UI.ComboBox.LoadValidValuesByInLine(oCB, "SELECT WhsCode, WhsName FROM OWHS")
        Assert.Equal("Principal", oCB.ValidValues.Item(0).Description)
        Assert.Equal(1, oCB.ValidValues.Count)
        SBOTools.ClearComboBox(oCB)
        Assert.Equal(0, oCB.ValidValues.Count)
        ' Par un lot XML, sur la connexion ADO de la société (GetADOcnx)
        SBOTools.SBOcomp.UseTrusted = True
        SBOTools.UI.ComboBox.LoadValidValuesByXML(oForm.UniqueID, "cb", "SELECT WhsCode, WhsName FROM OWHS")
        Assert.Equal({"01=Principal"}, oCB.ValidValues.Cast(Of SAPbouiCOM.ValidValue).Select(Function(v) v.Value & "=" & v.Description).ToArray)
        ' Une ZU sans valeurs valides : la jointure rend une ligne vide, chargée sans erreur
        Sql("INSERT INTO CUFD (TableID, FieldID, AliasID, Descr) VALUES ('OITM', 1, 'Libre', 'Libre')")
        ' A user field with no valid values gives one joined row with empty fields, loaded as a
        ' single empty entry.
        SBOTools.UI.ComboBox.LoadUDFValidValuesByXML(oForm.UniqueID, "cb", "OITM", "Libre")
        Assert.Equal({"="}, oCB.ValidValues.Cast(Of SAPbouiCOM.ValidValue).Select(Function(v) v.Value & "=" & v.Description).ToArray)

        Dim oGrid As SAPbouiCOM.Grid = oForm.Items.Item("g").Specific
        oGrid.DataTable.ExecuteQuery("SELECT ItemCode FROM ITM1")
        ' Column 0 of this grid is treated as a combo column.
        Dim oCol As SAPbouiCOM.ComboBoxColumn = oGrid.Columns.Item(0)
        SBOTools.UI.Grid.LoadUDFValidValuesByInLine(oCol, "OITM", "Coul")
        Assert.Equal(2, oCol.ValidValues.Count)
        ' After this load, index 0 holds the warehouse, not a UDF value, so the earlier R and V
        ' entries are gone.
        SBOTools.UI.Grid.LoadValidValuesByInLine(oCol, "SELECT WhsCode, WhsName FROM OWHS")
        Assert.Equal("Principal", oCol.ValidValues.Item(0).Description)
        SBOTools.ClearComboBoxColumn(oCol)
        Assert.Equal(0, oCol.ValidValues.Count)
    End Sub

    <Fact>
    Public Sub GridHelpersAndUIDataTable()
        ConnectAddOn("DAT_GRILLE")
        Sql("INSERT INTO ITM1 VALUES ('A1', 1, 2.5, 'EUR'), ('A2', 1, 4, NULL)")
        Dim oForm As SAPbouiCOM.Form = NewForm("DAT_GRILLE")
        Dim oGrid As SAPbouiCOM.Grid = oForm.Items.Item("g").Specific
        ' The wrapper targets the same DT as the grid through the form UID. The format forced for
        ' Price takes effect on the next ExecuteQuery.
        Dim oDT As New SBOTools.UI.DataTable("DAT_GRILLE", "DT")
        oDT.SpecificColFormat.Add("Price", SAPbouiCOM.BoFieldsType.ft_Price)
        oDT.ExecuteQuery("SELECT ItemCode, Price, PriceList, Currency FROM ITM1 ORDER BY ItemCode")
        Assert.Equal(SAPbouiCOM.BoFieldsType.ft_Price, oGrid.DataTable.Columns.Item("Price").Type)
        ' Row 1 is A2 because of the ORDER BY, and its price is 4.
        Assert.Equal(4.0, oGrid.DataTable.GetValue("Price", 1))

        ' Only the numeric columns Price and PriceList become right-justified.
        SBOTools.SetRightJustifiedColumns(oGrid)
        Assert.Equal({False, True, True, False}, Enumerable.Range(0, 4).Select(Function(i) oGrid.Columns.Item(i).RightJustified).ToArray)
        SBOTools.UI.Grid.EditableAllColumns(oGrid, False)
        Assert.All(Enumerable.Range(0, 4), Sub(i) Assert.False(oGrid.Columns.Item(i).Editable))
        ' Widths apply to the leading columns in order. The two columns not listed keep 80, and
        ' GetColumnsSizes lists every column.
        SBOTools.UI.Grid.SetColumnsSize(oGrid, "10,20")
        Assert.Equal("10,20,80,80", SBOTools.UI.Grid.GetColumnsSizes(oGrid))

        Dim oTable As System.Data.DataTable = SBOTools.GridToDataTable(oGrid)
        ' Column types follow the grid columns, and the NULL currency of A2 arrives as an empty
        ' string.
        Assert.Equal({GetType(String), GetType(Double), GetType(Integer), GetType(String)}, oTable.Columns.Cast(Of System.Data.DataColumn).Select(Function(c) c.DataType).ToArray)
        Assert.Equal(2.5, oTable.Rows(0)("Price"))
        Assert.Equal("", oTable.Rows(1)("Currency"))

        ' CopyFrom d'une table .NET : dates en yyyyMMdd, DBNull selon le type de la colonne
        oTable.Columns.Add("Le", GetType(Date))
        oTable.Rows(0)("Le") = New Date(2024, 3, 15)
        oTable.Rows(1)("Price") = DBNull.Value
        Dim oDT2 As New SBOTools.UI.DataTable(oForm.DataSources.DataTables.Add("DT2"))
        ' CopyFrom creates a date column for the .NET Date type, and a DBNull in a numeric column
        ' arrives as 0.0.
        oDT2.CopyFrom(oTable)
        Dim oUiDT As SAPbouiCOM.DataTable = oForm.DataSources.DataTables.Item("DT2")
        Assert.Equal(SAPbouiCOM.BoFieldsType.ft_Date, oUiDT.Columns.Item("Le").Type)
        Assert.Equal(New Date(2024, 3, 15), oUiDT.GetValue("Le", 0))
        Assert.Equal(0.0, oUiDT.GetValue("Price", 1))
        ' CopyFrom d'une DataTable UI avec un format forcé
        Dim oDT3 As New SBOTools.UI.DataTable(oForm.DataSources.DataTables.Add("DT3"))
        oDT3.SpecificColFormat.Add("PriceList", SAPbouiCOM.BoFieldsType.ft_Quantity)
        ' The copied table keeps its rows while PriceList takes the forced quantity format.
        oDT3.CopyFrom(oUiDT)
        Dim oUiDT3 As SAPbouiCOM.DataTable = oForm.DataSources.DataTables.Item("DT3")
        Assert.Equal(SAPbouiCOM.BoFieldsType.ft_Quantity, oUiDT3.Columns.Item("PriceList").Type)
        Assert.Equal("A2", oUiDT3.GetValue("ItemCode", 1))
        ' ExecuteQuery par une connexion ADO : la table .NET lue passe par CopyFrom
        Dim oDT4 As New SBOTools.UI.DataTable(oForm.DataSources.DataTables.Add("DT4"))
        oDT4.SpecificColFormat.Add("Price", SAPbouiCOM.BoFieldsType.ft_Price)
        ' The rows read through ADO still get the forced Price format.
        oDT4.ExecuteQuery("SELECT ItemCode, Price FROM ITM1 ORDER BY ItemCode", ObsaTix.ADOTools.CreateADOCnx("Provider=SQLNCLI11;Data Source=.;Initial Catalog=DAT_GRILLE"))
        Dim oUiDT4 As SAPbouiCOM.DataTable = oForm.DataSources.DataTables.Item("DT4")
        Assert.Equal(SAPbouiCOM.BoFieldsType.ft_Price, oUiDT4.Columns.Item("Price").Type)
        Assert.Equal(2.5, oUiDT4.GetValue("Price", 0))
    End Sub

    <Fact>
    Public Sub SelectGridRow_ClickShiftAndRowsHeader()
        ConnectAddOn("DAT_SEL")
        Sql("INSERT INTO ITM1 VALUES ('A1', 1, 1, 'EUR'), ('A2', 1, 2, 'EUR'), ('A3', 1, 3, 'EUR'), ('A4', 1, 4, 'EUR')")
        Dim oForm As SAPbouiCOM.Form = NewForm("DAT_SEL")
        Dim oGrid As SAPbouiCOM.Grid = oForm.Items.Item("g").Specific
        oGrid.DataTable.ExecuteQuery("SELECT ItemCode FROM ITM1 ORDER BY ItemCode")
        ' Every item event is passed to SelectGridRow. A click on row 1, then a shift-click on row
        ' 3, selects the range 1 to 3.
        AddHandler SBOTools.SBOapp.ItemEvent, Sub(f As String, ByRef e As SAPbouiCOM.ItemEvent, ByRef b As Boolean) SBOTools.SelectGridRow(oGrid, e)
        Click(oForm, 1)
        Click(oForm, 3, pMod:=SAPbouiCOM.BoModifiersEnum.mt_SHIFT)
        Assert.Equal("1,2,3", Selected(oGrid))
        ' A header click with no column clears the selection. RowsHeader selects every row in
        ' multiple-selection mode, but only clears it in single mode.
        Click(oForm, -1, "")
        Assert.Equal("", Selected(oGrid))
        Click(oForm, -1, "RowsHeader")
        Assert.Equal("0,1,2,3", Selected(oGrid))
        oGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Single
        Click(oForm, -1, "RowsHeader")
        Assert.Equal("", Selected(oGrid))
        Click(oForm, 2)
        Assert.Equal("2", Selected(oGrid))
        ' A second click on the already selected row unselects it.
        Click(oForm, 2)
        Assert.Equal("", Selected(oGrid))
    End Sub

    <Fact>
    Public Sub SelectGridRow_RecursAndCollapseLevelsOnGroupedRows()
        ConnectAddOn("DAT_GRP")
        Sql("INSERT INTO ITM1 VALUES ('A', 1, 1, 'X'), ('A', 2, 2, 'X'), ('A', 3, 3, 'Y'), ('B', 1, 4, 'Z')")
        Dim oForm As SAPbouiCOM.Form = NewForm("DAT_GRP")
        Dim oGrid As SAPbouiCOM.Grid = oForm.Items.Item("g").Specific
        oGrid.DataTable.ExecuteQuery("SELECT ItemCode, Currency, Price FROM ITM1 ORDER BY ItemCode, PriceList")
        ' CollapseLevel 2 groups the rows by ItemCode and then by Currency.
        oGrid.CollapseLevel = 2
        ' Groupes A et B repliés : le dernier groupe n'est suivi d'aucune feuille
        Assert.Equal(1, SBOTools.UI.Grid.GetRowCollapseLevel(oGrid, 1))
        Assert.Equal(0, SBOTools.UI.Grid.GetLeafOfRow(oGrid, 0))
        ' A, A/X, 2 feuilles, A/Y, 1 feuille, puis B
        SBOTools.SelectGridRow_Recurs(oGrid, 0, True)
        Assert.Equal("0,1,2,3,4,5", Selected(oGrid))
        Assert.Equal(7, oGrid.Rows.Count)
        Assert.Equal(2, SBOTools.UI.Grid.GetLeafOfRow(oGrid, 0))
        oGrid.Rows.SelectedRows.Clear()
        oGrid.Rows.SelectedRows.Add(1)
        ' Without a row argument the selected row is used; here row 1 gives level 1 and row 0
        ' gives level 0.
        Assert.Equal(1, SBOTools.UI.Grid.GetRowCollapseLevel(oGrid))
        Assert.Equal(0, SBOTools.UI.Grid.GetRowCollapseLevel(oGrid, 0))
        ' False unselects the group's rows again.
        SBOTools.SelectGridRow_Recurs(oGrid, 0, False)
        Assert.Equal("", Selected(oGrid))
    End Sub

    <Fact>
    Public Sub AddressDescriptionFollowsTheCountryFormat()
        ConnectAddOn("DAT_ADRESSE")
        ' Format trace: $T gives 12 and $1 gives the street. Each $N starts a new line. $2 gives
        ' the block and $3 the zip code. $4[U] gives the city in capitals, $7 the building, and
        ' $6[D] the country name. The county is absent because the format never names it.
        Sql("INSERT INTO OCRY VALUES ('FR', 'France', 1)", "INSERT INTO OADF VALUES (1, '$T $1$N$2$N$3 $4[U]$N$7$N$6[D]')",
            "INSERT INTO CRD1 (CardCode, Address, AdresType, Street, StreetNo, Block, ZipCode, City, County, Country, Building) " &
            "VALUES ('C1', 'Siège', 'B', 'rue des Lilas', '12', 'Bât. C', '75001', 'Paris', 'Seine', 'FR', 'Etage 2')")
        Assert.Equal("12 rue des Lilas" & vbCrLf & "Bât. C" & vbCrLf & "75001 PARIS" & vbCrLf & "Etage 2" & vbCrLf & "France",
                     SBOTools.GetAddressDescription("C1", "Siège", BoAddressType.bo_BillTo))
        ' No ship-to address carries this name, so the result is empty.
        Assert.Equal("", SBOTools.GetAddressDescription("C1", "Siège", BoAddressType.bo_ShipTo))
        Dim oAdr As New SBOTools.clsAddressFormater With {.CodePays = "ZZ"}
        ' An address whose country code is unknown throws from ToString.
        Assert.Equal("Country not found.", Assert.Throws(Of Exception)(Function() oAdr.ToString()).Message)
    End Sub

    <Fact>
    Public Sub AddressFormater_StylesLengthAndLiteralCodes()
        Dim oAdr As New SBOTools.clsAddressFormater With {.Rue = "avenue foch", .Ville = "lyon", .Prenom = "Jean", .CodePays = "FR", .Pays = "France", .CodeEtatFederal = ""}
        ' Format trace: $L[4] limits $1[U] to AVEN. $- gives a dash. $4[P] gives Lyon in proper
        ' case. ${FN} gives the first name, $6 the country code and $6[D] the country name.
        Assert.Equal("AVEN-Lyon/Jean FR France", oAdr.ToString("$L[4]$1[U]$-$4[P]/${FN} $6 $6[D]"))
    End Sub

    <Fact>
    Public Sub DIMapShippedNextToTheProgram()
        ' Clearing DIMAP makes the lookups below use the map file found beside the test binary.
        SBOTools.DI.DIMAP = Nothing
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DIMAP.o1dimap")))
        Assert.Equal("OITM", SBOTools.DI.GetTableName("Items"))
        Assert.Equal("OCRD", SBOTools.DI.GetTableNameFromObjectID(BoObjectTypes.oBusinessPartners))
        ' The object id can also be passed as a plain number.
        Assert.Equal("OQUT", SBOTools.DI.GetTableNameFromObjectID(23))
        Assert.Equal("BusinessPartners", SBOTools.DI.GetDIObjectName("OCRD"))
        Assert.Equal("CntctPrsn", SBOTools.DI.GetDBFieldName("BusinessPartners", "ContactPerson"))
        Assert.Equal("AddressType", SBOTools.DI.GetDIPropertyName("CRD1", "AdresType"))
        ' Unknown property or object names give Nothing instead of throwing.
        Assert.Null(SBOTools.DI.GetDBFieldName("BusinessPartners", "Absente"))
        Assert.Null(SBOTools.DI.GetTableName("Absent"))
    End Sub

    <Fact>
    Public Sub ObjectTypeNamesAndKeys()
        ConnectAddOn("DAT_OBJETS")
        Sql("INSERT INTO OQUT (DocEntry, DocNum) VALUES (5, 1005)")
        ' Keys are object type numbers as strings; BoRecordset has an empty name.
        Dim ht As Hashtable = SBOTools.GetObjectTypeList()
        Assert.Equal("oQuotations", ht("23"))
        Assert.Equal("", ht(CStr(BoObjectTypes.BoRecordset)))
        ' Names match regardless of case, and an unknown name comes back unchanged.
        Assert.Equal("23", SBOTools.GetObjectTypeFromStrings("OQUOTATIONS"))
        Assert.Equal("XYZ", SBOTools.GetObjectTypeFromStrings("XYZ"))
        ' For type 23, DocNum 1005 resolves through OQUT to DocEntry 5. For type 4 the string is
        ' returned as given, and an unknown type throws.
        Assert.Equal("5", SBOTools.GetObjectKeyFromStrings("23", "1005"))
        Assert.Equal("A1", SBOTools.GetObjectKeyFromStrings("4", "A1"))
        Assert.Throws(Of Exception)(Function() SBOTools.GetObjectKeyFromStrings("999", "1"))
    End Sub
End Class
