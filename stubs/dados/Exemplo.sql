-- Dados de exemplo do banco stand-in, lidos em GERAL.db com CUPOMSMART e CRP0001 anexados. As
-- datas são relativas ao dia em que o banco é criado: ontem e hoje há vendas e mesas abertas.
INSERT INTO CRP0001.Filial (Codigo, RazaoSocial, Documento, IE, IM, CertificadoBase64, Certificado, CertificadoSenha, CertificadoA3, CertificadoA3Senha)
VALUES (1, 'RESTAURANTE EXEMPLO LTDA', '11.444.777/0001-61', '123.456.789.110', '98765', '', '', '', '', '');
INSERT INTO Empresa VALUES (1);
INSERT INTO PDVTerminal VALUES (1, 1);

INSERT INTO Aliquota VALUES (1, 0, 1, 'T', 18), (2, 0, 1, 'F', 0), (3, 0, 1, 'I', 0);
INSERT INTO Produto VALUES
 (1, 'REFRIGERANTE LATA 350ML', '0300700', '22021000', 'UN', 0, 1, 6.5),
 (2, 'X-BURGUER', '', '21069090', 'UN', 0, 2, 25.9),
 (3, 'AGUA MINERAL 500ML', '0300200', '22011000', 'UN', 0, 3, 4),
 (12, 'CERVEJA LONG NECK', '0302100', '22030000', 'UN', 0, 1, 12),
 (15, 'PORCAO DE BATATA', '', '20052000', 'PC', 1, 2, 32);
INSERT INTO CondicoesPgto VALUES (1, 'DINHEIRO'), (2, 'CARTAO CREDITO'), (3, 'PIX');
INSERT INTO Forcli VALUES (1, 'JOAO DA SILVA', '529.982.247-25'), (2, 'EMPRESA CLIENTE LTDA', '11.222.333/0001-81');
INSERT INTO OperacoesFiscais VALUES (1, 'VENDA', 0), (2, 'REMESSA EM BONIFICACAO', 9), (3, 'COMPRA', 1);

-- Compra (entrada no estoque), vendas NFC-e normal e em contingência, bonificação, NF-e e pedidos.
INSERT INTO Movimento (Controle, Filial, Data, Natureza, Forcli, DocumentoECF, Pedido, Origem, Nivel, ValorNota, ValorDesconto, ValorAcrescimo, ValorOutros) VALUES
 (100, 1, date('now', 'localtime', '-10 days'), 3, NULL, '', 0, 0, 0, 1000, 0, 0, 0),
 (101, 1, date('now', 'localtime', '-1 day'), 1, NULL, '529.982.247-25', 0, 0, 0, 38.4, 0, 0, 0),
 (102, 1, date('now', 'localtime', '-1 day'), 1, NULL, '', 0, 0, 0, 61, 0, 1, 0),
 (103, 1, date('now', 'localtime'), 1, 2, '', 0, 0, 0, 120, 0, 0, 0),
 (104, 1, date('now', 'localtime', '-1 day'), 2, NULL, '529.982.247-25', 0, 0, 0, 6.5, 0, 0, 0),
 (105, 1, date('now', 'localtime'), 1, NULL, '', 501, 1, 0, 25.9, 0, 0, 0),
 (106, 1, date('now', 'localtime'), 1, NULL, '', 502, 22, 0, 44.9, 0, 0, 0);
INSERT INTO MovimentoNFE VALUES
 (101, 1, date('now', 'localtime', '-1 day'), 65, 1001, 1, '35261211444777000161650010000010011000010010', 1, 3, 0),
 (102, 1, date('now', 'localtime', '-1 day'), 65, 1002, 1, '35261211444777000161650010000010029000010029', 9, 4, 0),
 (103, 1, date('now', 'localtime'), 55, 5001, 2, '35261211444777000161550020000050011000050011', 1, 3, 0),
 (104, 1, date('now', 'localtime', '-1 day'), 65, 1003, 1, '35261211444777000161650010000010031000010031', 1, 3, 0);
INSERT INTO MovimentoCondicaoPgto VALUES (101, 1, 38.4), (102, 2, 40), (102, 3, 21), (103, 3, 120), (104, 1, 6.5);
INSERT INTO MovimentoItem VALUES
 (100, 1, 1, 48, 'UN', 5, 0, 0, 240, 1, 18, 0), (100, 2, 2, 10, 'UN', 20, 0, 0, 200, 2, 0, 0),
 (100, 3, 3, 24, 'UN', 3, 0, 0, 72, 3, 0, 0), (100, 4, 12, 24, 'UN', 10, 0, 0, 240, 1, 18, 0),
 (101, 1, 1, 2, 'UN', 6.5, 0, 0, 13, 1, 18, 0), (101, 2, 2, 1, 'UN', 25.9, 0.5, 0, 25.4, 2, 0, 0),
 (102, 1, 12, 2, 'UN', 12, 0, 0, 24, 1, 18, 0), (102, 2, 3, 1, 'UN', 4, 0, 0, 4, 3, 0, 0),
 (102, 3, 15, 1, 'PC', 32, 0, 1, 33, 2, 0, 0),
 (103, 1, 12, 10, 'UN', 12, 0, 0, 120, 1, 18, 0),
 (104, 1, 1, 1, 'UN', 6.5, 0, 0, 6.5, 1, 18, 0);
INSERT INTO PedidoPocketPC VALUES (105), (106);

INSERT INTO CUPOMSMART.Movimento (Controle, Filial, Data, Natureza, Forcli, DocumentoECF, Pedido, Origem, Nivel, ValorNota, ValorDesconto, ValorAcrescimo, ValorOutros) VALUES
 (1, 1, date('now', 'localtime', '-1 day'), 1, NULL, '11.222.333/0001-81', 0, 0, 0, 13, 0, 0, 0);
INSERT INTO CUPOMSMART.MovimentoNFE VALUES (1, 1, date('now', 'localtime', '-1 day'), 65, 2001, 3, '35261211444777000161650030000020011000020011', 1, 3, 0);
INSERT INTO CUPOMSMART.MovimentoCondicaoPgto VALUES (1, 3, 13);
INSERT INTO CUPOMSMART.MovimentoItem VALUES (1, 1, 1, 2, 'UN', 6.5, 0, 0, 13, 1, 18, 0);

-- Mesa 5 com duas comandas (uma veio transferida da mesa 7) e um item cancelado; a comanda 30
-- está aberta sem mesa.
INSERT INTO TouchObservacao VALUES (1, 'CHEDDAR EXTRA'), (2, 'SEM CEBOLA');
INSERT INTO TouchSetorProduto VALUES (1, 1), (12, 1), (15, 2);
INSERT INTO Comanda VALUES
 (1, 10, 5, 12, 2, 0, 12, datetime('now', 'localtime', '-120 minutes'), ''),
 (2, 10, 5, 15, 1, 0, 32, datetime('now', 'localtime', '-90 minutes'), 'BEM PASSADA'),
 (3, 11, 5, 1, 3, 1, 6.5, datetime('now', 'localtime', '-60 minutes'), ''),
 (4, 30, 0, 2, 1, 0, 25.9, datetime('now', 'localtime', '-30 minutes'), '');
INSERT INTO ComandaItemObservacao VALUES (2, 1, 1, 2, 1.5), (4, 2, 0, 0, 0);
INSERT INTO ComandaTransferencia VALUES (1, 3, 11, 5, 20, 7, 1, 3, 6.5, datetime('now', 'localtime', '-150 minutes'), '');
INSERT INTO ComandaCancelada VALUES (1, 5, 10, 5, 3, 1, 0, 4, datetime('now', 'localtime', '-100 minutes'), datetime('now', 'localtime', '-80 minutes'), '');
INSERT INTO ComandaHistorico VALUES (99, 5, datetime('now', 'localtime', '-1 day'), datetime('now', 'localtime', '-1 day'));
