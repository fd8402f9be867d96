Imports System.Windows.Forms
Imports B1_AutoPriceLists_Tools

''' <summary>Le programme de configuration tel qu'il s'ouvre : paramètres généraux et listes d'une société.</summary>
Public Class ConfigurationProgramTests

    ''' <summary>
    ''' Reads a non-public instance property of the form by reflection, so the test can reach its
    ''' designer controls. GetProperty returns Nothing for an unknown name, and the GetValue call
    ''' then throws.
    ''' </summary>
    Private Shared Function Membre(f As Form, pNom As String) As Object
        Return f.GetType().GetProperty(pNom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    ' Ouvre Fichier → Paramètres généraux ; pAction joue l'utilisateur dans la fenêtre modale.
    Private Shared Sub ParametresGeneraux(f As Form, pAction As Action(Of Form))
        ' The menu click is expected to block while the dialog is modal. The simulated user
        ' therefore has to act from a timer whose ticks keep firing during that dialog's message
        ' loop.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d As Form = Application.OpenForms.OfType(Of B1_AutoPriceLists.FrmParametresGeneraux).FirstOrDefault()
                               ' Ticks that come before the dialog opens do nothing, and the timer
                               ' keeps polling every 100 ms.
                               If d Is Nothing Then Return
                               ' The timer is stopped before the action so that a later tick
                               ' cannot replay it while the dialog is still open.
                               t.Stop()
                               pAction(d)
                           End Sub
        t.Start()
        CType(Membre(f, "ParamètresGénérauxToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' This line is reached only after the dialog has closed.
        t.Dispose()
    End Sub

    <Fact>
    Public Sub GeneralSettingsWindow_OKSavesAndTheCompanyListFollows_CancelKeeps()
        ' A single known company is seeded so that the combo box starts with exactly one entry.
        ObsaTix.Objets.GlobalSaveSetting("B1AutoPriceLists", "ConfigGénérale", "Societes", "CFG_X")
        Try
            Settings(True)
            Using f As New B1_AutoPriceLists.FrmMaster
                f.Show()
                Dim cSociete As ComboBox = Membre(f, "cSociete")
                Assert.Equal({"CFG_X"}, cSociete.Items.Cast(Of String).ToArray())
                ParametresGeneraux(f, Sub(d)
                                          d.Controls.Find("Societes", True)(0).Text = "CFG_A; CFG_B"
                                          d.Controls.Find("MotDePasseSQL", True)(0).Text = "secret"
                                          d.AcceptButton.PerformClick()
                                      End Sub)
                ' The text "CFG_A; CFG_B" comes back as two trimmed entries, and the stored value
                ' is "CFG_A;CFG_B" without the space.
                Assert.Equal({"CFG_A", "CFG_B"}, cSociete.Items.Cast(Of String).ToArray())
                Assert.Equal("secret", Settings(True).DBPassword)
                ' The password read back through Settings matches what was typed, while the raw
                ' stored value differs from it.
                Assert.NotEqual("secret", ObsaTix.Objets.GlobalGetSetting("B1AutoPriceLists", "ConfigGénérale", "MotDePasseSQL"))

                ' Cancel must leave both the combo box and the stored list exactly as OK left
                ' them.
                ParametresGeneraux(f, Sub(d)
                                          d.Controls.Find("Societes", True)(0).Text = "CFG_Z"
                                          d.CancelButton.PerformClick()
                                      End Sub)
                Assert.Equal({"CFG_A", "CFG_B"}, cSociete.Items.Cast(Of String).ToArray())
                Assert.Equal("CFG_A;CFG_B", ObsaTix.Objets.GlobalGetSetting("B1AutoPriceLists", "ConfigGénérale", "Societes"))
                f.Close()
            End Using
        Finally
            ' The whole general-settings section is dropped, not only Societes, because this test
            ' also wrote the password.
            ObsaTix.Objets.GlobalDropSetting("B1AutoPriceLists", "ConfigGénérale", "", True)
            Settings(True)
        End Try
    End Sub

    ' Ouvre le programme avec la seule société pNom, la choisit, puis pAction ; les paramètres généraux sont remis après.
    Private Shared Sub AvecSociete(pNom As String, pAction As Action(Of Form))
        ObsaTix.Objets.GlobalSaveSetting("B1AutoPriceLists", "ConfigGénérale", "Societes", pNom)
        Try
            Settings(True)
            Using f As New B1_AutoPriceLists.FrmMaster
                f.Show()
                ' Index 0 is the only company. The callers rely on this selection to load that
                ' company's data before pAction runs.
                CType(Membre(f, "cSociete"), ComboBox).SelectedIndex = 0
                pAction(f)
                f.Close()
            End Using
        Finally
            ' Only the Societes key is removed here, unlike the cleanup of the general-settings
            ' test.
            ObsaTix.Objets.GlobalDropSetting("B1AutoPriceLists", "ConfigGénérale", "Societes")
            Settings(True)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingACompanyListsItsCurrencies()
        Dim oCompany = NewDiCompany("CFG_DEV")
        Dim oRs As SAPquadaTec.Recordset = oCompany.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        ' Two currencies are inserted directly, and the currency column is expected to list their
        ' codes in that order.
        oRs.DoQuery("INSERT INTO OCRN (CurrCode, CurrName) VALUES ('EUR', 'Euro'), ('USD', 'Dollar')")
        AvecSociete("CFG_DEV", Sub(f) Assert.Equal({"EUR", "USD"}, CType(Membre(f, "cZuCurrency"), DataGridViewComboBoxColumn).Items.Cast(Of String).ToArray()))
    End Sub

    <Fact>
    Public Sub DefineStandard_SaysSoOnlyWhenTheStandardRowWasSwapped()
        ' Only the company's creation is needed here, so the connection is closed right away.
        NewDiCompany("CFG_STD").Disconnect()
        AvecSociete("CFG_STD", Sub(f)
                                   ' ChargeInstances is private, so it is invoked by reflection
                                   ' with argument 1. It reloads the instances after each direct
                                   ' insert.
                                   Dim ChargeInstances = Sub() f.GetType().GetMethod("ChargeInstances", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {1})
                                   Dim tStatut As ToolStripStatusLabel = Membre(f, "tStatusText")
                                   ' At first only the row with Code '1' exists, and there is no
                                   ' row for instance 0.
                                   LorriNo.SBOTools.SQLExec("INSERT INTO ""@SYMETIX_B1APL_PARAMS"" (Code, Name, U_Instance) VALUES ('1', '1', 1)")
                                   ChargeInstances()
                                   ' Pas de ligne Standard : rien n'est échangé, et rien ne le prétend.
                                   CType(Membre(f, "bDefineStandard"), Button).PerformClick()
                                   ' With no instance 0 row there is nothing to swap, so the
                                   ' success message must not appear.
                                   Assert.NotEqual("L'instance est devenue l'instance Standard", tStatut.Text)
                                   LorriNo.SBOTools.SQLExec("INSERT INTO ""@SYMETIX_B1APL_PARAMS"" (Code, Name, U_Instance) VALUES ('0', '0', 0)")
                                   ChargeInstances()
                                   CType(Membre(f, "bDefineStandard"), Button).PerformClick()
                                   Assert.Equal("L'instance est devenue l'instance Standard", tStatut.Text)
                                   ' After the swap, the row with Code '1' holds instance 0.
                                   Assert.Equal("0", LorriNo.SBOTools.GetSelect("SELECT U_Instance FROM ""@SYMETIX_B1APL_PARAMS"" WHERE Code = '1'"))
                               End Sub)
    End Sub
End Class
