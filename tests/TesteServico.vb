Public Class TesteServico

    <Fact>
    Public Sub OsJobsLeemEGravamPeloServico()
        Dim vPasta As String = Preparar()
        Dim vPorta As Integer = 18000 + New Random().Next(2000)
        ' O serviço abre fora da thread da tela, que fica presa em cada chamada do cliente.
        Dim vHost As System.ServiceModel.ServiceHost = Nothing
        Dim vAbertura As New System.Threading.Thread(Sub() vHost = Servico.Iniciar(vPasta & "GERAL.db", vPorta))
        vAbertura.Start()
        vAbertura.Join()
        dbGeral = Nothing
        Try
            Dim vMenu As New frmPAFNFce With {.pbURL = "http://127.0.0.1:" & vPorta, .pbCodTerminal = 1}
            vMenu.Show()
            Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'."}, TesteArquivoI.Gerar(vPasta, 3, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
            Assert.Equal("W1,W2,W3,W4,W4,W5", String.Join(",", TesteArquivoI.Linhas(vPasta, "RequisicoesExternas").Select(Function(l) Left(l, 2))))
            vMenu.Close()
        Finally
            vHost.Close()
        End Try

        ' Com o serviço parado, a falha chega ao usuário e fica no log.
        Dim vErro = Assert.ThrowsAny(Of Exception)(Sub() TesteArquivoI.Gerar(vPasta & "x", 1, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
        Assert.Contains("Open falhou: " & vErro.Message, File.ReadAllText("Log.txt"))
    End Sub

    <Fact>
    Public Sub UmaURLInvalidaEAvisada()
        Preparar()
        Dim vMenu As New frmPAFNFce With {.pbURL = "::"}
        Dim vTextos = Dialogos(Sub() vMenu.Show())
        Assert.StartsWith("Não foi possível carregar URL: ", vTextos.Single)
        glCommander.URL = ""
    End Sub

End Class
