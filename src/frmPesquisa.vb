Option Compare Text

Imports CentralDranolix.Net

''' <summary>
''' Lista montada por Pesquisa.MontaListaSQL. Text1 filtra pelo campo pesquisarpor da lista; Enter
''' ou duplo clique devolve em glCodigo o código da linha, ou "a,b" com várias linhas marcadas. Esc
''' fecha com glCodigo vazio.
''' </summary>
Public Class frmPesquisa

    ''' <summary>
    ''' Monta as colunas de wsColHead, wsColField e wsColLargura. O primeiro dígito do título da
    ''' primeira coluna é o seu número de casas decimais.
    ''' </summary>
    Public Sub CarregaGrid()
        glPesquisa.glCodigo = ""
        Me.Text = glPesquisa.wsCaption
        grdPesquisa.Columns.Clear()

        For vColuna As Integer = 0 To 20
            If glPesquisa.wsColField(vColuna) <> "" Then
                Dim vTitulo As String = glPesquisa.wsColHead(vColuna)
                If vColuna = 0 Then vTitulo = Mid(vTitulo, 2)
                grdPesquisa.Columns.Add(glPesquisa.wsColField(vColuna), vTitulo)
                grdPesquisa.Columns(glPesquisa.wsColField(vColuna)).Width = Val(glPesquisa.wsColLargura(vColuna))
            End If
        Next
        grdPesquisa.Columns(0).DefaultCellStyle.Format = "F" & Val(Mid(glPesquisa.wsColHead(0), 1, 1))

        CarregaLinhas()
    End Sub

    ''' <summary>
    ''' Lê as linhas de glSql1, glSql2 e glSql3, com o texto de Text1 como parâmetro do filtro.
    ''' </summary>
    Private Sub CarregaLinhas()
        Dim vTblPesquisa As New Recordset
        Dim vSql As String = glPesquisa.glSql1 & glPesquisa.glSql2

        If glPesquisa.glPesquisarPor <> "" Then
            vSql &= If(glPesquisa.glSql2 = "", " WHERE ", " AND ") & glPesquisa.glPesquisarPor & " LIKE ?"
        End If
        Open(vSql & glPesquisa.glSql3, vTblPesquisa, "Pesquisa", Text1.Text & "%")

        grdPesquisa.Rows.Clear()
        Do While Not vTblPesquisa.EOF
            Dim vLinha(grdPesquisa.Columns.Count - 1) As Object
            For vColuna As Integer = 0 To grdPesquisa.Columns.Count - 1
                vLinha(vColuna) = vTblPesquisa.Fields(grdPesquisa.Columns(vColuna).Name)
            Next
            grdPesquisa.Rows.Add(vLinha)
            vTblPesquisa.MoveNext()
        Loop
    End Sub

    Private Sub Text1_TextChanged(sender As Object, e As EventArgs) Handles Text1.TextChanged
        ' MontaListaSQL limpa Text1 antes de montar o SQL; só a lista aberta é recarregada.
        If Me.Visible Then
            CarregaLinhas()
        End If
    End Sub

    Private Sub Escolher()
        Dim vCodigos As New List(Of String)
        For Each vLinha As DataGridViewRow In grdPesquisa.SelectedRows.Cast(Of DataGridViewRow).OrderBy(Function(l) l.Index)
            vCodigos.Add(CStr(vLinha.Cells(0).Value))
        Next
        glPesquisa.glCodigo = String.Join(",", vCodigos)
        Me.Close()
    End Sub

    Private Sub grdPesquisa_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdPesquisa.CellDoubleClick
        Escolher()
    End Sub

    Private Sub frmPesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.SuppressKeyPress = True
                Escolher()
            Case Keys.Escape
                glPesquisa.glCodigo = ""
                Me.Close()
            Case Keys.Down
                ' Da caixa de busca, a seta desce para a lista.
                If Text1.Focused Then grdPesquisa.Focus()
        End Select
    End Sub

End Class
