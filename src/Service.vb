' Holds one shared client for the remote service and sends data requests through it with fixed
' credentials. CarregarURL replaces that client with one bound to a given address and enlarged
' message limits; until it is called, the instance built with the parameterless constructor is
' used. ExecuteService and ExecuteServiceID pass a source, database and guid and return success or
' the service's numeric result. On any exception, both restore the cursor, replace a faulted
' client, optionally show a warning and always write a log entry.
Imports PAFNFCe.PAFNFCe
Imports PAFNFCe.DranolixServico
Imports System.ServiceModel

Module Service
    Public glServico As New ServicoClient

    ''' <summary>
    ''' Sent as the first two arguments of every service call.
    ''' </summary>
    Public Property glUsr As String = "YOUR_USER"
    Public Property glPwd As String = "YOUR_PASSWORD"

    Public Sub CarregarURL(ByVal byURL As String)
        Dim basic = New BasicHttpBinding
        ' Raising the size and array quotas to Int32.MaxValue keeps large responses from being
        ' rejected by the default limits. In buffered mode, MaxBufferSize must equal
        ' MaxReceivedMessageSize.
        basic.MaxReceivedMessageSize = Int32.MaxValue
        basic.MaxBufferSize = Int32.MaxValue
        basic.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        ' The previous client is only replaced here, not closed.
        glServico = New ServicoClient(basic, New EndpointAddress(byURL))
    End Sub

    ''' <summary>
    ''' A faulted client refuses every later call, so after a failed call a new one for the same
    ''' address takes its place.
    ''' </summary>
    Public Sub RenovarClienteComFalha()
        If glServico.State = CommunicationState.Faulted Then
            ' Abort is used because Close on a faulted channel throws. The endpoint address is
            ' still readable afterwards and is reused for the new client.
            glServico.Abort()
            CarregarURL(glServico.Endpoint.Address.Uri.AbsoluteUri)
        End If
    End Sub

    Public Function ExecuteService(ByVal source As String, _
                                   ByVal database As String, _
                                   ByVal guid As System.Guid, _
                                   Optional ByVal waitCursor As Boolean = False, _
                                   Optional ByVal msg As Boolean = True) As Boolean

        ' The wait cursor is reset on both the success and the failure path, so a failed call
        ' never leaves it showing.
        Try
            If waitCursor Then
                Cursor.Current = Cursors.WaitCursor
            End If
            glServico.ExecuteClient(glUsr, glPwd, 0, guid, source, "", database, 0)
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            Return True
        Catch ex As Exception
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            RenovarClienteComFalha()
            If msg Then
                MessageBox.Show("ExecuteService falhou: " + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' The log entry is written whether or not the message box was shown, and it includes
            ' the source text.
            PAFNFCe.glCommander.GravarLog("ExecuteService falhou: " & ex.Message & " Source: " & source, True, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the call fails, so a caller cannot tell a failure from a genuine result of 0
    ''' by the value alone.
    ''' </summary>
    Public Function ExecuteServiceID(ByVal source As String, _
                                     ByVal database As String, _
                                     ByVal guid As System.Guid, _
                                     Optional ByVal waitCursor As Boolean = False, _
                                     Optional ByVal msg As Boolean = True) As Long

        Dim wlResult As Long = 0
        Try
            If waitCursor Then
                Cursor.Current = Cursors.WaitCursor
            End If
            wlResult = glServico.ExecuteClientID(glUsr, glPwd, 0, guid, source, "", database, 0)
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            Return wlResult
        Catch ex As Exception
            If waitCursor Then
                Cursor.Current = Cursors.Default
            End If
            RenovarClienteComFalha()
            If msg Then
                MessageBox.Show("ExecuteServiceID falhou: " + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            PAFNFCe.glCommander.GravarLog("ExecuteServiceID falhou: " & ex.Message, True, "", "")
            Return wlResult
        End Try
    End Function


End Module
