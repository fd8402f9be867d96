Public Class frmEcotaxeFretApplicationCountry
    Private cnADO As ADODB.Connection = Nothing
    Private dicFret As New Dictionary(Of String, Integer)
    Private dicCountry As New Dictionary(Of String, String)

    Sub New(ByRef pCnADO As ADODB.Connection)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.cnADO = pCnADO
    End Sub

    Private Sub frmFretApplicationCountry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFretsSAPInCLB()
        LoadCountrySAPInCLB()
    End Sub

#Region "Methods"

    Private Sub LoadFretsSAPInCLB()

        Dim dt As DataTable
        Me.clbFretsSAP.Items.Clear()
        Me.dicFret.Clear()
        dt = ObsaTix.ADOTools.QueryToDataTable("SELECT ""ExpnsCode"", ""ExpnsName"" FROM OEXD WHERE ""U_OPT1_EcoTypeCalc"" <> '-' ORDER BY ""ExpnsName""", Me.cnADO, "")

        For Each drw As DataRow In dt.Rows

            ' The list and the dictionary are filled from the same row, so every checked name can
            ' be looked up later. Dictionary.Add throws if two expenses share a name, which aborts
            ' loading.
            Me.dicFret.Add(drw("ExpnsName"), drw("ExpnsCode"))
            Me.clbFretsSAP.Items.Add(drw("ExpnsName"), False)
        Next

    End Sub

    Private Sub LoadCountrySAPInCLB()

        Dim dt As DataTable
        Me.clbPays.Items.Clear()
        Me.dicCountry.Clear()
        dt = ObsaTix.ADOTools.QueryToDataTable("SELECT ""Code"", ""Name"" FROM OCRY ORDER BY ""Name""", Me.cnADO, "")

        For Each drw As DataRow In dt.Rows

            ' Countries are keyed by Name as well, so a duplicate country name in OCRY makes Add
            ' throw during load or refresh.
            Me.dicCountry.Add(drw("Name"), drw("Code"))
            Me.clbPays.Items.Add(drw("Name"), False)
        Next

    End Sub

    Private Sub RafraîchirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RafraîchirToolStripMenuItem.Click
        LoadFretsSAPInCLB()
        LoadCountrySAPInCLB()
    End Sub

#End Region

    ''' <summary>
    ''' Any error from ApplyInBDD is shown in a message box instead of propagating. Pairs inserted
    ''' before the failure stay in the table.
    ''' </summary>
    Private Sub bApply_Click(sender As Object, e As EventArgs) Handles bApply.Click

        Try
            Call ApplyInBDD()
            MsgBox("Les pays ont été appliqués pour les frets SAP.", vbInformation)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Application des pays dans les frets SAP")
        End Try

    End Sub

    Private Sub ApplyInBDD()
        Dim sFret As String
        Dim dt As DataTable
        Dim sCountry As String
        Dim iCountryCode As Integer

        For Each IChk As Object In Me.clbFretsSAP.CheckedItems
            sFret = IChk

            For Each JChk As Object In Me.clbPays.CheckedItems
                sCountry = JChk

                ' A pair is matched on the freight code as a number and the country code as quoted
                ' text. The country code is passed through StrClean before being placed in the
                ' SQL.
                dt = ObsaTix.ADOTools.QueryToDataTable("SELECT * FROM ""@OPT1_ECOTAXEP"" WHERE ""U_FretSAP"" = " & Me.dicFret(sFret).ToString & " AND ""U_Pays"" = '" & ObsaTix.Objets.StrClean(Me.dicCountry(sCountry), False) & "'", Me.cnADO, "")
                Select Case dt.Rows.Count
                    Case 0
                        ' The new Code is one more than the largest existing Code read as an
                        ' integer. On an empty table MAX yields NULL, so iCountryCode stays 0 and
                        ' numbering starts at 1. For example, a maximum of 41 gives Code and Name
                        ' '42'.
                        dt = ObsaTix.ADOTools.QueryToDataTable("SELECT MAX(CAST(""Code"" AS INTEGER)) FROM ""@OPT1_ECOTAXEP""", Me.cnADO, "")
                        iCountryCode = 0

                        If dt.Rows.Count = 1 AndAlso dt.Rows(0).Item(0) IsNot DBNull.Value Then
                            iCountryCode = dt.Rows(0).Item(0)
                        End If

                        Me.cnADO.Execute("INSERT INTO ""@OPT1_ECOTAXEP""(""Code"", ""Name"", ""U_FretSAP"", ""U_Pays"") VALUES('" & (iCountryCode + 1).ToString & "', '" & (iCountryCode + 1).ToString & "', " & Me.dicFret(sFret).ToString & ", '" & ObsaTix.Objets.StrClean(Me.dicCountry(sCountry), False) & "')")
                    Case 1
                        ' C'est bon ; Déjà prise en compte
                    Case Else
                        ' Throwing ends both loops, so the remaining pairs are not processed.
                        ' bApply_Click then reports the message.
                        Throw New Exception("ERREUR : Il doit y avoir qu'une seule application du pays """ & sCountry & """ sur le fret """ & sFret & """")

                End Select

            Next
        Next
    End Sub

End Class
