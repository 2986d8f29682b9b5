-- 004's screens opened by the host (issue 19): the NF-e views of the billing notes
-- (TBL_NOTAS_FATURAMENTO, by CD_LANCAMENTO) that frm_Exportar_Nota_Paulista writes its file from
-- (record 20 the note, 30 its products, 40 its totals, 50 its transport, the instalments in its
-- observation), under the NF-e's own field names; the other notes' are in db/nota_paulista.sql.
-- 002 reads the billing note's company from the header view too.

-- The header: the series printed on the DANFE, number, issue date, exit date and time and the NF-e type
-- (1, an exit, where the note holds none).
CREATE VIEW SEL_NFE_FATURAMENTO_CABECALHO AS
SELECT b.*, s.NR_SERIE_DANFE AS serie, b.NR_DOCUMENTO AS nNF, b.DT_EMISSAO AS dEmi, b.DT_SAIDA::date + COALESCE(b.HR_SAIDA::time, '00:00') AS dSaiEnt,
  COALESCE(b.NR_TIPO_NFE, 1) AS tpNF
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