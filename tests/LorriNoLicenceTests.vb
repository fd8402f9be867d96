Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports LorriNo

''' <summary>
''' Licences (LicenseLib), lanceur d'add-on, extensions et fichiers versionnés. Aucune licence signée n'existe
''' ici : chaque contrôle est essayé sur des licences non signées ou mal signées, et le serveur de licences est
''' un écouteur HTTP local qui refuse tout.
''' </summary>
Public Class LorriNoLicenceTests
    Implements IDisposable

    ''' <summary>
    ''' Non-public shared members. Every reflective access to LicenseLib below (the field snapshot,
    ''' Appel and Charge) uses these flags, so only private or friend static state is reached.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Static
    ' État partagé de LicenseLib (AppName, stockage, données chargées) remis en place après chaque test
    Private ReadOnly Sauve As New Dictionary(Of FieldInfo, Object)
    ''' <summary>
    ''' Each name handed to App is kept here so Dispose can remove the HKLM\Software subtree that
    ''' the licence code may have written for it.
    ''' </summary>
    Private ReadOnly Apps As New List(Of String)
    ''' <summary>
    ''' Read once per instance. xUnit builds a new instance for each test, so Dispose puts back the
    ''' value the test found, even when the test overwrote it.
    ''' </summary>
    Private ReadOnly InstallId As String = Environment.GetEnvironmentVariable("SAPBOUICOM_INSTALLATIONID")

    Public Sub New()
        ' Only fields that can be written back are kept. Constants and ReadOnly fields are skipped
        ' because Dispose restores by SetValue and these fields never change.
        For Each f As FieldInfo In GetType(LicenseLib).GetFields(Flags)
            ' (le compteur de formulaires de ShowFrmLicense, variable Static, ne fait que croître)
            If Not f.IsLiteral AndAlso Not f.IsInitOnly AndAlso Not f.Name.StartsWith("$STATIC$") Then Sauve(f) = f.GetValue(Nothing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each a As String In Apps
            ' False makes a missing key a no-op, since not every test leads the licence code to
            ' create one.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\" & a, False)
        Next
        ' AppName and the loaded licence data return to their values from before the test,
        ' whatever App or Charge set.
        For Each kv In Sauve
            kv.Key.SetValue(Nothing, kv.Value)
        Next
        Environment.SetEnvironmentVariable("SAPBOUICOM_INSTALLATIONID", InstallId)
    End Sub

    ''' <summary>Nom du logiciel sous licence pour ce test (ses clés de registre sont supprimées à la fin).</summary>
    Private Function App(pNom As String) As String
        ' AppName is shared state read by CheckInstall, SaveInDb, SaveInReg and the licence forms.
        ' The expected rows and form titles in the tests come from this value.
        LicenseLib.AppName = pNom
        Apps.Add(pNom)
        Return pNom
    End Function

    ''' <summary>
    ''' Invokes a private shared LicenseLib method by name. Reflection wraps any exception in
    ''' TargetInvocationException; rethrowing the inner one lets Assert.Throws and its Message check
    ''' see the exception the method itself raised, as the ImporteLicence case needs.
    ''' </summary>
    Private Shared Function Appel(pNom As String, ParamArray pArgs() As Object) As Object
        Try
            Return GetType(LicenseLib).GetMethod(pNom, Flags).Invoke(Nothing, pArgs)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>L'état qu'une licence chargée laisserait, avec une signature qui n'en est pas une.</summary>
    Private Shared Sub Charge(pInstallNr As String, pNbUsers As Integer, pExpire As Date, pOptions As String, pSignature As String)
        ' CObj on the first tuple makes the array element type (String, Object), so the Integer
        ' and Date values box into it. Passing ("", 0, Nothing, "", "") empties the state (Nothing
        ' for a Date is Date.MinValue), so the next CheckLicense has to read back from storage.
        For Each kv In {("_InstallNr", CObj(pInstallNr)), ("_NbUsers", pNbUsers), ("_ExpirationDate", pExpire), ("_Options", pOptions), ("_Signature", pSignature)}
            GetType(LicenseLib).GetField(kv.Item1, Flags).SetValue(Nothing, kv.Item2)
        Next
    End Sub

    ''' <summary>
    ''' Lance pAction en répondant aux fenêtres modales qu'elle ouvre (boîtes de message, dialogue de fichier,
    ''' fenêtre de licence) ; rend le texte de chacune.
    ''' </summary>
    Private Shared Function Dialogues(pAction As Action, Optional pFichier As String = Nothing, Optional pOui As Boolean = False) As List(Of String)
        Dim vus As New List(Of String)
        ' A WinForms timer ticks on the UI thread. While pAction shows a modal window, that
        ' window's nested message loop keeps dispatching Tick, so the handler can read and answer
        ' the window and pAction can return. Every 100 ms each open form is examined.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    ' ToList takes a copy because closing a form changes OpenForms during the
                    ' loop.
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim n As String = f.GetType().Name
                        If n = "MessageBoxForm" Then
                            ' The message text is read from the private msgbox_text field of the
                            ' runtime's message box form. Entries land in vus in the order the
                            ' boxes appear.
                            vus.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                            ' Premier bouton : Oui d'une question Oui/Non
                            If pOui Then f.Controls.OfType(Of Button).First().PerformClick() Else f.Close()
                        ElseIf TypeOf f Is FrmLicServ Then
                            ' A licence window is recorded as its title, then every label text in
                            ' Controls order, joined by "|". An empty label gives an empty
                            ' segment, as in "Numéro d'installation||".
                            vus.Add(f.Text & "|" & String.Join("|", f.Controls.OfType(Of Label).Select(Function(l) l.Text)))
                            f.Close()
                        ElseIf n = "DialogForm" AndAlso pFichier Is Nothing Then
                            ' With no file given, the file dialog is simply closed, so the caller
                            ' gets no file chosen.
                            f.Close()
                        ElseIf n = "DialogForm" Then
                            ' With a file given, the handler reaches the FileDialog that owns the
                            ' dialog form, types the path into its file name box and presses its
                            ' open/save button, as a user would.
                            Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                            Dim champ = Function(c As String) GetType(FileDialog).GetField(c, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                            CType(champ("fileNameComboBox"), ComboBox).Text = pFichier
                            CType(champ("openSaveButton"), Button).PerformClick()
                        End If
                    Next
                End Sub
            ' The timer is started before pAction so it is already running when the first modal
            ' loop begins. The Using block disposes it once pAction returns, so it cannot act on
            ' forms in later tests.
            t.Start()
            pAction()
        End Using
        ' The list is empty when pAction opened no recognised window, which the tests use to
        ' assert that no question was asked.
        Return vus
    End Function

    ''' <summary>Serveur de licences de test sur 127.0.0.1 : 404 pour un numéro de licence, "Refusé" pour une demande.</summary>
    Private Class ServeurQuiRefuse
        Implements IDisposable
        Public ReadOnly Url As String
        ''' <summary>
        ''' Raw URL of each request, in arrival order. It is locked because Repond runs on
        ''' thread-pool callbacks.
        ''' </summary>
        Public ReadOnly Requetes As New List(Of String)
        Private ReadOnly L As New HttpListener

        Public Sub New()
            ' Port 0 lets the system choose a free loopback port. The TcpListener only serves to
            ' learn that port and is then stopped, so the HttpListener can register a prefix on
            ' it.
            Dim s As New Sockets.TcpListener(IPAddress.Loopback, 0)
            s.Start()
            Url = "http://127.0.0.1:" & CType(s.LocalEndpoint, IPEndPoint).Port & "/"
            s.Stop()
            L.Prefixes.Add(Url)
            L.Start()
            ' There is a single pending accept. Repond re-arms it after each answer, so requests
            ' are served one at a time.
            L.BeginGetContext(AddressOf Repond, Nothing)
        End Sub

        Private Sub Repond(r As IAsyncResult)
            Dim c As HttpListenerContext
            Try
                ' After Dispose closes the listener, the pending accept completes and
                ' EndGetContext throws. Leaving here ends the accept loop without re-arming it.
                c = L.EndGetContext(r)
            Catch ex As Exception
                Exit Sub
            End Try
            SyncLock Requetes
                Requetes.Add(c.Request.RawUrl)
            End SyncLock
            ' Licence number lookups arrive under /data/ and get a 404. Any other path, such as a
            ' request form, gets status 200 with the body "Refusé", which the tests expect
            ' LicenseLib to treat as a failure.
            If c.Request.Url.AbsolutePath.StartsWith("/data/") Then
                c.Response.StatusCode = 404
            Else
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes("Refusé")
                c.Response.OutputStream.Write(b, 0, b.Length)
            End If
            c.Response.Close()
            L.BeginGetContext(AddressOf Repond, Nothing)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            L.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Walks the open SAP forms from last to first, so the most recent licence form is returned
    ''' when several exist. Returns Nothing when none is open.
    ''' </summary>
    Private Shared Function FormLicence() As SAPbouiCOM.Form
        Dim frms As SAPbouiCOM.Forms = SBOTools.SBOapp.Forms
        For i As Integer = frms.Count - 1 To 0 Step -1
            If frms.Item(i).TypeEx = "IXVINOR_Licence" Then Return frms.Item(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Items of the licence form are either static texts (read as Caption) or edit texts (read as
    ''' Value); any other item type would fail the cast.
    ''' </summary>
    Private Shared Function Texte(pForm As SAPbouiCOM.Form, pItem As String) As String
        Dim s As Object = pForm.Items.Item(pItem).Specific
        If TypeOf s Is SAPbouiCOM.StaticText Then Return CType(s, SAPbouiCOM.StaticText).Caption
        Return CType(s, SAPbouiCOM.EditText).Value
    End Function

    ' ---------------------------------------------------------------- Licence

    <Fact>
    Public Sub CheckInstallThenUnsignedLicencesStoredInDbOrRegistryAreCorrupted()
        Dim oComp As SAPquadaTec.Company = ConnectAddOn("LIC_INS")
        App("LIC-INS-Soft")
        Dim modif As Boolean = False
        ' CheckInstall sets its ByRef flag only when it had to create something. The first call
        ' adds the licence table field and a per-user field ending with the connected add-on's
        ' name; the second call finds them and leaves modif False.
        LicenseLib.CheckInstall(modif)
        Assert.True(modif)
        Assert.True(SBOTools.UDFExists("IXVINOR_Lic", "Signature"))
        Assert.True(SBOTools.UDFExists("OUSR", "IXVINOR_LicLIC_INS"))
        modif = False
        LicenseLib.CheckInstall(modif)
        Assert.False(modif)

        ' Rien d'enregistré : Empty dans les deux stockages
        Assert.Equal(LicenseLib.enLicenseStatut.Empty, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Database))
        Assert.Equal(LicenseLib.enLicenseStatut.Empty, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Registre))

        ' Une licence enregistrée deux fois ne laisse qu'une ligne ; relue, sa signature ne tient pas
        Charge("0020000001", 3, New Date(2099, 12, 31), "UPDATELIST", "AAAA")
        ' Saving twice must update rather than add. The query expects a single row with Code 1,
        ' the AppName as Name, and the number, user count and options just loaded.
        Appel("SaveInDb")
        Appel("SaveInDb")
        Assert.Equal("1|LIC-INS-Soft|0020000001|3|UPDATELIST", SBOTools.GetSelect("SELECT Code || '|' || Name || '|' || U_InstallNr || '|' || U_NbUsers || '|' || U_Options FROM ""@IXVINOR_LIC"""))
        ' The fields are cleared so the next CheckLicense has to read the row back. The
        ' unverifiable signature makes the result Corrupted, yet the number and expiry date read
        ' from the row stay loaded.
        Charge("", 0, Nothing, "", "")
        Assert.Equal(LicenseLib.enLicenseStatut.Corrupted, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Database))
        Assert.Equal("0020000001", LicenseLib.InstallNr)
        Assert.Equal(New Date(2099, 12, 31), LicenseLib.ExpirationDate)

        ' The same round trip goes through the registry. After a Corrupted check, the number, user
        ' count, options and expiry are still the ones saved.
        Charge("0020000002", 5, New Date(2098, 1, 2), "UPDATENOM", "bWFsIHNpZ27DqQ==")
        Appel("SaveInReg")
        Charge("", 0, Nothing, "", "")
        Assert.Equal(LicenseLib.enLicenseStatut.Corrupted, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Registre))
        Assert.Equal({"0020000002", "5", "UPDATENOM"}, {LicenseLib.InstallNr, LicenseLib.NbUsers.ToString, LicenseLib.Options})
        Assert.Equal(New Date(2098, 1, 2), LicenseLib.ExpirationDate)
    End Sub

    <Fact>
    Public Sub B1FormImportsAFileOrATextOnlyWhenSigned()
        ConnectAddOn("LIC_FORM")
        ' The installation number shown by the SAP licence form comes from this environment
        ' variable; Dispose restores it.
        Environment.SetEnvironmentVariable("SAPBOUICOM_INSTALLATIONID", "0020000777")
        App("LIC_FORM_Soft")
        Dim modif As Boolean
        LicenseLib.CheckInstall(modif)
        Assert.Equal(LicenseLib.enLicenseStatut.Empty, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Database))

        LicenseLib.ShowFrmLicense()
        Dim frm As SAPbouiCOM.Form = FormLicence()
        Assert.Equal("Licence LIC_FORM_Soft", frm.Title)
        ' With nothing stored, the form shows zero users and the absent-licence status.
        Assert.Equal({"0020000777", "0", "Licence absente"}, {Texte(frm, "lInstallNr"), Texte(frm, "lNbUsers"), Texte(frm, "lStatus")})

        ' Parcourir : le fichier choisi va dans tLicFile ; Importer : texte non signé refusé, rien d'enregistré
        Dim fichier As String = Path.Combine(Path.GetTempPath(), "LIC_FORM.lic")
        ' The file has seven lines: company, installation number, software name, users, expiry
        ' date, options, and a sign= line whose signature does not verify.
        File.WriteAllText(fichier, "Société" & vbCrLf & "0020000777" & vbCrLf & "LIC_FORM_Soft" & vbCrLf & "5" & vbCrLf & "31/12/2099" & vbCrLf & "UPDATELIST" & vbCrLf & "sign=AAAA")
        ' Sans fichier choisi, la bulle d'aide s'efface aussi
        Dialogues(Sub() frm.Items.Item("bParcourir").Click())
        ' The help bubble closes asynchronously, so the test waits up to five seconds, pumping
        ' messages, before asserting it is gone.
        Dim fin As Date = Now.AddSeconds(5)
        While Application.OpenForms.OfType(Of frmMessageBulle).Any AndAlso Now < fin
            Application.DoEvents()
        End While
        Assert.Empty(Application.OpenForms.OfType(Of frmMessageBulle))
        Assert.Equal("", Texte(frm, "tLicFile"))
        ' This time the dialog is filled in with the file, and Browse copies the chosen path into
        ' tLicFile.
        Dialogues(Sub() frm.Items.Item("bParcourir").Click(), fichier)
        Assert.Equal(fichier, Texte(frm, "tLicFile"))
        ' Import reads the file named in tLicFile. The unsigned text is rejected with the shown
        ' message, and no row reaches the licence table.
        frm.Items.Item("bImporter").Click()
        Assert.Equal("Invalid license data", SBOTools.SBOapp.LastMessageBox)
        Assert.Equal("0", SBOTools.GetSelect("SELECT COUNT(*) FROM ""@IXVINOR_LIC"""))
        ' A text without the expected lines gets the same message.
        File.WriteAllText(fichier, "sans signature")
        frm.Items.Item("bImporter").Click()
        Assert.Equal("Invalid license data", SBOTools.SBOapp.LastMessageBox)
        File.Delete(fichier)

        ' Texte de licence mal signé, vers le registre : refusé ; VerifieImport le dit
        Assert.Equal("Invalid license data", Assert.Throws(Of Exception)(Sub() Appel("ImporteLicence", "a" & vbCrLf & "b" & vbCrLf & "LIC_FORM_Soft" & vbCrLf & "1" & vbCrLf & "01/01/2099" & vbCrLf & "" & vbCrLf & "sign=bWFs")).Message)
        Assert.Equal("LIC_FORM_Soft", LicenseLib.AppName)
        ' VerifieImport then reports the failed check to the user through a message box.
        Appel("VerifieImport")
        Assert.Equal("La licence n'est pas valide.", SBOTools.SBOapp.LastMessageBox)
    End Sub

    <Fact>
    Public Sub LicenceServerFromTheSettingRefusesTheNumberAndTheRequests()
        ConnectAddOn("LIC_SERVEUR")
        Environment.SetEnvironmentVariable("SAPBOUICOM_INSTALLATIONID", "0020000888")
        Dim nom As String = App("LIC_SERVEUR_Soft")
        Using srv As New ServeurQuiRefuse
            ' Points the licence code at the local refusing server through this software's saved
            ' URLServeur setting.
            ObsaTix.Objets.GlobalSaveSetting(nom, "Licence", "URLServeur", srv.Url)
            LicenseLib.ShowFrmLicense()
            Dim frm As SAPbouiCOM.Form = FormLicence()
            Dim saisie = Sub(pItem As String, pVal As String) CType(frm.Items.Item(pItem).Specific, SAPbouiCOM.EditText).Value = pVal

            ' A number of the wrong shape is refused locally, so no request reaches the server.
            saisie("tLicNumber", "ABCD-1234")
            frm.Items.Item("bActiver").Click()
            Assert.Equal("Numéro de licence invalide", SBOTools.SBOapp.LastMessageBox)
            Assert.Empty(srv.Requetes)
            saisie("tLicNumber", "OIL0-ABCD-EF01-2345-6789-ABCD-EF01-2345")
            frm.Items.Item("bActiver").Click()
            Assert.Equal("Numéro de licence invalide", SBOTools.SBOapp.LastMessageBox)

            ' An address without "@" is refused before any request is sent.
            saisie("tEmailDmd", "client-sans-arobase")
            frm.Items.Item("bDemande").Click()
            Assert.Equal("Adresse email incorrecte.", SBOTools.SBOapp.LastMessageBox)
            saisie("tEmailDmd", "achat@client.fr")
            ' The request form sends e (the email), a (AppName), an empty c, i (the installation
            ' number from the environment) and d=N. The "Refusé" answer brings up the error
            ' message. The demo button sends the same request with d=Y.
            frm.Items.Item("bDemande").Click()
            Assert.Equal("Une erreur s'est produite lors de la demande.", SBOTools.SBOapp.LastMessageBox)
            saisie("tEMailDemo", "achat@client.fr")
            frm.Items.Item("bDemo").Click()
            ' The service request sends c=* with the given installation number, and returns False
            ' on the refusal.
            Assert.False(CBool(Appel("SndServiceDemande", "svc@client.fr", "0020000999", False)))

            ' Exactly these four requests arrive, in this order; none was sent for the rejected
            ' inputs.
            Assert.Equal({"/data/0110abcdef0123456789abcdef012345",
                          "/reqlic.php?e=achat@client.fr&a=LIC_SERVEUR_Soft&c=&i=0020000888&d=N",
                          "/reqlic.php?e=achat@client.fr&a=LIC_SERVEUR_Soft&c=&i=0020000888&d=Y",
                          "/reqlic.php?e=svc@client.fr&a=LIC_SERVEUR_Soft&c=*&i=0020000999&d=N"}, srv.Requetes)
        End Using
    End Sub

    <Fact>
    Public Sub WindowsLicenceFormShowsTheStatusOfTheLastCheck()
        ' Without a company, the database storage reads as Empty rather than failing.
        SBOTools.SBOcomp = Nothing
        Dim nom As String = App("LIC_WIN_Soft")
        ' Sans société, le stockage en base est vide
        Assert.Equal(LicenseLib.enLicenseStatut.Empty, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Database))
        ' A signature and a user count in the software's registry settings are enough for the
        ' registry check to load them and report Corrupted.
        ObsaTix.Objets.GlobalSaveSetting(nom, "Licence", "Signature", "AAAA")
        ObsaTix.Objets.GlobalSaveSetting(nom, "Licence", "NbUsers", "4")
        Assert.Equal(LicenseLib.enLicenseStatut.Corrupted, LicenseLib.CheckLicense(LicenseLib.en_StorageType.Registre))
        ' ShowWindowsFrmLicense shows the values of the last check: no installation number, 4
        ' users, 01/01/1980 as the expiry since none was saved, and the corrupted status.
        Dim vus As List(Of String) = Dialogues(Sub() LicenseLib.ShowWindowsFrmLicense())
        Assert.Equal({"Licence LIC_WIN_Soft|Numéro d'installation||Nombre d'utilisateurs|4|Date d'expiration|01/01/1980|Statut|Licence corrompue"}, vus)
    End Sub

    ' ---------------------------------------------------------------- Lanceur, extensions, fichiers versionnés

    ''' <summary>Le My.Application de l'add-on appelant, tel que LanceAddon s'en sert (liaison tardive).</summary>
    Public Class Appelant
        ''' <summary>
        ''' LanceAddon reads this object through Info.DirectoryPath and calls DoEvents, so only
        ''' those members are needed. Info returns the object itself.
        ''' </summary>
        Public ReadOnly Property DirectoryPath As String
        Public Sub New(pDossier As String)
            DirectoryPath = pDossier
        End Sub
        Public ReadOnly Property Info As Appelant
            Get
                Return Me
            End Get
        End Property
        Public Sub DoEvents()
            Application.DoEvents()
        End Sub
    End Class

    Private Shared Sub Compile(pSource As String, pSortie As String, ParamArray pRefs() As String)
        ' Builds an executable when the output name ends in .exe and a library otherwise. Any
        ' compiler errors fail the test with their text.
        Dim p As New CodeDom.Compiler.CompilerParameters(pRefs, pSortie) With {.GenerateExecutable = pSortie.EndsWith(".exe")}
        Dim r = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(p, pSource)
        Assert.False(r.Errors.HasErrors, String.Join(vbCrLf, r.Errors.Cast(Of CodeDom.Compiler.CompilerError).Select(Function(e) e.ToString)))
    End Sub

    Private Shared Function Dossier(pNom As String) As String
        ' Always returns an empty folder; one left by an earlier run is deleted first.
        Dim d As String = Path.Combine(Path.GetTempPath(), pNom)
        If Directory.Exists(d) Then Directory.Delete(d, True)
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Version pVer de l'add-on : son .ver et son .zip (un .exe qui note sa version et ses arguments dans pTrace).</summary>
    Private Shared Sub Livraison(pDossier As String, pApp As String, pVer As String, pTrace As String)
        Dim d As String = Dossier(pApp & "_exe")
        ' The delivered program writes "version|arguments" to pTrace, so a test can tell which
        ' version was started and with what arguments.
        Compile("class P { static void Main(string[] a) { System.IO.File.WriteAllText(@""" & pTrace & """, """ & pVer & "|"" + string.Join("" "", a)); } }", Path.Combine(d, pApp & ".exe"))
        ' CreateFromDirectory refuses an existing target, so any earlier zip is removed first.
        ' ZipFile is reached by reflection from its own assembly.
        File.Delete(Path.Combine(pDossier, pApp & ".zip"))
        Reflection.Assembly.Load("System.IO.Compression.FileSystem, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089").GetType("System.IO.Compression.ZipFile") _
            .GetMethod("CreateFromDirectory", {GetType(String), GetType(String)}).Invoke(Nothing, {d, Path.Combine(pDossier, pApp & ".zip")})
        Directory.Delete(d, True)
        ' The .ver file holds only the version text that the launcher compares.
        File.WriteAllText(Path.Combine(pDossier, pApp & ".ver"), pVer)
    End Sub

    <Fact>
    Public Sub LanceAddonInstallsOnFirstRunThenRefreshesAndStarts()
        Const A As String = "LIC_LANCE"
        ' appli holds the delivery the caller carries, serveur plays the SAP server share, and
        ' temp is the local copy that LanceAddon installs to.
        Dim appli As String = Dossier("LIC_LANCE_appli"), serveur As String = Dossier("LIC_LANCE_serveur")
        Dim temp As String = Path.Combine(Path.GetTempPath(), A)
        If Directory.Exists(temp) Then Directory.Delete(temp, True)
        Dim trace As String = Path.Combine(serveur, "lance.txt")
        Livraison(appli, A, "1.0", trace)
        Dim cle As String = "Software\Addon Opti-One\Config"
        ' The launcher's ServerSAP value, and whether its key existed at all, are kept so the
        ' Finally block can restore the user's registry exactly.
        Dim ancien As Object = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\" & cle, "ServerSAP", Nothing)
        Dim existait As Boolean = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Addon Opti-One") IsNot Nothing
        Dim efface = Sub()
                         Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(cle, True)
                             If k IsNot Nothing Then k.DeleteValue("ServerSAP", False)
                         End Using
                     End Sub
        Dim srv As String = Environment.GetEnvironmentVariable("SAPBOUICOM_SERVER")
        Try
            ' Premier lancement : pas de ServerSAP, le serveur vient du client SAP ; copie sur le partage, puis "relancer"
            efface()
            ' On a first run with no ServerSAP, the server comes from this variable. The expected
            ' setting shows the value stored as given, here without the leading slash.
            Environment.SetEnvironmentVariable("SAPBOUICOM_SERVER", serveur.TrimStart("/"c))
            Dim vus = Dialogues(Sub() clsAddOnLauncher.LanceAddon(A, New Appelant(appli)))
            ' On the first run, the delivery is copied to B1_SHR on the server, extracted locally,
            ' and the user is told to relaunch. The program is not started, so no trace exists
            ' yet.
            Assert.Equal({A & " initialisé. Vous devez relancer l'addon pour que les modifications soient prises en compte"}, vus)
            Assert.Equal(serveur.TrimStart("/"c), ObsaTix.Objets.LocalGetSetting("Addon Opti-One", "Config", "ServerSAP"))
            Assert.True(File.Exists(Path.Combine(serveur, "B1_SHR", A, A & ".zip")))
            Assert.True(File.Exists(Path.Combine(temp, A & ".exe")))
            Assert.False(File.Exists(trace))

            ' Lancement suivant : le partage a une version plus récente, la copie locale est rafraîchie puis lancée
            Livraison(Path.Combine(serveur, "B1_SHR", A), A, "1.1", trace)
            ' The second run asks nothing. The share's 1.1 differs from the local 1.0, so the
            ' local copy is refreshed and the program started.
            Assert.Empty(Dialogues(Sub() clsAddOnLauncher.LanceAddon(A, New Appelant(appli))))
            Assert.Equal("1.1", File.ReadAllText(Path.Combine(temp, A & ".ver")))
            ' The program runs as a separate process, so the trace file is polled for up to 20
            ' seconds.
            Dim fin As Date = Now.AddSeconds(20)
            While Not File.Exists(trace) AndAlso Now < fin
                Threading.Thread.Sleep(200)
            End While
            Assert.StartsWith("1.1|", File.ReadAllText(trace))
        Finally
            ' There are three cases: remove the whole key if the test created it, remove only the
            ' value if the key existed without it, and otherwise write back the old value.
            If Not existait Then
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Addon Opti-One", False)
            ElseIf ancien Is Nothing Then
                efface()
            Else
                ObsaTix.Objets.LocalSaveSetting("Addon Opti-One", "Config", "ServerSAP", ancien)
            End If
            Environment.SetEnvironmentVariable("SAPBOUICOM_SERVER", srv)
            ' L'écran de chargement reste ouvert : le lanceur est un processus qui se termine ensuite.
            For Each f As Form In Application.OpenForms.OfType(Of FrmSplashScreen).ToList()
                f.Close()
            Next
            For Each d In {appli, serveur, temp}
                If Directory.Exists(d) Then Directory.Delete(d, True)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub VersionedFilesGoToTheSharedFolderOnlyForManagerOrForcedThenBackLocally()
        ' The share starts at version 1.0 with a.dll and a subfolder. src holds a newer a.dll and
        ' a new b.dll to publish as 2.0.
        Dim base As String = Dossier("LIC_VERSIONS")
        Dim partage As String = Path.Combine(base, "partage"), local As String = Path.Combine(base, "local"), src As String = Path.Combine(base, "src")
        Directory.CreateDirectory(Path.Combine(partage, "sous")) : Directory.CreateDirectory(local) : Directory.CreateDirectory(src)
        File.WriteAllText(Path.Combine(partage, "Outil.ver"), "1.0")
        File.WriteAllText(Path.Combine(partage, "a.dll"), "a 1.0")
        File.WriteAllText(Path.Combine(partage, "sous", "x.txt"), "x")
        File.WriteAllText(Path.Combine(src, "a.dll"), "a 2.0")
        File.WriteAllText(Path.Combine(src, "b.dll"), "b 2.0")
        Dim fichiers As New Microsoft.VisualBasic.Collection From {Path.Combine(src, "a.dll"), Path.Combine(src, "b.dll")}
        SBOTools.SBOapp = Nothing
        ' Only the company's user name is read here. The update question appears as a WinForms
        ' message box, which Dialogues can answer.
        SBOTools.SBOcomp = New SAPquadaTec.Company With {.UserName = "jdoe"}
        Try
            ' Un autre utilisateur que MANAGER, sans forcer : rien ne change
            VersionFilesLib.UpdateSharedDirectory(partage, fichiers, "2.0", "Outil")
            Assert.Equal("a 1.0", File.ReadAllText(Path.Combine(partage, "a.dll")))
            Assert.False(Directory.Exists(Path.Combine(partage, "Save_2_0")))

            ' MANAGER : sauvegarde dans Save_2_0, a.dll remplacé après accord, b.dll ajouté, version réécrite
            SBOTools.SBOcomp.UserName = "manager"
            ' The user name check ignores case, so "manager" counts as MANAGER. The out-of-date
            ' a.dll raises a Yes/No question, answered Yes; the new b.dll is added without asking.
            Dim vus = Dialogues(Sub() VersionFilesLib.UpdateSharedDirectory(partage, fichiers, "2.0", "Outil"), pOui:=True)
            Assert.Equal({"Le fichier ""a.dll"" n'est pas à jour. Souhaitez vous le mettre à jour ? "}, vus)
            Assert.Equal({"2.0", "a 2.0", "b 2.0"}, {"Outil.ver", "a.dll", "b.dll"}.Select(Function(f) File.ReadAllText(Path.Combine(partage, f))))
            ' Save_ followed by the version with dots turned into underscores holds the former
            ' share content, subfolder included. The subfolder itself is moved out of the share.
            Assert.Equal({"1.0", "a 1.0", "x"}, {"Outil.ver", "a.dll", "sous/x.txt"}.Select(Function(f) File.ReadAllText(Path.Combine(partage, "Save_2_0", f))))
            Assert.False(Directory.Exists(Path.Combine(partage, "sous")))

            ' Forcé mais pas plus récent : rien ; forcé, version perdue et dossier déjà sauvegardé : la sauvegarde est remplacée
            SBOTools.SBOcomp.UserName = "jdoe"
            ' This call is forced, but 1.5 is not newer than the share's 2.0, so no backup folder
            ' is made.
            VersionFilesLib.UpdateSharedDirectory(partage, fichiers, "1.5", "Outil", Nothing, True)
            Assert.False(Directory.Exists(Path.Combine(partage, "Save_1_5")))
            File.Delete(Path.Combine(partage, "Outil.ver"))
            Directory.CreateDirectory(Path.Combine(partage, "sous"))
            File.WriteAllText(Path.Combine(partage, "sous", "y.txt"), "y")
            ' Forced, with the version file passed by name and missing: no question is asked, the
            ' existing Save_2_0 is replaced by the current content (now including sous/y.txt), and
            ' Outil.ver is rewritten.
            Assert.Empty(Dialogues(Sub() VersionFilesLib.UpdateSharedDirectory(partage, fichiers, "2.0", Nothing, "Outil.ver", True)))
            Assert.True(File.Exists(Path.Combine(partage, "Save_2_0", "sous", "y.txt")))
            Assert.Equal("2.0", File.ReadAllText(Path.Combine(partage, "Outil.ver")))

            ' Vers le poste : les fichiers du partage sauf le .ver, puis seulement ceux dont la date a changé
            VersionFilesLib.UpdateLocalDirectory(partage, local)
            Assert.Equal({"a.dll", "b.dll"}, Directory.GetFiles(local).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            File.WriteAllText(Path.Combine(local, "b.dll"), "b local")
            ' Both copies of b.dll get the same write time, so b.dll is left alone despite its
            ' local change. a.dll, made newer on the share, is copied again.
            For Each f In {Path.Combine(local, "b.dll"), Path.Combine(partage, "b.dll")}
                File.SetLastWriteTimeUtc(f, New Date(2020, 1, 1, 0, 0, 0, DateTimeKind.Utc))
            Next
            File.WriteAllText(Path.Combine(partage, "a.dll"), "a 2.1")
            File.SetLastWriteTimeUtc(Path.Combine(partage, "a.dll"), Date.UtcNow.AddMinutes(1))
            VersionFilesLib.UpdateLocalDirectory(partage, local)
            Assert.Equal({"a 2.1", "b local"}, {"a.dll", "b.dll"}.Select(Function(f) File.ReadAllText(Path.Combine(local, f))))
        Finally
            Directory.Delete(base, True)
        End Try
    End Sub

    <Fact>
    Public Sub LoadExtensionStartsTheExtensionInItsOwnDomainOnTheSameConnections()
        Const X As String = "LIC_EXT"
        ConnectAddOn(X).UseTrusted = True
        ' bin is the test's own folder, where the referenced assemblies sit.
        Dim base As String = Dossier(X), defaut As String = Path.Combine(base, "defaut"), bin As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(defaut)
        Dim deps() As String = {"LorriNo.dll", "ObsaTix.dll", "Interop.SAPquadaTec.dll", "SAPbouiCOM.dll", "ADODB.dll", "ADOX.dll", "Shell32.dll"}
        ' The extension's LoadFilter puts its AppDomain name, the company database, the path
        ' FilePath finds for regles.txt, and whether its ADO connection targets the company
        ' catalog into one message the test can read back.
        Compile("namespace LIC_EXT { public class Ext : LorriNo.clsExtensionBase { public override bool LoadFilter() { " &
                "sboapp.MessageBox(System.AppDomain.CurrentDomain.FriendlyName + ""|"" + LorriNo.SBOTools.SBOcomp.CompanyDB + ""|"" + FilePath(""regles.txt"").Replace('\\', '/') + ""|"" + adocnSBO.ConnectionString.Contains(""Catalog=LIC_EXT"")); return true; } } }",
                Path.Combine(defaut, X & ".dll"), deps.Take(5).Select(Function(f) Path.Combine(bin, f)).ToArray())
        File.WriteAllText(Path.Combine(defaut, X & ".ver.xml"), "<Extension><Version>1.0</Version><FilesDependencies>" &
                          String.Concat(deps.Select(Function(f) "<File>" & Path.Combine(bin, f) & "</File>")) & "</FilesDependencies></Extension>")
        ' Le dossier de l'utilisateur (ApplicationData) est pris dans le dossier du test ; sa copie d'un fichier passe avant celle par défaut
        Dim conf As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(base, "config"))
        Directory.CreateDirectory(Path.Combine(base, "config", "ZalteRen", "LIC_EXT_App"))
        File.WriteAllText(Path.Combine(base, "config", "ZalteRen", "LIC_EXT_App", "regles.txt"), "")
        Try
            ' Loads class Ext from library X in the default folder, for application LIC_EXT_App.
            Dim ext As clsExtensionBase = SBOTools.LoadExtension(X, "Ext", "LIC_EXT_App", defaut)
            Assert.True(ext.LoadFilter())
            ' The expected message shows a domain named after the extension, the same company, the
            ' user's regles.txt chosen over the default one, and a connection to the same catalog.
            Assert.Equal(X & "|" & X & "|" & base & "/config/ZalteRen/LIC_EXT_App/regles.txt|True", SBOTools.SBOapp.LastMessageBox)
            ' The extension's files are copied under the user folder. The .ver.xml goes into a
            ' Shared folder per extension, and the assemblies go into a folder per application and
            ' extension.
            Assert.Equal("1.0", File.ReadAllText(Path.Combine(base, "config", "ZalteRen", "x64", "Shared", X, X & ".ver.xml")))
            Assert.True(File.Exists(Path.Combine(base, "config", "ZalteRen", "x64", "LIC_EXT_App", X, "LorriNo.dll")))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", conf)
            Directory.Delete(base, True)
        End Try
    End Sub

End Class
