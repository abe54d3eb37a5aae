Imports System.Globalization
Imports System.Threading

''' <summary>
''' A parte do programa hospedeiro: define os campos pb de frmPAFNFce e o mostra, na cultura pt-BR
''' das máquinas dos usuários. Argumentos chave=valor: banco (o GERAL.db), url (modo serviço),
''' impressora (porta ou arquivo), terminal, operador e nome.
''' </summary>
Public Module Exemplo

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
        ' Sob o Mono, o cliente HTTP do modo serviço devolve a resposta pelo contexto de
        ' sincronização da tela, que está presa esperando a chamada, e ela trava. Esse contexto já
        ' está instalado aqui, pois a pesquisa dos globais do módulo cria o seu formulário antes
        ' deste Main: tira-se o contexto, e nenhum outro é instalado depois.
        WindowsFormsSynchronizationContext.AutoInstall = False
        System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)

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
