' Turns a search-list definition stored in the ListaPesquisa and ListaPesquisaItem tables into a
' search query and opens the search form for it. MontaListaSQL reads the header and item rows for
' a named list, fills the public column arrays, and splits the query across glSql1 (SELECT and
' FROM), glSql2 (WHERE) and glSql3 (GROUP BY and ORDER BY). It then loads and shows the form
' modally and reports success from glCodigo. SetarWhereParam fills numbered placeholders in a
' filter string. Option Compare Text makes the file's string comparisons and InStr defaults
' case-insensitive.
Option Compare Text
Imports System.Text.RegularExpressions
Imports CentralDranolix.Net

Public Class Pesquisa
    Public db0String As String
    Public glPesquisa As String
    Public dbListaString As String
    Public glCodigo As String
    Public wsCaption As String
    Public glContadorSelecao As Long
    Public wsColHeadDecimal(0 To 20) As String
    Public wsColHead(0 To 20) As String
    Public wsColField(0 To 20) As String
    Public wsNameField(0 To 20) As String
    Public wsColLargura(0 To 20) As String
    Public wsSelecao(0 To 400, 0 To 2) As String
    Public glPesquisarPor As String
    Public glSql1 As String
    Public glSql2 As String 'where
    Public glSql3 As String 'group by e order by
    Public glCodigoOperador As Short
    Public glSistema As String
    Public glBD As Byte
    Public glListaGrande As Byte
    Public nDigitosPesquisa As Byte
    Public glCodigoLista As Short
    Public glBase As String
    Public glSelecaoMultipla As Boolean

    ''' <summary>
    ''' One form instance per Pesquisa object, reused by every MontaListaSQL call, which clears its
    ''' Text1 box first.
    ''' </summary>
    Private frmPesquisa As New frmPesquisa

    ''' <summary>
    ''' Returns False when the list name is unknown or when glCodigo is still empty after the form
    ''' closes, and True otherwise.
    ''' </summary>
    Function MontaListaSQL(ByRef byNomeLista As String, _
                        Optional ByRef byWhere As String = "", _
                        Optional ByVal byBase As String = "", _
                        Optional ByVal byWebService As Boolean = False, _
                        Optional ByVal bySelecaoMultipla As Boolean = False) As Boolean

        Dim wtListaPesquisa As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim wlColunas As Byte, wlColunas2 As Byte
        Dim wsFrom As String, wsWhere As String, wsGroup As String, wsOrder As String
        Dim wsSelect As String

        ' Resetting the three parts stops clauses from an earlier call from leaking into this
        ' query.
        glSql1 = ""
        glSql2 = ""
        glSql3 = ""
        glSelecaoMultipla = True
        MontaListaSQL = False

        frmPesquisa.Text1.Text = ""
        glPesquisarPor = ""

        ' Single quotes in the name are doubled so they stay inside the literal, and upper-casing
        ' both sides makes the match case-insensitive. The item order (ordem, then controle) sets
        ' the column order.
        glSql1 = "select * from ListaPesquisa" _
                & " inner join ListaPesquisaItem" _
                & " on ListaPesquisa.codigo = ListaPesquisaitem.codigolista" _
                & " where UPPER(nomelista) = '" & Replace(UCase(byNomeLista), "'", "''") & "' " _
                & " order by ListaPesquisaItem.ordem,ListaPesquisaItem.controle "

        PAFNFCe.Open(glSql1, wtListaPesquisa, "ListaPesquisa")
        ' No rows means the list is not registered, and glSql1 is cleared so the lookup query is
        ' not left behind as search SQL.
        If wtListaPesquisa.EOF Then
            MsgBox("" & byNomeLista & " inexistente no Cadastro de Listas", MsgBoxStyle.Critical)
            glSql1 = ""
            wtListaPesquisa.Close()
            Exit Function
        End If
        ' With the inner join, every row repeats the header columns, so the header values are read
        ' from the first row.
        glCodigoLista = wtListaPesquisa.Fields("codigo")
        ' If reading nDigitosPesquisa raises an error, the field keeps its previous value instead
        ' of aborting the method.
        On Error Resume Next
        nDigitosPesquisa = wtListaPesquisa.Fields("nDigitosPesquisa")
        On Error GoTo 0

        Dim commander As New CentralDranolix.Net.Commander
        glBase = Trim(commander.ValNull(wtListaPesquisa.Fields("Base"), ""))
        If glBase = "" Then
            glBase = "GERAL"
        End If
        ' A base ending in "0000" is adapted to byBase when their prefixes match and byBase ends
        ' in four digits. For glBase "LOJA0000", byBase "LOJA0003" gives "LOJA0003", while byBase
        ' "" or "X0003" gives "LOJA0001".
        If Right(glBase, 4) = "0000" Then
            If IsNumeric(Right(byBase, 4)) = True AndAlso Len(byBase) >= 4 AndAlso Left(glBase, Len(glBase) - 4) = Left(byBase, Len(byBase) - 4) Then
                glBase = byBase
            Else
                glBase = Left(glBase, Len(glBase) - 4) & "0001"
            End If
        End If

        'Limpando os arrays em (0 To 20) senão ficam dados antigos
        Array.Clear(wsColHead, 0, wsColHead.Length)
        Array.Clear(wsColField, 0, wsColField.Length)
        Array.Clear(wsNameField, 0, wsNameField.Length)
        Array.Clear(wsColLargura, 0, wsColLargura.Length)

        ' When glBD is 0 the From column is used. Otherwise FromSQL is preferred, falling back to
        ' From when FromSQL is empty.
        If glBD = 0 Then
            wsFrom = wtListaPesquisa.Fields("From")
        Else
            If wtListaPesquisa.Fields("FromSQL") <> "" Then
                wsFrom = wtListaPesquisa.Fields("FromSQL")
            Else
                wsFrom = wtListaPesquisa.Fields("From")
            End If
        End If

        wsWhere = wtListaPesquisa.Fields("Where")
        Dim wsWhereParam As String = wtListaPesquisa.Fields("whereParam")
        ' Group is read the same tolerant way, so an error reading it leaves wsGroup empty.
        On Error Resume Next
        wsGroup = wtListaPesquisa.Fields("Group")
        On Error GoTo 0
        wsOrder = wtListaPesquisa.Fields("Order")
        glPesquisarPor = Trim(wtListaPesquisa.Fields("pesquisarpor"))
        wsCaption = wtListaPesquisa.Fields("TITULO")
        wlColunas = 0
        ' Each item row becomes one column: a heading, the alias wsCampoN (1-based), a width and a
        ' select expression. The arrays have 21 slots, so a 22nd row raises an index error.
        Do While Not wtListaPesquisa.EOF
            If wtListaPesquisa.Fields("numero") = 1 Then
                'Se for o campo código tem que acertar os decimais para no contador de clientes ficar listando também as decimais,
                'Ou seja, o campo que nós iremos utilizar na pesquisa tem que ter onde uma única letra e o número de decimais da pesquisa
                wsColHead(wlColunas) = wtListaPesquisa.Fields("Decimais") & Trim(wtListaPesquisa.Fields("Descricao"))
            Else
                wsColHead(wlColunas) = Trim(wtListaPesquisa.Fields("Descricao"))
            End If
            wsColField(wlColunas) = "wsCampo" & wlColunas + 1
            wsColLargura(wlColunas) = wtListaPesquisa.Fields("Tamanho")
            ' A leading digit on Campo is stripped from the expression, so "3cliente.nome" becomes
            ' "cliente.nome". The check looks at the untrimmed value.
            If IsNumeric(Left(wtListaPesquisa.Fields("Campo"), 1)) Then
                wsNameField(wlColunas) = Mid(Trim(wtListaPesquisa.Fields("Campo")), 2, 250)
                wlColunas = wlColunas + 1
            Else
                wsNameField(wlColunas) = Trim(wtListaPesquisa.Fields("Campo"))
                wlColunas = wlColunas + 1
            End If

            wtListaPesquisa.MoveNext()
        Loop
        wtListaPesquisa.Close()
        wsSelect = "Select "
        ' Only indexes 0 to 19 reach the SELECT, so a column in slot 20 is shown in the arrays but
        ' never queried.
        For wlColunas2 = 0 To 19
            If Trim(wsNameField(wlColunas2)) <> "" Then
                ' A comma is added only once something follows "Select " (7 characters), giving
                ' for example "Select a as wsCampo1,b as wsCampo2".
                If wlColunas2 > 0 And Len(wsSelect) > 7 Then
                    wsSelect = wsSelect & ","
                End If
                wsSelect = wsSelect & Trim(wsNameField(wlColunas2)) & " " & "as " & Trim(wsColField(wlColunas2))
            End If
        Next
        glSql1 = wsSelect
        If Trim(wsFrom) <> "" Then
            glSql1 = glSql1 & " FROM " & wsFrom & " "
        End If
        ' Each filter is appended with a trailing " AND ", and the last one is cut by four
        ' characters. For example, "ativo=1 AND " becomes " WHERE ativo=1 ".
        If Trim(wsWhere) <> "" Then
            glSql2 = wsWhere & " AND "
        End If
        If Trim(byWhere) <> "" Then
            glSql2 = glSql2 & " " & byWhere & " AND "
        End If
        If Trim(wsWhereParam) <> "" Then
            glSql2 = glSql2 & " " & wsWhereParam & " AND "
        End If
        If glSql2 <> "" Then
            glSql2 = " WHERE " & Left(glSql2, Len(glSql2) - 4)
        End If
        ' GROUP BY is placed before ORDER BY so glSql3 can be appended directly after the WHERE
        ' part.
        If Trim(wsGroup) <> "" Then
            glSql3 = " GROUP BY " & wsGroup
        End If
        If Trim(wsOrder) <> "" Then
            glSql3 = glSql3 & " ORDER BY " & wsOrder
        End If

        ' ShowDialog blocks until the form closes, and success is then judged only by glCodigo
        ' being non-empty.
        frmPesquisa.CarregaGrid()
        frmPesquisa.ShowDialog()
        If glCodigo = "" Then
            Exit Function
        End If
        MontaListaSQL = True

    End Function

    ''' <summary>
    ''' Replaces every occurrence of "*" followed by byP, in any letter case, with byParametro. The
    ''' match is always taken as two characters long, so with byP 1 and byParametro "10", "cod = *1"
    ''' becomes "cod = 10". The replacement works on the return value, so byWhere itself is left
    ''' unchanged.
    ''' </summary>
    Function SetarWhereParam(ByRef byWhere As String, ByRef byParametro As String, ByRef byP As Object) As String
        SetarWhereParam = byWhere
        Dim wlPos = 1
        Do While wlPos <> 0
            wlPos = InStr(wlPos, SetarWhereParam, "*" & byP, vbTextCompare)
            If wlPos > 0 Then
                SetarWhereParam = Mid(SetarWhereParam, 1, wlPos - 1) & byParametro & Mid(SetarWhereParam, wlPos + 2, Len(SetarWhereParam))
            End If
        Loop
    End Function


End Class
