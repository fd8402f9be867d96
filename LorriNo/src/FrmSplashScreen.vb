''' <summary>
''' Ecran de démarrage de clsAddOnLauncher.LanceAddon : une ligne (image + texte) par étape.
''' ImageList1 : image 0 = échec, image 1 = étape terminée.
''' </summary>
Public Class FrmSplashScreen
    Inherits Form

    ''' <summary>
    ''' Only the update and up-to-date labels are kept, so those are the only step texts a caller
    ''' can change after construction.
    ''' </summary>
    Friend tLoading, tUpdate, tUptoDate As Label
    Friend ImageCon, ImageFound, ImageUpdate, ImageUpToDate, ImageLaunch As PictureBox
    ''' <summary>
    ''' Filled in the constructor; callers set a PictureBox's image from this list by index.
    ''' </summary>
    Friend ImageList1 As New ImageList

    Public Sub New()
        Text = "Chargement"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Drawing.Size(340, 170)
        TopMost = True
        ' Two 16x16 solid bitmaps are added in this order, so index 0 is the firebrick one and
        ' index 1 the forest-green one. This matches the failure and finished convention in the
        ' class summary.
        For Each c As Drawing.Color In {Drawing.Color.Firebrick, Drawing.Color.ForestGreen}
            Dim b As New Drawing.Bitmap(16, 16)
            ' Using disposes the Graphics once the bitmap is painted; the bitmap itself stays with
            ' the image list.
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(b)
                g.Clear(c)
            End Using
            ImageList1.Images.Add(b)
        Next
        tLoading = New Label With {.Location = New Drawing.Point(12, 12), .AutoSize = True}
        Controls.Add(tLoading)
        ' Step rows start at y=40 and go down 24 pixels each, below the free loading label at
        ' y=12, and fit the 170-pixel client height.
        Ligne(ImageCon, "Connexion au serveur SAP", 40)
        Ligne(ImageFound, "Recherche de mise à jour", 64)
        tUpdate = Ligne(ImageUpdate, "Mise à jour", 88)
        tUptoDate = Ligne(ImageUpToDate, "Add-on à jour", 112)
        Ligne(ImageLaunch, "Lancement de l'add-on", 136)
    End Sub

    ''' <summary>
    ''' ByRef lets the helper create the PictureBox straight into the caller's field, which a ByVal
    ''' parameter could not do. Each picture starts with no image.
    ''' </summary>
    Private Function Ligne(ByRef pImage As PictureBox, ByVal pTexte As String, ByVal pY As Integer) As Label
        pImage = New PictureBox With {.Location = New Drawing.Point(12, pY), .Size = New Drawing.Size(16, 16)}
        Dim l As New Label With {.Location = New Drawing.Point(36, pY), .AutoSize = True, .Text = pTexte}
        Controls.AddRange({pImage, l})
        Return l
    End Function

End Class
