''' <summary>
''' Paramètres de la connexion de lecture (SBOTools.DefineReadingCon) ; OK valide la saisie.
''' </summary>
Public Class frmReadingParams
    Inherits Form

    Friend cReadingActive As New CheckBox With {.Text = "Connexion de lecture active", .Location = New Drawing.Point(12, 12), .AutoSize = True}
    ''' <summary>
    ''' Field initializers run before the constructor body, so these labelled boxes are placed on
    ''' the form first. The rows are 26 pixels apart.
    ''' </summary>
    Friend tSQLServer2 As TextBox = Champ("Serveur", 40)
    Friend tPort As TextBox = Champ("Port", 66)
    Friend tSQLLogin2 As TextBox = Champ("Utilisateur", 92)
    Friend tSQLPassword2 As TextBox = Champ("Mot de passe", 118)

    Public Sub New()
        Text = "Connexion de lecture"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Drawing.Size(320, 186)
        tSQLPassword2.UseSystemPasswordChar = True
        ' Each button's DialogResult closes the dialog with OK or Cancel when it was opened with
        ' ShowDialog. AcceptButton and CancelButton map Enter and Escape to them.
        Dim bOK As New Button With {.Text = "&Ok", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(126, 150)}
        Dim bAnnuler As New Button With {.Text = "&Annuler", .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(216, 150)}
        Controls.AddRange({cReadingActive, bOK, bAnnuler})
        AcceptButton = bOK : CancelButton = bAnnuler
    End Sub

    ''' <summary>
    ''' Adds a label at x 12 and a 196-pixel box at x 110, 3 pixels above the label, and returns the
    ''' box so that the field can hold it.
    ''' </summary>
    Private Function Champ(ByVal pLibelle As String, ByVal pY As Integer) As TextBox
        Dim t As New TextBox With {.Location = New Drawing.Point(110, pY - 3), .Width = 196}
        Controls.AddRange({New Label With {.Text = pLibelle, .Location = New Drawing.Point(12, pY), .AutoSize = True}, t})
        Return t
    End Function

End Class
