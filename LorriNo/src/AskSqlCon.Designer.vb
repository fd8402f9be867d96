<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskSqlCon
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AskSqlCon))
        Me.LabLog = New System.Windows.Forms.Label()
        Me.LabPass = New System.Windows.Forms.Label()
        Me.tSQLLogin = New System.Windows.Forms.TextBox()
        Me.tSqlPass = New System.Windows.Forms.TextBox()
        Me.bSave = New System.Windows.Forms.Button()
        Me.bAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabLog
        '
        Me.LabLog.AutoSize = True
        Me.LabLog.Location = New System.Drawing.Point(25, 18)
        Me.LabLog.Name = "LabLog"
        Me.LabLog.Size = New System.Drawing.Size(57, 13)
        Me.LabLog.TabIndex = 0
        Me.LabLog.Text = "Login SQL"
        '
        'LabPass
        '
        Me.LabPass.AutoSize = True
        Me.LabPass.Location = New System.Drawing.Point(25, 48)
        Me.LabPass.Name = "LabPass"
        Me.LabPass.Size = New System.Drawing.Size(100, 13)
        Me.LabPass.TabIndex = 1
        Me.LabPass.Text = "Mots de passe SQL"
        '
        'tSQLLogin
        '
        Me.tSQLLogin.Location = New System.Drawing.Point(130, 15)
        Me.tSQLLogin.Name = "tSQLLogin"
        Me.tSQLLogin.Size = New System.Drawing.Size(148, 20)
        Me.tSQLLogin.TabIndex = 2
        '
        'tSqlPass
        '
        Me.tSqlPass.Location = New System.Drawing.Point(130, 45)
        Me.tSqlPass.Name = "tSqlPass"
        Me.tSqlPass.Size = New System.Drawing.Size(148, 20)
        Me.tSqlPass.TabIndex = 3
        Me.tSqlPass.UseSystemPasswordChar = True
        '
        'bSave
        '
        Me.bSave.Location = New System.Drawing.Point(92, 88)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(103, 23)
        Me.bSave.TabIndex = 4
        Me.bSave.Text = "Sauvegarder"
        Me.bSave.UseVisualStyleBackColor = True
        '
        'bAnnuler
        '
        Me.bAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bAnnuler.Location = New System.Drawing.Point(201, 88)
        Me.bAnnuler.Name = "bAnnuler"
        Me.bAnnuler.Size = New System.Drawing.Size(102, 23)
        Me.bAnnuler.TabIndex = 5
        Me.bAnnuler.Text = "&Annuler"
        Me.bAnnuler.UseVisualStyleBackColor = True
        '
        'AskSqlCon
        '
        Me.AcceptButton = Me.bSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bAnnuler
        Me.ClientSize = New System.Drawing.Size(315, 124)
        Me.Controls.Add(Me.bAnnuler)
        Me.Controls.Add(Me.bSave)
        Me.Controls.Add(Me.tSqlPass)
        Me.Controls.Add(Me.tSQLLogin)
        Me.Controls.Add(Me.LabPass)
        Me.Controls.Add(Me.LabLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AskSqlCon"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Définir la connexion SQL"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tSQLLogin As System.Windows.Forms.TextBox
    Friend WithEvents tSqlPass As System.Windows.Forms.TextBox
    Friend WithEvents bSave As System.Windows.Forms.Button
    Friend WithEvents bAnnuler As System.Windows.Forms.Button
    Public WithEvents LabLog As System.Windows.Forms.Label
    Public WithEvents LabPass As System.Windows.Forms.Label
End Class
