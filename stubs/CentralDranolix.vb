' Stand-in para a biblioteca CentralDranolix.Net (Connection, Recordset, Commander) e para o
' SQL Server que ela acessa: as consultas T-SQL do projeto rodam em arquivos SQLite (um por banco,
' GERAL.db, CUPOMSMART.db, CRP0001.db na mesma pasta) por meio do System.Data.SQLite. Somente os
' membros que o projeto chama.
Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace CentralDranolix.Net

    ''' <summary>
    ''' Conexão com o banco GERAL; os demais arquivos .db da mesma pasta são anexados com o nome do
    ''' arquivo, de modo que "CUPOMSMART..Movimento" chega à tabela Movimento de CUPOMSMART.db.
    ''' </summary>
    Public Class Connection
        Public Property NetConnectionString As String = ""
        Friend NetConnection As SQLiteConnection

        Public Sub Open()
            Dim vBuilder As New SQLiteConnectionStringBuilder(NetConnectionString)
            vBuilder.FailIfMissing = True
            Close()
            NetConnection = New SQLiteConnection(vBuilder.ConnectionString)
            NetConnection.Open()
            Dim vPrincipal As String = Path.GetFullPath(vBuilder.DataSource)
            For Each vArquivo As String In Directory.GetFiles(Path.GetDirectoryName(vPrincipal), "*.db")
                If Path.GetFullPath(vArquivo) <> vPrincipal Then
                    Using vCmd As New SQLiteCommand("ATTACH DATABASE ? AS " & Path.GetFileNameWithoutExtension(vArquivo), NetConnection)
                        vCmd.Parameters.AddWithValue(Nothing, vArquivo)
                        vCmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Sub

        Public Sub Close()
            If NetConnection IsNot Nothing Then NetConnection.Close()
            NetConnection = Nothing
        End Sub

        Public Function Execute(ByVal bySql As String, ParamArray byParametros() As Object) As Long
            Using vCmd As SQLiteCommand = Comando(bySql, byParametros)
                vCmd.ExecuteNonQuery()
            End Using
            Return NetConnection.LastInsertRowId
        End Function

        Friend Function Comando(ByVal bySql As String, ByVal byParametros() As Object) As SQLiteCommand
            Dim vParametros As New List(Of Object)(If(byParametros, New Object() {}))
            Dim vCmd As New SQLiteCommand(DialetoSQL.Traduzir(bySql, vParametros), NetConnection)
            For Each vValor As Object In vParametros
                vCmd.Parameters.AddWithValue(Nothing, vValor)
            Next
            Return vCmd
        End Function
    End Class

    ''' <summary>
    ''' Cursor sobre o resultado de uma consulta. Datas chegam como Date, valores como Double e
    ''' NULL como 0 (coluna numérica) ou "" (demais), como no RecordsetSQLite do projeto.
    ''' </summary>
    Public Class Recordset
        Public Enum TP As Byte
            Moeda = 0
            Numero = 1
            Texto = 2
        End Enum

        Dim fTabela As New DataTable
        Dim fPosicao As Integer
        Dim fCampos As New List(Of String)
        Dim fValores As New List(Of String)

        Public Sub Open(ByVal bySql As String, ByVal byConexao As Connection, ParamArray byParametros() As Object)
            Close()
            Using vCmd As SQLiteCommand = byConexao.Comando(bySql, byParametros)
                Using vLeitor As SQLiteDataReader = vCmd.ExecuteReader()
                    Dim vLinhas As New List(Of Object())
                    While vLeitor.Read()
                        Dim vLinha(vLeitor.FieldCount - 1) As Object
                        For i As Integer = 0 To vLeitor.FieldCount - 1
                            vLinha(i) = vLeitor.GetValue(i)
                        Next
                        vLinhas.Add(vLinha)
                    End While
                    For i As Integer = 0 To vLeitor.FieldCount - 1
                        Dim vNome As String = vLeitor.GetName(i)
                        Dim vSufixo As Integer = 0
                        While fTabela.Columns.Contains(vNome & If(vSufixo = 0, "", CStr(vSufixo)))
                            vSufixo += 1
                        End While
                        fTabela.Columns.Add(vNome & If(vSufixo = 0, "", CStr(vSufixo)), TipoColuna(vLinhas, i))
                    Next
                    For Each vLinha As Object() In vLinhas
                        Dim vRow As DataRow = fTabela.NewRow()
                        For i As Integer = 0 To vLinha.Length - 1
                            If Not IsDBNull(vLinha(i)) Then vRow(i) = Converter(vLinha(i), fTabela.Columns(i).DataType)
                        Next
                        fTabela.Rows.Add(vRow)
                    Next
                End Using
            End Using
            fPosicao = 0
        End Sub

        ' Como o SQL Server tipa o resultado: texto de data vira Date, e uma coluna com algum número
        ' vira número inteira (CASE ... THEN 18 ELSE '0' END).
        Private Shared Function TipoColuna(ByVal byLinhas As List(Of Object()), ByVal byColuna As Integer) As Type
            Dim vNumero, vData, vTexto As Boolean
            For Each vLinha As Object() In byLinhas
                Dim vValor As Object = vLinha(byColuna)
                If TypeOf vValor Is DateTime OrElse (TypeOf vValor Is String AndAlso Regex.IsMatch(vValor, "^\d{4}-\d{2}-\d{2}([ T]\d{2}:\d{2}(:\d{2}(\.\d+)?)?)?$")) Then
                    vData = True
                ElseIf TypeOf vValor Is String Then
                    vTexto = vTexto Or Not Double.TryParse(vValor, NumberStyles.Float, CultureInfo.InvariantCulture, Nothing)
                    If vTexto Then Exit For
                ElseIf Not IsDBNull(vValor) AndAlso Not TypeOf vValor Is Byte() Then
                    vNumero = True
                End If
            Next
            If vTexto Then Return GetType(String)
            If vNumero Then Return GetType(Double)
            If vData Then Return GetType(DateTime)
            Return GetType(String)
        End Function

        Private Shared Function Converter(ByVal byValor As Object, ByVal byTipo As Type) As Object
            If byTipo Is GetType(Double) AndAlso TypeOf byValor Is String Then Return Double.Parse(byValor, CultureInfo.InvariantCulture)
            If byTipo Is GetType(DateTime) AndAlso TypeOf byValor Is String Then Return DateTime.Parse(byValor, CultureInfo.InvariantCulture)
            If byTipo Is GetType(String) AndAlso TypeOf byValor Is Double Then Return CDbl(byValor).ToString(CultureInfo.InvariantCulture)
            Return Convert.ChangeType(byValor, byTipo, CultureInfo.InvariantCulture)
        End Function

        Default Public Property Fields(ByVal byCampo As String) As Object
            Get
                Dim vValor As Object = fTabela.Rows(fPosicao)(byCampo)
                If Not IsDBNull(vValor) Then Return vValor
                If fTabela.Columns(byCampo).DataType Is GetType(Double) Then Return 0
                Return ""
            End Get
            Set(value As Object)
                fTabela.Rows(fPosicao)(byCampo) = value
            End Set
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return fPosicao >= fTabela.Rows.Count
            End Get
        End Property

        ''' <summary>Posição do registro atual, a partir de 0.</summary>
        Public ReadOnly Property AbsolutePosition As Integer
            Get
                Return fPosicao
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return fTabela.Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            If fPosicao < fTabela.Rows.Count Then fPosicao += 1
        End Sub

        Public Sub MoveFirst()
            fPosicao = 0
        End Sub

        Public Sub Close()
            fTabela = New DataTable
            fPosicao = 0
        End Sub

        ''' <summary>Colunas e linhas com o esquema, para o serviço devolver o resultado.</summary>
        Public Function GetXML(ByVal byTabela As String) As String
            Dim vTexto As New StringWriter
            fTabela.TableName = byTabela
            fTabela.WriteXml(vTexto, XmlWriteMode.WriteSchema)
            Return vTexto.ToString
        End Function

        Public Sub SetXML(ByVal byXml As String)
            Close()
            fTabela.ReadXml(New StringReader(byXml))
        End Sub

        ''' <summary>
        ''' Acumula campo e valor para o Insert; um campo vazio limpa a lista. Textos vão entre aspas
        ''' e números com ponto decimal, qualquer que seja a cultura.
        ''' </summary>
        Public Sub Add(ByVal byCampo As String, ByVal byValor As Object, ByVal byTipo As TP)
            If byCampo = "" Then
                fCampos.Clear()
                fValores.Clear()
                Exit Sub
            End If
            fCampos.Add(byCampo)
            If byValor Is Nothing OrElse IsDBNull(byValor) Then
                fValores.Add("null")
            ElseIf byTipo = TP.Texto Then
                fValores.Add("'" & Replace(CStr(byValor), "'", "''") & "'")
            Else
                fValores.Add(CDbl(byValor).ToString(CultureInfo.InvariantCulture))
            End If
        End Sub

        ''' <summary>"(a,b) values (1,'x')", para seguir "INSERT INTO tabela".</summary>
        Public Function Insert(Optional ByVal byRemove As Boolean = False) As String
            Return "(" & String.Join(",", fCampos) & ") values (" & String.Join(",", fValores) & ")"
        End Function
    End Class

    ''' <summary>Utilitários de texto e log usados pelo projeto.</summary>
    Public Class Commander
        Public Property URL As String = ""

        ''' <summary>Só os dígitos do texto, mais os caracteres de byPermitidos.</summary>
        Public Function SoNumeros(ByVal byTexto As Object, ByVal byPermitidos As String) As String
            Dim vRetorno As New System.Text.StringBuilder
            For Each vLetra As Char In CStr(ValNull(byTexto, ""))
                If Char.IsDigit(vLetra) OrElse byPermitidos.IndexOf(vLetra) >= 0 Then vRetorno.Append(vLetra)
            Next
            Return vRetorno.ToString
        End Function

        ''' <summary>byPadrao quando o valor é nulo ou vazio; "**" pede o zero numérico.</summary>
        Public Function ValNull(ByVal byValor As Object, ByVal byPadrao As String) As Object
            If byValor Is Nothing OrElse IsDBNull(byValor) OrElse (TypeOf byValor Is String AndAlso byValor = "") Then
                If byPadrao = "**" Then Return 0
                Return byPadrao
            End If
            Return byValor
        End Function

        ''' <summary>
        ''' Texto de largura fixa: "T" alinha à esquerda e "N" à direita, completando com espaços e
        ''' cortando o que passar da largura.
        ''' </summary>
        Public Function CFixo(ByVal byTexto As Object, ByVal byTamanho As Integer, ByVal byTipo As String) As String
            Dim vTexto As String = Left(CStr(ValNull(byTexto, "")), byTamanho)
            If UCase(byTipo) = "N" Then Return vTexto.PadLeft(byTamanho)
            Return vTexto.PadRight(byTamanho)
        End Function

        ''' <summary>Acrescenta a linha, com data e hora se pedido, ao arquivo de log (Log.txt).</summary>
        Public Sub GravarLog(ByVal byTexto As String, ByVal byDataHora As Boolean, ByVal byArquivo As String, ByVal byPasta As String)
            Dim vArquivo As String = Path.Combine(If(byPasta = "", Directory.GetCurrentDirectory(), byPasta), If(byArquivo = "", "Log.txt", byArquivo))
            File.AppendAllText(vArquivo, If(byDataHora, Format(Now, "dd/MM/yyyy HH:mm:ss") & " ", "") & byTexto & Environment.NewLine)
        End Sub

        ''' <summary>Data da alteração e usuário que a fez, nas colunas que as tabelas guardam.</summary>
        Public Sub AtribuirDataOperador(ByVal byRecordset As Recordset)
            byRecordset.Add("DataAlteracao", Format(Now, "yyyy-MM-dd HH:mm:ss"), Recordset.TP.Texto)
            byRecordset.Add("UsuarioAlteracao", Environment.UserName, Recordset.TP.Texto)
        End Sub
    End Class

End Namespace
