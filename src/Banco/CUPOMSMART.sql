-- Banco CUPOMSMART: as vendas que o PDV emitiu pelo cupom, nas mesmas tabelas de GERAL.
CREATE TABLE Movimento (Controle INTEGER PRIMARY KEY, Filial INTEGER, Data DATETIME, Natureza INTEGER, Forcli INTEGER, DocumentoECF TEXT, Pedido INTEGER, Origem INTEGER, Nivel INTEGER, ValorNota FLOAT, ValorDesconto FLOAT, ValorAcrescimo FLOAT, ValorOutros FLOAT);
CREATE TABLE MovimentoNFE (Controle INTEGER PRIMARY KEY, FilialNFe INTEGER, DataNFE DATETIME, ModeloNFE INTEGER, NotaNFE INTEGER, SerieNFE INTEGER, Chave TEXT, TpEmis INTEGER, Status INTEGER, StatusCancelar INTEGER);
CREATE TABLE MovimentoCondicaoPgto (ItemControle INTEGER, CondicaoPgto INTEGER, Valor FLOAT);
CREATE TABLE MovimentoItem (ItemControle INTEGER, Item INTEGER, Produto INTEGER, Quantidade FLOAT, UN TEXT, ValorUnitario FLOAT, ValorDesconto FLOAT, ValorOutrosItem FLOAT, TotalItem FLOAT, CodAliq INTEGER, AliqIcm FLOAT, AliqIssqn FLOAT);
