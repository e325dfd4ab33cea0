<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Talrotro
    Inherits DataGridView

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

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PrintDocumenttalrotro = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialogtalrotro = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewControltalrotro = New System.Windows.Forms.PrintPreviewControl()
        Me.PrintPreviewDialogtalrotro = New System.Windows.Forms.PrintPreviewDialog()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintDocumenttalrotro
        '
        '
        'PrintDialogtalrotro
        '
        Me.PrintDialogtalrotro.Document = Me.PrintDocumenttalrotro
        Me.PrintDialogtalrotro.UseEXDialog = True
        '
        'PrintPreviewControltalrotro
        '
        Me.PrintPreviewControltalrotro.Location = New System.Drawing.Point(0, 0)
        Me.PrintPreviewControltalrotro.Name = "PrintPreviewControltalrotro"
        Me.PrintPreviewControltalrotro.Size = New System.Drawing.Size(100, 100)
        Me.PrintPreviewControltalrotro.TabIndex = 0
        '
        'PrintPreviewDialogtalrotro
        '
        Me.PrintPreviewDialogtalrotro.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialogtalrotro.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialogtalrotro.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialogtalrotro.Document = Me.PrintDocumenttalrotro
        Me.PrintPreviewDialogtalrotro.Enabled = True
        Me.PrintPreviewDialogtalrotro.Name = "PrintPreviewDialogtalrotro"
        Me.PrintPreviewDialogtalrotro.Visible = False
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrintDocumenttalrotro As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialogtalrotro As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewControltalrotro As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents PrintPreviewDialogtalrotro As System.Windows.Forms.PrintPreviewDialog

End Class
