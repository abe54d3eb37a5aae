Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports CentralDranolix.Net

''' <summary>
''' O que os testes fazem como o programa hospedeiro: banco de exemplo novo, conexão aberta pelo
''' módulo, cultura pt-BR, impressora num arquivo; e as janelas modais respondidas.
''' </summary>
Public Module Apoio
    Public ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Apoio).Assembly.Location), "..", "..", "..", ".."))

    Public Function CriarBanco() As String
        Dim vPasta As String = Path.Combine(Path.GetTempPath(), "pafnfce-" & Guid.NewGuid.ToString("N"))
        Using vProcesso As Process = Process.Start(New ProcessStartInfo("bash", """" & Raiz & "/stubs/dados/CriarBanco.sh"" """ & vPasta & """") With {.UseShellExecute = False})
            vProcesso.WaitForExit()
            Assert.Equal(0, vProcesso.ExitCode)
        End Using
        Return vPasta & "/"
    End Function

    ''' <summary>Banco novo ligado a dbGeral, como frmPAFNFce faz com pbConnection; devolve a pasta.</summary>
    Public Function Preparar() As String
        Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        Dim vPasta As String = CriarBanco()
        glCommander.URL = ""
        glCodTerminal = 1
        dbGeral = New Connection With {.NetConnectionString = "Data Source=" & vPasta & "GERAL.db"}
        Assert.True(ConectaBase(dbGeral))
        glPortaImpressora = vPasta & "impressora.bin"
        Return vPasta
    End Function

    ''' <summary>
    ''' Roda byAcao e fecha cada janela modal que ela abrir, depois de passá-la a byResposta.
    ''' Devolve os textos das caixas de mensagem.
    ''' </summary>
    Public Function Dialogos(ByVal byAcao As Action, Optional ByVal byResposta As Action(Of Form) = Nothing) As List(Of String)
        Dim vTextos As New List(Of String)
        Dim vAbertas As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim vTimer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler vTimer.Tick, Sub()
                                    For Each vForm As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If vAbertas.Contains(vForm) OrElse Not vForm.Modal Then Continue For
                                        vAbertas.Add(vForm)
                                        If vForm.GetType.Name.Contains("MessageBox") Then
                                            vTextos.Add(vForm.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(c) c.Name = "msgbox_text").First.GetValue(vForm))
                                        ElseIf byResposta IsNot Nothing Then
                                            byResposta(vForm)
                                        End If
                                        vForm.Close()
                                    Next
                                End Sub
        vTimer.Start()
        Try
            byAcao()
        Finally
            vTimer.Dispose()
        End Try
        Return vTextos
    End Function

    Public Function Controle(ByVal byForm As Form, ByVal byNome As String) As Object
        Return byForm.Controls.Find(byNome, True)(0)
    End Function
End Module
