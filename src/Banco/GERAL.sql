-- Banco GERAL: cadastros, vendas do PDV, comandas e listas de pesquisa.
CREATE TABLE Empresa (Codigo INTEGER PRIMARY KEY);
CREATE TABLE PDVTerminal (Codigo INTEGER PRIMARY KEY, Filial INTEGER);
CREATE TABLE Aliquota (Codigo INTEGER, ClassificacaoAliquota INTEGER, Regiao INTEGER, Tributario TEXT, AliqVendaIntegral FLOAT);
CREATE TABLE Produto (Codigo INTEGER PRIMARY KEY, Nome TEXT, CodigoCEST TEXT, NCM TEXT, Unidade TEXT, Categoria INTEGER, Aliq INTEGER, EXPrecoVenda FLOAT);
CREATE TABLE CondicoesPgto (CODIGO INTEGER PRIMARY KEY, NOME TEXT);
CREATE TABLE Forcli (Codigo INTEGER PRIMARY KEY, Nome TEXT, Documento TEXT);
CREATE TABLE OperacoesFiscais (Codigo INTEGER PRIMARY KEY, Nome TEXT, TipoOperacao INTEGER);
CREATE TABLE Movimento (Controle INTEGER PRIMARY KEY, Filial INTEGER, Data DATETIME, Natureza INTEGER, Forcli INTEGER, DocumentoECF TEXT, Pedido INTEGER, Origem INTEGER, Nivel INTEGER, ValorNota FLOAT, ValorDesconto FLOAT, ValorAcrescimo FLOAT, ValorOutros FLOAT);
CREATE TABLE MovimentoNFE (Controle INTEGER PRIMARY KEY, FilialNFe INTEGER, DataNFE DATETIME, ModeloNFE INTEGER, NotaNFE INTEGER, SerieNFE INTEGER, Chave TEXT, TpEmis INTEGER, Status INTEGER, StatusCancelar INTEGER);
CREATE TABLE MovimentoCondicaoPgto (ItemControle INTEGER, CondicaoPgto INTEGER, Valor FLOAT);
CREATE TABLE MovimentoItem (ItemControle INTEGER, Item INTEGER, Produto INTEGER, Quantidade FLOAT, UN TEXT, ValorUnitario FLOAT, ValorDesconto FLOAT, ValorOutrosItem FLOAT, TotalItem FLOAT, CodAliq INTEGER, AliqIcm FLOAT, AliqIssqn FLOAT);
CREATE TABLE PedidoPocketPC (Controle INTEGER PRIMARY KEY);
CREATE TABLE PAFNFCeRequisicaoExterna (NumeroRequisicao INTEGER PRIMARY KEY, ControleMovimento INTEGER, Pedido INTEGER, Filial INTEGER, Origem TEXT, Valor FLOAT, DataAlteracao DATETIME, UsuarioAlteracao TEXT);
CREATE TABLE Comanda (Controle INTEGER PRIMARY KEY, Comanda INTEGER, Mesa INTEGER, Produto INTEGER, Quantidade FLOAT, QuantidadePaga FLOAT, ValorUnitario FLOAT, Data DATETIME, Observacao TEXT);
CREATE TABLE ComandaCancelada (Controle INTEGER PRIMARY KEY, ControleComanda INTEGER, Comanda INTEGER, Mesa INTEGER, Produto INTEGER, Quantidade FLOAT, QuantidadePaga FLOAT, ValorUnitario FLOAT, Data DATETIME, DataAlt DATETIME, Observacao TEXT);
CREATE TABLE ComandaTransferencia (Controle INTEGER PRIMARY KEY, ControleComanda INTEGER, Comanda INTEGER, Mesa INTEGER, ComandaOrigem INTEGER, MesaOrigem INTEGER, Produto INTEGER, Quantidade FLOAT, ValorUnitario FLOAT, Data DATETIME, Observacao TEXT);
CREATE TABLE ComandaHistorico (Comanda INTEGER, Mesa INTEGER, Data DATETIME, DataAlt DATETIME);
CREATE TABLE ComandaItemObservacao (ControleComanda INTEGER, ObservacaoCodigo INTEGER, Tipo INTEGER, Qtde FLOAT, ValorSomSub FLOAT);
CREATE TABLE TouchObservacao (Codigo INTEGER PRIMARY KEY, Nome TEXT);
CREATE TABLE TouchSetorProduto (Produto INTEGER, Setor INTEGER);
CREATE TABLE ListaPesquisa (Codigo INTEGER PRIMARY KEY, NomeLista TEXT, Titulo TEXT, Base TEXT, [From] TEXT, FromSQL TEXT, [Where] TEXT, WhereParam TEXT, [Group] TEXT, [Order] TEXT, PesquisarPor TEXT, nDigitosPesquisa INTEGER);
CREATE TABLE ListaPesquisaItem (Controle INTEGER PRIMARY KEY, CodigoLista INTEGER, Ordem INTEGER, Numero INTEGER, Decimais INTEGER, Descricao TEXT, Campo TEXT, Tamanho INTEGER);

-- As listas que o gerador de arquivos abre.
INSERT INTO ListaPesquisa VALUES (1, 'Produtos', 'Pesquisa de Produtos', 'GERAL', 'Produto', '', '', '', '', 'Nome', 'Nome', 0);
INSERT INTO ListaPesquisaItem VALUES (1, 1, 1, 1, 0, 'Código', 'Codigo', 80);
INSERT INTO ListaPesquisaItem VALUES (2, 1, 2, 2, 0, 'Nome', 'Nome', 300);
INSERT INTO ListaPesquisaItem VALUES (3, 1, 3, 3, 0, 'Unidade', 'Unidade', 60);
INSERT INTO ListaPesquisa VALUES (2, 'ComandaConsulta', 'Mesas Abertas', 'GERAL', 'Comanda', '', 'Mesa <> 0', '', 'Mesa', 'Mesa', 'Mesa', 0);
INSERT INTO ListaPesquisaItem VALUES (4, 2, 1, 1, 0, 'Mesa', 'Mesa', 80);
INSERT INTO ListaPesquisaItem VALUES (5, 2, 2, 2, 0, 'Itens', 'COUNT(*)', 80);
