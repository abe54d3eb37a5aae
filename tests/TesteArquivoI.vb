Imports System.Security.Cryptography.Xml
Imports System.Xml

Public Class TesteArquivoI

    ''' <summary>Abre o gerador no modo dado, como o menu, preenche os campos e clica no botão.</summary>
    Public Shared Function Gerar(ByVal byPasta As String, ByVal byModo As Integer, ByVal byDataInicial As String, ByVal byDataFinal As String, Optional ByVal byCodigo As String = Nothing, Optional ByVal byNome As String = Nothing, Optional ByVal byTipoDoc As Integer = 0) As List(Of String)
        ' In these tests mode 1 yields the RegistrosPAFNFCe file and mode 2 the
        ' VendasIdentificadas file; the mode is set before Show.
        Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = byModo}
        vGerador.Show()
        Controle(vGerador, "txtDataInicial").Text = byDataInicial
        Controle(vGerador, "txtDataFinal").Text = byDataFinal
        Controle(vGerador, "txtCaminhoDestino").Text = byPasta
        If byCodigo IsNot Nothing Then Controle(vGerador, "txtCodProduto").Text = byCodigo
        ' The document-type combo is set only in mode 2; in TesteArquivoII index 0 goes with a CPF
        ' and index 1 with a CNPJ.
        If byModo = 2 Then CType(Controle(vGerador, "cmbTipoDoc"), ComboBox).SelectedIndex = byTipoDoc
        If byNome IsNot Nothing Then Controle(vGerador, "txtNomeProduto").Text = byNome
        Try
            ' Dialogos closes each message box and returns its text; an exception from the click
            ' still leaves Gerar after Finally closes the form, as the certificate test expects.
            Return Dialogos(Sub() CType(Controle(vGerador, "cmdGerarArquivo"), Button).PerformClick())
        Finally
            vGerador.Close()
        End Try
    End Function

    Public Shared Function Linhas(ByVal byPasta As String, ByVal byArquivo As String) As String()
        ' Single throws unless exactly one file starts with the given name, so each test needs the
        ' fresh folder that Preparar creates.
        Return File.ReadAllLines(Directory.GetFiles(byPasta, byArquivo & "*.txt").Single)
    End Function

    ''' <summary>O XML menuFiscal: confere a assinatura e devolve o texto que ele leva.</summary>
    Public Shared Function ConteudoAssinado(ByVal byPasta As String, ByVal byArquivo As String, ByVal byNumero As String) As String
        ' Whitespace is kept because the signature digest covers the exact text; normalised
        ' whitespace would make CheckSignature fail.
        Dim vXml As New XmlDocument With {.PreserveWhitespace = True}
        vXml.Load(Directory.GetFiles(byPasta, byArquivo & "*.xml").Single)
        Dim vAssinatura As New SignedXml(vXml)
        vAssinatura.LoadXml(vXml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0))
        ' CheckSignature with no argument verifies with the key carried in the signature's own
        ' KeyInfo.
        Assert.True(vAssinatura.CheckSignature())
        Dim vArquivo As XmlElement = vXml.GetElementsByTagName("arquivo")(0)
        Assert.Equal(byNumero, vArquivo.GetAttribute("nroArquivo"))
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(vArquivo.InnerText))
    End Function

    ''' <summary>Os registros do arquivo I de ontem e hoje no banco de exemplo.</summary>
    Public Const TIPOS_ONTEM_E_HOJE As String = "U1,A2,A2,A2,A2,P2,P2,P2,P2,P2,E2,E2,E2,E2,E2,S2,S2,S3,S3,S3,S3,S3,J1,J1,J1,J2,J2,J2,J1,J1"

    <Fact>
    Public Sub GeraOArquivoIComOsRegistrosEOXmlAssinado()
        Dim vPasta As String = Preparar()
        ' Um pagamento em CUPOMSMART igual ao de GERAL: os dois contam no A2.
        dbGeral.Execute("INSERT INTO CUPOMSMART..MovimentoCondicaoPgto VALUES (1, 1, 38.4)")
        ' Um documento de outro modelo (tipo 3) leva no A2 o documento do cliente e o seu número.
        Dim vOntem As String = Format(Today.AddDays(-1), "yyyy-MM-dd")
        ' Document 109 is dated yesterday, is worth 10,00 and has a CPF as DocumentoECF; the 3 in
        ' the ninth column of its MovimentoNFE row is the type that the third A2 assertion below
        ' checks.
        dbGeral.Execute("INSERT INTO Movimento VALUES (109, 1, '" & vOntem & "', 1, NULL, '529.982.247-25', 0, 0, 0, 10, 0, 0, 0)")
        dbGeral.Execute("INSERT INTO MovimentoNFE VALUES (109, 1, '" & vOntem & "', 59, 1009, 1, '35261211444777000161590010000010091000010091', 1, 3, 0)")
        dbGeral.Execute("INSERT INTO MovimentoCondicaoPgto VALUES (109, 1, 10)")
        dbGeral.Execute("INSERT INTO MovimentoItem VALUES (109, 1, 1, 1, 'UN', 10, 0, 0, 10, 1, 18, 0)")
        ' Mode 1 takes full dd/MM/yyyy dates, here covering yesterday and today.
        Dim vTextos = Gerar(vPasta, 1, Format(Today.AddDays(-1), "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy"))

        Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'."}, vTextos)
        Dim vLinhas As String() = Linhas(vPasta, "RegistrosPAFNFCe")
        ' The baseline sequence gains one A2 right after U1 and one J1 before the first J2, both
        ' from document 109; the order of types is compared, not only their counts.
        Assert.Equal(TIPOS_ONTEM_E_HOJE.Replace("U1,A2", "U1,A2,A2").Replace("J1,J1,J1,J2", "J1,J1,J1,J1,J2"), String.Join(",", vLinhas.Select(Function(l) Left(l, 2))))
        Assert.Equal("U111444777000161123456789110  98765         RESTAURANTE EXEMPLO LTDA" & Space(26), vLinhas(0))
        ' Larguras fixas: cada tipo de linha tem um só tamanho.
        For Each vTipo In vLinhas.GroupBy(Function(l) Left(l, 2))
            Assert.Single(vTipo.Select(Function(l) l.Length).Distinct)
        Next
        Assert.Contains("A2" & Format(Today.AddDays(-1), "yyyyMMdd") & "CARTAO CREDITO           1000000004000" & StrDup(24, "0"), vLinhas)
        Assert.Contains("A2" & Format(Today.AddDays(-1), "yyyyMMdd") & "DINHEIRO                 1000000008330" & StrDup(24, "0"), vLinhas)
        ' For the type-3 document, the tail is 3, then the amount in cents as 000000001000, the
        ' CPF digits zero-padded to 14, and the number 1009 in 10 digits; the type-1 rows above
        ' hold 24 zeros there.
        Assert.Contains("A2" & Format(Today.AddDays(-1), "yyyyMMdd") & "DINHEIRO                 3000000001000000529982247250000001009", vLinhas)
        ' A mesa 5 tem duas comandas: um S2 com a abertura mais antiga e o total das duas.
        Assert.Contains(vLinhas, Function(l) l.StartsWith("S2") And l.EndsWith("5            00000000072005        "))
        ' Columns 149 to 151 (Mid is 1-based) hold the unit padded to three characters, read one
        ' J2 line at a time in file order.
        Assert.Equal("UN ,UN ,PC ", String.Join(",", vLinhas.Where(Function(l) l.StartsWith("J2")).Select(Function(l) Mid(l, 149, 3))))
        Assert.Contains(vLinhas, Function(l) l.StartsWith("E211444777000161            15       20052000PORCAO DE BATATA") And l.Contains("PC    -000001000"))
        Assert.Contains(vLinhas, Function(l) l.StartsWith("J1") And l.Contains("0000050012  11222333000181"))
        ' The decoded text may use LF or CRLF: the first Replace turns each LF into CRLF and the
        ' second removes the doubled CR, so "a"+LF and "a"+CRLF both end as "a"+CRLF.
        Assert.Equal(String.Join(vbCrLf, vLinhas) & vbCrLf, ConteudoAssinado(vPasta, "RegistrosPAFNFCe", "I").Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
    End Sub

    <Theory>
    <InlineData("12", "", "12")>
    <InlineData("0", "AGUA", "3")>
    <InlineData("0", "Seleção Múltipla: 12,15", "12,15")>
    Public Sub OFiltroDeProdutoRestringeP2EE2(ByVal byCodigo As String, ByVal byNome As String, ByVal byEsperados As String)
        Dim vPasta As String = Preparar()
        Gerar(vPasta, 1, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy"), byCodigo, byNome)
        Dim vLinhas As String() = Linhas(vPasta, "RegistrosPAFNFCe")
        For Each vTipo As String In {"P2", "E2"}
            ' Columns 17 to 30 hold the product code; CInt drops its zero padding and the codes
            ' are sorted. With code 0 the name alone selects products: AGUA gives product 3, and
            ' the Seleção Múltipla text lists 12 and 15.
            Assert.Equal(byEsperados, String.Join(",", vLinhas.Where(Function(l) l.StartsWith(vTipo)).Select(Function(l) CInt(Mid(l, 17, 14))).OrderBy(Function(c) c)))
        Next
    End Sub

    <Fact>
    Public Sub ASelecaoMultiplaDepoisDeUmCodigoFiltraOsProdutosEscolhidos()
        Dim vPasta As String = Preparar()
        Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = 1}
        vGerador.Show()
        Controle(vGerador, "txtCaminhoDestino").Text = vPasta
        ' Only 3 and 15 are expected below, so product 12 from the first pick does not survive the
        ' second pick from the product list.
        For Each vEscolha As Action(Of Form) In {TestePesquisa.Escolher("", 12), TestePesquisa.Escolher("", 15, 3)}
            Dialogos(Sub() CType(Controle(vGerador, "cmdListaProduto"), Button).PerformClick(), vEscolha)
        Next
        Dialogos(Sub() CType(Controle(vGerador, "cmdGerarArquivo"), Button).PerformClick())
        vGerador.Close()
        Assert.Equal("3,15", String.Join(",", Linhas(vPasta, "RegistrosPAFNFCe").Where(Function(l) l.StartsWith("P2")).Select(Function(l) CInt(Mid(l, 17, 14))).OrderBy(Function(c) c)))
    End Sub

    <Fact>
    Public Sub SemCertificadoOErroApareceENenhumArquivoEGravado()
        Dim vPasta As String = Preparar()
        dbGeral.Execute("UPDATE CRP0001..Filial SET CertificadoBase64 = '', Certificado = ''")
        ' The error reaches the test as an exception thrown through Gerar rather than as a message
        ' box, and no file is left behind.
        Dim vErro = Assert.ThrowsAny(Of Exception)(Sub() Gerar(vPasta, 1, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
        Assert.Equal("Certificado Digital A1 não encontrado ou inválido", vErro.Message)
        Assert.Empty(Directory.GetFiles(vPasta, "RegistrosPAFNFCe*"))
    End Sub

    <Fact>
    Public Sub RSACifraERSADecifraDevolvemOsBytes()
        Using vChave As New System.Security.Cryptography.RSACryptoServiceProvider(1024)
            Dim vBytes As Byte() = System.Text.Encoding.UTF8.GetBytes("PAF-NFCe")
            ' Encrypting uses only the public half of the 1024-bit key and decrypting needs the
            ' private half; the round trip must return the same eight bytes.
            Dim vCifrado As Byte() = GerarArquivos.RSACifra(vBytes, vChave.ExportParameters(False), False)
            Assert.NotEqual(vBytes, vCifrado)
            Assert.Equal(vBytes, GerarArquivos.RSADecifra(vCifrado, vChave.ExportParameters(True), False))
        End Using
    End Sub

End Class

Public Class TestePasta

    Private Shared Function Todos(ByVal byControle As Control) As IEnumerable(Of Control)
        Return {byControle}.Concat(byControle.Controls.Cast(Of Control).SelectMany(AddressOf Todos))
    End Function

    <Fact>
    Public Sub OBotaoDePastaDefineODestino()
        Dim vPasta As String = Preparar()
        Directory.CreateDirectory(vPasta & "Destino")
        Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = 1}
        vGerador.Show()
        ' Na janela "Salvar como", digita um nome dentro da pasta escolhida e clica em Save.
        Dialogos(Sub() CType(Controle(vGerador, "cmdPasta"), Button).PerformClick(),
                 Sub(f)
                     ' The save dialog's fields are found by shape: the editable combo box takes
                     ' the path, and the button captioned Save confirms it.
                     Todos(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = vPasta & "Destino/PAF"
                     Todos(f).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                 End Sub)
        Dim vTextos = Dialogos(Sub() CType(Controle(vGerador, "cmdGerarArquivo"), Button).PerformClick())
        vGerador.Close()
        ' The folder of the chosen path becomes the destination and the typed name PAF is dropped,
        ' so the message shows Destino/ with its trailing slash.
        Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "Destino/'."}, vTextos)
        Assert.Single(Directory.GetFiles(vPasta & "Destino", "RegistrosPAFNFCe*.txt"))
    End Sub

End Class
