Imports System.Windows.Forms
Imports LorriNo

''' <summary>LorriNo : démarrage d'une extension, identifiants et connexions, log, messages, transactions, SQL par DI.</summary>
Public Class LorriNoConnectTests
    Implements IDisposable

    ' Chaîne de connexion que le client SAP passe en premier argument à l'extension (ici celle du SDK).
    Private Const CnxClient As String = "0030002C0030002C00530041005000420044005F00440061007400650076002C0050004C006F006D0056004900490056"

    ''' <summary>
    ''' xUnit disposes the test class instance after each test, so this puts SBOTools' shared static
    ''' settings back to their defaults. The settings reset are the save mode, file and database
    ''' logging, the transaction flag, the buffered log entries, the HANA flag, the database type
    ''' variable and the current UI application. Without it, a setting or buffered entry left by one
    ''' test would change how the next one connects or logs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Local_Registre
        SBOTools.LogInFile = False : SBOTools.LogInDB = False : SBOTools.LogFile = Nothing
        SBOTools.LogLevel = 0 : SBOTools.LogAutoType = SBOTools.EnumLogType.LogNone
        SBOTools.InTransaction = False
        ' Entries buffered while a transaction is open are kept here (see
        ' DatabaseLog_WaitsForTheEndOfTheTransaction), and another test's count would include
        ' them.
        SBOTools.logs.Clear()
        SBOTools.IsB1HVersion = False
        ' Setting an environment variable to Nothing removes it from the process, so later Connect
        ' calls no longer see the HANA client context set by the compatibility test.
        Environment.SetEnvironmentVariable("SAPBOUICOM_DBTYPE", Nothing)
        SAPbouiCOM.Application.Current = Nothing
    End Sub

    ''' <summary>Joue l'utilisateur : chaque fenêtre ouverte pendant pAction passe par pRepond ; rend les titres vus.</summary>
    Private Shared Function AvecDialogues(pAction As Action, pRepond As Action(Of Form), Optional pVues As List(Of String) = Nothing) As List(Of String)
        ' The caller may pass its own list, because when pAction throws the function never
        ' returns. Assert.ThrowsAny then leaves only that list to inspect.
        Dim vues As List(Of String) = If(pVues, New List(Of String))
        ' Snapshot of the forms already open, so that only windows raised by pAction are counted
        ' and answered.
        Dim avant As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        ' A WinForms Timer ticks through the UI message loop. A modal dialog opened by pAction
        ' pumps that loop, so Tick runs while the dialog waits and can answer it. Leaving the
        ' Using block disposes the timer, which stops the ticks even when pAction throws.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ' The list is copied because pRepond may close a form, which
                                   ' would change OpenForms during the enumeration.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       ' In a single-line If, both statements after the colon
                                       ' depend on the condition. A form that pRepond leaves open
                                       ' would be recorded and answered again on the next tick,
                                       ' 100 ms later.
                                       If f.Visible AndAlso Not avant.Contains(f) Then vues.Add(f.Text) : pRepond(f)
                                   Next
                               End Sub
            t.Start()
            ' pAction runs on this thread; any exception it raises propagates after the timer is
            ' disposed.
            pAction()
        End Using
        Return vues
    End Function

    ''' <summary>Remplit AskSqlCon comme l'utilisateur et valide.</summary>
    Private Shared Sub Saisit(f As Form, pLogin As String, pPass As String)
        ' searchAllChildren True also finds controls inside nested containers. Index (0) throws if
        ' the dialog has no control with that name.
        f.Controls.Find("tSQLLogin", True)(0).Text = pLogin
        f.Controls.Find("tSqlPass", True)(0).Text = pPass
        ' Validating through AcceptButton behaves as pressing Enter in the dialog.
        f.AcceptButton.PerformClick()
    End Sub

    <Fact>
    Public Sub AddOnStartsAsTheClientStartsIt()
        ' The company is prepared and released first, so the DI connection checked below has to be
        ' made by SBOTools.Connect. SAPBOUICOM_COMPANYDB names the company the client context
        ' reports.
        NewDiCompany("CNX_DEMARRE").Disconnect()
        Environment.SetEnvironmentVariable("SAPBOUICOM_COMPANYDB", "CNX_DEMARRE")
        SAPbouiCOM.Application.Current = Nothing
        Dim args As String() = {CnxClient}

        ' Sub Main de l'extension (README) ; args(0) : la chaîne de connexion que le client SAP passe à l'extension
        If Not SBOTools.Connect(args(0)) Then Throw New Exception(SBOTools.LastErrorString)
        SBOTools.StatusBarSetText("Extension connectée à " & SBOTools.SBOcomp.CompanyDB)
        Console.WriteLine(SBOTools.SBOapp.StatusBar.LastText)

        Assert.True(SBOTools.SBOcomp.Connected)
        ' Assert.Same checks reference identity: UI.SBOApp and SBOforms are the same objects as
        ' SBOapp and its Forms, not copies.
        Assert.Same(SBOTools.SBOapp, SBOTools.UI.SBOApp)
        Assert.Same(SBOTools.SBOapp.Forms, SBOTools.SBOforms)
        Assert.False(SBOTools.IsB1HVersion)
        Assert.Equal("Extension connectée à CNX_DEMARRE", SBOTools.SBOapp.StatusBar.LastText)

        ' ConnectOnlyUI attaches the UI application but leaves SBOcomp at Nothing, dropping the DI
        ' company set by the previous Connect.
        Assert.True(SBOTools.ConnectOnlyUI(args(0)))
        Assert.Null(SBOTools.SBOcomp)
        Assert.Same(SBOTools.SBOapp, SBOTools.UI.SBOApp)
    End Sub

    <Fact>
    Public Sub Connect_CompatibilityModeLogsInFromTheClientContextAndReportsAMissingCompany()
        NewDiCompany("CNX_HANA").Disconnect()
        Environment.SetEnvironmentVariable("SAPBOUICOM_COMPANYDB", "CNX_HANA")
        ' A HANA database type in the client context makes the compatibility-mode Connect set
        ' IsB1HVersion to True.
        Environment.SetEnvironmentVariable("SAPBOUICOM_DBTYPE", "dst_HANADB")
        SAPbouiCOM.Application.Current = Nothing
        Assert.True(SBOTools.Connect(CnxClient, True), SBOTools.LastErrorString)
        Assert.Equal("CNX_HANA", SBOTools.SBOcomp.CompanyDB)
        Assert.True(SBOTools.IsB1HVersion)

        ' Pointing the client context at a company that was never created makes both connection
        ' modes fail with a message naming that company.
        Environment.SetEnvironmentVariable("SAPBOUICOM_COMPANYDB", "CNX_ABSENTE")
        Assert.False(SBOTools.Connect(CnxClient, True))
        Assert.Equal("SBOTools.Connect", SBOTools.LastErrorSource)
        Assert.Contains("CNX_ABSENTE", SBOTools.LastErrorString)
        ' Emptying LastErrorString proves that the next failure writes its own message, so the
        ' check does not match the text left over from the failure above.
        SBOTools.LastErrorString = ""
        SAPbouiCOM.Application.Current = Nothing
        Assert.False(SBOTools.Connect(CnxClient))
        Assert.Contains("CNX_ABSENTE", SBOTools.LastErrorString)
    End Sub

    <Fact>
    Public Sub ConnectSboAlt_AsksOnceThenLogsInWithTheStoredCredentials()
        ConnectAddOn("CNX_ALT")
        SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Database
        SBOTools.SQLLogin = "sa" : SBOTools.SQLPassword = "mdpsql"

        ' Société neuve : la table des connexions alternatives est créée au premier appel
        Dim vues = AvecDialogues(Sub() SBOTools.ConnectSboAlt("CNX"), Sub(f) Saisit(f, "alt", "secret"))
        ' The first call finds no stored row for CNX, so exactly one dialog appears, titled with
        ' the code; Saisit answers it with alt/secret.
        Assert.Equal({"Connexion alternative pour CNX"}, vues)
        Dim oAlt As SAPquadaTec.Company = SBOTools.SBOcomp_Alt
        Assert.True(oAlt.Connected)
        ' The alternate company takes its CompanyDB from the current company, its SAP user and
        ' password from the dialog, and its database credentials from SQLLogin and SQLPassword.
        Assert.Equal({"CNX_ALT", "alt", "secret", "sa", "mdpsql"}, {oAlt.CompanyDB, oAlt.UserName, oAlt.Password, oAlt.DbUserName, oAlt.DbPassword})
        Dim sStocke As String = SBOTools.GetSelect("SELECT ""U_PassSAP"" FROM ""@IXVINOR_SBOTALTCNXPRM"" WHERE ""Code""='CNX'")
        ' The stored password is non-empty but differs from the typed one, so it is not kept as
        ' typed.
        Assert.NotEqual("", sStocke) : Assert.NotEqual("secret", sStocke)

        ' The second call must raise no dialog, because the responder would close any window and
        ' the list must stay empty; the credentials come from the row written by the first call.
        Assert.Empty(AvecDialogues(Sub() SBOTools.ConnectSboAlt("CNX"), Sub(f) f.Close()))
        ' Each call builds a new Company object instead of reusing the previous one; the new one
        ' is connected with the stored user.
        Assert.NotSame(oAlt, SBOTools.SBOcomp_Alt)
        Assert.True(SBOTools.SBOcomp_Alt.Connected)
        Assert.Equal("alt", SBOTools.SBOcomp_Alt.UserName)
    End Sub

    <Fact>
    Public Sub CredentialsKeptInTheCompanyTableOpenAdoOnTheCompanyFile()
        ConnectAddOn("CNX_IDENT")
        ' The row is written through SBOTools so that reading it back over ADO proves ADO opened
        ' the same company database.
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName) VALUES ('A1', 'Article 1')")
        SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Database
        SBOTools.SQLLogin = "sa" : SBOTools.SQLPassword = "mdpsql"
        ' The value in the company table is not the clear password, yet the SQLPassword property
        ' returns the clear text, so reading decodes what writing transformed.
        Assert.NotEqual("mdpsql", SBOTools.GetSelect("SELECT ""U_SQLPass"" FROM ""@IXVINOR_SBOTSQL"""))
        Assert.Equal("mdpsql", SBOTools.SQLPassword)
        ' Both strings are built from SQLLogin, SQLPassword and the company name as Initial
        ' Catalog, here giving the same text.
        Assert.Equal("Provider=SQLNCLI11;Data Source=localhost;User ID=sa;Password=mdpsql;Initial Catalog=CNX_IDENT", SBOTools.GetConnectionString())
        Assert.Equal("Provider=SQLNCLI11;Data Source=localhost;User ID=sa;Password=mdpsql;Initial Catalog=CNX_IDENT", SBOTools.GetConnectionStringOLEDB())

        Dim cn As ADODB.Connection = SBOTools.GetADOcnx()
        ' GetADOcnx keeps the connection it opens in ADO.ADOcnSBO and returns that same object.
        Assert.Same(cn, SBOTools.ADO.ADOcnSBO)
        Assert.Equal("Article 1", cn.Execute("SELECT ItemName FROM OITM WHERE ItemCode = 'A1'").Fields(0).Value)
    End Sub

    ''' <summary>Relève les identifiants SQL de LorriNo dans le registre (HKCU, HKLM) et rend de quoi les remettre.</summary>
    Private Shared Function ReleveRegistre() As Action
        ' Each tuple holds a hive, a value name and the value found there. It holds Nothing when
        ' the key or value is absent, because ?. yields Nothing when OpenSubKey returns Nothing.
        Dim vals As New List(Of Tuple(Of Microsoft.Win32.RegistryKey, String, Object))
        For Each k In {Microsoft.Win32.Registry.CurrentUser, Microsoft.Win32.Registry.LocalMachine}
            Using c = k.OpenSubKey("Software\LorriNo\AuthSQL")
                For Each n In {"User", "Password"}
                    vals.Add(Tuple.Create(k, n, c?.GetValue(n)))
                Next
            End Using
        Next
        ' The restoring action reopens or creates the key. It deletes values that did not exist
        ' before, with False meaning no error if already absent, and rewrites the others.
        Return Sub()
                   For Each v In vals
                       Using c = v.Item1.CreateSubKey("Software\LorriNo\AuthSQL")
                           If v.Item3 Is Nothing Then c.DeleteValue(v.Item2, False) Else c.SetValue(v.Item2, v.Item3)
                       End Using
                   Next
               End Sub
    End Function

    <Fact>
    Public Sub SQLLogin_EachRegistryModeKeepsItsOwnValuesAndThePasswordEncrypted()
        ConnectAddOn("CNX_REGISTRE")
        Dim remet As Action = ReleveRegistre()
        Try
            ' Each mode writes values that carry its own name, for example uLocal_Registre and
            ' pLocal_Registre. Reading them back shows that the two modes use separate storage and
            ' one mode does not overwrite the other.
            For Each mode In {SBOTools.enSQLSaveMode.Local_Registre, SBOTools.enSQLSaveMode.Global_Registre}
                SBOTools.SQLSaveMode = mode
                SBOTools.SQLLogin = "u" & mode.ToString() : SBOTools.SQLPassword = "p" & mode.ToString()
            Next
            For Each mode In {SBOTools.enSQLSaveMode.Local_Registre, SBOTools.enSQLSaveMode.Global_Registre}
                SBOTools.SQLSaveMode = mode
                Assert.Equal({"u" & mode.ToString(), "p" & mode.ToString()}, {SBOTools.SQLLogin, SBOTools.SQLPassword})
            Next
            ' The raw registry value under HKCU differs from the clear password, so the registry
            ' never holds it as typed.
            Assert.NotEqual("pLocal_Registre", Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\LorriNo\AuthSQL").GetValue("Password"))
            ' Auto : la table vide laisse lire l'ancien registre ; ce que l'utilisateur saisit ensuite est relu
            SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Auto
            ' With an empty company table, Auto still returns the Local_Registre values written
            ' above, and afterwards returns what is assigned to it.
            Assert.Equal({"uLocal_Registre", "pLocal_Registre"}, {SBOTools.SQLLogin, SBOTools.SQLPassword})
            SBOTools.SQLLogin = "uAuto" : SBOTools.SQLPassword = "pAuto"
            Assert.Equal({"uAuto", "pAuto"}, {SBOTools.SQLLogin, SBOTools.SQLPassword})
        Finally
            remet()
        End Try
    End Sub

    <Fact>
    Public Sub FailedConnection_TriesEveryStoredSourceThenAsksOnceAndThrowsWithTheModeRestored()
        ConnectAddOn("CNX_ECHEC")
        Dim remet As Action = ReleveRegistre()
        Try
            ' A login stored globally and credentials stored in the company give the getters
            ' several sources to try. The company name then points to a database that does not
            ' exist, so every attempt fails.
            SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Global_Registre
            SBOTools.SQLLogin = "sa"
            SBOTools.SQLSaveMode = SBOTools.enSQLSaveMode.Database
            SBOTools.SQLLogin = "sa" : SBOTools.SQLPassword = "mdpsql"
            SBOTools.SBOcomp.CompanyDB = "CNX_ABSENTE"
            ' The three connection getters are checked in turn against the same failing setup.
            For Each connexion As Action In {Sub() SBOTools.GetADOcnx(), Sub() SBOTools.GetADONETcnx(New Odbc.OdbcConnection), Sub() SBOTools.GetADONETODBCcnx()}
                Dim vues As New List(Of String)
                ' The responder cancels the dialog. vues is supplied because ThrowsAny discards
                ' the helper's result. Each getter must ask exactly once before throwing.
                Assert.ThrowsAny(Of Exception)(Sub() AvecDialogues(connexion, Sub(f) f.CancelButton.PerformClick(), vues))
                Assert.Equal({"Définir la connexion SQL"}, vues)
                ' Even after trying other sources, each getter leaves SQLSaveMode as it was before
                ' the call.
                Assert.Equal(SBOTools.enSQLSaveMode.Database, SBOTools.SQLSaveMode)
            Next
        Finally
            remet()
        End Try
    End Sub

    <Fact>
    Public Sub ReadingConnection_UsesTheTableItsCreatorMakes()
        ConnectAddOn("CNX_LECTURE")
        ' The init call reports success; before any row is inserted, GetReadingCnxString returns
        ' Nothing for the code.
        Assert.True(SBOTools.initIXVINOR_SBO_READPARAMS())
        Assert.Null(SBOTools.GetReadingCnxString("CNX"))
        ' The password is stored encrypted with a key hashed from the code. GetReadingCnxString
        ' returns it in clear below, so reading uses the same key.
        Dim sMdp As String = ObsaTix.Objets.StrCrypt("mdphana", ObsaTix.Objets.MD5("CNX" & "K" & ChrW(168) & ".", False))
        SBOTools.SQLExec("INSERT INTO ""@IXVINOR_SBO_READPARAMS"" (Code, Name, U_Active, U_Server, U_Port, U_Login, U_Password) VALUES ('CNX', 'CNX', 'N', 'hana', '30015', 'SYSTEM', '" & sMdp & "')")
        ' The ODBC string combines login, decrypted password, server:port and the current company
        ' as DATABASE, even though U_Active is 'N'.
        Assert.Equal("DRIVER={HDBODBC32};UID=SYSTEM;PWD=mdphana;SERVERNODE=hana:30015;DATABASE=CNX_LECTURE", SBOTools.GetReadingCnxString("CNX"))
        ' For this row no connection object is returned.
        Assert.Null(SBOTools.GetReadingCnx("CNX"))
    End Sub

    <Fact>
    Public Sub LogFileStatusBarAndMessageBox()
        ConnectAddOn("CNX_JOURNAL")
        Dim sLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "b1apl-tests", "CNX_JOURNAL.log")
        IO.File.Delete(sLog)
        ' LogLevel 1 keeps entries up to level 1: AddLog's default passes and level 3 is dropped.
        ' LogAutoType WarningAndError copies status bar warnings and errors to the log, but not
        ' successes.
        SBOTools.LogFile = sLog : SBOTools.LogInFile = True : SBOTools.LogLevel = 1
        SBOTools.LogAutoType = SBOTools.EnumLogType.LogWarningAndError

        ' Expected log for these calls: ligne-erreur (level 0, type -1), barre-attention (level 1,
        ' smt_Warning) and barre-erreur (level 0, smt_Error), which makes three lines.
        ' ligne-detail and barre-succes are absent.
        SBOTools.AddLog("ligne-erreur")
        SBOTools.AddLog("ligne-detail", 3)
        SBOTools.StatusBarSetText("barre-attention", , SAPbouiCOM.BoStatusBarMessageType.smt_Warning)
        Assert.Equal("barre-attention", SBOTools.SBOapp.StatusBar.LastText)
        SBOTools.StatusBarSetText("barre-succes")
        Assert.Equal("barre-succes", SBOTools.SBOapp.StatusBar.LastText)
        ' Without an explicit type, SetStatusBarMessage shows an error.
        SBOTools.SetStatusBarMessage("barre-erreur")
        Assert.Equal(SAPbouiCOM.BoStatusBarMessageType.smt_Error, SBOTools.SBOapp.StatusBar.LastType)

        Dim lignes As String() = IO.File.ReadAllLines(sLog)
        Assert.Equal(3, lignes.Length)
        ' Line layout: timestamp, level, message type (-1 for AddLog), the word manager, Windows
        ' user, machine, then the text, separated by " - ".
        Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d - 0 - -1 - manager - .+ - ligne-erreur$", lignes(0))
        Assert.EndsWith(" - 1 - smt_Warning - manager - " & Environment.UserName & " - " & Environment.MachineName & " - barre-attention", lignes(1))
        Assert.EndsWith(" - 0 - smt_Error - manager - " & Environment.UserName & " - " & Environment.MachineName & " - barre-erreur", lignes(2))

        ' SetMessageBox opens a window titled with its second argument and also puts its text in
        ' the status bar.
        Dim vues = AvecDialogues(Sub() SBOTools.SetMessageBox("boite-texte", "boite-titre"), Sub(f) f.Close())
        Assert.Equal({"boite-titre"}, vues)
        Assert.Equal("boite-texte", SBOTools.SBOapp.StatusBar.LastText)
    End Sub

    <Fact>
    Public Sub TransactionCommitsRollsBackAndRefusesNesting()
        ConnectAddOn("CNX_TRANS")
        Dim oApp As SAPbouiCOM.Application = SBOTools.SBOapp
        ' An open transaction turns company alerts off until EndTransaction turns them back on.
        SBOTools.StartTransaction("essai")
        Assert.False(oApp.Company.EnableAlerts)
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode) VALUES ('A1')")
        ' Nesting is refused with an exception while the first transaction stays open, so the
        ' commit below still applies to A1.
        Assert.Throws(Of Exception)(Sub() SBOTools.StartTransaction("seconde"))
        SBOTools.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit)
        Assert.True(oApp.Company.EnableAlerts)

        SBOTools.StartTransaction()
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode) VALUES ('A2')")
        ' The rollback undoes A2 and, because of pMessageBoxIfRollback, shows Opération annulée;
        ' group_concat then returns only A1.
        SBOTools.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_RollBack, pMessageBoxIfRollback:=True)
        Assert.Equal("Opération annulée", oApp.LastMessageBox)
        Assert.Equal("A1", SBOTools.GetSelect("SELECT group_concat(ItemCode) FROM OITM"))

        ' Ending with no open transaction throws and leaves alerts on.
        Assert.Throws(Of Exception)(Sub() SBOTools.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit))
        Assert.True(oApp.Company.EnableAlerts)
    End Sub

    <Fact>
    Public Sub DatabaseLog_WaitsForTheEndOfTheTransaction()
        ConnectAddOn("CNX_LOGBASE")
        Try
            SBOTools.InitLogTable()
        Catch ex As Runtime.InteropServices.COMException
            ' la procédure d'archivage se cherche dans sysobjects (T-SQL), que SQLite ne connaît pas
        End Try
        ' The log table exists even though InitLogTable failed on the archiving step.
        Assert.True(SBOTools.UDTExists("IXVINOR_SBOTLog"))
        ' With level 3 the level-1 entry below is kept.
        SBOTools.LogInDB = True : SBOTools.LogLevel = 3
        SBOTools.StartTransaction()
        SBOTools.AddLog("dans-la-transaction", 1)
        ' Inside a transaction the entry waits in logs instead of being written. The commit writes
        ' it out and empties the buffer.
        Assert.Equal(1, SBOTools.logs.Count)
        SBOTools.EndTransaction(SAPquadaTec.BoWfTransOpt.wf_Commit)
        Assert.Equal(0, SBOTools.logs.Count)
    End Sub

    <Fact>
    Public Sub RecordsetToDatatableFieldIndexAndCsv()
        ' A DI company alone is enough for the recordset helpers, with no UI application
        ' connected.
        SBOTools.SBOcomp = NewDiCompany("CNX_RECORDSET")
        SBOTools.SQLExec("INSERT INTO OITM (ItemCode, ItemName, LastPurDat) VALUES ('A1', 'Article 1', '2024-05-31')")
        SBOTools.SQLExec("INSERT INTO ITM1 (ItemCode, PriceList, Price) VALUES ('A1', 1, 12.5)")
        Dim rs As SAPquadaTec.Recordset = SBOTools.SBOcomp.GetBusinessObject(SAPquadaTec.BoObjectTypes.BoRecordset)
        rs.DoQuery("SELECT T0.ItemCode, T1.ItemCode, T1.Price FROM OITM T0 JOIN ITM1 T1 ON T1.ItemCode = T0.ItemCode")
        ' Worked cases: ItemCode alone gives the first match, 0. itm1.itemcode, qualified by table
        ' name and in a different case, gives 1. Price gives 2. OITM.Price gives -1, since that
        ' table has no Price column in the result.
        Assert.Equal({0, 1, 2, -1}, {SBOTools.GetFieldIndex("ItemCode", rs), SBOTools.GetFieldIndex("itm1.itemcode", rs), SBOTools.GetFieldIndex("Price", rs), SBOTools.GetFieldIndex("OITM.Price", rs)})

        rs.DoQuery("SELECT T0.ItemName, T0.LastPurDat, T1.Price FROM OITM T0 JOIN ITM1 T1 ON T1.ItemCode = T0.ItemCode")
        ' Column types follow the recordset fields: text becomes String, the date column Date and
        ' the price Double.
        Dim dt As DataTable = SBOTools.RecordsetToDatatable(rs)
        Assert.Equal({GetType(String), GetType(Date), GetType(Double)}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.DataType))
        Assert.Equal({"Article 1", CObj(#5/31/2024#), 12.5}, dt.Rows(0).ItemArray)

        Dim sCsv As String = IO.Path.Combine(IO.Path.GetTempPath(), "b1apl-tests", "CNX_RECORDSET.csv")
        SBOTools.DI.ReqToCSVfile("SELECT ItemCode, PriceList FROM ITM1", sCsv, pIncludeFieldName:=True)
        ' The CSV uses semicolons and quotes text but not numbers; pIncludeFieldName adds a quoted
        ' header line.
        Assert.Equal({"""ItemCode"";""PriceList""", """A1"";1"}, IO.File.ReadAllLines(sCsv))
    End Sub

    <Fact>
    Public Sub InsertManager_SendsCodesOfTheFixedSize()
        SBOTools.SBOcomp = NewDiCompany("CNX_INSERT")
        Dim sLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "b1apl-tests", "CNX_INSERT.log")
        IO.File.Delete(sLog)
        SBOTools.LogFile = sLog : SBOTools.LogInFile = True : SBOTools.LogLevel = 5
        ' The table name is given in brackets and codes are eight characters long. Each Push
        ' queues one row with its column and SQL literal.
        Dim oIns As New SBOTools.DI.UserTables.InsertManager("[@CNX_T]", 8)
        oIns.Push("""U_Val""", "'a'")
        oIns.Push("""U_Val""", "'b'")
        ' Le lot est en T-SQL (Declare @NextCode) : SQLite le refuse ; le journal garde ce qui a été envoyé.
        Assert.ThrowsAny(Of Exception)(Sub() oIns.Flush())
        Dim sEnvoye As String = IO.File.ReadAllText(sLog)
        ' The batch logged at level 5 pads the generated code to eight characters; with two rows
        ' pushed, that expression appears four times.
        Assert.Equal(4, Text.RegularExpressions.Regex.Matches(sEnvoye, Text.RegularExpressions.Regex.Escape("right(replicate('0', 8) + cast(@NextCode as varchar(8)), 8)")).Count)
        ' The bracketed table name is sent in double quotes, and Code and Name precede the pushed
        ' column.
        Assert.Contains("Insert into ""@CNX_T"" (""Code"", ""Name"", ""U_Val"")", sEnvoye)
    End Sub
End Class
