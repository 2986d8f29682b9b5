-- The NFC-e/SAT till's slips that Centra_Relatorio shows through their layouts: the
-- withdrawal and supply slip (frm_Sangria_Suprimento, rel_Sangria_Suprimento_NFCESAT.lay) and the
-- operator report (Outras Funções, Relatório de Operador, rel_Operador_NFCESAT.lay).

-- A supply or withdrawal (origin CN) by its ID, as Grava_Demais_Documentos recorded it: its type and
-- amount, and the drawer as the ECF till's slip prints it: its printer's net sales of that day and
-- the operator's supplies (the float) of that day.
CREATE VIEW SRE_SANGRIA_SUPRIMENTO_NFCESAT AS
SELECT t.CD_LANCAMENTO AS ID_TBL_DEMAIS_DOCUMENTOS, t.DS_ORIGEM, t.DS_TIPO_DOCUMENTO, t.CD_USUARIO, t.CD_IMPRESSORA,
       CAST(t.DT_FINAL AS date) AS DT_LANCAMENTO, d.HR_FINAL, d.NR_SERIE, t.VL_TOTAL,
       (SELECT COALESCE(SUM(v.VL_LANCAMENTO - v.VL_CANCELAMENTO), 0) FROM SRE_TMP_PDV_MEIOS_DE_PAGAMENTO v
         WHERE v.CD_IMPRESSORA = t.CD_IMPRESSORA AND v.DT_LANCAMENTO = CAST(t.DT_FINAL AS date)) AS VL_TOTAL_VENDAS,
       (SELECT COALESCE(SUM(s.VL_TOTAL), 0) FROM TMP_PDV_DEMAIS_DOCUMENTOS s
         WHERE s.DS_ORIGEM = 'CN' AND s.DS_TIPO_DOCUMENTO = 'SUPRIMENTO' AND s.CD_USUARIO = t.CD_USUARIO
           AND s.CD_IMPRESSORA = t.CD_IMPRESSORA AND CAST(s.DT_FINAL AS date) = CAST(t.DT_FINAL AS date)) AS VL_TOTAL_SUPRIMENTO
  FROM TMP_PDV_DEMAIS_DOCUMENTOS t
  LEFT JOIN TBL_PDV_DEMAIS_DOCUMENTOS d ON d.CD_LANCAMENTO = t.CD_LANCAMENTO
 WHERE t.DS_ORIGEM = 'CN';

-- The operator's day on a printer: each sale's payment (origin RV, by payment form: what it took, its
-- gross, change, discount, surcharge and cancellation, as the ECF till's report reads them) and each
-- document the operator recorded (supplies and withdrawals, management reports RG...) with its amounts.
CREATE VIEW SRE_TMP_PDV_DEMAIS_DOCUMENTOS_NFCESAT AS
SELECT v.DS_ORIGEM, v.CD_PDV, v.CD_USUARIO, v.CD_IMPRESSORA, v.DT_LANCAMENTO, 'VENDA'::varchar AS DS_TIPO_DOCUMENTO, v.DS_FORMA_PAGAMENTO,
       v.VL_LANCAMENTO AS VL_TOTAL, v.VL_TOTAL_CUPOM, v.VL_CANCELAMENTO, v.VL_DESCONTO, v.VL_ACRESCIMO, v.VL_TROCO
  FROM SRE_TMP_PDV_MEIOS_DE_PAGAMENTO v
UNION ALL
SELECT t.DS_ORIGEM, t.CD_PDV, t.CD_USUARIO, t.CD_IMPRESSORA, CAST(t.DT_FINAL AS date), t.DS_TIPO_DOCUMENTO, NULL,
       t.VL_TOTAL, 0, t.VL_CANCELAMENTO, t.VL_DESCONTO, 0, t.VL_TROCO
  FROM TMP_PDV_DEMAIS_DOCUMENTOS t;
