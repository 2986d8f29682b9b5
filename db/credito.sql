-- A customer's credit use (SP_GERA_LIMITE_CREDITO @CD_LANCAMENTO, @CD_ORIGEM, @CD_ITEM_BAIXA, @NR_PARCELA,
-- @CD_USUARIO, @CD_ENTIDADE), in TBL_ENTIDADES_LIMITE_CREDITO, whose credits less debits the windows add
-- to the customer's analysed limit: origin 1, an invoiced note's instalments taken from it (a debit by
-- CD_LANCAMENTO_FATURAMENTO, which the note's cancellation deletes); origin 3, a receivable's instalment
-- paid (its payment item) given back (a credit by CD_LANCAMENTO_CR, as the titles' payment window writes
-- and deletes it). A document booked again replaces its own row.
CREATE FUNCTION sp_gera_limite_credito(p_lancamento integer, p_origem integer, p_item_baixa integer, p_parcela integer,
                                       p_usuario integer, p_entidade integer) RETURNS void LANGUAGE plpgsql AS $$
BEGIN
  IF p_origem = 1 THEN
    DELETE FROM TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_LANCAMENTO_FATURAMENTO = p_lancamento;
    INSERT INTO TBL_ENTIDADES_LIMITE_CREDITO (CD_ENTIDADE, CD_ITEM, CD_ORIGEM, CD_LANCAMENTO_FATURAMENTO, CD_USUARIO, CD_USUARIOAT,
                                              DS_OBS, NR_DOCUMENTO, VL_DEBITO, DT_LANCAMENTO)
    SELECT p_entidade, (SELECT COALESCE(MAX(CD_ITEM), 0) + 1 FROM TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_ENTIDADE = p_entidade), p_origem,
           p_lancamento, p_usuario, p_usuario, 'FATURAMENTO DE NOTA FISCAL', n.NR_DOCUMENTO, SUM(p.VL_PARCELA), n.DT_EMISSAO
      FROM TBL_NOTAS_FATURAMENTO n JOIN TBL_NOTAS_FATURAMENTO_PARCELAS p ON p.CD_LANCAMENTO = n.CD_LANCAMENTO
     WHERE n.CD_LANCAMENTO = p_lancamento
     GROUP BY n.NR_DOCUMENTO, n.DT_EMISSAO;
  ELSIF p_origem = 3 THEN
    DELETE FROM TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_LANCAMENTO_CR = p_lancamento AND NR_PARCELA_BAIXA = p_parcela AND CD_ITEM_BAIXA = p_item_baixa;
    INSERT INTO TBL_ENTIDADES_LIMITE_CREDITO (CD_ENTIDADE, CD_ITEM, CD_ORIGEM, CD_LANCAMENTO_CR, NR_PARCELA_BAIXA, CD_ITEM_BAIXA, CD_USUARIO,
                                              CD_USUARIOAT, DS_OBS, NR_DOCUMENTO, VL_CREDITO, DT_LANCAMENTO)
    SELECT p_entidade, (SELECT COALESCE(MAX(CD_ITEM), 0) + 1 FROM TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_ENTIDADE = p_entidade), p_origem,
           p_lancamento, p_parcela, p_item_baixa, p_usuario, p_usuario, 'BAIXA DE TITULO DO CONTAS A RECEBER', t.NR_DOCUMENTO, b.VL_PAGAMENTO, b.DT_PAGAMENTO
      FROM TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b JOIN TBL_FINANCEIRO_TITULOS_ARECEBER t ON t.CD_LANCAMENTO = b.CD_LANCAMENTO
     WHERE b.CD_LANCAMENTO = p_lancamento AND b.NR_PARCELA = p_parcela AND b.CD_ITEM = p_item_baixa;
  END IF;
END $$;

-- A note's instalments carry no commission unless given one (the window's instalments leave it out, and
-- the receivable's instalments copy it as a number).
ALTER TABLE TBL_NOTAS_FATURAMENTO_PARCELAS ALTER VL_COMISSAO_PARCELA SET DEFAULT 0;

-- The receivable title an invoiced note makes (frm_Notas_Faturamento.Gera_Contas_AReceber), whose
-- instalments then take its credit use: the note's branch, customer, agreement, seller (the note's,
-- else its first item's), wallet, form, currency, number, species and count of instalments, under the
-- branch's default history; no employee, and its NFS-e number not shown.
CREATE VIEW SEL_GERA_TITULOS_ARECEBER_NOTAS_FATURAMENTO AS
SELECT n.CD_LANCAMENTO, n.CD_EMPRESA, n.CD_FILIAL, n.CD_CLIENTE,
  (SELECT c.CD_HISTORICO_PADRAO FROM TBL_FINANCEIRO_CONFIGURACOES c WHERE c.CD_EMPRESA = n.CD_EMPRESA AND c.CD_FILIAL = n.CD_FILIAL) AS CD_HISTORICO_CR_AUTOMATICO,
  n.CD_CONVENIO AS CD_CONVENIO_LANCAMENTO, NULL::integer AS CD_FUNCIONARIO,
  COALESCE(n.CD_VENDEDOR, (SELECT i.CD_VENDEDOR FROM TBL_NOTAS_FATURAMENTO_ITENS i WHERE i.CD_LANCAMENTO = n.CD_LANCAMENTO ORDER BY i.CD_ITEM LIMIT 1)) AS CD_VENDEDOR,
  n.CD_CARTEIRA, n.CD_FORMA_PAGAMENTO, n.CD_USUARIO, n.CD_USUARIOAT, n.DT_EMISSAO,
  CAST((SELECT COUNT(*) FROM TBL_NOTAS_FATURAMENTO_PARCELAS p WHERE p.CD_LANCAMENTO = n.CD_LANCAMENTO) AS integer) AS NR_PARCELAS,
  n.DS_OBS, n.NR_DOCUMENTO, n.CD_MOEDA, 0 AS X_EXIBIR_NUMERO_NFSE, n.NR_NUMERO_NFSE, n.VL_COTACAO, n.DS_ESPECIE
FROM TBL_NOTAS_FATURAMENTO n;
