''' <summary>
''' Drives the main menu form. Menu prepares the data and shows the form connected to the prepared
''' GERAL.db, and Tecla simulates function keys by calling the private KeyDown handler through
''' reflection. Each test opens its own form and closes it, or checks that it hid or was disposed.
''' The tests cover an unreachable database, the F1 identification text, the F6 to F8 placeholder
''' message and the keys that hide the menu.
''' </summary>
Public Class TesteMenu

    <Fact>
    Public Sub AbreOMenuComOsOnzeBotoes()
        Dim vMenu = Menu()
        Assert.Equal(11, vMenu.Controls.OfType(Of Namtuk.MyCommandButtonNET).Count(Function(b) b.Visible))
        ' After Show, the form's connection and the global dbGeral must be the same object.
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

    Private Shared Sub Tecla(ByVal byMenu As frmPAFNFce, ByVal byTecla As Keys)
        ' The handler is private, so reflection invokes it with the form itself as sender.
        byMenu.GetType.GetMethod("frmPAFNFce_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(byMenu, {byMenu, New KeyEventArgs(byTecla)})
    End Sub

    Private Shared Function Menu() As frmPAFNFce
        Dim vPasta As String = Preparar()
        Dim vMenu As New frmPAFNFce With {.pbConnection = New CentralDranolix.Net.Connection With {.NetConnectionString = "Data Source=" & vPasta & "GERAL.db"}}
        vMenu.Show()
        Return vMenu
    End Function

    <Fact>
    Public Sub F1IdentificaOPAFNFCe()
        Dim vMenu = Menu()
        Dim vTexto As String = ""
        ' The F1 dialog is read through its identification label before Dialogos closes it.
        Dialogos(Sub() Tecla(vMenu, Keys.F1), Sub(f) vTexto = Controle(f, "lblIdentificacao").Text)
        Assert.Contains("CNPJ: 11.222.333/0001-81", vTexto)
        Assert.Contains("Razão Social: DRANOLIX SOFTWARES CORPORATIVOS LTDA", vTexto)
        Assert.Contains("Versão: " & glVersaoPAFNFCe, vTexto)
        vMenu.Close()
    End Sub

    <Theory>
    <InlineData(Keys.F6)>
    <InlineData(Keys.F7)>
    <InlineData(Keys.F8)>
    Public Sub F6F7EF8EstaoEmDesenvolvimento(ByVal byTecla As Keys)
        Dim vMenu = Menu()
        Assert.Equal({"Em desenvolvimento."}, Dialogos(Sub() Tecla(vMenu, byTecla)))
        vMenu.Close()
    End Sub

    <Theory>
    <InlineData(Keys.F11)>
    <InlineData(Keys.Escape)>
    Public Sub F11EEscFecham(ByVal byTecla As Keys)
        Dim vMenu = Menu()
        Tecla(vMenu, byTecla)
        ' F11 and Esc are checked only by the menu no longer being visible.
        Assert.False(vMenu.Visible)
    End Sub

End Class
