''' <summary>
''' Dialog that collects a SQL login and password: callers may preset Login and Pass, Load shows
''' them, OK stores them only when both are filled, and Cancel clears them.
''' </summary>
Public Class AskSqlCon

    Public Login, Pass As String

    Private Sub bSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSave.Click

        Login = tSQLLogin.Text
        Pass = tSqlPass.Text

        ' Either field being empty keeps the dialog open.
        If Login = "" Or Pass = "" Then
            MsgBox("Les informations de connexions ne sont pas complètes", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub AskSqlCon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tSQLLogin.Text = Login
        tSqlPass.Text = Pass
    End Sub

    Private Sub bAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnuler.Click
        ' Cleared so a cancelled dialog returns empty strings.
        Login = ""
        Pass = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
