''' <summary>
''' Dialog that records whether the user confirmed. Result starts as Cancel and becomes Ok only
''' through bOK, so bAnnuler or any other close leaves Cancel for the caller to read.
''' </summary>
Public Class frmConfirmeMetaData

    Public Result As MsgBoxResult = MsgBoxResult.Cancel

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        Result = MsgBoxResult.Ok
        Me.Close()
    End Sub

    Private Sub bAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnuler.Click
        Me.Close()
    End Sub
End Class
