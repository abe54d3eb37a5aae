' Acts as a menu form: on load it copies its public fields into shared globals and connects either
' to a remote service or directly to the database, closing itself if that fails. Each report
' button reuses one generator dialog, setting its document type and caption before showing it.
' Function keys F1 to F11 call the same handlers as the buttons, and Escape closes the form.
' Option Compare Text makes string comparisons, such as the URL check, ignore case.
Option Compare Text

Public Class frmPAFNFce

    ''' <summary>
    ''' Both dialogs are created once with this form and reused; ShowDialog hides a form on close
    ''' instead of disposing it, so values set on the generator remain until overwritten.
    ''' </summary>
    Dim frmIdentificacao As New frmIdentificacao
    Dim frmGeradorDeArquivo As New frmGeradorDeArquivo

    ''' <summary>
    ''' The caller must set these fields before the form loads, because Load reads them only once.
    ''' </summary>
    Public pbURL As String = ""
    Public pbConnection As CentralDranolix.Net.Connection = Nothing
    Public pbCodOperador As Integer = 0
    Public pbNomeOperador As String = ""
    Public pbCodTerminal As Integer = 0

    Private Sub frmPAFNFce_Load() Handles Me.Load

        'Define as propriedades globais
        glCommander.URL = pbURL
        dbGeral = pbConnection
        glCodOperador = pbCodOperador
        glNomeOperador = pbNomeOperador
        glCodTerminal = pbCodTerminal

        ' A non-empty URL takes precedence, so the direct database connection is tried only when
        ' no URL is given.
        If glCommander.URL <> "" Then

            Try
                ' The service address is the base URL plus "/servico.svc".
                Service.CarregarURL(glCommander.URL + "/servico.svc")
            Catch ex As Exception
                MsgBox("Não foi possível carregar URL: " + ex.Message, MsgBoxStyle.Information)
                ' Closing from inside Load ends the form before it is shown to the user.
                Me.Close()
            End Try

        ElseIf Not ConectaBase(dbGeral) Then
            Me.Close()
        End If

    End Sub

    Private Sub cmdIdentificacao_Click() Handles cmdIdentificacao.Click

        frmIdentificacao.ShowDialog()

    End Sub

    Private Sub cmdRegistrosPAFNFCe_Click() Handles cmdRegistrosPAFNFCe.Click

        ' The type must be set before ShowDialog so the dialog sees it when it opens; the buttons
        ' use types 1 to 6, each with its own caption.
        Me.frmGeradorDeArquivo.pbTipoDoc = 1
        Me.frmGeradorDeArquivo.Text = "Registro do PAF-NFCe"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdVendasIdentificadas_Click() Handles cmdVendasIdentificadas.Click

        Me.frmGeradorDeArquivo.pbTipoDoc = 2
        Me.frmGeradorDeArquivo.Text = "Vendas Identificadas pelo CPF/CNPJ"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdRequisicoesExternasRegistradas_Click() Handles cmdRequisicoesExternasRegistradas.Click

        Me.frmGeradorDeArquivo.pbTipoDoc = 3
        Me.frmGeradorDeArquivo.Text = "Requisições Externas Registradas"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdMesaAberta_Click() Handles cmdMesaAberta.Click

        Me.frmGeradorDeArquivo.pbTipoDoc = 4
        Me.frmGeradorDeArquivo.Text = "Relatório de Comandas/Mesas abertas"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdControleDosDAV_Click() Handles cmdControleDosDAV.Click

        MsgBox("Em desenvolvimento.", MsgBoxStyle.Information, "Controle dos DAV")

    End Sub

    Private Sub cmdControleDeEncerramentos_Click() Handles cmdControleDeEncerramentos.Click

        MsgBox("Em desenvolvimento.", MsgBoxStyle.Information, "Controle de Encerramentos")

    End Sub

    Private Sub cmdAbastecimentoPendentes_Click() Handles cmdAbastecimentoPendentes.Click

        MsgBox("Em desenvolvimento.", MsgBoxStyle.Information, "Abastecimento Pendentes")

    End Sub

    Private Sub cmdTransferenciaEntreMesas_Click() Handles cmdTransferenciaEntreMesas.Click

        Me.frmGeradorDeArquivo.pbTipoDoc = 5
        Me.frmGeradorDeArquivo.Text = "Transferência entre Mesas"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdConferenciaDeMesa_Click() Handles cmdConferenciaDeMesa.Click

        Me.frmGeradorDeArquivo.pbTipoDoc = 6
        Me.frmGeradorDeArquivo.Text = "Conferência de mesa"
        Me.frmGeradorDeArquivo.ShowDialog()

    End Sub

    Private Sub cmdFechar_Click() Handles cmdFechar.Click

        Me.Close()

    End Sub

    Private Sub frmPAFNFce_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' The click handlers are called directly, so each key behaves exactly like its button.
        Select Case e.KeyValue
            Case Keys.F1
                cmdIdentificacao_Click()
            Case Keys.F2
                cmdRegistrosPAFNFCe_Click()
            Case Keys.F3
                cmdVendasIdentificadas_Click()
            Case Keys.F4
                cmdRequisicoesExternasRegistradas_Click()
            Case Keys.F5
                cmdMesaAberta_Click()
            Case Keys.F6
                cmdControleDosDAV_Click()
            Case Keys.F7
                cmdControleDeEncerramentos_Click()
            Case Keys.F8
                cmdAbastecimentoPendentes_Click()
            Case Keys.F9
                cmdTransferenciaEntreMesas_Click()
            Case Keys.F10
                cmdConferenciaDeMesa_Click()
            Case Keys.F11
                cmdFechar_Click()
        End Select

        ' Escape is checked apart from the Select and closes the form just as F11 does.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

End Class
