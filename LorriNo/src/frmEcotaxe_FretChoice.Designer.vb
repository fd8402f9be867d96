<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEcotaxe_FretChoice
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
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bValid = New System.Windows.Forms.Button()
        Me.bOpenFretSAP = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(15, 25)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(290, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(281, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Fret SAP paramétré pour accueillir l'Ecotaxe @[Ecotaxe] ?"
        '
        'bValid
        '
        Me.bValid.Location = New System.Drawing.Point(230, 52)
        Me.bValid.Name = "bValid"
        Me.bValid.Size = New System.Drawing.Size(75, 23)
        Me.bValid.TabIndex = 2
        Me.bValid.Text = "OK"
        Me.bValid.UseVisualStyleBackColor = True
        '
        'bOpenFretSAP
        '
        Me.bOpenFretSAP.Location = New System.Drawing.Point(15, 52)
        Me.bOpenFretSAP.Name = "bOpenFretSAP"
        Me.bOpenFretSAP.Size = New System.Drawing.Size(170, 23)
        Me.bOpenFretSAP.TabIndex = 3
        Me.bOpenFretSAP.Text = "Ouvrir la définition des Fret SAP"
        Me.bOpenFretSAP.UseVisualStyleBackColor = True
        '
        'frmEcotaxe_FretChoice
        '
        Me.AcceptButton = Me.bValid
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 83)
        Me.Controls.Add(Me.bOpenFretSAP)
        Me.Controls.Add(Me.bValid)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Name = "frmEcotaxe_FretChoice"
        Me.Text = "Saisie du fret SAP @[Ecotaxe]"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bValid As System.Windows.Forms.Button
    Friend WithEvents bOpenFretSAP As System.Windows.Forms.Button

End Class
