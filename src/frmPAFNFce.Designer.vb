<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPAFNFce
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPAFNFce))
        Me.cmdIdentificacao = New Namtuk.MyCommandButtonNET()
        Me.cmdRegistrosPAFNFCe = New Namtuk.MyCommandButtonNET()
        Me.cmdVendasIdentificadas = New Namtuk.MyCommandButtonNET()
        Me.cmdRequisicoesExternasRegistradas = New Namtuk.MyCommandButtonNET()
        Me.cmdMesaAberta = New Namtuk.MyCommandButtonNET()
        Me.cmdFechar = New Namtuk.MyCommandButtonNET()
        Me.cmdTransferenciaEntreMesas = New Namtuk.MyCommandButtonNET()
        Me.cmdConferenciaDeMesa = New Namtuk.MyCommandButtonNET()
        Me.cmdControleDosDAV = New Namtuk.MyCommandButtonNET()
        Me.cmdAbastecimentoPendentes = New Namtuk.MyCommandButtonNET()
        Me.cmdControleDeEncerramentos = New Namtuk.MyCommandButtonNET()
        Me.SuspendLayout()
        '
        'cmdIdentificacao
        '
        Me.cmdIdentificacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdIdentificacao.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdIdentificacao.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdIdentificacao.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdIdentificacao.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdIdentificacao.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdIdentificacao.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdIdentificacao.Depth = CType(2, Short)
        Me.cmdIdentificacao.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdIdentificacao.DropDownPicture = Nothing
        Me.cmdIdentificacao.DropDownWidth = CType(18, Short)
        Me.cmdIdentificacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIdentificacao.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIdentificacao.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdIdentificacao.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdIdentificacao.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdIdentificacao.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdIdentificacao.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdIdentificacao.Image = Nothing
        Me.cmdIdentificacao.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdIdentificacao.ImageDisabled = Nothing
        Me.cmdIdentificacao.ImageDown = Nothing
        Me.cmdIdentificacao.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdIdentificacao.ImageFocus = Nothing
        Me.cmdIdentificacao.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdIdentificacao.ImageOver = Nothing
        Me.cmdIdentificacao.Location = New System.Drawing.Point(13, 12)
        Me.cmdIdentificacao.Name = "cmdIdentificacao"
        Me.cmdIdentificacao.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdIdentificacao.Size = New System.Drawing.Size(261, 33)
        Me.cmdIdentificacao.TabIndex = 0
        Me.cmdIdentificacao.Text = "F1 - IDENTIFICAÇÃO DO PAF-NFCE"
        Me.cmdIdentificacao.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdIdentificacao.TextEffectSize = 1.0!
        Me.cmdIdentificacao.TextFadeCycle = CType(-1, Short)
        Me.cmdIdentificacao.TextFadeSpeed = CType(10, Short)
        Me.cmdIdentificacao.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdIdentificacao.UseVisualStyleBackColor = False
        '
        'cmdRegistrosPAFNFCe
        '
        Me.cmdRegistrosPAFNFCe.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdRegistrosPAFNFCe.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdRegistrosPAFNFCe.Depth = CType(2, Short)
        Me.cmdRegistrosPAFNFCe.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdRegistrosPAFNFCe.DropDownPicture = Nothing
        Me.cmdRegistrosPAFNFCe.DropDownWidth = CType(18, Short)
        Me.cmdRegistrosPAFNFCe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegistrosPAFNFCe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegistrosPAFNFCe.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdRegistrosPAFNFCe.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdRegistrosPAFNFCe.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdRegistrosPAFNFCe.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdRegistrosPAFNFCe.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdRegistrosPAFNFCe.Image = Nothing
        Me.cmdRegistrosPAFNFCe.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRegistrosPAFNFCe.ImageDisabled = Nothing
        Me.cmdRegistrosPAFNFCe.ImageDown = Nothing
        Me.cmdRegistrosPAFNFCe.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdRegistrosPAFNFCe.ImageFocus = Nothing
        Me.cmdRegistrosPAFNFCe.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdRegistrosPAFNFCe.ImageOver = Nothing
        Me.cmdRegistrosPAFNFCe.Location = New System.Drawing.Point(12, 51)
        Me.cmdRegistrosPAFNFCe.Name = "cmdRegistrosPAFNFCe"
        Me.cmdRegistrosPAFNFCe.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdRegistrosPAFNFCe.Size = New System.Drawing.Size(261, 33)
        Me.cmdRegistrosPAFNFCe.TabIndex = 1
        Me.cmdRegistrosPAFNFCe.Text = "F2 - REGISTROS DO PAF-NFCE"
        Me.cmdRegistrosPAFNFCe.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdRegistrosPAFNFCe.TextEffectSize = 1.0!
        Me.cmdRegistrosPAFNFCe.TextFadeCycle = CType(-1, Short)
        Me.cmdRegistrosPAFNFCe.TextFadeSpeed = CType(10, Short)
        Me.cmdRegistrosPAFNFCe.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdRegistrosPAFNFCe.UseVisualStyleBackColor = False
        '
        'cmdVendasIdentificadas
        '
        Me.cmdVendasIdentificadas.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdVendasIdentificadas.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdVendasIdentificadas.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdVendasIdentificadas.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdVendasIdentificadas.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdVendasIdentificadas.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdVendasIdentificadas.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdVendasIdentificadas.Depth = CType(2, Short)
        Me.cmdVendasIdentificadas.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdVendasIdentificadas.DropDownPicture = Nothing
        Me.cmdVendasIdentificadas.DropDownWidth = CType(18, Short)
        Me.cmdVendasIdentificadas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdVendasIdentificadas.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdVendasIdentificadas.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdVendasIdentificadas.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdVendasIdentificadas.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdVendasIdentificadas.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdVendasIdentificadas.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdVendasIdentificadas.Image = Nothing
        Me.cmdVendasIdentificadas.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdVendasIdentificadas.ImageDisabled = Nothing
        Me.cmdVendasIdentificadas.ImageDown = Nothing
        Me.cmdVendasIdentificadas.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdVendasIdentificadas.ImageFocus = Nothing
        Me.cmdVendasIdentificadas.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdVendasIdentificadas.ImageOver = Nothing
        Me.cmdVendasIdentificadas.Location = New System.Drawing.Point(12, 90)
        Me.cmdVendasIdentificadas.Name = "cmdVendasIdentificadas"
        Me.cmdVendasIdentificadas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdVendasIdentificadas.Size = New System.Drawing.Size(261, 33)
        Me.cmdVendasIdentificadas.TabIndex = 2
        Me.cmdVendasIdentificadas.Text = "F3 - VENDAS IDENTIFICADAS PELO CPF/CNPJ"
        Me.cmdVendasIdentificadas.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdVendasIdentificadas.TextEffectSize = 1.0!
        Me.cmdVendasIdentificadas.TextFadeCycle = CType(-1, Short)
        Me.cmdVendasIdentificadas.TextFadeSpeed = CType(10, Short)
        Me.cmdVendasIdentificadas.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdVendasIdentificadas.UseVisualStyleBackColor = False
        '
        'cmdRequisicoesExternasRegistradas
        '
        Me.cmdRequisicoesExternasRegistradas.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdRequisicoesExternasRegistradas.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdRequisicoesExternasRegistradas.Depth = CType(2, Short)
        Me.cmdRequisicoesExternasRegistradas.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdRequisicoesExternasRegistradas.DropDownPicture = Nothing
        Me.cmdRequisicoesExternasRegistradas.DropDownWidth = CType(18, Short)
        Me.cmdRequisicoesExternasRegistradas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRequisicoesExternasRegistradas.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRequisicoesExternasRegistradas.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdRequisicoesExternasRegistradas.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdRequisicoesExternasRegistradas.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdRequisicoesExternasRegistradas.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdRequisicoesExternasRegistradas.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdRequisicoesExternasRegistradas.Image = Nothing
        Me.cmdRequisicoesExternasRegistradas.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRequisicoesExternasRegistradas.ImageDisabled = Nothing
        Me.cmdRequisicoesExternasRegistradas.ImageDown = Nothing
        Me.cmdRequisicoesExternasRegistradas.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdRequisicoesExternasRegistradas.ImageFocus = Nothing
        Me.cmdRequisicoesExternasRegistradas.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdRequisicoesExternasRegistradas.ImageOver = Nothing
        Me.cmdRequisicoesExternasRegistradas.Location = New System.Drawing.Point(13, 129)
        Me.cmdRequisicoesExternasRegistradas.Name = "cmdRequisicoesExternasRegistradas"
        Me.cmdRequisicoesExternasRegistradas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdRequisicoesExternasRegistradas.Size = New System.Drawing.Size(261, 33)
        Me.cmdRequisicoesExternasRegistradas.TabIndex = 3
        Me.cmdRequisicoesExternasRegistradas.Text = "F4 - REQUISIÇÕES EXTERNAS REGISTRADAS"
        Me.cmdRequisicoesExternasRegistradas.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdRequisicoesExternasRegistradas.TextEffectSize = 1.0!
        Me.cmdRequisicoesExternasRegistradas.TextFadeCycle = CType(-1, Short)
        Me.cmdRequisicoesExternasRegistradas.TextFadeSpeed = CType(10, Short)
        Me.cmdRequisicoesExternasRegistradas.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdRequisicoesExternasRegistradas.UseVisualStyleBackColor = False
        '
        'cmdMesaAberta
        '
        Me.cmdMesaAberta.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdMesaAberta.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdMesaAberta.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdMesaAberta.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdMesaAberta.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdMesaAberta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdMesaAberta.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdMesaAberta.Depth = CType(2, Short)
        Me.cmdMesaAberta.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdMesaAberta.DropDownPicture = Nothing
        Me.cmdMesaAberta.DropDownWidth = CType(18, Short)
        Me.cmdMesaAberta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMesaAberta.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMesaAberta.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdMesaAberta.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdMesaAberta.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdMesaAberta.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdMesaAberta.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdMesaAberta.Image = Nothing
        Me.cmdMesaAberta.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdMesaAberta.ImageDisabled = Nothing
        Me.cmdMesaAberta.ImageDown = Nothing
        Me.cmdMesaAberta.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdMesaAberta.ImageFocus = Nothing
        Me.cmdMesaAberta.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdMesaAberta.ImageOver = Nothing
        Me.cmdMesaAberta.Location = New System.Drawing.Point(13, 168)
        Me.cmdMesaAberta.Name = "cmdMesaAberta"
        Me.cmdMesaAberta.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdMesaAberta.Size = New System.Drawing.Size(261, 33)
        Me.cmdMesaAberta.TabIndex = 4
        Me.cmdMesaAberta.Text = "F5 - MESAS ABERTAS"
        Me.cmdMesaAberta.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdMesaAberta.TextEffectSize = 1.0!
        Me.cmdMesaAberta.TextFadeCycle = CType(-1, Short)
        Me.cmdMesaAberta.TextFadeSpeed = CType(10, Short)
        Me.cmdMesaAberta.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdMesaAberta.UseVisualStyleBackColor = False
        '
        'cmdFechar
        '
        Me.cmdFechar.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdFechar.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdFechar.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdFechar.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdFechar.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdFechar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdFechar.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdFechar.Depth = CType(2, Short)
        Me.cmdFechar.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdFechar.DropDownPicture = Nothing
        Me.cmdFechar.DropDownWidth = CType(18, Short)
        Me.cmdFechar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFechar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFechar.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdFechar.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdFechar.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdFechar.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdFechar.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdFechar.Image = Nothing
        Me.cmdFechar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdFechar.ImageDisabled = Nothing
        Me.cmdFechar.ImageDown = Nothing
        Me.cmdFechar.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdFechar.ImageFocus = Nothing
        Me.cmdFechar.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdFechar.ImageOver = Nothing
        Me.cmdFechar.Location = New System.Drawing.Point(148, 207)
        Me.cmdFechar.Name = "cmdFechar"
        Me.cmdFechar.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdFechar.Size = New System.Drawing.Size(261, 33)
        Me.cmdFechar.TabIndex = 7
        Me.cmdFechar.Text = "F11 - FECHAR"
        Me.cmdFechar.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdFechar.TextEffectSize = 1.0!
        Me.cmdFechar.TextFadeCycle = CType(-1, Short)
        Me.cmdFechar.TextFadeSpeed = CType(10, Short)
        Me.cmdFechar.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdFechar.UseVisualStyleBackColor = False
        '
        'cmdTransferenciaEntreMesas
        '
        Me.cmdTransferenciaEntreMesas.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdTransferenciaEntreMesas.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdTransferenciaEntreMesas.Depth = CType(2, Short)
        Me.cmdTransferenciaEntreMesas.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdTransferenciaEntreMesas.DropDownPicture = Nothing
        Me.cmdTransferenciaEntreMesas.DropDownWidth = CType(18, Short)
        Me.cmdTransferenciaEntreMesas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTransferenciaEntreMesas.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTransferenciaEntreMesas.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdTransferenciaEntreMesas.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdTransferenciaEntreMesas.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdTransferenciaEntreMesas.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdTransferenciaEntreMesas.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdTransferenciaEntreMesas.Image = Nothing
        Me.cmdTransferenciaEntreMesas.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTransferenciaEntreMesas.ImageDisabled = Nothing
        Me.cmdTransferenciaEntreMesas.ImageDown = Nothing
        Me.cmdTransferenciaEntreMesas.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdTransferenciaEntreMesas.ImageFocus = Nothing
        Me.cmdTransferenciaEntreMesas.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdTransferenciaEntreMesas.ImageOver = Nothing
        Me.cmdTransferenciaEntreMesas.Location = New System.Drawing.Point(285, 129)
        Me.cmdTransferenciaEntreMesas.Name = "cmdTransferenciaEntreMesas"
        Me.cmdTransferenciaEntreMesas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdTransferenciaEntreMesas.Size = New System.Drawing.Size(261, 33)
        Me.cmdTransferenciaEntreMesas.TabIndex = 5
        Me.cmdTransferenciaEntreMesas.Text = "F9 - TRANSFERÊNCIAS ENTRE MESAS"
        Me.cmdTransferenciaEntreMesas.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdTransferenciaEntreMesas.TextEffectSize = 1.0!
        Me.cmdTransferenciaEntreMesas.TextFadeCycle = CType(-1, Short)
        Me.cmdTransferenciaEntreMesas.TextFadeSpeed = CType(10, Short)
        Me.cmdTransferenciaEntreMesas.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdTransferenciaEntreMesas.UseVisualStyleBackColor = False
        '
        'cmdConferenciaDeMesa
        '
        Me.cmdConferenciaDeMesa.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdConferenciaDeMesa.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdConferenciaDeMesa.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdConferenciaDeMesa.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdConferenciaDeMesa.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdConferenciaDeMesa.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdConferenciaDeMesa.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdConferenciaDeMesa.Depth = CType(2, Short)
        Me.cmdConferenciaDeMesa.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdConferenciaDeMesa.DropDownPicture = Nothing
        Me.cmdConferenciaDeMesa.DropDownWidth = CType(18, Short)
        Me.cmdConferenciaDeMesa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConferenciaDeMesa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConferenciaDeMesa.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdConferenciaDeMesa.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdConferenciaDeMesa.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdConferenciaDeMesa.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdConferenciaDeMesa.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdConferenciaDeMesa.Image = Nothing
        Me.cmdConferenciaDeMesa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdConferenciaDeMesa.ImageDisabled = Nothing
        Me.cmdConferenciaDeMesa.ImageDown = Nothing
        Me.cmdConferenciaDeMesa.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdConferenciaDeMesa.ImageFocus = Nothing
        Me.cmdConferenciaDeMesa.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdConferenciaDeMesa.ImageOver = Nothing
        Me.cmdConferenciaDeMesa.Location = New System.Drawing.Point(285, 168)
        Me.cmdConferenciaDeMesa.Name = "cmdConferenciaDeMesa"
        Me.cmdConferenciaDeMesa.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdConferenciaDeMesa.Size = New System.Drawing.Size(261, 33)
        Me.cmdConferenciaDeMesa.TabIndex = 6
        Me.cmdConferenciaDeMesa.Text = "F10 - CONFERÊNCIA DE MESA"
        Me.cmdConferenciaDeMesa.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdConferenciaDeMesa.TextEffectSize = 1.0!
        Me.cmdConferenciaDeMesa.TextFadeCycle = CType(-1, Short)
        Me.cmdConferenciaDeMesa.TextFadeSpeed = CType(10, Short)
        Me.cmdConferenciaDeMesa.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdConferenciaDeMesa.UseVisualStyleBackColor = False
        '
        'cmdControleDosDAV
        '
        Me.cmdControleDosDAV.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdControleDosDAV.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdControleDosDAV.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdControleDosDAV.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdControleDosDAV.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdControleDosDAV.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdControleDosDAV.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdControleDosDAV.Depth = CType(2, Short)
        Me.cmdControleDosDAV.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdControleDosDAV.DropDownPicture = Nothing
        Me.cmdControleDosDAV.DropDownWidth = CType(18, Short)
        Me.cmdControleDosDAV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdControleDosDAV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdControleDosDAV.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdControleDosDAV.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdControleDosDAV.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdControleDosDAV.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdControleDosDAV.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdControleDosDAV.Image = Nothing
        Me.cmdControleDosDAV.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdControleDosDAV.ImageDisabled = Nothing
        Me.cmdControleDosDAV.ImageDown = Nothing
        Me.cmdControleDosDAV.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdControleDosDAV.ImageFocus = Nothing
        Me.cmdControleDosDAV.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdControleDosDAV.ImageOver = Nothing
        Me.cmdControleDosDAV.Location = New System.Drawing.Point(285, 12)
        Me.cmdControleDosDAV.Name = "cmdControleDosDAV"
        Me.cmdControleDosDAV.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdControleDosDAV.Size = New System.Drawing.Size(261, 33)
        Me.cmdControleDosDAV.TabIndex = 8
        Me.cmdControleDosDAV.Text = "F6 - CONTROLE DOS DAV"
        Me.cmdControleDosDAV.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdControleDosDAV.TextEffectSize = 1.0!
        Me.cmdControleDosDAV.TextFadeCycle = CType(-1, Short)
        Me.cmdControleDosDAV.TextFadeSpeed = CType(10, Short)
        Me.cmdControleDosDAV.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdControleDosDAV.UseVisualStyleBackColor = False
        '
        'cmdAbastecimentoPendentes
        '
        Me.cmdAbastecimentoPendentes.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdAbastecimentoPendentes.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdAbastecimentoPendentes.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdAbastecimentoPendentes.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdAbastecimentoPendentes.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdAbastecimentoPendentes.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAbastecimentoPendentes.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdAbastecimentoPendentes.Depth = CType(2, Short)
        Me.cmdAbastecimentoPendentes.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdAbastecimentoPendentes.DropDownPicture = Nothing
        Me.cmdAbastecimentoPendentes.DropDownWidth = CType(18, Short)
        Me.cmdAbastecimentoPendentes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbastecimentoPendentes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbastecimentoPendentes.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdAbastecimentoPendentes.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdAbastecimentoPendentes.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdAbastecimentoPendentes.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdAbastecimentoPendentes.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdAbastecimentoPendentes.Image = Nothing
        Me.cmdAbastecimentoPendentes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAbastecimentoPendentes.ImageDisabled = Nothing
        Me.cmdAbastecimentoPendentes.ImageDown = Nothing
        Me.cmdAbastecimentoPendentes.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdAbastecimentoPendentes.ImageFocus = Nothing
        Me.cmdAbastecimentoPendentes.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdAbastecimentoPendentes.ImageOver = Nothing
        Me.cmdAbastecimentoPendentes.Location = New System.Drawing.Point(285, 90)
        Me.cmdAbastecimentoPendentes.Name = "cmdAbastecimentoPendentes"
        Me.cmdAbastecimentoPendentes.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdAbastecimentoPendentes.Size = New System.Drawing.Size(261, 33)
        Me.cmdAbastecimentoPendentes.TabIndex = 12
        Me.cmdAbastecimentoPendentes.Text = "F8 - ABASTECIMENTOS PENDENTES"
        Me.cmdAbastecimentoPendentes.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdAbastecimentoPendentes.TextEffectSize = 1.0!
        Me.cmdAbastecimentoPendentes.TextFadeCycle = CType(-1, Short)
        Me.cmdAbastecimentoPendentes.TextFadeSpeed = CType(10, Short)
        Me.cmdAbastecimentoPendentes.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdAbastecimentoPendentes.UseVisualStyleBackColor = False
        '
        'cmdControleDeEncerramentos
        '
        Me.cmdControleDeEncerramentos.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.cmdControleDeEncerramentos.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.cmdControleDeEncerramentos.BackColorDown = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.cmdControleDeEncerramentos.BackColorFocus = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdControleDeEncerramentos.BackColorOver = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.cmdControleDeEncerramentos.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdControleDeEncerramentos.BorderColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.cmdControleDeEncerramentos.Depth = CType(2, Short)
        Me.cmdControleDeEncerramentos.DepthEvent = Namtuk.MyCommandButtonNET.ecEvents.eCLICK
        Me.cmdControleDeEncerramentos.DropDownPicture = Nothing
        Me.cmdControleDeEncerramentos.DropDownWidth = CType(18, Short)
        Me.cmdControleDeEncerramentos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdControleDeEncerramentos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdControleDeEncerramentos.ForeColorDisabled = System.Drawing.SystemColors.GrayText
        Me.cmdControleDeEncerramentos.ForeColorDown = System.Drawing.SystemColors.ControlText
        Me.cmdControleDeEncerramentos.ForeColorFocus = System.Drawing.SystemColors.ControlText
        Me.cmdControleDeEncerramentos.ForeColorOver = System.Drawing.SystemColors.HotTrack
        Me.cmdControleDeEncerramentos.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.cmdControleDeEncerramentos.Image = Nothing
        Me.cmdControleDeEncerramentos.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdControleDeEncerramentos.ImageDisabled = Nothing
        Me.cmdControleDeEncerramentos.ImageDown = Nothing
        Me.cmdControleDeEncerramentos.ImageEffect = Namtuk.MyCommandButtonNET.ecImageEffect.eNone
        Me.cmdControleDeEncerramentos.ImageFocus = Nothing
        Me.cmdControleDeEncerramentos.ImageOffset = New System.Drawing.Point(3, 0)
        Me.cmdControleDeEncerramentos.ImageOver = Nothing
        Me.cmdControleDeEncerramentos.Location = New System.Drawing.Point(285, 51)
        Me.cmdControleDeEncerramentos.Name = "cmdControleDeEncerramentos"
        Me.cmdControleDeEncerramentos.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdControleDeEncerramentos.Size = New System.Drawing.Size(261, 33)
        Me.cmdControleDeEncerramentos.TabIndex = 11
        Me.cmdControleDeEncerramentos.Text = "F7 - CONTROLE DE ENCERRANTES"
        Me.cmdControleDeEncerramentos.TextEffect = Namtuk.MyCommandButtonNET.ecTextEffect.eNormal
        Me.cmdControleDeEncerramentos.TextEffectSize = 1.0!
        Me.cmdControleDeEncerramentos.TextFadeCycle = CType(-1, Short)
        Me.cmdControleDeEncerramentos.TextFadeSpeed = CType(10, Short)
        Me.cmdControleDeEncerramentos.TextOffset = New System.Drawing.Point(0, 0)
        Me.cmdControleDeEncerramentos.UseVisualStyleBackColor = False
        '
        'frmPAFNFce
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(558, 253)
        Me.Controls.Add(Me.cmdAbastecimentoPendentes)
        Me.Controls.Add(Me.cmdControleDeEncerramentos)
        Me.Controls.Add(Me.cmdControleDosDAV)
        Me.Controls.Add(Me.cmdConferenciaDeMesa)
        Me.Controls.Add(Me.cmdTransferenciaEntreMesas)
        Me.Controls.Add(Me.cmdFechar)
        Me.Controls.Add(Me.cmdMesaAberta)
        Me.Controls.Add(Me.cmdRequisicoesExternasRegistradas)
        Me.Controls.Add(Me.cmdVendasIdentificadas)
        Me.Controls.Add(Me.cmdRegistrosPAFNFCe)
        Me.Controls.Add(Me.cmdIdentificacao)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPAFNFce"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PAF-NFCe"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdIdentificacao As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdRegistrosPAFNFCe As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdVendasIdentificadas As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdRequisicoesExternasRegistradas As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdMesaAberta As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdFechar As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdTransferenciaEntreMesas As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdConferenciaDeMesa As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdControleDosDAV As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdAbastecimentoPendentes As Namtuk.MyCommandButtonNET
    Friend WithEvents cmdControleDeEncerramentos As Namtuk.MyCommandButtonNET
End Class
