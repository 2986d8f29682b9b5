-- jalneMex's screens opened by the host: the NF-e views of the billing notes
-- (TBL_NOTAS_FATURAMENTO, by CD_LANCAMENTO) that frm_Exportar_Nota_Paulista writes its file from
-- (record 20 the note, 30 its products, 40 its totals, 50 its transport, the instalments in its
-- observation), under the NF-e's own field names; the other notes' are in db/nota_paulista.sql.
-- prjPDV reads the billing note's company from the header view too.

-- The header: the series printed on the DANFE, number, issue date, exit date and time and the NF-e type
-- (tpNF 1: a billing note is a sale, an exit, as prjPDV writes it in its XML; NR_TIPO_NFE is its emission type).
CREATE VIEW SEL_NFE_FATURAMENTO_CABECALHO AS
SELECT b.*, s.NR_SERIE_DANFE AS serie, b.NR_DOCUMENTO AS nNF, b.DT_EMISSAO AS dEmi, b.DT_SAIDA::date + COALESCE(b.HR_SAIDA::time, '00:00') AS dSaiEnt,
  1 AS tpNF
FROM TBL_NOTAS_FATURAMENTO b
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF;
-- The issuer: the branch's entity, with the note's ST registration.
CREATE VIEW SEL_NFE_FATURAMENTO_EMITENTE AS
SELECT b.CD_LANCAMENTO, e.NR_CPFCNPJ AS CNPJ, e.DS_ENTIDADE AS xNome, e.NR_IE AS IE, b.NR_IE_ST AS IEST, e.NR_INSCMUNICIPAL AS IM
FROM TBL_NOTAS_FATURAMENTO b
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE;
-- The recipient: the note's customer, with its city, state and the country of its state
-- (TBL_ENDERECO_ESTADOS.CD_PAIS).
CREATE VIEW SEL_NFE_FATURAMENTO_DESTINATARIO AS
SELECT b.CD_LANCAMENTO, e.NR_CPFCNPJ AS CNPJ, e.DS_ENTIDADE AS xNome, e.DS_ENDERECO AS xLgr, e.NR_NUMERO AS nro,
  e.DS_COMPLEMENTO AS xCpl, e.DS_BAIRRO AS xBairro, c.DS_CIDADE AS xMun, c.DS_UF AS UF, e.NR_CEP AS CEP,
  p.DS_PAIS AS xPais, e.NR_TELEFONE AS fone, e.NR_IE AS IE
FROM TBL_NOTAS_FATURAMENTO b
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = b.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS u ON u.CD_ESTADO = c.CD_ESTADO
LEFT JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = u.CD_PAIS;
-- The products: the product's NCM without dots and origin, the item's tax situation and rates.
CREATE VIEW SEL_NFE_FATURAMENTO_PRODUTOS AS
SELECT i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL AS cProd, i.DS_MATERIAL AS xProd, REPLACE(m.CD_NCM, '.', '') AS NCM,
  i.DS_UNIDADE AS uCom, i.NR_QUANTIDADE AS qCom, i.VL_UNITARIO AS vUnCom, i.VL_TOTAL AS vProd, COALESCE(m.CD_ORIGEM, 0) AS orig,
  i.DS_SITTRIBUTARIA AS CST, i.AL_ICMS AS pICMS, i.AL_IPI AS pIPI, i.VL_IPI AS vIPI
FROM TBL_NOTAS_FATURAMENTO_ITENS i
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL;
-- A billing note's services (the export asks whether it has any).
CREATE VIEW SEL_NFE_FATURAMENTO_SERVICOS AS
SELECT s.* FROM TBL_NOTAS_FATURAMENTO_SERVICOS s;

-- The note's totals.
CREATE VIEW SEL_NFE_FATURAMENTO_TOTAIS_PRODUTOS AS
SELECT b.CD_LANCAMENTO, b.VL_BASE_ICMS AS vBC, b.VL_ICMS AS vICMS, b.VL_BASE_ICMS_SUBST AS vBCST, b.VL_ICMS_SUBST AS vST,
  b.VL_PRODUTOS AS vProd, b.VL_FRETE AS vFrete, b.VL_SEGURO AS vSeg, b.VL_DESCONTO AS vDesc, b.VL_IPI AS vIPI,
  b.VL_OUTRAS AS vOutro, b.VL_TOTAL AS vNF, b.VL_ICMS_TOTAL_FCP_UF_DEST AS vFCPUFDest
FROM TBL_NOTAS_FATURAMENTO b;
-- The transport: the freight mode, the carrier's entity and the volumes of the note. No table
-- holds a vehicle's state, and the billing note holds no volumes' numbering. A note without
-- weights weighs 0 (the export converts them to numbers).
CREATE VIEW SEL_NFE_FATURAMENTO_TRANSPORTE AS
SELECT b.CD_LANCAMENTO, b.CD_FRETE AS modFrete, t.NR_CPFCNPJ AS CNPJ, t.DS_ENTIDADE AS xNome, t.NR_IE AS IE,
  t.DS_ENDERECO AS xEnder, c.DS_CIDADE AS xMun, c.DS_UF AS UF, b.NR_PLACA AS placa_veiculo, NULL::varchar AS uf_veiculo,
  b.NR_QUANTIDADE AS qVol, b.DS_ESPECIE AS esp, b.DS_MARCA AS marca, NULL::varchar AS nVol,
  COALESCE(b.NR_PESO_LIQUIDO, 0) AS pesoL, COALESCE(b.NR_PESO_BRUTO, 0) AS pesoB
FROM TBL_NOTAS_FATURAMENTO b
LEFT JOIN TBL_ENTIDADES t ON t.CD_ENTIDADE = b.CD_TRANSPORTADOR
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = t.CD_CIDADE;
-- The instalments.
CREATE VIEW SEL_NFE_FATURAMENTO_PARCELAS AS
SELECT p.CD_LANCAMENTO, n.NR_DOCUMENTO AS nFat, n.VL_TOTAL AS vLiq, p.NR_PARCELA AS nDup, p.DT_VENCIMENTO AS dVenc, p.VL_PARCELA AS vDup
FROM TBL_NOTAS_FATURAMENTO_PARCELAS p JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = p.CD_LANCAMENTO;
-- The entry notes the Controláveis (frm_Importar_Arquivo_Entrada_MD) and SPED imports write carry
-- their ICMS, ST and IPI values, and their items their tax situation, CFOP, nature, remark, PIS and COFINS.
ALTER TABLE TBL_COMPRAS_NOTAFISCAL_ENTRADA ADD COLUMN IF NOT EXISTS VL_ICMS numeric(18,4),
  ADD COLUMN IF NOT EXISTS VL_ICMS_SUBST numeric(18,4), ADD COLUMN IF NOT EXISTS VL_IPI numeric(18,4);
ALTER TABLE TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS ADD COLUMN IF NOT EXISTS CD_SITTRIBUTARIA varchar, ADD COLUMN IF NOT EXISTS DS_CFOP varchar,
  ADD COLUMN IF NOT EXISTS DS_NATUREZA varchar, ADD COLUMN IF NOT EXISTS DS_OBS varchar, ADD COLUMN IF NOT EXISTS VL_PIS numeric(18,4),
  ADD COLUMN IF NOT EXISTS VL_COFINS numeric(18,4);

-- An entry note's totals from its items (SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA @CD_ENTRADA): products and
-- taxes summed; the note's total adds IPI, ST, freight, insurance and other costs, less the discount.
CREATE FUNCTION sp_total_compras_notafiscal_entrada(p_entrada integer) RETURNS void LANGUAGE sql AS $$
  UPDATE TBL_COMPRAS_NOTAFISCAL_ENTRADA n SET
    VL_MATERIAIS = i.total, VL_BASE_ICMS = i.base, VL_ICMS = i.icms, VL_BASE_ICMS_SUBST = i.base_st, VL_ICMS_SUBST = i.st,
    VL_IPI = i.ipi, VL_PIS = i.pis, VL_COFINS = i.cofins,
    VL_TOTAL = i.total + i.ipi + i.st + COALESCE(n.VL_FRETENF, 0) + COALESCE(n.VL_SEGURO, 0) + COALESCE(n.VL_OUTRAS, 0) - COALESCE(n.VL_DESCONTO, 0)
  FROM (SELECT COALESCE(SUM(VL_TOTAL), 0) AS total, COALESCE(SUM(VL_BASE_ICMS), 0) AS base, COALESCE(SUM(VL_ICMS), 0) AS icms,
               COALESCE(SUM(VL_BASE_ICMS_SUBST), 0) AS base_st, COALESCE(SUM(VL_ICMS_SUBST), 0) AS st, COALESCE(SUM(VL_IPI), 0) AS ipi,
               COALESCE(SUM(VL_PIS), 0) AS pis, COALESCE(SUM(VL_COFINS), 0) AS cofins
          FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = p_entrada) i
  WHERE n.CD_ENTRADA = p_entrada
$$;

-- A partner's last sale (SP_CALCULA_HISTORICO_VENDAS @CD_ENTIDADE, @flag): date and total of its latest
-- billing note, as the till sets them on a sale; and its last purchase (SP_CALCULA_HISTORICO_COMPRAS
-- @CD_ENTIDADE): date and total of the latest entry note it supplied. A partner with no note keeps its own.
CREATE FUNCTION sp_calcula_historico_vendas(p_entidade integer, p_flag integer) RETURNS void LANGUAGE sql AS $$
  UPDATE TBL_ENTIDADES e SET DT_ULTIMA_VENDA = n.DT_EMISSAO, VL_ULTIMA_VENDA = n.VL_TOTAL
  FROM (SELECT DT_EMISSAO, VL_TOTAL FROM TBL_NOTAS_FATURAMENTO WHERE CD_CLIENTE = p_entidade
        ORDER BY DT_EMISSAO DESC, CD_LANCAMENTO DESC LIMIT 1) n
  WHERE e.CD_ENTIDADE = p_entidade
$$;
CREATE FUNCTION sp_calcula_historico_compras(p_entidade integer) RETURNS void LANGUAGE sql AS $$
  UPDATE TBL_ENTIDADES e SET DT_ULTIMA_COMPRA = n.DT_EMISSAO, VL_ULTIMA_COMPRA = n.VL_TOTAL
  FROM (SELECT DT_EMISSAO, VL_TOTAL FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_FORNECEDOR = p_entidade
        ORDER BY DT_EMISSAO DESC, CD_ENTRADA DESC LIMIT 1) n
  WHERE e.CD_ENTIDADE = p_entidade
$$;

-- The stock of a PDV receipt's item that the NFC-e/SAT import writes (SP_CALCULA_ESTOQUE origem,
-- lançamento, item, data, filial, material, then three more that the import passes as 0, 0, 1): the
-- till's own calculation (PROCEDURE_CALCULA_ESTOQUE of db/venda.sql) for the receipt's company.
CREATE FUNCTION sp_calcula_estoque(p_origem integer, p_lancamento integer, p_item integer, p_data text, p_filial integer,
                                   p_material bigint, p_lote integer, p_almoxarifado integer, p_tipo integer) RETURNS void LANGUAGE plpgsql AS $$
BEGIN
  PERFORM procedure_calcula_estoque(CD_EMPRESA, p_origem, p_lancamento, p_item, to_char(p_data::timestamp, 'YYMMDD'), p_filial, p_material)
  FROM TBL_PDV WHERE CD_PDV = p_lancamento;
END $$;

-- Switched off and on around the NFC-e/SAT import's writing of a receipt's items: an item's
-- last-change date follows its insert and each update, as TBL_PDV's own trigger does (db/ecf.sql).
CREATE FUNCTION FN_TBL_PDV_ITENS_REGISTRO() RETURNS trigger LANGUAGE plpgsql AS $$
BEGIN
  NEW.DT_ATUALIZACAO := now();
  RETURN NEW;
END $$;
CREATE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR BEFORE INSERT ON TBL_PDV_ITENS FOR EACH ROW EXECUTE FUNCTION FN_TBL_PDV_ITENS_REGISTRO();
CREATE TRIGGER TRG_TBL_PDV_ITENS_REGATUALIZAR BEFORE UPDATE ON TBL_PDV_ITENS FOR EACH ROW EXECUTE FUNCTION FN_TBL_PDV_ITENS_REGISTRO();

-- The NFC-e/SAT import keeps a receipt's items' discount, its digest, SEFAZ's protocol and version, and a
-- cancelled receipt's reason, protocol, date and version (the till's NFC-e keeps its protocol too), and each
-- item's PIS, COFINS and ISS bases and its ISS.
ALTER TABLE TBL_PDV ADD COLUMN IF NOT EXISTS DT_PROTOCOLO_NFE_CANCELAMENTO timestamp,
  ADD COLUMN IF NOT EXISTS VL_DESCONTO_ITENS numeric(18,4), ADD COLUMN IF NOT EXISTS DS_DIGEST_VALUE_NFE varchar,
  ADD COLUMN IF NOT EXISTS NR_PROTOCOLO_NFE varchar, ADD COLUMN IF NOT EXISTS DS_VERSAO_NFE varchar,
  ADD COLUMN IF NOT EXISTS DS_MOTIVO_CANCELAMENTO varchar, ADD COLUMN IF NOT EXISTS NR_PROTOCOLO_NFE_CANCELAMENTO varchar(20),
  ADD COLUMN IF NOT EXISTS DS_VERSAO_NFE_CANCELAMENTO varchar;
ALTER TABLE TBL_PDV_ITENS ADD COLUMN IF NOT EXISTS VL_BASE_PIS numeric(18,4), ADD COLUMN IF NOT EXISTS VL_BASE_COFINS numeric(18,4),
  ADD COLUMN IF NOT EXISTS VL_BASE_ISS numeric(18,4), ADD COLUMN IF NOT EXISTS VL_ISS numeric(18,4);

-- The COTEPE file's import by orders (frm_Importar_Arquivo_MFD_PDV_Cotepe): the orders it reads back
-- by their receipt number (CD_INTEGRACAO) and date; each order, when the orders' settings ask for it and
-- a requisition operation exists, becomes a requisition with the order's items, its total summed, and
-- its stock booked.
CREATE VIEW SEL_PEDIDOS AS SELECT * FROM TBL_PEDIDOS;
CREATE TABLE TBL_REQUISICAO_TIPO_OPERACAO (CD_OPERACAO integer PRIMARY KEY, DS_OPERACAO varchar);
ALTER TABLE TBL_REQUISICAO ADD COLUMN IF NOT EXISTS CD_PEDIDO integer, ADD COLUMN IF NOT EXISTS DS_OBS varchar,
  ADD COLUMN IF NOT EXISTS CD_USUARIO integer, ADD COLUMN IF NOT EXISTS CD_USUARIOAT integer, ADD COLUMN IF NOT EXISTS DT_CADASTRO timestamp,
  ADD COLUMN IF NOT EXISTS DT_ATUALIZACAO timestamp, ADD COLUMN IF NOT EXISTS NR_ITENS integer, ADD COLUMN IF NOT EXISTS VL_TOTAL numeric(18,4);
ALTER TABLE TBL_REQUISICAO_ITENS ADD COLUMN IF NOT EXISTS CD_ID integer GENERATED BY DEFAULT AS IDENTITY,
  ADD COLUMN IF NOT EXISTS CD_ALMOXARIFADO integer, ADD COLUMN IF NOT EXISTS CD_USUARIO integer, ADD COLUMN IF NOT EXISTS CD_USUARIOAT integer,
  ADD COLUMN IF NOT EXISTS DT_CADASTRO timestamp, ADD COLUMN IF NOT EXISTS DT_ATUALIZACAO timestamp;
-- A requisition's item count and total from its items (SP_TOTAL_REQUISICAO @CD_REQUISICAO).
CREATE FUNCTION sp_total_requisicao(p_requisicao integer) RETURNS void LANGUAGE sql AS $$
  UPDATE TBL_REQUISICAO r SET NR_ITENS = i.n, VL_TOTAL = i.total
  FROM (SELECT COUNT(*) AS n, COALESCE(SUM(VL_TOTAL), 0) AS total FROM TBL_REQUISICAO_ITENS WHERE CD_REQUISICAO = p_requisicao) i
  WHERE r.CD_REQUISICAO = p_requisicao
$$;
-- A product's technical sheet: each component material and its quantity per unit of the product, and
-- whether it goes into documents made of the product (X_GERAR_ITEM_NFE); its view adds the component's
-- name, unit and price. The requisitions' setting (NR_GERAR_PRODUTOS_FICHA_TECNICA) puts the
-- components in the requisition beside or instead of the product. A production order made from a
-- quote (frm_Orcamentos.Gera_Ordem_Producao) books each component's cost (VL_CUSTO), unit and, where
-- one is given, the rule that computes its quantity (DS_REGRA_TABELA).
CREATE TABLE TBL_MATERIAIS_FICHA_TECNICA (CD_MATERIAL integer, CD_MATERIAL_FICHA_TECNICA integer, NR_QUANTIDADE numeric(18,4),
  X_GERAR_ITEM_NFE boolean DEFAULT false, VL_CUSTO numeric(18,4) DEFAULT 0, DS_REGRA_TABELA varchar);
CREATE VIEW SEL_MATERIAIS_FICHA_TECNICA AS
SELECT f.*, m.DS_MATERIAL AS DS_MATERIAL_FICHA_TECNICA, u.DS_ABREVIATURA AS DS_ABREVIATURA_FICHA_TECNICA, m.VL_VENDA AS VL_VENDA_FICHA_TECNICA,
  u.DS_ABREVIATURA AS DS_UNIDADE
FROM TBL_MATERIAIS_FICHA_TECNICA f
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = f.CD_MATERIAL_FICHA_TECNICA
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE;
-- An order's item holds no discount until one is given (the requisition copies both).
ALTER TABLE TBL_PEDIDOS_ITENS ALTER COLUMN PR_DESCONTO SET DEFAULT 0, ALTER COLUMN VL_DESCONTO SET DEFAULT 0;

-- Company 1's accounting-chart settings: the classification and code range of the
-- accounts the customers' and suppliers' registers give them, which frm_Importar_Dados and the
-- customer windows read (TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO).
INSERT INTO TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO (CD_EMPRESA, DS_CLASSIFICACAO_CLIENTE, CD_CONTA_CTB_CLIENTE_INICIAL, CD_CONTA_CTB_CLIENTE_FINAL,
  DS_CLASSIFICACAO_EXTERIOR, DS_CLASSIFICACAO_FORNECEDOR, CD_CONTA_CTB_FORNECEDOR_INICIAL, CD_CONTA_CTB_FORNECEDOR_FINAL, DS_CLASSIFICACAO_FORNECEDOR_EXTERIOR)
VALUES (1, '1.1.03', 1001, 1999, '1.1.04', '2.1.01', 2001, 2999, '2.1.02');

-- The SPED's item types (TBL_MATERIAIS_TIPO_ITEM), which the imports' "Tipo Item" field looks up
-- and the products they register take.
INSERT INTO TBL_MATERIAIS_TIPO_ITEM (CD_TIPOITEM, DS_TIPOITEM)
VALUES ('00', 'MERCADORIA PARA REVENDA'), ('01', 'MATERIA-PRIMA'), ('02', 'EMBALAGEM'), ('03', 'PRODUTO EM PROCESSO'),
       ('04', 'PRODUTO ACABADO'), ('05', 'SUBPRODUTO'), ('06', 'PRODUTO INTERMEDIARIO'), ('07', 'MATERIAL DE USO E CONSUMO'),
       ('08', 'ATIVO IMOBILIZADO'), ('09', 'SERVICOS'), ('10', 'OUTROS INSUMOS'), ('99', 'OUTRAS')
ON CONFLICT (CD_TIPOITEM) DO NOTHING;
-- The SPED's genres (TBL_MATERIAIS_GENERO, the NCM's chapter) of the seed's products, which the imports'
-- "Gênero" field looks up.
INSERT INTO TBL_MATERIAIS_GENERO (CD_GENERO, DS_GENERO)
VALUES ('18', 'CACAU E SUAS PREPARACOES'), ('21', 'PREPARACOES ALIMENTICIAS DIVERSAS'), ('73', 'OBRAS DE FERRO FUNDIDO, FERRO OU ACO')
ON CONFLICT (CD_GENERO) DO NOTHING;
-- A text code compared with a number converts the text, as text = number in schema.sql: the searches'
-- CD_TIPOITEM > 0 and CD_GENERO > 0 (frm_PesqPadrao).
CREATE FUNCTION text_int_gt(text, integer) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS 'SELECT COALESCE(NULLIF(btrim($1), ''''), ''0'')::numeric > $2';
CREATE OPERATOR > (LEFTARG = text, RIGHTARG = integer, FUNCTION = text_int_gt);
-- A nature of operation that calculates no taxes (X_DESABILITA_CALCULO_IMPOSTOS), the only kind the
-- COTEPE import's "Natureza ICMS" and "Natureza ICMS ST" fields accept: the ECF's receipts carry
-- their own taxes.
INSERT INTO TBL_CME (CD_CME, DS_CME, CD_EMPRESA, CD_CFOP_ECF, X_DESABILITA_CALCULO_IMPOSTOS, X_ATIVO, X_ESTOQUE, X_FATURAMENTO)
VALUES (2, 'VENDA ECF IMPORTADA', 1, '5.102', true, true, true, true);
-- The deletion triggers (..._REGDELETAR) that deleting a period of imported till data (frm_Importar_NFCeSAT,
-- frm_Importar_Arquivo_MFD_PDV_Cotepe) switches off around its deletes and on again: the ERP's register of
-- deleted rows they feed is no part of this schema, so each lets its row's deletion through.
CREATE FUNCTION trg_regdeletar() RETURNS trigger LANGUAGE plpgsql AS 'BEGIN RETURN OLD; END';
CREATE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR BEFORE DELETE ON TBL_PDV_ITENS FOR EACH ROW EXECUTE FUNCTION trg_regdeletar();
CREATE TRIGGER TRG_TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_REGDELETAR BEFORE DELETE ON TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS FOR EACH ROW EXECUTE FUNCTION trg_regdeletar();
CREATE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_REGDELETAR BEFORE DELETE ON TBL_FINANCEIRO_TITULOS_ARECEBER FOR EACH ROW EXECUTE FUNCTION trg_regdeletar();
CREATE TRIGGER TRG_TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS_REGDELETAR BEFORE DELETE ON TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS FOR EACH ROW EXECUTE FUNCTION trg_regdeletar();
CREATE TRIGGER TRG_TBL_PEDIDOS_ITENS_REGDELETAR BEFORE DELETE ON TBL_PEDIDOS_ITENS FOR EACH ROW EXECUTE FUNCTION trg_regdeletar();
