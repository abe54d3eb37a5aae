Imports System.Data
Imports RecordsetSQLite = PAFNFce.SQLiteData.RecordsetSQLite

Public Class TesteSQLiteData

    ''' <summary>Um arquivo novo com a tabela Item de 25 linhas (Codigo 1 a 25; Nome vazio na 25).</summary>
    Private Shared Function Conexao() As SQLiteData.ConnectionSQLite
        ' A new random file per call keeps tests from sharing rows.
        Dim vConexao As New SQLiteData.ConnectionSQLite With {.DataSource = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".db")}
        vConexao.Open()
        ' All 25 inserts run in one transaction, committed before the open connection is returned.
        vConexao.BeginTrans()
        vConexao.Execute("CREATE TABLE Item (Codigo INTEGER, Nome TEXT, Valor FLOAT)")
        For vCodigo As Integer = 1 To 24
            ' Row n gets name Item n and value n.5, so row 24 holds 24.5.
            vConexao.Execute("INSERT INTO Item VALUES (" & vCodigo & ", 'Item " & vCodigo & "', " & vCodigo & ".5)")
        Next
        vConexao.Execute("INSERT INTO Item VALUES (25, NULL, NULL)")
        vConexao.CommitTrans()
        Return vConexao
    End Function

    <Fact>
    Public Sub AbrePaginadoEIdaEVoltaPeloXmlComprimido()
        Dim vConexao = Conexao()
        Dim vItens As New RecordsetSQLite
        Dim vTotal As Long
        ' Page 3 with 10 rows per page over 25 rows holds rows 21 to 25. That gives five records
        ' starting at code 21, while vTotal receives the full count of 25.
        vItens.Open("SELECT Codigo, Nome FROM Item WHERE Codigo IN (SELECT Codigo FROM Item) ORDER BY Codigo", vConexao, True, 3, 10, vTotal)
        Assert.Equal(25, vTotal)
        Assert.Equal(5, vItens.RecordCount)
        ' Integer columns come back as Long.
        Assert.Equal(21L, vItens.Fields("Codigo"))

        Dim vCopia As New RecordsetSQLite
        ' The compressed XML round trip keeps all five rows, and row 25's NULL name returns as an
        ' empty string.
        vCopia.SetXMLDecompress(vItens.GetXMLCompress("Item"))
        Assert.Equal(5, vCopia.RecordCount)
        vCopia.MoveLast()
        Assert.Equal(25L, vCopia.Fields("Codigo"))
        Assert.Equal("", vCopia.Fields("Nome"))
    End Sub

    <Fact>
    Public Sub NulosEExtremosDoCursor()
        Dim vItens As New RecordsetSQLite
        vItens.Open("SELECT Codigo, Nome, Valor FROM Item WHERE Codigo >= 24 ORDER BY Codigo", Conexao())
        Assert.Equal(24.5, vItens.Fields("Valor"))
        ' Only rows 24 and 25 match. Moving before the first sets BOF and EOF together with
        ' position 0.
        vItens.MovePrevious()
        Assert.True(vItens.BOF And vItens.EOF)
        Assert.Equal(0, vItens.AbsolutePosition)
        ' From that state, MoveNext lands on row 25, whose NULL float reads 0.0 and NULL text
        ' reads empty.
        vItens.MoveNext()
        Assert.Equal(0.0, vItens.Fields("Valor"))
        Assert.Equal("", vItens.Fields("Nome"))
        ' Moving past the end again reports BOF and EOF together, now with position 1.
        vItens.MoveNext()
        Assert.True(vItens.BOF And vItens.EOF)
        Assert.Equal(1, vItens.AbsolutePosition)
    End Sub

    <Fact>
    Public Sub InsertEUpdateFicamComOUltimoValorDeCadaCampo()
        Dim vSql As New RecordsetSQLite
        vSql.Clear()
        ' [Nome] and nome count as the same field. Insert(True) keeps only the later nome, giving
        ' three columns, while Update(True) and plain Insert keep all four. Apostrophes are
        ' doubled, and Valor, added without a type, is written with a leading space.
        vSql.Add("[Nome]", "a", RecordsetSQLite.TP.Texto_2)
        vSql.Add("Codigo", 1, RecordsetSQLite.TP.Inteiro_1)
        vSql.Add("nome", "it's", RecordsetSQLite.TP.Texto_2)
        vSql.Add("Valor", 12.5)
        Assert.Equal("(Codigo,nome,Valor) values (1,'it''s', 12.5)", vSql.Insert(True))
        Assert.Equal(" set [Nome] = 'a',Codigo = 1,nome = 'it''s',Valor =  12.5 ", vSql.Update(True))
        Assert.Equal("([Nome],Codigo,nome,Valor) values ('a',1,'it''s', 12.5)", vSql.Insert())
    End Sub

    <Fact>
    Public Sub EndAddTransformaALinhaNovaEmPares()
        Dim vConexao = Conexao()
        vConexao.Execute("ALTER TABLE Item ADD Foto BLOB")
        Dim vNovo As New RecordsetSQLite
        vNovo.AddNew("SELECT * FROM Item", vConexao)
        ' A 16-digit code checks that values beyond 32-bit range survive the insert.
        vNovo.Fields("Codigo") = 1234567890123456
        vNovo.Fields("Nome") = "Novo"
        vNovo.Fields("Foto") = New Byte() {1, 255}
        ' EndAdd prepares the new row so that Insert can build the column and values clause used
        ' next.
        vNovo.EndAdd()
        vConexao.Execute("INSERT INTO Item " & vNovo.Insert())
        Dim vItens As New RecordsetSQLite
        vItens.Open("SELECT Nome, Valor, Foto FROM Item WHERE Codigo = 1234567890123456", vConexao)
        Assert.Equal("Novo", vItens.Fields("Nome"))
        ' Valor was never set, so its NULL reads back as 0.0; the two-byte blob returns unchanged.
        Assert.Equal(0.0, vItens.Fields("Valor"))
        Assert.Equal(New Byte() {1, 255}, vItens.Fields("Foto"))
    End Sub

    <Fact>
    Public Sub OpenThreadAvisaQuandoNaoConsegueAbrir()
        Dim vConexao As New SQLiteData.ConnectionSQLite With {.DataSource = "/nao/existe/banco.db", .ConnectionTimeout = 1}
        ' A missing path with a one-second timeout makes OpenThread throw the timeout message, and
        ' State stays 0.
        Assert.Equal("Tempo para conexão exedido.", Assert.ThrowsAny(Of Exception)(Sub() vConexao.OpenThread()).Message)
        Assert.Equal(0, vConexao.State)
    End Sub

End Class
