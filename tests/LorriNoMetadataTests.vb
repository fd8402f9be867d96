Imports LorriNo
Imports System.Windows.Forms

''' <summary>LorriNo : tables et champs utilisateur, installation depuis un .o1umd, objets SQL, requêtes et recherches formatées.</summary>
Public Class LorriNoMetadataTests
    Implements IDisposable

    ''' <summary>
    ''' Shared so that the dialog answerer outlives the call that arms it. It is replaced on each
    ''' arming and cleared in Dispose, so at most one answerer runs at a time.
    ''' </summary>
    Private Shared sAnswer As Timer

    ' Définitions au format que lit UserMetaDataDefinitionsManager.LoadDefs : une ligne TABLE nomme les colonnes des lignes qui suivent.
    Private Const Defs As String =
        "TABLE;TableName;Descr;ObjectType;Archivable" & vbLf &
        "OUTB;IXVINOR_MDT;Table de test;0;N" & vbLf &
        "TABLE;TableID;FieldID;AliasID;Descr;TypeID;SizeID;NotNull" & vbLf &
        "CUFD;@IXVINOR_MDT;0;Statut;Statut;A;1;" & vbLf &
        "CUFD;@IXVINOR_MDT;1;Qte;Quantité;N;11;Y" & vbLf &
        "CUFD;@IXVINOR_MDT;2;Note;Note;M;0;N" & vbLf &
        "TABLE;TableID;FieldID;IndexID;FldValue;Descr" & vbLf &
        "UFD1;@IXVINOR_MDT;0;0;O;Ouvert" & vbLf &
        "UFD1;@IXVINOR_MDT;0;1;C;Clos" & vbLf &
        "TABLE;TableName;KeyId;KeyName;UniqueKey" & vbLf &
        "OUKD;@IXVINOR_MDT;0;IDX_STATUT;N" & vbLf &
        "TABLE;TableName;KeyId;SubKeyId;ColAlias" & vbLf &
        "UKD1;@IXVINOR_MDT;0;0;Statut"

    ''' <summary>Répond à la prochaine fenêtre modale : la confirmation des métadonnées (Ok ou Annuler, on rend les éléments
    ''' qu'elle listait) ou un message (fermé).</summary>
    Private Shared Function AnswerConfirmation(pOk As Boolean, Optional pCount As Integer = 1) As List(Of String)
        ' Returned empty and filled later by the timer's ticks. The caller reads it only after the
        ' call that opened the modal dialog has returned.
        Dim lSeen As New List(Of String)
        ' Stops an answerer left over from an earlier arming whose count was never used up, so it
        ' cannot answer this caller's dialog.
        sAnswer?.Dispose()
        ' A Windows Forms timer ticks on the UI thread's message loop, so it keeps firing while a
        ' modal dialog runs its own loop and blocks the code under test.
        Dim t As New Timer With {.Interval = 100}
        sAnswer = t
        ' Snapshot of the forms already open; only forms opened after arming are answered.
        Dim avant As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        AddHandler t.Tick, Sub()
                               ' Each tick handles at most one new form (see Exit For). With
                               ' pCount 2, the first dialog brings it to 1 and the second to 0,
                               ' which stops the timer; with the default 1, the first dialog stops
                               ' it.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) Not avant.Contains(x)).ToList()
                                   pCount -= 1
                                   If pCount = 0 Then t.Stop()
                                   ' For the metadata confirmation, each ListView row is recorded
                                   ' as its text plus its first sub-item, e.g. "Table
                                   ' IXVINOR_MDT", before the dialog is accepted or cancelled.
                                   If TypeOf f Is frmConfirmeMetaData Then
                                       For Each li As ListViewItem In CType(f.Controls.Find("lvElts", True)(0), ListView).Items
                                           lSeen.Add(li.Text & " " & li.SubItems(1).Text)
                                       Next
                                       If pOk Then f.AcceptButton.PerformClick() Else f.CancelButton.PerformClick()
                                   Else
                                       ' Any other new form, such as a message box, is recorded by
                                       ' its title and closed.
                                       lSeen.Add(f.Text)
                                       f.Close()
                                   End If
                                   Exit For
                               Next
                           End Sub
        t.Start()
        Return lSeen
    End Function

    ''' <summary>
    ''' xUnit disposes each test instance, so a still-running answerer is dropped here instead of
    ''' catching the next test's dialogs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        sAnswer?.Dispose()
        sAnswer = Nothing
    End Sub

    Private Shared Function WriteDefs(pText As String) As String
        ' A GUID in "N" format (32 hex digits, no hyphens) gives each call its own file, so tests
        ' never share or overwrite a definitions file; the folder is expected to exist already.
        Dim f As String = Path.Combine(Path.GetTempPath(), "b1apl-tests", "md_" & Guid.NewGuid.ToString("N") & ".o1umd")
        IO.File.WriteAllText(f, pText, Text.Encoding.UTF8)
        Return f
    End Function

    <Fact>
    Public Sub CheckInstallCreatesTableFieldsValidValuesAndKeyThenFindsNothingToDo()
        ' Connects an add-on session under its own name so the test starts from its own data.
        ConnectAddOn("MD_INSTALL")
        Dim f As String = WriteDefs(Defs)
        Dim lSeen As List(Of String) = AnswerConfirmation(True)
        ' The first install shows a single confirmation line for the new table; its fields, valid
        ' values and key are not listed separately, as the next assert checks.
        Assert.True(SBOTools.CheckInstall(f))
        Assert.Equal({"Table IXVINOR_MDT"}, lSeen.ToArray)
        Assert.Equal("Table de test", SBOTools.GetSelect("SELECT Descr FROM OUTB WHERE TableName='IXVINOR_MDT'"))
        ' Toute valeur autre que N, vide comprise, rend le champ obligatoire.
        Assert.Equal("Y", SBOTools.GetSelect("SELECT ""NotNull"" FROM CUFD WHERE TableID='@IXVINOR_MDT' AND AliasID='Statut'"))
        Assert.Equal("N", SBOTools.GetSelect("SELECT ""NotNull"" FROM CUFD WHERE TableID='@IXVINOR_MDT' AND AliasID='Note'"))
        Assert.Equal("C", SBOTools.GetSelect("SELECT U1.FldValue FROM CUFD C JOIN UFD1 U1 ON U1.TableID=C.TableID AND U1.FieldID=C.FieldID WHERE C.AliasID='Statut' AND U1.Descr='Clos'"))
        Assert.Equal("Statut", SBOTools.GetSelect("SELECT K1.ColAlias FROM OUKD K JOIN UKD1 K1 ON K1.TableName=K.TableName AND K1.KeyId=K.KeyId WHERE K.KeyName='IDX_STATUT'"))
        ' The insert works only if the columns U_Statut and U_Qte were really created.
        SBOTools.SQLExec("INSERT INTO ""@IXVINOR_MDT"" (Code, Name, U_Statut, U_Qte) VALUES ('1', '1', 'O', 3)")

        ' Armed again so that any dialog would be caught; the empty list proves the second run
        ' opened none and returned False because nothing was missing.
        lSeen = AnswerConfirmation(True)
        Assert.False(SBOTools.CheckInstall(f))
        Assert.Empty(lSeen)
    End Sub

    <Fact>
    Public Sub LaterDefinitionsAddOnlyTheMissingFieldsAndKeys()
        ConnectAddOn("MD_AJOUT")
        ' Installs the base definitions first, with no answerer armed, so only the additions can
        ' show up in the later confirmation.
        SBOTools.CheckInstall(WriteDefs(Defs), False, False)
        Dim lSeen As List(Of String) = AnswerConfirmation(True)
        ' The appended TABLE lines redeclare the columns, with EditType and without NotNull, so
        ' each TABLE line resets the layout for the rows after it. The field on OITM has no @
        ' prefix because it targets a system table.
        Assert.True(SBOTools.CheckInstall(WriteDefs(Defs & vbLf &
            "TABLE;TableID;FieldID;AliasID;Descr;TypeID;EditType;SizeID" & vbLf &
            "CUFD;@IXVINOR_MDT;3;Prix;Prix;B;P;0" & vbLf &
            "CUFD;OITM;0;MD_Code;Code MD;A;;10" & vbLf &
            "TABLE;TableName;KeyId;KeyName;UniqueKey" & vbLf &
            "OUKD;@IXVINOR_MDT;1;IDX_PRIX;Y" & vbLf &
            "TABLE;TableName;KeyId;SubKeyId;ColAlias" & vbLf &
            "UKD1;@IXVINOR_MDT;1;0;Prix"), True, False))
        ' The order is fixed: the new index comes first, then the fields in file order. Existing
        ' items of the base definitions are not listed again.
        Assert.Equal({"Index @IXVINOR_MDT.IDX_PRIX", "Champs @IXVINOR_MDT.Prix", "Champs OITM.MD_Code"}, lSeen.ToArray)
        Assert.Equal("B|P", SBOTools.GetSelect("SELECT TypeID || '|' || EditType FROM CUFD WHERE TableID='@IXVINOR_MDT' AND AliasID='Prix'"))
        Assert.True(SBOTools.UDFExists("OITM", "MD_Code"))
        Assert.True(SBOTools.IndexExists("IXVINOR_MDT", "IDX_PRIX"))
        Assert.Equal("Y", SBOTools.GetSelect("SELECT UniqueKey FROM OUKD WHERE KeyName='IDX_PRIX'"))
        ' Succeeds only if U_MD_Code now exists on OITM.
        SBOTools.SQLExec("UPDATE OITM SET U_MD_Code = 'x'")
    End Sub

    <Fact>
    Public Sub RefusedConfirmationCreatesNothing()
        ConnectAddOn("MD_REFUS")
        ' Two dialogs are expected: the confirmation, which is cancelled, and then a message. So
        ' lSeen(0) is the table line and lSeen(1) is the message title.
        Dim lSeen As List(Of String) = AnswerConfirmation(False, 2)
        Assert.False(SBOTools.CheckInstall(WriteDefs(Defs)))
        Assert.Equal(2, lSeen.Count)
        Assert.Equal("Table IXVINOR_MDT", lSeen(0))
        Assert.False(SBOTools.UDTExists("IXVINOR_MDT"))
        ' GetSelect returns "" when the query finds no row, so no field row was written for the
        ' refused table.
        Assert.Equal("", SBOTools.GetSelect("SELECT 1 FROM CUFD WHERE TableID='@IXVINOR_MDT'"))
        ' Le refus a demandé Application.Exit (fin de l'add-on) : la demande est consommée ici, sinon les fenêtres modales
        ' des tests suivants se fermeraient aussitôt.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub CheckInstallWithoutUIApplicationCreatesAndWaitsForNoNotification()
        ' No UI application: CheckInstall must then run without any dialog, so no answerer is
        ' armed.
        SBOTools.SBOapp = Nothing
        SBOTools.SBOcomp = NewDiCompany("MD_SANS_UI")
        Assert.True(SBOTools.CheckInstall(WriteDefs(Defs), False))
        Assert.True(SBOTools.UDTExists("IXVINOR_MDT"))
    End Sub

    <Fact>
    Public Sub ServiceContractsCheckInstallReadsItsFileBesideTheProgram()
        ConnectAddOn("MD_CONTRATS")
        ' Installation refusée : la table manque, la vérification rend False
        AnswerConfirmation(False, 2)
        Assert.False(SBOTools.DI.ServiceContracts.CheckInstall())
        ' Consumes the exit request raised by the refusal, as explained in the earlier refusal
        ' test.
        Application.DoEvents()
        Assert.True(SBOTools.DI.ServiceContracts.CheckInstall(False))
        For Each c As String In {"B1Version", "DraftValue", "FrozenValue", "ApprovedValue", "TerminatedValue"}
            Assert.True(SBOTools.UDFExists("OPT1_CTR_STATUS", c), c)
        Next
        ' MAX over the Y/N flags is "N" only if no field is "Y", so every field of this table is
        ' optional.
        Assert.Equal("N", SBOTools.GetSelect("SELECT MAX(""NotNull"") FROM CUFD WHERE TableID='@OPT1_CTR_STATUS'"))
        ' After the row is changed, a second install must return False and leave U_B1Version at
        ' "1000", which shows that existing data is not overwritten.
        SBOTools.SQLExec("UPDATE ""@OPT1_CTR_STATUS"" SET U_B1Version='1000', U_DraftValue=2")
        Assert.False(SBOTools.DI.ServiceContracts.CheckInstall(False))
        Assert.Equal("1000", SBOTools.GetSelect("SELECT U_B1Version FROM ""@OPT1_CTR_STATUS"" WHERE Code='1'"))
    End Sub

    <Fact>
    Public Sub UserTableFieldAndIndexHelpers()
        ConnectAddOn("MD_OUTILS")
        Assert.True(SBOTools.CheckInstall(WriteDefs(Defs), False, False))
        ' Table names match regardless of case.
        Assert.True(SBOTools.UDTExists("ixvinor_mdt"))
        Assert.False(SBOTools.UDTExists("IXVINOR_AUTRE"))
        Assert.True(SBOTools.UDFExists(SBOTools.SBOcomp.UserTables.Item("IXVINOR_MDT"), "Statut"))
        Assert.False(SBOTools.UDFExists(SBOTools.SBOcomp.UserTables.Item("IXVINOR_MDT"), "Autre"))
        ' Field names are accepted with or without the U_ prefix and regardless of case.
        Assert.True(SBOTools.UDFExists("IXVINOR_MDT", "u_qte"))
        ' Valid-value lookup ignores case: "c" matches the stored "C".
        Assert.True(SBOTools.ValidValueExists("IXVINOR_MDT", "Statut", "c"))
        Assert.False(SBOTools.ValidValueExists("IXVINOR_MDT", "Statut", "X"))
        Assert.True(SBOTools.IndexExists("IXVINOR_MDT", "IDX_STATUT"))
        ' The column list is split on commas and trimmed: "Statut, Qte" is stored as two UKD1
        ' rows, which GROUP_CONCAT joins as "Statut,Qte". A return of 0 means success.
        Assert.Equal(0, SBOTools.CreateIndex("@IXVINOR_MDT", "IDX_SQ", "Statut, Qte", True))
        Assert.Equal("Statut,Qte", SBOTools.GetSelect("SELECT GROUP_CONCAT(ColAlias) FROM UKD1 WHERE TableName='@IXVINOR_MDT' AND KeyId=(SELECT KeyId FROM OUKD WHERE KeyName='IDX_SQ')"))
        Assert.True(SBOTools.IndexExists("IXVINOR_MDT", "IDX_SQ"))
        ' Un champ que la table n'a pas : l'index est refusé et l'erreur le nomme
        Assert.NotEqual(0, SBOTools.CreateIndex("@IXVINOR_MDT", "IDX_ABS", "Absent"))
        Assert.Contains("U_Absent", SBOTools.SBOcomp.GetLastErrorDescription())
        Assert.False(SBOTools.IndexExists("IXVINOR_MDT", "IDX_ABS"))

        Assert.Equal(0, SBOTools.RenameUDT("IXVINOR_MDT", "Table renommée"))
        Assert.Equal("Table renommée", SBOTools.GetUDTDescription("IXVINOR_MDT"))
        Assert.Equal("Quantité", SBOTools.GetUDFDescription("IXVINOR_MDT", "U_Qte"))
        ' The size comes from SizeID 1 in the definitions.
        Assert.Equal(1, SBOTools.GetUDFSize("IXVINOR_MDT", "Statut"))
        ' FieldID follows the definition rows: Statut is 0 and Qte is 1. -1 means the field is not
        ' found.
        Assert.Equal(1, SBOTools.GetFieldID("IXVINOR_MDT", "Qte"))
        Assert.Equal(-1, SBOTools.GetFieldID("IXVINOR_MDT", "Autre"))
        Assert.Equal(0, SBOTools.RenameUDF("IXVINOR_MDT", "Qte", "Quantité livrée"))
        Assert.Equal("Quantité livrée", SBOTools.GetUDFDescription("IXVINOR_MDT", "Qte"))
        Assert.Equal(0, SBOTools.ResizeUDF("IXVINOR_MDT", "Statut", 2))
        Assert.Equal("2", SBOTools.GetSelect("SELECT EditSize FROM CUFD WHERE TableID='@IXVINOR_MDT' AND AliasID='Statut'"))
        ' Resizing the field keeps its existing valid values.
        Assert.True(SBOTools.ValidValueExists("IXVINOR_MDT", "Statut", "O"))

        Dim lSeen As List(Of String) = AnswerConfirmation(True)
        ' Adding a valid value asks for confirmation once. The second call with the same value
        ' returns False, and the timer has already stopped after the first dialog.
        Assert.True(SBOTools.DI.UserFields.AddValidValue("@IXVINOR_MDT", "Statut", "A", "Annulé"))
        Assert.Single(lSeen)
        Assert.False(SBOTools.DI.UserFields.AddValidValue("@IXVINOR_MDT", "Statut", "A", "Annulé"))
        Assert.Equal("Annulé", SBOTools.DI.UserFields.GetValidValues("@IXVINOR_MDT", "Statut")("A"))
        ' Three values: O and C from the definitions plus the added A.
        Assert.Equal(3, SBOTools.DI.UserFields.GetValidValues("@IXVINOR_MDT", "Statut").Count)

        SBOTools.DI.UserFields.Remove("@IXVINOR_MDT", "Note")
        Assert.False(SBOTools.UDFExists("IXVINOR_MDT", "Note"))
        ' Removing the table also removes its remaining field rows, as the empty CUFD query shows.
        Assert.Equal(0, SBOTools.RemoveUDT("IXVINOR_MDT"))
        Assert.False(SBOTools.UDTExists("IXVINOR_MDT"))
        Assert.Equal("", SBOTools.GetSelect("SELECT 1 FROM CUFD WHERE TableID='@IXVINOR_MDT'"))
    End Sub

    <Fact>
    Public Sub Opt1TablesGetTheirAtPrefixInEveryHelper()
        ConnectAddOn("MD_OPT1")
        ' Same definitions under an OPT1_ table name: helpers called without "@" must still find
        ' the "@OPT1_MDT" rows, as the direct CUFD query below confirms.
        SBOTools.CheckInstall(WriteDefs(Defs.Replace("IXVINOR_MDT", "OPT1_MDT")), False, False)
        Assert.True(SBOTools.UDFExists("opt1_mdt", "Qte"))
        Assert.True(SBOTools.ValidValueExists("OPT1_MDT", "Statut", "C"))
        Assert.Equal(1, SBOTools.GetUDFSize("OPT1_MDT", "Statut"))
        Assert.Equal(1, SBOTools.GetFieldID("OPT1_MDT", "Qte"))
        Assert.Equal(0, SBOTools.RenameUDF("OPT1_MDT", "Qte", "Autre libellé"))
        Assert.Equal("Autre libellé", SBOTools.GetUDFDescription("OPT1_MDT", "Qte"))
        Assert.Equal(0, SBOTools.ResizeUDF("OPT1_MDT", "Statut", 2))
        Assert.Equal("2", SBOTools.GetSelect("SELECT EditSize FROM CUFD WHERE TableID='@OPT1_MDT' AND AliasID='Statut'"))
        Assert.Equal(0, SBOTools.RemoveUDF("OPT1_MDT", "Note"))
        Assert.False(SBOTools.UDFExists("OPT1_MDT", "Note"))
    End Sub

    <Fact>
    Public Sub AdoConnectionFromTheDICompanyCountsAndExportsQueriesUsingAnObject()
        ConnectAddOn("MD_ADO")
        ' Resetting the cached connection makes GetADOcnx build a new one from the DI company and
        ' store it, which Assert.Same checks.
        SBOTools.SBOcomp.UseTrusted = True
        SBOTools.ADO.ADOcnSBO = Nothing
        Try
            SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName) VALUES ('A1', 'Un'), ('A2', 'Deux')")
            Dim cn As ADODB.Connection = SBOTools.GetADOcnx()
            Assert.Same(cn, SBOTools.ADO.ADOcnSBO)
            Dim rs As New ADODB.Recordset
            rs.Open("SELECT * FROM OITM", cn)
            ' The count covers exactly the two rows inserted above.
            Assert.Equal(2, SBOTools.ADO.GetRecordCount(rs))
            rs.Close()

            ' With only category, name and query, a query is saved but not attached to any form.
            ' Only the first query refers to MD_VUE.
            Assert.Equal(0, SBOTools.CheckFormatedSearch("MD", "Vue", "SELECT * FROM MD_VUE T0"))
            Assert.Equal(0, SBOTools.CheckFormatedSearch("MD", "Autre", "SELECT * FROM OITM"))
            Dim f As String = Path.Combine(Path.GetTempPath(), "b1apl-tests", "md_ado_export.sql")
            ' Clears any export left by an earlier run, so the text read below comes from this
            ' call.
            IO.File.Delete(f)
            ' La partie « champs » lit le catalogue de SQL Server (sys.databases) : elle ne va pas au bout sur SQLite.
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() SBOTools.ADO.ExportParamsUsedBySQLObjects({"MD_VUE"}, f))
            Assert.Contains("sys", ex.Message & ex.InnerException?.Message)
            ' The query part is written before the failure, so the file holds the query that uses
            ' MD_VUE and not the one that does not.
            Dim lText As String = IO.File.ReadAllText(f)
            Assert.Contains("Requête : Vue" & vbCrLf & "SELECT * FROM MD_VUE T0", lText)
            Assert.DoesNotContain("Autre", lText)
        Finally
            ' Clears the cached connection so later tests do not reuse this trusted one.
            SBOTools.ADO.ADOcnSBO = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub CheckFormatedSearchCreatesCategoryQueryAndAttachmentThenExecuteUserQueryRunsItsMenu()
        ConnectAddOn("MD_REQUETES")
        ' The last four arguments become CSHS FormID, ItemID, ColID and FieldID. The row stores
        ' Action Q, ByField N and Refresh Y.
        Assert.Equal(0, SBOTools.UI.UserQueries.CheckFormatedSearch("MD Requêtes", "Articles", "SELECT ItemCode FROM OITM", "139", "38", "1", "3"))
        Dim lKey As String = SBOTools.GetSelect("SELECT IntrnalKey FROM OUQR Q JOIN OQCN C ON C.CategoryId=Q.QCategory WHERE C.CatName='MD Requêtes' AND Q.QName='Articles'")
        Assert.NotEqual("", lKey)
        Assert.Equal(lKey & "|Q|N|Y|3", SBOTools.GetSelect("SELECT QueryId || '|' || Action || '|' || ByField || '|' || Refresh || '|' || FieldID FROM CSHS WHERE FormID='139' AND ItemID='38' AND ColID='1'"))
        ' With the final True, the existing query's text is replaced in place. The counts 1|1|1
        ' then show that no second category, query or attachment was created.
        Assert.Equal(0, SBOTools.CheckFormatedSearch("MD Requêtes", "Articles", "SELECT ItemName FROM OITM", "139", "38", "1", Nothing, True))
        Assert.Equal("SELECT ItemName FROM OITM", SBOTools.GetSelect("SELECT QString FROM OUQR WHERE IntrnalKey=" & lKey))
        Assert.Equal("1|1|1", SBOTools.GetSelect("SELECT (SELECT COUNT(*) FROM OQCN) || '|' || (SELECT COUNT(*) FROM OUQR) || '|' || (SELECT COUNT(*) FROM CSHS)"))

        ' Le client range les requêtes utilisateur sous le menu 53248, une entrée par catégorie.
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        oApp.Menus.AddEx(New SAPbouiCOM.MenuCreationParams With {.UniqueID = "53248", .String = "Requêtes utilisateur", .Type = SAPbouiCOM.BoMenuType.mt_POPUP})
        oApp.Menus.Item("53248").SubMenus.AddEx(New SAPbouiCOM.MenuCreationParams With {.UniqueID = "MD_CAT", .String = "MD Requêtes", .Type = SAPbouiCOM.BoMenuType.mt_POPUP})
        oApp.Menus.Item("MD_CAT").SubMenus.AddEx(New SAPbouiCOM.MenuCreationParams With {.UniqueID = "MD_Q1", .String = "Articles", .Type = SAPbouiCOM.BoMenuType.mt_STRING})
        Dim lRun As New List(Of String)
        ' Records only the after-action event, so each run counts once.
        Dim h As SAPbouiCOM.MenuEventHandler = Sub(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef pBubble As Boolean)
                                                   If Not pVal.BeforeAction Then lRun.Add(pVal.MenuUID)
                                               End Sub
        AddHandler oApp.MenuEvent, h
        Try
            ' Category and query names match regardless of case. Each call fires the query's menu
            ' entry, MD_Q1.
            SBOTools.ExecuteUserQuery("md requêtes", "ARTICLES")
            SBOTools.ExecuteUserQuery("md requêtes", "ARTICLES")
            Assert.Equal({"MD_Q1", "MD_Q1"}, lRun.ToArray)
            ' An unknown query or an unknown category throws instead of doing nothing.
            Assert.Throws(Of Exception)(Sub() SBOTools.ExecuteUserQuery("MD Requêtes", "Inconnue"))
            Assert.Throws(Of Exception)(Sub() SBOTools.ExecuteUserQuery("Inconnue", "Articles"))
        Finally
            ' Removed in Finally so the handler does not keep recording in later tests.
            RemoveHandler oApp.MenuEvent, h
        End Try
    End Sub

    <Fact>
    Public Sub UserTableFormsAndHeaderFieldsInFormattedSearches()
        ConnectAddOn("MD_FORMTABLE")
        SBOTools.CheckInstall(WriteDefs(Defs), False, False)
        ' A user table's form is 11000 plus its TblNum; for TblNum 1 this gives "11001".
        Dim lForm As String = (11000 + CInt(SBOTools.GetSelect("SELECT TblNum FROM OUTB WHERE TableName='IXVINOR_MDT'"))).ToString
        ' Table utilisateur : formulaire 11000+TblNum, l'item donné devient la colonne de la matrice « 3 ».
        Assert.Equal(0, SBOTools.CheckFormatedSearch("MD", "Statuts", "SELECT 'O'", "@IXVINOR_MDT", "U_Statut"))
        Assert.Equal("Statuts", SBOTools.UI.UserQueries.GetAssignedFormatedSearchName(lForm, "3", "U_Statut"))
        ' A user table that does not exist gives no form number, so the call throws.
        Assert.Throws(Of Exception)(Sub() SBOTools.CheckFormatedSearch("MD", "Statuts", "SELECT 'O'", "@IXVINOR_AUTRE", "U_Statut"))
        ' AssignFormatedSearch : champ d'en-tête (colonne -1), puis le rattachement existant mis à jour sur place.
        Assert.Equal(0, SBOTools.UI.UserQueries.AssignFormatedSearch("Statuts", "150", "5"))
        Assert.Equal("Statuts", SBOTools.UI.UserQueries.GetAssignedFormatedSearchName("150", "5"))
        ' The existing attachment on this form, matrix and column is updated in place with FieldID
        ' U_Qte. The count stays at 2: the header row and this one.
        Assert.Equal(0, SBOTools.UI.UserQueries.AssignFormatedSearch("Statuts", lForm, "3", "U_Statut", "U_Qte"))
        Assert.Equal("2", SBOTools.GetSelect("SELECT COUNT(*) FROM CSHS"))
        Assert.Equal("U_Qte", SBOTools.GetSelect("SELECT FieldID FROM CSHS WHERE FormID='" & lForm & "'"))
        ' An unknown query name returns -1 instead of throwing.
        Assert.Equal(-1, SBOTools.UI.UserQueries.AssignFormatedSearch("Inconnue", "150", "5"))
    End Sub

End Class
