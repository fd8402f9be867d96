Imports LorriNo
Imports SAPquadaTec

''' <summary>Objets DI copiés et comparés, contrats et fiches équipement, devis, documents (extension connectée au stand-in DI).</summary>
Public Class LorriNoDocsTests

    ' Société de l'extension : tarifs, articles, clients avec adresse, fiches équipement.
    Private Function Societe(pNom As String) As Company
        ' Each test passes its own company name so its seed rows stay apart from other tests.
        ' Later assertions count on these rows: price lists 1 and 2, items A and B, customers C1
        ' and C2, one ship-to address LIVR in Paris for C1 only, and equipment cards 1 and 2
        ' holding serials S1 and S2 of item A for C1. All statements go through one SQLExec call,
        ' separated by semicolons.
        Dim oComp As Company = ConnectAddOn(pNom)
        SBOTools.SQLExec("INSERT INTO CINF VALUES ('0', 1000190); INSERT INTO OPLN VALUES (1, 'Base'), (2, 'Revendeur');" &
            "INSERT INTO OITM (ItemCode, ItemName) VALUES ('A', 'Article A'), ('B', 'Article B');" &
            "INSERT INTO OCRD (CardCode, CardName, CardType, FrozenFor) VALUES ('C1', 'Client 1', 'C', 'N'), ('C2', 'Client 2', 'C', 'N');" &
            "INSERT INTO CRD1 (CardCode, Address, AdresType, LineNum, Street, ZipCode, City) VALUES ('C1', 'LIVR', 'S', 0, '1 rue A', '75001', 'Paris');" &
            "INSERT INTO OINS (insID, customer, itemCode, internalSN) VALUES (1, 'C1', 'A', 'S1'), (2, 'C1', 'A', 'S2')")
        Return oComp
    End Function

    ' Champ utilisateur créé comme le ferait l'installation des métadonnées de l'extension.
    Private Sub ChampUtilisateur(pTable As String, pNom As String, pType As BoFieldTypes)
        ' The field is created through the metadata object rather than by SQL, so the business
        ' objects can reach it as U_ plus pNom, as U_Couleur and U_Etat are below. Size is fixed
        ' at 20 whatever pType is. The Add result is asserted so a failed creation stops the test
        ' here instead of showing up later as a missing field.
        Dim oMD As UserFieldsMD = SBOTools.SBOcomp.GetBusinessObject(BoObjectTypes.oUserFields)
        oMD.TableName = pTable : oMD.Name = pNom : oMD.Description = pNom : oMD.Type = pType : oMD.Size = 20
        Assert.Equal(0, oMD.Add())
    End Sub

    Private Function Contrat(pComp As Company) As ServiceContracts
        Dim oCt As ServiceContracts = pComp.GetBusinessObject(BoObjectTypes.oServiceContracts)
        ' Builds a serial-number contract for C1 with two lines, for serials S1 and S2 of item A,
        ' both of which Societe seeded in OINS.
        oCt.CustomerCode = "C1" : oCt.Description = "Maintenance" : oCt.ContractType = BoContractTypes.ct_SerialNumber
        oCt.StartDate = #1/1/2026# : oCt.EndDate = #12/31/2026# : oCt.TerminationDate = #12/31/2026#
        oCt.Lines.ItemCode = "A" : oCt.Lines.InternalSerialNum = "S1" : oCt.Lines.StartDate = #1/1/2026# : oCt.Lines.EndDate = #12/31/2026#
        ' Add is called only between the two lines. The first line is filled on the current line
        ' the collection starts with, and Add moves to a fresh one for S2. The contract is
        ' therefore stored with exactly two lines, which the copy and unlink tests count on.
        oCt.Lines.Add()
        oCt.Lines.ItemCode = "A" : oCt.Lines.InternalSerialNum = "S2" : oCt.Lines.StartDate = #1/1/2026# : oCt.Lines.EndDate = #12/31/2026#
        Assert.Equal(0, oCt.Add())
        ' GetNewObjectKey gives the new key as a string. Reloading through GetByKey hands the
        ' caller the stored contract, with the ContractID the tests then use in their SQL.
        Assert.True(oCt.GetByKey(CInt(pComp.GetNewObjectKey)))
        Return oCt
    End Function

    Private Function Devis(pComp As Company, pCardCode As String) As Documents
        Dim oDoc As Documents = pComp.GetBusinessObject(BoObjectTypes.oQuotations)
        ' Sales person 5 is set so the retarget test can check that it is cleared. The two lines
        ' give a quotation worth 2 × 10 + 1 × 4.
        oDoc.CardCode = pCardCode : oDoc.SalesPersonCode = 5 : oDoc.DocDate = #1/5/2026#
        oDoc.Lines.ItemCode = "A" : oDoc.Lines.Quantity = 2 : oDoc.Lines.UnitPrice = 10
        oDoc.Lines.Add()
        oDoc.Lines.ItemCode = "B" : oDoc.Lines.Quantity = 1 : oDoc.Lines.UnitPrice = 4
        Assert.Equal(0, oDoc.Add())
        ' Reloaded so DocEntry and DocNum hold the values assigned on Add, which the quotation
        ' tests pass on to the tools.
        Assert.True(oDoc.GetByKey(CInt(pComp.GetNewObjectKey)))
        Return oDoc
    End Function

    Private Shared Function Journal() As StreamWriter
        ' AutoFlush sends every write to the MemoryStream at once, so Texte can read the log
        ' without flushing first.
        Return New StreamWriter(New MemoryStream) With {.AutoFlush = True}
    End Function

    Private Shared Function Texte(pLog As StreamWriter) As String
        ' ToArray copies the whole buffer whatever the stream position. The UTF-8 text serves as
        ' the assertion message, so a failed comparison shows what was logged.
        Return Text.Encoding.UTF8.GetString(CType(pLog.BaseStream, MemoryStream).ToArray())
    End Function

    <Fact>
    Public Sub UpdateSboObjectFromAnotherCopiesAnItemAndCompareFindsNoDifference()
        Dim oComp As Company = Societe("DOC_COPIE")
        ' The field is created before the items are loaded, so U_Couleur exists on both A and B.
        ChampUtilisateur("OITM", "Couleur", BoFieldTypes.db_Alpha)
        Dim oA As Items = oComp.GetBusinessObject(BoObjectTypes.oItems)
        oA.GetByKey("A")
        ' Index 1 is the second price row of A. The same index is read back on B after the copy.
        oA.PriceList.SetCurrentLine(1) : oA.PriceList.Price = 12.5
        oA.UserFields.Fields.Item("U_Couleur").Value = "Rouge"
        Assert.Equal(0, oA.Update())
        Dim oB As Items = oComp.GetBusinessObject(BoObjectTypes.oItems)
        oB.GetByKey("B")
        ' Excluding ItemCode keeps B's own key, so B can still be updated and reloaded as B after
        ' the copy.
        Dim excl As New ArrayList From {"ItemCode"}
        ' Before the copy the names differ (Article A against Article B), so the comparison must
        ' return False.
        Assert.False(SBOTools.CompareSboObjectFromAnother(oA, oB, "Items", excl))

        ' The copy only fills the in-memory B. Update persists it and GetByKey reloads it, so the
        ' comparison runs against what was stored rather than what was assigned.
        SBOTools.UpdateSboObjectFromAnother(oA, oB, "Items", excl)
        Assert.Equal(0, oB.Update())
        oB.GetByKey("B")
        Dim oLog As StreamWriter = Journal()
        Assert.True(SBOTools.CompareSboObjectFromAnother(oA, oB, "Items", excl, oLog), Texte(oLog))
        ' Name, user field and price all reached B, although only ItemCode was excluded.
        Assert.Equal("Article A", oB.ItemName)
        Assert.Equal("Rouge", oB.UserFields.Fields.Item("U_Couleur").Value)
        oB.PriceList.SetCurrentLine(1)
        Assert.Equal(12.5, oB.PriceList.Price)
    End Sub

    <Fact>
    Public Sub CopyBusinessPartnerAndServiceContractThroughXML()
        Dim oComp As Company = Societe("DOC_XML")
        Dim oBP As BusinessPartners = oComp.GetBusinessObject(BoObjectTypes.oBusinessPartners)
        oBP.GetByKey("C1")
        ' CopyBusinessPartner returns a new object, or Nothing with LastErrorString set; the
        ' assertion shows that string as its message.
        Dim oCopie As BusinessPartners = SBOTools.CopyBusinessPartner(oBP)
        Assert.True(oCopie IsNot Nothing, SBOTools.LastErrorString)
        ' The copy still holds the code C1, which already exists in OCRD, so it is renamed before
        ' Add.
        oCopie.CardCode = "C9"
        Assert.Equal(0, oCopie.Add())
        Assert.Equal("Client 1", SBOTools.GetSelect("SELECT CardName FROM OCRD WHERE CardCode = 'C9'"))
        ' The ship-to address LIVR came along with the copy, city included.
        Assert.Equal("Paris", SBOTools.GetSelect("SELECT City FROM CRD1 WHERE CardCode = 'C9' AND Address = 'LIVR'"))

        Dim oCt As ServiceContracts = Contrat(oComp)
        Dim oCtCopie As ServiceContracts = SBOTools.CopyServiceContracts(oCt)
        Assert.True(oCtCopie IsNot Nothing, SBOTools.LastErrorString)
        Assert.Equal(0, oCtCopie.Add())
        ' GetNewObjectKey now gives the ID of the copied contract. Both serial lines S1 and S2
        ' must be found on it, hence the count of 2.
        Assert.Equal("2", SBOTools.GetSelect("SELECT COUNT(*) FROM CTR1 WHERE ContractID = " & oComp.GetNewObjectKey & " AND InternalSN IN ('S1', 'S2')"))

        Dim oInfos As ServiceContracts = oComp.GetBusinessObject(BoObjectTypes.oServiceContracts)
        ' CopyInfosOfCS fills an unsaved contract from oCt. The assertions show that description
        ' and end date are carried over while CustomerCode stays empty.
        SBOTools.CopyInfosOfCS(oCt, oInfos)
        Assert.Equal("Maintenance", oInfos.Description)
        Assert.Equal(#12/31/2026#, oInfos.EndDate)
        Assert.Equal("", oInfos.CustomerCode)

        Dim oFE As CustomerEquipmentCards = oComp.GetBusinessObject(BoObjectTypes.oCustomerEquipmentCards)
        ' Card 2 is the one holding serial S2 for customer C1.
        oFE.GetByKey(2)
        Dim oFECopie As CustomerEquipmentCards = SBOTools.CopyCustomerEquipmentCards(oFE)
        Assert.True(oFECopie IsNot Nothing, SBOTools.LastErrorString)
        ' The copy gets the new serial S3 before Add, since card 2 already uses S2. The customer
        ' C1 must come along.
        oFECopie.InternalSerialNum = "S3"
        Assert.Equal(0, oFECopie.Add())
        Assert.Equal("C1", SBOTools.GetSelect("SELECT customer FROM OINS WHERE internalSN = 'S3'"))
    End Sub

    <Fact>
    Public Sub UnLinkThenReLinkAnEquipmentCardRestoresItsContract()
        Dim oComp As Company = Societe("DOC_CONTRAT")
        Dim oCt As ServiceContracts = Contrat(oComp)
        Dim sId As String = oCt.ContractID.ToString
        ' Contrat leaves InsID unset, so line S1 is tied to equipment card 1 by hand.
        ' UnLinkCustomerEquipmentCard(1) reaches the contract through this link.
        SBOTools.SQLExec("UPDATE CTR1 SET InsID = 1 WHERE ContractID = " & sId & " AND InternalSN = 'S1'")
        ' The item group that unlinked lines receive in place of a serial; it is checked as
        ' ItemGroup = 100 below.
        SBOTools.oItemGroupsDeLink = 100

        Assert.True(SBOTools.UnLinkCustomerEquipmentCard(1), SBOTools.LastErrorString)
        ' Unlinking turns the contract type from S to I. Per the next two counts, it also
        ' collapses both serial lines into a single line with no serial and item group 100.
        Assert.Equal("I", SBOTools.GetSelect("SELECT ContractType FROM OCTR WHERE ContractID = " & sId))
        Assert.Equal("1", SBOTools.GetSelect("SELECT COUNT(*) FROM CTR1 WHERE ContractID = " & sId & " AND InternalSN IS NULL AND ItemGroup = 100"))
        Assert.Equal("1", SBOTools.GetSelect("SELECT COUNT(*) FROM CTR1 WHERE ContractID = " & sId))

        ' Relinking restores type S and both serial lines from the backup taken at unlink, and
        ' that backup is then emptied.
        Assert.True(SBOTools.ReLinkCustomerEquipmentCard(1), SBOTools.LastErrorString)
        Assert.Equal("S", SBOTools.GetSelect("SELECT ContractType FROM OCTR WHERE ContractID = " & sId))
        ' The inner query orders by Line, so the concatenation also checks that the lines come
        ' back in their original order.
        Assert.Equal("S1;S2", SBOTools.GetSelect("SELECT group_concat(InternalSN, ';') FROM (SELECT InternalSN FROM CTR1 WHERE ContractID = " & sId & " ORDER BY Line)"))
        Assert.Equal(0, SBOTools.colBackupLinkServiceContract.Count)

        ' A numbering row for object 190 is seeded with AutoKey 1 so the correction has something
        ' to raise.
        SBOTools.SQLExec("INSERT INTO ONNM VALUES ('190', 1, NULL)")
        Assert.True(SBOTools.CorrectServiceContractNextKey())
        ' With a single contract of ID sId, the expected next key is sId + 1; for ID 1 that is 2.
        Assert.Equal((CInt(sId) + 1).ToString, SBOTools.GetSelect("SELECT AutoKey FROM ONNM WHERE ObjectCode = '190'"))

        ' Un délinkage refusé par la mise à jour n'empêche pas le suivant
        SBOTools.SQLExec("CREATE TRIGGER refus BEFORE UPDATE ON OCTR BEGIN SELECT RAISE(ABORT, 'refus'); END")
        ' The trigger aborts every OCTR update, so unlinking the whole contract must fail and
        ' return False.
        Assert.False(SBOTools.UnLinkServiceContract(sId))
        SBOTools.SQLExec("DROP TRIGGER refus")
        ' Once the trigger is dropped, the same unlink succeeds and the relink restores the
        ' contract.
        Assert.True(SBOTools.UnLinkServiceContract(sId), SBOTools.LastErrorString)
        Assert.True(SBOTools.ReLinkServiceContract(sId), SBOTools.LastErrorString)
        ' The backup collection ends empty, so nothing from the refused attempt stays behind.
        Assert.Equal(0, SBOTools.colBackupLinkServiceContract.Count)
    End Sub

    <Fact>
    Public Sub QuotationSuperUpdateRetargetsAndDuplicateCopiesAQuotation()
        Dim oComp As Company = Societe("DOC_DEVIS")
        ' U_Etat must exist on the quotation header for the pUDFname update below.
        ChampUtilisateur("OQUT", "Etat", BoFieldTypes.db_Alpha)
        Dim oDevis As Documents = Devis(oComp, "C1")

        ' The tool returns the resulting document number as a string, or an empty string on
        ' failure with LastErrorString set. The quotation under that number must belong to C2,
        ' have no sales person left and still carry both lines.
        Dim sNum As String = SBOTools.QuotationSuperUpdate_ByDocNum(oDevis.DocNum, "C2", False, True)
        Assert.True(sNum <> "", SBOTools.LastErrorString)
        Assert.Equal("C2", SBOTools.GetSelect("SELECT CardCode FROM OQUT WHERE DocNum = " & sNum))
        Assert.Equal("1", SBOTools.GetSelect("SELECT COUNT(*) FROM OQUT WHERE SlpCode IS NULL AND DocNum = " & sNum))
        Assert.Equal("2", SBOTools.GetSelect("SELECT COUNT(*) FROM QUT1 q JOIN OQUT o ON o.DocEntry = q.DocEntry WHERE o.DocNum = " & sNum))

        ' The second update goes by the DocEntry of the original quotation and returns that same
        ' entry.
        Dim sEntry As String = oDevis.DocEntry.ToString
        ' The named arguments also write U_Etat and, through pInitDate, replace the DocDate set by
        ' Devis with today's date.
        Assert.Equal(sEntry, SBOTools.QuotationSuperUpdate_ByDocEntry(sEntry, "C1", True, True, pUDFname:="U_Etat", pUDFvalue:="Relancé", pInitDate:=True))
        ' GetSelect returns text; CDate parses it and only the date part is compared with Today.
        Assert.Equal(Today, CDate(SBOTools.GetSelect("SELECT DocDate FROM OQUT WHERE DocEntry = " & sEntry)).Date)
        Assert.Equal("Relancé", SBOTools.GetSelect("SELECT U_Etat FROM OQUT WHERE DocEntry = " & sEntry))

        ' The duplicate gets its own DocNum, different from the original, and keeps the customer
        ' C1 set by the previous update.
        Dim sDup As String = SBOTools.DuplicateClosedQuotations_ByDocNum(oDevis.DocNum)
        Assert.True(sDup <> "", SBOTools.LastErrorString)
        Assert.Equal("C1", SBOTools.GetSelect("SELECT CardCode FROM OQUT WHERE DocNum = " & sDup))
        Assert.NotEqual(oDevis.DocNum.ToString, sDup)

        ' LastErrorNum is reset first so the -1 below can only come from this call. The missing
        ' entry 999 also makes the call return an empty string.
        SBOTools.LastErrorNum = 0
        Assert.Equal("", SBOTools.QuotationSuperUpdate_ByDocEntry("999", "C1", True, True))
        Assert.Equal(-1, SBOTools.LastErrorNum)
        SBOTools.LastErrorNum = 0
        Assert.Equal("", SBOTools.DuplicateClosedQuotations_ByDocEntry("999"))
        Assert.Equal(-1, SBOTools.LastErrorNum)
    End Sub

    <Fact>
    Public Sub DocumentsAddAndXMLHelperBuildAddAndUpdateADocument()
        Dim oComp As Company = Societe("DOC_DOCS")
        Dim oCmd As Documents = oComp.GetBusinessObject(BoObjectTypes.oOrders)
        oCmd.CardCode = "C1"
        oCmd.Lines.ItemCode = "A" : oCmd.Lines.Quantity = 2 : oCmd.Lines.UnitPrice = 10
        ' Documents.Add returns the DI result code, 0 on success. Afterwards the company has no
        ' open transaction.
        Assert.Equal(0, SBOTools.DI.Documents.Add(oCmd))
        Assert.False(oComp.InTransaction)
        ' LineTotal 20 is quantity 2 × unit price 10.
        Assert.Equal("20", SBOTools.GetSelect("SELECT LineTotal FROM RDR1 WHERE DocEntry = " & oComp.GetNewObjectKey))
        ' RDR is the stem shared by ORDR and RDR1, and the mapping works in both directions.
        Assert.Equal("RDR", SBOTools.DI.Documents.ObjectTypeToTableName(BoObjectTypes.oOrders))
        Assert.Equal(BoObjectTypes.oOrders, SBOTools.DI.Documents.TableNameToObjType("RDR"))

        ChampUtilisateur("QUT1", "IXVINOR_BDT_TYPE", BoFieldTypes.db_Alpha)
        ' clsDocument builds a quotation through its XML form. Header values go through SetProp
        ' and line values through Lines.SetProp, all given as strings such as Quantity 3.
        Dim oXml As New XMLHelper.clsDocument(BoObjectTypes.oQuotations)
        oXml.SetProp("CardCode", "C2")
        oXml.Lines.SetProp("ItemCode", "A") : oXml.Lines.SetProp("Quantity", "3")
        Assert.Equal(0, oXml.Add())
        ' The new DocEntry is kept before anything else can change GetNewObjectKey.
        Dim iEntry As Integer = CInt(oComp.GetNewObjectKey)
        Dim oMaj As New XMLHelper.clsDocument(BoObjectTypes.oQuotations)
        Assert.True(oMaj.GetByKey(iEntry))
        oMaj.Lines.SetCurrentLine(0) : oMaj.Lines.SetProp("Quantity", "5")
        Assert.Equal(0, oMaj.Update())
        Assert.Equal("5", SBOTools.GetSelect("SELECT Quantity FROM QUT1 WHERE DocEntry = " & iEntry))
    End Sub

    <Fact>
    Public Sub XMLHelperKeepsHeaderTextAndRowWritesAfterMoveAndDelete()
        ' Only the connection and seed matter here; the returned company is not used.
        Societe("DOC_XMLLIGNES")
        Dim oXml As New XMLHelper.clsDocument(BoObjectTypes.oQuotations)
        ' Sub-collections such as GlobalBatchNumbers already exist on a fresh helper, before any
        ' line is added.
        Assert.NotNull(oXml.Lines.GlobalBatchNumbers)
        oXml.SetProp("Comments", "R&amp;D")
        ' GetProp returns exactly the text given to SetProp, entity-like text included.
        Assert.Equal("R&amp;D", oXml.GetProp("Comments"))
        ' A property never set reads as an empty string.
        Assert.Equal("", oXml.GetProp("HandWritten"))
        For Each sArticle As String In {"A", "B", "C"}
            ' Add comes before each SetProp, and three Adds give three lines. So a new helper
            ' starts with no line, and each article lands in the line just added.
            oXml.Lines.Add() : oXml.Lines.SetProp("ItemCode", sArticle)
        Next
        ' Articles moves the current line through every index, so once it has run the current line
        ' is the last one. The final Quantity check relies on this.
        Dim Articles = Function() String.Join(",", Enumerable.Range(0, oXml.Lines.Count()).Select(Function(i)
                                                                                                     oXml.Lines.SetCurrentLine(i)
                                                                                                     Return oXml.Lines.GetProp("ItemCode")
                                                                                                 End Function))
        ' La première ligne passe au rang 2, la dernière
        oXml.Lines.SetCurrentLine(0) : oXml.Lines.MoveCurrentLineToIndex(2)
        ' Moving A from index 0 to index 2 turns A,B,C into B,C,A.
        Assert.Equal("B,C,A", Articles())
        ' Après suppression de C, l'écriture suivante va à la ligne qui la remplace (A)
        oXml.Lines.SetCurrentLine(1) : oXml.Lines.Delete()
        oXml.Lines.SetProp("Quantity", "4")
        Assert.Equal("B,A", Articles())
        ' Articles left the current line on A, the last line, so this reads the quantity written
        ' just after the delete.
        Assert.Equal("4", oXml.Lines.GetProp("Quantity"))
    End Sub
    ' Règles et chemins d'erreur

    <Fact>
    Public Sub CopyAndCompareMapPriceListsThroughTheConcordanceTables()
        Dim oComp As Company = Societe("DOC_CONCORDANCE")
        Dim oA As Items = oComp.GetBusinessObject(BoObjectTypes.oItems)
        oA.GetByKey("A")
        ' Row 0 gets 10 and row 1 gets 20, so a price landing in the wrong list shows up as the
        ' other value.
        oA.PriceList.SetCurrentLine(0) : oA.PriceList.Price = 10
        oA.PriceList.SetCurrentLine(1) : oA.PriceList.Price = 20
        Assert.Equal(0, oA.Update())
        Dim oB As Items = oComp.GetBusinessObject(BoObjectTypes.oItems)
        oB.GetByKey("B")
        ' Le tarif 1 de la source s'appelle "Base" et c'est le tarif 2 de la destination
        Dim oSrc As New Hashtable From {{"PriceList", New Hashtable From {{"1", "Base"}, {"2", "Rev"}}}}
        ' The three tables chain three steps: a source list number to a name, a name to a
        ' destination list number, and a destination list number back to a name for the
        ' comparison.
        Dim oDst As New Hashtable From {{"PriceList", New Hashtable From {{"Base", 2}, {"Rev", 1}}}}
        Dim oRev As New Hashtable From {{"PriceList", New Hashtable From {{"2", "Base"}, {"1", "Rev"}}}}
        Dim excl As New ArrayList From {"ItemCode"}

        ' Nothing and False fill the two parameters between the exclusions and the tables. The
        ' tables send row 0 of A (price 10, list 1) through Base to list 2 of B, which is row 1.
        SBOTools.UpdateSboObjectFromAnother(oA, oB, "Items", excl, Nothing, False, oSrc, oDst)
        Assert.Equal(0, oB.Update())
        oB.GetByKey("B")
        oB.PriceList.SetCurrentLine(1)
        ' Row 1 of B is list 2, so it holds the 10 from list 1 of A; row 0 likewise receives the
        ' 20 through Rev.
        Assert.Equal(10.0, oB.PriceList.Price)
        Dim oLog As StreamWriter = Journal()
        ' With the reverse table both sides are compared by list name, so the swapped prices
        ' match.
        Assert.True(SBOTools.CompareSboObjectFromAnother(oA, oB, "Items", excl, oLog, oSrc, oDst, oRev), Texte(oLog))
        ' Without the tables, rows are compared by position, and 10 against 20 differs.
        Assert.False(SBOTools.CompareSboObjectFromAnother(oA, oB, "Items", excl))

        ' "Article A" n'est pas dans la table source : différence signalée, erreur de copie
        Dim oA2 As Items = oComp.GetBusinessObject(BoObjectTypes.oItems)
        oA2.GetByKey("A")
        ' An empty ItemName table means no item name can be found, whatever its value.
        Dim oNom As New Hashtable From {{"ItemName", New Hashtable}}
        ' A fresh log for each call, so Contains only sees the output of this comparison.
        oLog = Journal()
        Assert.False(SBOTools.CompareSboObjectFromAnother(oA, oA2, "Items", excl, oLog, oNom, oNom, oNom))
        Assert.Contains("ItemName;;Index introuvable", Texte(oLog))
        ' Reset so the -1 can only come from this copy, which fails on the same missing name.
        SBOTools.LastErrorNum = 0
        SBOTools.UpdateSboObjectFromAnother(oA, oA2, "Items", excl, Nothing, False, oNom, oNom)
        Assert.Equal(-1, SBOTools.LastErrorNum)
        ' En ligne : "EUR" se traduit en 1 alors que la destination est vide, "USD" n'est pas dans la table source
        Dim oDevSrc As New Hashtable From {{"Currency", New Hashtable From {{"EUR", "Euro"}}}}
        Dim oDevDst As New Hashtable From {{"Currency", New Hashtable From {{"Euro", 1}}}}
        Dim oDevRev As New Hashtable From {{"Currency", New Hashtable From {{"1", "Euro"}}}}
        For Each sDevise As String In {"EUR", "USD"}
            ' Row 0 of A gets the currency under test; the log labels this row Ligne 1, counting
            ' rows from 1.
            oA.PriceList.SetCurrentLine(0) : oA.PriceList.Currency = sDevise
            oLog = Journal()
            ' The currency is passed as the message so a failure shows which of the two cases
            ' broke.
            Assert.False(SBOTools.CompareSboObjectFromAnother(oA, oA2, "Items", excl, oLog, oDevSrc, oDevDst, oDevRev), sDevise)
            Assert.Contains("Currency (Ligne 1)", Texte(oLog))
        Next
        SBOTools.LastErrorNum = 0
        ' After the loop, row 0 of A still holds USD, which is absent from the source table, so
        ' the copy sets LastErrorNum to -1.
        SBOTools.UpdateSboObjectFromAnother(oA, oA2, "Items", excl, Nothing, False, oDevSrc, oDevDst)
        Assert.Equal(-1, SBOTools.LastErrorNum)
    End Sub

    <Fact>
    Public Sub XMLRemoveReadOnlyCleansEveryRowOfEachSection()
        Dim oComp As Company = Societe("DOC_LECTURE")
        Dim oXml As New Xml.XmlDocument
        ' The XML from GetAsXML has a Documents section for the header and a Document_Lines
        ' section with one row per quotation line.
        oXml.LoadXml(Devis(oComp, "C1").GetAsXML())
        ' Given the object name Documents, the header loses DocEntry and every line row loses
        ' LineNum.
        SBOTools.XMLRemoveReadOnly(oXml, "Documents")
        Assert.Equal(0, SBOTools.LastErrorNum)
        Assert.Null(oXml.SelectSingleNode("/BOM/BO/Documents/row/DocEntry"))
        Assert.Equal(0, oXml.SelectNodes("/BOM/BO/Document_Lines/row/LineNum").Count)
        ' Two ItemCode nodes remain, one per line, so the writable fields of both rows were kept.
        Assert.Equal(2, oXml.SelectNodes("/BOM/BO/Document_Lines/row/ItemCode").Count)

        ' An unknown object name is reported through LastErrorNum -1.
        SBOTools.XMLRemoveReadOnly(oXml, "Inconnu")
        Assert.Equal(-1, SBOTools.LastErrorNum)
    End Sub

    <Fact>
    Public Sub UpdateBusinessPartnerSequentialCopiesAddressesAndContacts()
        Dim oComp As Company = Societe("DOC_BP")
        Dim oBP1 As BusinessPartners = oComp.GetBusinessObject(BoObjectTypes.oBusinessPartners)
        oBP1.GetByKey("C1")
        ' The contact is added in memory and named as contact person. The Update below saves it
        ' together with the discount groups.
        oBP1.ContactEmployees.Name = "Jean" : oBP1.ContactPerson = "Jean"
        ' Un groupe de remise sur un groupe d'articles disparu (7) et un existant (3)
        SBOTools.SQLExec("INSERT INTO OITB VALUES (3)")
        ' Only item group 3 is inserted into OITB, so the entry for group 7 points at a group that
        ' does not exist.
        oBP1.DiscountGroups.Add() : oBP1.DiscountGroups.BaseObjectType = DiscountGroupBaseObjectEnum.dgboItemGroups : oBP1.DiscountGroups.ObjectEntry = "7"
        oBP1.DiscountGroups.Add() : oBP1.DiscountGroups.BaseObjectType = DiscountGroupBaseObjectEnum.dgboItemGroups : oBP1.DiscountGroups.ObjectEntry = "3"
        Assert.Equal(0, oBP1.Update())
        ' Reloaded so oBP1 holds the stored contact and both discount groups before it is copied.
        oBP1.GetByKey("C1")
        Dim oBP2 As BusinessPartners = oComp.GetBusinessObject(BoObjectTypes.oBusinessPartners)
        oBP2.GetByKey("C2")
        SBOTools.LastErrorNum = 0
        ' Copies C1 into C2 and writes C2, with CardCode excluded. The results are then read back
        ' from the tables.
        SBOTools.UpdateBusinessPartner_Sequential(oBP1, oBP2, New ArrayList From {"CardCode"})
        Assert.True(SBOTools.LastErrorNum = 0, SBOTools.LastErrorString)
        Assert.Equal("Client 1", SBOTools.GetSelect("SELECT CardName FROM OCRD WHERE CardCode = 'C2'"))
        Assert.Equal("Paris", SBOTools.GetSelect("SELECT City FROM CRD1 WHERE CardCode = 'C2'"))
        Assert.Equal("Jean", SBOTools.GetSelect("SELECT Name FROM OCPR WHERE CardCode = 'C2'"))
        Assert.Equal("Jean", SBOTools.GetSelect("SELECT CntctPrsn FROM OCRD WHERE CardCode = 'C2'"))
        ' Only group 3 reaches C2. The entry for the missing group 7 is left out without raising
        ' an error.
        Assert.Equal("3", SBOTools.GetSelect("SELECT group_concat(ObjKey) FROM OSPG WHERE CardCode = 'C2'"))
        oBP2.GetByKey("C2")
        Dim oLog As StreamWriter = Journal()
        ' DiscountGroups is excluded from the final comparison because C1 still carries the group
        ' 7 entry that C2 lacks.
        Assert.True(SBOTools.CompareSboObjectFromAnother(oBP1, oBP2, "BusinessPartners", New ArrayList From {"CardCode", "DiscountGroups"}, oLog), Texte(oLog))
    End Sub

    <Fact>
    Public Sub SetValueThroughReflectorTakesEnumNamesValidValuesAndUserFields()
        Dim oComp As Company = Societe("DOC_REFLET")
        ' A float field, so U_Note can take the numeric value 2.5 below.
        ChampUtilisateur("OCRD", "Note", BoFieldTypes.db_Float)
        Dim oBP As BusinessPartners = oComp.GetBusinessObject(BoObjectTypes.oBusinessPartners)
        oBP.GetByKey("C1")
        ' An enum member can be given by its name, here tYES for PaymentBlock.
        Assert.True(CBool(SBOTools.DI.SetValueThroughReflector(oBP, "PaymentBlock", "tYES", "BusinessPartners")))
        Assert.Equal(BoYesNoEnum.tYES, oBP.PaymentBlock)
        ' The short value N is accepted as well and gives tNO.
        Assert.True(CBool(SBOTools.DI.SetValueThroughReflector(oBP, "PaymentBlock", "N", "BusinessPartners")))
        Assert.Equal(BoYesNoEnum.tNO, oBP.PaymentBlock)
        ' CardName already holds Client 1, and in that case the call returns False.
        Assert.False(CBool(SBOTools.DI.SetValueThroughReflector(oBP, "CardName", "Client 1", "BusinessPartners")))
        ' A user field is reached by its U_ name through the same call, here with a Double value.
        Assert.True(CBool(SBOTools.DI.SetValueThroughReflector(oBP, "U_Note", 2.5, "BusinessPartners")))
        ' An unknown property name throws an exception with introuvable in its message, instead of
        ' returning False.
        Assert.Contains("introuvable", Assert.ThrowsAny(Of Exception)(Function() SBOTools.DI.SetValueThroughReflector(oBP, "Inconnue", "x", "BusinessPartners")).Message)

        Dim oBP2 As BusinessPartners = oComp.GetBusinessObject(BoObjectTypes.oBusinessPartners)
        oBP2.GetByKey("C2")
        ' UserFieldsCopy moves the user field values from C1's object to C2's, so U_Note arrives
        ' as 2.5.
        SBOTools.DI.UserFieldsCopy(oBP, oBP2, False)
        Assert.Equal(2.5, oBP2.UserFields.Fields.Item("U_Note").Value)
    End Sub

    <Fact>
    Public Sub GetEnumValueForStatutMeasuresTheStatusesAndLeavesNoTransactionOpen()
        Dim oComp As Company = Societe("DOC_STATUTS")
        ' La table que DI_ServiceContracts.o1umd installe (DI.ServiceContracts.CheckInstall)
        Dim oTable As UserTablesMD = oComp.GetBusinessObject(BoObjectTypes.oUserTables)
        ' A user table without an object. Its fields are then declared on @OPT1_CTR_STATUS, the
        ' name the table takes in field metadata.
        oTable.TableName = "OPT1_CTR_STATUS" : oTable.TableDescription = "Statuts contrats" : oTable.TableType = BoUTBTableType.bott_NoObject
        Assert.Equal(0, oTable.Add())
        ChampUtilisateur("@OPT1_CTR_STATUS", "B1Version", BoFieldTypes.db_Alpha)
        ' One numeric field per measured status, next to the B1Version text field.
        For Each sChamp As String In {"DraftValue", "FrozenValue", "ApprovedValue", "TerminatedValue"}
            ChampUtilisateur("@OPT1_CTR_STATUS", sChamp, BoFieldTypes.db_Numeric)
        Next

        ' A transaction opened through SBOTools must make the measurement throw with Transaction
        ' interrompue. It must also leave neither SBOTools nor the company in a transaction.
        SBOTools.StartTransaction("statuts")
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() SBOTools.DI.ServiceContracts.GetEnumValueForStatut(BoSvcContractStatus.scs_Frozen))
        Assert.Contains("Transaction interrompue", ex.Message)
        Assert.False(SBOTools.InTransaction)
        Assert.False(oComp.InTransaction)

        ' Outside a transaction, the measured values equal the integer values of the enum members.
        Assert.Equal(CInt(BoSvcContractStatus.scs_Frozen), SBOTools.DI.ServiceContracts.GetEnumValueForStatut(BoSvcContractStatus.scs_Frozen))
        Assert.Equal(CInt(BoSvcContractStatus.scs_Terminated), SBOTools.DI.ServiceContracts.GetEnumValueForStatut(BoSvcContractStatus.scs_Terminated))
        ' B1Version holds the value that Societe seeded into CINF.
        Assert.Equal("1000190", SBOTools.GetSelect("SELECT U_B1Version FROM ""@OPT1_CTR_STATUS"""))
        ' No contract is left in OCTR after measuring.
        Assert.Equal("0", SBOTools.GetSelect("SELECT COUNT(*) FROM OCTR"))
    End Sub

    <Fact>
    Public Sub DocumentsUpdateFailureEndsOnlyTheTransactionItOpened()
        Dim oComp As Company = Societe("DOC_TRANS")
        Dim oDoc As Documents = oComp.GetBusinessObject(BoObjectTypes.oOrders)
        ' An order never loaded from the database, so Update must fail with a non-zero code.
        oDoc.CardCode = "C1" : oDoc.Lines.ItemCode = "A" : oDoc.Lines.Quantity = 1
        Assert.NotEqual(0, SBOTools.DI.Documents.Update(oDoc))
        ' A failed Update that opened its own transaction leaves none open.
        Assert.False(oComp.InTransaction)
        ' Add on Nothing throws NullReferenceException rather than returning an error code.
        Assert.Throws(Of NullReferenceException)(Function() SBOTools.DI.Documents.Add(Nothing))
        ' With a transaction opened by the caller, the same failures must leave it open. The test
        ' ends it itself with a rollback.
        oComp.StartTransaction()
        Assert.NotEqual(0, SBOTools.DI.Documents.Update(oDoc))
        Assert.Throws(Of NullReferenceException)(Function() SBOTools.DI.Documents.Add(Nothing))
        Assert.True(oComp.InTransaction)
        oComp.EndTransaction(BoWfTransOpt.wf_RollBack)
    End Sub

    <Fact>
    Public Sub CorrigeDocFromSourceAndLineHelpersReworkALoadedDocument()
        Dim oComp As Company = Societe("DOC_CORRIGE")
        Dim oSrc As Documents = Devis(oComp, "C1")
        Dim oDst As Documents = oComp.GetBusinessObject(BoObjectTypes.oQuotations)
        ' oDst loads the same quotation as oSrc, so both start with identical lines.
        oDst.GetByKey(oSrc.DocEntry)
        oSrc.Address2 = "1 rue A"
        ' Address2 was changed only on oSrc, in memory. UpdateAdressesfromBaseDocument writes it
        ' into the stored quotation through oDst and returns 0.
        Assert.Equal(0, SBOTools.DI.Documents.UpdateAdressesfromBaseDocument(oSrc, oDst, False, True))
        Assert.Equal("1 rue A", SBOTools.GetSelect("SELECT Address2 FROM OQUT WHERE DocEntry = " & oSrc.DocEntry))

        oDst.Lines.SetCurrentLine(0) : oDst.Lines.Quantity = 7
        ' oDst now has line A at quantity 7 plus an extra line B at 9, three lines against the
        ' source's two.
        oDst.Lines.Add() : oDst.Lines.ItemCode = "B" : oDst.Lines.Quantity = 9
        ' True means a correction was made: the extra line is gone and line A is back at quantity
        ' 2, taken from the source.
        Assert.True(SBOTools.DI.Documents.CorrigeDocFromSource(oSrc, oDst))
        Assert.Equal(2, oDst.Lines.Count)
        oDst.Lines.SetCurrentLine(0)
        Assert.Equal(2.0, oDst.Lines.Quantity)
        ' A second pass finds nothing left to correct and returns False.
        Assert.False(SBOTools.DI.Documents.CorrigeDocFromSource(oSrc, oDst))
        ' La destination a une ligne de moins que la source, puis un autre article à la place de B :
        ' la ligne B de la source est rajoutée, la ligne A reste
        oDst.Lines.SetCurrentLine(1) : oDst.Lines.Delete()
        ' The deleted B line is added back from the source.
        Assert.True(SBOTools.DI.Documents.CorrigeDocFromSource(oSrc, oDst))
        oDst.Lines.SetCurrentLine(1) : oDst.Lines.ItemCode = "X"
        Assert.True(SBOTools.DI.Documents.CorrigeDocFromSource(oSrc, oDst))
        Assert.Equal(2, oDst.Lines.Count)
        oDst.Lines.SetCurrentLine(0)
        Assert.Equal("A", oDst.Lines.ItemCode)
        oDst.Lines.SetCurrentLine(1)
        Assert.Equal("B", oDst.Lines.ItemCode)

        ' Lignes spéciales : la source en a deux, la destination une seule (après la ligne 1)
        oSrc.SpecialLines.Add() : oSrc.SpecialLines.AfterLineNumber = 0 : oSrc.SpecialLines.LineText = "Note A"
        oSrc.SpecialLines.Add() : oSrc.SpecialLines.AfterLineNumber = 1 : oSrc.SpecialLines.LineText = "Note B"
        Assert.Equal(0, oSrc.Update())
        SBOTools.SQLExec("DELETE FROM QUT10 WHERE LineText = 'Note B'; UPDATE QUT10 SET AftLineNum = 1")
        oDst.GetByKey(oSrc.DocEntry)
        Assert.True(SBOTools.DI.Documents.CorrigeDocFromSource(oSrc, oDst))
        Assert.Equal(1, oDst.SpecialLines.Count)
        Assert.Equal(0, oDst.SpecialLines.AfterLineNumber)

        SBOTools.DI.Documents.RemoveFisrtLines(oDst, 1)
        oDst.Lines.SetCurrentLine(0)
        Assert.Equal("B", oDst.Lines.ItemCode)
        ' ClearLines leaves a current line with no item code.
        SBOTools.DI.Documents.ClearLines(oDst)
        Assert.Equal("", oDst.Lines.ItemCode)
    End Sub
End Class
