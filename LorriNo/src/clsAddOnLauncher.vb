Imports ObsaTix.Objets
Imports ObsaTix.ODBC
Imports System.Xml.XPath
#Region "Classe de Gestion de l'installation et de la connection des AddOn"

''' <summary>
''' Gets the addon package from a shared folder on the server, unpacks it into a local temp folder
''' and starts it, showing each stage on a splash screen.
''' </summary>
Public Class clsAddOnLauncher

    ''' <summary>
    ''' AppName names both the folders and the .ver, .zip and .exe files on each side. Application
    ''' is an Object, so DoEvents and Info.DirectoryPath are resolved at run time on whatever the
    ''' caller passes. Any exception ends in one error message box.
    ''' </summary>
    Public Shared Sub LanceAddon(ByVal AppName As String, ByVal Application As Object)

        Try


            '=============================================================================================
            'Splash Screen de l'addon
            '=============================================================================================
            Dim SplashScreen As New FrmSplashScreen
            Dim TempAddonDirectory As String
            Dim IsFinish As Boolean = False
            Dim UpdateServ As String
            Dim ActualUpdateCopyPath As String

            ' The local copy goes under the user's temp folder, so AppName "X" gives Temp\X\. The
            ' update branch may move it to Temp\X_1\, Temp\X_2\ and so on.
            TempAddonDirectory = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & AppName & "\"
            SplashScreen.Show()
            SplashScreen.tLoading.Text = "Chargement de " & AppName
            Application.DoEvents()
            '=============================================================================================

            '=============================================================================================
            'Connection à Sap
            '=============================================================================================
            UpdateServ = LocalGetSetting("Addon Opti-One", "Config", "ServerSAP", "")

            ' The saved server name is used only when its B1_SHR share can be reached. Otherwise
            ' the server is taken from the SAP connection and saved again. This path sets
            ' IsFinish, so the addon is updated but not started on this run.
            If (UpdateServ = "") OrElse (Not System.IO.Directory.Exists("\\" & UpdateServ & "\B1_SHR\")) Then

                ' The first command-line argument, when there is one, is handed to ConnectOnlyUI.
                ' Without it, a fixed string is used.
                If System.Environment.GetCommandLineArgs.Length > 1 Then
                    SBOTools.ConnectOnlyUI(System.Environment.GetCommandLineArgs.GetValue(1).ToString)
                Else
                    SBOTools.ConnectOnlyUI("0030002C0030002C00530041005000420044005F00440061007400650076002C0050004C006F006D0056004900490056")
                End If

                ' When the connection gives no application, UpdateServ keeps its earlier value,
                ' which may be empty, and that value is what gets saved.
                If SBOTools.SBOapp IsNot Nothing Then
                    UpdateServ = SBOTools.SBOapp.Company.ServerName
                End If

                LocalSaveSetting("Addon Opti-One", "Config", "ServerSAP", UpdateServ)
                IsFinish = True
            End If

            ' On each splash step, image 0 marks failure and image 1 success. With no server name
            ' there is nothing to update from, so the method stops after two seconds.
            If UpdateServ = "" Then
                SplashScreen.ImageCon.Image = SplashScreen.ImageList1.Images.Item(0)
                Application.DoEvents()
                System.Threading.Thread.Sleep(2000)
                Exit Sub
            Else
                SplashScreen.ImageCon.Image = SplashScreen.ImageList1.Images.Item(1)
                System.Threading.Thread.Sleep(500)
            End If
            '=============================================================================================

            ActualUpdateCopyPath = "\\" & UpdateServ & "\B1_SHR\" & AppName & "\"
            If Not System.IO.Directory.Exists(TempAddonDirectory) Then System.IO.Directory.CreateDirectory(TempAddonDirectory)

            ' Seeding the local .ver from the program folder gives the version comparison a file
            ' to read on the first run.
            If Not System.IO.File.Exists(TempAddonDirectory & AppName & ".ver") Then
                System.IO.File.Copy(Application.Info.DirectoryPath & "\" & AppName & ".ver", TempAddonDirectory & AppName & ".ver")
            End If

            ' If the share has no package yet, the one beside the program is published to it, so
            ' the first workstation fills the server copy.
            If Not System.IO.Directory.Exists(ActualUpdateCopyPath) Then System.IO.Directory.CreateDirectory(ActualUpdateCopyPath)
            If Not System.IO.File.Exists(ActualUpdateCopyPath & AppName & ".ver") Then
                System.IO.File.Copy(Application.Info.DirectoryPath & "\" & AppName & ".ver", ActualUpdateCopyPath & AppName & ".ver")
            End If
            If Not System.IO.File.Exists(ActualUpdateCopyPath & AppName & ".zip") Then
                System.IO.File.Copy(Application.Info.DirectoryPath & "\" & AppName & ".zip", ActualUpdateCopyPath & AppName & ".zip")
            End If

            ' The versions are compared as whole file contents, not as numbers. Any difference, a
            ' downgrade included, or a missing local exe triggers an update.
            If FileRead(TempAddonDirectory & AppName & ".ver", False, True, Nothing, True) <> FileRead(ActualUpdateCopyPath & AppName & ".ver", False, True, Nothing, True) OrElse Not System.IO.File.Exists(TempAddonDirectory & AppName & ".exe") Then

                SplashScreen.ImageFound.Image = SplashScreen.ImageList1.Images.Item(1)
                SplashScreen.tUpdate.Text = "Mise à jour en version " & FileRead(ActualUpdateCopyPath & AppName & ".ver", False, True, Nothing, True)
                Application.DoEvents()
                System.Threading.Thread.Sleep(500)

                Dim j As Integer = 1
                'On check qu'aucune instance de SBO Actif ne ttilise le systême.
                While True
                    Try
                        If System.IO.File.Exists(TempAddonDirectory & AppName & ".exe") Then System.IO.File.Delete(TempAddonDirectory & AppName & ".exe")
                        Exit While
                    Catch ex As Exception
                        TempAddonDirectory = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & AppName & "_" & j.ToString & "\"
                        If Not System.IO.Directory.Exists(TempAddonDirectory) Then System.IO.Directory.CreateDirectory(TempAddonDirectory)
                        If Not System.IO.File.Exists(TempAddonDirectory & AppName & ".ver") Then
                            System.IO.File.Copy(Application.Info.DirectoryPath & "\" & AppName & ".ver", TempAddonDirectory & AppName & ".ver")
                        End If
                        j += 1
                    End Try
                End While

                ' Only files are removed, and subfolders left by earlier archives stay. A failure
                ' here goes to the outer handler.
                For Each fi In System.IO.Directory.GetFiles(TempAddonDirectory)
                    System.IO.File.Delete(fi)
                Next

                System.IO.File.Copy(ActualUpdateCopyPath & AppName & ".ver", TempAddonDirectory & AppName & ".ver")
                System.IO.File.Copy(ActualUpdateCopyPath & AppName & ".zip", TempAddonDirectory & AppName & ".zip")

                ' DoCopy extracts the archive into the same folder and returns only once the
                ' extracted items have appeared.
                DoCopy(TempAddonDirectory & AppName & ".zip", TempAddonDirectory)

                ' When j is above 1, the original folder's exe could not be deleted, so the new
                ' version went to a fallback folder.
                If j > 1 Then MsgBox(AppName & " a été mis à jour mais il semble que SAP Business One soit ouvert plusieurs fois sur votre poste. Il est conseillé de redémarrer le(s) autre(s) SAP Business One ouverts pour que la mise à jour y soit également active. ", MsgBoxStyle.Exclamation, "Mise à jour de " & AppName)
                SplashScreen.ImageUpdate.Image = SplashScreen.ImageList1.Images.Item(1)
                Application.DoEvents()
                System.Threading.Thread.Sleep(500)
            Else

                SplashScreen.ImageFound.Image = SplashScreen.ImageList1.Images.Item(1)
                SplashScreen.ImageUpdate.Image = SplashScreen.ImageList1.Images.Item(1)
                SplashScreen.tUpdate.Text = "Aucune mise à jour trouvée"
                Application.DoEvents()
                System.Threading.Thread.Sleep(500)
            End If

            ' The version shown is read from whichever local folder ends up in use, which after a
            ' fallback is the new one.
            SplashScreen.tUptoDate.Text &= " (version " & FileRead(TempAddonDirectory & AppName & ".ver", False, True, Nothing, True) & ")"
            SplashScreen.ImageUpToDate.Image = SplashScreen.ImageList1.Images.Item(1)
            Application.DoEvents()
            System.Threading.Thread.Sleep(200)

            ' The exe is started from the folder chosen above and receives the first command-line
            ' argument when there is one. After a fresh configuration the user is asked to restart
            ' instead.
            If Not IsFinish Then
                If System.Environment.GetCommandLineArgs.Length > 1 Then
                    System.Diagnostics.Process.Start(TempAddonDirectory & AppName & ".exe", System.Environment.GetCommandLineArgs.GetValue(1).ToString)
                Else
                    System.Diagnostics.Process.Start(TempAddonDirectory & AppName & ".exe")
                End If
                SplashScreen.ImageLaunch.Image = SplashScreen.ImageList1.Images.Item(1)
            Else
                MsgBox(AppName & " initialisé. Vous devez relancer l'addon pour que les modifications soient prises en compte", MsgBoxStyle.Information, "Initialisation de " & AppName)
                SplashScreen.ImageLaunch.Image = SplashScreen.ImageList1.Images.Item(0)
            End If

            Application.DoEvents()
            System.Threading.Thread.Sleep(2000)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Mise à jour de " & AppName)
        End Try

    End Sub

    ''' <summary>
    ''' repSrc is the zip path and FileDest the target folder. The shell namespace opens the zip as
    ''' a folder, so its items can be copied out.
    ''' </summary>
    Private Shared Sub DoCopy(ByVal repSrc As String, ByVal FileDest As String)
        Dim ac As Shell32.ShellClass = New Shell32.ShellClass

        Dim sp As Shell32.Folder = ac.NameSpace(repSrc.Replace("/", "\"))
        Dim dp As Shell32.Folder = ac.NameSpace(FileDest.Replace("/", "\"))
        Dim li As Shell32.FolderItems = sp.Items
        ' Items that the archive replaces are already counted, so only the others are added to src.
        Dim dst As Integer = dp.Items.Count
        For Each it As Shell32.FolderItem In li
            If dp.ParseName(it.Name) IsNot Nothing Then dst -= 1
        Next
        ' The value 20 combines shell flags 4 and 16, which hide the progress dialog and answer
        ' yes to all prompts. CopyHere returns before the copy ends, so the loop below waits for
        ' it.
        dp.CopyHere(li, 20)

        Dim src As Integer = sp.Items.Count

        ' The folder is polled every second until it holds its earlier items plus all archive
        ' items. For example, with 2 existing files and 5 archive items, none sharing a name, it
        ' waits for 7.
        Do Until dp.Items.Count >= dst + src
            System.Threading.Thread.Sleep(1000)
        Loop
    End Sub

End Class

#End Region
