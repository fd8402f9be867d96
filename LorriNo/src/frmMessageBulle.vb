''' <summary>
''' Bulle d'information sans bordure (LicenseLib.bParcourir_Click) : GoUp l'affiche en fondu jusqu'à
''' OpaciteNominale (0-255) en glissant vers la position donnée par BackGround_Move ; GoAway l'efface
''' puis la ferme.
''' </summary>
Public Class frmMessageBulle
    Inherits Form

    ''' <summary>
    ''' The value is on the 0-255 scale used by SetOpacite, and GoUp fades toward it.
    ''' </summary>
    Public OpaciteNominale As Integer = 255
    Private lInfos As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter}
    Private WithEvents tAnim As New Timer With {.Interval = 20}
    Private _X, _Y, _Vitesse As Integer
    Private _Cible As Integer

    Public Sub frmMessageBulle_Load(ByVal sender As Object, ByVal e As EventArgs)
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        BackColor = Drawing.Color.LightYellow
        Size = New Drawing.Size(320, 60)
        Controls.Add(lInfos)
        ' The target equals the current position and the speed is 1, so the bubble stays still
        ' until BackGround_Move sets a target.
        _X = Left : _Y = Top : _Vitesse = 1
    End Sub

    Public Sub SetOpacite(ByVal pOpacite As Integer)
        ' The value is clamped to 0-255 and then mapped to the form's 0-1 Opacity. For example,
        ' 300 gives 1.0 and 128 gives about 0.5.
        Opacity = Math.Max(0, Math.Min(255, pOpacite)) / 255
    End Sub

    Public Sub SetInfos(ByVal pTexte As String)
        lInfos.Text = pTexte
    End Sub

    Public Sub BackGround_Move(ByVal pX As Integer, ByVal pY As Integer, ByVal pVitesse As Integer)
        _X = pX : _Y = pY : _Vitesse = Math.Max(1, pVitesse)
    End Sub

    Public Sub GoUp()
        _Cible = OpaciteNominale
        tAnim.Start()
    End Sub

    Public Sub GoAway()
        _Cible = 0
        ' Pinning the target to the current position stops any movement, so only the fade runs.
        _X = Left : _Y = Top
        tAnim.Start()
    End Sub

    Private Sub tAnim_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tAnim.Tick
        ' The form moves at most _Vitesse pixels per axis per tick and never overshoots. For
        ' example, Left 100 with target 105 and speed 3 gives 103 and then 105.
        Left += Math.Sign(_X - Left) * Math.Min(_Vitesse, Math.Abs(_X - Left))
        Top += Math.Sign(_Y - Top) * Math.Min(_Vitesse, Math.Abs(_Y - Top))
        Dim iOpacite As Integer = CInt(Opacity * 255)
        ' Opacity changes by at most 8 per 20 ms tick, so a full fade from 255 to 0 takes 32
        ' ticks.
        SetOpacite(iOpacite + Math.Sign(_Cible - iOpacite) * Math.Min(8, Math.Abs(_Cible - iOpacite)))
        If CInt(Opacity * 255) = _Cible AndAlso Left = _X AndAlso Top = _Y Then
            tAnim.Stop()
            ' The form closes only after a fade-out; a fade-in leaves it open.
            If _Cible = 0 Then Close()
        End If
    End Sub

End Class
