' Shows a drop-down of OEXD expenses whose U_OPT1_EcoTypeCalc is not '-', read through the shared
' SBOTools.ADO.ADOcnSBO connection. After the form closes, the caller reads the chosen expense's
' code from the public ExpnsCode field. The list and its name-to-code dictionary are rebuilt on
' load and each time the drop-down opens.
Imports SAPquadaTec

Public Class frmEcotaxe_FretChoice
    Private dicFret As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Stays 0 when the form is closed without a selection, so callers can treat 0 as "no choice".
    ''' </summary>
    Public ExpnsCode As Integer = 0

    Private Sub frmEcotaxe_FretChoice_Load(sender As Object, e As EventArgs) Handles Me.Load

        LoadFretsSAPInCB()
    End Sub

    Sub New(pFretName As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Designer texts may contain the "@[Ecotaxe]" placeholder, which is replaced here by the
        ' name passed in.
        Me.Text = ReplaceAlias(Me.Text, pFretName)
        Me.Label1.Text = ReplaceAlias(Me.Label1.Text, pFretName)

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#Region "Methods"

    Private Function ReplaceAlias(pTextWithAlias As String, Optional pEcotaxe As String = "") As String
        Return pTextWithAlias.Replace("@[Ecotaxe]", pEcotaxe)
    End Function

    Private Sub LoadFretsSAPInCB()

        Dim dt As DataTable
        Me.ComboBox1.Items.Clear()
        Me.dicFret.Clear()
        dt = ObsaTix.ADOTools.QueryToDataTable("SELECT ""ExpnsCode"", ""ExpnsName"" FROM OEXD WHERE ""U_OPT1_EcoTypeCalc"" <> '-' ORDER BY ""ExpnsName""", SBOTools.ADO.ADOcnSBO, "")

        For Each drw As DataRow In dt.Rows

            Me.dicFret.Add(drw("ExpnsName"), drw("ExpnsCode"))
            Me.ComboBox1.Items.Add(drw("ExpnsName"))
        Next

    End Sub

#End Region

    Private Sub bValid_Click(sender As Object, e As EventArgs) Handles bValid.Click

        If Me.ComboBox1.SelectedItem IsNot Nothing Then
            ' The combo box holds only names, so the code is found through dicFret.
            Me.ExpnsCode = Me.dicFret(Me.ComboBox1.SelectedItem)
        End If

        Me.Close()

    End Sub

    Private Sub bOpenFretSAP_Click(sender As Object, e As EventArgs) Handles bOpenFretSAP.Click

        ' Opens SAP menu item "1560". Expenses created there show up at the next drop-down,
        ' because the list reloads then.
        SBOTools.SBOapp.ActivateMenuItem("1560")
    End Sub

    ''' <summary>
    ''' Reloading clears the items, so any earlier selection is lost each time the list opens.
    ''' </summary>
    Private Sub ComboBox1_DropDown(sender As Object, e As EventArgs) Handles ComboBox1.DropDown
        LoadFretsSAPInCB()
    End Sub
End Class
