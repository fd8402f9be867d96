''' <summary>
''' Fenêtre Windows de la licence (LicenseLib.ShowWindowsFrmLicense, sans client SAP) : état de la
''' licence chargée par le dernier CheckLicense.
''' </summary>
Public Class FrmLicServ
    Inherits Form

    ''' <summary>
    ''' Field initializers run before the constructor body, so these four rows are added to Controls
    ''' before the close button. Each row sits 24 pixels below the one before it, starting at y=12
    ''' (12, 36, 60, 84), and only the value label of each row is kept.
    ''' </summary>
    Friend lInstallNr As Label = Ligne("Numéro d'installation", 12)
    Friend lNbUsers As Label = Ligne("Nombre d'utilisateurs", 36)
    Friend lDateExpir As Label = Ligne("Date d'expiration", 60)
    Friend lStatus As Label = Ligne("Statut", 84)

    Public Sub New()
        ' A fixed dialog with no maximize or minimize box keeps the hand-placed layout at its 340
        ' by 150 client size.
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Drawing.Size(340, 150)
        ' At y=114 the button sits below the last row (y=84) and inside the 150-pixel client
        ' height.
        Dim bFermer As New Button With {.Text = "&Fermer", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(252, 114)}
        Controls.Add(bFermer)
        ' One button serves as both AcceptButton and CancelButton, so Enter and Escape both close
        ' the dialog with OK.
        AcceptButton = bFermer : CancelButton = bFermer
    End Sub

    ''' <summary>
    ''' Builds one row: a caption label at x=12 and a value label at x=160 at the same height. Both
    ''' are added to Controls, and only the value label is returned so the caller can fill it later.
    ''' </summary>
    Private Function Ligne(ByVal pLibelle As String, ByVal pY As Integer) As Label
        Dim l As New Label With {.Location = New Drawing.Point(160, pY), .AutoSize = True}
        Controls.AddRange({New Label With {.Text = pLibelle, .Location = New Drawing.Point(12, pY), .AutoSize = True}, l})
        Return l
    End Function

    ''' <summary>
    ''' Only reads the shared LicenseLib values, so it shows whatever the last load or CheckLicense
    ''' left and checks nothing itself. ShowWindowsFrmLicense calls it before ShowDialog.
    ''' </summary>
    Public Sub FrmLicServ_Refresh()
        Text = "Licence " & LicenseLib.AppName
        lInstallNr.Text = LicenseLib.InstallNr
        lNbUsers.Text = LicenseLib.NbUsers.ToString
        lDateExpir.Text = Format(LicenseLib.ExpirationDate, "dd/MM/yyyy")
        ' Green is used for Valid only; every other status, including ForValidate, is drawn in
        ' maroon.
        lStatus.ForeColor = If(LicenseLib.Statut = LicenseLib.enLicenseStatut.Valid, Drawing.Color.Green, Drawing.Color.Maroon)
        Select Case LicenseLib.Statut
            Case LicenseLib.enLicenseStatut.Valid : lStatus.Text = "Valide"
            Case LicenseLib.enLicenseStatut.Empty : lStatus.Text = "Licence absente"
            Case LicenseLib.enLicenseStatut.Corrupted : lStatus.Text = "Licence corrompue"
            Case LicenseLib.enLicenseStatut.Expired : lStatus.Text = "Licence expirée"
            Case LicenseLib.enLicenseStatut.InvalidInstallNr : lStatus.Text = "Numéro d'installation incorrect"
            Case LicenseLib.enLicenseStatut.InvalidUser : lStatus.Text = "L'utilisateur n'a pas de licence"
            Case LicenseLib.enLicenseStatut.TooManyUsers : lStatus.Text = "Licence affectée à trop d'utilisateurs"
            ' ForValidate (loaded but not yet checked) has no case of its own and shows "-".
            Case Else : lStatus.Text = "-"
        End Select
    End Sub

End Class
