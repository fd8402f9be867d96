<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEcotaxePromptManagement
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
        Me.cb_EcotaxeManagement = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.bOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cb_EcotaxeManagement
        '
        Me.cb_EcotaxeManagement.FormattingEnabled = True
        Me.cb_EcotaxeManagement.Location = New System.Drawing.Point(12, 25)
        Me.cb_EcotaxeManagement.Name = "cb_EcotaxeManagement"
        Me.cb_EcotaxeManagement.Size = New System.Drawing.Size(320, 21)
        Me.cb_EcotaxeManagement.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Quelle gestion de l'Ecotaxe est à utiliser ?"
        '
        'bOK
        '
        Me.bOK.Location = New System.Drawing.Point(257, 52)
        Me.bOK.Name = "bOK"
        Me.bOK.Size = New System.Drawing.Size(75, 23)
        Me.bOK.TabIndex = 2
        Me.bOK.Text = "Valider"
        Me.bOK.UseVisualStyleBackColor = True
        '
        'frmEcotaxePromptManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 83)
        Me.Controls.Add(Me.bOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cb_EcotaxeManagement)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEcotaxePromptManagement"
        Me.ShowInTaskbar = False
        Me.Text = "Gestion de l'Ecotaxe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cb_EcotaxeManagement As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bOK As System.Windows.Forms.Button
End Class
