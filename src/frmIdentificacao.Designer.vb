<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIdentificacao
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblIdentificacao = New System.Windows.Forms.Label()
        Me.cmdFechar = New Namtuk.MyCommandButtonNET()
        Me.SuspendLayout()
        '
        'lblIdentificacao
        '
        Me.lblIdentificacao.Location = New System.Drawing.Point(12, 12)
        Me.lblIdentificacao.Name = "lblIdentificacao"
        Me.lblIdentificacao.Size = New System.Drawing.Size(360, 150)
        Me.lblIdentificacao.TabIndex = 1
        '
        'cmdFechar
        '
        Me.cmdFechar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdFechar.Location = New System.Drawing.Point(140, 170)
        Me.cmdFechar.Name = "cmdFechar"
        Me.cmdFechar.Size = New System.Drawing.Size(104, 26)
        Me.cmdFechar.TabIndex = 0
        Me.cmdFechar.Text = "OK"
        '
        'frmIdentificacao
        '
        Me.AcceptButton = Me.cmdFechar
        Me.CancelButton = Me.cmdFechar
        Me.ClientSize = New System.Drawing.Size(384, 208)
        Me.Controls.Add(Me.cmdFechar)
        Me.Controls.Add(Me.lblIdentificacao)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIdentificacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identificação do PAF-NFCe"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblIdentificacao As System.Windows.Forms.Label
    Friend WithEvents cmdFechar As Namtuk.MyCommandButtonNET
End Class
