Imports System.Reflection

Public Class TestePesquisa

    ''' <summary>Na lista aberta, busca o texto, marca as linhas dos códigos e tecla Enter.</summary>
    Public Shared Function Escolher(ByVal byBusca As String, ParamArray byCodigos() As Integer) As Action(Of Form)
        ' The returned action runs on the list form once it opens. It types the search, marks the
        ' rows whose first cell holds one of the codes, and presses Enter through the private
        ' handler. A code missing from the grid simply marks nothing.
        Return Sub(vLista As Form)
                   Controle(vLista, "Text1").Text = byBusca
                   Dim vGrade As DataGridView = Controle(vLista, "grdPesquisa")
                   vGrade.ClearSelection()
                   For Each vLinha As DataGridViewRow In vGrade.Rows
                       ' The CInt cast expects the first column to hold whole numbers; unlisted
                       ' rows stay unselected.
                       vLinha.Selected = byCodigos.Contains(CInt(vLinha.Cells(0).Value))
                   Next
                   vLista.GetType.GetMethod("frmPesquisa_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(vLista, {vLista, New KeyEventArgs(Keys.Enter)})
               End Sub
    End Function

    Private Shared Function Pesquisar(ByVal byResposta As Action(Of Form), Optional ByVal byModo As Integer = 1) As frmGeradorDeArquivo
        Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = byModo}
        vGerador.Show()
        ' Dialogos runs the click and passes the opened list to byResposta; the empty result means
        ' no message box appeared.
        Assert.Empty(Dialogos(Sub() CType(Controle(vGerador, "cmdListaProduto"), Button).PerformClick(), byResposta))
        Return vGerador
    End Function

    <Fact>
    Public Sub EscolherUmProdutoPreencheCodigoENome()
        Preparar()
        Dim vLinhas As Integer
        Dim vGerador = Pesquisar(Sub(f)
                                     Escolher("CERV", 12)(f)
                                     ' Counting rows after the search shows that the CERV filter
                                     ' left a single product.
                                     vLinhas = CType(Controle(f, "grdPesquisa"), DataGridView).Rows.Count
                                 End Sub)
        Assert.Equal(1, vLinhas)
        Assert.Equal("12", Controle(vGerador, "txtCodProduto").Text)
        Assert.Equal("CERVEJA LONG NECK", Controle(vGerador, "txtNomeProduto").Text)
        ' The global search keeps the select in glSql1 and the order clause in glSql3.
        Assert.Equal("Select Codigo as wsCampo1,Nome as wsCampo2,Unidade as wsCampo3 FROM Produto ", glPesquisa.glSql1)
        Assert.Equal(" ORDER BY Nome", glPesquisa.glSql3)
        vGerador.Close()
    End Sub

    <Fact>
    Public Sub EscolherDoisProdutosDaSelecaoMultipla()
        Preparar()
        Dim vGerador = Pesquisar(Escolher("", 15, 12))
        ' Picked as 15 then 12, the codes are reported as 12,15 after the multiple-selection
        ' label.
        Assert.Equal("Seleção Múltipla: 12,15", Controle(vGerador, "txtNomeProduto").Text)
        vGerador.Close()
    End Sub

    <Fact>
    Public Sub NaConferenciaAListaDeMesasPreencheAMesa()
        Preparar()
        ' Document type 6 lists tables instead of products, and the chosen table goes into the
        ' code field.
        Dim vGerador = Pesquisar(Escolher("", 5), 6)
        Assert.Equal("5", Controle(vGerador, "txtCodProduto").Text)
        vGerador.Close()
    End Sub

    <Fact>
    Public Sub EscNaoEscolheNada()
        Preparar()
        Dim vGerador = Pesquisar(Sub(f) f.GetType.GetMethod("frmPesquisa_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f, New KeyEventArgs(Keys.Escape)}))
        Assert.Equal("", glPesquisa.glCodigo)
        ' Esc leaves the global code empty and the code field at 0.
        Assert.Equal("0", Controle(vGerador, "txtCodProduto").Text)
        vGerador.Close()
    End Sub

    <Fact>
    Public Sub UmaListaQueNaoExisteEAvisada()
        Preparar()
        Dim vResultado As Boolean = True
        ' MontaListaSQL returns False and shows exactly one message for a list name that is not
        ' registered.
        Assert.Equal({"Fornecedores inexistente no Cadastro de Listas"}, Dialogos(Sub() vResultado = glPesquisa.MontaListaSQL("Fornecedores")))
        Assert.False(vResultado)
    End Sub

    <Theory>
    <InlineData("3", "AGUA MINERAL 500ML")>
    <InlineData("77", "")>
    Public Sub OCodigoDigitadoMostraONome(ByVal byCodigo As String, ByVal byNome As String)
        Preparar()
        Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = 1}
        vGerador.Show()
        ' Seeding X lets the unknown code 77 prove that the lookup clears the name rather than
        ' leaving it.
        Controle(vGerador, "txtNomeProduto").Text = "X"
        Dim vCodigo As TextBox.Net.TextBoxEx = Controle(vGerador, "txtCodProduto")
        vCodigo.Text = byCodigo
        vCodigo.ProcuraCadastro()
        Assert.Equal(byNome, Controle(vGerador, "txtNomeProduto").Text)
        vGerador.Close()
    End Sub

    <Fact>
    Public Sub OCodigoApagadoVoltaAZeroTodosOsProdutosOuNenhumaMesa()
        Dim vPasta As String = Preparar()
        Dim vTextos As New List(Of String)
        For Each vModo As Integer In {1, 6}
            Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = vModo}
            vGerador.Show()
            Controle(vGerador, "txtCaminhoDestino").Text = vPasta
            Dim vCodigo As Control = Controle(vGerador, "txtCodProduto")
            Dim vBotao As Button = Controle(vGerador, "cmdGerarArquivo")
            ' Entering and then leaving the field fires its focus events before the click, with
            ' the code left empty.
            vCodigo.Focus()
            vCodigo.Text = ""
            vBotao.Focus()
            vTextos.AddRange(Dialogos(Sub() vBotao.PerformClick()))
            vGerador.Close()
        Next
        ' In mode 1 an empty code means every product and the file is written. In mode 6 it means
        ' no table, so only the warning appears.
        Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'.", "Informe uma numerção de Mesa."}, vTextos)
        ' Five P2 lines is the count expected when no product filter is applied.
        Assert.Equal(5, TesteArquivoI.Linhas(vPasta, "RegistrosPAFNFCe").Count(Function(l) l.StartsWith("P2")))
    End Sub

    <Fact>
    Public Sub SetarWhereParamPreencheOsMarcadores()
        ' Every *1 marker takes the value, so both become 10.
        Assert.Equal("x=10 AND y=10", New Pesquisa().SetarWhereParam("x=*1 AND y=*1", "10", 1))
    End Sub

End Class
