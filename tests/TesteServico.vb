''' <summary>
''' Runs the whole program against a separate service process. The assembly holding Servico starts
''' under mono with the prepared database and a random port, and the test waits for its first output
''' line. A background STA thread then runs Exemplo.Main pointed at that port. A timer on the same
''' thread waits for a visible menu and runs vAcoes there: generating files, printing, looking up a
''' product name, then killing the service and expecting the next generation to fail. Errors return
''' through vErro and are rethrown on the test thread, and the failure message must appear in
''' Log.txt.
''' </summary>
Public Class TesteServico

    <Fact>
    Public Sub OsArquivosAImpressaoEAPesquisaPassamPeloServico()
        Dim vPasta As String = Preparar()
        ' Random.Next(2000) gives 0 to 1999, so the port falls between 18000 and 19999.
        Dim vPorta As Integer = 18000 + New Random().Next(2000)
        ' O stand-in do serviço roda no seu processo, como no README.
        Dim vHost As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(Servico).Assembly.Location & """ """ & vPasta & "GERAL.db"" " & vPorta) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the host prints its first line, so the menu does not start before the
        ' service answers.
        vHost.StandardOutput.ReadLine()
        dbGeral = Nothing
        ' O menu roda na sua linha de execução pelo hospedeiro do exemplo, depois de criado o
        ' formulário da pesquisa, como os globais do módulo fazem antes do Main do exemplo; as ações
        ' correm no laço de mensagens do menu, como um clique.
        Dim vErro As Exception = Nothing
        Dim vFalha As Exception = Nothing
        Dim vAcoes As Action(Of Form) = Sub(vMenu)
                                           Try
                                               Assert.Equal({"Arquivos salvos no diretório: '" & vPasta & "'."}, TesteArquivoI.Gerar(vPasta, 3, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
                                               Assert.Equal("W1,W2,W3,W4,W4,W5", String.Join(",", TesteArquivoI.Linhas(vPasta, "RequisicoesExternas").Select(Function(l) Left(l, 2))))
                                               TesteArquivoI.Gerar(vPasta, 1, Format(Today.AddDays(-1), "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy"))
                                               ' A range from yesterday to today must yield the
                                               ' record types listed in
                                               ' TesteArquivoI.TIPOS_ONTEM_E_HOJE.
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

                                               ' Com o serviço parado, a falha chega ao usuário.
                                               vHost.Kill()
                                               vHost.WaitForExit()
                                               vFalha = Assert.ThrowsAny(Of Exception)(Sub() TesteArquivoI.Gerar(vPasta & "x", 1, Format(Today, "dd/MM/yyyy"), Format(Today, "dd/MM/yyyy")))
                                           Catch ex As Exception
                                               vErro = ex
                                           Finally
                                               ' Closing the menu in Finally lets Main return and
                                               ' the thread end even when an assertion failed.
                                               vMenu.Close()
                                           End Try
                                       End Sub
        Dim vTela As New Threading.Thread(Sub()
                                              Dim vPesquisa As New Pesquisa
                                              Dim vTimer As New Timer With {.Interval = 200}
                                              AddHandler vTimer.Tick, Sub()
                                                                          ' The timer polls every 200 ms because the menu
                                                                          ' exists only after Main has created and shown it.
                                                                          Dim vMenu As Form = Application.OpenForms.OfType(Of frmPAFNFce).FirstOrDefault(Function(f) f.Visible)
                                                                          If vMenu Is Nothing Then Exit Sub
                                                                          ' Stopped before running the actions, so they run
                                                                          ' once even though they show forms and block the
                                                                          ' tick.
                                                                          vTimer.Stop()
                                                                          vAcoes(vMenu)
                                                                      End Sub
                                              vTimer.Start()
                                              Exemplo.Main({"url=http://127.0.0.1:" & vPorta, "impressora=" & glPortaImpressora, "terminal=1"})
                                          End Sub) With {.IsBackground = True}
        ' Windows Forms needs an STA thread for its forms and message loop.
        vTela.SetApartmentState(Threading.ApartmentState.STA)
        Try
            vTela.Start()
            ' False after 120 seconds means the menu never closed, as when a service call hangs.
            Assert.True(vTela.Join(TimeSpan.FromSeconds(120)), "O menu não voltou da chamada ao serviço.")
        Finally
            If Not vHost.HasExited Then vHost.Kill()
            ' AutoInstall is a shared setting, so it is put back to True for the tests that
            ' follow.
            WindowsFormsSynchronizationContext.AutoInstall = True
        End Try
        ' ExceptionDispatchInfo rethrows the captured failure with its original stack trace.
        If vErro IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(vErro).Throw()
        ' A falha fica no log.
        Assert.Contains("Open falhou: " & vFalha.Message, File.ReadAllText("Log.txt"))
    End Sub

    <Fact>
    Public Sub UmaURLInvalidaEAvisada()
        Preparar()
        ' "::" cannot be loaded as a URL, so Show must report it in exactly one message.
        Dim vMenu As New frmPAFNFce With {.pbURL = "::"}
        Dim vTextos = Dialogos(Sub() vMenu.Show())
        Assert.StartsWith("Não foi possível carregar URL: ", vTextos.Single)
        ' The global URL is cleared so later tests do not start with the bad value.
        glCommander.URL = ""
    End Sub

End Class
