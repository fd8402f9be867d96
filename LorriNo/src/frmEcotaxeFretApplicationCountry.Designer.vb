<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEcotaxeFretApplicationCountry
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.clbFretsSAP = New System.Windows.Forms.CheckedListBox()
        Me.cmsRefresh = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RafraîchirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.clbPays = New System.Windows.Forms.CheckedListBox()
        Me.bApply = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmsRefresh.SuspendLayout()
        Me.SuspendLayout()
        '
        'clbFretsSAP
        '
        Me.clbFretsSAP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbFretsSAP.CheckOnClick = True
        Me.clbFretsSAP.ContextMenuStrip = Me.cmsRefresh
        Me.clbFretsSAP.FormattingEnabled = True
        Me.clbFretsSAP.Location = New System.Drawing.Point(12, 35)
        Me.clbFretsSAP.Name = "clbFretsSAP"
        Me.clbFretsSAP.Size = New System.Drawing.Size(210, 364)
        Me.clbFretsSAP.TabIndex = 0
        '
        'cmsRefresh
        '
        Me.cmsRefresh.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RafraîchirToolStripMenuItem})
        Me.cmsRefresh.Name = "cmsRefresh"
        Me.cmsRefresh.Size = New System.Drawing.Size(121, 26)
        '
        'RafraîchirToolStripMenuItem
        '
        Me.RafraîchirToolStripMenuItem.Name = "RafraîchirToolStripMenuItem"
        Me.RafraîchirToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.RafraîchirToolStripMenuItem.Text = "Rafraîchir"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(201, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Liste des frets SAP avec règle de calcul :"
        '
        'clbPays
        '
        Me.clbPays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbPays.CheckOnClick = True
        Me.clbPays.ContextMenuStrip = Me.cmsRefresh
        Me.clbPays.FormattingEnabled = True
        Me.clbPays.Location = New System.Drawing.Point(228, 35)
        Me.clbPays.Name = "clbPays"
        Me.clbPays.Size = New System.Drawing.Size(210, 364)
        Me.clbPays.TabIndex = 2
        '
        'bApply
        '
        Me.bApply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bApply.Location = New System.Drawing.Point(13, 406)
        Me.bApply.Name = "bApply"
        Me.bApply.Size = New System.Drawing.Size(425, 23)
        Me.bApply.TabIndex = 3
        Me.bApply.Text = "Appliquer les pays au frets"
        Me.bApply.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(225, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Pays d'application du calcul :"
        '
        'frmEcotaxeFretApplicationCountry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 438)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bApply)
        Me.Controls.Add(Me.clbPays)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.clbFretsSAP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmEcotaxeFretApplicationCountry"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Pays d'application des calculs sur les frets SAP"
        Me.cmsRefresh.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents clbFretsSAP As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clbPays As System.Windows.Forms.CheckedListBox
    Friend WithEvents bApply As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmsRefresh As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RafraîchirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
