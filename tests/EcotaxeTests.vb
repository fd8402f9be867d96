Imports System.Windows.Forms
Imports LorriNo

''' <summary>Ecotaxe et DEEE/SORECOP (clsEcotaxe, SBOTools.ParamsStdO1, frmEcotaxe*), sur les stand-ins comme une extension.</summary>
Public Class EcotaxeTests

    ''' <summary>Joue l'utilisateur : chaque fenêtre qui s'ouvre passe une fois à pRepond ; une erreur y est gardée et ferme la fenêtre.</summary>
    Private NotInheritable Class Utilisateur
        Implements IDisposable
        Private ReadOnly t As New Timer With {.Interval = 50}
        Private ReadOnly vues As New HashSet(Of Form)
        Public ReadOnly Titres As New List(Of String)
        Public ReadOnly Erreurs As New List(Of String)
        Public Sub New(pRepond As Action(Of Form))
            vues.UnionWith(Application.OpenForms.Cast(Of Form)) ' celles d'avant ne sont pas à lui
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Visible AndAlso vues.Add(f) Then
                                           Titres.Add(f.Text)
                                           f.BeginInvoke(Sub()
                                                             Try
                                                                 pRepond(f)
                                                             Catch ex As Exception
                                                                 Erreurs.Add(f.Text & " : " & ex.Message)
                                                                 f.Close()
                                                             End Try
                                                         End Sub)
                                       End If
                                   Next
                               End Sub
            t.Start()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            t.Stop()
            t.Dispose()
        End Sub
    End Class

    Private Shared Function Ctrl(Of T As Control)(f As Form, pNom As String) As T
        Return CType(f.Controls.Find(pNom, True).Single(), T)
    End Function

    Private Shared Sub Clique(f As Form, pTexte As String)
        Dim tous As Func(Of Control, IEnumerable(Of Control)) = Nothing
        tous = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(tous(x)))
        tous(f).OfType(Of Button).First(Function(x) x.Text = pTexte).PerformClick()
    End Sub

    ''' <summary>L'utilisateur ouvre la liste (événement DropDown ; DroppedDown fait planter Mono sous Xvfb).</summary>
    Private Shared Sub Ouvre(cb As ComboBox)
        GetType(ComboBox).GetMethod("OnDropDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cb, {EventArgs.Empty})
    End Sub

    ''' <summary>L'utilisateur : confirme les métadonnées, ferme les messages, choisit la gestion pGestion (ferme si Nothing)
    ''' et, dans le choix du fret, le fret de pFrets pour le titre de la fenêtre (rien s'il n'y est pas).</summary>
    Private Shared Sub Repond(f As Form, Optional pGestion As String = "Ecotaxe_UDO", Optional pFrets As Dictionary(Of String, String) = Nothing)
        Select Case f.GetType().Name
            Case "frmConfirmeMetaData" : Clique(f, "&Ok")
            Case "frmEcotaxePromptManagement"
                Dim cb As ComboBox = Ctrl(Of ComboBox)(f, "cb_EcotaxeManagement")
                Ouvre(cb)
                If pGestion Is Nothing Then f.Close() : Exit Sub
                cb.SelectedItem = pGestion
                Clique(f, "Valider")
            Case "frmEcotaxe_FretChoice"
                Dim cb As ComboBox = Ctrl(Of ComboBox)(f, "ComboBox1")
                f.Tag = String.Join(",", cb.Items.Cast(Of String))
                If pFrets IsNot Nothing AndAlso pFrets.ContainsKey(f.Text) Then cb.SelectedItem = pFrets(f.Text)
                Clique(f, "OK")
            Case Else : f.Close()
        End Select
    End Sub

    ''' <summary>Lignes d'une requête, colonnes séparées par ":" et lignes par "|".</summary>
    Private Shared Function Lignes(pSql As String) As String
        Dim dt As DataTable = ObsaTix.ADOTools.QueryToDataTable(pSql, SBOTools.ADO.ADOcnSBO, "")
        Return String.Join("|", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))))
    End Function

    ''' <summary>Société de test : frets SAP 1 DEEE, 2 SORECOP, 3 Transport ; pays FR, BE ; clients C1 assujetti et C2 exonéré.</summary>
    Private Shared Sub Societe(pNom As String)
        ConnectAddOn(pNom)
        SBOTools.SQLExec("INSERT INTO OEXD (ExpnsCode, ExpnsName, VatGroupI, VatGroupO) VALUES (1, 'DEEE', 'C1', 'D1'), (2, 'SORECOP', 'C1', 'D1'), (3, 'Transport', 'C2', 'D2')")
        SBOTools.SQLExec("INSERT INTO OCRY (Code, Name) VALUES ('FR', 'France'), ('BE', 'Belgique')")
        SBOTools.SQLExec("INSERT INTO OCRD (CardCode, CardName, CardType, VatStatus, ECVatGroup) VALUES ('C1', 'Client 1', 'C', 'Y', 'X0'), ('C2', 'Client 2', 'C', 'N', 'X1')")
        ' La connexion ADO sur la base de la société, telle que GetADOcnx la laisse (aucun identifiant SQL enregistré ici)
        SBOTools.ADO.ADOcnSBO = New ADODB.Connection With {.ConnectionString = "Provider=SQLNCLI11;Data Source=.;Initial Catalog=" & pNom}
        SBOTools.ADO.ADOcnSBO.Open()
    End Sub

    ''' <summary>Les ZUs OITM.U_OPT1_Ecotaxe1..3 comme les crée la 2e passe sur SQL Server (taille de "@OPT1_ECOTAXE".Code : 50).</summary>
    Private Shared Sub ChampsPasse2()
        For i As Integer = 1 To 3
            Dim md As SAPquadaTec.UserFieldsMD = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.oUserFields)
            md.TableName = "OITM" : md.Name = "OPT1_Ecotaxe" & i : md.Description = "Règle Ecotaxe " & i
            md.Type = SAPquadaTec.BoFieldTypes.db_Alpha : md.Size = 50 : md.LinkedUDO = "OPT1_ECOTAXE"
            Assert.Equal(0, md.Add())
        Next
    End Sub

    ''' <summary>Ancienne gestion DEEE/SORECOP avec ses articles, puis installation de l'Ecotaxe (UDO) aussi loin que va le stand-in.
    ''' Rend les erreurs des deux lancements : la 2e passe, puis (ZUs de la 2e passe créées) les fonctions SQL.</summary>
    Private Shared Function Installe(pNom As String, u As Utilisateur) As Exception()
        Societe(pNom)
        Assert.True(SBOTools.ParamsStdO1.CheckInstall_DEEESORECOP_OR_ECOTAXEV2(False, clsEcotaxe.en_EcotaxeManagement.DEEE_SORECOP_UDT))
        SBOTools.SQLExec("UPDATE OEXD SET U_OPT1_TAX = ExpnsName WHERE ExpnsCode IN (1, 2)")
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName, BWeight1, U_OPT1_DEEE, U_OPT1_SORECOP, U_OPT1_CAP_STOCKAGE) VALUES " &
                         "('TV', 'Télé', 12, 'DEEE03', NULL, NULL), ('USB', 'Clé', 0.1, 'DEEE01', 'SOR01', 8), ('HDD', 'Disque', 0.5, NULL, 'SOR02', 500)")
        Assert.Equal(clsEcotaxe.en_EcotaxeManagement.DEEE_SORECOP_UDT, clsEcotaxe.GetEcotaxeManagementInCompany(SBOTools.SBOcomp))
        Dim ex1 As Exception = Record.Exception(Sub() SBOTools.ParamsStdO1.CheckInstall_DEEESORECOP_OR_ECOTAXEV2(True, clsEcotaxe.en_EcotaxeManagement.None, True))
        ChampsPasse2()
        Dim ex2 As Exception = Record.Exception(Sub() clsEcotaxe.CheckInstall())
        SBOTools.SQLExec("UPDATE OEXD SET U_OPT1_EcoTypeCalc = CASE ExpnsCode WHEN 1 THEN 'P' WHEN 2 THEN 'C' ELSE '-' END")
        Return {ex1, ex2}
    End Function

    <Fact>
    Public Sub InstallMovesTheOldDEEEAndSORECOPRulesIntoTheUDO()
        Using u As New Utilisateur(Sub(f) Repond(f))
            Dim ex() As Exception = Installe("ECO_INSTALL", u)
            ' 1er lancement : TUs/ZUs, UDO et reprise des règles ; la 2e passe lit la taille de Code dans le catalogue SQL Server
            Assert.Contains("(2ème passe)", ex(0).Message)
            Assert.Equal(clsEcotaxe.en_EcotaxeManagement.Ecotaxe_UDO, clsEcotaxe.GetEcotaxeManagementInCompany(SBOTools.SBOcomp))
            Assert.Equal("DEEE01:PAM:1:Fixe:0.02|DEEE02:PAM:1:Fixe:0.1|DEEE03:GEM:1:Unitaire:0.15|SOR01:SORECOP:2:Fixe:0.24|SOR02:SORECOP:2:Unitaire:0.01",
                         Lignes("SELECT e.Code, e.U_Flux, e.U_ExpnsCode, l.U_TypePrix, l.U_MontantS FROM ""@OPT1_ECOTAXE"" e JOIN ""@OPT1_ECOTAXEL"" l ON l.Code = e.Code ORDER BY e.Code"))
            Assert.Equal("Ecotaxe : Appl. en vente:S,B,N", SBOTools.GetUDFDescription("OEXD", "OPT1_EcoAddress") & ":" &
                         Lignes("SELECT FldValue FROM UFD1 u JOIN CUFD c ON c.TableID = u.TableID AND c.FieldID = u.FieldID WHERE c.AliasID = 'OPT1_EcoAddress' ORDER BY IndexID").Replace("|", ","))
            ' 2e lancement : les règles des articles passent dans les ZUs Ecotaxe, puis les fonctions SQL demandent le catalogue SQL Server
            Assert.StartsWith("Erreur lors de l'installation des fonctions SQL : OPT1_Ecotaxe_fnGetUnitPrice_Weight", ex(1).Message)
            Assert.Equal("HDD::SOR02:|TV:DEEE03::|USB:DEEE01:SOR01:", Lignes("SELECT ItemCode, U_OPT1_Ecotaxe1, U_OPT1_Ecotaxe2, U_OPT1_Ecotaxe3 FROM OITM ORDER BY ItemCode"))
            ' La suite de l'installation : les recherches formatées, sur les 9 formulaires et la table des pays
            clsEcotaxe.CheckInstallFMS()
            Assert.Equal("94:61", SBOTools.GetSelect("SELECT COUNT(*) FROM CSHS") & ":" & SBOTools.GetSelect("SELECT COUNT(*) FROM OUQR"))
            Assert.Equal("SELECT ""ExpnsCode"" FROM ""OPT1_Ecotaxe_fnGetExpnsCode""($[$38.1.0], 2, $[RDN12.CountryS], $[RDN12.CountryB], $[ORDN.ObjType]) WHERE $[ORDN.U_OPT1_EcoExclu] <> 'Y'",
                         SBOTools.GetSelect("SELECT QString FROM OUQR WHERE QName = 'ORDN / Fret 2'"))
            Assert.Equal("180:38:115:1|180:38:116:21|180:38:133:115", Lignes("SELECT s.FormID, s.ItemID, s.ColID, s.FieldID FROM CSHS s JOIN OUQR q ON q.IntrnalKey = s.QueryId WHERE q.QName LIKE 'ORDN / Fret%2%' OR (s.FormID = '180' AND s.ColID = '133') ORDER BY s.ColID"))
            Assert.Equal("11005:U_FretSAP|11005:U_Pays", Lignes("SELECT FormID, ColID FROM CSHS WHERE ItemID = '3' ORDER BY ColID"))
            Assert.Empty(u.Erreurs)
        End Using
    End Sub

    <Fact>
    Public Sub FretChoiceLoadsTheStandardRulesOfTheChosenFretOnly_CountryDialogAddsEachPairOnce()
        Dim frets As New Dictionary(Of String, String) From {{"Saisie du fret SAP DEEE", "DEEE"}}
        Dim listes As New List(Of String)
        Using u As New Utilisateur(Sub(f)
                                       Repond(f, Nothing, frets)
                                       If f.Tag IsNot Nothing Then listes.Add(f.Text & "=" & f.Tag.ToString)
                                   End Sub)
            Societe("ECO_DIALOG")
            clsEcotaxe.CheckInstallUMD(1)
            SBOTools.SQLExec("UPDATE OEXD SET U_OPT1_EcoTypeCalc = CASE ExpnsCode WHEN 1 THEN 'P' WHEN 2 THEN 'C' ELSE '-' END")
            clsEcotaxe.CheckInstallUDO()
            ' Sans tables DEEE/SORECOP : l'utilisateur choisit le fret DEEE, aucun pour la SORECOP
            clsEcotaxe.SwitchParams(SBOTools.ADO.ADOcnSBO, 1)
            Assert.Equal({"Saisie du fret SAP DEEE=DEEE,SORECOP", "Saisie du fret SAP SORECOP=DEEE,SORECOP"}, listes)
            Assert.Equal("DEEE01:Petits appareils:1:Fixe:0.02|DEEE02:Petits appareils:1:Fixe:0.1|DEEE03:Gros appareils:1:Unitaire:0.15",
                         Lignes("SELECT e.Code, e.U_Categorie, e.U_ExpnsCode, l.U_TypePrix, l.U_MontantS FROM ""@OPT1_ECOTAXE"" e JOIN ""@OPT1_ECOTAXEL"" l ON l.Code = e.Code ORDER BY e.Code"))
            ' Fenêtre de gestion fermée sans choix : None
            Assert.Equal(clsEcotaxe.en_EcotaxeManagement.None, clsEcotaxe.PromptEcotaxeManagement("ECO_DIALOG"))
            Assert.Empty(u.Erreurs)
        End Using
        ' Pays d'application : SORECOP × {Belgique, France}, deux fois
        For n As Integer = 1 To 2
            Using u As New Utilisateur(Sub(f)
                                           If TypeOf f Is frmEcotaxeFretApplicationCountry Then
                                               Dim lf As CheckedListBox = Ctrl(Of CheckedListBox)(f, "clbFretsSAP")
                                               Dim lp As CheckedListBox = Ctrl(Of CheckedListBox)(f, "clbPays")
                                               listes.Add(String.Join(",", lf.Items.Cast(Of String)) & ";" & String.Join(",", lp.Items.Cast(Of String)))
                                               lf.SetItemChecked(lf.Items.IndexOf("SORECOP"), True)
                                               lp.SetItemChecked(0, True) : lp.SetItemChecked(1, True)
                                               Clique(f, "Appliquer les pays au frets")
                                               f.Close()
                                           Else
                                               listes.Add(f.Text)
                                               f.Close()
                                           End If
                                       End Sub)
                clsEcotaxe.ShowApplicationCountryParams(SBOTools.ADO.ADOcnSBO)
                Assert.Empty(u.Erreurs)
            End Using
        Next
        Assert.Equal("DEEE,SORECOP;Belgique,France", listes(2))
        Assert.Equal("1:1:2:BE|2:2:2:FR", Lignes("SELECT Code, Name, U_FretSAP, U_Pays FROM ""@OPT1_ECOTAXEP"" ORDER BY Code"))
    End Sub

    <Fact>
    Public Sub ComputationsFromTheRulesOfTheCompany()
        Using u As New Utilisateur(Sub(f) Repond(f))
            Installe("ECO_CALC", u)
        End Using
        SBOTools.SQLExec("UPDATE OCRD SET U_OPT1_EcoExclu = CASE CardCode WHEN 'C2' THEN 'Y' ELSE 'N' END")
        ' Anciennes règles (ParamsStdO1) : Fixe = montant, sinon montant × poids (DEEE) ou × capacité (SORECOP)
        Assert.Equal(1.8, SBOTools.ParamsStdO1.GetDEEEPriceForItm("TV"))
        Assert.Equal(0.06, SBOTools.ParamsStdO1.GetDEEEAmountForItm("USB", 3))
        Assert.Equal(10.0, SBOTools.ParamsStdO1.GetSORECOPAmountForItm("HDD", 2))
        Assert.Equal(0.0, SBOTools.ParamsStdO1.GetSORECOPPriceForItm("ZZ"))
        Assert.Equal(2, SBOTools.ParamsStdO1.GetFretCode(SBOTools.ParamsStdO1.en_ParamStdO1Type.SORECOP))
        ' Règles de l'UDO
        Assert.Equal({2, 1, 0}, {clsEcotaxe.GetFretLineNum("USB", 2), clsEcotaxe.GetFretLineNum("USB", 1), clsEcotaxe.GetFretLineNum("HDD", 1)})
        Assert.Equal("1=DEEE|2=SORECOP|3=Transport", String.Join("|", clsEcotaxe.GetFretsSAPList(SBOTools.ADO.ADOcnSBO).Select(Function(k) k.Key & "=" & k.Value)))
        Assert.Equal({True, False}, {clsEcotaxe.CardCodeIsExclude("C2"), clsEcotaxe.CardCodeIsExclude("C1")})
        Assert.Equal({"X1", "C2", "D2", ""}, {clsEcotaxe.GetVatCode("C2"), clsEcotaxe.GetVatCodeFromOEXD("3"), clsEcotaxe.GetVatCodeOFromOEXD("3"), clsEcotaxe.GetVatCodeFromOEXD("x")})
    End Sub

    ''' <summary>Code fret, prix, montant et TVA par fret passent par les fonctions SQL (SQL Server/HANA), que SQLite n'a pas :
    ''' la requête arrive à la base avec toutes les valeurs du formulaire remplacées.</summary>
    <Fact>
    Public Sub FretCodePriceAndFretVatGoThroughTheSqlFunctionsWithEveryFormValueReplaced()
        ConnectAddOn("ECO_FN")
        Dim q As Func(Of Action, String) = Function(a) Assert.ThrowsAny(Of Exception)(a).Message
        Dim m As String = q(Sub() clsEcotaxe.GetFretCode("USB", 2, "FR", "BE", False, 23))
        Assert.Contains("(SELECT ""ExpnsCode"" FROM ""OPT1_Ecotaxe_fnGetExpnsCode""('USB', 2, 'FR', 'BE', '23') WHERE 'N' <> 'Y')", m)
        m = q(Sub() clsEcotaxe.GetAmount("USB", 1, #3/15/2026#, "FR", "FR", True, 4, 17))
        Assert.Contains("(SELECT ""UnitPrice"" * 1 * 1 FROM ""OPT1_Ecotaxe_fnGetUnitPrice""('USB', 1, '20260315', 'FR', 'FR', '17') WHERE 'Y' <> 'Y')", m)
        m = q(Sub() clsEcotaxe.GetVatCode("C1", "USB", 3, "FR", "BE", 13))
        Assert.Contains("FROM ""OPT1_Ecotaxe_fnGetExpnsCode""('USB', 3, 'FR', 'BE', 13) expns INNER join OCRD c ON c.""CardCode""= 'C1' ", m)
    End Sub
End Class
