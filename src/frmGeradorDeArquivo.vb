' Builds a parameter form for several export and report actions, chosen by pbTipoDoc, which must
' be set before the form loads because Load reads it to lay out the controls and pick the lookup
' list. Load first applies a common layout and then changes it for the chosen mode. Activated then
' moves focus to the first usable field. The generate button reads the terminal's branch and
' certificate row, calls the GerarArquivos method for the mode, and turns the string it returns
' into a message. Option Compare Text makes string comparisons such as "True" and control names
' ignore case.
Option Compare Text

Imports System.IO
Imports CentralDranolix.Net

Public Class frmGeradorDeArquivo
    ''' <summary>
    ''' Default output folder chosen at Load. It only seeds txtCaminhoDestino and is created if
    ''' missing; generation reads the text box, so a folder picked later wins.
    ''' </summary>
    Dim fCaminhoArquivo As String

    ''' <summary>
    ''' Mode selector with cases 1 to 6. Any other value keeps the common layout, and the click then
    ''' calls no generator and shows no message.
    ''' </summary>
    Public pbTipoDoc As Integer

    Private Sub frmGeradorDeArquivo_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtDataInicial.Text = Format(Now, "dd/MM/yyyy")
        txtDataFinal.Text = Format(Now, "dd/MM/yyyy")

        ' The same non-empty URL test also decides below whether product lookup goes through the
        ' service or a direct connection string.
        If glCommander.URL <> "" Then
            fCaminhoArquivo = "C:\DranolixSmartPDV\PAFNFCe\"
        Else
            fCaminhoArquivo = "C:\Dranolix\PAFNFCe\"
        End If

        txtCaminhoDestino.Text = fCaminhoArquivo

        ' MkDir is only called when the folder does not exist yet.
        If Not Directory.Exists(fCaminhoArquivo) Then
            MkDir(fCaminhoArquivo)
        End If

        If glCommander.URL <> "" Then
            txtCodProduto.Service = Service.glServico
            txtCodProduto.Base = "GERAL"
        Else
            txtCodProduto.Base = dbGeral.NetConnectionString
        End If

        ' Mode 6 looks up a table or comanda number from "ComandaConsulta" with no SQL and no
        ' linked name box, so choosing a code fills in no name.
        If pbTipoDoc = 6 Then
            txtCodProduto.ListaPesquisa = "ComandaConsulta"
            txtCodProduto.Sql = ""
            txtCodProduto.txtNome = Nothing

        Else
            txtCodProduto.Sql = "SELECT * FROM Produto WHERE Codigo = ?"
            txtCodProduto.txtNome = txtNomeProduto
            txtCodProduto.ListaPesquisa = "Produtos"
        End If
        ' Common layout for every mode; the Select below adjusts it and reads positions set here.
        ' For example, mode 3 puts the button at txtCaminhoDestino.Top + 10 = 77 before it moves
        ' that box.
        Me.Height = 184
        cmdGerarArquivo.Top = 96

        Label4.Visible = True
        txtCodProduto.Visible = True
        cmdListaProduto.Visible = True
        txtNomeProduto.Visible = True
        Label1.Visible = True
        txtCaminhoDestino.Visible = True
        cmdPasta.Visible = True
        cmbTipoDoc.Visible = False

        txtDataInicial.Width = 65
        txtDataInicial.Enabled = True
        txtDataFinal.Width = 65
        txtDataFinal.Enabled = True
        txtCodProduto.Width = 44

        txtNomeProduto.Width = 202
        txtNomeProduto.Left = 156
        txtNomeProduto.Mascara = ""
        cmdListaProduto.Left = 126
        Label2.Text = "Data Incial:"
        Label3.Text = "Data Final:"
        Label2.Left = 7
        Label3.Left = 157
        Label1.Visible = True
        Label1.Text = "Diretório:"
        Label1.Top = 71
        Label1.Left = 21

        Label4.Text = "Produto:"
        txtCaminhoDestino.Top = 67
        cmdPasta.Top = 66
        ProgressBar.Top = 124
        ProgressBar.Visible = False

        Select Case pbTipoDoc
            Case 1
                txtCodProduto.Text = 0
                txtNomeProduto.Text = ""

            ' Month/year mode: both dates take an "MM/yyyy" mask, the product code is hidden, and
            ' the name box is reused as a document number field whose mask follows cmbTipoDoc.
            Case 2
                Label2.Text = "Mês/Ano: "
                txtDataInicial.Mascara = "__/____"
                txtDataInicial.Text = Format(Now, "MM/yyyy")
                txtDataInicial.Width = 50
                Label2.Left = 15

                Label3.Text = "Mês/Ano: "
                txtDataFinal.Mascara = "__/____"
                txtDataFinal.Text = Format(Now, "MM/yyyy")
                txtDataFinal.Width = 50
                Label3.Left = 165

                Label4.Text = "Tipo Doc:"
                Label4.Left = 13
                txtCodProduto.Visible = False
                cmdListaProduto.Visible = False

                cmbTipoDoc.Visible = True
                cmbTipoDoc.SelectedIndex = 0
                cmbTipoDoc.Location = New Point(76, 39)
                txtNomeProduto.Left = 146
                txtNomeProduto.Mascara = "___.___.___-__"
                txtNomeProduto.Width = 85

            Case 3
                txtDataInicial.Mascara = "__/__/____"
                txtDataInicial.Text = Format(Now, "dd/MM/yyyy")

                txtDataFinal.Mascara = "__/__/____"
                txtDataFinal.Text = Format(Now, "dd/MM/yyyy")
                cmdGerarArquivo.Top = txtCaminhoDestino.Top + 10


                Label1.Top = Label4.Top + 5
                txtCaminhoDestino.Top = Label4.Top
                cmdPasta.Top = Label4.Top

                txtCodProduto.Visible = False
                cmdListaProduto.Visible = False
                txtNomeProduto.Visible = False
                cmbTipoDoc.Visible = False
                Label4.Visible = False

                Me.Height = 164

            ' Modes 4 and 5 fix a wide date range, disable the dates and hide the path controls.
            ' The form shrinks from 184 to 134 and the progress bar sits 5 pixels below the
            ' button.
            Case 4, 5
                txtDataInicial.Text = "01/01/1900"
                txtDataInicial.Enabled = False
                txtDataFinal.Text = "01/01/2100"
                txtDataFinal.Enabled = False

                Label4.Visible = False
                txtCodProduto.Visible = False
                cmdListaProduto.Visible = False
                txtNomeProduto.Visible = False
                Label1.Visible = False
                txtCaminhoDestino.Visible = False
                cmdPasta.Visible = False
                cmdGerarArquivo.Text = "Visualizar"
                cmdGerarArquivo.Top = txtNomeProduto.Top
                ProgressBar.Top = cmdGerarArquivo.Top + cmdGerarArquivo.Height + 5
                Me.Height = Me.Height - 50

            ' Mode 6 keeps only the code field, labelled as a table, and shrinks the form from 184
            ' to 154.
            Case 6
                txtDataInicial.Text = "01/01/1900"
                txtDataInicial.Enabled = False
                txtDataFinal.Text = "01/01/2100"
                txtDataFinal.Enabled = False
                txtCodProduto.Text = 0
                Label1.Visible = False
                Label4.Text = "Mesa: "
                txtCaminhoDestino.Visible = False
                cmdPasta.Visible = False
                txtNomeProduto.Visible = False
                txtCodProduto.Width = 100
                cmdListaProduto.Left = 180
                cmdGerarArquivo.Text = "Visualizar"
                cmdGerarArquivo.Top = 66
                ProgressBar.Top = cmdGerarArquivo.Top + cmdGerarArquivo.Height + 5
                Me.Height = Me.Height - 30
        End Select
    End Sub

    ''' <summary>
    ''' Runs each time the form is activated. Focus goes to the start date in modes 1 to 3, to the
    ''' code field in mode 6, and to the button in modes 4 and 5.
    ''' </summary>
    Private Sub frmGeradorDeArquivo_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If txtDataInicial.Enabled = True Then
            txtDataInicial.Focus()
        Else
            If txtCodProduto.Visible Then
                txtCodProduto.Focus()
            Else
                cmdGerarArquivo.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the folder of the file chosen in the save dialog is kept, with a trailing separator to
    ''' match the defaults. For example, "D:\Saida\x.txt" gives "D:\Saida\".
    ''' </summary>
    Private Sub cmdPasta_Click(sender As Object, e As EventArgs) Handles cmdPasta.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            txtCaminhoDestino.Text = Path.GetDirectoryName(SaveFileDialog1.FileName) & Path.DirectorySeparatorChar
        End If
    End Sub

    ''' <summary>
    ''' Opens the current terminal's branch row, with its document, IE, IM, name and certificate
    ''' fields, before dispatching. Modes 1 to 3 pass this row to the generator together with the
    ''' dates and the folder.
    ''' </summary>
    Private Sub cmdGerarArquivo_Click(sender As Object, e As EventArgs) Handles cmdGerarArquivo.Click
        Dim vArquivo As New GerarArquivos
        Dim vPDVTerminal As New Recordset
        Dim vReturn As String = ""
        Dim vSQL As String = ""

        vSQL = "SELECT Filial.Codigo, CertificadoBase64, Certificado, CertificadoSenha, CertificadoA3, CertificadoA3Senha,"
        vSQL &= " Filial.Documento, Filial.IE, Filial.IM, Filial.RazaoSocial"
        vSQL &= " FROM PDVTerminal"
        vSQL &= " INNER JOIN CRP0001..Filial ON Filial.Codigo = PDVTerminal.Filial"
        vSQL &= " WHERE PDVTerminal.Codigo = " & glCodTerminal

        Open(vSQL, vPDVTerminal, "PDVTerminal")

        Select Case pbTipoDoc
            Case 1
                vReturn = vArquivo.RegistrosPAFNFCe(txtDataInicial.Text, txtDataFinal.Text, vPDVTerminal, txtCaminhoDestino.Text, txtCodProduto.Text, txtNomeProduto.Text, ProgressBar)
            Case 2
                ' In mode 2 the month/year check runs first; if it fails, the handler ends after
                ' the check's own message.
                If Not ValidaMesAno() Then
                    Exit Sub
                End If

                vReturn = vArquivo.VendasIdentificadas(txtDataInicial.Text, txtDataFinal.Text, vPDVTerminal, txtCaminhoDestino.Text, txtCodProduto.Text, txtNomeProduto.Text)
            Case 3
                vReturn = vArquivo.RequisicoesExternas(txtDataInicial.Text, txtDataFinal.Text, vPDVTerminal, txtCaminhoDestino.Text)
            Case 4
                ' Modes 4 to 6 return straight away, so their outcome never reaches the message
                ' block below.
                vArquivo.RelMesaComandaAberta(ProgressBar)
                Exit Sub
            Case 5
                vArquivo.TransferenciaEntreMesas()
                Exit Sub

            Case 6
                ' Val turns an empty or partly numeric code into a number, for example "" gives 0
                ' and "12a" gives 12.
                vArquivo.ConferenciaDeComandaMesa(CInt(Val(txtCodProduto.Text)), 0)
                Exit Sub
        End Select

        ' "True" reports success with the folder, "False" shows a generic error, any other
        ' non-empty text is shown as a warning, and an empty result shows nothing.
        Select Case vReturn
            Case "True"
                MsgBox("Arquivos salvos no diretório: '" & txtCaminhoDestino.Text & "'.", MsgBoxStyle.Information, "Mensagem para Administrador")
            Case "False"
                MsgBox("Erro na geração do arquivo, favor entrar em contato com administrador.", MsgBoxStyle.Information, "Mensagem para Administrador")
            Case Else
                If vReturn <> "" Then
                    MsgBox(vReturn, MsgBoxStyle.Information, "Aviso")
                End If

        End Select

    End Sub

    Private Sub cmdListaProduto_Click(sender As Object, e As EventArgs) Handles cmdListaProduto.Click
        ListaPesquisa()
    End Sub

    ''' <summary>
    ''' Index 0 uses an 11-digit mask of width 85 and any other index a 14-digit mask of width 105.
    ''' LostFocus puts back the same masks.
    ''' </summary>
    Private Sub cmbTipoDoc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTipoDoc.SelectedIndexChanged
        If cmbTipoDoc.SelectedIndex = 0 Then
            txtNomeProduto.Mascara = "___.___.___-__"
            txtNomeProduto.Width = 85
        Else
            txtNomeProduto.Mascara = "__.___.___/____-__"
            txtNomeProduto.Width = 105
        End If
    End Sub

    ''' <summary>
    ''' Validates the document number only in mode 2 and only when the box is not empty.
    ''' </summary>
    Private Sub txtNomeProduto_LostFocus(sender As Object, e As EventArgs) Handles txtNomeProduto.LostFocus
        If txtNomeProduto.Text = "" Or pbTipoDoc <> 2 Then
            Exit Sub
        End If

        If cmbTipoDoc.SelectedIndex = 0 Then
            ' VerificaCGC_CPF gets 1 for combo index 0 and 0 otherwise. On failure, focus returns
            ' to the box and its mask is set again.
            If Not VerificaCGC_CPF(1, txtNomeProduto.Text) Then
                txtNomeProduto.Focus()
                txtNomeProduto.Mascara = "___.___.___-__"
            End If
        Else
            If Not VerificaCGC_CPF(0, txtNomeProduto.Text) Then
                txtNomeProduto.Focus()
                txtNomeProduto.Mascara = "__.___.___/____-__"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on the combo moves focus straight to the document number box.
    ''' </summary>
    Private Sub cmbTipoDoc_KeyDown(sender As Object, e As KeyEventArgs) Handles cmbTipoDoc.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtNomeProduto.Focus()
        End If
    End Sub

    Private Function ValidaMesAno() As Boolean
        ValidaMesAno = False

        ' The text must split into month and year, for example "13/2024" gives month 13, which is
        ' rejected, and an unfilled "__" gives 0. Checks stop at the first failure and focus that
        ' field.
        Dim Data() As String = Split(txtDataInicial.Text, "/")

        ' Months must be 1 to 12 and years 1900 to 2100, and the final field is checked only after
        ' the initial one passes.
        If Val(Data(0)) < 1 Or Val(Data(0)) > 12 Then
            MsgBox("Mês da data incial é inválido", MsgBoxStyle.Information, "Mensagem")
            txtDataInicial.Focus()
        ElseIf Val(Data(1)) < 1900 Or Val(Data(1)) > 2100 Then
            MsgBox("Ano da data incial é inválido", MsgBoxStyle.Information, "Mensagem")
            txtDataInicial.Focus()

        Else

            Data = Split(txtDataFinal.Text, "/")

            If Val(Data(0)) < 1 Or Val(Data(0)) > 12 Then
                MsgBox("Mês da data final é inválido", MsgBoxStyle.Information, "Mensagem")
                txtDataFinal.Focus()
            ElseIf Val(Data(1)) < 1900 Or Val(Data(1)) > 2100 Then
                MsgBox("Ano da data final é inválido", MsgBoxStyle.Information, "Mensagem")
                txtDataFinal.Focus()
            Else
                ValidaMesAno = True
            End If
        End If

    End Function

    ''' <summary>
    ''' F4 opens the lookup only while the code field has focus, and Escape closes the form in every
    ''' mode.
    ''' </summary>
    Private Sub frmGeradorDeArquivo_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F4 Then
            If Me.ActiveControl.Name = "txtCodProduto" Then
                ListaPesquisa()
            End If
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Mode 6 uses the "ComandaConsulta" list and copies the chosen code as is. Other modes use
    ''' "Produtos", which can return several codes. A True result from MontaListaSQL means something
    ''' was chosen and placed in glCodigo.
    ''' </summary>
    Private Sub ListaPesquisa()
        If pbTipoDoc <> 6 Then
            If glPesquisa.MontaListaSQL("Produtos", "", "", False, False) Then
                cmdGerarArquivo.Focus()

                ' A comma in glCodigo means several products were picked, for example "12,15". The
                ' list is shown in the name box and the code field gets 0, read as no code filter.
                If InStr(glPesquisa.glCodigo, ",") > 0 Then
                    txtNomeProduto.Text = "Seleção Múltipla: " & glPesquisa.glCodigo
                    txtCodProduto.Text = 0
                    cmdGerarArquivo.Focus()
                Else
                    ' A single product code goes into the field and ProcuraCadastro is called,
                    ' which mode 6 skips to match the empty SQL and missing name box it gets at
                    ' Load.
                    txtCodProduto.Text = glPesquisa.glCodigo
                    txtCodProduto.ProcuraCadastro()
                    txtCodProduto.SelecionaTexto()
                End If
            End If
        Else
            If glPesquisa.MontaListaSQL("ComandaConsulta", "", "", False, False) Then
                cmdGerarArquivo.Focus()
                txtCodProduto.Text = glPesquisa.glCodigo
                txtCodProduto.SelecionaTexto()
            End If
        End If

    End Sub
End Class
