-- The NF-e and NFC-e (nfe.Servicos.vb), loaded after schema.sql, seed.sql and the areas before it.

-- The payment forms' codes in the fiscal documents (NR_TIPO_PADRAO_IMPORTACAO, each payment's tPag):
-- the credit sold at the till is the store's own credit (05), the grouped title a bank slip (15).
UPDATE TBL_FINANCEIRO_FORMAS_PAGAMENTO SET NR_TIPO_PADRAO_IMPORTACAO = 5 WHERE CD_FORMA_PAGAMENTO = 3;
UPDATE TBL_FINANCEIRO_FORMAS_PAGAMENTO SET NR_TIPO_PADRAO_IMPORTACAO = 15 WHERE CD_FORMA_PAGAMENTO = 4;

-- A customer billed by note that is an ICMS contributor (CNPJ and IE, the NF-e's indIEDest 1), and the
-- carrier the notes' transport names (an entity flagged carrier, whose CNPJ, IE and address the NF-e's
-- transporta carries); their other flags off, as the seed's are.
INSERT INTO TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO,
                           NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_TRANSPORTADOR)
VALUES (8451, 'CLIENTE CONTRIBUINTE LTDA', 'CLIENTE CONTRIBUINTE', '77.888.999/0001-81', '110.042.490.114', 'RUA DOIS', '20', 'CENTRO', '01002000', 3550308, true, true, false),
       (8452, 'TRANSPORTADORA PADRAO LTDA', 'TRANSPORTADORA', '55.666.777/0001-81', '110.042.490.114', 'RUA TRES', '30', 'BRAS', '03001000', 3550308, true, false, true);
DO $$
DECLARE c record;
BEGIN
  FOR c IN SELECT column_name FROM information_schema.columns
            WHERE table_schema = 'dbo' AND table_name = 'tbl_entidades' AND data_type = 'boolean'
  LOOP
    EXECUTE format('UPDATE TBL_ENTIDADES SET %I = false WHERE %I IS NULL AND CD_ENTIDADE IN (8451, 8452)', c.column_name, c.column_name);
  END LOOP;
END $$;

-- A nature of operation that sells goods under tax substitution as the substitute (CFOP 5403,
-- CSOSN 202 under the company's Simples Nacional: the item's ST rate and margin typed in its window);
-- stock moved, ICMS computed for contributors and others alike; its other flags off.
INSERT INTO TBL_CME (CD_CME, CD_EMPRESA, CD_TRANSACAO, DS_CME, CD_CFOP_CONTRIBUINTE, CD_CFOP_NAO_CONTRIBUINTE, CD_CFOP_ECF,
                     DS_SITTRIBUTARIA, CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, CD_SITTRIBUTARIA_COFINS_SAIDA, CD_SITTRIBUTARIA_IPI_SAIDA,
                     X_ATIVO, X_FATURAMENTO, X_ESTOQUE, X_ICMS_CONTRIBUINTE, X_ICMS_NAO_CONTRIBUINTE, X_SITTRIBUTARIA)
VALUES (30, 1, 2, 'VENDA MERCADORIA SUBST. TRIBUTARIA', 5403, 5403, '5403', '0202', 49, 49, 50, true, true, true, true, true, true);
DO $$
DECLARE c record;
BEGIN
  FOR c IN SELECT column_name FROM information_schema.columns
            WHERE table_schema = 'dbo' AND table_name = 'tbl_cme' AND data_type = 'boolean'
  LOOP
    EXECUTE format('UPDATE TBL_CME SET %I = false WHERE %I IS NULL AND CD_CME = 30', c.column_name, c.column_name);
  END LOOP;
END $$;
