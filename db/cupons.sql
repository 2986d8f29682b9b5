-- An other note of referenced coupons (frm_Outras_Notas' document type that opens
-- frm_Importar_Cupom): a sale of goods as the seed's type 1, whose notes reference the till's
-- closed coupons. It loads before db/documentos.sql, which adds the types' company column.
ALTER TABLE TBL_TIPO_DOCUMENTOS ADD COLUMN IF NOT EXISTS CD_EMPRESA integer;
INSERT INTO TBL_TIPO_DOCUMENTOS (CD_TIPODOCUMENTO, CD_EMPRESA, DS_TIPODOCUMENTO, CD_OPERACAO, CD_TIPO_DEVOLUCAO, CD_CME, NR_FINALIDADE_NFE, X_ALTERAR_VALOR_TOTAL_ITEM, X_BLOQUEAR_EDICAO_DADOS,
  X_BUSCAR_CARTEIRA_ENTIDADE, X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE, X_CREDITO_ICMS, X_CREDITO_IPI, X_CUPOM_REFERENCIADO, X_ESTOQUE_FUTURO, X_GERA_DEBITO_ENTREGA,
  X_GERA_FIN_CP, X_GERA_FIN_CR, X_NOTA_EXPORTACAO, X_NOTA_IMPORTACAO, X_SIMPLES_REMESSA, X_SOMA_FRETE_ADIANTAMENTO, X_TRANSFERENCIA,
  X_UTILIZA_ABREVIATURA_UNIDADE_CONVERSAO, X_UTILIZA_GRADE_TRIBUTARIA, X_ZERAR_FRETE_DOCUMENTO_ORIGEM)
VALUES (8, 1, 'VENDA REF. CUPOM FISCAL', 2, 0, 20, 1, false, false, false, false, false, false, true, false, false, false, false, false, false, false, false, false, false, false, false);
