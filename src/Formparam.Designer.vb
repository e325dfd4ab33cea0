<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formparam
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtOK As System.Windows.Forms.Button
    Friend WithEvents Talrotroparam As Talrotro
    Friend WithEvents TextBoxparam As System.Windows.Forms.TextBox
    Friend WithEvents Btmiseenpage As System.Windows.Forms.Button
    Dim components As System.ComponentModel.IContainer
    Friend WithEvents CmParam As ContextMenuStrip
    Friend WithEvents Checkpaysage As CheckBox
    Friend WithEvents Checkconserver As System.Windows.Forms.CheckBox

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BtOK = New System.Windows.Forms.Button()
        Me.TextBoxparam = New System.Windows.Forms.TextBox()
        Me.Btmiseenpage = New System.Windows.Forms.Button()
        Me.CmParam = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Checkpaysage = New System.Windows.Forms.CheckBox()
        Me.Checkconserver = New System.Windows.Forms.CheckBox()
        Me.Talrotroparam = New Talrotro()
        CType(Me.Talrotroparam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtOK
        '
        Me.BtOK.Location = New System.Drawing.Point(481, 316)
        Me.BtOK.Name = "BtOK"
        Me.BtOK.Size = New System.Drawing.Size(90, 28)
        Me.BtOK.TabIndex = 0
        Me.BtOK.Text = "OK"
        Me.BtOK.UseVisualStyleBackColor = True
        '
        'TextBoxparam
        '
        Me.TextBoxparam.Location = New System.Drawing.Point(11, 0)
        Me.TextBoxparam.Name = "TextBoxparam"
        Me.TextBoxparam.Size = New System.Drawing.Size(542, 20)
        Me.TextBoxparam.TabIndex = 2
        '
        'Btmiseenpage
        '
        Me.Btmiseenpage.Location = New System.Drawing.Point(550, 1)
        Me.Btmiseenpage.Name = "Btmiseenpage"
        Me.Btmiseenpage.Size = New System.Drawing.Size(36, 19)
        Me.Btmiseenpage.TabIndex = 3
        Me.Btmiseenpage.Text = "..."
        Me.Btmiseenpage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btmiseenpage.UseVisualStyleBackColor = True
        '
        'CmParam
        '
        Me.CmParam.Name = "CmParam"
        Me.CmParam.Size = New System.Drawing.Size(61, 4)
        '
        'Checkpaysage
        '
        Me.Checkpaysage.AutoSize = True
        Me.Checkpaysage.Location = New System.Drawing.Point(11, 314)
        Me.Checkpaysage.Name = "Checkpaysage"
        Me.Checkpaysage.Size = New System.Drawing.Size(96, 17)
        Me.Checkpaysage.TabIndex = 4
        Me.Checkpaysage.Text = "Mode paysage"
        Me.Checkpaysage.UseVisualStyleBackColor = True
        '
        'Checkconserver
        '
        Me.Checkconserver.AutoSize = True
        Me.Checkconserver.Location = New System.Drawing.Point(11, 337)
        Me.Checkconserver.Name = "Checkconserver"
        Me.Checkconserver.Size = New System.Drawing.Size(229, 17)
        Me.Checkconserver.TabIndex = 5
        Me.Checkconserver.Text = "Conserver l'impression et ne plus demander"
        Me.Checkconserver.UseVisualStyleBackColor = True
        '
        'Talrotroparam
        '
        Me.Talrotroparam.AllowUserToAddRows = False
        Me.Talrotroparam.AllowUserToDeleteRows = False
        Me.Talrotroparam.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.Talrotroparam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Talrotroparam.GridColor = System.Drawing.SystemColors.ControlLightLight
        Me.Talrotroparam.Location = New System.Drawing.Point(11, 53)
        Me.Talrotroparam.Name = "Talrotroparam"
        Me.Talrotroparam.RowHeadersVisible = False
        Me.Talrotroparam.Size = New System.Drawing.Size(559, 250)
        Me.Talrotroparam.TabIndex = 1
        '
        'Formparam
        '
        Me.ClientSize = New System.Drawing.Size(587, 356)
        Me.Controls.Add(Me.Checkconserver)
        Me.Controls.Add(Me.Checkpaysage)
        Me.Controls.Add(Me.Btmiseenpage)
        Me.Controls.Add(Me.TextBoxparam)
        Me.Controls.Add(Me.Talrotroparam)
        Me.Controls.Add(Me.BtOK)
        Me.Name = "Formparam"
        CType(Me.Talrotroparam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
