'------------------------------------------------------------------------------
' Referência do serviço DranolixServico (servico.svc), na forma de um cliente WCF gerado.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace DranolixServico

    ''' <summary>
    ''' The contract is looked up in the application's configuration by the name
    ''' DranolixServico.IServico, so endpoint entries must use that exact name.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="DranolixServico.IServico")>
    Public Interface IServico

        ''' <summary>
        ''' WCF matches each message to its operation by these Action strings, so they must equal
        ''' the service's own, whatever the method is called here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClient", ReplyAction:="http://tempuri.org/IServico/ExecuteClientResponse")>
        Sub ExecuteClient(ByVal usr As String, ByVal pwd As String, ByVal tipo As Integer, ByVal guid As System.Guid, ByVal source As String, ByVal xml As String, ByVal database As String, ByVal timeout As Integer)

        ''' <summary>
        ''' Same parameters as ExecuteClient, but the service also sends back a Long.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/ExecuteClientID", ReplyAction:="http://tempuri.org/IServico/ExecuteClientIDResponse")>
        Function ExecuteClientID(ByVal usr As String, ByVal pwd As String, ByVal tipo As Integer, ByVal guid As System.Guid, ByVal source As String, ByVal xml As String, ByVal database As String, ByVal timeout As Integer) As Long

        ''' <summary>
        ''' The reply is XML as bytes: PAFNFCe.Open decodes it as UTF-8 for Recordset.SetXML and
        ''' passes each "?" of source its value from parametros, in order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServico/OpenClient", ReplyAction:="http://tempuri.org/IServico/OpenClientResponse")>
        Function OpenClient(ByVal usr As String, ByVal pwd As String, ByVal source As String, ByVal database As String, ByVal tabela As String, ByVal parametros() As String) As Byte()
    End Interface

    Partial Public Class ServicoClient
        Inherits System.ServiceModel.ClientBase(Of DranolixServico.IServico)
        Implements DranolixServico.IServico

        ''' <summary>
        ''' Binding and address come from the configuration entry for the IServico contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Binding and address are given in code, so no configuration entry is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Sub ExecuteClient(ByVal usr As String, ByVal pwd As String, ByVal tipo As Integer, ByVal guid As System.Guid, ByVal source As String, ByVal xml As String, ByVal database As String, ByVal timeout As Integer) Implements DranolixServico.IServico.ExecuteClient
            ' Calls go through the ClientBase channel, which opens on first use; once it faults,
            ' later calls on this client fail.
            MyBase.Channel.ExecuteClient(usr, pwd, tipo, guid, source, xml, database, timeout)
        End Sub

        Public Function ExecuteClientID(ByVal usr As String, ByVal pwd As String, ByVal tipo As Integer, ByVal guid As System.Guid, ByVal source As String, ByVal xml As String, ByVal database As String, ByVal timeout As Integer) As Long Implements DranolixServico.IServico.ExecuteClientID
            ' The service's Long comes back unchanged.
            Return MyBase.Channel.ExecuteClientID(usr, pwd, tipo, guid, source, xml, database, timeout)
        End Function

        Public Function OpenClient(ByVal usr As String, ByVal pwd As String, ByVal source As String, ByVal database As String, ByVal tabela As String, ByVal parametros() As String) As Byte() Implements DranolixServico.IServico.OpenClient
            ' The bytes come back as is; decoding is up to the caller.
            Return MyBase.Channel.OpenClient(usr, pwd, source, database, tabela, parametros)
        End Function
    End Class
End Namespace
