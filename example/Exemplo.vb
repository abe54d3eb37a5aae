Imports System.Globalization
Imports System.Threading

''' <summary>
''' A parte do programa hospedeiro: define os campos pb de frmPAFNFce e o mostra, na cultura pt-BR
''' das máquinas dos usuários. Argumentos chave=valor: banco (o GERAL.db), url (modo serviço),
''' impressora (porta ou arquivo), terminal, operador e nome.
''' </summary>
Module Exemplo

    Sub Main(ByVal args() As String)
        Dim vArgumentos As New Dictionary(Of String, String) From {
            {"banco", "dados/GERAL.db"}, {"url", ""}, {"impressora", "impressora.txt"},
            {"terminal", "1"}, {"operador", "1"}, {"nome", "OPERADOR"}}
        For Each vArgumento As String In args
            vArgumentos(Split(vArgumento, "=", 2)(0)) = Split(vArgumento, "=", 2)(1)
        Next

        Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("pt-BR")
        Application.EnableVisualStyles()
        ' Sob o Mono, o cliente HTTP do modo serviço às vezes devolve a resposta pelo contexto da
        ' tela, que está presa esperando a chamada, e reusa conexões que o servidor já fechou
        ' (ele as fecha após 15 s paradas): sem esse contexto e com conexões paradas descartadas
        ' antes disso, a chamada não trava.
        WindowsFormsSynchronizationContext.AutoInstall = False
        System.Net.ServicePointManager.MaxServicePointIdleTime = 10000

        PAFNFCe.glPortaImpressora = vArgumentos("impressora")

        Dim vMenu As New frmPAFNFce
        vMenu.pbConnection = New CentralDranolix.Net.Connection With {.NetConnectionString = "Data Source=" & vArgumentos("banco")}
        vMenu.pbURL = vArgumentos("url")
        vMenu.pbCodTerminal = CInt(vArgumentos("terminal"))
        vMenu.pbCodOperador = CInt(vArgumentos("operador"))
        vMenu.pbNomeOperador = vArgumentos("nome")
        Application.Run(vMenu)
    End Sub

End Module
