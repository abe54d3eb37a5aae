Option Compare Text

Imports CentralDranolix.Net

''' <summary>
''' Globais do módulo fiscal e o acesso aos dados: pela conexão dbGeral, ou pelo serviço quando
''' glCommander.URL está definido. frmPAFNFce copia para cá os campos pb que o programa hospedeiro
''' define.
''' </summary>
Public Module PAFNFCe
    Public glCommander As New Commander
    Public dbGeral As Connection
    Public glCodOperador As Integer
    Public glNomeOperador As String = ""
    Public glCodTerminal As Integer
    Public glPesquisa As New Pesquisa
    Public glVersaoPAFNFCe As String = "1.0.0"

    ''' <summary>
    ''' Porta da impressora de cupom: o caminho da porta ou de um arquivo, que o hospedeiro pode
    ''' trocar.
    ''' </summary>
    Public glPortaImpressora As String = "LPT1"

    ''' <summary>
    ''' Abre a conexão. Uma falha é mostrada ao usuário e dá False.
    ''' </summary>
    Public Function ConectaBase(ByVal byConexao As Connection) As Boolean
        Try
            byConexao.Open()
            Return True
        Catch ex As Exception
            MsgBox("Não foi possível conectar ao banco de dados: " & ex.Message, MsgBoxStyle.Critical, "PAF-NFCe")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Preenche byRecordset com o resultado do SQL. Cada "?" do SQL recebe um byParametros, na
    ''' ordem. byTabela nomeia o resultado que o serviço devolve, o XML em bytes UTF-8.
    ''' </summary>
    Public Sub Open(ByVal bySql As String, ByVal byRecordset As Recordset, ByVal byTabela As String, ParamArray byParametros() As Object)
        If glCommander.URL <> "" Then
            Try
                byRecordset.SetXML(System.Text.Encoding.UTF8.GetString(Service.glServico.OpenClient(Service.glUsr, Service.glPwd, bySql, "GERAL", byTabela, Array.ConvertAll(byParametros, Function(p) CStr(p)))))
            Catch ex As Exception
                glCommander.GravarLog("Open falhou: " & ex.Message & " Source: " & bySql, True, "", "")
                Service.RenovarClienteComFalha()
                Throw
            End Try
        Else
            byRecordset.Open(bySql, dbGeral, byParametros)
        End If
    End Sub

    Public Sub Execute(ByVal bySql As String, ByVal byBase As String)
        If glCommander.URL <> "" Then
            ExecuteService(bySql, byBase, Guid.NewGuid())
        Else
            dbGeral.Execute(bySql)
        End If
    End Sub

    ''' <summary>
    ''' byTipo 1 confere um CPF e 0 um CNPJ pelos dígitos verificadores. A máscara sem dígitos é
    ''' aceita, pois quer dizer todos os clientes. Um documento inválido é avisado e dá False.
    ''' </summary>
    Public Function VerificaCGC_CPF(ByVal byTipo As Integer, ByVal byDocumento As String) As Boolean
        Dim vDigitos As String = glCommander.SoNumeros(byDocumento, "")
        Dim vTamanho As Integer = If(byTipo = 1, 11, 14)
        Dim vPesoMaximo As Integer = If(byTipo = 1, 11, 9)

        If vDigitos = "" Then
            Return True
        End If

        Dim vCalculado As String = Left(vDigitos, vTamanho - 2)
        vCalculado &= DigitoModulo11(vCalculado, vPesoMaximo)
        vCalculado &= DigitoModulo11(vCalculado, vPesoMaximo)

        ' Documentos de um só dígito repetido passam na conta, mas não existem.
        If vDigitos.Length <> vTamanho Or vCalculado <> vDigitos Or vDigitos = StrDup(vTamanho, vDigitos(0)) Then
            MsgBox(If(byTipo = 1, "CPF", "CNPJ") & " inválido.", MsgBoxStyle.Information, "Mensagem")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pesos 2, 3, ... da direita para a esquerda, voltando a 2 depois de byPesoMaximo. Resto menor
    ''' que 2 dá o dígito 0.
    ''' </summary>
    Private Function DigitoModulo11(ByVal byDigitos As String, ByVal byPesoMaximo As Integer) As Integer
        Dim vSoma As Integer = 0
        Dim vPeso As Integer = 2
        For vPosicao As Integer = byDigitos.Length - 1 To 0 Step -1
            vSoma += Val(byDigitos(vPosicao)) * vPeso
            vPeso = If(vPeso = byPesoMaximo, 2, vPeso + 1)
        Next
        Return If(vSoma Mod 11 < 2, 0, 11 - vSoma Mod 11)
    End Function

    ''' <summary>
    ''' Uma linha para a impressora de cupom (ESC/POS): alinhamento, fonte condensada (64 colunas,
    ''' contra 48 da normal), negrito, o texto e a quebra de linha.
    ''' </summary>
    Public Function MontaLinha(ByVal byTexto As String, ByVal byCondensado As Boolean, ByVal byNegrito As Boolean, ByVal byQuebraLinha As Boolean, ByVal byCentralizado As Boolean) As String
        MontaLinha = Chr(27) & "a" & Chr(If(byCentralizado, 1, 0))
        MontaLinha &= Chr(27) & "!" & Chr(If(byCondensado, 1, 0))
        MontaLinha &= Chr(27) & "E" & Chr(If(byNegrito, 1, 0))
        MontaLinha &= byTexto
        If byQuebraLinha Then
            MontaLinha &= vbLf
        End If
    End Function

    Public Function MontaLinhaDivisoria(ByVal byCondensado As Boolean, ByVal byNegrito As Boolean) As String
        Return MontaLinha(StrDup(If(byCondensado, 64, 48), "-"), byCondensado, byNegrito, True, False)
    End Function

    ''' <summary>
    ''' Envia o texto em bytes (página de código 850) à porta da impressora, depois de iniciá-la, e
    ''' com byCortarPapel avança o papel e o corta.
    ''' </summary>
    Public Sub ImprimirTextoBinario(ByVal byTexto As String, ByVal byCortarPapel As Boolean)
        byTexto = Chr(27) & "@" & Chr(27) & "t" & Chr(2) & byTexto
        If byCortarPapel Then
            byTexto &= StrDup(4, vbLf) & Chr(29) & "V" & Chr(1)
        End If
        My.Computer.FileSystem.WriteAllBytes(glPortaImpressora, System.Text.Encoding.GetEncoding(850).GetBytes(byTexto), True)
    End Sub

End Module
