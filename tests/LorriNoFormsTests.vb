Imports System.Linq
Imports LorriNo
Imports Microsoft.Win32

''' <summary>Formulaires, événements, moniteur de devis, boîtes de dialogue.</summary>
Public Class LorriNoFormsTests

    ''' <summary>
    ''' The product name comes from the assembly attributes of SBOTools; the Finally blocks build
    ''' the registry keys they delete from it. First throws if the attribute is absent.
    ''' </summary>
    Private Shared ReadOnly Produit As String = GetType(SBOTools).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyProductAttribute), False).Cast(Of Reflection.AssemblyProductAttribute)().First().Product

    ''' <summary>Formulaire XML : une zone par type d'item, ses sources utilisateur et une source DB.</summary>
    Private Shared Function FormXml(pUID As String, pType As String) As String
        ' The form is 420 wide, the figure the centring checks use. Items e, s, b, c, cb and o
        ' serve below as edit text, label, button, check box, combo box and option button. e and o
        ' are bound to the user sources UE and UO, while UN and UP are used for the number
        ' formatting checks. color and width are the attributes LoadAndCleanSRF is expected to
        ' drop.
        Return "<Application><forms><action type=""add""><form uid=""" & pUID & """ FormType=""" & pType & """ title=""T"" visible=""1"" left=""0"" top=""0"" width=""420"" height=""300"" client_width=""400"" client_height=""280"" BorderStyle=""0"" color=""15"">" &
            "<datasources><userdatasources><action type=""add""><datasource uid=""UE"" type=""9"" size=""20""/><datasource uid=""UO"" type=""9"" size=""1""/>" &
            "<datasource uid=""UN"" type=""1"" size=""10""/><datasource uid=""UP"" type=""3"" size=""10""/></action></userdatasources>" &
            "<dbdatasources><action type=""add""><datasource tablename=""OQUT""/></action></dbdatasources></datasources>" &
            "<items><action type=""add"">" &
            "<item uid=""e"" type=""103"" left=""10"" top=""10"" width=""100"" height=""15""><databind databound=""1"" table="""" alias=""UE""/></item>" &
            "<item uid=""s"" type=""102"" left=""10"" top=""30"" width=""100"" height=""15""><specific caption=""Libellé""/></item>" &
            "<item uid=""b"" type=""101"" left=""10"" top=""50"" width=""100"" height=""15""><specific caption=""OK""/></item>" &
            "<item uid=""c"" type=""105"" left=""10"" top=""70"" width=""100"" height=""15""/>" &
            "<item uid=""cb"" type=""104"" left=""10"" top=""90"" width=""100"" height=""15""><specific><ValidValues><action type=""add""><ValidValue value=""A"" description=""Alpha""/></action></ValidValues></specific></item>" &
            "<item uid=""o"" type=""206"" left=""10"" top=""110"" width=""100"" height=""15""><databind databound=""1"" table="""" alias=""UO""/><specific val_on=""1"" val_off=""0""/></item>" &
            "</action></items></form></action></forms></Application>"
    End Function

    <Fact>
    Public Sub FormValuesFindingGeometryAndXMLForms()
        ' The add-on name also names the srf file and the registry key Software\FRM_VALEURS, both
        ' removed at the end.
        ConnectAddOn("FRM_VALEURS")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' The file is written to the application path; LoadFromXML below is given only its file
        ' name.
        Dim sFichier As String = ObsaTix.Objets.AppPath(True) & "FRM_VALEURS.srf"
        Try
            ' Sans formulaire ouvert : rien n'existe, l'attente expire
            Assert.False(SBOTools.FormExists("FVAL"))
            Assert.False(SBOTools.FormTypeExists("9013"))
            ' With no form of that type open, WaitForm with a zero wait returns False.
            Assert.False(SBOTools.WaitForm("9013", False, 0))

            ' Formulaire XML chargé par UI.Forms.LoadFromXML : centré sans préférences enregistrées
            IO.File.WriteAllText(sFichier, FormXml("x", "9013"))
            ' The form in the file has uid x, but LoadFromXML returns and uses the uid it is
            ' given, FVAL.
            Assert.Equal("FVAL", SBOTools.UI.Forms.LoadFromXML("FRM_VALEURS.srf", "FVAL"))
            Dim oForm As SAPbouiCOM.Form = oApp.Forms.Item("FVAL")
            ' With no saved settings the 420-wide form is centred: (1280 − 420) \ 2 = 430.
            Assert.Equal((1280 - 420) \ 2, oForm.Left)
            Assert.True(SBOTools.FormExists("FVAL"))
            Assert.True(SBOTools.FormTypeExists("9013"))
            Assert.True(SBOTools.WaitForm("9013", True, 1))
            ' GetLastFormByType returns the same form object that Forms.Item gives.
            Assert.Same(oForm, SBOTools.GetLastFormByType("9013"))
            ' The source name is matched regardless of case and of the trailing space; ORDR is not
            ' on the form.
            Assert.True(SBOTools.DBSourceExists("FVAL", "oqut "))
            Assert.False(SBOTools.DBSourceExists("FVAL", "ORDR"))

            ' Valeurs des items et des sources utilisateur
            SBOTools.SetValEditText("FVAL", "e", "abc")
            SBOTools.SetValCheckBox("FVAL", "c", True)
            SBOTools.SetValOption("FVAL", "o", "1")
            CType(oForm.Items.Item("cb").Specific, SAPbouiCOM.ComboBox).Select("A")
            ' GetValItem reads each item according to its kind. That gives the edit text value,
            ' the captions of label and button, True for the ticked check box, the selected combo
            ' value, and 1, the val_on of the chosen option.
            Assert.Equal({"abc", "Libellé", "OK", "True", "A", "1"}, {"e", "s", "b", "c", "cb", "o"}.Select(Function(i) SBOTools.GetValItem("FVAL", i)).ToArray())
            Assert.Equal("abc", SBOTools.GetValDataSource("FVAL", "UE"))
            ' OADM sets two price decimals, a comma as decimal separator and a space for
            ' thousands. So 12.5 shows as 12,50 in UP, while UN shows 5.
            SBOTools.SQLExec("INSERT INTO OADM (PriceDec, DecSep, ThousSep) VALUES (2, ',', ' ')")
            SBOTools.SetValDataSource("FVAL", "UN", 5)
            SBOTools.SetValDataSource("FVAL", "UP", 12.5)
            Assert.Equal("5", SBOTools.GetValDataSource("FVAL", "UN"))
            Assert.Equal("12,50", SBOTools.GetValDataSource("FVAL", "UP"))
            ' Erreurs : item inconnu affiché en barre d'état, valeur non numérique refusée sans toucher la source
            Assert.Equal("", SBOTools.GetValItem("FVAL", "zz"))
            Assert.EndsWith("zz", oApp.StatusBar.LastText)
            SBOTools.LastErrorNum = 0
            ' A non-numeric value for UP is refused: LastErrorNum becomes -1 and the source keeps
            ' 12,50.
            SBOTools.SetValDataSource("FVAL", "UP", "abc", False)
            Assert.Equal(-1, SBOTools.LastErrorNum)
            Assert.Equal("12,50", SBOTools.GetValDataSource("FVAL", "UP"))

            ' Géométrie : enregistrée puis rechargée ; une clé jamais enregistrée centre le formulaire
            SBOTools.FormLoadSettings("FRM_VALEURS", "FVAL")
            Assert.Equal((1280 - 420) \ 2, oForm.Left)
            oForm.Left = 10 : oForm.Top = 20
            ' Resize takes the height first, then the width: 350 and 500 give Width 500 and Height
            ' 350.
            SBOTools.UI.Forms.Resize(oForm, 350, 500)
            Assert.Equal(500, oForm.Width)
            Assert.Equal(350, oForm.Height)
            ' Saving and then changing position and size checks that the load brings back all four
            ' values.
            SBOTools.FormSaveSettings("FRM_VALEURS", "FVAL")
            oForm.Left = 0 : SBOTools.UI.Forms.Resize(oForm, 300, 420)
            SBOTools.FormLoadSettings("FRM_VALEURS", "FVAL")
            Assert.Equal({10, 20, 500, 350}, {oForm.Left, oForm.Top, oForm.Width, oForm.Height})

            ' SRF nettoyé (couleur, taille forcée) puis chargé avec les préférences du même type
            Dim oXml As Xml.XmlDocument = SBOTools.LoadAndCleanSRF(sFichier)
            Dim oAttrs As Xml.XmlAttributeCollection = oXml.SelectSingleNode("/Application/forms/action/form").Attributes
            Assert.True(oAttrs("color") Is Nothing AndAlso oAttrs("width") Is Nothing AndAlso oAttrs("client_width") IsNot Nothing)
            oAttrs("uid").Value = "FVALb"
            ' The settings saved for FVAL apply to FVALb, a form of the same type. So FVALb opens
            ' visible at 10, 20 with size 500 × 350.
            Dim oForm2 As SAPbouiCOM.Form = SBOTools.LoadFormWithSettings("FRM_VALEURS", oXml)
            Assert.Equal("FVALb", oForm2.UniqueID)
            Assert.True(oForm2.Visible)
            Assert.Equal({10, 20, 500, 350}, {oForm2.Left, oForm2.Top, oForm2.Width, oForm2.Height})

            ' Un formulaire enregistré agrandi est rouvert agrandi
            oForm2.State = SAPbouiCOM.BoFormStateEnum.fs_Maximized
            ' The maximized state saved from FVALb comes back on FVAL, again through the shared
            ' form type.
            SBOTools.FormSaveSettings("FRM_VALEURS", "FVALb")
            SBOTools.FormLoadSettings("FRM_VALEURS", "FVAL")
            Assert.Equal(SAPbouiCOM.BoFormStateEnum.fs_Maximized, oForm.State)
        Finally
            IO.File.Delete(sFichier)
            ' False means no error is raised when the key was never created.
            Registry.CurrentUser.DeleteSubKeyTree("Software\FRM_VALEURS", False)
        End Try
    End Sub

    ''' <summary>Formulaire d'extension de test : note chaque événement reçu.</summary>
    Private Class FormeEspion
        Inherits clsSBOForms
        ''' <summary>
        ''' One entry per callback, in arrival order; the test compares the whole sequence.
        ''' </summary>
        Public Recus As New List(Of String)
        Public Overrides Sub ItemEvent(ByRef pEvent As Object, ByRef pBubbleEvent As Boolean)
            ' pEvent is late-bound. The entry holds the event type, the item uid and whether this
            ' is the before-action pass.
            Recus.Add("item " & pEvent.EventType.ToString() & " " & pEvent.ItemUID & " " & pEvent.BeforeAction.ToString())
        End Sub
        Public Overrides Sub FormDataEvent(ByRef BusinessObjectInfo As Object, ByRef BubbleEvent As Boolean)
            Recus.Add("data " & BusinessObjectInfo.EventType.ToString())
        End Sub
        Public Overrides Sub MenuEvent(ByRef pVal As Object, ByRef BubbleEvent As Boolean)
            Recus.Add("menu " & pVal.MenuUID & " " & pVal.BeforeAction.ToString())
        End Sub
        Public Overrides Sub RightClickEvent(ByRef eventInfo As Object, ByRef BubbleEvent As Boolean)
            Recus.Add("droit " & eventInfo.ItemUID)
        End Sub
        Public Overrides Sub PickerEvent(pItemUID As String, pColUID As String, pRowUID As String)
            Recus.Add("picker " & pItemUID)
        End Sub
        ''' <summary>
        ''' Loads form FTAB of type FRMTAB, with sources Code, Name and Lib, edit texts tCode and
        ''' tLib bound to Code and Lib, and button 1.
        ''' </summary>
        Public Overrides Function Load(Optional pFormUID As String = "") As String
            SBOTools.SBOapp.LoadBatchActions("<Application><forms><action type=""add""><form uid=""FTAB"" FormType=""FRMTAB"" title=""Table de test"" visible=""1"">" &
                "<datasources><userdatasources><action type=""add""><datasource uid=""Code"" type=""9"" size=""50""/><datasource uid=""Name"" type=""9"" size=""100""/><datasource uid=""Lib"" type=""9"" size=""30""/></action></userdatasources></datasources>" &
                "<items><action type=""add""><item uid=""tCode"" type=""103""><databind databound=""1"" table="""" alias=""Code""/></item>" &
                "<item uid=""tLib"" type=""103""><databind databound=""1"" table="""" alias=""Lib""/></item><item uid=""1"" type=""101""/></action></items></form></action></forms></Application>")
            ' FormUID must match the uid in the XML, since the test then fetches the form as FTAB.
            FormUID = "FTAB"
            Return FormUID
        End Function
    End Class

    <Fact>
    Public Sub AddOnFormGetsItsEventsAndManagesItsUserTable()
        ConnectAddOn("FRM_TABLE")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' Creates user table FRM_TABLE with field Lib. The field is declared on @FRM_TABLE, and
        ' its EditSize of 30 matches the Lib source of the form.
        Dim oMD As SAPquadaTec.UserTablesMD = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserTables)
        oMD.TableName = "FRM_TABLE" : oMD.TableDescription = "Table de test"
        Assert.Equal(0, oMD.Add())
        Dim oFld As SAPquadaTec.UserFieldsMD = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
        oFld.TableName = "@FRM_TABLE" : oFld.Name = "Lib" : oFld.Description = "Libellé" : oFld.Type = SAPquadaTec.BoFieldTypes.db_Alpha : oFld.EditSize = 30
        Assert.Equal(0, oFld.Add())

        ' Menus de l'extension
        Dim oMenu As SAPbouiCOM.MenuItem = SBOTools.UI.Menus.Add(oApp.Menus, "FRMTABM", "Table de test", SAPbouiCOM.BoMenuType.mt_POPUP)
        Dim oParams As SAPbouiCOM.MenuCreationParams = oApp.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_MenuCreationParams)
        oParams.UniqueID = "FRMTABM" : oParams.String = "Autre"
        Assert.Same(oMenu, SBOTools.UI.Menus.AddEx(oApp.Menus, oParams, False))
        ' The submenu FRMTABS is disabled; removing the popup must then remove the submenu too.
        SBOTools.UI.Menus.Add(oMenu.SubMenus, "FRMTABS", "Fiche", SAPbouiCOM.BoMenuType.mt_STRING)
        SBOTools.UI.Menus.Enable(oApp.Menus, "FRMTABS", False)
        Assert.False(oApp.Menus.Item("FRMTABS").Enabled)
        SBOTools.UI.Menus.Remove(oApp.Menus, oMenu)
        Assert.False(SBOTools.UI.Menus.Exists(oApp.Menus, "FRMTABS"))

        ' Filtres : ceux du fichier, plus les menus
        Dim sFiltres As String = Path.Combine(Path.GetTempPath(), "FRM_TABLE.txt")
        IO.File.WriteAllLines(sFiltres, {"Events et_ALL_EVENTS 0", ">FRMTAB"})
        SBOTools.UI.LoadFilters(sFiltres)
        IO.File.Delete(sFiltres)
        ' Adds menu clicks, then all events for form type FRMTAB. The application then reports two
        ' filters, the first holding only FRMTAB.
        SBOTools.UI.CheckEventFilter(SAPbouiCOM.BoEventTypes.et_MENU_CLICK)
        SBOTools.UI.CheckEventFilter(SAPbouiCOM.BoEventTypes.et_ALL_EVENTS, "FRMTAB")
        Dim oFiltres As SAPbouiCOM.EventFilters = oApp.GetFilter()
        Assert.Equal(2, oFiltres.Count)
        Assert.Equal({"FRMTAB"}, Enumerable.Range(0, oFiltres.Item(0).Count).Select(Function(i) oFiltres.Item(0).Item(i).StringValue).ToArray())

        Dim f As New FormeEspion
        ' Registers the spy form and lets it manage the user table [@FRM_TABLE]. Its key item
        ' resolves to tCode, the edit bound to Code.
        SBOTools.UI.Forms.Add(f, True, False, "[@FRM_TABLE]")
        Dim oForm As SAPbouiCOM.Form = oApp.Forms.Item("FTAB")
        Try
            Assert.Equal("tCode", f.AutoManage.KeyField_ItemName)
            ' Without the last argument the item event arrives as before-action (True); with False
            ' it arrives as after-action. The five raised events must reach the spy in the order
            ' raised.
            oApp.RaiseItemEvent("FTAB", SAPbouiCOM.BoEventTypes.et_CLICK, "tLib")
            oApp.RaiseItemEvent("FTAB", SAPbouiCOM.BoEventTypes.et_CLICK, "tLib", False)
            oApp.RaiseRightClickEvent("FTAB", "tLib")
            oApp.RaiseMenuEvent("FRMTABX")
            oApp.RaiseFormDataEvent("FTAB", SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD, False)
            Assert.Equal({"item et_CLICK tLib True", "item et_CLICK tLib False", "droit tLib", "menu FRMTABX True", "data et_FORM_DATA_LOAD"}, f.Recus.ToArray())

            ' Deux enregistrements ajoutés par le bouton 1, le second après "Nouveau" (1282)
            For Each oLigne As String() In {New String() {"A1", "Un"}, New String() {"B2", "Deux"}}
                oApp.ActivateMenuItem("1282")
                Assert.True(oForm.Items.Item("tCode").Enabled)
                Assert.Equal("", SBOTools.GetValEditText("FTAB", "tLib"))
                oForm.Mode = SAPbouiCOM.BoFormMode.fm_ADD_MODE
                SBOTools.SetValEditText("FTAB", "tCode", oLigne(0))
                SBOTools.SetValEditText("FTAB", "tLib", oLigne(1))
                oForm.Items.Item("1").Click()
                ' After a save the form is in OK mode and the key item tCode is locked; the status
                ' bar text serves as the failure message.
                Assert.True(oForm.Mode = SAPbouiCOM.BoFormMode.fm_OK_MODE, oApp.StatusBar.LastText)
                Assert.False(oForm.Items.Item("tCode").Enabled)
            Next
            ' Sans code ni numérotation automatique, l'enregistrement est refusé et le formulaire reste en ajout
            oApp.ActivateMenuItem("1282")
            oForm.Mode = SAPbouiCOM.BoFormMode.fm_ADD_MODE
            ' With CodeAuto off and tCode empty, the save is refused.
            f.AutoManage.CodeAuto = False
            oForm.Items.Item("1").Click()
            ' Any parenthesised suffix is cut off before the message is checked.
            Assert.EndsWith("Code non renseigné.", oApp.StatusBar.LastText.Split("("c)(0).Trim())
            Assert.Equal(SAPbouiCOM.BoFormMode.fm_ADD_MODE, oForm.Mode)
            ' Only the two saved records are in the table.
            Assert.Equal("A1=Un;B2=Deux", SBOTools.GetSelect("SELECT GROUP_CONCAT(Code || '=' || U_Lib, ';') FROM ""@FRM_TABLE"""))

            ' Parcours : dernier, précédent, suivant
            Dim sVus As New List(Of String)
            ' Starting from the last record B2, previous gives A1 and next gives B2 again.
            For Each sMenu As String In {"1291", "1289", "1288"}
                oApp.ActivateMenuItem(sMenu)
                sVus.Add(SBOTools.GetValEditText("FTAB", "tCode") & "=" & SBOTools.GetValEditText("FTAB", "tLib"))
            Next
            Assert.Equal({"B2=Deux", "A1=Un", "B2=Deux"}, sVus.ToArray())

            ' Recherche : la recherche formatée est créée, le picker est joué, puis la clé saisie est chargée
            oForm.Mode = SAPbouiCOM.BoFormMode.fm_FIND_MODE
            SBOTools.SetValEditText("FTAB", "tCode", "A1")
            oForm.Items.Item("1").Click()
            Assert.Equal("1", SBOTools.GetSelect("SELECT 1 FROM OUQR WHERE QName='Search FRMTAB'"))
            Assert.Contains("item et_PICKER_CLICKED tCode True", f.Recus)
            Assert.Equal("Un", SBOTools.GetValEditText("FTAB", "tLib"))
            Assert.Equal(SAPbouiCOM.BoFormMode.fm_OK_MODE, oForm.Mode)

            ' En mode OK, le bouton 1 ferme le formulaire et le retire des formulaires gérés
            oForm.Items.Item("1").Click()
            Assert.False(SBOTools.FormExists("FTAB"))
            Assert.False(SBOTools.UI.Forms.htForms.ContainsKey("FTAB"))
        Finally
            ' FTAB is removed again whatever happens, so a failing test leaves no registered FTAB.
            SBOTools.UI.Forms.htForms.Remove("FTAB")
        End Try
    End Sub

    ''' <summary>Ligne de @IXVINOR_DocOuverts telle que WriteOpen l'écrit (son lot T-SQL ne passe pas sur SQLite).</summary>
    Private Shared Sub LigneOuverte(pCode As String, pApp As String, pProcessID As Integer)
        ' The row carries this machine's name, the current user name, series 10 and number 7 as
        ' the loaded quotation, and the given process id, which decides whether its owner counts
        ' as running.
        SBOTools.SQLExec("INSERT INTO ""@IXVINOR_DocOuverts"" (Code, Name, U_AppName, U_HostName, U_ProcessID, U_LoginWin, U_LoginSBO, U_Series, U_DocNum, U_FirstSeen, U_LastSeen) VALUES ('" &
            pCode & "','" & pCode & "','" & pApp & "','" & Environment.MachineName & "','" & pProcessID & "','" & Environment.UserName & "','manager','10','7','2026-01-01 10:00:00','2026-01-01 10:00:00')")
    End Sub

    <Fact>
    Public Sub QuotationOpenElsewhereIsReportedOrBlocked()
        ConnectAddOn("FRM_DEVIS")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' The id of this test process, used for rows whose owner is running.
        Dim iVivant As Integer = Process.GetCurrentProcess().Id
        ' clsDocMonitor keeps shared state between tests, so it is cleared here and restored in
        ' Finally.
        clsDocMonitor.SBOcomp = Nothing
        Try
            ' Init crée la table et ses champs (utilisateur manager) et efface les lignes des processus morts
            Assert.True(clsDocMonitor.CheckInstall())
            Assert.True(SBOTools.IndexExists("IXVINOR_DocOuverts", "ixDocNum"))
            LigneOuverte("1", "WEB", iVivant)
            ' Process id 999999 marks a row whose owner is not running.
            LigneOuverte("2", "SAP", 999999)
            ' The assertions below show which action applies where: the first to a quotation open
            ' in another 'SAP' session, the second to one open in another application. Init also
            ' removes row 2, leaving only row 1.
            clsDocMonitor.Init(Nothing, clsDocMonitor.en_TypeAction.Informe, clsDocMonitor.en_TypeAction.Bloque)
            Assert.Equal("1", SBOTools.GetSelect("SELECT GROUP_CONCAT(Code) FROM ""@IXVINOR_DocOuverts"""))

            ' Chargement du devis 10/7 dans un formulaire 149 : l'avant-chargement voit le document précédent
            Dim Charge = Function(pUID As String) As String
                             ' A form of type 149 is loaded once per uid; later calls reuse it.
                             If Not SBOTools.FormExists(pUID) Then
                                 oApp.LoadBatchActions("<Application><forms><action type=""add""><form uid=""" & pUID & """ FormType=""149""><items><action type=""add"">" &
                                     "<item uid=""88"" type=""104""><specific><ValidValues><action type=""add""><ValidValue value=""10"" description=""Primaire""/></action></ValidValues></specific></item>" &
                                     "<item uid=""8"" type=""103""/><item uid=""1"" type=""101""/></action></items></form></action></forms></Application>")
                             End If
                             ' The load is played as before-action, then after-action. In between,
                             ' combo 88 gets series 10 and edit 8 gets number 7, matching the
                             ' LigneOuverte rows.
                             oApp.RaiseFormDataEvent(pUID, SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD, True)
                             CType(oApp.Forms.Item(pUID).Items.Item("88").Specific, SAPbouiCOM.ComboBox).Select("10")
                             SBOTools.SetValEditText(pUID, "8", "7")
                             oApp.RaiseFormDataEvent(pUID, SAPbouiCOM.BoEventTypes.et_FORM_DATA_LOAD, False)
                             ' The last message box text is returned and then cleared, so the next
                             ' call does not see a stale message.
                             Dim sMsg As String = oApp.LastMessageBox
                             oApp.MessageBox("")
                             Return sMsg
                         End Function
            ' Ouvert dans l'application WEB : bloqué
            Assert.Equal("Ce document est déjà ouvert par '" & Environment.UserName & "' dans WEB avec le login 'manager' sur le poste '" & Environment.MachineName & "'", Charge("Q1"))
            Dim oForm As SAPbouiCOM.Form = oApp.Forms.Item("Q1")
            ' Blocking disables button 1.
            Assert.False(oForm.Items.Item("1").Enabled)

            ' Informe : le message seul
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansAutre = clsDocMonitor.en_TypeAction.Informe
            Assert.Contains("dans WEB", Charge("Q1"))
            ' Informing shows the message but leaves button 1 enabled.
            Assert.True(oForm.Items.Item("1").Enabled)

            ' Ignore pour les autres applications ; ouvert dans une autre session SAP : signalé
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansAutre = clsDocMonitor.en_TypeAction.Ignore
            Assert.Equal("", Charge("Q1"))
            LigneOuverte("3", "SAP", iVivant)
            ' Row 3 is an open 'SAP' row. It is reported through the Informe action Init gave for
            ' 'SAP' sessions, without blocking.
            Assert.Contains("dans SAP", Charge("Q2"))
            Assert.True(oApp.Forms.Item("Q2").Items.Item("1").Enabled)

            ' La fermeture efface la ligne SAP du devis, pas celle de l'autre application
            oApp.Forms.Item("Q2").Close()
            ' Row 3 carries this process id and host, so closing Q2 removes it, while row 1 for
            ' WEB stays.
            Assert.Equal("1", SBOTools.GetSelect("SELECT GROUP_CONCAT(Code) FROM ""@IXVINOR_DocOuverts"""))

            ' Bloqué par une autre session SAP : la fermeture laisse la ligne de celle-ci, comme l'effacement
            ' des lignes de ce processus laisse celles d'un autre poste
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansSAP = clsDocMonitor.en_TypeAction.Bloque
            LigneOuverte("3", "SAP", iVivant)
            ' Now 'SAP' rows block: Q4 is blocked by row 3, and its button 1 is disabled.
            Assert.Contains("dans SAP", Charge("Q4"))
            Assert.False(oApp.Forms.Item("Q4").Items.Item("1").Enabled)
            oApp.Forms.Item("Q4").Close()
            ' Closing a blocked form leaves row 3 in place.
            Assert.Equal("1,3", SBOTools.GetSelect("SELECT GROUP_CONCAT(Code) FROM ""@IXVINOR_DocOuverts"""))
            SBOTools.SQLExec("UPDATE ""@IXVINOR_DocOuverts"" SET U_HostName = 'AUTRE-POSTE' WHERE Code = '3'")
            ' With its host changed, row 3 no longer counts as a row of this process and survives
            ' ClearForMyProcess.
            clsDocMonitor.ClearForMyProcess("SAP")
            Assert.Equal("1,3", SBOTools.GetSelect("SELECT GROUP_CONCAT(Code) FROM ""@IXVINOR_DocOuverts"""))

            ' Moniteur désactivé : plus de contrôle, même en blocage
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansAutre = clsDocMonitor.en_TypeAction.Bloque
            clsDocMonitor.Enabled = False
            ' When disabled, the monitor shows no message and leaves button 1 enabled, even with
            ' Bloque set.
            Assert.Equal("", Charge("Q3"))
            Assert.True(oApp.Forms.Item("Q3").Items.Item("1").Enabled)
        Finally
            ' Restores the shared statics to their defaults for the other tests.
            clsDocMonitor.SBOapp = Nothing
            clsDocMonitor.SBOcomp = Nothing
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansSAP = clsDocMonitor.en_TypeAction.Ignore
            clsDocMonitor.ActionOuvertureSAP_DevisDejaOuvertDansAutre = clsDocMonitor.en_TypeAction.Ignore
            clsDocMonitor.Enabled = True
        End Try
    End Sub

    ''' <summary>Montre une boîte modale et y joue l'utilisateur une fois affichée.</summary>
    Private Shared Function Montre(pForm As Windows.Forms.Form, pAction As Action(Of Windows.Forms.Form)) As Windows.Forms.DialogResult
        ' The action is queued with BeginInvoke from Shown, so it runs once the modal loop handles
        ' messages. Its click or Close then ends ShowDialog.
        AddHandler pForm.Shown, Sub() pForm.BeginInvoke(Sub() pAction(pForm))
        Return pForm.ShowDialog()
    End Function

    Private Shared Sub Clique(pForm As Windows.Forms.Form, pBouton As String)
        ' Find also searches nested containers; indexing 0 throws if the button is missing.
        CType(pForm.Controls.Find(pBouton, True)(0), Windows.Forms.Button).PerformClick()
    End Sub

    <Fact>
    Public Sub DialogsSelectionSearchAndAsynchronousValue()
        ' AskSqlCon : login prérempli, mot de passe saisi, enregistrer ; annuler vide les deux
        Dim oAsk As New AskSqlCon With {.Login = "sa"}
        ' Login is prefilled and the password is typed into tSqlPass. bSave then gives OK with
        ' both values kept.
        Assert.Equal(Windows.Forms.DialogResult.OK, Montre(oAsk, Sub(f)
                                                                     f.Controls.Find("tSqlPass", True)(0).Text = "secret"
                                                                     Clique(f, "bSave")
                                                                 End Sub))
        Assert.Equal({"sa", "secret"}, {oAsk.Login, oAsk.Pass})
        oAsk = New AskSqlCon With {.Login = "sa", .Pass = "x"}
        ' Cancelling empties Login and Pass, although both were set beforehand.
        Assert.Equal(Windows.Forms.DialogResult.Cancel, Montre(oAsk, Sub(f) Clique(f, "bAnnuler")))
        Assert.Equal({"", ""}, {oAsk.Login, oAsk.Pass})

        ' frmConfirmeMetaData : Ok seulement par le bouton OK
        Dim oConf As New frmConfirmeMetaData
        Montre(oConf, Sub(f) Clique(f, "bOK"))
        Assert.Equal(MsgBoxResult.Ok, oConf.Result)
        oConf = New frmConfirmeMetaData
        ' Closing with Close instead of bOK gives Cancel.
        Montre(oConf, Sub(f) f.Close())
        Assert.Equal(MsgBoxResult.Cancel, oConf.Result)

        ' frmSelect sur les articles : tri par clic d'en-tête, sélection d'une ligne, clé rendue par SelectCompleted
        ConnectAddOn("FRM_DIALOG")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' Codes and names sort in opposite orders (A1 Zèbre, B2 Abeille), so sorting by name puts
        ' B2 in row 0.
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName) VALUES ('A1', 'Zèbre'), ('B2', 'Abeille')")
        Dim sRecu As String = Nothing
        ' Records the parent uid and the selected keys joined by commas. Cast is needed because
        ' the key collection is not generic.
        Dim hSelect As New frmSelect.SelectCompletedEventHandler(Sub(p, c) sRecu = p & ":" & String.Join(",", c.Cast(Of Object)()))
        ' frmSelect handles item events through a shared method, so the test forwards application
        ' item events to it. Both handlers are removed in Finally.
        Dim hItem As New SAPbouiCOM.ItemEventHandler(Sub(uid As String, ByRef e As SAPbouiCOM.ItemEvent, ByRef b As Boolean) frmSelect.ItemEvents(uid, e, b))
        AddHandler frmSelect.SelectCompleted, hSelect
        AddHandler oApp.ItemEvent, hItem
        Try
            ' FRMSEL also names the registry key deleted at the end.
            Dim oSel As New frmSelect("PARENT", False, "FRMSEL")
            oSel.SQL_Select = "SELECT ItemCode, ItemName FROM OITM"
            oSel.KeyColumn = "ItemCode"
            ' Sélection simple sans ligne choisie : refusée, la fenêtre reste
            oApp.Forms.Item(oSel.formUID).Items.Item("bSelect").Click()
            Assert.Equal("Veuillez sélectionner un enregistrement", oApp.StatusBar.LastText)
            Assert.Null(sRecu)
            ' Row -1 is the header: the click on ItemName sorts by name, then the click on row 0
            ' selects Abeille, code B2.
            oApp.RaiseItemEvent(oSel.formUID, SAPbouiCOM.BoEventTypes.et_CLICK, "ZeGrid", True, "ItemName", -1)
            oApp.RaiseItemEvent(oSel.formUID, SAPbouiCOM.BoEventTypes.et_CLICK, "ZeGrid", True, "ItemName", 0)

            ' frmSearch sur la grille de la sélection : colonnes proposées, méthode mémorisée
            frmSearch.NewSearch(oSel.formUID, "ZeGrid", frmSearch.en_TypeGrid.Grid)
            Dim oSearch As SAPbouiCOM.Form = oApp.Forms.Cast(Of SAPbouiCOM.Form)().Last(Function(f) f.TypeEx = "IXVINOR_Search")
            Assert.Equal({"ItemCode", "ItemName"}, CType(oSearch.Items.Item("cColUid").Specific, SAPbouiCOM.ComboBox).ValidValues.Cast(Of SAPbouiCOM.ValidValue)().Select(Function(v) v.Value).ToArray())
            Assert.Equal("Egale", SBOTools.GetValComboBox(oSearch.UniqueID, "cMethode"))

            ' Valeur posée plus tard, depuis un autre fil (clsAsynchronous.SetVal)
            SBOTools.SetValEditText(oSearch.UniqueID, "tVal", "B2", True)
            Dim tFin As Date = Date.Now.AddSeconds(5)
            While SBOTools.GetValEditText(oSearch.UniqueID, "tVal") <> "B2" AndAlso Date.Now < tFin
                Threading.Thread.Sleep(20)
            End While
            Assert.Equal("B2", SBOTools.GetValEditText(oSearch.UniqueID, "tVal"))

            ' bSelect now hands back B2, the row chosen after sorting, and closes the dialog.
            oApp.Forms.Item(oSel.formUID).Items.Item("bSelect").Click()
            Assert.Equal("PARENT:B2", sRecu)
            Assert.False(SBOTools.FormExists(oSel.formUID))

            ' Sélection multiple : colonne à cocher ajoutée à la requête, valeurs cochées par AddSelectedValue ; Annuler rend une liste vide
            Dim oMulti As New frmSelect("PARENT2", False, "FRMSEL")
            ' SQL_Select(True) asks for a multiple selection; the key column is given as for a
            ' simple one.
            oMulti.SQL_Select(True) = "SELECT ItemCode FROM OITM"
            oMulti.KeyColumn = "ItemCode"
            ' A1 and B2 are ticked in advance, and bSelect returns them in that order.
            oMulti.AddSelectedValue("A1")
            oMulti.AddSelectedValue("B2")
            oApp.Forms.Item(oMulti.formUID).Items.Item("bSelect").Click()
            Assert.Equal("PARENT2:A1,B2", sRecu)
            Dim oAnnule As New frmSelect("PARENT3", False, "FRMSEL")
            ' Button 2 cancels, and SelectCompleted still fires, with an empty key list.
            oApp.Forms.Item(oAnnule.formUID).Items.Item("2").Click()
            Assert.Equal("PARENT3:", sRecu)
        Finally
            RemoveHandler frmSelect.SelectCompleted, hSelect
            RemoveHandler oApp.ItemEvent, hItem
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & Produit & "-CFLFRMSEL", False)
        End Try
    End Sub

    <Fact>
    Public Sub SearchDialogSelectsTheNextMatchingRowAndRemembersItsChoice()
        ConnectAddOn("FRM_RECH")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' The three items have the names Vis, Raccord droit and Raccord coude, and ManBtchNum
        ' values Y, N and Y.
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName, ManBtchNum) VALUES ('A1', 'Vis', 'Y'), ('B2', 'Raccord droit', 'N'), ('C3', 'Raccord coude', 'Y')")
        ' Grille de l'extension : 3 lignes, ManBtchNum en liste de valeurs
        Dim oGrid As SAPbouiCOM.Grid = oApp.Forms.Add("PARENT_RECH").Items.Add("g", SAPbouiCOM.BoFormItemTypes.it_GRID).Specific
        ' Ordered by code, the rows are 0 A1, 1 B2 and 2 C3.
        oGrid.DataTable.ExecuteQuery("SELECT ItemCode, ItemName, ManBtchNum FROM OITM ORDER BY ItemCode")
        oGrid.Columns.Item("ManBtchNum").Type = SAPbouiCOM.BoGridColumnType.gct_ComboBox
        CType(oGrid.Columns.Item("ManBtchNum"), SAPbouiCOM.ComboBoxColumn).ValidValues.Add("Y", "Oui")
        CType(oGrid.Columns.Item("ManBtchNum"), SAPbouiCOM.ComboBoxColumn).ValidValues.Add("N", "Non")
        ' Returns the single selected row, or -1 when no row or several rows are selected.
        Dim Choisie = Function() If(oGrid.Rows.SelectedRows.Count = 1, oGrid.Rows.SelectedRows.Item(0, SAPbouiCOM.BoOrderType.ot_RowOrder), -1)
        Try
            frmSearch.NewSearch("PARENT_RECH", "g", frmSearch.en_TypeGrid.Grid)
            Dim oSearch As SAPbouiCOM.Form = oApp.Forms.Cast(Of SAPbouiCOM.Form)().Last(Function(f) f.TypeEx = "IXVINOR_Search")
            ' L'utilisateur choisit dans une liste : valeur posée, puis COMBO_SELECT
            Dim Choisit = Sub(pItem As String, pValeur As String)
                              CType(oSearch.Items.Item(pItem).Specific, SAPbouiCOM.ComboBox).Select(pValeur)
                              oApp.RaiseItemEvent(oSearch.UniqueID, SAPbouiCOM.BoEventTypes.et_COMBO_SELECT, pItem, False)
                          End Sub

            ' Egale sur la colonne en liste : la valeur se choisit dans cVal parmi celles de la colonne
            Choisit("cColUid", "ManBtchNum")
            ' The cVal choices are the column's valid values, in the order they were added.
            Assert.Equal({"Y", "N"}, CType(oSearch.Items.Item("cVal").Specific, SAPbouiCOM.ComboBox).ValidValues.Cast(Of SAPbouiCOM.ValidValue)().Select(Function(v) v.Value).ToArray())
            Choisit("cVal", "N")
            oSearch.Items.Item("1").Click()
            ' B2 in row 1 is the only row with N.
            Assert.Equal(1, Choisie())

            ' Contient "rac" dans une autre colonne : depuis le haut, ligne 1 puis ligne 2 ; ensuite plus rien, et l'on repart du haut
            Choisit("cColUid", "ItemName")
            Choisit("cMethode", "Like")
            ' Like finds rac inside Raccord despite the case difference, so rows 1 and 2 match and
            ' Vis does not.
            SBOTools.SetValEditText(oSearch.UniqueID, "tVal", "rac")
            oSearch.Items.Item("1").Click()
            Assert.Equal(1, Choisie())
            oSearch.Items.Item("1").Click()
            Assert.Equal(2, Choisie())
            ' After row 2 no further match exists, and the status bar says so; the next click
            ' starts again from the top.
            oSearch.Items.Item("1").Click()
            Assert.Equal("Recherche : aucune autre ligne trouvée", oApp.StatusBar.LastText)
            oSearch.Items.Item("1").Click()
            Assert.Equal(1, Choisie())
            ' Searching never closes the dialog.
            Assert.True(SBOTools.FormExists(oSearch.UniqueID))

            ' Fermée par "2" ; rouverte, elle reprend la colonne et la méthode enregistrées
            oSearch.Items.Item("2").Click()
            Assert.False(SBOTools.FormExists(oSearch.UniqueID))
            frmSearch.NewSearch("PARENT_RECH", "g", frmSearch.en_TypeGrid.Grid)
            oSearch = oApp.Forms.Cast(Of SAPbouiCOM.Form)().Last(Function(f) f.TypeEx = "IXVINOR_Search")
            ' The column and method chosen before closing come back from the registry key removed
            ' at the end.
            Assert.Equal({"ItemName", "Like"}, {SBOTools.GetValComboBox(oSearch.UniqueID, "cColUid"), SBOTools.GetValComboBox(oSearch.UniqueID, "cMethode")})
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & Produit & "\Search", False)
        End Try
    End Sub
End Class
