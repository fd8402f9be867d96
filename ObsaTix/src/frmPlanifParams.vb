Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Fenêtre de réglage d'une planification ; Prop n'est modifiée que par OK.</summary>
Public Class frmPlanifParams
    Inherits Form

    ''' <summary>
    ''' The ExecutionProperties object being edited. The Prop setter copies it into the controls,
    ''' and only bOK_Click writes the controls back into it.
    ''' </summary>
    Private _Prop As ExecutionProperties
    Private chkActif As New CheckBox With {.Text = "Planification active", .Location = New Point(12, 12), .AutoSize = True}
    Private nudIntervalle As New NumericUpDown With {.Minimum = 1, .Maximum = 100000, .Location = New Point(90, 40), .Width = 70}
    Private cbUnite As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(170, 40), .Width = 100}
    Private dtpDebut As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "HH:mm", .ShowUpDown = True, .Location = New Point(90, 70), .Width = 70}
    Private dtpFin As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "HH:mm", .ShowUpDown = True, .Location = New Point(200, 70), .Width = 70}
    ''' <summary>
    ''' Seven day boxes with indexes 0 to 6, matched to ExecutionProperties.NomsJours for their
    ''' captions and to the Jours array for their values.
    ''' </summary>
    Private chkJours(6) As CheckBox
    Private lDerniere As New Label With {.Location = New Point(12, 155), .AutoSize = True}
    ''' <summary>
    ''' WithEvents is needed for the Handles clause on bOK_Click.
    ''' </summary>
    Private WithEvents bOK As New Button With {.Text = "OK", .Location = New Point(124, 185)}
    ''' <summary>
    ''' Cancel closes the dialog through its DialogResult and leaves _Prop untouched.
    ''' </summary>
    Private bAnnuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(205, 185)}

    Public Sub New()
        Text = "Planification"
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent : ClientSize = New Size(300, 220)
        AcceptButton = bOK : CancelButton = bAnnuler
        cbUnite.Items.AddRange({"minute(s)", "heure(s)", "jour(s)"})
        Controls.AddRange({chkActif, New Label With {.Text = "Toutes les", .Location = New Point(12, 43), .AutoSize = True}, nudIntervalle, cbUnite,
                           New Label With {.Text = "Entre", .Location = New Point(12, 73), .AutoSize = True}, dtpDebut,
                           New Label With {.Text = "et", .Location = New Point(175, 73), .AutoSize = True}, dtpFin,
                           New Label With {.Text = "Jours :", .Location = New Point(12, 103), .AutoSize = True}, lDerniere, bOK, bAnnuler})
        For i As Integer = 0 To 6
            chkJours(i) = New CheckBox With {.Text = ExecutionProperties.NomsJours(i), .Location = New Point(12 + 41 * i, 122), .Width = 41}
            Controls.Add(chkJours(i))
        Next
        ' Going through the setter fills the controls with default values, so the form is
        ' consistent even if the caller never assigns Prop.
        Prop = New ExecutionProperties
    End Sub

    Public Property Prop As ExecutionProperties
        Get
            Return _Prop
        End Get
        Set(value As ExecutionProperties)
            ' Nothing is replaced by a new instance, so _Prop is never Nothing. The object passed
            ' in is the one OK later writes into.
            _Prop = If(value, New ExecutionProperties)
            chkActif.Checked = _Prop.Actif
            ' The value is clamped into the control's 1 to 100000 range, because NumericUpDown
            ' rejects values outside Minimum and Maximum. For example, 0 becomes 1 and 250000
            ' becomes 100000.
            nudIntervalle.Value = Math.Max(1, Math.Min(nudIntervalle.Maximum, _Prop.Intervalle))
            ' This relies on the enUnite values 0, 1 and 2 lining up with the three items added in
            ' the constructor, in that order.
            cbUnite.SelectedIndex = CInt(_Prop.Unite)
            ' Only the time of day is kept, placed on today's date for the HH:mm picker.
            dtpDebut.Value = Today.Add(_Prop.HeureDebut.TimeOfDay)
            dtpFin.Value = Today.Add(_Prop.HeureFin.TimeOfDay)
            For i As Integer = 0 To 6
                ' A missing or short Jours array leaves the missing days checked. For example, a
                ' five-entry array leaves boxes 5 and 6 checked.
                chkJours(i).Checked = _Prop.Jours Is Nothing OrElse i >= _Prop.Jours.Length OrElse _Prop.Jours(i)
            Next
            ' Date.MinValue marks a planning that has never run.
            lDerniere.Text = "Dernière exécution : " & If(_Prop.LastExecution = Date.MinValue, "jamais", _Prop.LastExecution.ToString("dd/MM/yyyy HH:mm"))
        End Set
    End Property

    Private Sub bOK_Click(sender As Object, e As EventArgs) Handles bOK.Click
        _Prop.Actif = chkActif.Checked
        _Prop.Intervalle = CInt(nudIntervalle.Value)
        _Prop.Unite = CType(cbUnite.SelectedIndex, ExecutionProperties.enUnite)
        ' The time is stored on Date.MinValue, so only its time-of-day part carries meaning.
        _Prop.HeureDebut = Date.MinValue.Add(dtpDebut.Value.TimeOfDay)
        _Prop.HeureFin = Date.MinValue.Add(dtpFin.Value.TimeOfDay)
        ' A fresh seven-entry array is always written, whatever length the previous one had.
        _Prop.Jours = New Boolean(6) {}
        For i As Integer = 0 To 6
            _Prop.Jours(i) = chkJours(i).Checked
        Next
        ' Setting DialogResult closes the modal form with OK once _Prop has been filled.
        DialogResult = DialogResult.OK
    End Sub
End Class
