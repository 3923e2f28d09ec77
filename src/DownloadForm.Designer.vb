<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing Then
                DownloadClient.Dispose()
                SaveFileDialog1.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.FileURLLabel = New System.Windows.Forms.Label()
        Me.FileTypeLabel = New System.Windows.Forms.Label()
        Me.SaveFileButton = New System.Windows.Forms.Button()
        Me.CancelFileButton = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(268, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Voulez-vous télécharger ce fichier ?"
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameLabel.Location = New System.Drawing.Point(13, 40)
        Me.FileNameLabel.Name = "FileNameLabel"
        Me.FileNameLabel.Size = New System.Drawing.Size(96, 15)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = "Nom du fichier : "
        '
        'FileURLLabel
        '
        Me.FileURLLabel.AutoSize = True
        Me.FileURLLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileURLLabel.Location = New System.Drawing.Point(13, 58)
        Me.FileURLLabel.Name = "FileURLLabel"
        Me.FileURLLabel.Size = New System.Drawing.Size(142, 15)
        Me.FileURLLabel.TabIndex = 0
        Me.FileURLLabel.Text = "Emplacement du fichier : "
        '
        'FileTypeLabel
        '
        Me.FileTypeLabel.AutoSize = True
        Me.FileTypeLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileTypeLabel.Location = New System.Drawing.Point(13, 76)
        Me.FileTypeLabel.Name = "FileTypeLabel"
        Me.FileTypeLabel.Size = New System.Drawing.Size(93, 15)
        Me.FileTypeLabel.TabIndex = 0
        Me.FileTypeLabel.Text = "Type de fichier : "
        '
        'SaveFileButton
        '
        Me.SaveFileButton.Location = New System.Drawing.Point(363, 99)
        Me.SaveFileButton.Name = "SaveFileButton"
        Me.SaveFileButton.Size = New System.Drawing.Size(139, 23)
        Me.SaveFileButton.TabIndex = 1
        Me.SaveFileButton.Text = "Enregistrer ce fichier"
        Me.SaveFileButton.UseVisualStyleBackColor = True
        '
        'CancelFileButton
        '
        Me.CancelFileButton.Location = New System.Drawing.Point(508, 99)
        Me.CancelFileButton.Name = "CancelFileButton"
        Me.CancelFileButton.Size = New System.Drawing.Size(90, 23)
        Me.CancelFileButton.TabIndex = 2
        Me.CancelFileButton.Text = "Annuler"
        Me.CancelFileButton.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 99)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(486, 23)
        Me.ProgressBar1.TabIndex = 3
        Me.ProgressBar1.Visible = False
        '
        'DownloadForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 134)
        Me.Controls.Add(Me.CancelFileButton)
        Me.Controls.Add(Me.SaveFileButton)
        Me.Controls.Add(Me.FileTypeLabel)
        Me.Controls.Add(Me.FileURLLabel)
        Me.Controls.Add(Me.FileNameLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadForm"
        Me.ShowInTaskbar = False
        Me.Text = "Télécharger le fichier"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents FileNameLabel As Label
    Friend WithEvents FileURLLabel As Label
    Friend WithEvents FileTypeLabel As Label
    Friend WithEvents SaveFileButton As Button
    Friend WithEvents CancelFileButton As Button
    Friend WithEvents ProgressBar1 As ProgressBar
End Class
