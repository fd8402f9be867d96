''' <summary>
''' Dialog that asks for a clsEcotaxe.en_EcotaxeManagement choice, and the constructor appends the
''' database name to the title. The combo box gets the enum's names on its first drop-down, only
''' while it is still empty. bOK parses the selected name back into the enum value and closes the
''' form. With nothing selected or an undefined name, the form stays open. ReturnValue stays None
''' unless bOK succeeds.
''' </summary>
Public Class frmEcotaxePromptManagement

    ''' <summary>
    ''' Retourne la valeur de l'option séléctionnée
    ''' </summary>
    Private _ReturnValue As clsEcotaxe.en_EcotaxeManagement = clsEcotaxe.en_EcotaxeManagement.None
    Public ReadOnly Property ReturnValue() As clsEcotaxe.en_EcotaxeManagement
        Get
            Return _ReturnValue
        End Get
    End Property

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        Dim sel As String = CStr(cb_EcotaxeManagement.SelectedItem)
        If sel Is Nothing OrElse Not [Enum].IsDefined(GetType(clsEcotaxe.en_EcotaxeManagement), sel) Then Exit Sub
        _ReturnValue = CType([Enum].Parse(GetType(clsEcotaxe.en_EcotaxeManagement), sel), clsEcotaxe.en_EcotaxeManagement)
        Me.Close()
    End Sub

    Private Sub cb_EcotaxeManagement_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_EcotaxeManagement.DropDown
        If cb_EcotaxeManagement.Items.Count = 0 Then
            For Each s As String In [Enum].GetNames(GetType(clsEcotaxe.en_EcotaxeManagement))
                cb_EcotaxeManagement.Items.Add(s)
            Next
        End If
    End Sub

    Public Sub New(ByVal pDBName As String)
        InitializeComponent()

        Me.Text = Me.Text & " pour la base " & pDBName
    End Sub
End Class
