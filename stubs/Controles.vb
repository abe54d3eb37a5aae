' Stand-ins para os controles de terceiros dos formulários: TextBoxEx.TextBoxEx (caixa de texto com
' máscara), TextBox.Net.TextBoxEx (a mesma, com a busca do cadastro pelo código) e
' Namtuk.MyCommandButtonNET (um botão). Têm as propriedades que os designers definem; só a máscara,
' o tipo inteiro, o Enter como Tab, a cor no foco, o valor padrão e a busca do cadastro agem.
Imports System.ComponentModel

Namespace TextBoxEx

    Public Class TextBoxEx
        Inherits System.Windows.Forms.TextBox

        Public Enum TipoCampoConstants
            texto = 0
            Inteiro = 1
        End Enum

        Public Property Aver As String = ""
        Public Property BackColorFocus As Color = SystemColors.Window
        Public Property BackColorNormal As Color = SystemColors.Window
        Public Property BackColorObrigatorio As Color = Color.MistyRose
        Public Property Base As Object
        Public Property CampoTela As String = ""
        Public Property CasasDecimais As Byte
        Public Property DBCampo As String = ""
        Public Property Existe As Boolean
        Public Property ListaPesquisa As String = ""
        Public Property MinLength As Integer
        Public Property Obrigatorio As Boolean
        Public Property PermiteNegativo As Boolean
        Public Property SimularEnter As Boolean
        Public Property Sql As String = ""
        Public Property Tabela As Object
        Public Property TipoCampo As TipoCampoConstants
        Public Property txtNome As System.Windows.Forms.TextBox
        Public Property ValorPadrao As String = ""

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Value As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Dim fMascara As String = ""
        ''' <summary>
        ''' Cada "_" da máscara é o lugar de um dígito; trocar a máscara mostra-a vazia.
        ''' </summary>
        Public Property Mascara As String
            Get
                Return fMascara
            End Get
            Set(value As String)
                fMascara = value
                If value <> "" Then Text = value
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If fMascara <> "" Then
                e.Handled = True
                Dim vTexto As Char() = Text.PadRight(fMascara.Length).Substring(0, fMascara.Length).ToCharArray
                If Char.IsDigit(e.KeyChar) Then
                    Dim vLugar As Integer = Array.IndexOf(vTexto, "_"c)
                    If vLugar >= 0 Then vTexto(vLugar) = e.KeyChar
                ElseIf e.KeyChar = ControlChars.Back Then
                    For vLugar As Integer = fMascara.Length - 1 To 0 Step -1
                        If fMascara(vLugar) = "_"c AndAlso vTexto(vLugar) <> "_"c Then
                            vTexto(vLugar) = "_"c
                            Exit For
                        End If
                    Next
                End If
                Text = New String(vTexto)
                SelectionStart = Math.Max(0, Text.IndexOf("_"c))
            ElseIf TipoCampo = TipoCampoConstants.Inteiro AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If SimularEnter AndAlso e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                FindForm()?.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            BackColor = BackColorFocus
            MyBase.OnEnter(e)
        End Sub

        ''' <summary>O campo deixado vazio volta a ValorPadrao, como alterado, e a busca do cadastro roda.</summary>
        Protected Overrides Sub OnLeave(e As EventArgs)
            BackColor = BackColorNormal
            If Text = "" AndAlso ValorPadrao <> "" Then
                Text = ValorPadrao
                Modified = True
            End If
            MyBase.OnLeave(e)
        End Sub
    End Class

End Namespace

Namespace TextBox.Net

    ''' <summary>
    ''' Ao sair do campo depois de digitar (ou por ProcuraCadastro) busca o código com o Sql do campo, cujo "?" recebe
    ''' o texto como parâmetro, e mostra o nome em txtNome. Base é a string de conexão, ou o nome do
    ''' banco quando Service (o cliente do serviço) está definido.
    ''' </summary>
    Public Class TextBoxEx
        Inherits Global.TextBoxEx.TextBoxEx

        Public Property Service As Object
        Public Property SQLite As Boolean

        Public Sub ProcuraCadastro()
            If Sql = "" OrElse txtNome Is Nothing Then Exit Sub
            Dim vRegistro As New CentralDranolix.Net.Recordset
            If Service IsNot Nothing Then
                vRegistro.SetXML(System.Text.Encoding.UTF8.GetString(Service.OpenClient("", "", Sql, Base, "Cadastro", New String() {Text})))
            Else
                Dim vConexao As New CentralDranolix.Net.Connection With {.NetConnectionString = Base}
                vConexao.Open()
                vRegistro.Open(Sql, vConexao, Text)
                vConexao.Close()
            End If
            txtNome.Text = If(vRegistro.EOF, "", CStr(vRegistro.Fields(If(DBCampo = "", "Nome", DBCampo))))
        End Sub

        Public Sub SelecionaTexto()
            Focus()
            SelectAll()
        End Sub

        Protected Overrides Sub OnValidated(e As EventArgs)
            MyBase.OnValidated(e)
            If Modified Then ProcuraCadastro()
        End Sub
    End Class

End Namespace

Namespace Namtuk

    Public Class MyCommandButtonNET
        Inherits System.Windows.Forms.Button

        Public Enum ecEvents
            eCLICK = 0
            ecBoth = 1
        End Enum

        Public Enum ecImageEffect
            eNone = 0
            AUTO = 1
        End Enum

        Public Enum ecTextEffect
            NONE = 0
            eNormal = 1
        End Enum

        Public Property BackColorDisabled As Color
        Public Property BackColorDown As Color
        Public Property BackColorFocus As Color
        Public Property BackColorOver As Color
        Public Property BorderColor As Color
        Public Property Depth As Short
        Public Property DepthEvent As ecEvents
        Public Property DropDownPicture As Image
        Public Property DropDownWidth As Short
        Public Property ForeColorDisabled As Color
        Public Property ForeColorDown As Color
        Public Property ForeColorFocus As Color
        Public Property ForeColorOver As Color
        Public Property GradientMode As System.Drawing.Drawing2D.LinearGradientMode
        Public Property ImageDisabled As Image
        Public Property ImageDown As Image
        Public Property ImageEffect As ecImageEffect
        Public Property ImageFocus As Image
        Public Property ImageOffset As Point
        Public Property ImageOver As Image
        Public Property TextEffect As ecTextEffect
        Public Property TextEffectSize As Single
        Public Property TextFadeCycle As Short
        Public Property TextFadeSpeed As Short
        Public Property TextOffset As Point
    End Class

End Namespace
