' Parte do stand-in do SQL Server (ver CentralDranolix.vb): reescreve no dialeto do SQLite as
' construções T-SQL que as consultas do projeto usam, e executa o procedimento SaldoProdutoPROC
' sobre as movimentações de estoque gravadas.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace CentralDranolix.Net

    ''' <summary>
    ''' Rewrites the T-SQL text the program sends into SQLite SQL. A SaldoProdutoPROC call that
    ''' forms the whole text is first replaced by a fixed query, and its parameters are appended to
    ''' byParametros. Then db..table prefixes become schema names, and the text is split into tokens
    ''' nested into a tree of parenthesised groups. Ajustar rewrites that tree, and Escrever joins
    ''' it back with single spaces.
    ''' </summary>
    Friend Module DialetoSQL

        ''' <summary>Um token, ou (Texto Nothing) um grupo entre parênteses.</summary>
        Private Class No
            Public Texto As String
            Public Filhos As List(Of No)

            Sub New(ByVal byTexto As String, Optional ByVal byFilhos As List(Of No) = Nothing)
                Texto = byTexto
                Filhos = byFilhos
            End Sub

            Function Eh(ByVal byPalavra As String) As Boolean
                Return Texto IsNot Nothing AndAlso String.Equals(Texto, byPalavra, StringComparison.OrdinalIgnoreCase)
            End Function
        End Class

        Private ReadOnly fSeparadores As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            ",", "SELECT", "FROM", "WHERE", "AND", "OR", "WHEN", "THEN", "ELSE", "END", "CASE", "AS", "ON", "JOIN",
            "INNER", "LEFT", "GROUP", "ORDER", "BY", "UNION", "ALL", "IN", "NOT", "LIKE", "BETWEEN", "IS", "HAVING",
            "=", "<>", "<", ">", "<=", ">=", "!="}

        Public Function Traduzir(ByVal bySql As String, ByVal byParametros As List(Of Object)) As String
            bySql = Procedimento(bySql, byParametros)
            ' GERAL..Tabela é o banco principal; os outros bancos estão anexados com o seu nome.
            bySql = Regex.Replace(bySql, "\b(\w+)\.\.", Function(m) If(m.Groups(1).Value.ToUpper = "GERAL", "main.", m.Groups(1).Value & "."))
            Dim vTokens As New List(Of String)
            For Each vToken As Match In Regex.Matches(bySql, "'(?:[^']|'')*'|\[[^\]]*\]|[\w@#$.]+|<>|<=|>=|!=|\|\||\S")
                vTokens.Add(vToken.Value)
            Next
            Dim vPosicao As Integer = 0
            Dim vRaiz As List(Of No) = Ler(vTokens, vPosicao)
            Ajustar(vRaiz)
            Return Escrever(vRaiz)
        End Function

        Private Function Ler(ByVal byTokens As List(Of String), ByRef byPosicao As Integer) As List(Of No)
            Dim vLista As New List(Of No)
            While byPosicao < byTokens.Count
                Dim vToken As String = byTokens(byPosicao)
                byPosicao += 1
                If vToken = "(" Then
                    vLista.Add(New No(Nothing, Ler(byTokens, byPosicao)))
                ElseIf vToken = ")" Then
                    Exit While
                Else
                    vLista.Add(New No(vToken))
                End If
            End While
            Return vLista
        End Function

        Private Function Escrever(ByVal byLista As List(Of No)) As String
            Return String.Join(" ", byLista.Select(Function(n) If(n.Texto, "(" & Escrever(n.Filhos) & ")")))
        End Function

        Private Function Argumentos(ByVal byLista As List(Of No)) As List(Of List(Of No))
            Dim vArgs As New List(Of List(Of No)) From {New List(Of No)}
            For Each vNo As No In byLista
                If vNo.Eh(",") Then vArgs.Add(New List(Of No)) Else vArgs(vArgs.Count - 1).Add(vNo)
            Next
            Return vArgs
        End Function

        Private Function EhSelect(ByVal byNo As No) As Boolean
            Return byNo.Filhos IsNot Nothing AndAlso byNo.Filhos.Count > 0 AndAlso byNo.Filhos(0).Eh("SELECT")
        End Function

        Private Sub Ajustar(ByVal byLista As List(Of No))
            ' SELECT expr FROM ... FOR XML PATH('') junta as linhas num só texto.
            Dim vFor As Integer = byLista.FindIndex(Function(n) n.Eh("FOR"))
            ' SQL Server's FOR XML PATH('') escapes characters such as & and < in the joined text;
            ' the GROUP_CONCAT written here joins the raw values unchanged.
            If vFor > 0 AndAlso byLista(0).Eh("SELECT") AndAlso vFor + 2 < byLista.Count AndAlso byLista(vFor + 1).Eh("XML") AndAlso byLista(vFor + 2).Eh("PATH") Then
                byLista.RemoveRange(vFor, byLista.Count - vFor)
                Dim vFrom As Integer = byLista.FindIndex(Function(n) n.Eh("FROM"))
                Dim vExpr As List(Of No) = byLista.GetRange(1, vFrom - 1)
                vExpr.AddRange({New No(","), New No("''")})
                byLista.RemoveRange(1, vFrom - 1)
                byLista.InsertRange(1, {New No("GROUP_CONCAT"), New No(Nothing, vExpr)})
            End If

            For Each vNo As No In byLista
                If vNo.Filhos IsNot Nothing Then Ajustar(vNo.Filhos)
            Next

            Dim i As Integer = 0
            While i < byLista.Count
                Dim vNo As No = byLista(i)
                Dim vGrupo As No = If(i + 1 < byLista.Count AndAlso byLista(i + 1).Filhos IsNot Nothing, byLista(i + 1), Nothing)
                If vGrupo IsNot Nothing AndAlso vNo.Eh("ISNULL") Then
                    vNo.Texto = "IFNULL"
                ElseIf vGrupo IsNot Nothing AndAlso vNo.Eh("CONVERT") Then
                    ' CONVERT(tipo, expr) vira CAST(expr AS tipo do SQLite).
                    Dim vArgs As List(Of List(Of No)) = Argumentos(vGrupo.Filhos)
                    Dim vTipo As String = vArgs(0)(0).Texto.ToUpper
                    vArgs(1).Add(New No("AS"))
                    ' Only the type and expression are kept: a CONVERT style argument is dropped,
                    ' and every type without CHAR or INT in its name, dates included, becomes
                    ' REAL, where SQL Server would return that type.
                    vArgs(1).Add(New No(If(vTipo.Contains("CHAR"), "TEXT", If(vTipo.Contains("INT"), "INTEGER", "REAL"))))
                    vNo.Texto = "CAST"
                    vGrupo.Filhos = vArgs(1)
                ElseIf vGrupo IsNot Nothing AndAlso vNo.Eh("STUFF") Then
                    ' STUFF(a, i, n, b) = início de a antes de i, b, e a depois de i + n - 1.
                    Dim vArgs As List(Of List(Of No)) = Argumentos(vGrupo.Filhos)
                    Dim vAntes As New List(Of No)(vArgs(0))
                    vAntes.Add(New No(",")) : vAntes.Add(New No("1")) : vAntes.Add(New No(","))
                    vAntes.AddRange(vArgs(1)) : vAntes.Add(New No("-")) : vAntes.Add(New No("1"))
                    Dim vDepois As New List(Of No)(vArgs(0))
                    vDepois.Add(New No(",")) : vDepois.AddRange(vArgs(1)) : vDepois.Add(New No("+")) : vDepois.AddRange(vArgs(2))
                    Dim vNovo As New List(Of No) From {New No("SUBSTR"), New No(Nothing, vAntes), New No("||")}
                    vNovo.AddRange(vArgs(3))
                    vNovo.AddRange({New No("||"), New No("SUBSTR"), New No(Nothing, vDepois)})
                    byLista(i) = New No(Nothing, vNovo)
                    byLista.RemoveAt(i + 1)
                ElseIf EhSelect(vNo) AndAlso ((i > 0 AndAlso byLista(i - 1).Eh("UNION")) OrElse (vGrupo Is Nothing AndAlso i + 1 < byLista.Count AndAlso byLista(i + 1).Eh("UNION"))) Then
                    ' (SELECT ...) UNION (SELECT ...): o SQLite só aceita cada parte como subconsulta.
                    byLista.InsertRange(i, {New No("SELECT"), New No("*"), New No("FROM")})
                    i += 3
                End If
                i += 1
            End While

            ' "+" entre textos é concatenação: vira "||" em cada trecho que tem um operando de texto.
            Dim vInicio As Integer = 0
            For j As Integer = 0 To byLista.Count
                If j < byLista.Count AndAlso Not fSeparadores.Contains(If(byLista(j).Texto, "(")) Then Continue For
                Dim vTrecho As List(Of No) = byLista.GetRange(vInicio, j - vInicio)
                ' Unlike SQL Server, which picks concatenation by operand type, a segment counts
                ' as text only when it holds a literal, CHAR(...) or CAST(... AS TEXT), so two
                ' text columns joined by + stay an addition.
                If vTrecho.Exists(Function(n) n.Eh("+")) AndAlso Enumerable.Range(0, vTrecho.Count).Any(Function(k) EhTexto(vTrecho, k)) Then
                    For Each vMais As No In vTrecho.Where(Function(n) n.Eh("+"))
                        vMais.Texto = "||"
                    Next
                End If
                vInicio = j + 1
            Next
        End Sub

        Private Function EhTexto(ByVal byTrecho As List(Of No), ByVal k As Integer) As Boolean
            Dim vNo As No = byTrecho(k)
            If vNo.Texto Is Nothing Then Return False
            If vNo.Texto.StartsWith("'") Then Return True
            If k + 1 >= byTrecho.Count OrElse byTrecho(k + 1).Filhos Is Nothing Then Return False
            Return vNo.Eh("CHAR") OrElse (vNo.Eh("CAST") AndAlso byTrecho(k + 1).Filhos.Last.Eh("TEXT"))
        End Function

        ''' <summary>
        ''' DECLARE @x FLOAT EXEC SaldoProdutoPROC filial, produto, 'aaaa/mm/dd', @x OUTPUT SELECT @x AS
        ''' nome: o saldo do produto na filial até a data, somando as entradas (TipoOperacao 1) e
        ''' subtraindo as demais movimentações de GERAL e CUPOMSMART.
        ''' </summary>
        Private Function Procedimento(ByVal bySql As String, ByVal byParametros As List(Of Object)) As String
            Dim vChamada As Match = Regex.Match(bySql, "^\s*DECLARE\s+@(\w+)\s+\w+\s+EXEC\s+SaldoProdutoPROC\s+([^,]+),\s*([^,]+),\s*([^,]+),\s*@\1\s+OUTPUT\s+SELECT\s+@\1\s+AS\s+(\w+)\s*$", RegexOptions.IgnoreCase)
            If Not vChamada.Success Then Return bySql
            Dim vSql As String = "SELECT IFNULL((SELECT SUM(CASE WHEN OperacoesFiscais.TipoOperacao = 1 THEN Itens.Quantidade ELSE -Itens.Quantidade END) FROM ("
            For Each vBanco As String In {"main", "CUPOMSMART"}
                If vBanco <> "main" Then vSql &= " UNION ALL "
                vSql &= "SELECT MovimentoItem.Quantidade, Movimento.Natureza FROM " & vBanco & ".MovimentoItem INNER JOIN " & vBanco & ".Movimento ON Movimento.Controle = MovimentoItem.ItemControle" &
                        " WHERE Movimento.Filial = ? AND MovimentoItem.Produto = ? AND date(Movimento.Data) <= ?"
                For g As Integer = 2 To 4
                    Dim vValor As String = vChamada.Groups(g).Value.Trim
                    If vValor.StartsWith("'") Then
                        byParametros.Add(vValor.Trim("'"c).Replace("/", "-"))
                    Else
                        byParametros.Add(Double.Parse(vValor, CultureInfo.InvariantCulture))
                    End If
                Next
            Next
            Return vSql & ") AS Itens INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = Itens.Natureza), 0) AS " & vChamada.Groups(5).Value
        End Function

    End Module

End Namespace
