''' <summary>
''' Generates the external-requests file with mode 3 for today's date into two folders in turn. Each
''' time it expects orders 501 and 502 under request numbers 1 and 2, and a closing W5 line ending
''' in 000002. It also expects signed content equal to the CRLF-joined lines. A second test uses a
''' period in 2000 with no orders and expects only the no-data line and no XML.
''' </summary>
Public Class TesteArquivoIII

    <Fact>
    Public Sub RegistraOsPedidosUmaVezEGeraOArquivoIII()
        Dim vPasta As String = Preparar()
        ' The second folder repeats the run after the orders are already registered, so A000000001
        ' and A000000002 must come back unchanged.
        For Each vDestino As String In {vPasta & "1/", vPasta & "2/"}
            Directory.CreateDirectory(vDestino)
            Assert.Equal({"Arquivos salvos no diretório: '" & vDestino & "'."}, TesteArquivoI.Gerar(vDestino, 3, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
            Dim vLinhas As String() = TesteArquivoI.Linhas(vDestino, "RequisicoesExternas")
            Assert.Equal("W1,W2,W3,W4,W4,W5", String.Join(",", vLinhas.Select(Function(l) Left(l, 2))))
            ' Origem, número da requisição, pedido e valor.
            Assert.Equal("W4MOBILE              A000000001" & "0000000000501" & StrDup(10, "0") & StrDup(37, "0") & "501" & "00000000002590", vLinhas(3))
            Assert.Equal("W4INTERNET            A000000002" & "0000000000502" & StrDup(10, "0") & StrDup(37, "0") & "502" & "00000000004490", vLinhas(4))
            Assert.EndsWith("000002", vLinhas(5))
            Assert.Equal(String.Join(vbCrLf, vLinhas) & vbCrLf, TesteArquivoI.ConteudoAssinado(vDestino, "RequisicoesExternas", "III"))
        Next
        Dim vRegistradas As New CentralDranolix.Net.Recordset
        Open("SELECT COUNT(*) AS Quantas, MAX(NumeroRequisicao) AS Ultima FROM PAFNFCeRequisicaoExterna", vRegistradas, "PAFNFCeRequisicaoExterna")
        ' Two rows with a maximum of 2 after two runs show the requests were numbered once and
        ' reused.
        Assert.Equal(2, vRegistradas.Fields("Quantas"))
        Assert.Equal(2, vRegistradas.Fields("Ultima"))
    End Sub

    <Fact>
    Public Sub SemPedidosNoPeriodoOArquivoDizQueNaoHaDados()
        Dim vPasta As String = Preparar()
        TesteArquivoI.Gerar(vPasta, 3, "01/01/2000", "31/01/2000")
        Assert.Equal({"Não há dados disponíveis para geração do arquivo eletrônico solicitado."}, TesteArquivoI.Linhas(vPasta, "RequisicoesExternas"))
        Assert.Empty(Directory.GetFiles(vPasta, "*.xml"))
    End Sub

End Class
