Imports System.Net
Imports System.Net.Sockets
Imports B1_AutoPriceLists_Tools

''' <summary>
''' Règles de B1PriceLists (registre, instances) et ses mises à jour, appelées comme le service et le programme de configuration
''' les appellent, sur une base de société où l'extension est installée et qui porte les lignes du test.
''' </summary>
Public Class B1PriceListsUpdateTests

    ''' <summary>Base neuve installée, avec OADM (EUR, 2 décimales), les listes Achat (1) et Vente (2) et les lignes pSQL</summary>
    Private Shared Sub Societe(pNom As String, ParamArray pSQL() As String)
        ' The shared install helper also points SBOcomp at the new company for the SQL calls
        ' below.
        B1PriceListsTests.NewCompanyWithParamsTable(pNom)
        ' Company row with EUR as both currencies and 2 price decimals, on which the expected
        ' prices below depend.
        LorriNo.SBOTools.SQLExec("INSERT INTO OADM (CompnyName, MainCurncy, SysCurrncy, DirectRate, PriceDec, TreePricOn) VALUES ('Test', 'EUR', 'EUR', 'Y', 2, 'Y')")
        ' The rules refer to these lists by name: Achat is list 1 and Vente is list 2.
        LorriNo.SBOTools.SQLExec("INSERT INTO OPLN (ListNum, ListName) VALUES (1, 'Achat'), (2, 'Vente')")
        ' The extra statements run in order after the base rows, so they can use the lists and the
        ' company row.
        For Each s As String In pSQL
            LorriNo.SBOTools.SQLExec(s)
        Next
    End Sub

    Private Shared Function Lire(pSQL As String) As String
        Return LorriNo.SBOTools.GetSelect(pSQL)
    End Function

    ''' <summary>Lance pTravail avec les options qu'une licence chargée donnerait, posées par le test lui-même</summary>
    Private Shared Function AvecOptions(pOptions As String, pTravail As Func(Of Boolean)) As Boolean
        ' The private static _Options field receives the options string through reflection.
        Dim options = GetType(LorriNo.LicenseLib).GetField("_Options", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        options.SetValue(Nothing, pOptions)
        Try
            Return pTravail()
        Finally
            ' Finally clears the options even if pTravail throws, so the next test starts without
            ' licence options.
            options.SetValue(Nothing, "")
        End Try
    End Function

    <Fact>
    Public Sub RulesInTheRegistryAndInstances()
        Dim rules As New B1PriceLists With {.DBName = "APL_REGISTRE", .UpdateZULots = True}
        rules.AddZULots("U_Cout", "SELECT 1 AS prix")
        Try
            ' The registry round trip needs no company database, so it runs before Societe creates
            ' one.
            rules.SaveToRegistry()
            Assert.Equal("U_Cout", B1PriceLists.LoadFromRegistry("APL_REGISTRE").Lots_ZUName(0))
            rules.DeleteFromRegistry()
            ' After DeleteFromRegistry, LoadFromRegistry returns Nothing for this database name.
            Assert.Null(B1PriceLists.LoadFromRegistry("APL_REGISTRE"))
        Finally
            ' This second delete, called with False, cleans up when an assertion above fails
            ' before the first delete.
            rules.DeleteFromRegistry(False)
        End Try

        Societe("APL_REGISTRE")
        ' With no rules saved yet, CreateInstance returns -1. Once instance 0 is saved, the next
        ' instance is 1.
        Assert.Equal(-1, B1PriceLists.CreateInstance("APL_REGISTRE"))
        rules.SaveToUDT()
        Assert.Equal(1, B1PriceLists.CreateInstance("APL_REGISTRE"))
        ' Column 0 holds the instance number and column 1 its name.
        Assert.Equal({"0 Standard", "1 Instance 1"}, B1PriceLists.LoadInstances("APL_REGISTRE").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)).ToArray())
        ' Afterwards the saved rules, with UpdateZULots on, read as instance 1, and instance 0 no
        ' longer has that flag.
        Assert.True(B1PriceLists.SetStandardInstance("APL_REGISTRE", 1))
        Assert.False(B1PriceLists.LoadFromUDT("APL_REGISTRE", 0).UpdateZULots)
        Assert.True(B1PriceLists.LoadFromUDT("APL_REGISTRE", 1).UpdateZULots)
    End Sub

    <Fact>
    Public Sub PriceListFromUserSqlForFlaggedItems()
        ' A2 is flagged N, so the update leaves it alone.
        Societe("APL_SQL",
                "INSERT INTO OITM (ItemCode, LastPurPrc, U_IXVINOR_B1APL_TOUPD) VALUES ('A1', 10, 'Y'), ('A2', 20, 'N'), ('A3', 4, 'Y')",
                "INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('A1', 1, 10, 'EUR'), ('A1', 2, 0, 'EUR'), ('A2', 1, 20, 'EUR'), ('A2', 2, 0, 'EUR'), ('A3', 1, 4, 'EUR'), ('A3', 2, 0, 'EUR')")
        Dim rules As New B1PriceLists With {.DBName = "APL_SQL", .UpdatePricesFromSQL = True, .SQL_LoadItemComplement = ""}
        ' $[ItemCode] takes each flagged item's code. The query returns a price and a currency,
        ' and an empty currency leaves A1 in EUR.
        rules.AddPriceList_FromSQL("Vente", "SELECT ""LastPurPrc"" * 1.5 AS prix, CASE WHEN ""ItemCode"" = 'A3' THEN 'USD' ELSE '' END AS devise FROM OITM WHERE ""ItemCode"" = '$[ItemCode]'")
        Assert.True(AvecOptions("UPDATELIST", Function() rules.DoPriceUpdate()), B1AutoPriceLists_Tools.logger.Text)
        ' A1 gives 10 × 1.5 = 15 EUR and A3 gives 4 × 1.5 = 6 USD, while A2 keeps 0. Each
        ' processed item's flag is reset to N.
        Assert.Equal("A1 15 EUR N|A2 0 EUR N|A3 6 USD N", Lire("SELECT group_concat(c || ' ' || Price || ' ' || Currency || ' ' || U_IXVINOR_B1APL_TOUPD, '|') FROM (SELECT T0.ItemCode c, Price, Currency, U_IXVINOR_B1APL_TOUPD FROM OITM T0 JOIN ITM1 T1 ON T1.ItemCode = T0.ItemCode AND PriceList = 2 ORDER BY T0.ItemCode)"))

        ' Une liste inconnue arrête la mise à jour, et le journal nomme cette liste
        LorriNo.SBOTools.SQLExec("UPDATE OITM SET U_IXVINOR_B1APL_TOUPD = 'Y'")
        rules = New B1PriceLists With {.DBName = "APL_SQL", .UpdatePricesFromSQL = True, .SQL_LoadItemComplement = ""}
        rules.AddPriceList_FromSQL("Promo", "SELECT 1 AS prix, 'EUR' AS devise")
        ' A target list that is not in OPLN makes DoPriceUpdate return False.
        Assert.False(AvecOptions("UPDATELIST", Function() rules.DoPriceUpdate()))
        Assert.Contains("La liste de prix Promo est introuvable", B1AutoPriceLists_Tools.logger.Text)
    End Sub

    <Fact>
    Public Sub LotAndSerialUserFieldsFromUserSql()
        Societe("APL_LOTS",
                "ALTER TABLE OBTN ADD COLUMN U_Cout numeric(19,6)", "ALTER TABLE OSRN ADD COLUMN U_Cout numeric(19,6)",
                "INSERT INTO OITM (ItemCode, LastPurPrc) VALUES ('L1', 10), ('S1', 20)",
                "INSERT INTO OBTN (ItemCode, SysNumber, DistNumber, U_Cout, U_IXVINOR_B1APL_TOUPD) VALUES ('L1', 1, 'LOT-1', 0, 'Y'), ('L1', 2, 'LOT-2', 0, 'N')",
                "INSERT INTO OSRN (ItemCode, SysNumber, DistNumber, U_Cout, U_IXVINOR_B1APL_TOUPD) VALUES ('S1', 3, 'SN-3', 0, 'Y')")
        Dim rules As New B1PriceLists With {.DBName = "APL_LOTS", .UpdateZULots = True}
        ' $[SysNumber] and $[DistNumber] take each batch or serial row's values. L1 lot 1 gives 10
        ' + 1 = 11 with LOT-1 LIKE '%-1', and S1 gives 20 + 3 = 23.
        rules.AddZULots("U_Cout", "SELECT ""LastPurPrc"" + $[SysNumber] AS prix FROM OITM WHERE ""ItemCode"" = '$[ItemCode]' AND '$[DistNumber]' LIKE '%-$[SysNumber]'")
        Assert.True(AvecOptions("UPDATESNLOTS", Function() rules.DoZULotsUpdate()), B1AutoPriceLists_Tools.logger.Text)
        ' The batch rows come first and the serial rows second. Lot 2 was flagged N, so it keeps
        ' 0.
        Assert.Equal("L1 1 11 N|L1 2 0 N|S1 3 23 N", Lire("SELECT group_concat(ItemCode || ' ' || SysNumber || ' ' || U_Cout || ' ' || U_IXVINOR_B1APL_TOUPD, '|') FROM (SELECT * FROM OBTN UNION ALL SELECT * FROM OSRN)"))
    End Sub

    <Fact>
    Public Sub GrossBuyPriceOfDocumentLinesFromAListThenAQuery()
        Societe("APL_ACHAT",
                "INSERT INTO OITM (ItemCode) VALUES ('B1'), ('B2')",
                "INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('B1', 1, 10, 'EUR'), ('B2', 1, 20, 'USD')",
                "INSERT INTO ORTT (RateDate, Currency, Rate) VALUES ('2026-03-02', 'USD', 0.5)",
                "INSERT INTO ORDR (DocEntry, DocNum, DocDate) VALUES (1, 1, '2026-03-02')",
                "INSERT INTO RDR1 (DocEntry, LineNum, ItemCode, Quantity, OpenQty, PriceBefDi, Price, NumPerMsr) VALUES (1, 0, 'B1', 1, 1, 30, 30, 6), (1, 1, 'B2', 1, 1, 40, 40, 1)")
        ' Open sales orders get their gross buy price from list Achat (1).
        Dim rules As New B1PriceLists With {.DBName = "APL_ACHAT", .UpdateBasePriceOnDoc = True, .UpdateOrders = True, .DocumentToUpdate = "T1.""DocStatus"" = 'O'", .BasePriceListDoc = "Achat"}
        Assert.True(AvecOptions("UPDATEDOCS", Function() rules.DoBasePriceDocumentUpdate()), B1AutoPriceLists_Tools.logger.Text)
        ' B1 gets 10 × NumPerMsr 6 = 60. B2 gets 20 USD at the USD rate of 0.5, which is 10.
        Assert.Equal("60|10", Lire("SELECT group_concat(GrossBuyPr, '|') FROM RDR1"))

        rules.BasePriceFromQuery = True
        ' @DocEntry and @LineNum take the keys of the line being updated.
        rules.BasePriceQuery = "SELECT ""Price"" / 2 FROM ""@@RDR1"" WHERE ""DocEntry"" = @DocEntry AND ""LineNum"" = @LineNum"
        Assert.True(AvecOptions("UPDATEDOCS", Function() rules.DoBasePriceDocumentUpdate()), B1AutoPriceLists_Tools.logger.Text)
        ' The query result is used as is, without the NumPerMsr factor. B1 gets 30 / 2 = 15 and B2
        ' gets 40 / 2 = 20.
        Assert.Equal("15|20", Lire("SELECT group_concat(GrossBuyPr, '|') FROM RDR1"))
    End Sub

    <Fact>
    Public Sub UnitPriceOfOpenSalesAndPurchaseLines()
        Societe("APL_UNITAIRE",
                "INSERT INTO OITM (ItemCode, LastPurPrc, LastPurCur) VALUES ('U1', 7, 'USD'), ('U2', 8, 'EUR')",
                "INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('U1', 2, 12.5, 'EUR'), ('U2', 2, 3, 'EUR')",
                "INSERT INTO ORDR (DocEntry, DocNum, DocDate) VALUES (1, 1, '2026-03-02')",
                "INSERT INTO RDR1 (DocEntry, LineNum, ItemCode, Quantity, OpenQty, PriceBefDi, Price, Currency, NumPerMsr) VALUES (1, 0, 'U1', 2, 2, 1, 1, 'EUR', 2), (1, 1, 'U2', 2, 1, 1, 1, 'EUR', 1)",
                "INSERT INTO OPOR (DocEntry, DocNum, DocDate) VALUES (1, 1, '2026-03-02')",
                "INSERT INTO POR1 (DocEntry, LineNum, ItemCode, Quantity, OpenQty, PriceBefDi, Price, Currency, NumPerMsr) VALUES (1, 0, 'U1', 1, 1, 1, 1, 'EUR', 1)")
        ' Sales lines take their price from list Vente, and purchase lines take theirs from the
        ' query, with the currency it returns.
        Dim rules As New B1PriceLists With {.DBName = "APL_UNITAIRE", .UpdateUnitPriceOnDoc = True, .UpdateUnitPriceOnSalesOrders = True, .UpdateUnitPriceOnPurchaseOrders = True,
            .UnitPriceSalesDocumentToUpdate = "T1.""DocStatus"" = 'O'", .UnitPriceListSalesDoc = "Vente",
            .UnitPricePurchaseDocumentToUpdate = "T1.""DocStatus"" = 'O'", .UnitPriceListPurDocQueryMode = True,
            .UnitPriceListPurDocQuery = "SELECT ""LastPurPrc"" AS ""Price"", ""LastPurCur"" AS ""Currency"" FROM OITM WHERE ""ItemCode"" = (SELECT ""ItemCode"" FROM ""@@RDR1"" WHERE ""DocEntry"" = @DocEntry AND ""LineNum"" = @LineNum)"}
        Assert.True(AvecOptions("UPDATEUNITPRICE", Function() rules.DoUnitPriceDocumentUpdate()), B1AutoPriceLists_Tools.logger.Text)
        ' La ligne en partie livrée garde son prix
        Assert.Equal("25 EUR|1 EUR", Lire("SELECT group_concat(PriceBefDi || ' ' || Currency, '|') FROM RDR1"))
        ' The purchase line takes U1's LastPurPrc 7 together with its currency, USD.
        Assert.Equal("7 USD", Lire("SELECT PriceBefDi || ' ' || Currency FROM POR1"))
    End Sub

    <Fact>
    Public Sub BomParentPriceFromComponentsAndComponentPrices()
        Societe("APL_NOMENC",
                "INSERT INTO OITM (ItemCode) VALUES ('P1'), ('C1'), ('C2')",
                "INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('P1', 2, 0, 'EUR'), ('C1', 1, 10, 'EUR'), ('C2', 1, 5, 'EUR'), ('C1', 2, 11, 'EUR'), ('C2', 2, 6, 'EUR')",
                "INSERT INTO OITT (Code, TreeType, Qauntity, PriceList) VALUES ('P1', 'P', 2, 2)",
                "INSERT INTO ITT1 (Father, ChildNum, Code, Quantity, Price, Currency, PriceList) VALUES ('P1', 0, 'C1', 2, 0, 'EUR', 1), ('P1', 1, 'C2', 4, 0, 'EUR', 2)")
        Dim rules As New B1PriceLists With {.DBName = "APL_NOMENC", .UpdateNomenclatureCostPrice = True, .BasePriceNomenclautreComponents = "Achat", .TargetPriceListNomenclatures = "Vente",
            .UpdateNomenclatureCompPrice = True, .UpdateNomenclatureProdComp = True}
        ' The parent price is built from list Achat and written into list Vente. For the parent,
        ' C2 counts at its Achat price of 5 even though its own line uses list 2.
        Assert.True(AvecOptions("UPDATENOM", Function() rules.DoNomenclaturesUpdatePrice()), B1AutoPriceLists_Tools.logger.Text)
        ' (2 x 10 + 4 x 5) / 2 ; chaque composant prend le prix de la liste de sa ligne
        Assert.Equal("20 EUR", Lire("SELECT Price || ' ' || Currency FROM ITM1 WHERE ItemCode = 'P1' AND PriceList = 2"))
        Assert.Equal("10 EUR|6 EUR", Lire("SELECT group_concat(Price || ' ' || Currency, '|') FROM ITT1"))
    End Sub

    <Fact>
    Public Sub DisassemblySpreadsTheBomPriceByQuantityOrCoefficient()
        Societe("APL_DESASS",
                "INSERT INTO OITM (ItemCode) VALUES ('D1'), ('X1'), ('X2')",
                "INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('D1', 2, 100, 'USD')",
                "INSERT INTO OITT (Code, TreeType, Qauntity, PriceList) VALUES ('D1', 'P', 1, 2)",
                "INSERT INTO ITT1 (Father, ChildNum, Code, Quantity, PriceList, U_SYMETIX_APL_Coef) VALUES ('D1', 0, 'X1', 2, 1, 1), ('D1', 1, 'X2', 3, 1, 3)")
        Dim rules As New B1PriceLists With {.DBName = "APL_DESASS", .UpdateNomenclatureCompPrice = True, .UpdateNomenclatureProdComp = True,
            .UpdateNomenclatureProdComp_CalculationMethod = B1PriceLists.en_UpdateNomenclatureProdComp_CalculationMethod.Désassemblage, .DisassemblyBoM_BasePrice = "Vente"}
        ' The parent's 100 USD from list Vente is spread over the component lines, and each line
        ' gets the parent's currency.
        Assert.True(AvecOptions("UPDATENOM", Function() rules.DoNomenclaturesUpdatePrice()), B1AutoPriceLists_Tools.logger.Text)
        ' 100 sur les quantités 2 et 3 : 40 / 2 puis le reste 60 / 3
        Assert.Equal("20 USD|20 USD", Lire("SELECT group_concat(Price || ' ' || Currency, '|') FROM ITT1"))

        ' The second run writes over the prices set by the first run on the same component lines.
        rules.DisassemblyBoM_VentilationType = B1PriceLists.en_DisassemblyBoM_VentilationType.UDF_Coeff
        Assert.True(AvecOptions("UPDATENOM", Function() rules.DoNomenclaturesUpdatePrice()), B1AutoPriceLists_Tools.logger.Text)
        ' 100 sur les coefficients 1 et 3 : 25 / 2 puis le reste 75 / 3
        Assert.Equal("12.5 USD|25 USD", Lire("SELECT group_concat(Price || ' ' || Currency, '|') FROM ITT1"))
    End Sub

    <Fact>
    Public Sub WithoutLicenceEveryDatabaseIsSkippedAndTheErrorIsMailed()
        ' A1 is flagged for update, which shows below that nothing ran.
        Societe("APL_SANSLIC", "INSERT INTO OITM (ItemCode, U_IXVINOR_B1APL_TOUPD) VALUES ('A1', 'Y')")
        Dim rules As New B1PriceLists With {.DBName = "APL_SANSLIC", .UpdatePricesFromSQL = True, .SQL_LoadItemComplement = ""}
        rules.AddPriceList_FromSQL("Vente", "SELECT 1 AS prix, 'EUR' AS devise")
        rules.SaveToUDT()
        ' These keys are written to the registry section that Settings reads. ServeurSMTP is added
        ' once the sink's port is known.
        Dim cles As New Dictionary(Of String, String) From {{"Societes", "APL_SANSLIC"}, {"ErreurParMail", "Y"}, {"Expediteur", "service@test.local"}, {"Destinataire", "admin@test.local"}}
        Try
            Using sink As New SmtpSink()
                cles("ServeurSMTP") = "127.0.0.1:" & sink.Port
                For Each k In cles : ObsaTix.Objets.GlobalSaveSetting("B1AutoPriceLists", "ConfigGénérale", k.Key, k.Value) : Next
                B1AutoPriceLists_Tools.Settings(True)
                Assert.False(B1PriceLists.DoAllUpdates())
                Assert.Contains("La licence n'est pas valide : Licence absente", B1AutoPriceLists_Tools.logger.Text)
                ' The sink is disposed inside the Using block so that its recipients and data are
                ' read after it has stopped.
                sink.Dispose()
                Assert.Equal({"admin@test.local"}, sink.Recipients.ToArray())
                Assert.Contains("La licence n'est pas valide : Licence absente", sink.Data)
            End Using
            ' The item's flag is still Y, so no update ran without a licence.
            Assert.Equal("Y", Lire("SELECT U_IXVINOR_B1APL_TOUPD FROM OITM"))

            ' Un serveur de mail qui refuse : l'échec de l'envoi est au journal
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            ' Port 0 gives a free port, and the listener is stopped at once, so nothing is
            ' listening there when the mail is sent.
            l.Start() : Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
            ObsaTix.Objets.GlobalSaveSetting("B1AutoPriceLists", "ConfigGénérale", "ServeurSMTP", "127.0.0.1:" & port)
            B1AutoPriceLists_Tools.Settings(True)
            Assert.False(B1PriceLists.DoAllUpdates())
            Assert.Contains("Echec de l'envoi du mail d'erreur : ", B1AutoPriceLists_Tools.logger.Text)
        Finally
            ' Every key written above is dropped, ServeurSMTP included, and the settings are
            ' reloaded.
            For Each k In cles : ObsaTix.Objets.GlobalDropSetting("B1AutoPriceLists", "ConfigGénérale", k.Key) : Next
            B1AutoPriceLists_Tools.Settings(True)
        End Try
    End Sub
End Class
