' Builds the fixed-layout text files of a PAF-NFC-e fiscal menu from SQL Server queries, and
' prints table and comanda slips. RegistrosPAFNFCe, VendasIdentificadas and RequisicoesExternas
' each join their records into one string and pass it to GeraXML. GeraXML stores the string
' Base64-encoded in a menuFiscal XML element, signs it through AssinarXML and ObterCertificado
' with the branch's X.509 certificate, and saves it with SalvarTXT. The plain text is then saved
' with SalvarTXT too. The report subs build slips line by line and print them, with
' ConsultaComanda and SelectComandas supplying shared SQL. Option Compare Text makes = and <> on
' strings in this file case-insensitive, including the tax-code tests and the certificate subject
' match.
Option Compare Text

Imports System.Xml
Imports CentralDranolix.Net

''' <summary>
''' The fields hold only fixed values, so the three file methods share no mutable state and can run
''' in any order. All three read Codigo, Documento, IE, IM and RazaoSocial from the branch recordset
''' they receive, and GeraXML also needs that recordset's certificate columns.
''' </summary>
Public Class GerarArquivos
    ''' <summary>
    ''' Name of the CSP key container that CriptoRSA opens. Constructing RSACryptoServiceProvider
    ''' with this name loads the key pair stored under it, or creates and stores a new one on first
    ''' use, so every encryption for one user on one machine uses the same key.
    ''' </summary>
    Dim fNomeContainer As String = "ChaveDeCriptografiaPAFNFCeDranolix"

    ''' <summary>
    ''' Chave Privada
    ''' </summary>        
    Private fChavePrivada As String = "<RSAKeyValue>PRIVATE_KEY_PLACEHOLDER</RSAKeyValue>"

    ''' <summary>
    ''' Chave Pública
    ''' É o conteudo público utilizado para "decriptar" o que foi assinado 
    ''' </summary>
    Private fChavePublica As String = "<RSAKeyValue><Modulus>07eO6sEWU3pz4xSenMuF8tRa2z55lPZkDSDre441nbQXJGYzbNceWO060lVPJj7OnDAh3vGJEYNtC4hWrT2t2inqQIGCZQR+zRSLNQ2D+VV1frgAwldsVLJRsJj8ZOCFgGPx+Og/dLep+TrY2Xu3w4FBRBwcW6zPYivvIl4cvO0=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    Public Function RegistrosPAFNFCe(ByVal byDataInicial As Date, ByVal byDataFinal As Date, ByVal byTblFilial As Recordset, byCaminho As String, byCodProduto As String, byNomeProduto As String, byProgressBar As ProgressBar) As String

        ' Database prefixes in SQL Server's database..table form. The loops over s and MTab read
        ' the same tables first from GERAL and then from CUPOMSMART, while unprefixed tables
        ' resolve in the connection's current database.
        Dim MyTables() As String = {"GERAL..", "CUPOMSMART.."}
        Dim MyConteudo, MySql, sDataInicial, sDataFinal As String
        Dim s As Integer
        Dim Data_Comanda As Date
        Dim tblMovimento As New Recordset
        Dim TblSP As New Recordset

        RegistrosPAFNFCe = "False"

        ' Both bounds go into BETWEEN, which includes both ends; if DataNFE holds a time of day,
        ' notes after midnight of the final date fall outside the range.
        sDataInicial = Format(byDataInicial, "yyyy-MM-dd")
        sDataFinal = Format(byDataFinal, "yyyy-MM-dd")

        ' Stops before any query when byCaminho already holds ArquivoI plus the current
        ' ddMMyyyyHHmmss stamp and .txt, returning the message instead of "True".
        If System.IO.File.Exists(String.Concat(byCaminho, "ArquivoI", Format(Now, "ddMMyyyyHHmmss"), ".txt")) Then
            RegistrosPAFNFCe = "Arquivo com o mesmo nome no diretório selecionado"
            Return RegistrosPAFNFCe
        End If

        'Linha U1 - Sempre uma linha - Identificação do Estabelecimento Usuário do Programa Aplicativo Fiscal - PAF
        MyConteudo = "U1"
        ' In U1 the branch Documento goes through SoNumeros with no padding, so its width follows
        ' the stored value. IE and IM are padded to 14, and RazaoSocial is cut at 50 and then
        ' padded to 50, which fixes the later columns; a 30-character name gets 20 trailing
        ' spaces.
        MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
        MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IE"), "").PadRight(14)
        MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IM"), "").PadRight(14)
        MyConteudo += Left(byTblFilial.Fields("RazaoSocial"), 50).PadRight(50)
        MyConteudo += vbNewLine
        'Linha "A2" - Uma ou mais linhas - Detalhe das vendas por condições de pagamento
        MySql = "SELECT DataNFE, NOME, TipoDocumento, DocCliente, NumeroDoc, SUM(Valor) AS Valor FROM("
        ' Builds one SELECT per MyTables prefix inside derived table A, and the outer query sums
        ' Valor per date, payment name, document type, customer document and note number. Types 1
        ' and 2 carry an empty document and number 0, so all their payments of one condition on
        ' one day merge: two model-65 notes paid 30 and 20 with the same condition on the same day
        ' give one A2 line of 50.
        For s = 0 To 1
            MySql += " SELECT MovimentoNFe.DataNFE, CondicoesPgto.NOME, "
            ' Model 65 maps to 1, model 55 to 2, and any other model to 3; the A2 loop tests for 3
            ' to decide what goes into the document and number fields.
            MySql += " CASE WHEN MovimentoNFE.ModeloNFE = '65' THEN 1 WHEN MovimentoNFE.ModeloNFE = '55' THEN 2 ELSE 3 END TipoDocumento, "
            ' Only type 3 carries the customer's document and the note number, one line per note.
            MySql += " CASE WHEN MovimentoNFE.ModeloNFE IN ('65', '55') THEN '' ELSE Movimento.DocumentoECF END AS DocCliente, "
            MySql += " CASE WHEN MovimentoNFE.ModeloNFE IN ('65', '55') THEN 0 ELSE MovimentoNFE.NotaNFE END AS NumeroDoc, "
            MySql += " MovimentoCondicaoPgto.Valor"
            MySql += " FROM " & MyTables(s) & "MovimentoCondicaoPgto"
            MySql += " INNER JOIN CondicoesPgto ON CondicoesPgto.CODIGO = MovimentoCondicaoPgto.CondicaoPgto"
            MySql += " INNER JOIN " & MyTables(s) & "MovimentoNFE ON MovimentoNFE.Controle = MovimentoCondicaoPgto.ItemControle"
            MySql += " INNER JOIN " & MyTables(s) & "Movimento ON Movimento.Controle = MovimentoNFE.Controle"
            MySql += " WHERE DataNFE BETWEEN '" & sDataInicial & "' AND '" & sDataFinal & "'"
            MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
            ' Only notes with Status 3 or 4 count, and notes whose StatusCancelar is 3 or 4 are
            ' left out.
            MySql += " AND MovimentoNFE.Status IN (3,4)"
            MySql += " AND MovimentoNFE.StatusCancelar Not IN (3,4)"
            ' Only the first part gets the Nivel filter and the UNION ALL keyword, so the keyword
            ' always sits between the two SELECTs and equal payments of both parts all count.
            If s = 0 Then
                MySql += " AND Movimento.Nivel <> 1"
                MySql += " UNION ALL"
            End If
        Next
        MySql += " ) AS A"
        MySql += " GROUP BY DataNFE, Nome, TipoDocumento, DocCliente, NumeroDoc"
        ' Open fills tblMovimento, the same recordset that the P2, S2, S3 and J1 queries reload
        ' later, so each loop over it must finish before the next Open.
        Open(MySql, tblMovimento, "MovimentoCondicaoPgto")
        Do While Not tblMovimento.EOF
            MyConteudo += "A2"
            MyConteudo += glCommander.SoNumeros(Format(tblMovimento.Fields("DataNFe"), "yyyy-MM-dd"), "")
            ' The payment name is padded to 25 but never cut, so a longer name widens the line;
            ' TipoDocumento then adds one digit.
            MyConteudo &= tblMovimento.Fields("Nome").PadRight(25)
            MyConteudo &= tblMovimento.Fields("TipoDocumento")
            ' The amount comes out as twelve digits with two implied decimals only when the
            ' current culture's decimal separator is a comma: 1234.5 formats as 0000001234,50, and
            ' the Replace gives 000000123450. Every Replace(Format(...), ",", "") below depends on
            ' the same setting.
            MyConteudo += Replace(Format(tblMovimento.Fields("Valor"), "0000000000.00"), ",", "")
            ' For type 3 the customer document goes through SoNumeros and is zero-padded to 14,
            ' and the note number to 10. Types 1 and 2 write 24 zeros, in line with the empty
            ' document and 0 number that the query gives them.
            If tblMovimento.Fields("TipoDocumento") = 3 Then '3=ECF
                MyConteudo += glCommander.SoNumeros(tblMovimento.Fields("DocCliente"), "").PadLeft(14, "0")
                MyConteudo += glCommander.SoNumeros(tblMovimento.Fields("NumeroDoc"), "").PadLeft(10, "0")
            Else
                MyConteudo += "0".PadLeft(14, "0")
                MyConteudo += "0".PadLeft(10, "0")
            End If
            MyConteudo += vbNewLine
            tblMovimento.MoveNext()
        Loop
        'Linha P2 - Uma ou mais linhas - Identificação dos produtos
        MySql = "SELECT Produto.Codigo, CodigoCEST, NCM, Produto.Nome, Unidade, 'A' AS IAT,"
        ' Categoria 0 marks the product T and any other value P; that letter is written as IPPT.
        MySql += " CASE WHEN Categoria = 0 THEN 'T' ELSE 'P' END IPPT,"
        MySql += " Tributario AS SituacaoTributaria,"
        ' Only tax situations T and S carry AliqVendaIntegral; every other situation reports '0',
        ' which P2 writes as 0000.
        MySql += " CASE When Tributario = 'T' OR Tributario = 'S' THEN AliqVendaIntegral ELSE '0' END AS Aliquota,"
        MySql += " EXPrecoVenda, 0 AS QuantidadeAtual"
        MySql += " FROM Produto"
        ' Only products with an Aliquota row whose ClassificacaoAliquota is 0 and regiao is 1 come
        ' back. Products without one are missing from both P2 and E2, because E2 reuses these
        ' rows.
        MySql += " INNER JOIN Aliquota ON Aliquota.Codigo = Produto.Aliq AND ClassificacaoAliquota = 0 and regiao = 1"
        ' Selection order: a byCodProduto other than "0" is a comma list of codes checked by
        ' ListaCodigos. Otherwise a non-empty byNomeProduto is either a name prefix for LIKE, with
        ' single quotes doubled, or, when it contains "Seleção Múltipla:", a code list after its
        ' first colon. With neither, every product with a matching Aliquota row is listed.
        If byCodProduto <> "0" Then
            MySql += " WHERE Produto.Codigo IN (" & ListaCodigos(byCodProduto) & ")"
        Else
            If byNomeProduto <> "" Then
                If InStr(byNomeProduto, "Seleção Múltipla:", vbTextCompare) = 0 Then
                    MySql += " WHERE Produto.Nome LIKE '" & Replace(byNomeProduto, "'", "''") & "%'"
                Else
                    ' Example: "Seleção Múltipla: 12,40" gives " 12,40" after the colon, trimmed
                    ' to "12,40", which ListaCodigos turns into "12, 40".
                    MySql += " WHERE Produto.Codigo IN (" & ListaCodigos(Trim(Mid(byNomeProduto, InStr(byNomeProduto, ":", vbTextCompare) + 1))) & ")"
                End If
            End If
        End If
        Open(MySql, tblMovimento, "Produto")

        ' The bar is sized from the product query's RecordCount and advances once per product in
        ' P2, then is reset and advances again during E2.
        byProgressBar.Minimum = 0
        byProgressBar.Value = 0
        byProgressBar.Maximum = tblMovimento.RecordCount
        byProgressBar.Visible = True

        Do While Not tblMovimento.EOF
            MyConteudo += "P2"
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
            ' The product code is right-aligned in 14 characters with spaces. CEST goes through
            ' SoNumeros and is left-aligned in 7, and NCM is padded and then cut to exactly 8.
            MyConteudo += CStr(tblMovimento.Fields("Codigo")).PadLeft(14, " ")
            MyConteudo += glCommander.SoNumeros(tblMovimento.Fields("CodigoCEST"), "").PadRight(7, " ")
            MyConteudo += Left(tblMovimento.Fields("NCM").PadRight(8, " "), 8)
            MyConteudo += Left(tblMovimento.Fields("Nome"), 50).PadRight(50, " ")
            ' Unidade is padded to 6 but not cut; IAT, IPPT and the tax situation take one
            ' character each.
            MyConteudo &= tblMovimento.Fields("Unidade").PadRight(6, " ")
            MyConteudo &= tblMovimento.Fields("IAT").PadRight(1, " ") 'IAT
            MyConteudo &= tblMovimento.Fields("IPPT").PadRight(1, " ") 'IPPT - Totalização (T) / Não totalização (P)
            MyConteudo &= tblMovimento.Fields("SituacaoTributaria").PadRight(1, " ")
            ' The rate formatted as 00.00 leaves 4 digits once the comma goes, so 17 becomes 17,00
            ' and then 1700. The price uses 15 characters and leaves 14 digits.
            MyConteudo += Replace(Format(tblMovimento.Fields("Aliquota"), "00.00"), ",", "")
            MyConteudo += Replace(Format(tblMovimento.Fields("EXPrecoVenda"), "000000000000.00"), ",", "")
            MyConteudo += vbNewLine
            'Quantidade em estoque
            MySql = "DECLARE  @QTDEATUAL FLOAT"
            ' Runs SaldoProdutoPROC once per product with the branch code, the product code and
            ' yesterday's date, then selects its output parameter so that it comes back as a
            ' one-row result in TblSP. In the custom format, "/" stands for the current culture's
            ' date separator.
            MySql &= " EXEC SaldoProdutoPROC " & byTblFilial.Fields("Codigo") & ", " & tblMovimento.Fields("Codigo") & ", '" & Format(Now.AddDays(-1), "yyyy/MM/dd") & "', @QTDEATUAL OUTPUT"
            MySql += " SELECT @QTDEATUAL AS QtdAtual"
            Open(MySql, TblSP, "SP")
            ' Stores the stock in this row's QuantidadeAtual, which the SELECT created as 0, so
            ' the E2 loop can read it after MoveFirst without calling the procedure again. E2 must
            ' therefore run after P2 on the same recordset.
            tblMovimento.Fields("QuantidadeAtual") = TblSP.Fields("QtdAtual")
            tblMovimento.MoveNext()
            byProgressBar.Increment(1)
        Loop

        'Linha E2 - Uma ou mais linhas - Estoque dos produtos
        byProgressBar.Value = 0
        byProgressBar.Maximum = tblMovimento.RecordCount
        ' Rewinds to the product rows whose QuantidadeAtual was filled during P2.
        tblMovimento.MoveFirst()
        Do While Not tblMovimento.EOF
            MyConteudo += "E2"
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
            MyConteudo += CStr(tblMovimento.Fields("Codigo")).PadLeft(14, " ")
            MyConteudo += glCommander.SoNumeros(tblMovimento.Fields("CodigoCEST"), "").PadRight(7, " ")
            MyConteudo += Left((tblMovimento.Fields("NCM").PadRight(8, " ")), 8)
            MyConteudo += Left(tblMovimento.Fields("Nome"), 50).PadRight(50, " ")
            MyConteudo &= tblMovimento.Fields("Unidade").PadRight(6, " ")
            ' The sign takes its own character and the number is written without it: -3.5 formats
            ' as -000003,500, and removing the comma and minus leaves 000003500, written after
            ' "-". Zero gets "+".
            If tblMovimento.Fields("QuantidadeAtual") >= 0 Then
                MyConteudo += "+"
            Else
                MyConteudo += "-"
            End If
            MyConteudo += Replace(Replace(Format(tblMovimento.Fields("QuantidadeAtual"), "000000.000"), ",", ""), "-", "")

            ' Both date fields take the day the file is made, not a value from the data.
            MyConteudo += Format(Now, "yyyyMMdd") 'DataUltimaMovimentacao
            MyConteudo += Format(Now, "yyyyMMdd") 'DataUltimaAlteracaoCadastral

            MyConteudo += vbNewLine
            tblMovimento.MoveNext()
            byProgressBar.Increment(1)
        Loop

        byProgressBar.Visible = False

        ' S2 query: SelectComandas adds its UNION of open and cancelled item lines inside derived
        ' table A. Grouping by NumeroMesa gives one row per table or comanda number, with its
        ' earliest opening time and the sum of ValorTotal, where cancelled lines add 0.
        MySql = "SELECT A.NumeroMesa, MIN(A.DataHoraAbertura) AS DataHoraAbertura, SUM(A.ValorTotal) AS ValorTotal"
        MySql += " FROM ("
        ' SelectComandas returns the string it receives with its SELECTs appended, so the result
        ' must be assigned back to MySql before ") AS A" is added.
        MySql = SelectComandas(MySql)
        MySql += " ) AS A"
        MySql += " GROUP BY A.NumeroMesa "
        MySql += " ORDER BY NumeroMesa, DataHoraAbertura ASC"
        Open(MySql, tblMovimento, "Comanda")

        Dim NumeroMesa As Integer = 0
        'Linha S2 - Identificação das comandas abertas do dia (deverão constar todas as comandas abertas do dia, 
        'mesmo aquelas abertas antes do dia da geração do arquivo, e que continuem abertas), com a quantidade já 
        'vendida dos produtos e serviços que as compõem até ao momento
        Do While Not tblMovimento.EOF
            ' One row arrives per number, with its earliest opening and the total of all its open
            ' lines. Because NumeroMesa starts at 0, a number of 0 is never written.
            If NumeroMesa <> tblMovimento.Fields("NumeroMesa") Then
                ' The opening moment feeds both the yyyyMMdd and the HHmmss fields.
                Data_Comanda = tblMovimento.Fields("DataHoraAbertura")
                MyConteudo += "S2"
                MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
                MyConteudo += Format(glCommander.ValNull(Data_Comanda, ""), "yyyyMMdd")
                MyConteudo += Format(glCommander.ValNull(Data_Comanda, ""), "HHmmss")
                ' The number is written twice, padded to 13 and then to 9. The total takes 14
                ' characters and leaves 13 digits once the comma is dropped.
                MyConteudo += CStr(tblMovimento.Fields("NumeroMesa")).PadRight(13, " ")
                MyConteudo += Replace(Format(glCommander.ValNull(tblMovimento.Fields("ValorTotal"), "0"), "00000000000.00"), ",", "")
                MyConteudo += CStr(tblMovimento.Fields("NumeroMesa")).PadRight(9, " ")
                MyConteudo += vbNewLine
                NumeroMesa = tblMovimento.Fields("NumeroMesa")
            End If
            tblMovimento.MoveNext()
        Loop

        ' S3 query: grouping by every item column keeps one row per distinct item line, and
        ' ordering by number and opening time puts each number's earliest row first. A.Nome covers
        ' both halves of the UNION, because a UNION takes its column names from its first SELECT
        ' even though the cancelled half calls the column Item.
        MySql = "SELECT MIN(A.DataHoraAbertura) AS DataHoraAbertura, A.Nome, A.NumeroMesa, A.Produto, A.Quantidade, A.ValorUnitario, A.Unidade, A.ValorTotal"
        MySql += " FROM ("
        MySql = SelectComandas(MySql)
        MySql += " ) AS A GROUP BY A.Nome, A.Data, A.NumeroMesa, A.Produto, A.Quantidade, A.ValorUnitario, A.Unidade, A.ValorTotal, A.DataHoraAbertura"
        MySql += " ORDER BY NumeroMesa, DataHoraAbertura ASC"
        Open(MySql, tblMovimento, "Comanda")
        ' Reset so that the first row of each number sets Data_Comanda; a row whose number is 0
        ' never differs from this start value and keeps whatever Data_Comanda already holds.
        NumeroMesa = 0

        'Linha S3 - Detalhamento de Produto de Comanda Aberta
        tblMovimento.MoveFirst()
        While Not tblMovimento.EOF
            ' Data_Comanda comes from the first row of each number, which under the ORDER BY is
            ' its earliest opening, and is reused for all item lines of that number.
            If NumeroMesa <> tblMovimento.Fields("NumeroMesa") Then
                NumeroMesa = tblMovimento.Fields("NumeroMesa")
                Data_Comanda = tblMovimento.Fields("DataHoraAbertura")
            End If
            MyConteudo += "S3"
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
            MyConteudo += Format(glCommander.ValNull(Data_Comanda, ""), "yyyyMMdd")
            MyConteudo += Format(glCommander.ValNull(Data_Comanda, ""), "HHmmss")
            MyConteudo += CStr(tblMovimento.Fields("NumeroMesa")).PadRight(13, " ")
            MyConteudo += CStr(tblMovimento.Fields("Produto")).PadRight(14, " ")
            ' Nome is padded to 100 and Unidade to 3, and neither is cut. Quantity fills 7 digits
            ' and unit price 8 once the comma goes, followed by two literal "2" digits for the
            ' decimal places.
            MyConteudo &= tblMovimento.Fields("Nome").PadRight(100, " ")
            MyConteudo += Replace(Format(tblMovimento.Fields("Quantidade"), "00000.00"), ",", "")
            MyConteudo &= tblMovimento.Fields("Unidade").PadRight(3, " ")
            MyConteudo += Replace(Format(tblMovimento.Fields("ValorUnitario"), "000000.00"), ",", "")
            MyConteudo += "2" 'Casas Decimais do Total
            MyConteudo += "2" 'casas Decimais do Valor Unitario
            MyConteudo += vbNewLine

            tblMovimento.MoveNext()
        End While
        ' *****Fim Sqls de Comanda Aberta*****

        'Linhas J1/J2 - Dados de Vendas por Documento
        For MTab = 0 To 1
            ' J1 query, run once per database prefix. ValorDesconto adds the note discount to the
            ' sum of its item discounts, and ValorOutros adds surcharge and other charges; both
            ' indicators are the literal V. Forcli has no prefix, so both passes read customers
            ' from the current database.
            MySql = "SELECT MovimentoNFe.Controle, MovimentoNFe.DataNFE, Movimento.ValorNota, Movimento.ValorDesconto + (SELECT SUM(ValorDesconto) FROM " & MyTables(MTab) & "MovimentoItem WHERE MovimentoItem.ItemControle = MovimentoNFe.Controle) AS ValorDesconto,"
            MySql += " 'V' AS IndicadorDesconto, Movimento.ValorAcrescimo + Movimento.ValorOutros AS ValorOutros, 'V' IndicadorAcrescimo,"
            MySql += " TpEmis, Chave, NotaNFE, SerieNFE, Forcli.Documento"
            MySql += " FROM " & MyTables(MTab) & "MovimentoNFe"
            MySql += " INNER JOIN " & MyTables(MTab) & "Movimento ON Movimento.Controle = MovimentoNFe.Controle"
            MySql += " LEFT JOIN Forcli ON Forcli.Codigo = Movimento.Forcli"
            MySql += " WHERE DataNFE BETWEEN '" & sDataInicial & "' AND '" & sDataFinal & "'"
            MySql += " AND MovimentoNFe.Status IN (3, 4)"
            ' A NULL StatusCancelar reads as 0, and the note is kept when the value is 0, 3 or 4.
            MySql += " AND ISNULL(MovimentoNFe.StatusCancelar, 0) IN (0, 3, 4)"
            MySql &= " AND MovimentoNFE.FilialNFe = " & byTblFilial.Fields("Codigo")
            ' Only emission types 1 and 9 are read; ordering by date and then type puts a day's
            ' type-1 notes before its type-9 notes.
            MySql += " AND MovimentoNFe.TpEmis IN (1, 9)"
            MySql += " ORDER BY DataNFE, MovimentoNFe.TpEmis ASC"
            Open(MySql, tblMovimento, "MovimentoNFe")

            Do While Not tblMovimento.EOF

                MyConteudo += "J1" 'Identificação da 1ª parte: Tipo de Registro, Resumo de Produtos e Serviços
                MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
                MyConteudo += Format(tblMovimento.Fields("DataNFe"), "yyyyMMdd")
                ' Gross value is note value plus discounts minus other charges; a note of 100 with
                ' 10 of discount and 5 of charges gives 105, written as 14 digits.
                MyConteudo += Replace(Format(tblMovimento.Fields("ValorNota") + tblMovimento.Fields("ValorDesconto") - tblMovimento.Fields("ValorOutros"), "000000000000.00"), ",", "")
                MyConteudo += Replace(Format(tblMovimento.Fields("ValorDesconto"), "00000000000.00"), ",", "")
                MyConteudo &= tblMovimento.Fields("IndicadorDesconto")
                MyConteudo += Replace(Format(tblMovimento.Fields("ValorOutros"), "00000000000.00"), ",", "")
                MyConteudo &= tblMovimento.Fields("IndicadorAcrescimo")
                MyConteudo += Replace(Format(tblMovimento.Fields("ValorNota"), "000000000000.00"), ",", "")

                ' The emission type is one digit, followed by the access key as stored, the note
                ' number in 10 digits and the series padded to 3.
                MyConteudo &= tblMovimento.Fields("TpEmis") 'TIPO DE EMISSAO
                MyConteudo &= tblMovimento.Fields("Chave")
                MyConteudo += Format(tblMovimento.Fields("NotaNFe"), "0000000000")
                MyConteudo += CStr(tblMovimento.Fields("SerieNFe")).PadRight(3, " ")
                ' Forcli is LEFT joined, so a note without a customer has a null Documento and is
                ' written as 14 zeros; a customer's masked document is written as its digits.
                MyConteudo += glCommander.SoNumeros(tblMovimento.Fields("Documento"), "").PadLeft(14, "0")
                MyConteudo += vbNewLine

                ' Only type-9 notes get J2 item lines. They are fetched into TblSP so that
                ' tblMovimento keeps its place in the note list.
                If tblMovimento.Fields("Tpemis") = 9 Then
                    'Contingencia Off-Line
                    MySql = " SELECT MovimentoItem.Item, Produto.Codigo, Produto.Nome, MovimentoItem.Quantidade, MovimentoItem.UN, MovimentoItem.ValorUnitario, "
                    MySql += " MovimentoItem.ValorDesconto, MovimentoItem.ValorOutrosItem, "
                    ' ValorLiquido is TotalItem minus ValorOutrosItem plus ValorDesconto:
                    ' TotalItem 50 with 2 of charges and 5 of discount gives 53.
                    MySql += " Aliquota.Tributario, ((MovimentoItem.TotalItem - MovimentoItem.ValorOutrosItem) + MovimentoItem.ValorDesconto) AS ValorLiquido,"
                    ' Missing tax codes and rates read as 0, so the rate tests below never meet
                    ' NULL. Both decimal-place counts are the constant 2.
                    MySql += " ISNULL(CodAliq, 0) AS CodAliq, ISNULL(AliqIcm, 0) AS AliqIcm, ISNULL(AliqIssqn, 0) AS AliqIssqn, '2' AS CasasDecimaisQtde, 2 AS CasaDecimaisValorUnit"

                    MySql += " FROM " & MyTables(MTab) & "MovimentoItem "
                    MySql += " INNER JOIN Produto ON Produto.Codigo = MovimentoItem.Produto"
                    ' An item whose CodAliq has no Aliquota row is left out of J2.
                    MySql += " INNER JOIN Aliquota ON Aliquota.Codigo = MovimentoItem.CodAliq"
                    MySql += " WHERE ItemControle = '" & tblMovimento.Fields("Controle").ToString & "'"
                    MySql += " ORDER BY Item ASC"

                    Open(MySql, TblSP, "MovimentoItem")

                    Do While Not TblSP.EOF
                    MyConteudo += "J2" 'Identificação da 2ª parte: Tipo de Registro, Detalhe de Produtos e Serviços
                    MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
                    MyConteudo += Format(tblMovimento.Fields("DataNFe"), "yyyyMMdd")
                    ' The item number is 3 digits, and the product code is left-aligned in 14
                    ' here, whereas P2 right-aligns it.
                    MyConteudo += Format(TblSP.Fields("Item"), "000") 'Identificação do ITEM
                    MyConteudo += CStr(TblSP.Fields("Codigo")).PadRight(14, " ")
                    MyConteudo &= TblSP.Fields("Nome").PadRight(100, " ")
                    MyConteudo += Replace(Format(TblSP.Fields("Quantidade"), "00000.00"), ",", "") 'Quantidade vendida do produto/serviço

                    MyConteudo &= TblSP.Fields("Un").PadRight(3, " ")
                    MyConteudo += Replace(Format(TblSP.Fields("ValorUnitario"), "000000.00"), ",", "") 'Valor unitário, sem os delimitadores e o ponto decimal
                    MyConteudo += Replace(Format(TblSP.Fields("ValorDesconto"), "000000.00"), ",", "")
                    MyConteudo += Replace(Format(TblSP.Fields("ValorOutrosItem"), "000000.00"), ",", "")
                    MyConteudo += Replace(Format(TblSP.Fields("ValorLiquido"), "000000000000.00"), ",", "")
                    'Alíquota do ICMS/ISSQN. No caso de não tributação, utiliza-se a literal “I” , “F”, “N” e “NS”.
                    If TblSP.Fields("Tributario") = "T" And TblSP.Fields("AliqIcm") <> 0 Then
                        MyConteudo += "T" & Replace(Format(TblSP.Fields("AliqIcm"), "00.00"), ",", "") & "  "
                    ElseIf TblSP.Fields("Tributario") = "S" And TblSP.Fields("AliqIssqn") <> 0 Then
                        MyConteudo += "S" & Replace(Format(TblSP.Fields("AliqIssqn"), "00.00"), ",", "") & "  "
                    ElseIf TblSP.Fields("Tributario") = "F" Then
                        MyConteudo += "F      "
                    ElseIf TblSP.Fields("Tributario") = "I" Then
                        MyConteudo += "I      "
                    ElseIf TblSP.Fields("Tributario") <> "S" And TblSP.Fields("AliqIcm") = 0 Then
                        MyConteudo += "N      "
                    ElseIf TblSP.Fields("Tributario") = "S" And TblSP.Fields("AliqIssqn") = 0 Then
                        MyConteudo += "NS     "
                    Else
                        MyConteudo += "       "
                    End If
                    MyConteudo &= TblSP.Fields("CasasDecimaisQtde") 'Número de casas decimais da quantidade
                    MyConteudo &= TblSP.Fields("CasaDecimaisValorUnit") 'Número de casas decimais do preço unitário
                    ' Each J2 line repeats the note number, series and key of its J1 line.
                    MyConteudo += Format(tblMovimento.Fields("NotaNFe"), "0000000000")
                    MyConteudo += CStr(tblMovimento.Fields("SerieNFe")).PadRight(3, " ")
                    MyConteudo &= tblMovimento.Fields("Chave")
                    MyConteudo += vbNewLine
                    TblSP.MoveNext()
                    Loop
                End If
                tblMovimento.MoveNext()
            Loop
        Next

        ' GeraXML runs before the text is saved. If it throws, for example when no certificate is
        ' found, the exception leaves this method and neither file is written.
        If MyConteudo <> "" Then
            GeraXML("RegistrosPAFNFCe", MyConteudo, byCaminho, byTblFilial)
        Else
            MyConteudo = "Não há dados disponíveis para geração do arquivo eletrônico solicitado."
        End If

        ' SalvarTXT stamps its own name from Now, so the .txt and .xml names can differ by one
        ' second when the clock ticks between the two calls.
        RegistrosPAFNFCe = "True"
        SalvarTXT(MyConteudo, "RegistrosPAFNFCe", byCaminho)

        Return RegistrosPAFNFCe

    End Function

    ''' <summary>
    ''' Writes file II, identified sales per customer document over whole months. byDataInicial and
    ''' byDataFinal are month/year text, and the range runs from the first day of the first month to
    ''' the last day of the final month, found with Date.DaysInMonth, so a February in a leap year
    ''' ends on the 29th. byNomeProduto carries the customer document to filter on.
    ''' </summary>
    Public Function VendasIdentificadas(ByVal byDataInicial As String, ByVal byDataFinal As String, ByVal byTblFilial As Recordset, byCaminho As String, byCodProduto As String, byNomeProduto As String) As String
        Dim tbNotas As New Recordset
        Dim tblMovimento As New Recordset
        Dim MyConteudo, MySql As String
        Dim DataInicial(), DataFinal() As String
        Dim lnDataInicial, lnDataFinal As Date

        VendasIdentificadas = "False"

        If System.IO.File.Exists(String.Concat(byCaminho, "ArquivoII", Format(Now, "ddMMyyyyHHmmss"), ".txt")) Then
            VendasIdentificadas = "Arquivo com o mesmo nome no diretório selecionado"
            Return VendasIdentificadas
        End If


        DataInicial = byDataInicial.Split("/")
        ' Split("/") on month/year text puts the month at index 0 and the year at 1; the rebuilt
        ' year/month/day text is converted to Date on assignment. Text without "/" throws
        ' IndexOutOfRangeException at index 1.
        lnDataInicial = DataInicial(1) & "/" & DataInicial(0) & "/01"
        DataFinal = byDataFinal.Split("/")
        lnDataFinal = DataFinal(1) & "/" & DataFinal(0) & "/" & Date.DaysInMonth(CInt(DataFinal(1)), CInt(DataFinal(0)))


        ' Three SELECTs joined by UNION ALL: CUPOMSMART notes grouped by DocumentoECF,
        ' current-database model-65 notes grouped by DocumentoECF, and model-55 notes grouped by
        ' the customer's Forcli.Documento. Correlated subqueries sum ValorNota over the whole
        ' period for each document, split into ValorVendas (TipoOperacao 0) and ValorOutrasSaidas
        ' (TipoOperacao 9). The outer query drops rows where both are zero and sums the rest per
        ' document; the column is called DocumentoECF because the first SELECT names it so.
        MySql = "SELECT DocumentoECF, SUM(ValorVendas) AS ValorVendas, SUM(ValorOutrasSaidas) AS ValorOutrasSaidas FROM("
        MySql += " SELECT DocumentoECF,"
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM CUPOMSMART..Movimento AS M2 INNER JOIN CUPOMSMART..MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.DocumentoECF = Movimento.DocumentoECF AND OperacoesFiscais.TipoOperacao = 0), 0) AS ValorVendas,"
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM CUPOMSMART..Movimento AS M2 INNER JOIN CUPOMSMART..MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.DocumentoECF = Movimento.DocumentoECF AND OperacoesFiscais.TipoOperacao = 9), 0) AS ValorOutrasSaidas"
        MySql += " FROM CUPOMSMART..MovimentoNFE "
        MySql += " INNER JOIN CUPOMSMART..Movimento AS Movimento ON Movimento.Controle = MovimentoNFe.Controle "
        MySql += " WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "'"
        MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
        ' Empty documents, all-zero CPF and CNPJ masks, and unfilled masks of underscores are
        ' excluded.
        MySql += " AND DocumentoECF <> ''"
        MySql += " AND DocumentoECF <> '000.000.000-00'"
        MySql += " AND DocumentoECF <> '00.000.000/0000-00'"
        MySql += " AND DocumentoECF <> '___.___.___-__'"
        MySql += " AND DocumentoECF <> '__.___.___/____-__'"

        ' When byNomeProduto is one of the two unfilled masks, no document filter is added. Any
        ' other value must equal DocumentoECF exactly, punctuation included, with single quotes
        ' doubled; the same test is repeated in each SELECT.
        If byNomeProduto <> "___.___.___-__" And byNomeProduto <> "__.___.___/____-__" Then
            MySql += " AND DocumentoECF = '" & Replace(byNomeProduto, "'", "''") & "'"
        End If

        MySql += " GROUP BY DocumentoECF "
        MySql += " UNION ALL"
        MySql += " SELECT DocumentoECF,"
        ' These subqueries also require model 65, so other models in the current database add
        ' nothing to a document's totals.
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM Movimento AS M2 INNER JOIN MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.DocumentoECF = Movimento.DocumentoECF AND ModeloNFE = 65 AND OperacoesFiscais.TipoOperacao = 0), 0) AS ValorVendas,"
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM Movimento AS M2 INNER JOIN MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.DocumentoECF = Movimento.DocumentoECF AND ModeloNFE = 65 AND OperacoesFiscais.TipoOperacao = 9), 0) AS ValorOutrasSaidas"
        MySql += " FROM MovimentoNFE"
        MySql += " INNER JOIN Movimento ON Movimento.Controle = MovimentoNFe.Controle  "
        MySql += " WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "'"
        MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
        MySql += " AND ModeloNFE IN (65)"
        MySql += " AND DocumentoECF <> '' "
        MySql += " AND DocumentoECF <> '000.000.000-00'  "
        MySql += " AND DocumentoECF <> '00.000.000/0000-00' "
        MySql += " AND DocumentoECF <> '___.___.___-__' "
        MySql += " AND DocumentoECF <> '__.___.___/____-__' "

        If byNomeProduto <> "___.___.___-__" And byNomeProduto <> "__.___.___/____-__" Then
            MySql += " AND DocumentoECF = '" & Replace(byNomeProduto, "'", "''") & "'"
        End If

        MySql += " GROUP BY DocumentoECF"
        MySql += " UNION ALL"
        MySql += " SELECT Forcli.Documento,"
        ' Here the subqueries correlate on Forcli instead of document text, so model-55 notes are
        ' summed per customer code.
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM Movimento AS M2 INNER JOIN MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.Forcli = Movimento.Forcli AND ModeloNFE = 55 AND OperacoesFiscais.TipoOperacao = 0), 0) AS ValorVendas, "
        MySql += " ISNULL((SELECT SUM(ValorNota) FROM Movimento AS M2 INNER JOIN MovimentoNFE ON MovimentoNFe.Controle = M2.Controle INNER JOIN OperacoesFiscais ON OperacoesFiscais.Codigo = M2.Natureza WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "' AND MovimentoNFe.Status IN (3,4) AND ISNULL(StatusCancelar, 0) NOT IN (3,4) AND M2.Forcli = Movimento.Forcli AND ModeloNFE = 55 AND OperacoesFiscais.TipoOperacao = 9), 0) AS ValorOutrasSaidas "
        MySql += " FROM MovimentoNFE"
        MySql += " INNER JOIN Movimento ON Movimento.Controle = MovimentoNFe.Controle"
        MySql += " INNER JOIN Forcli ON Forcli.Codigo = Movimento.Forcli"
        MySql += " WHERE DataNFE BETWEEN '" & Format(lnDataInicial, "yyyy-MM-dd") & "' AND '" & Format(lnDataFinal, "yyyy-MM-dd") & "'"
        MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
        MySql += " AND ModeloNFE IN (55)"
        MySql += " AND Forcli.Documento <> '' "
        MySql += " AND Forcli.Documento <> '000.000.000-00' "
        MySql += " AND Forcli.Documento <> '00.000.000/0000-00' "
        MySql += " AND Forcli.Documento <> '___.___.___-__' "
        MySql += " AND Forcli.Documento <> '__.___.___/____-__' "

        If byNomeProduto <> "___.___.___-__" And byNomeProduto <> "__.___.___/____-__" Then
            MySql += " AND Forcli.Documento = '" & Replace(byNomeProduto, "'", "''") & "'"
        End If

        ' Grouping by document and customer code gives one row per customer; customers sharing a
        ' document become one Z4 line once the outer GROUP BY adds them together.
        MySql += " GROUP BY Forcli.Documento, Movimento.Forcli"
        MySql += ") AS A "
        MySql += " WHERE A.ValorVendas <> 0 OR A.ValorOutrasSaidas <> 0"
        MySql += " GROUP BY A.DocumentoECF"

        Open(MySql, tbNotas, "CUPOMSMART..MovimentoNFE")

        ' With no rows, the text becomes only the message: no XML is made, but the message is
        ' still saved as the .txt file and "True" is returned.
        If Not tbNotas.EOF Then
            'Z1
            MyConteudo = "Z1"
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IE"), "").PadRight(14, " ")
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IM"), "").PadRight(14, " ")
            MyConteudo += Left(byTblFilial.Fields("RazaoSocial").ToUpper, 50).PadRight(50, " ")
            MyConteudo += vbNewLine

            'Z2
            MyConteudo += "Z2"
            ' Z2 and Z9 carry fixed literal values, the same ones written in W2 and W5.
            MyConteudo += "11222333000181"
            MyConteudo += "1234567890".PadRight(14, " ")
            MyConteudo += "1234".PadRight(14, " ")
            MyConteudo += "DRANOLIX SOFTWARES CORPORATIVOS LTDA".PadRight(50, " ")
            MyConteudo += vbNewLine

            'Z3
            MyConteudo += "Z3"
            MyConteudo += "DRANOLIX".PadRight(50, " ")
            ' glVersaoPAFNFCe is padded to 10 but not cut.
            MyConteudo += glVersaoPAFNFCe.PadRight(10, " ")
            MyConteudo += vbNewLine

            'Z4
            Do While Not tbNotas.EOF
                MyConteudo += "Z4"
                ' The document goes through SoNumeros and is left-aligned in 14 with spaces,
                ' unlike the zero padding used in A2 and J1.
                MyConteudo += glCommander.SoNumeros(tbNotas.Fields("DocumentoECF"), "").PadRight(14, " ")
                ' Gross value is sales plus other outputs: 150 and 50 give 200, written as
                ' 00000000020000.
                MyConteudo += Replace(Format(tbNotas.Fields("ValorVendas") + tbNotas.Fields("ValorOutrasSaidas"), "000000000000.00"), ",", "") 'Valor Bruto Das Vendas e Servicos(Valor Contábil)
                MyConteudo += Replace(Format(tbNotas.Fields("ValorVendas"), "000000000000.00"), ",", "")
                MyConteudo += Replace(Format(tbNotas.Fields("ValorOutrasSaidas"), "000000000000.00"), ",", "")
                ' Each Z4 line ends with the period's first and last day, then the date and time
                ' of generation.
                MyConteudo += Format(lnDataInicial, "yyyyMMdd")
                MyConteudo += Format(lnDataFinal, "yyyyMMdd")
                MyConteudo += Format(Now, "yyyyMMdd")
                MyConteudo += Format(Now, "HHmmss")
                MyConteudo += vbNewLine
                tbNotas.MoveNext()
            Loop
            'Z9
            MyConteudo += "Z9"
            MyConteudo += "11222333000181"
            MyConteudo += "1234567890".PadRight(14, " ")
            ' RecordCount is read after the loop, and Z9 writes it in 6 digits as the number of Z4
            ' lines.
            MyConteudo += Format(tbNotas.RecordCount, "000000")
            MyConteudo += vbNewLine

            GeraXML("VendasIdentificadas", MyConteudo, byCaminho, byTblFilial)
        Else
            MyConteudo = "Não há dados disponíveis para geração do arquivo eletrônico solicitado."
        End If

        VendasIdentificadas = "True"
        SalvarTXT(MyConteudo, "VendasIdentificadas", byCaminho)

        Return VendasIdentificadas

    End Function

    ''' <summary>
    ''' Writes file III of external requisitions. It first registers in PAFNFCeRequisicaoExterna
    ''' every mobile and then every internet order of the branch and period that has no row there
    ''' yet, numbering them on from the highest stored NumeroRequisicao. Only then does it read the
    ''' register back to write W records. NOT EXISTS keeps a second run over the same period from
    ''' registering an order again.
    ''' </summary>
    Public Function RequisicoesExternas(ByVal byDataInicial As Date, ByVal byDataFinal As Date, ByVal byTblFilial As Recordset, byCaminho As String) As String
        Dim tblPedidoPocket As New Recordset
        Dim Saver As New Recordset
        Dim MyConteudo, sDataInicial, sDataFinal, MySql As String
        Dim lnNumeroRequisicao As Integer = 0

        RequisicoesExternas = "False"

        If System.IO.File.Exists(String.Concat(byCaminho, "ArquivoIII", Format(Now, "ddMMyyyyHHmmss"), ".txt")) Then
            RequisicoesExternas = "Arquivo com o mesmo nome no diretório selecionado"
            Return RequisicoesExternas
        End If


        'Pega o Ultimo Numero de Requisição da Tabela PAFNFCeRequisicaoExterna
        Open("SELECT MAX(NumeroRequisicao) AS NumeroRequisicao FROM PAFNFCeRequisicaoExterna", tblPedidoPocket, "PAFNFCeRequisicaoExterna")
        ' The next number is one above the highest stored; the "0" passed to ValNull is for the
        ' NULL that MAX returns on an empty table.
        lnNumeroRequisicao = glCommander.ValNull(tblPedidoPocket.Fields("NumeroRequisicao"), "0")

        sDataInicial = Format(byDataInicial, "yyyy-MM-dd")
        sDataFinal = Format(byDataFinal, "yyyy-MM-dd")

        'Pedidos Mobile
        MySql = "SELECT Movimento.Controle, Movimento.Pedido, Movimento.Filial, Movimento.ValorNota"
        MySql += " FROM PedidoPocketPC"
        MySql += " INNER JOIN Movimento ON Movimento.Controle = PedidoPocketPC.Controle"
        'Evita que a mesma requisição seja incluída duas vezes
        MySql += " WHERE NOT EXISTS (SELECT PAFNFCeRequisicaoExterna.ControleMovimento FROM PAFNFCeRequisicaoExterna WHERE PAFNFCeRequisicaoExterna.ControleMovimento = PedidoPocketPC.Controle)"
        ' Os pedidos de internet também estão em PedidoPocketPC e são registrados abaixo.
        MySql += " AND Movimento.Origem NOT IN (22, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35)"
        ' Mobile orders are PedidoPocketPC rows whose Movimento origin is outside the internet
        ' list. The internet query below uses the same list with IN, so an order falls into only
        ' one of the two loops.
        MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
        MySql += " AND Movimento.Data BETWEEN '" & sDataInicial & "' AND '" & sDataFinal & "'"

        Open(MySql, tblPedidoPocket, "PedidoPocketPC")

        Do While Not tblPedidoPocket.EOF
            ' Numbers follow the order in which the query returns rows and continue across both
            ' loops.
            lnNumeroRequisicao += 1
            Saver.Add("", Nothing, Recordset.TP.Moeda)
            Saver.Add("NumeroRequisicao", lnNumeroRequisicao, Recordset.TP.Numero)
            Saver.Add("ControleMovimento", tblPedidoPocket.Fields("Controle"), Recordset.TP.Numero)
            Saver.Add("Pedido", tblPedidoPocket.Fields("Pedido"), Recordset.TP.Numero)
            Saver.Add("Filial", tblPedidoPocket.Fields("Filial"), Recordset.TP.Numero)
            Saver.Add("Origem", "MOBILE", Recordset.TP.Texto)
            Saver.Add("Valor", tblPedidoPocket.Fields("ValorNota"), Recordset.TP.Moeda)

            glCommander.AtribuirDataOperador(Saver)
            ' Each order is inserted through the GERAL connection as soon as it is read, one
            ' statement per order.
            Execute("INSERT INTO PAFNFCeRequisicaoExterna " & Saver.Insert(False), "GERAL")
            tblPedidoPocket.MoveNext()
        Loop


        'Pedidos Internet
        MySql = "SELECT Movimento.Controle, Movimento.Pedido, Movimento.Filial, Movimento.ValorNota"
        MySql += " FROM Movimento"
        MySql += " INNER JOIN PedidoPocketPC ON PedidoPocketPC.Controle = Movimento.Controle"
        ' The same 13 origin codes as in the mobile query, here with IN.
        MySql += " WHERE Movimento.Origem IN (22, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35)"
        MySql += " AND NOT EXISTS (SELECT PAFNFCeRequisicaoExterna.ControleMovimento FROM PAFNFCeRequisicaoExterna WHERE PAFNFCeRequisicaoExterna.ControleMovimento = PedidoPocketPC.Controle)"
        MySql &= " AND Movimento.Filial = " & byTblFilial.Fields("Codigo")
        MySql += " AND Movimento.Data BETWEEN '" & sDataInicial & "' AND '" & sDataFinal & "'"
        Open(MySql, tblPedidoPocket, "Movimento")

        Do While Not tblPedidoPocket.EOF
            lnNumeroRequisicao += 1
            Saver.Add("", Nothing, Recordset.TP.Moeda)
            Saver.Add("NumeroRequisicao", lnNumeroRequisicao, Recordset.TP.Numero)
            Saver.Add("ControleMovimento", tblPedidoPocket.Fields("Controle"), Recordset.TP.Numero)
            Saver.Add("Pedido", tblPedidoPocket.Fields("Pedido"), Recordset.TP.Numero)
            Saver.Add("Filial", tblPedidoPocket.Fields("Filial"), Recordset.TP.Numero)
            Saver.Add("Origem", "INTERNET", Recordset.TP.Texto)
            Saver.Add("Valor", tblPedidoPocket.Fields("ValorNota"), Recordset.TP.Moeda)

            glCommander.AtribuirDataOperador(Saver)
            Execute("INSERT INTO PAFNFCeRequisicaoExterna " & Saver.Insert(False), "GERAL")
            tblPedidoPocket.MoveNext()
        Loop


        'W1
        MySql = "SELECT PAFNFCeRequisicaoExterna.* "
        MySql += " FROM PAFNFCeRequisicaoExterna"
        MySql += " INNER JOIN Movimento ON Movimento.Controle = PAFNFCeRequisicaoExterna.ControleMovimento"
        ' The register is read back by Movimento.Data within the period, so orders registered in
        ' earlier runs appear again whenever their date falls in the range.
        MySql += " WHERE Data BETWEEN '" & sDataInicial & "' AND '" & sDataFinal & "'"
        Open(MySql, tblPedidoPocket, "PAFNFCeRequisicaoExterna")

        If Not tblPedidoPocket.EOF Then
            MyConteudo = "W1"
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("Documento"), "")
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IE"), "").PadRight(14, " ")
            MyConteudo += glCommander.SoNumeros(byTblFilial.Fields("IM"), "").PadRight(14, " ")
            MyConteudo += Left(byTblFilial.Fields("RazaoSocial").ToUpper, 50).PadRight(50, " ")
            MyConteudo += vbNewLine

            'W2
            MyConteudo += "W2"
            MyConteudo += "11222333000181"
            MyConteudo += "1234567890".PadRight(14, " ")
            MyConteudo += "1234".PadRight(14, " ")
            MyConteudo += "DRANOLIX SOFTWARES CORPORATIVOS LTDA".PadRight(50, " ")
            MyConteudo += vbNewLine

            'W3
            MyConteudo += "W3"
            MyConteudo += "DRANOLIX".PadRight(50, " ")
            MyConteudo += glVersaoPAFNFCe.PadRight(10, " ")
            MyConteudo += vbNewLine

            'W4
            Do While Not tblPedidoPocket.EOF
                MyConteudo += "W4"
                MyConteudo &= tblPedidoPocket.Fields("Origem").PadRight(20, " ")
                MyConteudo += "A"
                ' W4 holds the origin padded to 20 and a literal A, then the requisition number in
                ' 9 digits, the order number in 13, ten zeros, the order number again in 40
                ' digits, and the value in 14.
                MyConteudo += Format(tblPedidoPocket.Fields("NumeroRequisicao"), "000000000")
                MyConteudo += Format(tblPedidoPocket.Fields("Pedido"), "0000000000000")
                MyConteudo += Format(0, "0000000000") 'SERÁ ZERADO
                MyConteudo += Format(tblPedidoPocket.Fields("Pedido"), "0000000000000000000000000000000000000000")
                MyConteudo += Replace(Format(tblPedidoPocket.Fields("Valor"), "000000000000.00"), ",", "")
                MyConteudo += vbNewLine
                tblPedidoPocket.MoveNext()
            Loop

            'W5
            MyConteudo += "W5"
            MyConteudo += "11222333000181"
            MyConteudo += "1234567890".PadRight(14, " ")
            ' RecordCount after the loop gives the W4 line count in 6 digits.
            MyConteudo += Format(tblPedidoPocket.RecordCount, "000000")
            MyConteudo += vbNewLine

            GeraXML("RequisicoesExternas", MyConteudo, byCaminho, byTblFilial)
        Else
            MyConteudo = "Não há dados disponíveis para geração do arquivo eletrônico solicitado."
        End If

        RequisicoesExternas = "True"
        SalvarTXT(MyConteudo, "RequisicoesExternas", byCaminho)

        Return RequisicoesExternas

    End Function

    ''' <summary>
    ''' Prints the open tables and comandas with their opening times. The progress bar runs from 0
    ''' to 3 and is moved to 2 before the query, then hidden after printing or after the message.
    ''' </summary>
    Public Sub RelMesaComandaAberta(ByVal byProgressBar As ProgressBar)

        Dim tblComanda As New Recordset
        Dim MySql As String
        Dim AuxTexto As String = ""


        byProgressBar.Visible = True

        byProgressBar.Minimum = 0
        byProgressBar.Maximum = 3
        byProgressBar.Increment(1)
        byProgressBar.Increment(1)

        '********** SQL para a PARTE 1 **********
        MySql = "SELECT MIN(AA.DataHoraAbertura) AS DataHoraAbertura, AA.NumeroMesa FROM("

        '********** SQL para a PARTE 2 **********
        MySql += " " & vbTab & "SELECT "
        ' Opening time of each Comanda group is the smallest of three values: its earliest Comanda
        ' date, its earliest transfer date, and the latest ComandaHistorico date among entries
        ' whose DataAlt is before the row's Data. MIN ignores NULL, so a missing transfer or
        ' history row does not blank the result.
        MySql += " " & vbTab & vbTab & "(Select Min(MinData) From ("
        MySql += " " & vbTab & vbTab & vbTab & "(Select Min(ComandaAUX.Data) as MinData from Comanda ComandaAUX Where Comanda.Comanda = ComandaAUX.Comanda and Comanda.Mesa = ComandaAUX.Mesa)"
        MySql += " " & vbTab & vbTab & vbTab & "UNION "
        MySql += " " & vbTab & vbTab & vbTab & "(Select Min(ComandaTransferenciaAUX.Data) as MinData from ComandaTransferencia ComandaTransferenciaAUX Where Comanda.Comanda = ComandaTransferenciaAUX.Comanda and Comanda.Mesa = ComandaTransferenciaAUX.Mesa)  "
        MySql += " " & vbTab & vbTab & vbTab & "UNION "
        MySql += " " & vbTab & vbTab & vbTab & "(Select Max(ComandaHistoricoAUX.Data) as MinData from ComandaHistorico ComandaHistoricoAUX Where Comanda.Comanda = ComandaHistoricoAUX.Comanda and Comanda.Mesa = ComandaHistoricoAUX.Mesa and Comanda.Data > ComandaHistoricoAUX.DataAlt)) T) AS DataHoraAbertura, "
        ' A non-zero Mesa gives the number; otherwise the Comanda number is used, so table and
        ' comanda numbers share one column.
        MySql += " " & vbTab & "CASE WHEN Comanda.Mesa <> 0 THEN Comanda.Mesa ELSE Comanda.Comanda END NumeroMesa "
        MySql += " " & vbTab & "FROM Comanda "
        MySql += " " & vbTab & "INNER JOIN Produto on Produto.Codigo = Comanda.Produto "
        MySql += " " & vbTab & "LEFT JOIN ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        ' Grouping by Comanda, Mesa and Data here, and by NumeroMesa outside, leaves one line per
        ' number with its earliest opening, ordered oldest first.
        MySql += " " & vbTab & "GROUP BY Comanda.Comanda, Comanda.Mesa, Comanda.Data) AS AA"

        '********** SQL para a PARTE 3 **********
        MySql += " GROUP BY AA.NumeroMesa"

        '********** SQL para a PARTE 4 **********
        MySql += " ORDER BY DataHoraAbertura"

        Open(MySql, tblComanda, "Comanda")

        If Not tblComanda.EOF Then
            AuxTexto = PAFNFCe.MontaLinha("RELATORIO DE COMANDAS ABERTAS", False, True, True, True)
            AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
            ' The header widths 46 and 18 add up to the 64 columns that the item lines fill.
            AuxTexto += MontaLinha(glCommander.CFixo("COMANDA/MESA", 46, "T") & glCommander.CFixo("DATA/HORA ABERTURA", 18, "N"), True, True, True, False)
            AuxTexto += MontaLinhaDivisoria(False, False)
            Do While Not tblComanda.EOF
                ' Each line fills 64 columns: the number, dots, and the 16-character date. Number
                ' 12 takes 2, so StrDup writes 64 - (2 + 16) = 46 dots.
                AuxTexto += MontaLinha(glCommander.CFixo(tblComanda.Fields("NumeroMesa"), Len(Trim(CStr(tblComanda.Fields("NumeroMesa")))), "T") & StrDup(64 - (Len(Trim(CStr(tblComanda.Fields("NumeroMesa")))) + 16), ".") & Format(tblComanda.Fields("DataHoraAbertura"), "dd/MM/yyyy HH:mm"), True, False, True, False)
                tblComanda.MoveNext()
            Loop
        End If

        If AuxTexto <> "" Then
            ImprimirTextoBinario(AuxTexto, True)
        Else
            ' Shown instead of printing when the query returns no open line.
            MsgBox("Nenhuma mesa/comanda aberta.", MsgBoxStyle.Information, "Mensagem")
        End If


        byProgressBar.Visible = False

    End Sub
    ''' <summary>
    ''' Prints items moved between tables or comandas, with a header each time the destination or
    ''' origin changes. Rows come from ComandaTransferencia under the alias Comanda, so every
    ''' Comanda. column in the main query refers to the transfer row.
    ''' </summary>
    Public Sub TransferenciaEntreMesas()
        Dim sSQL As String
        Dim sSQLObservacao As String
        Dim tblComanda As New Recordset
        Dim AuxTexto As String = ""
        Dim AuxMesa As Double = 0

        '********** SQL para o codigo da OBSERVACAO **********
        sSQLObservacao = "isnull((select stuff(( select ', ' + Case When ISnull(ComandaItemObservacao.Tipo, 0) = 1 then Convert(nvarchar(20), Convert(int, ISnull(ComandaItemObservacao.Qtde, 0))) + ' x ' + touchObservacao.Nome else touchObservacao.Nome end "
        sSQLObservacao += "from Comanda C "
        sSQLObservacao += "Left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        sSQLObservacao += "left Join TouchObservacao on TouchObservacao.Codigo = ComandaItemObservacao.ObservacaoCodigo "
        sSQLObservacao += "where C.Controle = Comanda.Controle "
        sSQLObservacao += "for xml path ('') ), 1, 2, '')), '') "

        '********** SQL para a PARTE 1 **********
        sSQL = "select Produto.Nome as Item, Comanda.Controle, Comanda.Mesa, MesaOrigem, Comanda.Comanda, ComandaOrigem, Comanda.Produto, Convert(float,Comanda.Quantidade) as Quantidade, "
        ' The unit value includes add-ons: the sum of their ValorSomSub times the quantity, plus
        ' the stored unit price. Price 10, add-ons 1.5 and 0.5, and quantity 2 give (2 × 2) + 10 =
        ' 14.
        sSQL += "((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0)),0) * Comanda.Quantidade) + Comanda.valorunitario) as ValorUnitario, "
        sSQL += "Comanda.Data, case isnull(Comanda.Observacao,'') when '' then '' else CHAR(13)+CHAR(10) + Comanda.Observacao end as Observacao, "
        ' The add-on expression appears twice, once to test for '' and once as the value; a
        ' non-empty list gets a line break in front.
        sSQL += "case " & sSQLObservacao & " when '' then '' else CHAR(13)+CHAR(10) + " & sSQLObservacao & " end as Adicionais "
        sSQL += "from ComandaTransferencia Comanda "
        ' Caux pairs the transfer with the live Comanda rows of the same comanda and table, and
        ' the WHERE keeps only transfers whose ControleComanda equals one of those rows' Controle.
        sSQL += "Left JOin Comanda Caux on Caux.Comanda = Comanda.Comanda and Caux.Mesa = Comanda.Mesa "
        sSQL += "inner Join Produto on Produto.Codigo = Comanda.Produto "
        sSQL += "left Join TouchSetorProduto on TouchSetorProduto.Produto = Comanda.Produto "
        sSQL += "left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        sSQL += "Where Comanda.ControleComanda = Caux.Controle "
        '*********** Neste ponto ta unindo a tabela COMANDATRANSFERENCIA com a tabela COMANDA *********
        sSQL += "group by Comanda.Controle, Produto.Nome, Comanda.Comanda, Comanda.Mesa, Comanda.Produto, Comanda.Quantidade, Comanda.ValorUnitario, Comanda.Data, Comanda.Observacao, MesaOrigem, ComandaOrigem "
        ' Sorting by destination table, origin table, comanda, origin comanda, date and Controle
        ' keeps each group together, which the change checks in the loop rely on.
        sSQL += "Order By Comanda.Mesa, Comanda.MesaOrigem, Comanda.Comanda, comanda.ComandaOrigem, Comanda.Data, Comanda.Controle "
        '********** Fim SQL PARTE 1 **********

        Try : Open(sSQL, tblComanda, "Comanda")
        Catch ex As Exception
            '*** ANOTAR O ERRO ***
            glCommander.GravarLog("Erro executando ExSql Comando (" & sSQL & ") erro (" & ex.Message & ")", True, "", "")
            ' Throw with no argument rethrows the same exception with its stack, after the failing
            ' SQL text and message were logged.
            Throw
        End Try

        If Not tblComanda.EOF Then

            ' The first group's headers are written here from the first row, and the trackers
            ' below start with that row's values so that the loop does not repeat them.
            AuxTexto += PAFNFCe.MontaLinha("TRANSFERENCIAS ENTRE MESAS/COMANDAS", False, True, True, True)
            AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
            AuxTexto += PAFNFCe.MontaLinha("[MESA] Origem: " & tblComanda.Fields("MesaOrigem") & " Destino: " & tblComanda.Fields("Mesa"), False, True, True, False)
            AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
            AuxTexto += PAFNFCe.MontaLinha(" [Comanda] Origem: " & tblComanda.Fields("ComandaOrigem") & " Destino: " & tblComanda.Fields("Comanda"), True, True, True, False)
            AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
            tblComanda.MoveFirst()
            Dim AuxMesa2 As Double = tblComanda.Fields("Mesa")
            Dim AuxComanda As Double = tblComanda.Fields("Comanda")
            Dim AuxMesa1 As Double = tblComanda.Fields("MesaOrigem")
            Dim AuxComanda1 As Double = tblComanda.Fields("ComandaOrigem")

            Do While Not tblComanda.EOF
                ' A change of destination or origin table prints a table header, and a change of
                ' comanda or origin comanda prints a comanda header; both can fire on the same
                ' row.
                If AuxMesa2 <> tblComanda.Fields("Mesa") Or AuxMesa1 <> tblComanda.Fields("MesaOrigem") Then
                    AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
                    AuxTexto += PAFNFCe.MontaLinha("[MESA] Origem: " & tblComanda.Fields("MesaOrigem") & " Destino: " & tblComanda.Fields("Mesa"), False, True, True, False)
                    'Comando para identificar se houve uma troca de Mesa.
                    AuxMesa2 = tblComanda.Fields("Mesa")
                    AuxMesa1 = tblComanda.Fields("MesaOrigem")
                End If

                If AuxComanda <> tblComanda.Fields("Comanda") Or AuxComanda1 <> tblComanda.Fields("ComandaOrigem") Then
                    AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
                    AuxTexto += PAFNFCe.MontaLinha(" [Comanda] Origem: " & tblComanda.Fields("ComandaOrigem") & " Destino: " & tblComanda.Fields("Comanda"), True, True, True, False)
                    AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
                    'Comando para identificar se houve uma troca de Comanda.
                    AuxComanda = tblComanda.Fields("Comanda")
                    AuxComanda1 = tblComanda.Fields("ComandaOrigem")
                End If
                ' The width given to the item text is 64 minus the length of the unformatted
                ' ValorUnitario text, and the price formatted with two decimals follows.
                AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo(tblComanda.Fields("Quantidade") & " x " & tblComanda.Fields("Item"), 64 - Len(Trim(tblComanda.Fields("ValorUnitario"))), "T") & " R$" & Format(tblComanda.Fields("ValorUnitario"), "0.00"), True, False, True, False)
                tblComanda.MoveNext()


            Loop
            tblComanda.MoveFirst()
        End If

        If AuxTexto <> "" Then
            ImprimirTextoBinario(AuxTexto, True)
        Else
            MsgBox("Nenhuma transferência encontrada.", MsgBoxStyle.Information, "Mensagem")
        End If

    End Sub
    ''' <summary>
    ''' Prints a check slip for one table, or for one comanda of it when byComanda is not zero.
    ''' Active items come first and make up the total; cancelled items follow with minus signs and
    ''' are not counted. A table number of 0 stops with a message before any query.
    ''' </summary>
    Public Sub ConferenciaDeComandaMesa(ByVal byMesa As Integer, Optional ByVal byComanda As Integer = 0)
        Dim tblComanda, tblTransferencia As New Recordset
        Dim AuxTexto As String = ""
        Dim AuxTotal As Double = 0
        Dim lbEncontrado As Boolean = False

        If byMesa = 0 Then
            MsgBox("Informe uma numerção de Mesa.", MsgBoxStyle.Information, "Mensagem")
            Exit Sub
        End If

        ' The heading lines are built before searching, but they are printed only when at least
        ' one line is found.
        AuxTexto += PAFNFCe.MontaLinha("CONFERENCIA DE MESA", False, True, True, True)
        AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
        AuxTexto += PAFNFCe.MontaLinha("AGUARDE A EMISSÃO DO CUPOM FISCAL", False, True, True, True)
        AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)

        Dim idx As Integer

        ' Pass 0 reads active lines from Comanda and pass 1 reads cancelled lines from
        ' ComandaCancelada, both through ConsultaComanda into the same recordset.
        For idx = 0 To 1
            ConsultaComanda(tblComanda, idx, byComanda, byMesa)

            If Not tblComanda.EOF Then
                lbEncontrado = True
                If idx = 0 Then
                    ' The table and column headers are written only in pass 0, so a slip with only
                    ' cancelled lines has no such headers.
                    AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo("MESA: " & tblComanda.Fields("Mesa"), 24, "T") & glCommander.CFixo("COMANDA: " & tblComanda.Fields("Comanda"), 24, "N"), False, True, True, True)
                    AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
                    AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo("Qt", 4, "T") & glCommander.CFixo("Produto", 41, "T") & glCommander.CFixo("Valor Un", 9, "N") & glCommander.CFixo("Total", 10, "N"), True, False, True, True)
                    AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
                End If
                Do While Not tblComanda.EOF
                    If idx = 0 Then
                        ' Line total is unit value times quantity, and the unit value already
                        ' includes add-ons: price 10, add-ons summing 2 and quantity 2 give a unit
                        ' value of 14 and a total of 28.
                        AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo(tblComanda.Fields("Quantidade") & " x " & tblComanda.Fields("Item"), 45, "T") & glCommander.CFixo("R$" & Format(tblComanda.Fields("ValorUnitario"), "0.00"), 9, "N") & glCommander.CFixo("R$" & Format(tblComanda.Fields("ValorUnitario") * tblComanda.Fields("Quantidade"), "0.00"), 10, "N"), True, False, True, False)
                        If tblComanda.Fields("TransferidoDescricao") <> "" Then
                            AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo(tblComanda.Fields("TransferidoDescricao"), 64, "N"), True, True, True, False)
                        End If
                        ' Only active lines add to AuxTotal.
                        AuxTotal += tblComanda.Fields("ValorUnitario") * tblComanda.Fields("Quantidade")
                    Else
                        AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo(tblComanda.Fields("Quantidade") & " x " & tblComanda.Fields("Item"), 44, "T") & glCommander.CFixo("R$-" & Format(tblComanda.Fields("ValorUnitario"), "0.00"), 10, "N") & glCommander.CFixo("R$-" & Format(tblComanda.Fields("ValorUnitario") * tblComanda.Fields("Quantidade"), "0.00"), 10, "N"), True, False, True, False)
                        ' Each cancelled row looks up its transfer text with its own query, keyed
                        ' by ControleComanda.
                        Open("SELECT Isnull(' [ Transf. da Mesa ' + Convert(varchar, MesaOrigem) + ' Comanda ' + Convert(varchar, ComandaOrigem) + ' ]', '') as TransferidoDescricao From ComandaTransferencia Where ComandaTransferencia.ControleComanda = " & tblComanda.Fields("ControleComanda"), tblTransferencia, "ComandaTransferencia")
                        If Not tblTransferencia.EOF Then
                            AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo(tblTransferencia.Fields("TransferidoDescricao"), 64, "N"), True, True, True, False)
                        End If
                        AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo("[ CANCELADO ]", 32, "T"), False, True, True, False)
                    End If
                    tblComanda.MoveNext()
                Loop
            End If
        Next

        AuxTexto += PAFNFCe.MontaLinhaDivisoria(False, False)
        ' The total covers active lines only and is printed only when something was found.
        AuxTexto += PAFNFCe.MontaLinha(glCommander.CFixo("TOTAL: ", 7, "T") & glCommander.CFixo("R$ " & Format(AuxTotal, "0.00"), 41, "N"), False, True, True, True)

        If lbEncontrado Then
            ImprimirTextoBinario(AuxTexto, True)
        Else
            MsgBox("Comanda/Mesa não encontrada.", MsgBoxStyle.Information, "Mensagem")
        End If
    End Sub
    ''' <summary>
    ''' Builds and opens the item query for ConferenciaDeComandaMesa into byTbl. With byCancelado 1
    ''' it reads ComandaCancelada, adds Cancelado 1 and ControleComanda, and keeps only lines
    ''' changed after the latest ComandaHistorico date of the selected table or comanda, or after
    ''' the fixed early default when none exists. With 0 it reads Comanda. byMesa and byComanda
    ''' filter only when greater than 0.
    ''' </summary>
    Private Sub ConsultaComanda(ByVal byTbl As Recordset, ByVal byCancelado As Integer, Optional ByVal byComanda As Integer = 0, Optional ByVal byMesa As Integer = 0)
        Dim sSQL As String
        Dim sSQLObservacao As String

        '********** SQL para o codigo da OBSERVACAO **********
        sSQLObservacao = "isnull((select stuff(( select ', ' + Case When ISnull(ComandaItemObservacao.Tipo, 0) = 1 then Convert(nvarchar(20), Convert(int, ISnull(ComandaItemObservacao.Qtde, 0))) + ' x ' + touchObservacao.Nome else touchObservacao.Nome end "
        sSQLObservacao += "from Comanda C "
        sSQLObservacao += "Left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        sSQLObservacao += "left Join TouchObservacao on TouchObservacao.Codigo = ComandaItemObservacao.ObservacaoCodigo "
        sSQLObservacao += "where C.Controle = Comanda.Controle "
        sSQLObservacao += "for xml path ('') ), 1, 2, '')), '') "

        '********** SQL para a PARTE 1 **********
        sSQL = "select Produto.Nome as Item, "
        ' A line moved from another table gets a text naming the origin table and comanda; other
        ' lines get ''.
        sSQL += "Isnull((select ' [ Transf. da Mesa ' + Convert(varchar, ComandaTransferencia.MesaOrigem) + ' Comanda ' + Convert(varchar, ComandaTransferencia.ComandaOrigem) + ' ]' from ComandaTransferencia Where ComandaTransferencia.ControleComanda = Comanda.Controle), '') AS TransferidoDescricao, "
        sSQL += "Comanda.Controle, Comanda.Mesa, Comanda.Comanda, Comanda.Produto, Convert(float,Comanda.Quantidade) as Quantidade, "
        sSQL += "((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0)),0) * Comanda.Quantidade) + Comanda.valorunitario) as ValorUnitario, "
        ' ValorTotal counts only the unpaid quantity. Quantity 3 with 1 paid, price 10, and one
        ' add-on of 1.5 with Qtde 1 give (1.5 × 2) + (2 × 10) = 23.
        sSQL += "((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0) * Isnull(ComandaItemObservacao.Qtde, 0)),0) * (Quantidade - QuantidadePaga)) + ((quantidade - QuantidadePaga) * valorunitario)) as ValorTotal, "
        sSQL += "Comanda.Data, case isnull(Comanda.Observacao,'') when '' then '' else CHAR(13)+CHAR(10) + Comanda.Observacao end as Observacao, "
        sSQL += "case " & sSQLObservacao & " when '' then '' else CHAR(13)+CHAR(10) + " & sSQLObservacao & " end as Adicionais, "

        '********** SQL para a PARTE 2 **********
        If byCancelado = 1 Then
            sSQL += "1 as Cancelado, Comanda.ControleComanda "
            sSQL += "from ComandaCancelada Comanda "
        Else
            sSQL += "0 as Cancelado "
            sSQL += "from Comanda "
        End If
        sSQL += "inner Join Produto on Produto.Codigo = Comanda.Produto "
        sSQL += "left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        '********** SQL para a PARTE 3 **********
        If byCancelado = 1 Then
            sSQL += "Where Comanda.DataAlt > (select Isnull(MAX(data), '1900-01-01') from ComandaHistorico CH where 1 = 1 "
            If byMesa > 0 Then
                sSQL += "AND CH.Mesa = " & byMesa
            End If
            If byComanda > 0 Then
                sSQL += "AND CH.Comanda = " & byComanda
            End If
            sSQL += " ) "
        Else
            sSQL += "where 1 = 1 "
        End If

        '********** SQL para a PARTE 4 **********
        If byMesa > 0 Then
            sSQL += "AND Comanda.Mesa = " & byMesa & " "
        End If

        If byComanda > 0 Then
            sSQL += "AND Comanda.Comanda = " & byComanda & " "
        End If

        '********** SQL para a PARTE 5 **********
        sSQL += "group by Comanda.Controle, Produto.Nome, Comanda.Comanda, Comanda.Mesa, Comanda.Produto, Comanda.Quantidade, Comanda.ValorUnitario, Comanda.Data, Comanda.Observacao, Comanda.QuantidadePaga "

        '********** SQL para a PARTE 6 **********
        If byCancelado = 1 Then
            ' ControleComanda is selected only for cancelled lines, so it joins the GROUP BY only
            ' then.
            sSQL += ", Comanda.ControleComanda "
        End If

        '********** SQL para a PARTE 7 **********
        sSQL += "Order By Comanda.Mesa, Comanda.Comanda, Comanda.Data, Comanda.Controle "

        Open(sSQL, byTbl, "Comanda")
    End Sub

    ''' <summary>
    ''' Wraps a generated text in a signed XML document and saves it as .xml. The text is stored as
    ''' Base64 of its UTF-8 bytes, so line breaks and characters special in XML pass through
    ''' unchanged.
    ''' </summary>
    Public Sub GeraXML(ByVal byArquivo As String, ByVal byConteudo As String, ByVal byCaminho As String, ByVal byTblFilial As Recordset)
        Dim vXml, nroArquivo As String
        Dim oDocNFE As XmlDocument


        nroArquivo = "" : vXml = ""

        'CONVERTE CONTEUDO TXT PARA BASE 64
        byConteudo = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(byConteudo))


        ' The file name selects the arquivo number; any other name leaves nroArquivo empty.
        Select Case byArquivo
            Case "RegistrosPAFNFCe"
                nroArquivo = "I"
            Case "VendasIdentificadas"
                nroArquivo = "II"
            Case "RequisicoesExternas"
                nroArquivo = "III"
        End Select

        vXml = "<menuFiscal xmlns=""http://www.sef.sc.gov.br/nfce"">"
        ' The hora and data attributes come from Now, formatted as HHmmss and ddMMyyyy.
        vXml += "<arquivo arqSist='PAF-NFC-e interno' arqBD='Banco de dados interno' hora='" + Format(Now(), "HHmmss") + "' data='" + Format(Now(), "ddMMyyyy") + "' nroArquivo='" & nroArquivo & "'>" & byConteudo & "</arquivo>"
        vXml += "</menuFiscal>"

        'INFO PARA ASSINATURA
        oDocNFE = New XmlDocument()
        ' LoadXml parses the built string, and AssinarXML then appends the signature to its root
        ' element in place.
        oDocNFE.LoadXml(vXml)
        AssinarXML(byTblFilial, "xmlns", oDocNFE)
        SalvarTXT(oDocNFE.OuterXml, byArquivo, byCaminho, ".xml")
    End Sub
    ''' <summary>
    ''' Signs the whole document with the branch certificate as an enveloped XML signature. Throws
    ''' when no certificate is found or when the certificate has no private key.
    ''' </summary>
    Private Sub AssinarXML(ByVal bytblFilial As Recordset, ByVal byChave As String, ByRef oDocNFE As XmlDocument)

        Dim caCert As System.Security.Cryptography.X509Certificates.X509Certificate2

        caCert = ObterCertificado(bytblFilial.Fields("CertificadoBase64"), bytblFilial.Fields("Certificado"), bytblFilial.Fields("CertificadoSenha"),
                                  bytblFilial.Fields("CertificadoA3"), bytblFilial.Fields("CertificadoA3Senha"))

        If caCert Is Nothing Then
            Throw New Exception("Certificado Digital não encontrado")
        End If

        If Not caCert.HasPrivateKey Then
            Throw New Exception("Certificado Digital deve possuir chave privada.")
        End If

        Dim Reference As New System.Security.Cryptography.Xml.Reference()
        ' An empty Uri makes the reference cover the entire document.
        Reference.Uri = ""

        'Add an enveloped transformation to the reference
        Reference.AddTransform(New System.Security.Cryptography.Xml.XmlDsigEnvelopedSignatureTransform())
        ' Combined with the enveloped transform added before it, this leaves the Signature element
        ' appended later out of the digest; C14N canonicalization fixes the byte form before
        ' hashing.
        Reference.AddTransform(New System.Security.Cryptography.Xml.XmlDsigC14NTransform())

        'Create a signedXml object.
        Dim signedXml As New System.Security.Cryptography.Xml.SignedXml(oDocNFE)

        'Add the key to the signedXml document.
        signedXml.SigningKey = caCert.PrivateKey

        'Add the reference to the signedXml document.
        signedXml.AddReference(Reference)

        'Compute the signature.
        signedXml.ComputeSignature()

        Dim keyInfo As New System.Security.Cryptography.Xml.KeyInfo()
        ' KeyInfo is attached after ComputeSignature because it lies outside SignedInfo, so it
        ' does not change the signature; it lets a verifier find the certificate.
        keyInfo.AddClause(New System.Security.Cryptography.Xml.KeyInfoX509Data(caCert))
        signedXml.KeyInfo = keyInfo

        'Get the XML representation of the signature and save
        'it to an XmlElement object.
        Dim xmlDigitalSignature As System.Xml.XmlElement
        ' GetXml returns an element that belongs to a different XmlDocument, so ImportNode is
        ' needed before it can be appended to oDocNFE.
        xmlDigitalSignature = signedXml.GetXml()

        'Append the element to the XML document.
        oDocNFE.DocumentElement.AppendChild(oDocNFE.ImportNode(xmlDigitalSignature, True))

    End Sub
    ''' <summary>
    ''' Returns the signing certificate. A non-blank A3 subject takes priority and is looked up in
    ''' the user store. Otherwise the A1 bytes come from CertificadoBase64 when it is neither DBNull
    ''' nor empty, or else from the Certificado text encoded with Encoding.Default. Empty bytes,
    ''' such as from a NULL Base64 column with an empty Certificado, throw before the certificate is
    ''' built.
    ''' </summary>
    Private Function ObterCertificado(byCertificadoBase64 As Object, byCertificado As String, bySenha As String,
                                                    byCertificadoA3 As String, byCertificadoA3Senha As String) As System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim oCertificado As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim vCertificado As Byte()

        vCertificado = System.Text.Encoding.Default.GetBytes(byCertificado)

        'SE A CHAVE FOR A3
        If Trim(byCertificadoA3) <> "" Then
            oCertificado = obterCertificadoRepositorio(byCertificadoA3)
            ' The A3 path returns here even when nothing matched, and AssinarXML then raises the
            ' missing-certificate error.
            Return oCertificado 'SE FOR A3 DEVE RETORNAR NESTE MOMENTO
        End If

        If Not IsDBNull(byCertificadoBase64) Then
            If byCertificadoBase64 <> "" Then
                ' Convert.FromBase64String throws FormatException on text that is not valid
                ' Base64.
                vCertificado = Convert.FromBase64String(byCertificadoBase64)
            Else
                vCertificado = System.Text.Encoding.Default.GetBytes(byCertificado)
            End If
        Else
            vCertificado = System.Text.Encoding.Default.GetBytes(byCertificado)
        End If

        If IsNothing(vCertificado) Then
            Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
        End If

        If vCertificado.Length = 0 Then
            Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
        End If

        'SE A CHAVE FOR A1

        oCertificado = New System.Security.Cryptography.X509Certificates.X509Certificate2(vCertificado, bySenha)

        Return oCertificado
    End Function

    ''' <summary>
    ''' Scans the CurrentUser My store for the first certificate whose Subject, the full
    ''' distinguished name, equals the given text; Option Compare Text makes the match
    ''' case-insensitive. Returns Nothing when none matches. OpenExistingOnly makes Open throw if
    ''' the store does not exist, and Finally closes the store either way.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim oCertificado As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
        Dim store As New System.Security.Cryptography.X509Certificates.X509Store("My", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
        Dim oenum As System.Security.Cryptography.X509Certificates.X509Certificate2Enumerator

        Try
            store.Open(Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
            Dim oCertColl As System.Security.Cryptography.X509Certificates.X509Certificate2Collection = store.Certificates
            oenum = oCertColl.GetEnumerator()

            While oenum.MoveNext()
                ' Procura pelo subject do certificado
                If oenum.Current.Subject = sCertificadoSubject Then
                    oCertificado = oenum.Current
                    Exit While
                End If
            End While

        Finally
            store.Close()
        End Try

        Return oCertificado

    End Function
    ''' <summary>
    ''' Produces a hex text: the 32-character MD5 hex of the input is taken as UTF-16 bytes,
    ''' encrypted by CriptoRSA with the public half of the container key, and returned as uppercase
    ''' hex without dashes. PKCS#1 v1.5 padding is random, so the same input gives a different
    ''' result on each call, and reading it back needs the container's private key.
    ''' </summary>
    Private Function AssinarDoc(ByVal byTextoAssinar As String) As String
        Dim MyBytes As Byte()

        Dim MyUTF16 As New System.Text.UnicodeEncoding

        'Aplicando a criptografia

        byTextoAssinar = GeraMD5(byTextoAssinar)

        ' UTF-16 uses two bytes per character, so the 32 hex characters become 64 bytes.
        MyBytes = MyUTF16.GetBytes(byTextoAssinar)

        MyBytes = CriptoRSA(MyBytes)

        'Gera o Array de Bytes com a ChaveHash

        Return BitConverter.ToString(MyBytes).Replace("-", "")

    End Function
    ''' <summary>
    ''' Gera o hash em MD5
    ''' </summary>
    ''' <param name="byTexto"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GeraMD5(ByVal byTexto As String) As [String]
        ' Vetor de bytes para armazenar a chave MD5
        Dim bytes As Byte()
        ' Gera uma nova instância da classe MD5
        Using md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            ' Gera a chave em MD5 para o texto
            bytes = md5Hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(byTexto))
        End Using

        ' BitConverter writes uppercase hex pairs separated by dashes; removing the dashes leaves
        ' 32 characters for the 16-byte MD5.
        Return Replace(ByteArrayToHexString(bytes), "-", "")
    End Function

    Private Shared Function ByteArrayToHexString(ByVal array As Byte()) As String
        ' Bytes 10 and 255 give "0A-FF".
        Return BitConverter.ToString(array)
    End Function

    ''' <summary>
    ''' Opens the named container, which creates and stores a key pair on first use, then exports
    ''' only the public parameters. RSACifra imports them into a fresh provider, so this encryption
    ''' never uses the private key, and isOAEP False selects PKCS#1 v1.5 padding.
    ''' </summary>
    Private Function CriptoRSA(ByVal dataToEncrypt() As Byte) As Byte()

        Dim cspParams As New System.Security.Cryptography.CspParameters
        cspParams.KeyContainerName = fNomeContainer

        ' Cria uma instância RSAParameter e carrega com os Cpsparams (nome do Container)
        Dim rsaKey As New System.Security.Cryptography.RSACryptoServiceProvider(cspParams)

        Return RSACifra(dataToEncrypt, rsaKey.ExportParameters(False), False)


    End Function

    ''' <summary>
    ''' Cifra o array de bytes baseado no RSAInfo. Para resolver o limitante de tamanho
    ''' do RSA, esse método deve ser utilizado apenas para cifrar o conteúdo de chave
    ''' simétrica.
    ''' </summary>
    ''' <param name="byteCifrado">Informação a ser cifrada</param>
    ''' <param name="RSAInfo">Chave pública RSA</param>
    ''' <param name="isOAEP">Garante independência de plataforma</param>
    ''' <returns>Array com os bytes da informação cifrada</returns>
    ''' <remarks>Excessão lançada quando a informação a ser criptografada excede o
    ''' limite de tamanho permitido pelo RSA</remarks>
    ''' <example>
    ''' byte[] dadosCifrados = RSACifra(byte[] cabecalhoCifrado, RSAParameters, Boolean)
    ''' </example>
    Public Shared Function RSACifra(ByVal byteCifrado As Byte(), ByVal RSAInfo As System.Security.Cryptography.RSAParameters, ByVal isOAEP As Boolean) As Byte()
        ' The key limits the input: with PKCS#1 v1.5 the data can be at most the modulus size
        ' minus 11 bytes, so 117 bytes for a 1024-bit key. A CryptographicException is rethrown as
        ' a plain Exception that carries only its message.
        Try
            Dim encryptedData() As Byte

            Using RSA As New System.Security.Cryptography.RSACryptoServiceProvider()
                'Importando os parâmetros da chave para a classe RSA
                RSA.ImportParameters(RSAInfo)

                'Cifra o array de bytes
                encryptedData = RSA.Encrypt(byteCifrado, isOAEP)
            End Using

            Return encryptedData
        Catch e As System.Security.Cryptography.CryptographicException
            Throw New Exception(e.Message)
        End Try
    End Function


    ''' <summary>
    ''' Decifra o array de bytes com base na chave privada representada em RSAInfo.
    ''' </summary>
    ''' <param name="byteDecifrado">Byte decifrado</param>
    ''' <param name="RSAInfo">Chave privada digital</param>
    ''' <param name="isOAEP">Garante independência de plataforma</param>
    ''' <returns>Array com os n bytes da informação decifrada</returns>
    ''' <remarks>Excessão lançada quando o buffer decifrado é maior que RSA.KeySize - 384</remarks>
    ''' <example>
    ''' byte[] DadosDecifrados = RSADecifra(byte[] DadosCifrados, RSAParameters, Boolean)
    ''' </example>
    Public Shared Function RSADecifra(ByVal byteDecifrado As Byte(), ByVal RSAInfo As System.Security.Cryptography.RSAParameters, ByVal isOAEP As Boolean) As Byte()
        ' RSAInfo must hold the private parameters, and isOAEP must match the padding used when
        ' encrypting, or Decrypt throws; that exception is rethrown as a plain Exception with its
        ' message.
        Try
            Dim decryptedData() As Byte

            Using RSA As New System.Security.Cryptography.RSACryptoServiceProvider()
                'Importando os parâmetros da chave para a classe RSA
                RSA.ImportParameters(RSAInfo)

                'Decifra o array de bytes
                decryptedData = RSA.Decrypt(byteDecifrado, isOAEP)
            End Using

            Return decryptedData
        Catch e As System.Security.Cryptography.CryptographicException
            Throw New Exception(e.Message)
        End Try
    End Function

    ''' <summary>
    ''' The file name is byCaminho, then the name, a ddMMyyyyHHmmss stamp from Now, and the
    ''' extension, so byCaminho must end with a separator. If that name already exists, a message
    ''' box appears and nothing is written; no error is raised.
    ''' </summary>
    Private Sub SalvarTXT(ByVal byTexto As String, ByVal byNomeArquivo As String, ByVal byCaminho As String, Optional ByVal byExtensao As String = ".txt")

        byCaminho = byCaminho & byNomeArquivo & Format(Now, "ddMMyyyyHHmmss") & byExtensao
        If Not System.IO.File.Exists(byCaminho) Then
            Using fs As System.IO.FileStream = System.IO.File.Create(byCaminho)
                ' UTF8Encoding.GetBytes never adds a byte order mark, so the file holds only the
                ' encoded text regardless of the constructor flag.
                Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes(byTexto)
                fs.Write(info, 0, info.Length)
            End Using
        Else
            Windows.Forms.MessageBox.Show("Ja existe um arquivo " & Right(byExtensao, 3) & " com esse nome ", "Erro salvando arquivo", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Checks and normalizes a comma list of product codes before it goes into an SQL IN list. Each
    ''' item must parse as a Long in the invariant culture, with surrounding spaces and a leading
    ''' sign allowed, or an ArgumentException names it. "007, 12" becomes "7, 12", and an empty
    ''' item, as in "5,", throws, so the result holds only integer literals.
    ''' </summary>
    Private Shared Function ListaCodigos(ByVal byLista As String) As String
        Dim lsCodigos As New System.Collections.Generic.List(Of String)
        For Each lsItem As String In byLista.Split(","c)
            Dim lnCodigo As Long
            If Not Long.TryParse(lsItem, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, lnCodigo) Then
                Throw New ArgumentException("Código de produto inválido: " & lsItem)
            End If
            lsCodigos.Add(lnCodigo.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return String.Join(", ", lsCodigos)
    End Function
    ''' <summary>
    ''' Appends two SELECTs to bySql and returns the whole text, which the caller wraps in a derived
    ''' table. The first reads open lines from Comanda, with ValorTotal on the unpaid quantity. The
    ''' second reads cancelled lines from ComandaCancelada with ValorTotal 0, only where a live
    ''' Comanda row of the same table and comanda exists and the line is newer than that table's
    ''' latest history entry.
    ''' </summary>
    Private Function SelectComandas(ByVal bySql As String) As String
        '********** SQL para a PARTE 1 **********

        bySql += " select (Select Min(MinData) From ((Select Min(ComandaAUX.Data) as MinData from Comanda ComandaAUX Where Comanda.Comanda = ComandaAUX.Comanda and Comanda.Mesa = ComandaAUX.Mesa) union (Select Min(ComandaTransferenciaAUX.Data) as MinData from ComandaTransferencia ComandaTransferenciaAUX Where Comanda.Comanda = ComandaTransferenciaAUX.Comanda and Comanda.Mesa = ComandaTransferenciaAUX.Mesa) Union (Select Max(ComandaHistoricoAUX.Data) as MinData from ComandaHistorico ComandaHistoricoAUX Where Comanda.Comanda = ComandaHistoricoAUX.Comanda and Comanda.Mesa = ComandaHistoricoAUX.Mesa and Comanda.Data > ComandaHistoricoAUX.DataAlt)) T) AS DataHoraAbertura, Data,"
        ' NumeroMesa uses Mesa when it is not zero and Comanda otherwise, the same rule as in
        ' RelMesaComandaAberta.
        bySql += " Produto.Nome, CASE WHEN Comanda.Mesa <> 0 THEN Comanda.Mesa ELSE Comanda.Comanda END NumeroMesa, Comanda.Produto, CONVERT(FLOAT, Comanda.Quantidade) as Quantidade, ((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0)),0) * Comanda.Quantidade) + Comanda.valorunitario) as ValorUnitario, Produto.Unidade,"
        bySql += " ((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0) * Isnull(ComandaItemObservacao.Qtde, 0)),0) * (Quantidade - QuantidadePaga)) + ((quantidade - QuantidadePaga) * valorunitario)) AS ValorTotal"
        bySql += " from Comanda  "
        bySql += " inner Join Produto on Produto.Codigo = Comanda.Produto  "
        bySql += " left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = Comanda.Controle "
        bySql += " GROUP BY Comanda.Comanda, Comanda.Mesa, Comanda.Data, Comanda.Produto, Comanda.Quantidade, Produto.Nome, Produto.Unidade, Comanda.QuantidadePaga, Comanda.ValorUnitario "

        ' UNION, unlike UNION ALL, merges lines that are identical in every selected column.
        bySql += " UNION"

        '********** SQL para a PARTE 2 **********
        bySql += " select "
        bySql += " (Select Min(MinData) From ((Select Min(ComandaAUX.Data) as MinData from ComandaCancelada ComandaAUX Where ComandaCancelada.Comanda = ComandaAUX.Comanda and ComandaCancelada.Mesa = ComandaAUX.Mesa) union (Select Min(ComandaTransferenciaAUX.Data) as MinData from ComandaTransferencia ComandaTransferenciaAUX Where ComandaCancelada.Comanda = ComandaTransferenciaAUX.Comanda and ComandaCancelada.Mesa = ComandaTransferenciaAUX.Mesa) Union (Select Max(ComandaHistoricoAUX.Data) as MinData from ComandaHistorico ComandaHistoricoAUX Where ComandaCancelada.Comanda = ComandaHistoricoAUX.Comanda and ComandaCancelada.Mesa = ComandaHistoricoAUX.Mesa and ComandaCancelada.Data > ComandaHistoricoAUX.DataAlt)) T) as DataHoraAbertura, Data,"
        bySql += " Produto.Nome as Item, CASE WHEN ComandaCancelada.Mesa <> 0 THEN ComandaCancelada.Mesa ELSE ComandaCancelada.Comanda END NumeroMesa, ComandaCancelada.Produto, CONVERT(FLOAT,ComandaCancelada.Quantidade) as Quantidade, ((ISNULL(SUM(Isnull(ComandaItemObservacao.ValorSomSub, 0)),0) * ComandaCancelada.Quantidade) + ComandaCancelada.valorunitario) as ValorUnitario, Produto.Unidade,"
        ' Cancelled lines add nothing to a number's total in S2.
        bySql += " 0 AS ValorTotal"
        bySql += " from ComandaCancelada"
        bySql += " inner Join Produto on Produto.Codigo = ComandaCancelada.Produto  "
        bySql += " left Join ComandaItemObservacao on ComandaItemObservacao.ControleComanda = ComandaCancelada.Controle  "
        '-- Para filtrar somente Comandas de Mesas Abertas
        bySql += " Where ComandaCancelada.Data > (select Isnull(MAX(data), '1900-01-01') from ComandaHistorico CH where 1 = 1 AND CH.Mesa = ComandaCancelada.Mesa) AND EXISTS (SELECT 1 FROM Comanda WHERE Comanda.Mesa = ComandaCancelada.Mesa AND Comanda.Comanda = ComandaCancelada.Comanda) "
        '********** SQL para a PARTE 3 **********
        bySql += " GROUP BY ComandaCancelada.Comanda, ComandaCancelada.Mesa, ComandaCancelada.Data, ComandaCancelada.Produto, ComandaCancelada.Quantidade, Produto.Nome, Produto.Unidade, ComandaCancelada.QuantidadePaga, ComandaCancelada.ValorUnitario "

        Return bySql
    End Function
End Class
