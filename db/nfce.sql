-- NFC-e and SAT management: voided ranges, the day's receipts listed and their XML
-- exported, the SAT windows, and the ICMS-rate lookups of the sale and the notes (T-SQL's ISNULL of
-- text and dates against 0, which the distribution XML reads, is with the others in schema.sql).

-- ICMS rates of a state: inside it (AL_ICMS_DENTRO) and on sales to it from another state
-- (AL_ICMS_FORA). The items of notes and service orders take them, by the state of the
-- document's branch or customer, when the product has no rate of its own (Get_Aliquota_ICMS).
ALTER TABLE TBL_ENDERECO_ESTADOS ADD COLUMN IF NOT EXISTS AL_ICMS_FORA numeric(18,4);
CREATE VIEW SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO AS SELECT n.CD_LANCAMENTO, c.DS_UF, s.AL_ICMS_DENTRO, s.AL_ICMS_FORA
FROM TBL_NOTAS_FATURAMENTO n JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.DS_UF = c.DS_UF;
CREATE VIEW SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO AS SELECT n.CD_LANCAMENTO, c.DS_UF, s.AL_ICMS_DENTRO, s.AL_ICMS_FORA
FROM TBL_NOTAS_FATURAMENTO n JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_CLIENTE
JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.DS_UF = c.DS_UF;
CREATE VIEW SEL_PESQUISA_UF_FILIAL_ORDEM_SERVICO AS SELECT o.CD_ORDEM, c.DS_UF, s.AL_ICMS_DENTRO, s.AL_ICMS_FORA
FROM TBL_ORDEM_SERVICO o JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = o.CD_FILIAL
JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.DS_UF = c.DS_UF;
CREATE VIEW SEL_PESQUISA_UF_CLIENTE_ORDEM_SERVICO AS SELECT o.CD_ORDEM, c.DS_UF, s.AL_ICMS_DENTRO, s.AL_ICMS_FORA
FROM TBL_ORDEM_SERVICO o JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = o.CD_CLIENTE
JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.DS_UF = c.DS_UF;

-- The NFC-e management's search (frm_NFCe_Gerenciamento, its XML distribution): the receipts with their
-- species, customer and SEFAZ status, and the protocol, version and digest their NFC-e keeps (the columns
-- db/modulos.sql adds to TBL_PDV).
CREATE VIEW SEL_PDV_PESQUISA_NFCE AS SELECT b.*,
  (SELECT CASE WHEN i.X_NFCE THEN 'NFCE' WHEN i.X_SAT_CFE THEN 'SAT' END FROM TBL_PDV_IMPRESSORAS i WHERE i.CD_IMPRESSORA = b.CD_IMPRESSORA)::varchar AS DS_ESPECIE_NF,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  b.DS_STATUS_RETORNO_NFE AS DS_STATUS_NFE_RETORNO,
  NULL::varchar AS DS_UF_FILIAL,
  NULL::varchar AS NR_RECIBO_NFE,
  NULL::boolean AS X_GERAR
FROM TBL_PDV b;

-- The seed state's (SP) NFC-e consultation addresses in the seed's environment (homologation), which an NFC-e's
-- QR code and urlChave name (nfe.XML_NFCe: the rows whose address names QRCode and /consulta); the company's, with no
-- branch, so that the branch's one web service of frm_Fisco_WebServices stays free. Only written into the XML.
INSERT INTO TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE (CD_EMPRESA, CD_FILIAL, DS_URL)
VALUES (1, NULL, 'https://www.homologacao.nfce.fazenda.sp.gov.br/qrcode'), (1, NULL, 'https://www.homologacao.nfce.fazenda.sp.gov.br/consulta');
