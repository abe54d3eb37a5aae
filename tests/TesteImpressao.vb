Imports System.Text.RegularExpressions

Public Class TesteImpressao

    ''' <summary>O que a impressora recebeu, sem os códigos ESC/POS; Nothing quando nada foi impresso.</summary>
    Private Shared Function Impresso() As String()
        ' Returns Nothing rather than an empty array when nothing was printed, which
        ' SemDadosOuMesaErradaNadaEImpresso checks with Assert.Null.
        If Not File.Exists(glPortaImpressora) Then Return Nothing
        ' Code page 850 decodes the raw bytes, so accented text such as EMISSÃO compares as
        ' written.
        Dim vTexto As String = System.Text.Encoding.GetEncoding(850).GetString(File.ReadAllBytes(glPortaImpressora))
        ' Strips ESC @, ESC with a, !, E or t plus one parameter byte, and GS V plus one byte.
        ' Trailing line feeds are trimmed so the last element is the last printed line, not an
        ' empty string.
        Return Regex.Replace(vTexto, "\x1B@|\x1B[a!Et].|\x1DV.", "").TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
    End Function

    <Fact>
    Public Sub ImprimeAsMesasAbertas()
        Preparar()
        ' Mode 4 with no folder or dates prints instead of writing a file, and shows no message on
        ' success.
        Assert.Empty(TesteArquivoI.Gerar("", 4, "", ""))
        Dim vLinhas As String() = Impresso()
        Assert.Equal("RELATORIO DE COMANDAS ABERTAS", vLinhas(0))
        Assert.Equal(StrDup(48, "-"), vLinhas(1))
        Assert.Equal("COMANDA/MESA" & Space(34) & "DATA/HORA ABERTURA", vLinhas(2))
        ' A mesa 5 abriu com a comanda transferida, há 150 minutos; a comanda 30, há 30.
        Assert.Matches("^5\.{47}\d\d/\d\d/\d{4} \d\d:\d\d$", vLinhas(4))
        Assert.Matches("^30\.{46}", vLinhas(5))
        ' Six lines: title, rule, header, an unchecked line at index 3, then table 5 and comanda
        ' 30.
        Assert.Equal(6, vLinhas.Length)
    End Sub

    <Fact>
    Public Sub ImprimeAsTransferencias()
        Preparar()
        TesteArquivoI.Gerar("", 5, "", "")
        Dim vLinhas As String() = Impresso()
        Assert.Equal("TRANSFERENCIAS ENTRE MESAS/COMANDAS", vLinhas(0))
        Assert.Equal("[MESA] Origem: 7 Destino: 5", vLinhas(2))
        Assert.Equal(" [Comanda] Origem: 20 Destino: 11", vLinhas(4))
        Assert.Equal("3 x REFRIGERANTE LATA 350ML".PadRight(61) & " R$6,50", vLinhas(6))
    End Sub

    <Fact>
    Public Sub ImprimeAConferenciaDaMesaComOsCancelados()
        Preparar()
        TesteArquivoI.Gerar("", 6, "", "", "5")
        Dim vLinhas As String() = Impresso()
        ' The total ignores the cancelled item: 24,00 + 33,50 + 19,50 = 77,00. The water at -4,00
        ' is printed and marked cancelled but not added.
        Assert.Equal({"CONFERENCIA DE MESA", StrDup(48, "-"), "AGUARDE A EMISSÃO DO CUPOM FISCAL", StrDup(48, "-"),
                      "MESA: 5".PadRight(24) & "COMANDA: 10".PadLeft(24), StrDup(48, "-"),
                      "Qt  " & "Produto".PadRight(41) & " Valor Un" & "     Total", StrDup(48, "-"),
                      "2 x CERVEJA LONG NECK".PadRight(45) & "  R$12,00" & "   R$24,00",
                      "1 x PORCAO DE BATATA".PadRight(45) & "  R$33,50" & "   R$33,50",
                      "3 x REFRIGERANTE LATA 350ML".PadRight(45) & "   R$6,50" & "   R$19,50",
                      " [ Transf. da Mesa 7 Comanda 20 ]".PadLeft(64),
                      "1 x AGUA MINERAL 500ML".PadRight(44) & "   R$-4,00" & "   R$-4,00",
                      "[ CANCELADO ]".PadRight(32), StrDup(48, "-"),
                      "TOTAL: " & "R$ 77,00".PadLeft(41)}, vLinhas)
    End Sub

    <Theory>
    <InlineData(4, "0", "DELETE FROM Comanda", "Nenhuma mesa/comanda aberta.")>
    <InlineData(5, "0", "DELETE FROM ComandaTransferencia", "Nenhuma transferência encontrada.")>
    <InlineData(6, "0", "", "Informe uma numerção de Mesa.")>
    <InlineData(6, "", "", "Informe uma numerção de Mesa.")>
    <InlineData(6, "99", "", "Comanda/Mesa não encontrada.")>
    Public Sub SemDadosOuMesaErradaNadaEImpresso(ByVal byModo As Integer, ByVal byMesa As String, ByVal bySql As String, ByVal byMensagem As String)
        Preparar()
        ' Modes 4 and 5 are emptied by deleting their tables. Mode 6 runs no SQL: table 0 and an
        ' empty table both ask for a number, and 99 is not found.
        If bySql <> "" Then dbGeral.Execute(bySql)
        Assert.Equal({byMensagem}, TesteArquivoI.Gerar("", byModo, "", "", byMesa))
        ' None of these cases may create the printer port file.
        Assert.Null(Impresso())
    End Sub

End Class
