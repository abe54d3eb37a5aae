' Stand-in para o serviço remoto DranolixServico (um servidor): hospeda o mesmo contrato com
' ServiceHost e BasicHttpBinding em 127.0.0.1 e roda o que recebe sobre o banco stand-in.
' Uso: ServicoHost.exe caminho/GERAL.db [porta, padrão 8090]
Imports System.ServiceModel
Imports CentralDranolix.Net
Imports PAFNFce.DranolixServico

''' <summary>
''' Hosts one Servico instance whose calls run one at a time on a single connection opened in its
''' constructor; each contract method uses only source (OpenClient also tabela and parametros),
''' ignoring the credentials.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Single)>
Public Class Servico
    Implements IServico

    Dim fConexao As Connection

    Public Sub New(ByVal byBanco As String)
        fConexao = New Connection With {.NetConnectionString = "Data Source=" & byBanco}
        fConexao.Open()
    End Sub

    Public Sub ExecuteClient(usr As String, pwd As String, tipo As Integer, guid As Guid, source As String, xml As String, database As String, timeout As Integer) Implements IServico.ExecuteClient
        fConexao.Execute(source)
    End Sub

    Public Function ExecuteClientID(usr As String, pwd As String, tipo As Integer, guid As Guid, source As String, xml As String, database As String, timeout As Integer) As Long Implements IServico.ExecuteClientID
        Return fConexao.Execute(source)
    End Function

    Public Function OpenClient(usr As String, pwd As String, source As String, database As String, tabela As String, parametros() As String) As Byte() Implements IServico.OpenClient
        Dim vRegistros As New Recordset
        vRegistros.Open(source, fConexao, If(parametros, New String() {}))
        Return System.Text.Encoding.UTF8.GetBytes(vRegistros.GetXML(tabela))
    End Function

    Public Shared Function Iniciar(ByVal byBanco As String, ByVal byPorta As Integer) As ServiceHost
        Dim vHost As New ServiceHost(New Servico(byBanco), New Uri("http://127.0.0.1:" & byPorta & "/servico.svc"))
        vHost.AddServiceEndpoint(GetType(IServico), New BasicHttpBinding With {.MaxReceivedMessageSize = Int32.MaxValue, .MaxBufferSize = Int32.MaxValue}, "")
        vHost.Open()
        Return vHost
    End Function
End Class

Module Programa
    Sub Main(ByVal args() As String)
        Servico.Iniciar(args(0), If(args.Length > 1, CInt(args(1)), 8090))
        Console.WriteLine("Serviço em http://127.0.0.1:" & If(args.Length > 1, args(1), "8090") & "/servico.svc")
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
    End Sub
End Module
