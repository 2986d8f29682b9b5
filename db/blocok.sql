-- SPED Fiscal block K of the production orders (TBL_ORDEM_PRODUCAO, made from a quote or a service
-- order), as frm_Integracao_Mivorio_Tributario's "Produção e Estoque" options send it to the tax
-- system: an order is dated on its entry (DT_ENTRADA, as the kardex dates it), starts on it and
-- ends on its delivery. No table names a previous order, so CD_ORDEM_ANTERIOR and its start are NULL.
-- K230: each product an order made, with the quantity made.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K230 AS
SELECT o.CD_EMPRESA, o.CD_FILIAL, o.CD_ENTRADA AS COD_DOC_OP, p.CD_MATERIAL, o.DT_ENTRADA AS DT_INI_OP, o.DT_ENTREGA AS DT_FIM_OP,
  p.NR_QUANTIDADE_PRODUZIDA AS QTD_ENC, NULL::integer AS CD_ORDEM_ANTERIOR, NULL::timestamp AS DT_INI_OP_ORDEM_ANT, o.DT_ENTRADA AS DT_EMISSAO
FROM TBL_ORDEM_PRODUCAO o JOIN TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO p ON p.CD_ENTRADA = o.CD_ENTRADA;
-- K235: each item an order consumed, under the product it went into (no table holds a substitute).
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K235 AS
SELECT o.CD_EMPRESA, o.CD_FILIAL, o.CD_ENTRADA AS COD_DOC_OP, p.CD_MATERIAL AS CD_ITEM_PRODUZIDO, o.DT_ENTRADA AS DT_EMISSAO,
  c.CD_MATERIAL, c.NR_QUANTIDADE_APONTADA, NULL::integer AS CD_ITEM_SUBSTITUTO
FROM TBL_ORDEM_PRODUCAO o JOIN TBL_ORDEM_PRODUCAO_CONSUMO c ON c.CD_ENTRADA = o.CD_ENTRADA
JOIN TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO p ON p.CD_ENTRADA = c.CD_ENTRADA AND p.CD_ITEM = c.CD_ITEM_PRODUZIDO;
-- 0210: the standard consumption of each product an order made, each item per unit made as the
-- order took it from the product's technical sheet (NR_QUANTIDADE_FT), with no loss.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K230_REG0210 AS
SELECT o.CD_EMPRESA, o.CD_FILIAL, o.DT_ENTRADA AS DT_EMISSAO, p.CD_MATERIAL AS CD_ITEM_PRODUZIDO, c.CD_MATERIAL,
  c.NR_QUANTIDADE_FT AS NR_QUANTIDADE, 0::numeric AS PR_PERDA
FROM TBL_ORDEM_PRODUCAO o JOIN TBL_ORDEM_PRODUCAO_CONSUMO c ON c.CD_ENTRADA = o.CD_ENTRADA
JOIN TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO p ON p.CD_ENTRADA = c.CD_ENTRADA AND p.CD_ITEM = c.CD_ITEM_PRODUZIDO;
