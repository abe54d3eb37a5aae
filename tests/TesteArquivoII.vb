''' <summary>
''' Drives the generator in mode 2 through TesteArquivoI's helpers and checks the
''' VendasIdentificadas file, where the tests expect one Z4 line per customer document with amounts
''' summed from GERAL and CUPOMSMART. It also covers the month and year checks and VerificaCGC_CPF's
''' CPF and CNPJ check digits.
''' </summary>
Public Class TesteArquivoII

    Private Shared Function Z4(ByVal byLinhas As String()) As String()
        ' Keeps the first 58 columns: Z4, then the document in 14, then total, sales and other
        ' outflows in 14 each.
        Return byLinhas.Where(Function(l) l.StartsWith("Z4")).Select(Function(l) Left(l, 58)).ToArray
    End Function

    <Fact>
    Public Sub GeraOArquivoIIComUmZ4PorDocumento()
        Dim vPasta As String = Preparar()
        ' Em GERAL, uma venda ao CNPJ igual à de CUPOMSMART (13,00) e outra com a máscara de CNPJ vazia.
        Dim vHoje As String = Format(Today, "yyyy-MM-dd")
        ' Sale 108 carries the blank CNPJ mask, yet the file below has only two Z4 lines, so it
        ' gets no Z4 of its own.
        dbGeral.Execute("INSERT INTO Movimento (Controle, Filial, Data, Natureza, Forcli, DocumentoECF, Pedido, Origem, Nivel, ValorNota, ValorDesconto, ValorAcrescimo, ValorOutros) VALUES (107, 1, '" & vHoje & "', 1, NULL, '11.222.333/0001-81', 0, 0, 0, 13, 0, 0, 0), (108, 1, '" & vHoje & "', 1, NULL, '__.___.___/____-__', 0, 0, 0, 33, 0, 0, 0)")
        dbGeral.Execute("INSERT INTO MovimentoNFE VALUES (107, 1, '" & vHoje & "', 65, 1004, 1, '', 1, 3, 0), (108, 1, '" & vHoje & "', 65, 1005, 1, '', 1, 3, 0)")
        ' Mode 2 takes month/year dates, here from yesterday's month to today's.
        Dim vTextos = TesteArquivoI.Gerar(vPasta, 2, Format(Today.AddDays(-1), "MM/yyyy"), Format(Today, "MM/yyyy"))

        Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'."}, vTextos)
        Dim vLinhas As String() = TesteArquivoI.Linhas(vPasta, "VendasIdentificadas")
        Assert.Equal("Z1,Z2,Z3,Z4,Z4,Z9", String.Join(",", vLinhas.Select(Function(l) Left(l, 2))))
        ' Vendas e outras saídas somadas de GERAL e CUPOMSMART: total, vendas, outras saídas.
        Assert.Equal({"Z4" & "11222333000181" & "00000000014600" & "00000000014600" & "00000000000000",
                      "Z4" & "52998224725   " & "00000000004490" & "00000000003840" & "00000000000650"}, Z4(vLinhas).OrderBy(Function(l) l))
        ' The count at the end, 000002, matches the two Z4 lines.
        Assert.Equal("Z911222333000181" & "1234567890    " & "000002", vLinhas(5))
        Assert.Equal(String.Join(vbCrLf, vLinhas) & vbCrLf, TesteArquivoI.ConteudoAssinado(vPasta, "VendasIdentificadas", "II"))
    End Sub

    <Theory>
    <InlineData(0, "529.982.247-25", "Z452998224725")>
    <InlineData(1, "11.222.333/0001-81", "Z411222333000181")>
    <InlineData(1, "__.___.___/____-__", "Z411222333000181,Z452998224725")>
    Public Sub ODocumentoInformadoFiltraOsClientes(ByVal byTipoDoc As Integer, ByVal byDocumento As String, ByVal byEsperados As String)
        Dim vPasta As String = Preparar()
        ' The document goes in through Gerar's byNome, so it fills the same text box that takes a
        ' product name in mode 1; the blank CNPJ mask filters nothing.
        TesteArquivoI.Gerar(vPasta, 2, Format(Today.AddDays(-1), "MM/yyyy"), Format(Today, "MM/yyyy"), Nothing, byDocumento, byTipoDoc)
        Assert.Equal(byEsperados, String.Join(",", Z4(TesteArquivoI.Linhas(vPasta, "VendasIdentificadas")).Select(Function(l) Trim(Left(l, 16))).OrderBy(Function(l) l)))
    End Sub

    <Theory>
    <InlineData("13/2026", "12/2026", "Mês da data incial é inválido")>
    <InlineData("12/1899", "12/2026", "Ano da data incial é inválido")>
    <InlineData("12/2026", "00/2026", "Mês da data final é inválido")>
    <InlineData("__/____", "12/2026", "Mês da data incial é inválido")>
    Public Sub UmMesOuAnoInvalidoEAvisadoENadaEGerado(ByVal byInicial As String, ByVal byFinal As String, ByVal byMensagem As String)
        Dim vPasta As String = Preparar()
        ' Exactly one message box and no file are expected; an unfilled mask counts as an invalid
        ' month.
        Assert.Equal({byMensagem}, TesteArquivoI.Gerar(vPasta, 2, byInicial, byFinal))
        Assert.Empty(Directory.GetFiles(vPasta, "VendasIdentificadas*"))
    End Sub

    <Theory>
    <InlineData(1, "529.982.247-25", "")>
    <InlineData(1, "529.982.247-24", "CPF inválido.")>
    <InlineData(1, "111.111.111-11", "CPF inválido.")>
    <InlineData(1, "529.982.247-2_", "CPF inválido.")>
    <InlineData(1, "___.___.___-__", "")>
    <InlineData(0, "11.222.333/0001-81", "")>
    <InlineData(0, "11.444.777/0001-61", "")>
    <InlineData(0, "11.222.333/0001-80", "CNPJ inválido.")>
    <InlineData(0, "529.982.247-25", "CNPJ inválido.")>
    Public Sub VerificaCGC_CPFConfereOsDigitos(ByVal byTipo As Integer, ByVal byDocumento As String, ByVal byMensagem As String)
        Dim vValido As Boolean
        Dim vTextos = Dialogos(Sub() vValido = VerificaCGC_CPF(byTipo, byDocumento))
        Assert.Equal(byMensagem = "", vValido)
        Assert.Equal(byMensagem, String.Join("", vTextos))
    End Sub

End Class
