Public Class TesteServico

    <Fact>
    Public Sub OsJobsLeemEGravamPeloServico()
        Dim vPasta As String = Preparar()
        Dim vPorta As Integer = 18000 + New Random().Next(2000)
        ' O stand-in do serviço roda no seu processo, como no README.
        Dim vHost As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(Servico).Assembly.Location & """ """ & vPasta & "GERAL.db"" " & vPorta) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        vHost.StandardOutput.ReadLine()
        dbGeral = Nothing
        ' Os mesmos ajustes do cliente HTTP do Mono que o exemplo faz (ver Exemplo.vb).
        WindowsFormsSynchronizationContext.AutoInstall = False
        System.Net.ServicePointManager.MaxServicePointIdleTime = 10000
        System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            Dim vMenu As New frmPAFNFce With {.pbURL = "http://127.0.0.1:" & vPorta, .pbCodTerminal = 1}
            vMenu.Show()
            Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'."}, TesteArquivoI.Gerar(vPasta, 3, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
            Assert.Equal("W1,W2,W3,W4,W4,W5", String.Join(",", TesteArquivoI.Linhas(vPasta, "RequisicoesExternas").Select(Function(l) Left(l, 2))))
            TesteArquivoI.Gerar(vPasta, 1, Format(Today.AddDays(-1), "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy"))
            Assert.Equal(TesteArquivoI.TIPOS_ONTEM_E_HOJE, String.Join(",", TesteArquivoI.Linhas(vPasta, "RegistrosPAFNFCe").Select(Function(l) Left(l, 2))))
            TesteArquivoI.Gerar("", 4, "", "")
            Assert.True(File.Exists(glPortaImpressora))

            ' O campo do código busca o nome pelo serviço.
            Dim vGerador As New frmGeradorDeArquivo With {.pbTipoDoc = 1}
            vGerador.Show()
            Dim vCodigo As TextBox.Net.TextBoxEx = Controle(vGerador, "txtCodProduto")
            vCodigo.Text = "12"
            vCodigo.ProcuraCadastro()
            Assert.Equal("CERVEJA LONG NECK", Controle(vGerador, "txtNomeProduto").Text)
            vGerador.Close()
            vMenu.Close()
        Finally
            vHost.Kill()
            vHost.WaitForExit()
            WindowsFormsSynchronizationContext.AutoInstall = True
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
