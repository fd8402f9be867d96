Imports IXVINOR_GeneralServiceSettings

''' <summary>
''' Paramètres généraux du service, un champ par paramètre (nommé comme sa clé de registre).
''' OK les enregistre là où clsGeneralSetting les lit ; Annuler les laisse.
''' </summary>
Public Class FrmParametresGeneraux
    Inherits Form

    ''' <summary>
    ''' Holds the settings object passed in. The form changes it only when OK is clicked, so Cancel
    ''' leaves it as it was.
    ''' </summary>
    Private ReadOnly vSettings As clsGeneralSetting
    ''' <summary>
    ''' With two columns, each Champ call fills one row: its label goes in column 0 and its control
    ''' in column 1.
    ''' </summary>
    Private ReadOnly vChamps As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
    ''' <summary>
    ''' WithEvents is needed for the Handles clause on bOK_Click. DialogResult closes the dialog
    ''' once the Click handler has run.
    ''' </summary>
    Private WithEvents bOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly bAnnuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}

    Public Sub New(pSettings As clsGeneralSetting)
        vSettings = pSettings
        Text = "Paramètres généraux"
        ClientSize = New Size(460, 560)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ' Enter triggers OK and Escape triggers Annuler.
        AcceptButton = bOK : CancelButton = bAnnuler
        Dim vBoutons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        ' Right-to-left flow puts the first control added, Annuler, at the right edge and OK to
        ' its left.
        vBoutons.Controls.AddRange(New Control() {bAnnuler, bOK})
        ' Docked controls are laid out from the last added to the first. The bottom button bar
        ' therefore claims its strip before the Fill panel takes the remaining space.
        Controls.Add(vChamps) : Controls.Add(vBoutons)

        Dim cTypeServeur As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        LorriNo.SBOTools.CBLoadServerType(cTypeServeur, LorriNo.SBOTools.SupportedServerType.MSSQL_AND_HANA)
        ' The combo holds the text form of the server type, so bOK_Click turns it back with
        ' Str2ServerType.
        cTypeServeur.SelectedItem = LorriNo.SBOTools.ServerType2Str(pSettings.ServerType)
        Dim cNiveau As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        ' The level names come from the enum itself, so Enum.Parse in bOK_Click can read the
        ' selected name back.
        cNiveau.Items.AddRange([Enum].GetNames(GetType(clsGeneralSetting.Logger.En_LogDetail)))
        cNiveau.SelectedItem = pSettings.LogLevel.ToString

        Champ("Serveur", "Serveur SQL", New TextBox With {.Text = pSettings.Server})
        Champ("TypeServeur", "Type de serveur", cTypeServeur)
        Champ("ServeurLicence", "Serveur de licences", New TextBox With {.Text = pSettings.LicenseServer})
        Champ("AuthentificationWindows", "Authentification Windows", New CheckBox With {.Checked = pSettings.UseTrusted})
        Champ("UtilisateurSQL", "Utilisateur SQL", New TextBox With {.Text = pSettings.DBUser})
        ' UseSystemPasswordChar only masks the display; Text still returns the plain password.
        Champ("MotDePasseSQL", "Mot de passe SQL", New TextBox With {.Text = pSettings.DBPassword, .UseSystemPasswordChar = True})
        Champ("UtilisateurB1", "Utilisateur B1", New TextBox With {.Text = pSettings.B1User})
        Champ("MotDePasseB1", "Mot de passe B1", New TextBox With {.Text = pSettings.B1Password, .UseSystemPasswordChar = True})
        Champ("Societes", "Sociétés (séparées par ;)", New TextBox With {.Text = pSettings.Societes})
        Champ("ErreurParMail", "Erreurs par mail", New CheckBox With {.Checked = pSettings.ErrToMail})
        Champ("ServeurSMTP", "Serveur SMTP (hôte[:port])", New TextBox With {.Text = pSettings.SMTPServer})
        Champ("SSL", "SSL", New CheckBox With {.Checked = pSettings.SMTPSSL})
        Champ("LoginSMTP", "Login SMTP", New TextBox With {.Text = pSettings.SMTPLogin})
        Champ("MotDePasseSMTP", "Mot de passe SMTP", New TextBox With {.Text = pSettings.SMTPPassword, .UseSystemPasswordChar = True})
        Champ("Expediteur", "Expéditeur", New TextBox With {.Text = pSettings.MailFrom})
        Champ("Destinataire", "Destinataire", New TextBox With {.Text = pSettings.MailTo})
        Champ("Copie", "Copie", New TextBox With {.Text = pSettings.MailCC})
        Champ("NiveauLog", "Niveau de journal", cNiveau)
        Champ("FichierLog", "Fichier journal", New TextBox With {.Text = pSettings.LogFile})
    End Sub

    ''' <summary>
    ''' The control's Name becomes the key that Valeur and Coche look it up by, so the keys used in
    ''' bOK_Click must match those given here.
    ''' </summary>
    Private Sub Champ(pCle As String, pLibelle As String, pCtl As Control)
        pCtl.Name = pCle
        pCtl.Width = 250
        vChamps.Controls.Add(New Label With {.Text = pLibelle, .AutoSize = True, .Anchor = AnchorStyles.Left})
        vChamps.Controls.Add(pCtl)
    End Sub

    Private Function Valeur(pCle As String) As String
        ' For a DropDownList combo, Text is the selected item's text. A CheckBox's Text is its
        ' caption, so checkboxes are read with Coche instead.
        Return vChamps.Controls(pCle).Text
    End Function

    Private Function Coche(pCle As String) As Boolean
        ' The cast only succeeds when the key names a CheckBox.
        Return CType(vChamps.Controls(pCle), CheckBox).Checked
    End Function

    ''' <summary>
    ''' Each field is copied back into the shared settings, and Save is called once at the end.
    ''' </summary>
    Private Sub bOK_Click(sender As Object, e As EventArgs) Handles bOK.Click
        With vSettings
            .Server = Valeur("Serveur") : .ServerType = LorriNo.SBOTools.Str2ServerType(Valeur("TypeServeur"))
            .LicenseServer = Valeur("ServeurLicence") : .UseTrusted = Coche("AuthentificationWindows")
            .DBUser = Valeur("UtilisateurSQL") : .DBPassword = Valeur("MotDePasseSQL")
            .B1User = Valeur("UtilisateurB1") : .B1Password = Valeur("MotDePasseB1")
            .Societes = Valeur("Societes") : .ErrToMail = Coche("ErreurParMail")
            .SMTPServer = Valeur("ServeurSMTP") : .SMTPSSL = Coche("SSL")
            .SMTPLogin = Valeur("LoginSMTP") : .SMTPPassword = Valeur("MotDePasseSMTP")
            .MailFrom = Valeur("Expediteur") : .MailTo = Valeur("Destinataire") : .MailCC = Valeur("Copie")
            ' Enum.Parse needs a selected level name. With no selection the text is empty and
            ' Parse throws.
            .LogLevel = [Enum].Parse(GetType(clsGeneralSetting.Logger.En_LogDetail), Valeur("NiveauLog"))
            .LogFile = Valeur("FichierLog")
            .Save()
        End With
    End Sub
End Class
