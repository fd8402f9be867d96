' Keeps a shared program directory and local copies in step through a version file.
' UpdateSharedDirectory compares the version stored in the shared directory with the given one. If
' allowed, it backs up the current contents into a Save_ folder, copies the listed local files in,
' and writes the new version last. UpdateLocalDirectory copies shared files down to a local
' directory whenever a local copy is missing or its last-write time differs, skipping version
' files.
Imports System.Windows.Forms
Imports ObsaTix

Public Class VersionFilesLib

    ''' <summary>
    ''' Any read failure, including a missing file, yields "0", so a directory without a version
    ''' file compares as the oldest version.
    ''' </summary>
    Private Shared Function ReadVersion(ByVal pFileVersion As String) As String
        Dim tmp As String = "0"

        Try
            tmp = Objets.FileRead(pFileVersion, False, True, Nothing, True)

        Catch ex As Exception
            tmp = "0"
        End Try

        Return tmp
    End Function

    ''' <summary>
    ''' The name is "&lt;dir&gt;\&lt;AppName&gt;.ver", or the application product name when AppName
    ''' is Nothing.
    ''' </summary>
    Private Shared Function GetFileVerName(ByVal SharedDirectory As String, Optional ByVal AppName As String = Nothing) As String
        Try
            If AppName IsNot Nothing Then
                Return SharedDirectory & "\" & AppName & ".ver"
            Else
                Return SharedDirectory & "\" & Application.ProductName & ".ver"
            End If
        Catch Ex2 As Exception
        End Try
        ' Reached only if building a name above throws; it falls back to the product-name form.
        Return SharedDirectory & "\" & Application.ProductName & ".ver"
    End Function

    ''' <summary>
    ''' MAJ Du répertoire de base Précédemment l'enregistrement se faisait sur un disque ShareDirectory
    ''' </summary>
    ''' <param name="SharedDirectory"></param>
    ''' <param name="FilesList"></param>
    ''' <param name="VersionNumber"></param>
    ''' <param name="AppName"></param>
    ''' <param name="pSharedVersionFile"></param>
    ''' <param name="pForceUpdate"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateSharedDirectory(ByVal SharedDirectory As String, ByVal FilesList As Microsoft.VisualBasic.Collection, ByVal VersionNumber As String, Optional ByVal AppName As String = Nothing, Optional ByVal pSharedVersionFile As String = Nothing, Optional ByVal pForceUpdate As Boolean = False)
        Try

            Dim fileVersionName As String
            ' pSharedVersionFile is a file name relative to SharedDirectory, not a full path.
            If pSharedVersionFile Is Nothing Then
                fileVersionName = GetFileVerName(SharedDirectory, AppName)
            Else
                fileVersionName = SharedDirectory & "\" & pSharedVersionFile
            End If


            Dim canUpdate As Boolean = False


            ' An update needs either pForceUpdate or the MANAGER user, compared case-insensitively
            ' through ToUpper, and also a True result from Objets.IsUpperVersion for the stored
            ' and given versions.
            If (pForceUpdate OrElse SBOTools.SBOcomp.UserName.ToUpper = "MANAGER") AndAlso Objets.IsUpperVersion(ReadVersion(fileVersionName), VersionNumber) Then
                canUpdate = True
            End If

            If canUpdate Then

                ' Both listings are taken before the new Save_ folder is created, so only older
                ' Save_ folders can appear in them.
                Dim Directories() As String = System.IO.Directory.GetDirectories(SharedDirectory)
                Dim Files() As String = System.IO.Directory.GetFiles(SharedDirectory)
                ' Dots in the version become underscores: "2.1.3" gives the folder "Save_2_1_3".
                System.IO.Directory.CreateDirectory(SharedDirectory & "\Save_" & VersionNumber.Replace(".", "_") & "\")

                Dim i As Integer
                Dim F As String
                For i = 0 To Directories.Length - 1

                    F = Directories(i).Replace("/", "\")

                    ' Earlier Save_ backups stay in place, which stops backups from being nested
                    ' inside one another.
                    If Not F.Contains("\Save_") Then
                        Dim DirSource, DirDestiny As String
                        DirSource = Directories(i)
                        DirDestiny = SharedDirectory & "\Save_" & VersionNumber.Replace(".", "_") & "\" & F.Substring(F.LastIndexOf("\") + 1)

                        ' Directory.Move fails if the target exists, so a backup from a rerun of
                        ' the same version is deleted first.
                        If System.IO.Directory.Exists(DirDestiny) Then
                            System.IO.Directory.Delete(DirDestiny, True)
                        End If

                        ' Subfolders are moved rather than copied, so the shared directory has no
                        ' subfolders until the new files arrive.
                        System.IO.Directory.Move(DirSource, DirDestiny)
                    End If
                Next

                For i = 0 To Files.Length - 1

                    F = Files(i).Replace("/", "\")
                    Dim FileSource, FileDestiny As String
                    FileSource = Files(i)
                    FileDestiny = SharedDirectory & "\Save_" & VersionNumber.Replace(".", "_") & "\" & F.Substring(F.LastIndexOf("\") + 1)
                    If System.IO.File.Exists(FileDestiny) Then
                        System.IO.File.Delete(FileDestiny)
                    End If

                    ' The version file is moved out rather than copied. Until FileWrite runs, the
                    ' directory has no version file, so an interrupted update reads as "0" and is
                    ' retried next time.
                    If Files(i) = fileVersionName Then
                        System.IO.File.Move(FileSource, FileDestiny)
                    Else
                        System.IO.File.Copy(FileSource, FileDestiny)
                    End If

                Next

                ' copy files from local to shared directory
                ', also check whether shared files are up-to-date
                For Each f In FilesList
                    ' Only the file name is kept, so every listed file lands directly in
                    ' SharedDirectory whatever its local folder.
                    Dim FF As String = f.Replace("/", "\")
                    FF = FF.Substring(FF.LastIndexOf("\") + 1)
                    If System.IO.File.Exists(SharedDirectory & "\" & FF) Then
                        ' Without an SBO application object a Windows message box asks the
                        ' question; otherwise the SBO one does.
                        If SBOTools.SBOapp Is Nothing Then
                            If pForceUpdate OrElse MsgBox("Le fichier """ & FF & """ n'est pas à jour. Souhaitez vous le mettre à jour ? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                System.IO.File.Copy(f, SharedDirectory & "\" & FF, True)
                            End If
                        Else
                            ' Button 1 is "Oui", so a return value of 1 means the user agreed to
                            ' overwrite.
                            If pForceUpdate OrElse SBOTools.SBOapp.MessageBox("Le fichier """ & FF & """ n'est pas à jour. Souhaitez vous le mettre à jour ? ", 1, "Oui", "Non", "") = 1 Then
                                System.IO.File.Copy(f, SharedDirectory & "\" & FF, True)
                            End If
                        End If
                    Else
                        ' New files are copied without asking.
                        System.IO.File.Copy(f, SharedDirectory & "\" & FF, True)
                    End If
                Next

                ' update ver file !
                Objets.FileWrite(fileVersionName, VersionNumber, False, False, Nothing)
            End If

        Catch ex As Exception
            ' Errors are shown and swallowed, so callers never see an exception from this method.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' MAJ du répertoire de base si on lance à partir de l'enregistrement (pour ne pas avoir le message de MSJ !
    ''' </summary>
    ''' <param name="SharedDirectory"></param>
    ''' <remarks></remarks>
    Public Shared Sub UpdateLocalDirectory(ByVal SharedDirectory As String, Optional ByVal LocalDirectory As String = Nothing, Optional ByVal SearchPatern As String = Nothing)
        ' By default the files are copied into the running application's folder.
        If LocalDirectory Is Nothing Then
            LocalDirectory = My.Application.Info.DirectoryPath
        End If

        Dim Files() As String
        If SearchPatern Is Nothing Then
            Files = System.IO.Directory.GetFiles(SharedDirectory)
        Else
            Files = System.IO.Directory.GetFiles(SharedDirectory, SearchPatern)
        End If

        For Each fremote As String In Files
            Dim F As String = fremote.Replace("/", "\")
            F = F.Substring(F.LastIndexOf("\") + 1)
            ' Any name ending in "ver", not only ".ver" files, is skipped, so version markers are
            ' never copied down.
            If F.EndsWith("ver") Then
            Else

                If (System.IO.File.Exists(LocalDirectory & "\" & F)) Then
                    ' Any difference in UTC last-write time triggers a copy, so a local file newer
                    ' than the shared one is also overwritten.
                    If System.IO.File.GetLastWriteTimeUtc(fremote) = System.IO.File.GetLastWriteTimeUtc(LocalDirectory & "\" & F) Then
                    Else
                        System.IO.File.Copy(fremote, LocalDirectory & "\" & F, True)
                    End If
                Else
                    System.IO.File.Copy(fremote, LocalDirectory & "\" & F, True)
                End If
            End If
        Next
    End Sub

End Class
