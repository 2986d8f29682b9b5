-- Customer advances (TBL_ENTIDADES_ADIANTAMENTOS) made by a sale-return other note
-- (frm_Outras_Notas.Gerar_Baixa_Devolucao / Gera_Adiantamento_Devolucao) and listed by the
-- customer's advances search (frm_PesqAdiantamentos_Entidade, SEL_ENTIDADES_ADIANTAMENTOS in
-- db/pesquisas.sql). The return's document type and nature are in db/outras_notas.sql.

-- The items of the notes a user returns (frm_PesqNotas_Faturamento writes them as the sale note is
-- chosen; frm_Outras_Notas.Importacao_Dados_Automaticos imports them with their quantities and shared
-- discounts, the unit figures for a partial return).
CREATE TABLE TMP_DEVOLUCOES_AUTOMATICAS (
  CD_USUARIO integer,
  CD_LANCAMENTO integer,
  CD_ITEM integer,
  CD_ID_ITEM integer,
  NR_QUANTIDADE_IMPORTAR numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_DESCONTO_RATEADO_UNITARIO numeric(18,4),
  PR_LUCRO_CALCULADO_UNITARIO numeric(18,4),
  VL_MARGEM_CALCULADA_UNITARIO numeric(18,4),
  PR_MARGEM_CALCULADA_UNITARIO numeric(18,4)
);

-- A returned sale is refunded from the branch's cash account as an advance to the customer: the
-- transfer's and the advance's histories, the branch's return account and histories, and the
-- financial setting that returns make that transfer.
INSERT INTO TBL_CONTABIL_HISTORICO (CD_HISTORICO, DS_HISTORICO, X_ATIVO) VALUES (3, 'DEVOLUCAO DE VENDA', 1), (4, 'ADIANTAMENTO DE CLIENTE', 1);
UPDATE TBL_EMPRESAS_FILIAIS SET CD_CONTA_CORRENTE_DEVOLUCAO = 1, CD_HISTORICO_DEVOLUCAO = 3, CD_HISTORICO_ADIANTAMENTO_CLIENTE = 4
WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1;
UPDATE TBL_FINANCEIRO_CONFIGURACOES SET X_TRANSFERENCIA_FINANCEIRA_AUTOMATICA_DEVOLUCAO_NF = true WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1;

-- The note customer's (20) ledger account and its advance account (as the customer's window makes
-- them for a company that generates them: Gerar_Conta_Corrente_Aditantamento).
INSERT INTO TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, CD_ENTIDADE, DS_CLASSIFICACAO, DS_CONTA, NR_CPFCNPJ, X_ATRIBUTO, X_ATIVO)
VALUES (20, 1, 20, '1.1.2.01.0020', 'CLIENTE NOTA FISCAL', '123.456.789-09', 1, true);
INSERT INTO TBL_FINANCEIRO_CONTA_CORRENTE (CD_CONTA_CORRENTE, CD_ENTIDADE, DS_CONTA_CORRENTE, CD_CONTA_CONTABIL, X_CONTA_ADIANTAMENTO_CLIENTE)
VALUES (20, 20, 'ADTO CLIENTE NOTA FISCAL', 20, true);

-- How an entry note (the return is one) takes its items' cost for their markup (frm_Outras_Notas
-- Atualiza_Valores): 0, the product's registered final cost.
CREATE TABLE TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  NR_FORMA_CALCULO integer,
  PRIMARY KEY (CD_EMPRESA, CD_FILIAL)
);
INSERT INTO TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP (CD_EMPRESA, CD_FILIAL, NR_FORMA_CALCULO) VALUES (1, 1, 0);
