-- Pre-sales (issue 16): what their import and merge need beyond schema.sql and documentos.sql.

-- The amounts and flags SQL Server defaults to 0: frm_Mesclar_PreVenda writes the merged
-- pre-sale's header without its discount and surcharge and its items without X_PROMOCAO, and the
-- till's import (Get_Dados_Pre_Venda, Localiza_Pre_Venda) reads them as numbers and a flag.
ALTER TABLE TBL_PDV_PRE_VENDA ALTER VL_DESCONTO SET DEFAULT 0, ALTER VL_ACRESCIMO SET DEFAULT 0;
ALTER TABLE TBL_PDV_PRE_VENDA_ITENS ALTER X_PROMOCAO SET DEFAULT false;
