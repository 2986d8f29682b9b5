-- Pre-sales: what their import and merge need beyond schema.sql and documentos.sql.

-- The amounts and flags SQL Server defaults to 0: frm_Mesclar_PreVenda writes the merged
-- pre-sale's header without its discount and surcharge and its items without X_PROMOCAO, and the
-- till's import (Get_Dados_Pre_Venda, Localiza_Pre_Venda) reads them as numbers and a flag.
ALTER TABLE TBL_PDV_PRE_VENDA ALTER VL_DESCONTO SET DEFAULT 0, ALTER VL_ACRESCIMO SET DEFAULT 0;
ALTER TABLE TBL_PDV_PRE_VENDA_ITENS ALTER X_PROMOCAO SET DEFAULT false;

-- A pre-sale's items saved in frm_Pre_Venda_Itens and a service order's products and services
-- saved in their windows, which write only the boxes they show: their flags and amounts take SQL
-- Server's defaults (0), which the till's imports (Localiza_Pre_Venda, LocalizarDavOs) read as a
-- flag and numbers.
DO $$ DECLARE t text; c record; BEGIN
  FOREACH t IN ARRAY ARRAY['tbl_pdv_pre_venda_itens', 'tbl_ordem_servico_itens', 'tbl_ordem_servico_servicos'] LOOP
    FOR c IN SELECT column_name, data_type FROM information_schema.columns WHERE table_schema = 'dbo' AND table_name = t
             AND (data_type = 'boolean' OR data_type = 'numeric' AND column_name ~ '^(vl|pr)_') LOOP
      EXECUTE format('ALTER TABLE %I ALTER COLUMN %I SET DEFAULT %s', t, c.column_name, CASE c.data_type WHEN 'boolean' THEN 'false' ELSE '0' END);
    END LOOP;
  END LOOP; END $$;

-- The documents' statuses (TBL_STATUS: pre-sales, quotes, service orders, notes), which their windows'
-- status box looks up: open, finished (invoiced), cancelled, and a quote merged into another.
INSERT INTO TBL_STATUS (CD_STATUS, DS_STATUS) VALUES (1, 'ABERTO'), (2, 'FINALIZADO'), (4, 'CANCELADO'), (6, 'MESCLADO')
  ON CONFLICT (CD_STATUS) DO NOTHING;
