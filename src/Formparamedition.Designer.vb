<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formparamedition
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Margehaute = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.margebas = New System.Windows.Forms.TextBox()
        Me.LPPPortrait = New System.Windows.Forms.TextBox()
        Me.LPPPaysage = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Cbpolice = New System.Windows.Forms.ComboBox()
        Me.Taillecar = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Margegauche = New System.Windows.Forms.TextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Margedroite = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtOK
        '
        Me.BtOK.Location = New System.Drawing.Point(421, 356)
        Me.BtOK.Name = "BtOK"
        Me.BtOK.Size = New System.Drawing.Size(89, 26)
        Me.BtOK.TabIndex = 0
        Me.BtOK.Text = "OK"
        Me.BtOK.UseVisualStyleBackColor = True
        '
        'Btannuler
        '
        Me.Btannuler.Location = New System.Drawing.Point(294, 356)
        Me.Btannuler.Name = "Btannuler"
        Me.Btannuler.Size = New System.Drawing.Size(89, 26)
        Me.Btannuler.TabIndex = 1
        Me.Btannuler.Text = "Annuler"
        Me.Btannuler.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Lignes par page mode portrait :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(161, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Lignes par page mode paysage :"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(41, 74)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(149, 222)
        Me.Panel1.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(19, 22)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(108, 176)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(206, 73)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(2, 24)
        Me.Panel3.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(215, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Marge haute :"
        '
        'Margehaute
        '
        Me.Margehaute.Location = New System.Drawing.Point(294, 74)
        Me.Margehaute.Name = "Margehaute"
        Me.Margehaute.Size = New System.Drawing.Size(60, 20)
        Me.Margehaute.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(215, 274)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Marge bas :"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Location = New System.Drawing.Point(206, 270)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(2, 24)
        Me.Panel4.TabIndex = 8
        '
        'margebas
        '
        Me.margebas.Location = New System.Drawing.Point(284, 271)
        Me.margebas.Name = "margebas"
        Me.margebas.Size = New System.Drawing.Size(60, 20)
        Me.margebas.TabIndex = 10
        '
        'LPPPortrait
        '
        Me.LPPPortrait.Location = New System.Drawing.Point(184, 6)
        Me.LPPPortrait.Name = "LPPPortrait"
        Me.LPPPortrait.Size = New System.Drawing.Size(43, 20)
        Me.LPPPortrait.TabIndex = 11
        '
        'LPPPaysage
        '
        Me.LPPPaysage.Location = New System.Drawing.Point(184, 32)
        Me.LPPPaysage.Name = "LPPPaysage"
        Me.LPPPaysage.Size = New System.Drawing.Size(43, 20)
        Me.LPPPaysage.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(261, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Police de caractères :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(265, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Taille caractères :"
        '
        'Cbpolice
        '
        Me.Cbpolice.FormattingEnabled = True
        Me.Cbpolice.Location = New System.Drawing.Point(380, 8)
        Me.Cbpolice.Name = "Cbpolice"
        Me.Cbpolice.Size = New System.Drawing.Size(120, 21)
        Me.Cbpolice.TabIndex = 15
        '
        'Taillecar
        '
        Me.Taillecar.Location = New System.Drawing.Point(367, 32)
        Me.Taillecar.Name = "Taillecar"
        Me.Taillecar.Size = New System.Drawing.Size(38, 20)
        Me.Taillecar.TabIndex = 16
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Location = New System.Drawing.Point(41, 317)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(24, 2)
        Me.Panel5.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(68, 306)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Marge gauche :"
        '
        'Margegauche
        '
        Me.Margegauche.Location = New System.Drawing.Point(71, 322)
        Me.Margegauche.Name = "Margegauche"
        Me.Margegauche.Size = New System.Drawing.Size(60, 20)
        Me.Margegauche.TabIndex = 19
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Location = New System.Drawing.Point(166, 317)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(24, 2)
        Me.Panel6.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(193, 306)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Marge droite :"
        '
        'Margedroite
        '
        Me.Margedroite.Location = New System.Drawing.Point(195, 322)
        Me.Margedroite.Name = "Margedroite"
        Me.Margedroite.Size = New System.Drawing.Size(60, 20)
        Me.Margedroite.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 350)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(198, 13)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Les marges sont à indiquer en millimètres"
        '
        'Formparamedition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 394)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Margedroite)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Margegauche)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Taillecar)
        Me.Controls.Add(Me.Cbpolice)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LPPPaysage)
        Me.Controls.Add(Me.LPPPortrait)
        Me.Controls.Add(Me.margebas)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Margehaute)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Btannuler)
        Me.Controls.Add(Me.BtOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Formparamedition"
        Me.Text = "Paramètres edition"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtOK As Button
    Friend WithEvents Btannuler As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents Margehaute As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents margebas As TextBox
    Friend WithEvents LPPPortrait As TextBox
    Friend WithEvents LPPPaysage As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Cbpolice As ComboBox
    Friend WithEvents Taillecar As TextBox
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label7 As Label
    Friend WithEvents Margegauche As TextBox
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Margedroite As TextBox
    Friend WithEvents Label9 As Label
End Class
