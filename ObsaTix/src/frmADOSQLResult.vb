Imports System.Drawing
Imports System.Windows.Forms

''' <summary>Affiche dans une grille en lecture seule le résultat d'une requête lue par ADO.</summary>
Public Class frmADOSQLResult
    Inherits Form

    ''' <summary>
    ''' The grid is read-only and cannot add or delete rows, so the form only shows the query result
    ''' and never edits it.
    ''' </summary>
    Private dgv As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
    Private lInfo As New Label With {.Dock = DockStyle.Bottom, .Height = 20}

    Public Sub New(pADOcn As ADODB.Connection, pSQLRequest As String, Optional pHeaderText As String = "Résultat de requête", Optional pAutoResize As Boolean = False, Optional pFrmParent As Form = Nothing)
        Text = pHeaderText
        Size = New Size(800, 500)
        ' The Fill grid is added before the Bottom label so that the label takes its strip at the
        ' bottom and the grid fills the space that is left.
        Controls.Add(dgv) : Controls.Add(lInfo)
        If pFrmParent IsNot Nothing Then
            Owner = pFrmParent : StartPosition = FormStartPosition.CenterParent
        End If
        If pAutoResize Then dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        ' Any failure while reading the query is shown in the status label instead of being
        ' raised. In that case the grid has no data source and stays empty.
        Try
            Dim dt As DataTable = ADOTools.QueryToDataTable(pSQLRequest, pADOcn)
            dgv.DataSource = dt
            lInfo.Text = dt.Rows.Count & " ligne(s)"
        Catch ex As Exception
            lInfo.Text = "Erreur : " & ex.Message
        End Try
    End Sub
End Class
