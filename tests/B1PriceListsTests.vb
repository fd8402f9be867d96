Imports System.Windows.Forms
Imports B1_AutoPriceLists_Tools

''' <summary>
''' These tests run the price-list rules, the configuration form and the service against freshly
''' created company databases.
''' </summary>
Public Class B1PriceListsTests

    ''' <summary>Base de société neuve où la table et les champs de l'extension sont installés comme le fait le programme de configuration</summary>
    Friend Shared Function NewCompanyWithParamsTable(pNom As String) As SAPquadaTec.Company
        ' Assigning SBOcomp makes the following SBOTools calls target this new company.
        ' CheckInstall must succeed with the o1umd file found next to the test binaries.
        Dim oCompany As SAPquadaTec.Company = NewDiCompany(pNom)
        LorriNo.SBOTools.SBOcomp = oCompany
        Assert.True(LorriNo.SBOTools.CheckInstall(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "B1AutoPriceLists.o1umd"), False, False, False, False))
        Return oCompany
    End Function

    <Fact>
    Public Sub RulesRoundTripThroughXmlAndTheUserTable()
        Dim oCompany = NewCompanyWithParamsTable("B1APL_XML")
        Dim rules As New B1PriceLists With {.DBName = "B1APL_XML", .UpdatePricesFromZU = True}
        rules.AddPriceList_FromZU("Prix public", "U_PrixPublic", "EUR")
        rules.AddPriceList_FromZU("Prix d'été", "U_PrixEte", "USD")
        ' An empty price-list name is refused with an Exception, and the list count stays at 2.
        Assert.Throws(Of Exception)(Sub() rules.AddPriceList_FromZU("", "U_X", "EUR"))

        ' The generated XML must not contain a NUL character.
        Assert.DoesNotContain(CStr(ChrW(0)), rules.ToXML())
        ' The XML round trip keeps the order of the lists, so index 1 is the second list added.
        Dim copie As B1PriceLists = B1PriceLists.FromXML(rules.ToXML())
        Assert.Equal(2, copie.ZU_ListCount)
        Assert.Equal("Prix d'été", copie.ZU_ListName(1))

        ' The rules are saved under DBName and read back as instance 0 of the same company.
        rules.SaveToUDT()
        Dim relu As B1PriceLists = B1PriceLists.LoadFromUDT("B1APL_XML", 0, oCompany)
        Assert.True(relu.UpdatePricesFromZU)
        Assert.Equal(2, relu.ZU_ListCount)
        Assert.Equal("U_PrixEte", relu.ZU_Src(1))
        Assert.Equal("USD", relu.ZU_Devise(1))
    End Sub

    <Fact>
    Public Sub PriceListTakesTheItemUserField()
        Dim oCompany = NewCompanyWithParamsTable("B1APL_ZU")
        ' Seed data: list 1 holds 3 EUR for both items, and list 2 holds 10 and 7 EUR, while the
        ' user field holds 12.5 and 7.
        LorriNo.SBOTools.SQLExec("INSERT INTO OADM (CompnyName, MainCurncy) VALUES ('Test', 'EUR')")
        LorriNo.SBOTools.SQLExec("INSERT INTO OPLN (ListNum, ListName) VALUES (1, 'Base'), (2, 'Prix public')")
        LorriNo.SBOTools.SQLExec("ALTER TABLE OITM ADD COLUMN U_PrixPublic numeric(19,6)")
        LorriNo.SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName, U_PrixPublic) VALUES ('A1', 'Article 1', 12.5), ('A2', 'Article 2', 7)")
        LorriNo.SBOTools.SQLExec("INSERT INTO ITM1 (ItemCode, PriceList, Price, Currency) VALUES ('A1', 1, 3, 'EUR'), ('A1', 2, 10, 'EUR'), ('A2', 1, 3, 'EUR'), ('A2', 2, 7, 'EUR')")
        Dim rules As New B1PriceLists With {.DBName = "B1APL_ZU", .UpdatePricesFromZU = True}
        rules.AddPriceList_FromZU("Prix public", "U_PrixPublic", "USD")

        ' Les options qu'une licence chargée donnerait, posées par le test lui-même
        Dim options = GetType(LorriNo.LicenseLib).GetField("_Options", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        options.SetValue(Nothing, "UPDATELIST")
        Try
            ' The logger text becomes the failure message if the update reports False.
            Assert.True(rules.DoPriceUpdate(), B1AutoPriceLists_Tools.logger.Text)
        Finally
            options.SetValue(Nothing, "")
        End Try
        ' The rows are taken as list 2 first, then by item. A1 gets 12.5 USD and A2 keeps 7 but
        ' its currency changes to USD, while A1 in list 1 keeps 3 EUR.
        Assert.Equal("12.5 USD|7 USD|3 EUR", LorriNo.SBOTools.GetSelect("SELECT group_concat(Price || ' ' || Currency, '|') FROM (SELECT Price, Currency FROM ITM1 ORDER BY PriceList DESC, ItemCode LIMIT 3)"))
    End Sub

    <Fact>
    Public Sub Licence_WithoutOneTheUpdatesRefuseToRun()
        ' This test requires that no licence is loaded.
        Assert.NotEqual("OK", B1AutoPriceLists_Tools.CheckLicence())
        NewCompanyWithParamsTable("B1APL_LIC")
        Dim rules As New B1PriceLists With {.DBName = "B1APL_LIC", .UpdatePricesFromZU = True}
        rules.AddPriceList_FromZU("Prix public", "U_PrixPublic", "EUR")
        ' A refused update returns False and writes its reason to the logger.
        Assert.False(rules.DoPriceUpdate())
        Assert.Contains("Votre licence ne permet pas d'exécuter cette mise à jour", B1AutoPriceLists_Tools.logger.Text)
    End Sub

    <Fact>
    Public Sub ConfigurationProgramSavesTheRulesOfTheChosenCompany()
        Dim oCompany = NewDiCompany("B1APL_CONFIG")
        ' The registry names the only company offered, and Settings(True) reloads that
        ' configuration.
        ObsaTix.Objets.GlobalSaveSetting("B1AutoPriceLists", "ConfigGénérale", "Societes", "B1APL_CONFIG")
        Try
            B1AutoPriceLists_Tools.Settings(True)
            Using f As New B1_AutoPriceLists.FrmMaster
                ' c reads a non-public instance property of the form by name, which gives access
                ' to its controls.
                Dim c = Function(pNom As String) f.GetType().GetProperty(pNom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                f.Show()
                Dim cSociete As ComboBox = c("cSociete")
                Assert.Equal({"B1APL_CONFIG"}, cSociete.Items.Cast(Of String).ToArray())
                cSociete.SelectedIndex = 0
                ' Selecting the company loads its instances, and here only Standard exists.
                Assert.Equal({"Standard"}, CType(c("cInstance"), ComboBox).Items.Cast(Of String).ToArray())
                CType(c("chUpdateZU"), CheckBox).Checked = True
                CType(c("bSaveSoc"), Button).PerformClick()
                Assert.Contains("enregistrés", CType(c("tStatusText"), ToolStripStatusLabel).Text)
                f.Close()
            End Using
            ' The save is checked by reading instance 0 of the rules back from the company
            ' database.
            Assert.True(B1PriceLists.LoadFromUDT("B1APL_CONFIG", 0, oCompany).UpdatePricesFromZU)
        Finally
            ' The registry key is removed and the settings are reloaded even when an assertion
            ' fails.
            ObsaTix.Objets.GlobalDropSetting("B1AutoPriceLists", "ConfigGénérale", "Societes")
            B1AutoPriceLists_Tools.Settings(True)
        End Try
    End Sub

    <Fact>
    Public Sub Service_WithoutLicenceLogsAndEnds()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim log As String = Path.Combine(dir, "B1AutoPriceLists.log")
        ' A lock file with a unique name keeps separate runs from sharing one lock.
        Dim verrou As String = Path.Combine(Path.GetTempPath(), "b1apl-test-" & Guid.NewGuid().ToString("N") & ".lock")
        ' The old log is deleted so that the assertion below reads only this run's output.
        IO.File.Delete(log)
        Dim psi As New ProcessStartInfo("mono-service", "-d:" & dir & " -l:" & verrou & " -n:Service1 --debug B1AutoPriceListsSRV.exe") With {.UseShellExecute = False, .WorkingDirectory = dir}
        Using p As Process = Process.Start(psi)
            ' The service must end by itself within 60 seconds, and WaitForExit returns False on
            ' timeout.
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.Contains("Impossible de démarrer le service : ", IO.File.ReadAllText(log))
        IO.File.Delete(verrou)
    End Sub
End Class
