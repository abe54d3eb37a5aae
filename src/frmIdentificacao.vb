''' <summary>
''' Identifica o desenvolvedor e o PAF-NFCe com os mesmos dados gravados em Z2/W2 e Z3/W3.
''' </summary>
Public Class frmIdentificacao

    Private Sub frmIdentificacao_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblIdentificacao.Text = "DESENVOLVEDOR" & vbNewLine &
                                "CNPJ: 11.222.333/0001-81" & vbNewLine &
                                "Inscrição Estadual: 1234567890" & vbNewLine &
                                "Inscrição Municipal: 1234" & vbNewLine &
                                "Razão Social: DRANOLIX SOFTWARES CORPORATIVOS LTDA" & vbNewLine & vbNewLine &
                                "PAF-NFCe: DRANOLIX" & vbNewLine &
                                "Versão: " & glVersaoPAFNFCe
    End Sub

End Class
