Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Boîte de message à trois boutons libellés au choix ; ShowMsg rend le numéro (1 à 3) du bouton cliqué, 0 si fermée.</summary>
Public Class frmMessageBoxOO
    Inherits Form

    Public Enum en_TypeMsg
        avertissement
        AddLib
        Question
    End Enum

    ''' <summary>
    ''' _Choix stays 0 unless a button handler sets it. Closing the box from its title bar therefore
    ''' makes ShowMsg return 0.
    ''' </summary>
    Private _Choix As Integer = 0

    Public Shared Function ShowMsg(pTexte As String, Optional pBoutonDefaut As Integer = 1, Optional pBouton1 As String = "OK", Optional pBouton2 As String = Nothing, Optional pBouton3 As String = Nothing, Optional pTitre As String = Nothing, Optional pType As en_TypeMsg = en_TypeMsg.avertissement) As Integer
        Using f As New frmMessageBoxOO
            f.Text = If(String.IsNullOrEmpty(pTitre), Application.ProductName, pTitre)
            f.FormBorderStyle = FormBorderStyle.FixedDialog : f.MaximizeBox = False : f.MinimizeBox = False
            f.StartPosition = FormStartPosition.CenterScreen : f.AutoSize = True : f.AutoSizeMode = AutoSizeMode.GrowAndShrink
            ' Question shows the question icon and AddLib shows the information icon. Every other
            ' value shows the warning icon.
            Dim ico As Icon = If(pType = en_TypeMsg.Question, SystemIcons.Question, If(pType = en_TypeMsg.AddLib, SystemIcons.Information, SystemIcons.Warning))
            Dim tlp As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .RowCount = 2, .Padding = New Padding(10)}
            tlp.Controls.Add(New PictureBox With {.Image = ico.ToBitmap, .Size = New Size(36, 36)}, 0, 0)
            tlp.Controls.Add(New Label With {.Text = pTexte, .AutoSize = True, .MaximumSize = New Size(450, 0), .Margin = New Padding(8, 8, 3, 12)}, 1, 0)
            Dim flp As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Anchor = AnchorStyles.Right}
            Dim sLibelles() As String = {pBouton1, pBouton2, pBouton3}
            ' The buttons are added from 3 down to 1 into a right-to-left flow. Button 3 lands on
            ' the right and button 1 on the left, so they read 1, 2, 3.
            For i As Integer = 3 To 1 Step -1
                ' A null or empty caption drops only that button, and the others keep their
                ' position numbers. For example, captions for 1 and 3 alone give buttons that
                ' return 1 and 3.
                If String.IsNullOrEmpty(sLibelles(i - 1)) Then Continue For
                ' The number is copied on each pass so that each click handler returns its own
                ' button's number.
                Dim iNum As Integer = i
                Dim b As New Button With {.Text = sLibelles(i - 1), .AutoSize = True, .MinimumSize = New Size(75, 0)}
                AddHandler b.Click, Sub()
                                        f._Choix = iNum
                                        f.Close()
                                    End Sub
                flp.Controls.Add(b)
                ' AcceptButton is set only when pBoutonDefaut matches a button that is shown.
                ' Otherwise Enter has no default button.
                If iNum = pBoutonDefaut Then f.AcceptButton = b
            Next
            tlp.Controls.Add(flp, 0, 1)
            tlp.SetColumnSpan(flp, 2)
            f.Controls.Add(tlp)
            f.ShowDialog()
            ' _Choix is read after the modal ShowDialog returns and before Using disposes the
            ' form.
            Return f._Choix
        End Using
    End Function
End Class
