<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formajoutcolonne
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
        Me.BtOK = New System.Windows.Forms.Button()
        Me.Btannuler = New System.Windows.Forms.Button()
        Me.Talrotro1 = New Global.Talrotro.Talrotro()
        CType(Me.Talrotro1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtOK
        '
        Me.BtOK.Location = New System.Drawing.Point(261, 325)
        Me.BtOK.Name = "BtOK"
        Me.BtOK.Size = New System.Drawing.Size(83, 23)
        Me.BtOK.TabIndex = 1
        Me.BtOK.Text = "OK"
        Me.BtOK.UseVisualStyleBackColor = True
        '
        'Btannuler
        '
        Me.Btannuler.Location = New System.Drawing.Point(13, 327)
        Me.Btannuler.Name = "Btannuler"
        Me.Btannuler.Size = New System.Drawing.Size(103, 20)
        Me.Btannuler.TabIndex = 2
        Me.Btannuler.Text = "Annuler"
        Me.Btannuler.UseVisualStyleBackColor = True
        '
        'Talrotro1
        '
        Me.Talrotro1.AllowUserToAddRows = False
        Me.Talrotro1.AllowUserToDeleteRows = False
        Me.Talrotro1.AllowUserToResizeRows = False
        Me.Talrotro1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Talrotro1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.Talrotro1.Location = New System.Drawing.Point(12, 12)
        Me.Talrotro1.Name = "Talrotro1"
        Me.Talrotro1.RowHeadersVisible = False
        Me.Talrotro1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Talrotro1.Size = New System.Drawing.Size(330, 303)
        Me.Talrotro1.TabIndex = 0
        '
        'Formajoutcolonne
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 360)
        Me.Controls.Add(Me.Btannuler)
        Me.Controls.Add(Me.BtOK)
        Me.Controls.Add(Me.Talrotro1)
        Me.Name = "Formajoutcolonne"
        Me.Text = "Ajout de colonne à l'état"
        CType(Me.Talrotro1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Talrotro1 As Global.Talrotro.Talrotro
    Friend WithEvents BtOK As System.Windows.Forms.Button
    Friend WithEvents Btannuler As System.Windows.Forms.Button
End Class
