<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeradorDeArquivo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeradorDeArquivo))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCodProdutoOld = New TextBoxEx.TextBoxEx()
        Me.txtNomeProduto = New TextBoxEx.TextBoxEx()
        Me.txtCaminhoDestino = New TextBoxEx.TextBoxEx()
        Me.txtDataFinal = New TextBoxEx.TextBoxEx()
        Me.txtDataInicial = New TextBoxEx.TextBoxEx()
        Me.cmdGerarArquivo = New Namtuk.MyCommandButtonNET()
        Me.cmdPasta = New Namtuk.MyCommandButtonNET()
        Me.cmdListaProduto = New Namtuk.MyCommandButtonNET()
        Me.cmbTipoDoc = New System.Windows.Forms.ComboBox()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.txtCodProduto = New TextBox.Net.TextBoxEx()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Diretório:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Data Inicial:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(157, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Data Final:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Produto:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodProdutoOld
        '
        Me.txtCodProdutoOld.Aver = ""
        Me.txtCodProdutoOld.BackColor = System.Drawing.SystemColors.Window
        Me.txtCodProdutoOld.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCodProdutoOld.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtCodProdutoOld.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtCodProdutoOld.Base = Nothing
        Me.txtCodProdutoOld.CampoTela = "1"
        Me.txtCodProdutoOld.CasasDecimais = CType(0, Byte)
        Me.txtCodProdutoOld.DBCampo = ""
        Me.txtCodProdutoOld.Existe = False
        Me.txtCodProdutoOld.ListaPesquisa = ""
        Me.txtCodProdutoOld.Location = New System.Drawing.Point(76, 154)
        Me.txtCodProdutoOld.Mascara = ""
        Me.txtCodProdutoOld.MinLength = 0
        Me.txtCodProdutoOld.Name = "txtCodProdutoOld"
        Me.txtCodProdutoOld.Obrigatorio = False
        Me.txtCodProdutoOld.PermiteNegativo = False
        Me.txtCodProdutoOld.SimularEnter = True
        Me.txtCodProdutoOld.Size = New System.Drawing.Size(44, 20)
        Me.txtCodProdutoOld.Sql = "Filial"
        Me.txtCodProdutoOld.Tabela = Nothing
        Me.txtCodProdutoOld.TabIndex = 2
        Me.txtCodProdutoOld.Text = "0"
        Me.txtCodProdutoOld.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCodProdutoOld.TipoCampo = TextBoxEx.TextBoxEx.TipoCampoConstants.Inteiro
        Me.txtCodProdutoOld.txtNome = Nothing
        Me.txtCodProdutoOld.ValorPadrao = "0"
        Me.txtCodProdutoOld.Value = "0"
        '
        'txtNomeProduto
        '
        Me.txtNomeProduto.Aver = ""
        Me.txtNomeProduto.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomeProduto.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNomeProduto.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtNomeProduto.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtNomeProduto.Base = Nothing
        Me.txtNomeProduto.CampoTela = "1"
        Me.txtNomeProduto.CasasDecimais = CType(0, Byte)
        Me.txtNomeProduto.DBCampo = ""
        Me.txtNomeProduto.Existe = False
        Me.txtNomeProduto.ListaPesquisa = ""
        Me.txtNomeProduto.Location = New System.Drawing.Point(156, 39)
        Me.txtNomeProduto.Mascara = ""
        Me.txtNomeProduto.MinLength = 0
        Me.txtNomeProduto.Name = "txtNomeProduto"
        Me.txtNomeProduto.Obrigatorio = False
        Me.txtNomeProduto.PermiteNegativo = False
        Me.txtNomeProduto.SimularEnter = True
        Me.txtNomeProduto.Size = New System.Drawing.Size(202, 20)
        Me.txtNomeProduto.Sql = "Filial"
        Me.txtNomeProduto.Tabela = Nothing
        Me.txtNomeProduto.TabIndex = 3
        Me.txtNomeProduto.TipoCampo = TextBoxEx.TextBoxEx.TipoCampoConstants.texto
        Me.txtNomeProduto.txtNome = Nothing
        Me.txtNomeProduto.ValorPadrao = ""
        Me.txtNomeProduto.Value = ""
        '
        'txtCaminhoDestino
        '
        Me.txtCaminhoDestino.Aver = ""
        Me.txtCaminhoDestino.BackColor = System.Drawing.SystemColors.Window
        Me.txtCaminhoDestino.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCaminhoDestino.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtCaminhoDestino.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtCaminhoDestino.Base = Nothing
        Me.txtCaminhoDestino.CampoTela = "1"
        Me.txtCaminhoDestino.CasasDecimais = CType(0, Byte)
        Me.txtCaminhoDestino.DBCampo = ""
        Me.txtCaminhoDestino.Enabled = False
        Me.txtCaminhoDestino.Existe = False
        Me.txtCaminhoDestino.ListaPesquisa = ""
        Me.txtCaminhoDestino.Location = New System.Drawing.Point(76, 67)
        Me.txtCaminhoDestino.Mascara = ""
        Me.txtCaminhoDestino.MinLength = 0
        Me.txtCaminhoDestino.Name = "txtCaminhoDestino"
        Me.txtCaminhoDestino.Obrigatorio = False
        Me.txtCaminhoDestino.PermiteNegativo = False
        Me.txtCaminhoDestino.SimularEnter = True
        Me.txtCaminhoDestino.Size = New System.Drawing.Size(250, 20)
        Me.txtCaminhoDestino.Sql = "Filial"
        Me.txtCaminhoDestino.Tabela = Nothing
        Me.txtCaminhoDestino.TabIndex = 18
        Me.txtCaminhoDestino.TipoCampo = TextBoxEx.TextBoxEx.TipoCampoConstants.texto
        Me.txtCaminhoDestino.txtNome = Nothing
        Me.txtCaminhoDestino.ValorPadrao = ""
        Me.txtCaminhoDestino.Value = ""
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Aver = "final "
        Me.txtDataFinal.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataFinal.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDataFinal.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtDataFinal.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtDataFinal.Base = Nothing
        Me.txtDataFinal.CampoTela = "1"
        Me.txtDataFinal.CasasDecimais = CType(0, Byte)
        Me.txtDataFinal.DBCampo = ""
        Me.txtDataFinal.Existe = False
        Me.txtDataFinal.ListaPesquisa = ""
        Me.txtDataFinal.Location = New System.Drawing.Point(221, 12)
        Me.txtDataFinal.Mascara = "__/__/____"
        Me.txtDataFinal.MaxLength = 10
        Me.txtDataFinal.MinLength = 0
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Obrigatorio = False
        Me.txtDataFinal.PermiteNegativo = False
        Me.txtDataFinal.SimularEnter = True
        Me.txtDataFinal.Size = New System.Drawing.Size(65, 20)
        Me.txtDataFinal.Sql = "Filial"
        Me.txtDataFinal.Tabela = Nothing
        Me.txtDataFinal.TabIndex = 1
        Me.txtDataFinal.Text = "__/__/____"
        Me.txtDataFinal.TipoCampo = TextBoxEx.TextBoxEx.TipoCampoConstants.texto
        Me.txtDataFinal.txtNome = Nothing
        Me.txtDataFinal.ValorPadrao = ""
        Me.txtDataFinal.Value = "__/__/____"
        '
        'txtDataInicial
        '
        Me.txtDataInicial.Aver = "inicial"
        Me.txtDataInicial.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataInicial.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDataInicial.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtDataInicial.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtDataInicial.Base = Nothing
        Me.txtDataInicial.CampoTela = "1"
        Me.txtDataInicial.CasasDecimais = CType(0, Byte)
        Me.txtDataInicial.DBCampo = ""
        Me.txtDataInicial.Existe = False
        Me.txtDataInicial.ListaPesquisa = ""
        Me.txtDataInicial.Location = New System.Drawing.Point(76, 12)
        Me.txtDataInicial.Mascara = "__/__/____"
        Me.txtDataInicial.MaxLength = 10
        Me.txtDataInicial.MinLength = 0
        Me.txtDataInicial.Name = "txtDataInicial"
        Me.txtDataInicial.Obrigatorio = False
        Me.txtDataInicial.PermiteNegativo = False
        Me.txtDataInicial.SimularEnter = True
        Me.txtDataInicial.Size = New System.Drawing.Size(65, 20)
        Me.txtDataInicial.Sql = "Filial"
        Me.txtDataInicial.Tabela = Nothing
        Me.txtDataInicial.TabIndex = 0
        Me.txtDataInicial.Text = "__/__/____"
        Me.txtDataInicial.TipoCampo = TextBoxEx.TextBoxEx.TipoCampoConstants.texto
        Me.txtDataInicial.txtNome = Nothing
        Me.txtDataInicial.ValorPadrao = ""
        Me.txtDataInicial.Value = "__/__/____"
        '
        'cmdGerarArquivo
        '
        Me.cmdGerarArquivo.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdGerarArquivo.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdGerarArquivo.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdGerarArquivo.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdGerarArquivo.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdGerarArquivo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdGerarArquivo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdGerarArquivo.Depth = CType(2, Short)
        Me.cmdGerarArquivo.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecBoth
        Me.cmdGerarArquivo.DropDownPicture = Nothing
        Me.cmdGerarArquivo.DropDownWidth = CType(18, Short)
        Me.cmdGerarArquivo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGerarArquivo.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdGerarArquivo.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdGerarArquivo.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdGerarArquivo.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdGerarArquivo.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdGerarArquivo.Image = Nothing
        Me.cmdGerarArquivo.ImageDisabled = Nothing
        Me.cmdGerarArquivo.ImageDown = Nothing
        Me.cmdGerarArquivo.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.AUTO
        Me.cmdGerarArquivo.ImageFocus = Nothing
        Me.cmdGerarArquivo.ImageOffset = New System.Drawing.Point(0, 0)
        Me.cmdGerarArquivo.ImageOver = Nothing
        Me.cmdGerarArquivo.Location = New System.Drawing.Point(140, 96)
        Me.cmdGerarArquivo.Name = "cmdGerarArquivo"
        Me.cmdGerarArquivo.Size = New System.Drawing.Size(104, 26)
        Me.cmdGerarArquivo.TabIndex = 3
        Me.cmdGerarArquivo.Text = "Gerar"
        Me.cmdGerarArquivo.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.NONE
        Me.cmdGerarArquivo.TextEffectSize = 1.0!
        Me.cmdGerarArquivo.TextFadeCycle = CType(-1, Short)
        Me.cmdGerarArquivo.TextFadeSpeed = CType(10, Short)
        Me.cmdGerarArquivo.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdGerarArquivo.UseVisualStyleBackColor = False
        '
        'cmdPasta
        '
        Me.cmdPasta.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdPasta.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdPasta.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdPasta.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdPasta.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdPasta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdPasta.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdPasta.Depth = CType(2, Short)
        Me.cmdPasta.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecBoth
        Me.cmdPasta.DropDownPicture = Nothing
        Me.cmdPasta.DropDownWidth = CType(18, Short)
        Me.cmdPasta.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPasta.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdPasta.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdPasta.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdPasta.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdPasta.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdPasta.Image = My.Resources.Resources.Pasta_16
        Me.cmdPasta.ImageDisabled = Nothing
        Me.cmdPasta.ImageDown = Nothing
        Me.cmdPasta.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.AUTO
        Me.cmdPasta.ImageFocus = Nothing
        Me.cmdPasta.ImageOffset = New System.Drawing.Point(0, 0)
        Me.cmdPasta.ImageOver = Nothing
        Me.cmdPasta.Location = New System.Drawing.Point(332, 66)
        Me.cmdPasta.Name = "cmdPasta"
        Me.cmdPasta.Size = New System.Drawing.Size(28, 23)
        Me.cmdPasta.TabIndex = 20
        Me.cmdPasta.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.NONE
        Me.cmdPasta.TextEffectSize = 1.0!
        Me.cmdPasta.TextFadeCycle = CType(-1, Short)
        Me.cmdPasta.TextFadeSpeed = CType(10, Short)
        Me.cmdPasta.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdPasta.UseVisualStyleBackColor = False
        '
        'cmdListaProduto
        '
        Me.cmdListaProduto.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdListaProduto.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdListaProduto.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdListaProduto.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdListaProduto.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdListaProduto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdListaProduto.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdListaProduto.Depth = CType(2, Short)
        Me.cmdListaProduto.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.ecBoth
        Me.cmdListaProduto.DropDownPicture = Nothing
        Me.cmdListaProduto.DropDownWidth = CType(18, Short)
        Me.cmdListaProduto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdListaProduto.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdListaProduto.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdListaProduto.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdListaProduto.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdListaProduto.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdListaProduto.Image = My.Resources.Resources.LupaPesquisa_16
        Me.cmdListaProduto.ImageDisabled = Nothing
        Me.cmdListaProduto.ImageDown = Nothing
        Me.cmdListaProduto.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.AUTO
        Me.cmdListaProduto.ImageFocus = Nothing
        Me.cmdListaProduto.ImageOffset = New System.Drawing.Point(0, 0)
        Me.cmdListaProduto.ImageOver = Nothing
        Me.cmdListaProduto.Location = New System.Drawing.Point(126, 38)
        Me.cmdListaProduto.Name = "cmdListaProduto"
        Me.cmdListaProduto.Size = New System.Drawing.Size(24, 22)
        Me.cmdListaProduto.TabIndex = 10
        Me.cmdListaProduto.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.NONE
        Me.cmdListaProduto.TextEffectSize = 1.0!
        Me.cmdListaProduto.TextFadeCycle = CType(-1, Short)
        Me.cmdListaProduto.TextFadeSpeed = CType(10, Short)
        Me.cmdListaProduto.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdListaProduto.UseVisualStyleBackColor = False
        '
        'cmbTipoDoc
        '
        Me.cmbTipoDoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoDoc.FormattingEnabled = True
        Me.cmbTipoDoc.Items.AddRange(New Object() {"CPF", "CNPJ"})
        Me.cmbTipoDoc.Location = New System.Drawing.Point(76, 99)
        Me.cmbTipoDoc.Name = "cmbTipoDoc"
        Me.cmbTipoDoc.Size = New System.Drawing.Size(65, 21)
        Me.cmbTipoDoc.TabIndex = 3
        Me.cmbTipoDoc.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 124)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(363, 13)
        Me.ProgressBar.TabIndex = 21
        Me.ProgressBar.Visible = False
        '
        'txtCodProduto
        '
        Me.txtCodProduto.Aver = "PRODUTO"
        Me.txtCodProduto.BackColor = System.Drawing.SystemColors.Window
        Me.txtCodProduto.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCodProduto.BackColorNormal = System.Drawing.SystemColors.Window
        Me.txtCodProduto.BackColorObrigatorio = System.Drawing.Color.MistyRose
        Me.txtCodProduto.Base = Nothing
        Me.txtCodProduto.CampoTela = "1"
        Me.txtCodProduto.CasasDecimais = CType(0, Byte)
        Me.txtCodProduto.DBCampo = ""
        Me.txtCodProduto.Existe = False
        Me.txtCodProduto.ListaPesquisa = ""
        Me.txtCodProduto.Location = New System.Drawing.Point(76, 40)
        Me.txtCodProduto.Mascara = ""
        Me.txtCodProduto.MinLength = 0
        Me.txtCodProduto.Name = "txtCodProduto"
        Me.txtCodProduto.Obrigatorio = False
        Me.txtCodProduto.PermiteNegativo = False
        Me.txtCodProduto.Service = Nothing
        Me.txtCodProduto.SimularEnter = True
        Me.txtCodProduto.Size = New System.Drawing.Size(44, 20)
        Me.txtCodProduto.Sql = "Filial"
        Me.txtCodProduto.SQLite = False
        Me.txtCodProduto.Tabela = Nothing
        Me.txtCodProduto.TabIndex = 2
        Me.txtCodProduto.Text = "0"
        Me.txtCodProduto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCodProduto.TipoCampo = TextBox.Net.TextBoxEx.TipoCampoConstants.Inteiro
        Me.txtCodProduto.txtNome = Nothing
        Me.txtCodProduto.ValorPadrao = "0"
        Me.txtCodProduto.Value = "0"
        '
        'frmGeradorDeArquivo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(387, 139)
        Me.Controls.Add(Me.txtCodProduto)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.cmbTipoDoc)
        Me.Controls.Add(Me.cmdPasta)
        Me.Controls.Add(Me.cmdGerarArquivo)
        Me.Controls.Add(Me.txtDataInicial)
        Me.Controls.Add(Me.txtDataFinal)
        Me.Controls.Add(Me.txtCaminhoDestino)
        Me.Controls.Add(Me.txtNomeProduto)
        Me.Controls.Add(Me.txtCodProdutoOld)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdListaProduto)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGeradorDeArquivo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registro do PAF-NFCe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdListaProduto As Namtuk.MyCommandButtonNET
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCodProdutoOld As TextBoxEx.TextBoxEx
    Friend WithEvents txtNomeProduto As TextBoxEx.TextBoxEx
    Friend WithEvents txtCaminhoDestino As TextBoxEx.TextBoxEx
    Friend WithEvents txtDataFinal As TextBoxEx.TextBoxEx
    Friend WithEvents txtDataInicial As TextBoxEx.TextBoxEx
    Friend WithEvents cmdGerarArquivo As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdPasta As Namtuk.MyCommandButtonNET
    Friend WithEvents cmbTipoDoc As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents txtCodProduto As TextBox.Net.TextBoxEx
End Class
