<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPesquisa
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.grdPesquisa = New System.Windows.Forms.DataGridView()
        CType(Me.grdPesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Pesquisar:"
        '
        'Text1
        '
        Me.Text1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text1.Location = New System.Drawing.Point(71, 12)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(401, 20)
        Me.Text1.TabIndex = 0
        '
        'grdPesquisa
        '
        Me.grdPesquisa.AllowUserToAddRows = False
        Me.grdPesquisa.AllowUserToDeleteRows = False
        Me.grdPesquisa.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdPesquisa.Location = New System.Drawing.Point(12, 38)
        Me.grdPesquisa.MultiSelect = True
        Me.grdPesquisa.Name = "grdPesquisa"
        Me.grdPesquisa.ReadOnly = True
        Me.grdPesquisa.RowHeadersVisible = False
        Me.grdPesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdPesquisa.Size = New System.Drawing.Size(460, 311)
        Me.grdPesquisa.TabIndex = 1
        '
        'frmPesquisa
        '
        Me.ClientSize = New System.Drawing.Size(484, 361)
        Me.Controls.Add(Me.grdPesquisa)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmPesquisa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        CType(Me.grdPesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents grdPesquisa As System.Windows.Forms.DataGridView
End Class
