Public Class TesteMenu

    <Fact>
    Public Sub AbreOMenuComOsOnzeBotoes()
        Dim vPasta As String = Preparar()
        Dim vMenu As New frmPAFNFce
        vMenu.pbConnection = New CentralDranolix.Net.Connection With {.NetConnectionString = "Data Source=" & vPasta & "GERAL.db"}
        vMenu.pbCodTerminal = 1
        vMenu.Show()
        Assert.Equal(11, vMenu.Controls.OfType(Of Namtuk.MyCommandButtonNET).Count(Function(b) b.Visible))
        Assert.Same(vMenu.pbConnection, dbGeral)
        vMenu.Close()
    End Sub

    <Fact>
    Public Sub UmBancoQueNaoAbreEAvisadoEFechaOMenu()
        Preparar()
        Dim vMenu As New frmPAFNFce
        vMenu.pbConnection = New CentralDranolix.Net.Connection With {.NetConnectionString = "Data Source=/nao/existe/GERAL.db"}
        Dim vTextos As List(Of String) = Dialogos(Sub() vMenu.Show())
        Assert.StartsWith("Não foi possível conectar ao banco de dados", vTextos.Single)
        Assert.True(vMenu.IsDisposed)
    End Sub

End Class
