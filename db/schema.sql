-- Schema of the database the program runs on (PostgreSQL standing in for SQL Server).
-- Loaded by db/setup.sh into database pdv, schema dbo (search_path dbo, public), so that the
-- program's DBO.TABLE and plain TABLE names both resolve. Unquoted names fold to lower case,
-- which is how T-SQL's case-insensitive names are matched.
-- Types: CD_/NR_ counters are integer, VL_/PR_/AL_/QT_ are numeric, DT_/HR_ timestamp,
-- DS_/NM_ varchar, X_ flags boolean (SQL Server's bit: read back as Boolean, written as 0/1).

-- ---------------------------------------------------------------------------------------------
-- T-SQL functions and operators the program's SQL calls and PostgreSQL lacks.
-- (Syntax PostgreSQL can't parse - TOP n, [names], WITH (NOLOCK), CONVERT(type, x, style),
-- CHAR(n) - is rewritten by the ADODB stand-in in stubs/ADODB.)
-- ---------------------------------------------------------------------------------------------
CREATE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION isnull(boolean, integer) RETURNS boolean
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2 <> 0)';
-- ISNULL(number, '') is 0, as T-SQL converts '' to a number.
CREATE FUNCTION isnull(numeric, text) RETURNS numeric
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, COALESCE(NULLIF(trim($2), '''')::numeric, 0))';
-- ISNULL(text, 0) is '0' and ISNULL(date, 0) is 1900-01-01 (day 0), as T-SQL converts the second
-- argument to the first one's type; the (..., text) forms keep ISNULL(x, '') and ISNULL(x, 'literal')
-- off the integer ones.
CREATE FUNCTION isnull(text, integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2::text)';
CREATE FUNCTION isnull(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION isnull(timestamp, integer) RETURNS timestamp
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, timestamp ''1900-01-01'' + $2 * interval ''1 day'')';
CREATE FUNCTION isnull(timestamp, text) RETURNS timestamp
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, COALESCE(NULLIF(trim($2), ''''), ''1900-01-01'')::timestamp)';
CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql STABLE AS 'SELECT LOCALTIMESTAMP(3)';
CREATE FUNCTION len(text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
CREATE FUNCTION datalength(text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT octet_length($1)';
CREATE FUNCTION space(integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat('' '', $1)';
CREATE FUNCTION replicate(text, integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat($1, $2)';
CREATE FUNCTION charindex(text, text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT strpos($2, $1)';
CREATE FUNCTION year(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::integer';
CREATE FUNCTION month(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1)::integer';
CREATE FUNCTION day(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1)::integer';
CREATE FUNCTION iif(boolean, anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN $1 THEN $2 ELSE $3 END';
CREATE FUNCTION isnumeric(text) RETURNS integer LANGUAGE sql IMMUTABLE
  AS $$SELECT CASE WHEN $1 ~ '^\s*[-+]?(\d+\.?\d*|\.\d+)([eE][-+]?\d+)?\s*$' THEN 1 ELSE 0 END$$;
CREATE FUNCTION round(double precision, integer) RETURNS numeric
  LANGUAGE sql IMMUTABLE AS 'SELECT round($1::numeric, $2)';
-- DATEADD(unit, n, date) and DATEDIFF(unit, start, end), the unit as text ('DAY', 'dd', ...).
CREATE FUNCTION dateadd(text, numeric, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
  SELECT $3 + CASE lower($1)
    WHEN 'year' THEN interval '1 year' WHEN 'yy' THEN interval '1 year' WHEN 'yyyy' THEN interval '1 year'
    WHEN 'month' THEN interval '1 month' WHEN 'mm' THEN interval '1 month' WHEN 'm' THEN interval '1 month'
    WHEN 'week' THEN interval '7 days' WHEN 'wk' THEN interval '7 days' WHEN 'ww' THEN interval '7 days'
    WHEN 'hour' THEN interval '1 hour' WHEN 'hh' THEN interval '1 hour'
    WHEN 'minute' THEN interval '1 minute' WHEN 'mi' THEN interval '1 minute' WHEN 'n' THEN interval '1 minute'
    WHEN 'second' THEN interval '1 second' WHEN 'ss' THEN interval '1 second' WHEN 's' THEN interval '1 second'
    ELSE interval '1 day' END * $2::integer $$;
CREATE FUNCTION datediff(text, timestamp, timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower($1)
    WHEN 'year' THEN extract(year FROM $3)::integer - extract(year FROM $2)::integer
    WHEN 'yy' THEN extract(year FROM $3)::integer - extract(year FROM $2)::integer
    WHEN 'yyyy' THEN extract(year FROM $3)::integer - extract(year FROM $2)::integer
    WHEN 'month' THEN (extract(year FROM $3)::integer * 12 + extract(month FROM $3)::integer) - (extract(year FROM $2)::integer * 12 + extract(month FROM $2)::integer)
    WHEN 'mm' THEN (extract(year FROM $3)::integer * 12 + extract(month FROM $3)::integer) - (extract(year FROM $2)::integer * 12 + extract(month FROM $2)::integer)
    WHEN 'm' THEN (extract(year FROM $3)::integer * 12 + extract(month FROM $3)::integer) - (extract(year FROM $2)::integer * 12 + extract(month FROM $2)::integer)
    WHEN 'hour' THEN floor(extract(epoch FROM date_trunc('hour', $3) - date_trunc('hour', $2)) / 3600)::integer
    WHEN 'hh' THEN floor(extract(epoch FROM date_trunc('hour', $3) - date_trunc('hour', $2)) / 3600)::integer
    WHEN 'minute' THEN floor(extract(epoch FROM date_trunc('minute', $3) - date_trunc('minute', $2)) / 60)::integer
    WHEN 'mi' THEN floor(extract(epoch FROM date_trunc('minute', $3) - date_trunc('minute', $2)) / 60)::integer
    WHEN 'n' THEN floor(extract(epoch FROM date_trunc('minute', $3) - date_trunc('minute', $2)) / 60)::integer
    WHEN 'second' THEN floor(extract(epoch FROM date_trunc('second', $3) - date_trunc('second', $2)))::integer
    WHEN 'ss' THEN floor(extract(epoch FROM date_trunc('second', $3) - date_trunc('second', $2)))::integer
    WHEN 's' THEN floor(extract(epoch FROM date_trunc('second', $3) - date_trunc('second', $2)))::integer
    ELSE ($3::date - $2::date) END $$;
-- CONVERT(VARCHAR(n), date, style): the text of a date in T-SQL's numbered styles (13/113/114
-- put '.' before the milliseconds, so that the text goes back into a date column).
CREATE FUNCTION convert_style(timestamp, integer) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT to_char($1, CASE $2
    WHEN 103 THEN 'DD/MM/YYYY' WHEN 3 THEN 'DD/MM/YY' WHEN 102 THEN 'YYYY.MM.DD' WHEN 2 THEN 'YY.MM.DD'
    WHEN 101 THEN 'MM/DD/YYYY' WHEN 1 THEN 'MM/DD/YY' WHEN 104 THEN 'DD.MM.YYYY' WHEN 105 THEN 'DD-MM-YYYY'
    WHEN 106 THEN 'DD Mon YYYY' WHEN 108 THEN 'HH24:MI:SS' WHEN 8 THEN 'HH24:MI:SS' WHEN 110 THEN 'MM-DD-YYYY'
    WHEN 111 THEN 'YYYY/MM/DD' WHEN 112 THEN 'YYYYMMDD' WHEN 23 THEN 'YYYY-MM-DD' WHEN 113 THEN 'DD Mon YYYY HH24:MI:SS.MS'
    WHEN 13 THEN 'DD Mon YYYY HH24:MI:SS.MS' WHEN 114 THEN 'HH24:MI:SS.MS' WHEN 120 THEN 'YYYY-MM-DD HH24:MI:SS'
    WHEN 20 THEN 'YYYY-MM-DD HH24:MI:SS' WHEN 121 THEN 'YYYY-MM-DD HH24:MI:SS.MS' WHEN 126 THEN 'YYYY-MM-DD"T"HH24:MI:SS.MS'
    ELSE 'Mon DD YYYY HH12:MIAM' END) $$;
CREATE FUNCTION convert_style(numeric, integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1::text';
CREATE FUNCTION convert_style(text, integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1';

-- @@IDENTITY / SCOPE_IDENTITY(): the last identity this session generated (NULL before any).
CREATE FUNCTION scope_identity() RETURNS numeric LANGUAGE plpgsql VOLATILE AS $$
BEGIN RETURN lastval(); EXCEPTION WHEN object_not_in_prerequisite_state THEN RETURN NULL; END $$;
-- FULLTEXTSERVICEPROPERTY('IsFullTextInstalled'): no SQL Server full-text service here.
CREATE FUNCTION fulltextserviceproperty(text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT 0';

-- text + text concatenates, as in T-SQL (NULL + text stays NULL).
CREATE FUNCTION text_plus(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = text_plus);
-- bit columns compared with 0/1.
CREATE FUNCTION bit_eq(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 = ($2 <> 0)';
CREATE FUNCTION bit_ne(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> ($2 <> 0)';
CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = bit_eq, NEGATOR = <>);
CREATE OPERATOR <> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = bit_ne, NEGATOR = =);

-- ---------------------------------------------------------------------------------------------
-- Tables: the login, the settings it loads, the PDV sale path, jalneMex's Sintegra and SPED Fiscal
-- exports and the Mivorio repositories (columns as their SQL names them).
-- ---------------------------------------------------------------------------------------------
CREATE TABLE TBL_ANALISE_CREDITO (
  CD_ENTIDADE integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_FUNDACAO timestamp,
  VL_LIMITE numeric(18,4) DEFAULT 0,
  VL_FATURAMENTO_ANUAL numeric(18,4),
  DT_CADASTRO timestamp DEFAULT now(),
  DT_ATUALIZACAO timestamp
);
CREATE TABLE TBL_ANALISE_CREDITO_CONSULTAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ENTIDADE integer,
  CD_ID_CONSULTA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_OBS varchar,
  DS_ORGAO varchar,
  DS_RESULTADO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_CONSULTA timestamp,
  X_EXCLUIR boolean
);
CREATE TABLE TBL_ARMAZENAMENTO_ARQUIVOS (
  DS_CLIENTE varchar,
  DS_DESTINATARIO varchar,
  DS_EMITENTE varchar,
  DS_FILIAL varchar,
  DT_ATUALIZACAO timestamp,
  DT_EMISSAO timestamp,
  IM_DANFE bytea,
  IM_XML bytea,
  IM_XML_CANCELAMENTO bytea,
  NR_CHAVE_ACESSO varchar,
  NR_CPFCNPJ_CLIENTE varchar,
  NR_CPFCNPJ_DESTINATARIO varchar,
  NR_CPFCNPJ_EMITENTE varchar,
  NR_CPFCNPJ_FILIAL varchar,
  NR_DOCUMENTO integer,
  NR_TAMANHO_DANFE integer,
  NR_TAMANHO_XML integer,
  NR_TIPO_ARQUIVO integer,
  VL_TOTAL numeric(18,4),
  X_CANCELADO boolean
);
CREATE TABLE TBL_ATIVIDADE_FEDERAL (
  CD_ATIVIDADE_FEDERAL integer,
  DS_ATIVIDADE_FEDERAL varchar,
  NR_CNAE varchar
);
CREATE TABLE TBL_CME (
  CD_CME integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CFOP_CONTRIBUINTE integer,
  CD_CFOP_ECF varchar,
  CD_CFOP_NAO_CONTRIBUINTE integer,
  CD_CME_DEVOLUCAO integer,
  CD_EMPRESA integer,
  CD_OPERACAO_FISCAL_BENEFICIO integer,
  CD_SITTRIBUTARIA_COFINS_ENTRADA integer,
  CD_SITTRIBUTARIA_COFINS_SAIDA integer,
  -- The IPI CST of entries and of exits (the nature screen's fields, as prjPDV's search
  -- frm_CME_SitTributaria_IPI_Entrada_IPI/_Saida_IPI names them).
  CD_SITTRIBUTARIA_IPI_ENTRADA integer,
  CD_SITTRIBUTARIA_IPI_SAIDA integer,
  CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA integer,
  CD_SITTRIBUTARIA_PIS_COFINS_SAIDA integer,
  CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS integer,
  CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS integer,
  CD_TRANSACAO integer,
  DS_CME varchar,
  -- The observation rules of the notes' items of this nature ("Regra OBS": the note's, by its
  -- items' rates, and each item's), texts whose @COLUMN placeholders take the items' values.
  DS_REGRA_OBS_ITEM varchar,
  DS_REGRA_OBS_NF varchar,
  DS_SITTRIBUTARIA varchar,
  NR_GERAR_PRODUTOS_FICHA_TECNICA integer,
  NR_TRIBUTACAO_ISSQN integer,
  X_ATIVO boolean,
  X_CALC_PRECO_VENDA_MARKUP boolean,
  X_CSLL boolean,
  X_DESABILITA_CALCULO_IMPOSTOS boolean,
  X_ESTOQUE boolean,
  X_FATURAMENTO boolean,
  X_FUNRURAL boolean,
  X_GERAR_OBS_PRODUTO_PRINCIPAL_FICHA_TECNICA boolean,
  X_ICMS_CONTRIBUINTE boolean,
  X_ICMS_NAO_CONTRIBUINTE boolean,
  X_II boolean,
  X_INSS boolean,
  X_INTEGRAR_PEDIDO_WEB boolean,
  X_IRRF boolean,
  X_REGRA_VENDA_SUBGRUPO boolean,
  X_SITTRIBUTARIA boolean,
  X_VENDA_ORDEM boolean
);
CREATE TABLE TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS numeric(18,4),
  AL_ICMS numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  AL_IPI numeric(18,4),
  AL_MARGEM_SUBST numeric(18,4),
  AL_PIS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_ENTRADA integer,
  CD_ITEM integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_SITTRIBUTARIA varchar,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_CFOP varchar,
  DS_CME varchar,
  DS_MATERIAL varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  NR_QUANTIDADE numeric(18,4),
  PR_REDUCAO numeric(18,4),
  PR_REDUCAO_ST numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_IPI numeric(18,4),
  VL_CUSTO_COMPRA numeric(18,4),
  VL_CUSTO_FINAL numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_FRETENF numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_OUTROS numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS (
  CD_ENTRADA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ACEITE_BOLETO timestamp,
  DT_ATUALIZACAO timestamp,
  DT_VENCIMENTO timestamp,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TBL_COMPRAS_ORDEM_COMPRA_PARCELAS (
  CD_ORDEM_COMPRA integer,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TBL_CONFIGURACOES_CAMPOS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  DS_CAMPO_NAME varchar,
  DS_CAMPO_TEXT varchar,
  DS_FORM_PESQUISA varchar,
  DS_TAG_CAMPO varchar,
  DS_TIPO_CAMPO varchar,
  DT_ATUALIZACAO timestamp,
  NR_CAMPOS integer,
  NR_TABINDEX integer,
  NR_VERSAO varchar,
  X_ENABLE boolean
);
CREATE TABLE TBL_CONFIGURACOES_GRID (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_COCBARRA varchar,
  CD_CODUSUARIO integer,
  CD_INDICE_COLUNA integer,
  DS_APLICACAO varchar DEFAULT 'PDV',
  DS_COLUNA varchar,
  DS_COLUNA_DATA_PROPERTY varchar,
  DS_COLUNA_HEADER varchar,
  DS_FORM_PESQUISA varchar,
  DS_NOME_GRID varchar,
  NR_COLUNAS integer,
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_ACRESCIMO_RATEADO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  X_VISIVEL boolean
);
CREATE TABLE TBL_CONFIGURACOES_ORCAMENTOS (
  CD_CARTEIRA integer,
  CD_CONFIGURACAO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FILIAL_ORIGEM_TRANSFERENCIA integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_SERIE_PADRAO_NF integer,
  CD_SERIE_PADRAO_NFS integer,
  CD_STATUS_PADRAO integer,
  CD_STATUS_SITUACAO integer,
  CD_TIPO_ORCAMENTO_PADRAO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_IMPOSTOS_PADRAO varchar,
  DS_LOGIN varchar,
  DS_LOGINAT varchar,
  DS_VALIDADE_PADRAO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_DIAS_PADRAO_VENCIMENTO integer,
  NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS integer,
  NR_RELATORIO_PADRAO integer,
  NR_TELA_ORCAMENTO_ABRIR integer,
  VL_FRETE numeric(18,4),
  VL_FRETE_TIPO_ORCAMENTO numeric(18,4),
  VL_SERVICOS_AVISTA numeric(18,4),
  X_ATUALIZAR_VALORES_FATURAR_ORCAMENTO_VENCIDO boolean,
  X_ATUALIZAR_VALORES_TABELA_PRECO_ALTERAR_FR_PAGTO boolean,
  X_ATUALIZA_REGRA_OBS_GERAR_NF boolean,
  X_ATUALIZA_VALOR_ORCAMENTO_VENCIMENTO boolean,
  X_CANCELAR_NOTA_FISCAL_VINCULADA boolean,
  X_EMITIR_SOM_ALERTA_ORCAMENTO_PENDENTE boolean,
  X_EXIBIR_ADIANTAMENTO_CLIENTE boolean,
  X_EXIBIR_CONSULTA_ESTOQUE_LOTES boolean,
  X_EXIBIR_ITENS_PESQUISA boolean,
  X_EXPORTAR_OBS_ITEM boolean,
  X_FATURAMENTO_RAPIDO boolean,
  X_FINALIZAR_AUTORIZAR boolean,
  X_FINALIZAR_ORCAMENTO_GERAR_PEDIDO boolean,
  X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF boolean,
  X_GERAR_NF_TRANSFERENCIA_AUTOMATICA boolean,
  X_GRAVAR_ITENS_PESQUISA boolean,
  X_HABILITAR_COMISSAO boolean,
  X_HABILITAR_DESCONTO_JANELA_GRAVAR_ITENS boolean,
  X_IMPORTAR_OBSERVACAO_ORCAMENTO_NFCE boolean,
  X_METODO_CALCULO_MARGEM boolean,
  X_OBRIGAR_INDICADOR_VENDA boolean,
  X_OBRIGAR_INFORMAR_SITUACAO boolean,
  X_OBRIGATORIO_INFORMAR_TIPO_ORCAMENTO boolean,
  X_OBS_CARTEIRA_NF boolean,
  X_OBS_FORMA_PAGAMENTO_NF boolean,
  X_OBS_VENDEDOR_NF boolean,
  X_PERMITIR_GERAR_SOLICITACAO_TRANSFERENCIA_DIFERENCA_ESTOQUE boolean,
  X_STATUS_SITUACAO_FATURAMENTO_LIMITE_CREDITO_DISPONIVEL boolean,
  X_SUGERIR_OBS_NF_PRODUTO boolean,
  X_UTILIZAR_VL_CUSTO_DIGITADO boolean,
  X_VALIDAR_CARTEIRA_FORMA_PAGAMENTO boolean,
  X_VALIDAR_COMISSAO_TABELA_PRECO boolean,
  X_VALIDAR_DESCONTO_VL_MINIMO_VENDA boolean,
  X_VALIDAR_ESTOQUE_GERAR_PEDIDO boolean,
  X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO boolean,
  X_VALIDAR_PROMOCAO_GRAVAR_ITENS_PESQUISA boolean,
  X_VALIDAR_SALDO_IMPORTACAO_PARCIAL boolean,
  X_VALIDAR_VENCIMENTO boolean,
  X_VALIDAR_VENDAS_APRAZO boolean,
  X_VALIDA_ESTOQUE boolean,
  X_ZERAR_DESCONTO_ALTERAR_FORMA_PAGAMENTO boolean
);
CREATE TABLE TBL_CONFIGURACOES_ORDEM_SERVICO (
  CD_CARTEIRA integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_SERIE_PADRAO_NF integer,
  CD_SERIE_PADRAO_NFS integer,
  CD_STATUS_PADRAO integer,
  CD_STATUS_SITUACAO integer,
  CD_TIPO_DOCUMENTO_DEVOLUCAO integer,
  CD_TIPO_DOCUMENTO_ENTRADA integer,
  CD_TIPO_DOCUMENTO_SAIDA integer,
  NR_FORMA_EXPORTACAO_ORCAMENTO integer,
  NR_TELA_ORDEM_SERVICO_ABRIR integer,
  X_ATUALIZA_REGRA_OBS_GERAR_NF boolean,
  X_CLIENTE_OBRIGATORIO boolean,
  X_DESATIVAR_SITUACAO boolean,
  X_EXIBIR_OS_CANCELADA boolean,
  X_FINALIZAR_ORDEM_SERVICO_GERAR_ORCAMENTO boolean,
  X_GERAR_ANOTACAO_AGENDA_COMPROMISSO_INDIVIDUAL_PRODUTO_DATA_ENTREGA boolean,
  X_GERAR_ORDEM_PRODUCAO_SOMENTE_PRODUTOS boolean,
  X_GERAR_PARCELAS_DT_ENTREGA boolean,
  X_GERAR_VEICULO_OS_AGRUPADA boolean,
  X_GRAVA_OBS_CADASTRO_CLIENTE_NA_OBS_DA_OS boolean,
  X_IMPORTAR_OBS_ITEM_OS_PARA_NF boolean,
  X_PERMITE_DETALHAR_SERVICOS boolean,
  X_PERMITIR_ALTERAR_OBS_TRANSPORTE_OS_FATURADA boolean,
  X_TECNICO_VENDEDOR boolean,
  X_VALIDAR_PENDENCIA_FINANCEIRA boolean,
  X_VALIDA_ESTOQUE boolean,
  X_VALIDA_ESTOQUE_MATERIA_PRIMA boolean
);
CREATE TABLE TBL_CONFIGURACOES_PAF_ECF (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_LAUDO varchar,
  DS_MD5 varchar,
  DS_MD5_RETARGUARDA varchar,
  DS_TIPO_VALIDACAO varchar,
  DS_VERSAO_ER_PAF varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  NR_ARQUIVOS integer
);
CREATE TABLE TBL_CONFIGURACOES_PEDIDOS (
  CD_CARTEIRA integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_PEDIDOS integer,
  X_ATUALIZA_VALOR_VENDA_ALTERA_FORMA_PAGAMENTO boolean,
  X_CALCULA_DESCONTO boolean,
  X_EXIBIR_DADOS_ESTOQUE boolean,
  X_EXIBIR_ITENS_PESQUISA boolean,
  X_EXPORTAR_OBS_ORDEM_PRODUCAO boolean,
  X_FINALIZA_ORDEM_PRODUCAO_GERADA boolean,
  X_GERAR_ITENS_ORDEM_ALFABETICA boolean,
  X_OBS_CARTEIRA_NF boolean,
  X_OBS_FORMA_PAGAMENTO_NF boolean,
  X_OBS_VENDEDOR_NF boolean,
  X_USA_RESTRICAO boolean,
  X_VALIDA_ESTOQUE boolean,
  X_GERAR_REQUISICAO_IMPORTAR_COTEPE boolean DEFAULT false
);
CREATE TABLE TBL_CONFIGURACOES_PERSONALIZACAO (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ID_MIVORIO varchar,
  CD_REVENDA_MIVORIO varchar,
  CD_TIPO_EMPRESA varchar,
  CHECKSUM varchar,
  DS_DATABASE varchar,
  DS_FILIAL_NAO_UTILIZA_PDV varchar,
  DS_REVENDA varchar,
  NR_ACESSOS_LIBERADOS varchar,
  NR_CNPJCPF varchar,
  NR_CODIGO_REGISTRO varchar,
  NR_COMPUTADOR varchar,
  NR_EMPRESAS_LIBERADAS varchar,
  NR_QUANTIDADE_CAIXAS varchar,
  X_AGRICOLA boolean,
  X_ARMAZENA_XML boolean,
  X_COMPRAS boolean,
  X_CRM boolean,
  X_CTE boolean,
  X_DDA boolean,
  X_ESTOQUE boolean,
  X_EXPORTAR boolean,
  X_FATURAMENTO boolean,
  X_FINANCEIRO boolean,
  X_NFE boolean,
  X_NFSE boolean,
  X_PDV boolean,
  X_PDV_STANDALONE boolean,
  X_PEDIDO_WEB boolean,
  X_SPED boolean,
  X_WEBSERVICE_PERSONALIZACAO boolean
);
CREATE TABLE TBL_CONFIGURACOES_SERVER_APP (
  DS_VERSAO varchar,
  NR_SEGUNDOS integer,
  X_CONTROLA_APENAS_LICENCA boolean
);
CREATE TABLE TBL_CONTABIL_PLANO_CONTAS (
  CD_CONTA bigint GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CONTA_CREDITO integer,
  CD_CONTA_CTB_CREDITO integer,
  CD_CONTA_CTB_DEBITO integer,
  CD_CONTA_DEBITO integer,
  CD_CONTA_VINCULADA integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ABREVIACAO varchar,
  DS_CLASSIFICACAO varchar,
  DS_CONTA varchar,
  DT_ATUALIZACAO timestamp,
  -- Set when the account is made (the programs insert accounts without it); the chart export filters on it.
  DT_CADASTRO timestamp DEFAULT now(),
  NR_CPFCNPJ varchar,
  NR_NATUREZA varchar,
  NR_NIVEL integer,
  X_ATIVO boolean,
  X_ATRIBUTO integer,
  X_CONTA_IMPOSTO boolean,
  X_TIPO boolean
);
CREATE TABLE TBL_CONTABIL_PLANO_CONTAS_1 (

);
CREATE TABLE TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO (
  CD_CONTA_CTB_CLIENTE_FINAL bigint,
  CD_CONTA_CTB_CLIENTE_INICIAL bigint,
  CD_CONTA_CTB_FORNECEDOR_FINAL bigint,
  CD_CONTA_CTB_FORNECEDOR_INICIAL bigint,
  CD_EMPRESA integer,
  DS_CLASSIFICACAO_CLIENTE varchar,
  DS_CLASSIFICACAO_EXTERIOR varchar,
  DS_CLASSIFICACAO_FORNECEDOR varchar,
  DS_CLASSIFICACAO_FORNECEDOR_EXTERIOR varchar
);
CREATE TABLE TBL_CONVENIOS (
  CD_CONVENIO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_CONVENIO varchar,
  NR_DIAS_MINIMO_VENCIMENTO integer,
  NR_DIA_VENCIMENTO integer,
  NR_MELHOR_DIA integer
);
CREATE TABLE TBL_CUSTOS_DESDOBRADOS (
  CD_CENTRO_CUSTO integer,
  CD_CENTRO_CUSTO_COFINS_RETIDO integer,
  CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO integer,
  CD_CENTRO_CUSTO_COMPRA integer,
  CD_CENTRO_CUSTO_PIS_RETIDO integer,
  CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO integer,
  CD_CENTRO_CUSTO_SAIDA integer,
  CD_CENTRO_CUSTO_SAIDA_SUBGRUPO integer,
  CD_CENTRO_CUSTO_VENDA integer,
  CD_COLABORADOR integer,
  CD_CONTA_CORRENTE integer,
  CD_CONTA_GERENCIAL integer,
  CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO integer,
  CD_CONTA_GERENCIAL_ENTRADA integer,
  CD_CONTA_GERENCIAL_PIS_RETIDO integer,
  CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO integer,
  CD_CONTA_GERENCIAL_SAIDA integer,
  CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_ITEM_PARCELA integer,
  CD_LANCAMENTO integer,
  CD_OBRA integer,
  CD_OPERACAO integer,
  CD_ORIGEM integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VEICULO integer,
  DS_NOME_FORMULARIO varchar,
  DS_OBS varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_COMPETENCIA varchar,
  DT_EMISSAO timestamp,
  DT_LANCAMENTO timestamp,
  DT_PAGAMENTO timestamp,
  DT_VENCIMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELA integer,
  NR_PARCELAS integer,
  NR_PERCENTUAL numeric(18,4),
  PR_DESDOBRADO numeric(18,4),
  VL_COFINS_RETIDO numeric(18,4),
  VL_CUSTO numeric(18,4),
  VL_PIS_RETIDO numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_ITEM numeric(18,4),
  VL_TOTAL_NF numeric(18,4)
);
CREATE TABLE TBL_EMPRESAS (
  CD_EMPRESA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CENTRO_CUSTO_TARIFA_TEF integer,
  CD_CONTA_CORRENTE_TARIFA_TEF integer,
  CD_CONTA_CTB_ADIANTAMENTO_CLIENTE_AUTOMATICO integer,
  CD_CONTA_CTB_TARIFA_TEF integer,
  CD_CONTA_GERENCIAL_TARIFA_TEF integer,
  CD_EMPRESA_MIVORIO integer,
  CD_ENTIDADE integer,
  CD_HISTORICO_TARIFA_TEF integer,
  CD_MODELO integer,
  DS_EMPRESA varchar,
  NR_CNPJ varchar,
  NR_CNPJCPF varchar,
  NR_CODIGO_PRODUTO_NFE integer,
  NR_DIAS_LIBERAR_VENDAS integer,
  NR_PADRAO_LEI_TRANSPARENCIA integer,
  NR_PREFIXO_EAN varchar,
  -- The line of business (Mivorio's Empresa.RamoAtividade; 5, fuel retail, makes the I-SIMP invoice
  -- lines carry the product's dosage).
  NR_RAMO_ATIVIDADE integer,
  NR_REGIME_TRIBUTACAO integer,
  NR_TIPO_EMPRESA varchar,
  X_DESDOBRA_PLANO_GERENCIAL_BAIXAS boolean,
  X_DIVIDE_COMISSAO_VENDEDOR boolean,
  X_GERAR_CONTA_ADIANTAMENTO_CLIENTE_AUTOMATICO boolean,
  X_GERA_CONTA_CTB_AUTOMATICA boolean,
  X_GERA_MSG_CONSUMO_OP boolean,
  X_NATUREZA_ESTOQUE_USUARIO boolean,
  X_USA_CONTA_CTB_MATRIZ_FILIAL boolean,
  X_USA_CONTROLE_ALMOXARIFADO boolean,
  X_USA_CONTROLE_LOTES boolean,
  X_USA_TIPO_EMBALAGEM boolean
);
CREATE TABLE TBL_EMPRESAS_FILIAIS (
  CD_FILIAL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ALMOXARIFADO_PADRAO integer,
  CD_CME_DUF integer,
  CD_CME_FUF integer,
  CD_CONTA_CORRENTE_CAIXA integer,
  CD_CONTA_CORRENTE_DEVOLUCAO integer,
  CD_CONTA_CTB_RECEITA_AVISTA integer,
  CD_CONTA_CTB_RECEITA_SERVICOS_AVISTA integer,
  CD_EMPRESA integer,
  CD_EMPRESA_MIVORIO integer,
  CD_ENTIDADE integer,
  CD_ENTIDADE_ESCRITORIO_CTB integer,
  CD_FILIAL_MIVORIO integer,
  CD_HISTORICO_ADIANTAMENTO_CLIENTE integer,
  CD_HISTORICO_ADIANTAMENTO_FORNECEDOR integer,
  CD_HISTORICO_DEVOLUCAO integer,
  CD_HISTORICO_RECEITAS integer,
  -- SIGA files of frm_Exportar_Outros (Mivorio's Servico.Siga and Servico.EmpresaFilial): the branch's
  -- technical manager (an entity) and SEAPA registration (NR_SEAPA, as frm_Exportar_Outros.Siga_e_ClaCereais names it).
  CD_RESPONSAVEL_TECNICO integer,
  CD_TABELA_PRECO integer,
  DS_FILIAL varchar,
  DS_LOGOMARCA varchar,
  DS_NOME_NOTA_OUTRAS varchar,
  DS_NOME_NOTA_VENDAS varchar,
  DS_SOFTWARE_NFSE varchar,
  DS_URL_ARMAZENAMENTO_XML varchar,
  NR_CASAS_DECIMAIS_QUANTIDADES integer,
  NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA integer,
  NR_CASAS_DECIMAIS_VALOR_UNITARIO integer,
  NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA integer,
  NR_FORMA_FATURAMENTO_ORCAMENTO integer,
  NR_FORMA_FATURAMENTO_ORDEM_SERVICO integer,
  NR_REGIME_APURACAO_CUSTOS numeric(18,4),
  NR_RENASEM integer,
  NR_SEAPA varchar,
  X_DANFE_PAI_RET boolean,
  X_DATA_HORA_SAIDA_NF boolean,
  X_HABILITAR_PERSONALIZACAO_MENU boolean,
  X_NOME_VENDA_MATERIAIS boolean,
  X_PLANO_PADRAO_INTEGRACAO_CONTABIL boolean,
  X_SEG_NR_FORM boolean,
  X_USA_CONTROLE_ENTREGA boolean,
  X_VALIDAR_LICENCA_POLICIA_FEDERAL_ENTIDADE boolean
);
CREATE TABLE TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  DS_ENDERECO_ENTREGA_EMBALAGEM varchar,
  DS_ENDERECO_FTP_CTE varchar,
  DS_ENDERECO_FTP_DEMAIS_ARQUIVOS varchar,
  DS_ENDERECO_FTP_NFE varchar,
  DS_SENHA_FTP varchar,
  DS_USUARIO_FTP varchar,
  NR_NOME_ARQUIVOS integer,
  X_ENDERECO_FTP_NFE_CNPJ boolean,
  X_GRAVA_XML_CTE_FTP boolean,
  X_GRAVA_XML_NFE_FTP boolean
);
CREATE TABLE TBL_EMPRESAS_FILIAIS_METAS_COMISSAO (
  CD_GRUPO integer,
  CD_SUBGRUPO integer,
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4)
);
CREATE TABLE TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_SERIE integer,
  CD_SERIE_ENVIAR_DADOS_NFSE integer,
  CD_SINTEGRA integer,
  DS_ESPECIE_NF varchar,
  DS_NOME_NOTA_VENDAS varchar,
  DS_SERIE varchar,
  NR_LOTE_NFSE integer,
  NR_NSU integer,
  NR_SERIE_DANFE varchar,
  NR_ULTIMA_NOTA integer,
  NR_ULTIMA_NSU integer,
  NR_ULTIMO_VOLUME numeric(18,4),
  X_ATIVO boolean,
  X_CONTINGENCIA_SCAN boolean,
  X_DIGITACAO_RETROATIVA boolean,
  X_FATURA boolean,
  X_PERMITE_DETALHAR_SERVICOS boolean
);
CREATE TABLE TBL_EMPRESAS_FLUXOGRAMA_SITUACOES (
  CD_EMPRESA integer,
  CD_ITEM integer,
  CD_STATUS integer
);
CREATE TABLE TBL_ENDERECO_CIDADES (
  CD_CIDADE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ESTADO integer,
  CD_RAIS varchar,
  DS_CIDADE varchar,
  DS_UF varchar,
  NR_CEP varchar,
  X_ESTRANGEIRA boolean,
  NR_CPFCNPJ_PREFEITURA varchar
);
CREATE TABLE TBL_ENDERECO_ESTADOS (
  CD_ESTADO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_ICMS_DENTRO numeric(18,4),
  CD_CONFIGURACAO_PAF_ECF varchar,
  CD_PAIS integer,
  DS_CAMPO_DOIS varchar,
  DS_CAMPO_HUM varchar,
  DS_CAMPO_TRES varchar,
  DS_ESTADO varchar,
  DS_MARCARA_INSCRICAO varchar,
  DS_UF varchar
);
CREATE TABLE TBL_ENTIDADES (
  CD_ENTIDADE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_FUNRURAL numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_ATIVIDADE_FEDERAL integer,
  CD_CARTEIRA integer,
  CD_CIDADE integer,
  CD_CIDADE_COBRANCA integer,
  CD_CIDADE_ENTREGA integer,
  CD_CIDADE_TRABALHO integer,
  CD_CIDADE_TRABALHO_CONJUGE integer,
  CD_CLASSIFICACAO integer,
  CD_CLIENTE integer,
  CD_CONVENIO integer,
  CD_EMPRESA_CONVENIO integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_GRUPO integer,
  CD_IMPORTACAO integer,
  CD_MOEDA integer,
  CD_ORIGEM integer,
  CD_REGIAO integer,
  CD_TABELA_PRECO integer,
  CD_TIPO integer,
  CD_TIPO_ORCAMENTO integer,
  CD_TRANSPORTADOR integer,
  CD_TRANSPORTADOR_REDESPACHO integer,
  CD_TRIBUTACAO integer DEFAULT 1,
  CD_UNIDADE integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  CD_VENDEDOR_INDICADOR integer,
  DS_BAIRRO varchar,
  DS_BAIRRO_COBRANCA varchar,
  DS_BAIRRO_ENTREGA varchar,
  DS_BAIRRO_TRABALHO varchar,
  DS_BAIRRO_TRABALHO_CONJUGE varchar,
  DS_COMENTARIO varchar,
  DS_COMPLEMENTO varchar,
  DS_COMPLEMENTO_COBRANCA varchar,
  DS_COMPLEMENTO_ENDERECO_TRABALHO varchar,
  DS_COMPLEMENTO_ENTREGA varchar,
  DS_COMPLEMENTO_TRABALHO_CONJUGE varchar,
  DS_CONJUGUE varchar,
  DS_CONTATO varchar,
  DS_CONTATO_FONE varchar,
  DS_EMAIL varchar,
  DS_EMAIL_BOLETO varchar,
  DS_EMAIL_CONJUGE varchar,
  DS_EMAIL_ORCAMENTO varchar,
  DS_EMAIL_ORD_COMPRA varchar,
  DS_EMAIL_PEDIDO varchar,
  DS_EMPREGO_ANTERIOR varchar,
  DS_EMPRESAANT varchar,
  DS_EMPRESA_CONJUGE varchar,
  DS_ENDERECO varchar,
  DS_ENDERECO_COBRANCA varchar,
  DS_ENDERECO_ENTREGA varchar,
  DS_ENDERECO_TRABALHO varchar,
  DS_ENDERECO_TRABALHO_CONJUGE varchar,
  DS_ENTIDADE varchar,
  DS_ESCOLARIDADE varchar,
  DS_ESTADO_CIVIL varchar,
  DS_FANTASIA varchar,
  DS_FILIAIS_ACESSO varchar,
  DS_FILIAL_ENTIDADE varchar,
  DS_HOME_PAGE varchar,
  DS_LETRA varchar,
  DS_LETRA_COBRANCA varchar,
  DS_LETRA_ENTREGA varchar,
  DS_MAE varchar,
  DS_NATURALIDADE varchar,
  DS_OBS varchar,
  DS_OBS_NF varchar,
  DS_PAI varchar,
  DS_PROFISSAO varchar,
  DS_PROFISSAO_CONJUGE varchar,
  DS_RG_ORGAO_EMISSOR varchar,
  DS_TEMPO_RESIDENCIA varchar,
  DS_TIPO_RESIDENCIA varchar,
  DS_UF_RG varchar,
  DT_ABERTURA timestamp,
  DT_ADMISSAO timestamp,
  DT_ADMISSAO_CONJUGE timestamp,
  DT_ANIVERSARIO timestamp,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_EMISSAO_RG timestamp,
  DT_LIMITE_CREDITO_CONVENIO timestamp,
  DT_NASCIMENTO_CONJUGE timestamp,
  DT_REGISTRO_JUNTA_COMERCIAL timestamp,
  DT_ULTIMA_COMPRA timestamp,
  DT_ULTIMA_VENDA timestamp,
  NR_CAIXAPOSTAL varchar,
  NR_CAIXAPOSTAL_COBRANCA varchar,
  NR_CAIXAPOSTAL_ENTREGA varchar,
  NR_CELULAR varchar,
  NR_CEP varchar,
  NR_CEP_COBRANCA varchar,
  NR_CEP_ENTREGA varchar,
  NR_CEP_TRABALHO varchar,
  NR_CEP_TRABALHO_CONJUGE varchar,
  NR_CPFCNPJ varchar,
  NR_CPFCNPJ_SEM_FORMATO varchar,
  NR_CPF_CONJUGE varchar,
  NR_CREA integer,
  NR_DDD varchar,
  NR_DDD_CELULAR varchar,
  NR_DDD_EMPRESA_CONJUGE varchar,
  NR_DDD_FAX varchar,
  NR_DDD_RESIDENCIAL varchar,
  NR_DDD_TRABALHO varchar,
  NR_DIAS_DESCONTO_BOLETO integer,
  NR_DIAS_LIBERAR_VENDAS integer,
  NR_DIAS_PROTESTO integer,
  NR_DIAS_VALIDADE_ORCAMENTO integer,
  NR_FAX varchar,
  NR_IE varchar,
  NR_IE_PRODUTOR_RURAL varchar,
  NR_IE_SUBSTITUTO varchar,
  NR_IE_SUFRAMA varchar,
  NR_INSCMUNICIPAL integer,
  NR_INSCRICAO_JUNTA_COMERCIAL varchar,
  NR_MELHOR_DIA integer,
  NR_MELHOR_DIA_DA_VIRADA integer,
  NR_NUMERO integer,
  NR_NUMERO_COBRANCA integer,
  NR_NUMERO_ENTREGA integer,
  NR_PERIODICIDADE_VENDA integer,
  NR_REGISTRO_INTERNACIONAL integer,
  NR_RG varchar,
  NR_RG_CONJUGE varchar,
  NR_SEQUENCIAL integer DEFAULT 0,
  NR_TELEFONE varchar,
  NR_TELEFONE_EMPRESA_CONJUGE varchar,
  NR_TELEFONE_RESIDENCIAL varchar,
  NR_TELEFONE_TRABALHO varchar,
  NR_TIPO_CLIENTE_SERVICO_COMUNICACAO integer,
  PR_COMISSAO numeric(18,4),
  PR_COMISSAO_SERV numeric(18,4),
  PR_COMISSAO_VENDEDOR numeric(18,4),
  PR_COTA_CAPITAL_FUNRURAL numeric(18,4),
  PR_DESCONTO_FINANCEIRO numeric(18,4) DEFAULT 0,
  PR_DESC_BOLETO numeric(18,4),
  PR_JUROS_BOLETO numeric(18,4),
  PR_MAXIMO_DESCONTO_APRAZO numeric(18,4),
  PR_MAXIMO_DESCONTO_AVISTA numeric(18,4),
  PR_MULTA_BOLETO numeric(18,4),
  VL_ALUGUEL numeric(18,4),
  VL_LIMITE_CREDITO_CONVENIO numeric(18,4),
  VL_OUTRAS_RENDAS numeric(18,4),
  VL_PARCELA_FINANCIAMENTO_RESIDENCIA numeric(18,4),
  VL_RENDA_FAMILIAR numeric(18,4),
  VL_SALARIO numeric(18,4),
  VL_SALARIO_CONJUGE numeric(18,4),
  VL_ULTIMA_COMPRA numeric(18,4),
  VL_ULTIMA_VENDA numeric(18,4),
  X_ATIVO boolean,
  X_CLIENTE boolean,
  X_CONTRIBUINTE boolean,
  X_CONTRIBUINTE_REGIME_ESPECIAL boolean,
  X_DESCONTA_RETENCAO_TOTAL_NF boolean,
  X_ENTIDADE_PUBLICA boolean DEFAULT false,
  X_ENVIAR_BOLETO_PDF boolean,
  X_ENVIAR_DANFE_PDF boolean,
  X_ENVIAR_SPC boolean,
  X_EXIBIR_HISTORICO_MOVIMENTACAO boolean,
  X_EXIGE_ORDEM_COMPRA boolean,
  X_FATURAMENTO_BLOQUEADO boolean,
  X_FORNECEDOR boolean,
  X_FUNCIONARIO boolean,
  X_ISENTO_ICMS boolean,
  X_ISENTO_PIS_COFINS boolean,
  X_PERMITE_GERAR_REMESSA boolean,
  X_PRECO_VENDA_CUSTO_MEDIO boolean,
  X_PRODUTOR_RURAL boolean,
  X_RETEM_COFINS boolean,
  X_RETEM_CSLL boolean,
  X_RETEM_INSS boolean,
  X_RETEM_IRRF boolean,
  X_RETEM_ISS boolean,
  X_RETEM_PIS boolean,
  X_TRANSPORTADOR boolean,
  X_VENDEDOR boolean
);
CREATE TABLE TBL_ENTIDADES_ADIANTAMENTOS (
  CD_CONTA_CORRENTE_ENTRADA integer,
  CD_CONTA_CORRENTE_SAIDA integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_LCTO_CR integer,
  CD_LCTO_TRANSFERENCIA integer,
  CD_TRANSFERENCIA integer,
  DS_REFERENTE varchar,
  DT_LANCAMENTO timestamp,
  NR_PARCELA integer,
  ST_PDV varchar,
  VL_ENTRADA numeric(18,4),
  VL_SAIDA numeric(18,4),
  VL_SALDO numeric(18,4),
  X_ADTO_CLIENTE boolean
);
CREATE TABLE TBL_ENTIDADES_CLASSIFICACAO (
  CD_CLASSIFICACAO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_CLASSIFICACAO varchar,
  NR_TIPO_CLASSFICACAO integer,
  X_CONTRIBUINTE boolean,
  X_GERAR_GRUPO_DIFAL_NFE boolean,
  X_GERA_GRUPO_DESTINATARIO_NFCE boolean
);
CREATE TABLE TBL_ENTIDADES_CONDICOES_ESPECIAIS (
  CD_ENTIDADE integer,
  CD_FORMA_PAGAMENTO integer,
  CD_MATERIAL integer,
  CD_SUBGRUPO integer,
  PR_DESCONTO numeric(18,4),
  VL_VENDA numeric(18,4)
);
CREATE TABLE TBL_ENTIDADES_DADOS_ADICIONAIS (
  CD_ENTIDADE integer,
  DT_LIBERA_VENDA_PF timestamp,
  DT_LICENCA_PF timestamp,
  DT_PROTOCOLO_PF timestamp,
  NR_LICENCA_PF integer
);
CREATE TABLE TBL_ENTIDADES_LIMITE_CREDITO (
  CD_ENTIDADE integer,
  CD_ITEM integer,
  CD_ITEM_BAIXA integer,
  CD_LANCAMENTO_CHEQUE varchar,
  CD_LANCAMENTO_CR integer,
  CD_LANCAMENTO_FATURAMENTO integer,
  CD_ORIGEM integer,
  CD_PDV integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_OBS varchar,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELA_BAIXA integer,
  VL_CREDITO numeric(18,4),
  VL_DEBITO numeric(18,4)
);
CREATE TABLE TBL_ENTIDADES_PESSOAS_AUTORIZADAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ENTIDADE integer,
  CD_ENTIDADE_AUTORIZADA integer,
  CD_ITEM integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_OBS varchar,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_ATUALIZACAO timestamp,
  IM_ASSINATURA bytea,
  IM_FOTO bytea,
  VL_PERMITIDO numeric(18,4)
);
CREATE TABLE TBL_ENTIDADES_PRODUTOS_AUTORIZADOS (
  CD_ENTIDADE integer,
  CD_MATERIAL integer
);
CREATE TABLE TBL_ENTIDADES_VENDEDORES (
  CD_ENTIDADE integer,
  CD_VENDEDOR integer
);
CREATE TABLE TBL_FINANCEIRO_CARTEIRA (
  CD_CARTEIRA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CONVENIO integer,
  DS_ABREVIACAO varchar,
  DS_CARTEIRA varchar,
  NR_PADRAO_VALOR_VENDA numeric(18,4),
  VL_MINIMO_ORCAMENTOS numeric(18,4),
  VL_MINIMO_PEDIDOS numeric(18,4),
  X_ATIVO boolean,
  X_DUPLICATA boolean,
  X_EXIBIR_ABERTURA_FECHAMENTO_CAIXA boolean,
  X_IMPRIME_BOLETO boolean,
  X_REMESSA_BOLETOS boolean,
  X_SOMENTE_COMPRA boolean,
  X_SOMENTE_VENDA boolean
);
CREATE TABLE TBL_FINANCEIRO_CARTEIRA_FORMAS_PAGAMENTO_VINCULADA (
  CD_CARTEIRA integer,
  CD_FORMA_PAGAMENTO integer
);
CREATE TABLE TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CAIXA integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CONTA_CORRENTE integer,
  CD_CONTA_ENTRADA integer,
  CD_CONTA_SAIDA integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_ENTRADA_COMPRA integer,
  CD_FILIAL integer,
  CD_HISTORICO integer,
  CD_NOTA integer,
  CD_NOTA_FATURAMENTO integer,
  CD_ORIGEM_DADOS integer,
  CD_PDV integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_TABELA_CONTABIL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ESPECIE varchar,
  DS_OBS varchar,
  DS_OPERACAO varchar,
  DS_REFERENTE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_CONTABIL timestamp,
  DT_EMISSAO timestamp,
  DT_LANCAMENTO timestamp,
  NR_CHEQUE varchar,
  NR_DOCUMENTO integer,
  NR_SERIE_ECF varchar,
  VL_ENTRADA numeric(18,4),
  VL_SAIDA numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CAIXA integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CONTA_CORRENTE_ENTRADA integer,
  CD_CONTA_CORRENTE_SAIDA integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_FILIAL integer,
  CD_HISTORICO integer,
  CD_MOEDA integer,
  CD_NOTA integer,
  CD_OPERACAO integer,
  CD_ORIGEM_DADOS integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_TABELA_CONTABIL integer,
  CD_TRANSFERENCIA integer GENERATED BY DEFAULT AS IDENTITY,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_OBS varchar,
  DS_REFERENTE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_TRANSFERENCIA timestamp,
  NR_CHEQUE varchar,
  NR_DOCUMENTO integer,
  NR_SERIE_ECF varchar,
  VL_MOEDA numeric(18,4),
  VL_TRANSFERENCIA numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_FORMAS_PAGAMENTO (
  CD_FORMA_PAGAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA_PDV integer,
  CD_CONTA_CORRENTE integer,
  CD_ENTIDADE_TEF integer,
  CD_MOEDA integer,
  CD_TIPO_PAGAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ABREVIACAO varchar,
  DS_FORMA_PAGAMENTO varchar,
  DS_FORMA_PAGAMENTO_ECF varchar,
  DT_ATUALIZACAO timestamp,
  NR_BANDEIRA_CARTAO_NFE varchar,
  NR_DIA_PADRAO_VENCIMENTO integer,
  NR_DIA_PADRAO_DA_VIRADA integer,
  NR_FORMA_PAGAMENTO_NFE integer,
  NR_MELHOR_DIA integer,
  NR_METODO_INDICE_VENDA numeric(18,4),
  NR_METODO_TITULOS_VENCIDO_FIM_SEMANA integer,
  NR_PADRAO_GERAR_FINANCEIRO_TEF integer,
  NR_TIPO_PADRAO_IMPORTACAO integer,
  NR_TIPO_PAGAMENTO_TEF_NFE integer,
  PR_ADICIONAL_PARCELAS numeric(18,4),
  PR_ADMINISTRADORA_TEF numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO_SUGERIDO numeric(18,4),
  PR_INDICE_VENDA numeric(18,4),
  PR_JURO_COMPOSTO numeric(18,4),
  PR_MAXIMO_DESCONTO numeric(18,4),
  VL_ADICIONAL_PARCELAS numeric(18,4),
  VL_MAXIMO_DESCONTO numeric(18,4),
  VL_MINIMO_PARCELA numeric(18,4),
  VL_MINIMO_VENDA_PERMITIR_DESCONTO numeric(18,4),
  X_ABRE_GAVETA_PDV boolean,
  X_ABRIR_DETALHAMENTO_PARCELAS_FECHAMENTO_VENDA_PDV boolean,
  X_ATIVO boolean,
  X_CAIXA_DIARIO boolean,
  X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA boolean,
  X_CARNE boolean,
  X_CHEQUE boolean,
  X_COPIA_CUPOM boolean,
  X_CONTAS_ARECEBER boolean,
  X_DADOS_TRANSACAO_POS boolean,
  X_DESCONTA_FRETE_PARCELAS boolean,
  X_DESCONTA_RETENCAO_PARCELAS boolean,
  X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS boolean,
  X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA boolean,
  X_DETALHAR_PARCELAS_XML_NFE boolean,
  X_ENTRADA_PERCENTUAL boolean,
  X_ENTRADA_VALOR boolean,
  X_FRETE_PRIMEIRA_PARCELA boolean,
  X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA boolean,
  X_GERAR_DIFERENCA_PRIMEIRA_PARCELA boolean,
  X_GERAR_NFCE boolean,
  X_GERAL_CONDICAO_ESPECIAL boolean,
  X_GERA_CARNE_PDV boolean,
  X_ICMSST_PRIMEIRA_PARCELA boolean,
  X_IMPRIMIR_COMPROVANTE_TROCA_PDV boolean,
  X_INTEGRACAO_PEDIDO_WEB boolean,
  X_IPI_PRIMEIRA_PARCELA boolean,
  X_OBRIGATORIO_SENHA_SUPERVISOR_FECHAMENTO_VENDA boolean,
  X_PDV boolean,
  X_PDV_CONSULTA_CHEQUE boolean,
  X_PERMITIR_TROCO_TEF boolean,
  X_SOMENTE_COMPRA boolean,
  X_SOMENTE_VENDA boolean,
  X_TEF boolean,
  X_TEF_POS boolean,
  X_VERIFICA_CREDITO boolean,
  X_VERIFICA_PARCELAS boolean
);
CREATE TABLE TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS (
  CD_FORMA_PAGAMENTO integer,
  PR_DESCONTO_SUGERIDO numeric(18,4),
  VL_FINAL numeric(18,4),
  VL_INICIAL numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS (
  CD_FORMA_PAGAMENTO integer,
  CD_ITEM integer,
  NR_DIAS integer
);
CREATE TABLE TBL_FINANCEIRO_MOEDAS_COTACAO (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ITEM integer,
  CD_MOEDA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_COTACAO timestamp,
  VL_COTACAO numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_PROJECOES_PARCELAS (
  CD_LANCAMENTO integer,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS (
  CD_CONTA_FORNECEDOR integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ACEITE_BOLETO timestamp,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_VENCIMENTO timestamp,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4),
  VL_SALDO numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_ARECEBER (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CARTEIRA_PDV integer,
  CD_CLIENTE integer,
  CD_CONTA_CREDITO integer,
  CD_CONTA_DEBITO integer,
  CD_CONVENIO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FORNECEDOR integer,
  CD_FUNCIONARIO integer,
  CD_GNRE integer,
  CD_HISTORICO integer,
  CD_MOEDA integer,
  CD_NOTA_EMITIDA integer,
  CD_NOTA_FATURAMENTO integer,
  CD_ORIGEM_DADOS integer,
  CD_PDV integer,
  CD_TABELA_CONTABIL integer,
  CD_TIPO_DOCUMENTO_FER integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_ESPECIE varchar,
  DS_OBS varchar,
  DS_OPERACAO varchar,
  DS_REFERENTE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_COMPETENCIA varchar,
  DT_EMISSAO timestamp,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_NUMERO_NFSE integer,
  NR_PARCELA integer,
  NR_PARCELAS integer,
  NR_SITEF_NSU integer,
  NR_TIPO_TRANSACAO_TEF integer,
  VL_BRUTO numeric(18,4),
  VL_CARTAO_CREDITO numeric(18,4),
  VL_CARTAO_DEBITO numeric(18,4),
  VL_COTACAO numeric(18,4),
  VL_PARCELA_ORIGINAL numeric(18,4),
  VL_PARCELA_ORIGINAL_BAIXA_TITULOS numeric(18,4),
  VL_SALDO_ORIGINAL_BAIXA_TITULOS numeric(18,4),
  VL_TITULO numeric(18,4),
  VL_TITULO_MOEDA numeric(18,4),
  VL_TITULO_ORIGINAL numeric(18,4),
  X_BOLETO_AGRUPADO boolean,
  X_GEROU_PARCELAS boolean,
  X_MOVIMENTA_LIMITE_CREDITO boolean
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CAIXA integer,
  CD_CONTA_CONTABIL integer,
  CD_CONTA_CORRENTE integer,
  CD_EMPRESA integer,
  CD_FORMA_PAGAMENTO integer,
  CD_HISTORICO integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MOEDA integer,
  CD_NOTA_EMITIDA integer,
  CD_ORIGEM_DADOS integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_USUARIO_CONCILIACAO integer,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_CONCILIACAO timestamp,
  DT_CONCILIACAO_SERVER timestamp,
  DT_PAGAMENTO timestamp,
  NR_CHEQUE varchar,
  NR_PARCELA integer,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_JURO numeric(18,4),
  VL_PAGAMENTO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_VARIACAO numeric(18,4)
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CAIXA integer,
  IM_PDF_BOLETO bytea,
  CD_CARTEIRA integer,
  CD_CARTEIRA_PDV integer,
  CD_CONTA_CORRENTE integer,
  CD_CONTA_FORNECEDOR integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  COD_FATURAMENTO integer,
  DS_OPERACAO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_LANCAMENTO timestamp,
  DT_VENCIMENTO timestamp,
  NR_ATRASO integer,
  NR_CODIGO_BARRAS varchar,
  NR_DIAS integer,
  NR_DOCUMENTO varchar,
  NR_PARCELA integer,
  VL_ADICIONAL_PARCELAS numeric(18,4),
  VL_AJUSTE numeric(18,4),
  VL_COMISSAO numeric(18,4),
  VL_COMISSAO_PARCELA numeric(18,4),
  VL_MOEDA numeric(18,4),
  VL_PARCELA numeric(18,4),
  VL_PARCELA_MOEDA numeric(18,4),
  VL_PARCELA_ORIGINAL numeric(18,4),
  VL_PARCELA_ORIGINAL_BAIXA_TITULOS numeric(18,4),
  VL_SALDO numeric(18,4),
  VL_SALDO_ORIGINAL_BAIXA_TITULOS numeric(18,4),
  VL_TITULO numeric(18,4),
  VL_TITULO_ORIGINAL numeric(18,4),
  X_CARTORIO boolean,
  X_DESCONTADO boolean,
  X_BAIXADO boolean,
  CD_LANCAMENTO_AGRUPADO integer,
  X_CANCELADO boolean,
  X_CHEQUE_DEVOLVIDO boolean,
  X_ENDOSSO boolean,
  X_LIQUIDACAO_DESCONTO boolean,
  X_PROTESTADO boolean,
  X_SEM_LUCRO boolean,
  X_SERASA boolean,
  X_SPC boolean,
  X_SUSTADO boolean
);
CREATE TABLE TBL_FORMULARIOS (
  CD_FORMULARIO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_MODULO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_FORMULARIO varchar,
  DS_NOMEFORM varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp
);
CREATE TABLE TBL_GRUPO_TRIBUTACAO_ICMS_UF_DESTINATARIO (
  NR_ANO_EMISSAO integer,
  PR_ICMS_DESTINO numeric(18,4),
  PR_ICMS_REMETENTE numeric(18,4)
);
CREATE TABLE TBL_HISTORICO_ERROS (
  CD_USUARIO integer,
  DS_APLICACAO varchar,
  DS_ERRO varchar,
  DS_ERRO_ADICIONAL varchar,
  DS_FORM varchar,
  DS_TERMINAL varchar
);
CREATE TABLE TBL_LANCAMENTOS_SERIE (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_LANCAMENTO integer,
  CD_NOTA integer,
  CD_SERIE integer,
  CD_STATUS_NFE integer,
  CD_USUARIO integer,
  DS_TERMINAL varchar,
  NR_CHAVE_NFE varchar,
  NR_DOCUMENTO integer
);
CREATE TABLE TBL_LOG (
  CD_CHAVE_TABELA varchar,
  CD_FORMULARIO integer,
  CD_USUARIO integer,
  DS_CAMPO varchar,
  DS_DADOS_ANTERIORES varchar,
  DS_DADOS_ATUAIS varchar,
  DS_DATABASE_LOG varchar,
  DS_FORMULARIO varchar,
  DS_LOGIN varchar,
  DS_NOMEFORM varchar,
  DS_TABELA varchar,
  DT_LOG timestamp
);
CREATE TABLE TBL_LOTES (
  CD_LOTE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_LOTE varchar,
  DT_VENCIMENTO timestamp,
  X_VALIDAR_DT_VENCIMENTO boolean DEFAULT false,
  CD_MATERIAL integer,
  DT_FABRICACAO timestamp,
  NR_LOTE_ORIGINAL integer,
  CD_FORNECEDOR integer,
  CD_SAFRA integer,
  DS_SAFRA varchar,
  DS_ESPECIE varchar,
  DS_NOME_TECNICO_EMBARQUE varchar,
  DS_PENEIRA varchar,
  DS_CERTIFICADO varchar
);
CREATE TABLE TBL_MATERIAIS_FCI (
  CD_MATERIAL integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  NR_FCI varchar,
  VL_PARCELA_IMPORTADA numeric(18,4)
);

CREATE TABLE TBL_NOTAS_EMITIDAS_DOCUMENTOS_IMPORTADOS (
  CD_NOTA integer,
  CD_ITEM integer,
  CD_LANCAMENTO_ORIGEM integer,
  CD_ITEM_ORIGEM integer,
  CD_ORIGEM integer,
  NR_CHAVE_NFE varchar,
  NR_DOCUMENTO varchar,
  DT_EMISSAO timestamp,
  DS_UF varchar,
  NR_CNPJ varchar,
  DS_MODELO varchar,
  NR_SERIE varchar,
  X_DEVOLUCAO boolean,
  X_SERVICO boolean,
  CD_USUARIO integer
);

CREATE TABLE TBL_MATERIAIS (
  CD_MATERIAL bigint GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS_DACON numeric(18,4),
  AL_COFINS_DACON_ENTRADA numeric(18,4),
  AL_ICMS_DENTRO_UF numeric(18,4),
  AL_IPI numeric(18,4),
  AL_ISS numeric(18,4),
  AL_PIS_DACON numeric(18,4),
  AL_PIS_DACON_ENTRADA numeric(18,4),
  AL_TRIBUTOS_NF numeric(18,4),
  CD_CENTRO_CUSTO_VENDA integer,
  CD_CEST varchar,
  CD_CLASSIFICACAO integer,
  CD_CLASSIFICACAO_ITEM integer,
  CD_CME_DUF integer,
  CD_CME_FUF integer,
  CD_CODBARRA varchar,
  CD_CONTA_CONTABIL integer,
  CD_CONTA_CONTABIL_DESPESA integer,
  CD_CONTA_CONTABIL_SPED integer,
  CD_CONTA_CTB integer,
  CD_CONTA_GERENCIAL_SAIDA integer,
  CD_FILIAL_MATERIAL varchar,
  CD_GENERO varchar(2),
  CD_GRADE_TRIBUTARIA integer,
  CD_IDENTIFICACAO varchar,
  CD_IMPORTACAO varchar,
  CD_INTELIGENTE integer,
  CD_ITEM_PRODUZIDO integer,
  CD_LISTA_SERVICO integer,
  CD_MARCA integer,
  CD_MATERIAL_ANP integer,
  CD_MATERIAL_DACON integer,
  CD_MATERIAL_FRACIONADO integer,
  CD_MUNICIPIO_SERVICO integer,
  CD_NATUREZA_DUF integer,
  CD_NATUREZA_FUF integer,
  CD_NCM varchar,
  CD_ORIGEM integer,
  CD_PEDIDO integer,
  CD_PLANO_CONTA_DESPESA_EFD integer,
  CD_PLANO_CONTA_RECEITA_EFD integer,
  CD_PRODUTO integer,
  CD_REFERENCIA varchar,
  CD_SERVICO integer,
  CD_SITTRIBUTARIA_COFINS_ENTRADA integer,
  CD_SITTRIBUTARIA_COFINS_SAIDA integer,
  CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA integer,
  CD_SITTRIBUTARIA_PIS_COFINS_SAIDA integer,
  CD_SUBGRUPO integer,
  CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS integer,
  CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS integer,
  CD_TIPO integer,
  CD_TIPO_APURACAO_DACON integer,
  CD_TIPO_ITEM varchar(2),
  CD_UNIDADE integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  COD_PRODUTO integer,
  DS_CERTIFICADO varchar,
  DS_CODIGO_TRIBUTACAO_NFSE varchar,
  DS_MATERIAL varchar,
  DS_MATERIAL_NF varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBS varchar,
  DS_OBSERVACAO_NF varchar,
  DS_OBSNF varchar,
  DS_UF_CERTIFICADO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_LANCAMENTO timestamp,
  DT_ULTIMA_COMPRA timestamp,
  DT_ULTIMA_VENDA timestamp,
  IM_FOTO bytea,
  NR_DIAS_REPOSICAO integer,
  NR_ESTOQUE_DISPONIVEL numeric(18,4),
  NR_ESTOQUE_MAXIMO numeric(18,4),
  NR_ESTOQUE_MINIMO numeric(18,4),
  NR_ESTOQUE_RESERVADO numeric(18,4),
  NR_INDICADOR_ARREDONDAMENTO integer,
  NR_INDICADOR_PRODUCAO integer,
  NR_MARGEM_SITUACAO_TRIBUTARIA numeric(18,4),
  NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES numeric(18,4),
  NR_PERCENTUAL_COMISSAO numeric(18,4),
  NR_PERCENTUAL_RED_ICMS numeric(18,4),
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  NR_SITTRIBUTARIA_ECF varchar,
  NR_TIPO_ASSINATURA integer,
  NR_TIPO_UTILIZACAO integer,
  PR_COMISSAO numeric(18,4),
  PR_II numeric(18,4),
  PR_INSS numeric(18,4),
  PR_IRRF numeric(18,4),
  VL_CUSTO_FINAL numeric(18,4),
  VL_CUSTO_REPOSICAO numeric(18,4),
  VL_MINIMO_RETENCAO_INSS numeric(18,4),
  VL_MINIMO_RETENCAO_INSS_PF numeric(18,4),
  VL_MINIMO_RETENCAO_IRRF numeric(18,4),
  VL_MINIMO_RETENCAO_IRRF_PF numeric(18,4),
  VL_MINIMO_RETENCAO_ISS numeric(18,4),
  VL_MINIMO_RETENCAO_ISS_PF numeric(18,4),
  VL_MINIMO_VENDA numeric(18,4) DEFAULT 0,
  VL_UNITARIO_CONVERTIDO numeric(18,4),
  VL_VALOR_PAUTA numeric(18,4),
  VL_VENDA numeric(18,4),
  X_AGROTOXICO boolean,
  X_ATIVO boolean,
  X_ATUALIZA_CUSTO_MATERIA_PRIMA_OS boolean,
  X_CONTROLADO boolean,
  X_EXIBIR_PDV boolean,
  X_GERA_DACON boolean,
  X_INCENTIVO_FISCAL boolean,
  X_RETEM_PIS boolean,
  X_SERVICO boolean,
  X_VL_VENDA_EDITADO_MARKUP boolean,
  X_LEMBRETE_VENDA_OBS boolean DEFAULT false
);
CREATE TABLE TBL_MATERIAIS_CODIGOS_IDENTIFICACAO (
  CD_IDENTIFICACAO varchar,
  CD_MATERIAL integer
);
CREATE TABLE TBL_MATERIAIS_DADOS_ADICIONAIS (
  CD_MATERIAL integer,
  CD_MATERIAL_ANP integer,
  NR_DIAS_VALIDADE integer,
  NR_LIMITE_VENDA_PF integer,
  NR_LIMITE_VENDA_PF_SEM_LICENCA integer,
  NR_LIMITE_VENDA_PJ integer,
  NR_LIMITE_VENDA_PJ_SEM_LICENCA integer,
  NR_MASSA_ANP_ISIMP numeric(18,4),
  VL_CONVERSAO_UNIDADE_ISIMP numeric(18,4),
  VL_MARGEM_MINIMA numeric(18,4)
);
CREATE TABLE TBL_MATERIAIS_DESCONTO_QUANTIDADE (
  CD_MATERIAL integer,
  NR_QUANTIDADE numeric(18,4),
  NR_QUANTIDADE_FINAL numeric(18,4),
  PR_DESCONTO numeric(18,4)
);
CREATE TABLE TBL_MATERIAIS_ENTIDADES_ESPECIFICAS (
  CD_ENTIDADE integer,
  CD_MATERIAL integer
);
CREATE TABLE TBL_MATERIAIS_ESTOQUE (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_MATERIAL integer,
  DS_MD5_INTEGRIDADE varchar,
  NR_ESTOQUE_DISPONIVEL numeric(18,4),
  VL_CUSTO_MEDIO numeric(18,4),
  PRIMARY KEY (CD_EMPRESA, CD_FILIAL, CD_MATERIAL)
);
CREATE TABLE TBL_MATERIAIS_ESTOQUE_ALMOXARIFADO (
  CD_ALMOXARIFADO integer,
  CD_MATERIAL integer,
  NR_ESTOQUE numeric(18,4)
);
CREATE TABLE TBL_MATERIAIS_FORNECEDOR (
  CD_FORNECEDOR integer,
  CD_MATERIAL integer,
  CD_MATERIAL_FORNECEDOR integer
);
CREATE TABLE TBL_MATERIAIS_ICMS_EMPRESA_FILIAL (
  AL_ICMS numeric(18,4),
  CD_CME_DUF integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_MATERIAL integer,
  NR_SITTRIBUTARIA_ECF varchar
);
CREATE TABLE TBL_MATERIAIS_KARDEX_CUSTO (
  CD_CONTADOR integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_ORIGEM integer,
  DT_LANCAMENTO timestamp,
  VL_CUSTO_MEDIO numeric(18,4)
);
CREATE TABLE TBL_MATERIAIS_KARDEX_ESTOQUE (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CONTADOR integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_ORIGEM integer,
  DT_HORA_LCTO timestamp,
  DT_LANCAMENTO timestamp,
  NR_QUANTIDADE numeric(18,4),
  NR_SALDO numeric(18,4)
);
CREATE TABLE TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO (
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_ORIGEM integer,
  ST_PDV varchar
);
CREATE TABLE TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES (
  CD_LANCAMENTO integer,
  CD_ORIGEM integer,
  CD_ITEM integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_MATERIAL integer,
  CD_LOTE integer,
  DT_LANCAMENTO timestamp,
  NR_ENTRADA numeric(18,4) DEFAULT 0,
  NR_SAIDA numeric(18,4) DEFAULT 0
);
CREATE TABLE TBL_MATERIAIS_MARCA (
  CD_MARCA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_MARCA varchar,
  DS_OBS varchar,
  PR_MAXIMO_DESCONTO_APRAZO numeric(18,4),
  PR_MAXIMO_DESCONTO_AVISTA numeric(18,4),
  X_ATIVO boolean
);
CREATE TABLE TBL_MATERIAIS_SERVICOS_ALIQUOTA_ISS_FILIAL (
  AL_ISS numeric(18,4),
  CD_CIDADE integer,
  CD_FILIAL integer,
  CD_SERVICO integer,
  DS_CODIGO_TRIBUTACAO_NFSE varchar
);
CREATE TABLE TBL_MATERIAIS_GRUPO (
  CD_GRUPO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_GRUPO varchar
);
CREATE TABLE TBL_MATERIAIS_SUBGRUPO (
  CD_SUBGRUPO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CME_DUF integer,
  CD_CME_FUF integer,
  CD_GRUPO integer,
  DS_GRUPO_EMBARQUE varchar,
  DS_SUBGRUPO varchar,
  NR_CLASSE_RISCO integer,
  NR_ONU integer,
  VL_MARGEM_MINIMA numeric(18,4)
);
CREATE TABLE TBL_NFCE_CONFIGURACOES (
  CD_CONFIGURACAO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_VERSAO_SCHEMA varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  NR_AMBIENTE integer,
  NR_TOKEN varchar,
  NR_TOKEN_CSC varchar
);
CREATE TABLE TBL_NFE_CONFIGURACOES (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  NR_AMBIENTE_NFE integer,
  X_RECEPCAO_NFE_EVENTOS boolean
);
CREATE TABLE TBL_NOTAS_EMITIDAS (
  CD_NOTA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_MENSAGEM integer,
  CD_TABELA_CONTABIL integer,
  DS_LACRES varchar,
  DS_NUMERACAO_VOLUMES varchar,
  NR_ITEM_ENDERECO_ENTREGA_OUTRAS_NF integer,
  NR_ORDEM_CARREGAMENTO varchar,
  DS_STATUS_NFE_RETORNO varchar(255),
  NR_PROTOCOLO_NFE_CANCELAMENTO varchar(20),
  NR_PROTOCOLO_CCE varchar(20),
  CD_CARTEIRA integer,
  CD_CEREAIS integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CLIENTE integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FORNECEDOR integer,
  CD_FRETE integer,
  CD_LANCAMENTO integer,
  CD_LANCAMENTO_DEVOLUCAO integer,
  CD_MATERIAL integer,
  CD_NOTA_ENTRADA_IMPORTADA integer,
  CD_NOTA_FATURAMENTO_IMPORTADA integer,
  CD_NOTA_FATURAMENTO_VENDA_ORDEM integer,
  CD_NOTA_IMPORTADA integer,
  CD_ORDEM_SERVICO integer,
  CD_ORIGEM_DADOS integer,
  CD_SERIE_NF integer,
  CD_SINTEGRA integer,
  CD_SOLICITACAO integer,
  CD_STATUS integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_STATUS_NFE_RETORNO integer,
  CD_TIPODOCUMENTO integer,
  CD_TOMADOR_FRETE integer,
  CD_TRANSPORTADOR integer,
  CD_TRANSPORTADOR_REDESPACHO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VEICULO integer,
  CD_VENDEDOR integer,
  DS_DIGEST_VALUE_NFE varchar,
  DS_ESPECIE varchar,
  DS_LOCAL_EMBARQUE_EXPORTACAO varchar,
  DS_MARCA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_CANCELAMENTO varchar,
  DS_OBS varchar,
  DS_STATUS_RETORNO_NFE varchar,
  DS_UF_EMBARQUE_EXPORTACAO varchar,
  DS_VERSAO_NFE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_DISTRATO timestamp,
  DT_EMISSAO timestamp,
  DT_GERACAO_NSU timestamp,
  DT_LANCAMENTO timestamp,
  DT_PROTOCOLO_NFE timestamp,
  DT_SAIDA timestamp,
  HR_SAIDA timestamp,
  NR_AMBIENTE_NFE integer,
  NR_CHAVE_NFE varchar,
  NR_COMPOE_CHAVE_NFE varchar,
  NR_DESTINO_OPERACAO integer,
  NR_DOCUMENTO integer,
  NR_FINALIDADE_NFE integer,
  NR_IE_ST varchar,
  NR_IND_PRES integer,
  NR_ITENS integer,
  NR_LOTE_NFE integer,
  NR_NSU integer,
  NR_OPERACAO integer,
  NR_ORDEM_COMPRA varchar,
  NR_PARCELAS integer,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_PLACA varchar,
  NR_PROTOCOLO_NFE varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_RECIBO_NFE varchar,
  NR_TIPO_NFE integer,
  VL_BASE_ICMS numeric(18,2),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_COFINS_TOTAL_NF numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITENS numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_FRETEAP numeric(18,4),
  VL_FRETE_FOB numeric(18,4),
  VL_FUNRURAL numeric(18,4),
  VL_ICMS numeric(18,2),
  VL_ICMS_SUBST numeric(18,4),
  VL_ICMS_TOTAL_FCP_UF_DEST numeric(18,4),
  VL_ICMS_TOTAL_NF numeric(18,4),
  VL_ICMS_TOTAL_UF_DEST numeric(18,4),
  VL_ICMS_TOTAL_UF_REMET numeric(18,4),
  VL_II numeric(18,4),
  VL_II_TOTAL_NF numeric(18,4),
  VL_IPI numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_OUTRAS_ADICAO numeric(18,4),
  VL_PIS_TOTAL_NF numeric(18,4),
  VL_PRE_EMPREGO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_ROYALTIE numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,2),
  VL_TOTAL_ADICIONAL_RATEAR numeric(18,4),
  X_CONFERIDO boolean,
  X_ESTOQUE_FUTURO boolean,
  X_GRAVOU_XML_FTP boolean DEFAULT false
);
CREATE TABLE TBL_NOTAS_EMITIDAS_COMPLEMENTARES (
  AL_COMPLEMENTAR numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  CD_ITEM integer,
  CD_MATERIAL integer,
  CD_NOTA integer,
  CD_OPERACAO integer,
  CD_OPERACAO_FISCAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_DESCRICAO_COMPLEMENTAR varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  VL_BASE_COMPLEMENTAR numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_COMPLEMENTAR numeric(18,4),
  VL_ICMS_SUBST numeric(18,4)
);
CREATE TABLE TBL_NOTAS_EMITIDAS_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS numeric(18,4),
  AL_DIFERIMENTO_CBS numeric(18,4),
  AL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  AL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  AL_FUNRURAL numeric(18,4),
  AL_ICMS numeric(18,2),
  AL_ICMS_ANTIGA numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  AL_IPI numeric(18,4),
  AL_MARGEM_SUBST numeric(18,4),
  AL_PIS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_CME_DEVOLUCAO integer,
  CD_ID_ITEM integer,
  CD_ID_ITEM_DEVOLUCAO integer,
  CD_ITEM integer,
  CD_ITEM_DEVOLUCAO integer,
  CD_LANCAMENTO integer,
  CD_LANCAMENTO_DEVOLUCAO integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_NOTA integer,
  CD_OBRA integer,
  CD_TIPO_EMBALAGEM integer,
  CD_UNIDADE_CONVERSAO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_CFOP varchar,
  DS_CME varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_MATERIAL varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_VL_UNITARIO varchar,
  DS_NATUREZA varchar,
  DS_SITTRIBUTARIA varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  NR_CUPOM_FISCAL integer,
  NR_CUPOM_REF integer,
  NR_FATOR_CONVERSAO numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  NR_QUANTIDADE_CONVERTIDA numeric(18,4),
  NR_QUANTIDADE_ENTREGUE numeric(18,4),
  NR_QUANTIDADE_IMPORTAR numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  PR_ICMS_FCP_UF_DEST numeric(18,4),
  PR_ICMS_INTEREST_UFS_ENVOL numeric(18,4),
  PR_ICMS_INTERNA_UF_DEST numeric(18,4),
  PR_ICMS_PARTILHA numeric(18,4),
  PR_LUCRO_CALCULADO numeric(18,4),
  PR_LUCRO_CALCULADO_UNITARIO numeric(18,4),
  PR_MARGEM_CALCULADA numeric(18,4),
  PR_REDUCAO numeric(18,4),
  PR_REDUCAO_ST numeric(18,4),
  VL_ADUANEIRO numeric(18,4),
  VL_BASE_ICMS numeric(18,2),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_IPI numeric(18,4),
  VL_BC_ICMS_UF_DEST numeric(18,4),
  VL_COFINS numeric(18,2),
  VL_COMISSAO numeric(18,4),
  VL_COTACAO_PRE_CALCULO numeric(18,4),
  VL_CUSTO_FINAL numeric(18,4),
  VL_CUSTO_OPERACAO numeric(18,4),
  VL_CUSTO_UNITARIO_PRE_CALCULO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,2),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,2),
  VL_ICMS_RELATIVO_FCP_UF_DEST numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_ICMS_TOTAL_NF numeric(18,4),
  VL_ICMS_UF_DEST numeric(18,4),
  VL_ICMS_UF_REMET numeric(18,4),
  VL_IOF numeric(18,4),
  VL_IPI numeric(18,4),
  VL_ISENTAS_ICMS numeric(18,2),
  VL_MARGEM_CALCULADA numeric(18,4),
  VL_MARGEM_CALCULADA_UNITARIO numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_OUTRAS_ICMS numeric(18,2),
  VL_PIS numeric(18,2),
  VL_PRE_EMPREGO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_ROYALTIE numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,2),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_ADICIONAL_RATEAR numeric(18,4),
  VL_UNITARIO_CONVERTIDO numeric(18,4),
  NR_FICHA_IMPORTACAO varchar(50),
  X_PROMOCAO boolean,
  CD_NOME_PROMOCAO integer,
  DT_INICIO_PROMOCAO timestamp,
  DT_FIM_PROMOCAO timestamp,
  X_REGISTRO_EXCLUIDO boolean
);
CREATE TABLE TBL_NOTAS_EMITIDAS_PARCELAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ITEM integer,
  CD_NOTA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_VENCIMENTO timestamp,
  NR_DIAS integer,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4),
  VL_TOTAL numeric(18,4),
  X_REGISTRO_EXCLUIDO boolean
);
CREATE TABLE TBL_NOTAS_FATURAMENTO (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_STATUS_NFE_RETORNO integer,
  DS_STATUS_NFE_RETORNO varchar(255),
  NR_PROTOCOLO_NFE_CANCELAMENTO varchar(20),
  NR_PROTOCOLO_CCE varchar(20),
  AL_CBS_REGULAR numeric(18,4),
  AL_IBS_ESTADUAL_REGULAR numeric(18,4),
  AL_IBS_MUNICIPAL_REGULAR numeric(18,4),
  CD_CARTEIRA integer,
  CD_CEREAIS integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CLIENTE integer,
  CD_CODIGO integer,
  CD_CONVENIO integer,
  CD_EMPRESA integer,
  CD_ENTIDADE_AUTORIZADA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FORNECEDOR integer,
  CD_FRETE integer,
  CD_MENSAGEM integer,
  CD_MOEDA integer,
  CD_MUNICIPIO_SERVICO integer,
  CD_NOTA_FATURAMENTO_IMPORTADA integer,
  CD_OBRA integer,
  CD_ORCAMENTO integer,
  CD_ORCAMENTOS_IMPORTADOS varchar,
  CD_ORDEM_SERVICO integer,
  CD_ORDENS_SERVICO_IMPORTADOS varchar,
  CD_ORIGEM_DADOS integer,
  CD_PEDIDO integer,
  CD_PRE_VENDA integer,
  CD_PRE_VENDAS_IMPORTADAS varchar,
  CD_SERIE integer,
  CD_SERIE_NF integer,
  CD_SINTEGRA integer,
  CD_STATUS integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_STATUS_NFSE integer DEFAULT 0,
  CD_TABELA_PRECO integer,
  CD_TOMADOR_FRETE integer,
  CD_TRANSPORTADOR integer,
  CD_TRANSPORTADOR_REDESPACHO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VEICULO integer,
  CD_VENDEDOR integer,
  CD_VENDEDOR_INDICADOR integer,
  DS_CODIGO_LISTA varchar,
  DS_ESPECIE varchar,
  DS_LOCAL_EMBARQUE_EXPORTACAO varchar,
  DS_MARCA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_CANCELAMENTO varchar,
  DS_OBS varchar,
  DS_ORIGEM varchar,
  DS_UF_EMBARQUE_EXPORTACAO varchar,
  DS_VERIFICACAO_NFSE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_CANCELAMENTO_NFSE timestamp,
  DT_EMISSAO timestamp,
  DT_GERACAO_NSU timestamp,
  DT_LANCAMENTO timestamp,
  DT_SAIDA timestamp,
  HR_SAIDA timestamp,
  -- The slip's PDF (Procedures.Grava_Imagem_Boleto).
  IM_BOLETO bytea,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  NR_CHAVE_NFE varchar,
  NR_DESTINO_OPERACAO integer,
  NR_DOCUMENTO integer,
  NR_FINALIDADE_NFE integer,
  NR_IE_ST varchar,
  NR_IND_PRES integer,
  NR_ITENS integer,
  NR_LOTE_NFSE integer,
  NR_NSU integer,
  NR_NUMERO_NFSE integer,
  NR_ORDEM_COMPRA varchar,
  NR_PARCELAS integer,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_PLACA varchar,
  NR_PROTOCOLO_NFE varchar,
  NR_PROTOCOLO_NFSE varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_RECIBO_NFE varchar,
  -- SEFAZ's authorisation (protNFe) as the note's distribution file carries it.
  DT_PROTOCOLO_NFE timestamp,
  DS_VERSAO_NFE varchar,
  DS_DIGEST_VALUE_NFE varchar,
  NR_AMBIENTE_NFE integer,
  NR_SERIE_NF varchar,
  NR_TIPO_NFE integer,
  PR_DESCONTO_FINANCEIRO numeric(18,4),
  VL_BASE_ICMS numeric(18,2),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_CBS_REGULAR numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_COTACAO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_FINANCEIRO numeric(18,4),
  VL_DESCONTO_ITENS numeric(18,4),
  VL_DESCONTO_PIS_COFINS numeric(18,4),
  VL_DESCONTO_SERVICOS numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_FRETE_FOB numeric(18,4),
  VL_IBS_ESTADUAL_REGULAR numeric(18,4),
  VL_IBS_MUNICIPAL_REGULAR numeric(18,4),
  VL_ICMS numeric(18,2),
  VL_ICMS_SUBST numeric(18,4),
  VL_ICMS_TOTAL_FCP_UF_DEST numeric(18,4),
  VL_ICMS_TOTAL_NF numeric(18,4),
  VL_ICMS_TOTAL_UF_DEST numeric(18,4),
  VL_ICMS_TOTAL_UF_REMET numeric(18,4),
  VL_IMPOSTO_RETIDO_PRODUTOS numeric(18,4),
  VL_IMPOSTO_RETIDO_SERVICOS numeric(18,4),
  VL_IPI numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_MATERIAIS_CONTRATO numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_PIS numeric(18,4),
  VL_PRE_EMPREGO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_RETENCOES numeric(18,4),
  VL_RETENCOES_PRODUTOS numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,2),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  VL_TRIBUTOS_NF_FEDERAL numeric(18,4),
  VL_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  X_CANCELAMENTO_NFSE boolean DEFAULT false,
  X_GRAVOU_XML_FTP boolean DEFAULT false,
  CD_TABELA_CONTABIL integer,
  DS_LACRES varchar,
  DS_NUMERACAO_VOLUMES varchar,
  NR_ITEM_ENDERECO_ENTREGA_NF integer,
  NR_ORDEM_CARREGAMENTO varchar
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_COMPLEMENTARES (
  AL_COMPLEMENTAR numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_OPERACAO integer,
  CD_OPERACAO_FISCAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_DESCRICAO_COMPLEMENTAR varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  VL_BASE_COMPLEMENTAR numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_COMPLEMENTAR numeric(18,4),
  VL_ICMS_SUBST numeric(18,4)
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_CONFIGURACOES (
  CD_CONFIGURACAO integer GENERATED BY DEFAULT AS IDENTITY,
  CD_CME_PADRAO_CONTRATO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_SERIE_PADRAO_CONTRATO integer,
  CD_SERIE_PADRAO_NF integer,
  CD_SERIE_PADRAO_NFS integer,
  CD_TIPO_DOCUMENTO_IMPORTAR_OUTRAS_NF integer,
  DS_ESPECIE varchar,
  DS_MARCA varchar,
  NR_DIAS_AVISO_ULTIMA_VENDA integer,
  NR_IND_PRES integer,
  NR_TELA_NOTA_FISCAL_ABRIR integer,
  X_AJUSTAR_DATA_HORA_SAIDA_AUTOMATICAMENTE boolean,
  X_ALERTAR_VOLUME_NOTA_ESTA_ZERADO boolean,
  X_ALERTA_PRODUTO_INATIVO_OUTRAS_NOTAS boolean,
  X_ATUALIZA_CONTRATO_DE_ACORDO_COM_INDICE boolean,
  X_BUSCAR_NOTAS_QTD_VINCULADO_CONTRATO boolean,
  X_CME_SERVICO_CONTRATO boolean,
  X_DEDUZIR_PR_DESCONTO_FINANCEIRO boolean,
  X_DETALHAR_CUSTOS_AUTOMATICAMENTE boolean,
  X_DEVOLUCAO_SERVICO boolean,
  X_EXIBIR_DADOS_ESTOQUE_ITEM_NF boolean,
  X_EXPORTAR_OBS_CONTRATO boolean,
  X_EXPORTAR_OBS_VALOR_FIXO_CONTRATO_NF boolean,
  X_EXPORTAR_OBS_VALOR_VARIAVEL_CONTRATO_NF boolean,
  X_FILTRAR_DATA_INICIAL_CONTRATO boolean,
  X_FILTRAR_DT_LOGIN_VL_FIXO_CONTRATO boolean,
  X_FILTRAR_DT_LOGIN_VL_VARIAVEL_CONTRATO boolean,
  X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF boolean,
  X_GERAR_EQUIPAMENTOS_ORDEM_SERVICO_CONTRATO boolean,
  X_GERAR_MENSAGEM_SIMPLES_NACIONAL_AUTOMATICO boolean,
  X_GERAR_OBSERVACAO_REGRA_AUTOMATICO boolean,
  X_GERA_PDF_DANFE_TABELA_AUXILIAR boolean,
  X_GERA_REGRA_OBS_EMISSAO_ENTRADA boolean,
  X_IMPORTAR_FRETE_NF_DEVOLUCAO boolean,
  INFORMAR_DADOS_NF_PRODUTOR_RURAL_OBS_OUTRAS_NF boolean,
  X_IMPORTAR_IPI_XML_NFE_CADASTRO_PRODUTO boolean,
  X_INFORMAR_DATA_CONFERENCIA_ENTREGA boolean,
  X_OBRIGATORIO_TRANSPORTADOR boolean,
  X_OBRIGATORIO_VEICULO boolean,
  X_OBRIGATORIO_VEICULO_MONTAGEM_CARGA boolean,
  X_OBSERVACAO_ITEM_CONTRATO_VINCULADO boolean,
  X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO boolean,
  X_REPROCESSAR_IRRF_NF boolean,
  X_REVALIDAR_BLOQUEAR_VENDAS_PRAZO boolean,
  X_REVALIDAR_FRETE_OUTROS_ORIGEM boolean,
  X_SOLICITA_MENSAGEM_CANCELAMENTO_NF boolean,
  X_UTILIZA_DESTINO_OPERACAO boolean,
  X_VALIDAR_CREDITO_ORCAMENTO_IMPORTADO boolean,
  X_VALIDAR_CREDITO_PEDIDO_IMPORTADO boolean,
  X_VALIDAR_DT_SERVIDOR_VALIDADE_CONTRATO boolean,
  X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO boolean,
  X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO_OUTRAS_NF boolean,
  X_VALIDAR_PENDENCIA_FINANCEIRA_MONTAGEM_CARGA boolean,
  X_VALIDAR_PENDENCIA_FINANCEIRA_ORCAMENTO_IMPORTADO boolean,
  X_VALIDAR_PENDENCIA_FINANCEIRA_PEDIDO_IMPORTADO boolean,
  X_VALIDA_ESTOQUE boolean
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_CONTRATOS_VINCULADOS (
  CD_LANCAMENTO integer
);
CREATE TABLE TBL_CONTRATOS_GESTAO_NOTAS (
  CD_CONTRATO integer,
  CD_LANCAMENTO_FATURAMENTO integer
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_DANFE (
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ATUALIZACAO timestamp,
  IM_DANFE varchar
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_UNIDADE_CONVERSAO integer,
  NR_FCI varchar,
  AL_CBS_REGULAR numeric(18,4),
  AL_COFINS numeric(18,4),
  AL_DIFERIMENTO_CBS numeric(18,4),
  AL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  AL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  AL_IBS_ESTADUAL_REGULAR numeric(18,4),
  AL_IBS_MUNICIPAL_REGULAR numeric(18,4),
  AL_ICMS numeric(18,2),
  AL_ICMS_ANTIGA numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  AL_IPI numeric(18,4),
  AL_MARGEM_SUBST numeric(18,4),
  AL_PIS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_CONTA_CTB integer,
  CD_EMPRESA integer,
  CD_ENTIDADE_VENDA_ORDEM integer,
  CD_ENTRADA integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_MATERIAL_FICHA_TECNICA integer,
  CD_NOME_PROMOCAO integer,
  -- SIGA files: the agronomic prescription of a sold item (NR_RECEITUARIO) with the manager who signed it.
  CD_RESPONSAVEL_TECNICO integer,
  CD_TABELA_PRECO integer,
  CD_TIPO_EMBALAGEM integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  COD_LANCAMENTO integer,
  DS_CFOP varchar,
  DS_CME varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_MATERIAL varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_VL_UNITARIO varchar,
  DS_NATUREZA varchar,
  DS_SITTRIBUTARIA varchar,
  DS_UF_CERTIFICADO varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_FIM_PROMOCAO timestamp,
  DT_INICIO_PROMOCAO timestamp,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  NR_CERTIFICADO integer,
  NR_FICHA_IMPORTACAO integer,
  NR_QUANTIDADE numeric(18,4),
  NR_QUANTIDADE_ENTREGUE numeric(18,4),
  NR_QUANTIDADE_PRODUTO_PRINCIPAL_FT numeric(18,4),
  NR_RECEITUARIO bigint,
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  PR_ICMS_FCP_UF_DEST numeric(18,4),
  PR_ICMS_INTEREST_UFS_ENVOL numeric(18,4),
  PR_ICMS_INTERNA_UF_DEST numeric(18,4),
  PR_ICMS_PARTILHA numeric(18,4),
  PR_LUCRO_CALCULADO numeric(18,4),
  PR_MARGEM_CALCULADA numeric(18,4),
  PR_REDUCAO numeric(18,4),
  PR_REDUCAO_ST numeric(18,4),
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_BASE_CREDITO_ICMS_ST_RETIDO numeric(18,4),
  VL_BASE_DESTINO numeric(18,4),
  VL_BASE_ICMS numeric(18,2),
  VL_BASE_ICMS_SUBST numeric(18,4) DEFAULT 0,
  VL_BASE_II numeric(18,4),
  VL_BASE_IPI numeric(18,4),
  VL_BASE_ORIGEM numeric(18,4),
  VL_BC_ICMS_UF_DEST numeric(18,4),
  VL_CBS_REGULAR numeric(18,4),
  VL_COFINS numeric(18,2),
  VL_COMISSAO numeric(18,4),
  VL_CREDITO_ICMS_ST_RETIDO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTOS numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,2),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_IBS_ESTADUAL_REGULAR numeric(18,4),
  VL_IBS_MUNICIPAL_REGULAR numeric(18,4),
  VL_ICMS numeric(18,2),
  VL_ICMS_RELATIVO_FCP_UF_DEST numeric(18,4),
  VL_ICMS_SUBST numeric(18,4) DEFAULT 0,
  VL_ICMS_TOTAL_NF numeric(18,4),
  VL_ICMS_UF_DEST numeric(18,4),
  VL_ICMS_UF_REMET numeric(18,4),
  VL_II numeric(18,4),
  VL_IPI numeric(18,4),
  VL_ISENTAS_ICMS numeric(18,2),
  VL_MARGEM_CALCULADA numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_OUTRAS_ICMS numeric(18,2),
  VL_PIS numeric(18,2),
  VL_PRE_EMPREGO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_ROYLATIE numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,2),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  VL_TRIBUTOS_NF_FEDERAL numeric(18,4),
  VL_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  VL_UNITARIO_PAUTA_ENTIDADE numeric(18,4),
  VL_UNITARIO_PAUTA_FILIAL numeric(18,4),
  VL_VENDA_DOIS numeric(18,4),
  VL_VENDA_FICHA_TECNICA numeric(18,4),
  X_PROMOCAO boolean,
  CD_OBRA integer,
  CD_USUARIO_AUTORIZOU_DESCONTO integer,
  CD_VENDEDOR_INDICADOR integer,
  DS_DESCONTO_CASCATA varchar,
  NR_QUANTIDADE_CONVERTIDA numeric(18,4),
  VL_UNITARIO_CONVERTIDO numeric(18,4)
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_PARCELAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_INTERVALOS_VENCIMENTOS varchar,
  DS_PARCELA_EXTENSO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_VENCIMENTO timestamp,
  NR_PARCELA integer,
  VL_COMISSAO_PARCELA numeric(18,4),
  VL_PARCELA numeric(18,4),
  VL_PARCELA_MOEDA numeric(18,4),
  VL_TOTAL numeric(18,4)
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO (
  CD_LANCAMENTO integer,
  AL_COFINS numeric(18,4),
  AL_CSLL numeric(18,4),
  AL_IRRF numeric(18,4),
  AL_PIS numeric(18,4),
  VL_ACUMULADO numeric(18,4),
  VL_SOMATORIO_PIS_COFINS_CSLL numeric(18,4),
  VL_TOTAL_SERVICOS_NF numeric(18,4)
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_SERVICOS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS numeric(18,4),
  AL_CSLL numeric(18,4),
  AL_DIFERIMENTO_CBS numeric(18,4),
  AL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  AL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  AL_INSS numeric(18,4),
  AL_IRRF numeric(18,4),
  AL_ISS numeric(18,4),
  AL_PIS numeric(18,4),
  CD_CME integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_OBRA integer,
  CD_SERVICO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_CFOP varchar,
  DS_CME varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_NATUREZA varchar,
  DS_SERVICO varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO_ITEM numeric(18,4),
  VL_BASE_COFINS numeric(18,4),
  VL_BASE_CSLL numeric(18,4),
  VL_BASE_INSS numeric(18,4),
  VL_BASE_IRRF numeric(18,4),
  VL_BASE_ISS numeric(18,4),
  VL_BASE_PIS numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_COFINS_RETIDO numeric(18,4),
  VL_COMISSAO numeric(18,4),
  VL_CSLL numeric(18,4),
  VL_CSLL_RETIDO numeric(18,4),
  VL_CUSTO_OS numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_INSS numeric(18,4),
  VL_INSS_RETIDO numeric(18,4),
  VL_IRRF numeric(18,4),
  VL_IRRF_RETIDO numeric(18,4),
  VL_ISS numeric(18,4),
  VL_ISS_RETIDO numeric(18,4),
  VL_OUTRAS_DEDUCOES numeric(18,4),
  VL_PIS numeric(18,4),
  VL_PIS_RETIDO numeric(18,4),
  VL_SOMATORIO_PIS_COFINS_CSLL numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_TOTAL_RETENCOES numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  VL_TRIBUTOS_NF_FEDERAL numeric(18,4),
  VL_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4)
);
CREATE TABLE TBL_ORCAMENTOS (
  CD_ORCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CONTATO integer,
  CD_DAV integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_ENTIDADE_AUTORIZADA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_LANCAMENTO_ORIGEM integer,
  CD_MOEDA integer,
  CD_OBRA integer,
  CD_ORDEM_SERVICO integer,
  CD_ORIGEM_DADOS integer,
  CD_PEDIDO integer,
  CD_PRAZO_ENTREGA integer,
  CD_STATUS integer,
  CD_STATUS_PDV_STANDALONE integer,
  CD_STATUS_SITUACAO integer,
  CD_TABELA_PRECO integer,
  CD_TIPO_ORCAMENTO integer,
  CD_TRANSPORTADOR integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_USUARIO_AUTORIZOU integer,
  CD_USUARIO_EDITANDO_REGISTRO integer,
  CD_VEICULO integer,
  CD_VENDEDOR integer,
  CD_VENDEDOR_INDICADOR integer,
  DS_ATENCAO varchar,
  DS_CABECALHO varchar,
  DS_DESCONTO_CASCATA varchar,
  DS_EMAIL varchar,
  DS_ENTIDADE_DIGITADA varchar,
  DS_IMPOSTOS varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBS varchar,
  DS_VALIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_AUTORIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_EMISSAO timestamp,
  DT_RETORNO timestamp,
  DT_ENTREGA timestamp,
  DT_VENCIMENTO timestamp,
  NR_ITENS integer,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  NR_REGISTRO_BLOQUEADO_EDICAO integer,
  NR_TIPO_AUTORIZACAO_CREDITO varchar,
  PR_DESCONTO numeric(18,4),
  VL_ACRESCIMO_ITENS numeric(18,4),
  VL_COTACAO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITENS numeric(18,4),
  VL_DESCONTO_SERVICOS numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_ACRESCIMO numeric(18,4),
  X_CONFERIDO boolean,
  X_IMPRIMIU_DAV boolean DEFAULT false,
  X_IMPRIMIU_DAV_NAO_FISCAL boolean DEFAULT false
);
CREATE TABLE TBL_ORCAMENTOS_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS numeric(18,4),
  AL_DIFERIMENTO_CBS numeric(18,4),
  AL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  AL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  AL_ICMS numeric(18,4),
  AL_ICMS_ANTIGA numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  AL_IPI numeric(18,4),
  AL_MARGEM_SUBST numeric(18,4),
  AL_PIS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_DEPARTAMENTO integer,
  CD_ITEM integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_NOME_PROMOCAO integer,
  CD_ORCAMENTO integer,
  CD_SUBDEPARTAMENTO integer,
  CD_TABELA_PRECO integer,
  CD_TIPO_EMBALAGEM integer,
  CD_USUARIO integer,
  CD_VENDEDOR_INDICADOR integer,
  CD_USUARIOAT integer,
  CD_USUARIO_AUTORIZOU_DESCONTO integer,
  CD_VENDEDOR integer,
  COD_LANCAMENTO integer,
  DS_CME varchar,
  DS_DESCONTO_CASCATA varchar,
  DS_MATERIAL varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_VL_UNITARIO varchar,
  DS_OBS varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_ENTREGA timestamp,
  DT_FIM_PROMOCAO timestamp,
  DT_INICIO_PROMOCAO timestamp,
  NR_ALTURA_ITEM numeric(18,4),
  NR_INDICADOR_DESCONTO numeric(18,4),
  NR_LARGURA_ITEM numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  NR_SITTRIBUTARIA_ECF varchar,
  PR_ACRESCIMO numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  PR_LUCRO_CALCULADO numeric(18,4),
  PR_MARGEM_CALCULADA numeric(18,4),
  PR_REDUCAO numeric(18,4),
  PR_REDUCAO_ST numeric(18,4),
  VL_ACRESCIMO numeric(18,4),
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_BASE_COFINS numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_IPI numeric(18,4),
  VL_BASE_PIS numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_COMISSAO numeric(18,4),
  VL_CUSTO_DIGITADO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_M2 numeric(18,4),
  VL_M2_CALCULADO numeric(18,4),
  VL_MARGEM_CALCULADA numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_PIS numeric(18,4),
  VL_PRE_EMPREGO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_LIQUIDO numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_LIQUIDO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  X_ALTEROU_DADO_BANCO boolean,
  X_CANCELADO boolean,
  X_PROMOCAO integer
);
CREATE TABLE TBL_ORCAMENTOS_ITENS_LOG (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ID_ITEM integer,
  CD_ITEM integer,
  CD_ORCAMENTO integer,
  COD_ITEM integer,
  COD_ORCAMENTO integer,
  DS_MD5_INTEGRIDADE varchar,
  DT_LANCAMENTO timestamp,
  X_CANCELADO boolean
);
CREATE TABLE TBL_ORCAMENTOS_NF_FATURAMENTO (
  CD_LANCAMENTO_FATURAMENTO integer,
  CD_ORCAMENTO integer
);
CREATE TABLE TBL_ORCAMENTOS_PARCELAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ITEM integer,
  CD_ORCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_VENCIMENTO timestamp,
  NR_DIAS integer,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4),
  VL_TOTAL numeric(18,4)
);
CREATE TABLE TBL_ORCAMENTOS_SERVICOS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_ISS numeric(18,4),
  CD_CME integer,
  CD_ITEM integer,
  CD_ORCAMENTO integer,
  CD_SERVICO integer,
  CD_TABELA_PRECO integer,
  CD_TECNICO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_CME varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBS varchar,
  DS_SERVICO varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  NR_ALTURA_ITEM numeric(18,4),
  NR_LARGURA_ITEM numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  VL_CUSTO_DIGITADO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_ISS numeric(18,4),
  VL_M2 numeric(18,4),
  VL_M2_CALCULADO numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  X_CANCELADO boolean
);
CREATE TABLE TBL_ORDEM_SERVICO (
  CD_ORDEM integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CLIENTE integer,
  CD_DAV_OS integer,
  CD_EMPRESA integer,
  CD_EQUIPAMENTO integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_IMPRESSORA integer,
  CD_LANCAMENTO_NF integer,
  CD_MARCA integer,
  CD_MODELO integer,
  CD_MOEDA integer,
  CD_NOTA integer,
  CD_NOTA_ENTRADA integer,
  CD_OBRA integer,
  CD_ORCAMENTO integer,
  CD_ORDEM_CODBARRA varchar,
  CD_ORDEM_SERVICO integer,
  CD_ORIGEM_DADOS integer,
  CD_PAIS_DESTINO integer,
  CD_PAIS_DESTINO_CARGA integer,
  CD_PAIS_ORIGEM integer,
  CD_PAIS_ORIGEM_CARGA integer,
  CD_STATUS integer,
  CD_STATUS_PDV_STANDALONE integer,
  CD_STATUS_SITUACAO integer,
  CD_TABELA_PRECO integer,
  CD_TERCEIRO integer,
  CD_TIPO_ATENDIMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VEICULO integer,
  CD_VENDEDOR integer,
  CD_VENDEDOR_INDICADOR integer,
  DS_ARMADOR varchar,
  DS_CLIENTE varchar,
  DS_CONTATO varchar,
  DS_EQUIPAMENTO varchar,
  DS_MATERIAL_CARGA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_NACIONALIDADE varchar,
  DS_NAVEGACAO varchar,
  DS_OBS varchar,
  DS_OBS_INTERNA varchar,
  DS_OBS_TRANSPORTE varchar,
  DS_PORTO_DESTINO varchar,
  DS_PORTO_DESTINO_CARGA varchar,
  DS_PORTO_ORIGEM varchar,
  DS_PORTO_ORIGEM_CARGA varchar,
  DS_TIPO_CARGA varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_EMISSAO timestamp,
  DT_ENTREGA timestamp,
  DT_GARANTIA timestamp,
  DT_LANCAMENTO timestamp,
  HR_CHEGADA timestamp,
  HR_ENTREGA timestamp,
  HR_INICIO timestamp,
  HR_SAIDA timestamp,
  NR_ANO_FABRICACAO varchar,
  NR_ANO_MODELO integer,
  NR_ATRACACAO integer,
  NR_BERCO integer,
  NR_BLOCO_OS integer,
  NR_DAV_GERENCIAL integer,
  NR_DOCUMENTO_ENTRADA integer,
  NR_IMO integer,
  NR_ITENS integer,
  NR_PLACA varchar,
  NR_QUILOMETRAGEM integer,
  NR_RENAVAM integer,
  NR_SERIE varchar,
  NR_TELEFONE varchar,
  PR_DESCONTO numeric(18,4),
  VL_CARREGADO numeric(18,4),
  VL_COTACAO numeric(18,4),
  VL_DESCARREGADO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_SERVICOS numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_LOA numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  X_ALTEROU_DADO_BANCO boolean,
  X_ENVIAR boolean,
  X_IMPRIMIU_DAV boolean DEFAULT false,
  X_IMPRIMIU_DAV_NAO_FISCAL boolean DEFAULT false
);
CREATE TABLE TBL_ORDEM_SERVICO_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_IPI numeric(18,4) DEFAULT 0,
  CD_COXIM_PREPARACAO_BANDA integer,
  CD_DEPARTAMENTO integer,
  CD_DESENHO_PREPARACAO_BANDA integer,
  CD_ITEM integer,
  CD_MARCA integer,
  CD_MATERIAL integer,
  CD_MODELO integer,
  CD_NOME_PROMOCAO integer,
  CD_OPERADOR_APLICACAO_BANDA integer,
  CD_OPERADOR_CIMENTACAO integer,
  CD_OPERADOR_CONSERTO integer,
  CD_OPERADOR_ENCHIMENTO integer,
  CD_OPERADOR_ENVELOPAMENTO integer,
  CD_OPERADOR_ESCAREACAO integer,
  CD_OPERADOR_INSPECAO_FINAL integer,
  CD_OPERADOR_INSPECAO_INICIAL integer,
  CD_OPERADOR_LIMPEZA integer,
  CD_OPERADOR_MONTAGEM integer,
  CD_OPERADOR_NDI integer,
  CD_OPERADOR_PREPARACAO_BANDA integer,
  CD_OPERADOR_RASPAGEM integer,
  CD_OPERADOR_VULCANIZACAO integer,
  CD_ORDEM integer,
  CD_REQUISICAO integer,
  CD_SUBDEPARTAMENTO integer,
  CD_TABELA_PRECO integer,
  CD_TECNICO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  COD_LANCAMENTO integer,
  DS_IDENTIFICACAO_DOT varchar,
  DS_IDENTIFICACAO_FOGO varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_LAUDO_INSPECAO_FINAL varchar,
  DS_LAUDO_INSPECAO_INICIAL varchar,
  DS_LONAS_INSPECAO_INICIAL varchar,
  DS_MATERIAL varchar,
  DS_MATRICULA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_VL_UNITARIO varchar,
  DS_OBS varchar,
  DS_OBS_APLICACAO_BANDA varchar,
  DS_OBS_CIMENTACAO varchar,
  DS_OBS_CONSERTO varchar,
  DS_OBS_ENCHIMENTO varchar,
  DS_OBS_ENVELOPAMENTO varchar,
  DS_OBS_INSPECAO_FINAL varchar,
  DS_OBS_LIMPEZA varchar,
  DS_OBS_MONTAGEM varchar,
  DS_OBS_NDI varchar,
  DS_OBS_PREPARACAO_BANDA varchar,
  DS_OBS_VULCANIZACAO varchar,
  DS_SULCO_INSPECAO_INICIAL varchar,
  DS_UNIDADE varchar,
  DT_APLICACAO_BANDA timestamp,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_CIMENTACAO timestamp,
  DT_CONSERTO timestamp,
  DT_ENCHIMENTO timestamp,
  DT_ENTREGA timestamp,
  DT_ENVELOPAMENTO timestamp,
  DT_ESCAREACAO timestamp,
  DT_FIM_PROMOCAO timestamp,
  DT_INICIO_PROMOCAO timestamp,
  DT_INSPECAO_FINAL timestamp,
  DT_LIMPEZA timestamp,
  DT_MONTAGEM timestamp,
  DT_NDI timestamp,
  DT_PREPARACAO_BANDA timestamp,
  DT_RASPAGEM timestamp,
  DT_VULCANIZACAO timestamp,
  HR_APLICACAO_BANDA timestamp,
  HR_CIMENTACAO timestamp,
  HR_CONSERTO timestamp,
  HR_ENCHIMENTO timestamp,
  HR_ENVELOPAMENTO timestamp,
  HR_ESCAREACAO timestamp,
  HR_INICIAL_APLICACAO_BANDA timestamp,
  HR_INICIAL_CIMENTACAO timestamp,
  HR_INICIAL_CONSERTO timestamp,
  HR_INICIAL_ENCHIMENTO timestamp,
  HR_INICIAL_ENVELOPAMENTO timestamp,
  HR_INICIAL_ESCAREACAO timestamp,
  HR_INICIAL_INSPECAO_FINAL timestamp,
  HR_INICIAL_LIMPEZA timestamp,
  HR_INICIAL_MONTAGEM timestamp,
  HR_INICIAL_NDI timestamp,
  HR_INICIAL_PREPARACAO_BANDA timestamp,
  HR_INICIAL_RASPAGEM timestamp,
  HR_INICIAL_VULCANIZACAO timestamp,
  HR_INSPECAO_FINAL timestamp,
  HR_LIMPEZA timestamp,
  HR_MONTAGEM timestamp,
  HR_NDI timestamp,
  HR_PREPARACAO_BANDA timestamp,
  HR_RASPAGEM timestamp,
  HR_VULCANIZACAO timestamp,
  NR_AR_ENVELOPAMENTO integer,
  NR_BICO_VULCANIZACAO integer,
  NR_CICLO_VULCANIZACAO integer,
  NR_CIRCUNFERENCIA_DESENHO_PREPARACAO_BANDA integer,
  NR_COMPRIMENTO_COXIM_PREPARACAO_BANDA numeric(18,4),
  NR_COMPRIMENTO_PREPARACAO_BANDA numeric(18,4),
  NR_COMPRIMENTO_RASPAGEM numeric(18,4),
  NR_ENV_ENVELOPAMENTO integer,
  NR_FICHA_OS integer,
  NR_LARGURA_COXIM_PREPARACAO_BANDA numeric(18,4),
  NR_LARGURA_RASPAGEM numeric(18,4),
  NR_MANCHAO_DOIS_CONSERTO integer,
  NR_MANCHAO_HUM_CONSERTO integer,
  NR_MANCHAO_QUATRO_CONSERTO integer,
  NR_MANCHAO_TRES_CONSERTO integer,
  NR_PROT_ENVELOPAMENTO integer,
  NR_QUADRANTE_DOIS_CONSERTO integer,
  NR_QUADRANTE_HUM_CONSERTO integer,
  NR_QUADRANTE_QUATRO_CONSERTO integer,
  NR_QUADRANTE_TRES_CONSERTO integer,
  NR_QUANTIDADE numeric(18,4),
  NR_RAIO_RASPAGEM integer,
  NR_SITTRIBUTARIA_ECF varchar,
  NR_TEMPO_VULCANIZACAO integer,
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  VL_ACRESCIMO numeric(18,4),
  VL_CUSTO_MATERIA_PRIMA numeric(18,4),
  VL_CUSTO_MEDIO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_LIQUIDO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  X_ALTEROU_DADO_BANCO boolean,
  X_ANGULO_C_RASPAGEM boolean,
  X_ANGULO_R_RASPAGEM boolean,
  X_APROVADO_INSPECAO_INICIAL boolean,
  X_APROVADO_NDI boolean,
  X_BGW_ESCAREACAO boolean,
  X_BSW_ESCAREACAO boolean,
  X_BTW_ESCAREACAO boolean,
  X_CANCELADO boolean,
  X_CONSERTO_TIPO_SERVICO boolean,
  X_DPC_INSPECAO_FINAL boolean,
  X_EXCESSO_ESCAREACAO boolean,
  X_OK_INSPECAO_FINAL boolean,
  X_PRESSAO_INSPECAO_FINAL boolean,
  X_PROMOCAO boolean,
  X_RECUSADO_INSPECAO_FINAL boolean,
  X_REFORCO_CONSERTO boolean,
  X_REFORMA_TIPO_SERVICO boolean,
  X_REPROCESSAR_INSPECAO_FINAL boolean,
  X_REPROCESSO_INSPECAO_INICIAL boolean,
  X_REPROVADO_INSPECAO_INICIAL boolean,
  X_REPROVADO_NDI boolean,
  X_RET_CINTA_ESCAREACAO boolean,
  X_TEMPERATURA_INSPECAO_FINAL boolean,
  X_TENTATIVA_CINCO_TIPO_SERVICO boolean,
  X_TENTATIVA_DOIS_TIPO_SERVICO boolean,
  X_TENTATIVA_HUM_TIPO_SERVICO boolean,
  X_TENTATIVA_QUATRO_TIPO_SERVICO boolean,
  X_TENTATIVA_TRES_TIPO_SERVICO boolean,
  X_VAZADO_CONSERTO boolean
);
CREATE TABLE TBL_ORDEM_SERVICO_MATERIA_PRIMA (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ALMOXARIFADO integer,
  CD_ITEM integer,
  CD_ITEM_VINCULADO integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_ORDEM integer,
  CD_UNIDADE_CONVERSAO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MATERIAL varchar,
  DS_OBS varchar,
  DS_OBS_INTERNA varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_QUANTIDADE numeric(18,4),
  NR_QUANTIDADE_CONVERTIDA numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_CONVERTIDO numeric(18,4),
  X_PROMOCAO boolean
);
CREATE TABLE TBL_ORDEM_SERVICO_SERVICOS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_TABELA_PRECO integer,
  DS_MOTIVO_VL_UNITARIO varchar,
  CD_DEPARTAMENTO integer,
  CD_ITEM integer,
  CD_ORDEM integer,
  CD_SERVICO integer,
  CD_SUBDEPARTAMENTO integer,
  CD_TECNICO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBS varchar,
  DS_SERVICO varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_SERVICO timestamp,
  HR_FIM timestamp,
  HR_FIM_MANHA timestamp,
  HR_FIM_TARDE timestamp,
  HR_INICIO timestamp,
  HR_INICIO_MANHA timestamp,
  HR_INICIO_TARDE timestamp,
  NR_HORIMETRO_FINAL numeric(18,4),
  NR_HORIMETRO_INICIAL numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  X_CANCELADO boolean
);
CREATE TABLE TBL_PDV (
  CD_PDV integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CLIENTE integer,
  CD_CONVENIO integer,
  CD_DAV integer,
  CD_DAV_OS integer,
  CD_EMPRESA integer,
  CD_ENTIDADE_AUTORIZADA integer,
  CD_ENTIDADE_COMPRADORA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_IMPRESSORA integer,
  CD_INDICADOR_PRESENCA integer,
  CD_LANCAMENTO integer,
  CD_ORDEM integer,
  CD_PRE_VENDA integer,
  CD_REDUCAO_Z integer,
  CD_SERIE_NF integer,
  CD_STATUS integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_STATUS_NFE_RETORNO integer,
  CD_STATUS_PDV_STANDALONE integer,
  CD_TRANSPORTADOR integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_USUARIO_AUTORIZOU_DESCONTO integer,
  CD_USUARIO_CANCELOU integer,
  CD_VENDEDOR integer,
  CD_VENDEDOR_INDICADOR integer,
  COD_LANCAMENTO integer,
  DS_CHAVE_CONSULTA_SAT varchar,
  DS_ENDERECO_ENTIDADE_PDV varchar,
  DS_ENTIDADE_PDV varchar,
  DS_MD5 varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBS varchar,
  DS_QRCODE_SAT varchar,
  DS_STATUS_RETORNO_NFE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_CUPOM_FISCAL timestamp,
  DT_GERACAO_NSU timestamp,
  DT_LANCAMENTO timestamp,
  DT_PROTOCOLO_NFE timestamp,
  HR_CUPOM_FISCAL timestamp,
  HR_LANCAMENTO timestamp,
  IM_XML varchar,
  IM_XML_CANCELAMENTO varchar,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_IMPORTADO_FEDERAL numeric(18,4),
  NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  NR_AMBIENTE_NFE integer,
  NR_CAIXA integer,
  NR_CHAVE_NFE varchar,
  NR_CONTADOR_CUPOM_FISCAL integer,
  NR_CPFCNPJ varchar,
  NR_CUPOM_FISCAL integer,
  NR_DOCUMENTO integer,
  NR_ITENS integer,
  NR_NOTA_EMITIDA_MANUAL integer,
  NR_NSU integer,
  NR_SERIE varchar,
  NR_SESSAO_MFE varchar,
  NR_TIPO_NFE integer,
  ST_PDV varchar,
  VL_ACRESCIMO numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_TOTAL_CUPOM numeric(18,4),
  VL_TOTAL_RET_SAT numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  VL_TRIBUTOS_NF_FEDERAL numeric(18,4),
  VL_TRIBUTOS_NF_IMPORTADO_FEDERAL numeric(18,4),
  VL_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  VL_TROCO numeric(18,4),
  X_ACRESCIMO boolean,
  X_CUPOM_CONTINGENCIA boolean DEFAULT false,
  X_DESCONTO boolean,
  X_GERADO_MULTIPLO boolean,
  X_INFORMOU_CPFCNPJ_CUPOM boolean,
  X_SERVICO boolean
);
CREATE TABLE TBL_PDV_CONFIGURACOES (
  CD_CONFIGURACAO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CLIENTE_PADRAO integer,
  CD_CONTA_CORRENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO_ADIANTAMENTO integer,
  CD_FORMA_PAGAMENTO_PADRAO integer,
  CD_FRETE integer,
  CD_IMPRESSORA integer,
  CD_PESQUISA_PRODUTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ENDERECO_CLIENTE_PADRAO varchar,
  DS_LOGIN varchar,
  DS_LOGINAT varchar,
  DS_OBS_TROCA_MERCADORIA varchar,
  DS_UF_CLIENTE_PADRAO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_CPFCNPJ_CLIENTE_PADRAO varchar,
  NR_DIGITOS_CODBARRA_BALANCA varchar,
  NR_IMPRESSAO_NFCESAT integer,
  NR_MODELO_CARNE integer,
  NR_MODO_CONTINGENCIA integer,
  NR_NUMERO_CLIENTE_PADRAO integer,
  NR_TIPO_EMISSAO_NFCE integer,
  NR_TIPO_PESQUISA_ORCAMENTOS integer,
  NR_TIPO_TEF integer,
  NR_TOKEN integer,
  X_ATUALIZAR_SITUACAO_ORCAMENTO boolean,
  X_AVISAR_PRODUTO_EM_PROMOCAO_DESCONTO_ITEM boolean,
  X_BLOQUEAR_FORMA_PAGAMENTO_ORCAMENTO boolean,
  X_CODIGO_BARRAS_BALANCA_MOSTRA_QUANTIDADE boolean,
  X_EXIBIR_MSG_PRODUTO_NAO_LOCALIZADO boolean,
  X_GERAR_XML_CUPOM_STANDALONE boolean,
  X_PERMACER_TECLA_PESQUISA_PRODUTO boolean,
  X_PERMITIR_VENDA_FORA_UF boolean,
  X_PESQUISAR_CODIGO_IDENTIFICACAO boolean,
  X_RATEAR_DESCONTO_PRODUTO_PROMOCAO boolean,
  X_UTILIZA_DESCONTO_POR_QUANTIDADE_PDV boolean,
  X_VALIDAR_FILIAL_ECF_IMPORTAR_DADOS boolean,
  X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO boolean,
  X_VALIDA_PENDENCIA_FINANCEIRA_ORCAMENTO_IMPORTADO boolean
);
CREATE TABLE TBL_PDV_DEMAIS_DOCUMENTOS (
  CD_LANCAMENTO integer,
  CD_PDV integer,
  CD_REDUCAO_Z integer,
  CO_ORIGEM integer,
  COD_LANCAMENTO integer,
  DS_MD5_INTEGRIDADE varchar,
  DS_ORIGEM varchar,
  DT_FINAL timestamp,
  HR_FINAL timestamp,
  NR_CDC integer,
  NR_CONTADOR_CUPOM_FISCAL integer,
  NR_COO integer,
  NR_CUPOM_FISCAL integer,
  NR_GNF integer,
  NR_GRG integer,
  NR_SERIE varchar,
  VL_ACRESCIMO numeric(18,4),
  VL_CANCELAMENTO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_TROCO numeric(18,4),
  X_ALTEROU_DADO_BANCO boolean
);
CREATE TABLE TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_ENTIDADE integer,
  CD_FORMA_PAGAMENTO integer,
  CD_PDV integer,
  DS_BANDEIRA varchar,
  DS_PEDIDO_STONE varchar,
  NR_NSU varchar,
  NR_RESPOSTA_FISCAL_MFE integer,
  VL_PAGAMENTO numeric(18,4),
  VL_TROCO numeric(18,4),
  X_PEDIDO_STONE_FECHADO boolean
);
-- The PDV's printers and their settings (frm_Principal.Busca_Impressora reads them).
CREATE TABLE TBL_PDV_IMPRESSORAS (
  CD_IMPRESSORA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CONTA_CONTABIL integer,
  CD_CONTA_CONTABIL_SUPRIMENTO integer,
  CD_CONTA_CONTABIL_TEF_RECEBIMENTO integer,
  CD_CONTA_CORRENTE integer,
  CD_CONTA_CORRENTE_SANGRIA integer,
  CD_CONTA_CORRENTE_TEF_RECEBIMENTO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_HISTORICO integer,
  CD_HISTORICO_SANGRIA integer,
  CD_HISTORICO_TEF_RECEBIMENTO integer,
  CD_MODELO integer,
  CD_PESQUISA_PRODUTO integer,
  CD_SERIE_NFCE integer,
  CD_SERIE_SAT_CFE integer,
  CD_USUARIO integer,
  DS_CODIGO_NACIONAL_ECF varchar,
  DS_IMPRESSORA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_SERIAL_POS_STONE varchar,
  DS_TECLA_ATALHO_PESQUISA_PRODUTO varchar,
  DS_TEXTO_PROMOCIONAL varchar,
  NR_ARREDONDAR_TRUNCAR integer,
  NR_CAIXA integer,
  NR_CASAS_DECIMAIS_QUANTIDADE integer,
  NR_CASAS_DECIMAIS_VALOR_UNITARIO integer,
  NR_SERIE varchar,
  NR_TIPO integer,
  VL_SALDO_VENDA_DIA numeric(18,4),
  VL_SALDO_VENDA_DIA_SOLICITAR_SANGRIA_CAIXA numeric(18,4),
  VL_SOLICITAR_CPF_CONSUMIDOR numeric(18,4),
  X_CONTABILIZA_SANGRIA boolean,
  X_CONTABILIZA_SUPRIMENTO boolean,
  X_EMITIR_RELATORIO_RETIRADA_DE_CAIXA boolean,
  X_EMITIR_RELATORIO_SANGRIA_FUNDO_DE_CAIXA boolean,
  X_EMITIR_RELATORIO_SUPRIMENTO_FUNDO_DE_CAIXA boolean,
  X_MOSTRA_LIMITE_CREDITO boolean,
  X_NFCE boolean,
  X_PADRAO_CALCULO_ICMS boolean,
  X_PERMANECER_PESQUISA boolean,
  X_SAT_CFE boolean,
  X_SOLICITA_CPFCNPJ_PINPAD boolean,
  X_SOLICITA_CPF_ABERTURA_CUPOM boolean,
  X_SOLICITA_CPF_FECHAMENTO_CUPOM boolean
);
CREATE TABLE TBL_PDV_IMPRESSORAS_MODELOS (
  CD_MODELO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CODIGO integer,
  DS_MODELO varchar,
  DS_NOME varchar
);
CREATE TABLE TBL_PDV_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_COFINS numeric(18,4),
  AL_ICMS numeric(18,4),
  AL_ISS numeric(18,4),
  AL_PIS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CFOP integer,
  CD_CME integer,
  CD_ITEM integer,
  CD_LOTE integer,
  CD_MATERIAL bigint,
  CD_PDV integer,
  CD_TECNICO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_CFOP varchar,
  DS_CME varchar,
  DS_MATERIAL varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_NATUREZA varchar,
  DS_SITTRIBUTARIA varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_CONTADOR_CUPOM_FISCAL integer,
  NR_CUPOM_FISCAL integer,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE varchar,
  NR_SITTRIBUTARIA_ECF varchar,
  PR_ACRESCIMO numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_COMISSAO_SERV numeric(18,4),
  PR_DESCONTO numeric(18,4),
  ST_PDV varchar,
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_ACRESCIMO_RATEADO numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_COMISSAO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_PIS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_UNITARIO numeric(18,4),
  X_ACRESCIMO_CANCELADO boolean,
  X_CANCELADO boolean,
  X_DESCONTO_CANCELADO boolean,
  X_PROMOCAO boolean,
  X_SERVICO boolean
);
CREATE TABLE TBL_PDV_MEIO_PAGAMENTO (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_FORMA_PAGAMENTO integer,
  CD_IMPRESSORA integer,
  CD_TIPO_DOCUMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_FORMA_PAGAMENTO varchar,
  DS_FORMA_PAGAMENTO_ECF varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_TIPO_DOCUMENTO varchar,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_SERIE varchar,
  VL_LANCAMENTO numeric(18,4)
);
CREATE TABLE TBL_PDV_PAF_REQUISITO_LIX (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  DS_ERRO_TRANSMISSSAO varchar,
  DT_FINAL timestamp,
  DT_INICIAL timestamp,
  NR_RECIBO varchar,
  X_TRANSMITIDO boolean,
  IM_XML bytea
);
CREATE TABLE TBL_PDV_PARCELAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ITEM integer,
  CD_PDV integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_VENCIMENTO timestamp,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4),
  VL_TOTAL numeric(18,4)
);
CREATE TABLE TBL_PDV_PRE_VENDA (
  CD_PRE_VENDA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CLIENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_IMPRESSORA integer,
  CD_PEDIDO integer,
  CD_PRE_VENDA_IMPORTADA integer,
  CD_STATUS integer,
  CD_STATUS_PDV_STANDALONE integer,
  CD_TABELA_PRECO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_USUARIO_EDITANDO_REGISTRO integer,
  CD_VENDEDOR integer,
  DS_MD5_INTEGRIDADE varchar,
  DS_OBSERVACOES varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_EMISSAO timestamp,
  NR_ITENS integer,
  NR_REGISTRO_BLOQUEADO_EDICAO integer,
  VL_ACRESCIMO numeric(18,4),
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_TOTAL numeric(18,4),
  X_PRE_VENDA_MESCLADA boolean
);
CREATE TABLE TBL_PDV_PRE_VENDA_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ITEM integer,
  CD_NOME_PROMOCAO integer,
  CD_PRE_VENDA integer,
  CD_PRODUTO integer,
  CD_TABELA_PRECO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  COD_LANCAMENTO integer,
  DS_DESCONTO_CASCATA varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_MOTIVO_VL_UNITARIO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_FIM_PROMOCAO timestamp,
  DT_INICIO_PROMOCAO timestamp,
  NR_QUANTIDADE numeric(18,4),
  PR_ACRESCIMO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  VL_ACRESCIMO numeric(18,4),
  VL_ACRESCIMO_RATEADO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4),
  X_CANCELADO boolean,
  X_PROMOCAO boolean
);
CREATE TABLE TBL_PDV_REDUCAO_Z (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_IMPRESSORA integer,
  CD_RZ_PDV integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_STATUS_PDV_STANDALONE integer,
  CD_STATUS_TRANSMISSAO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ERRO_TRANSMISSSAO varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_RECIBO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_MOVIMENTO timestamp,
  DT_REDUCAO_Z timestamp,
  HR_REDUCAO_Z timestamp,
  NR_CONTADOR_CUPOM_FISCAL integer,
  NR_CONTADOR_CUPOM_NAO_FISCAL integer,
  NR_CONTADOR_FITA_DETALHE integer,
  NR_CONTADOR_ORDEM_OPERACAO integer,
  NR_CONTADOR_REDUCAO_Z integer,
  NR_CONTADOR_REINICIO integer,
  NR_CONTADOR_RELATORIO_GERENCIAL integer,
  NR_DOCUMENTO_FINAL integer,
  NR_DOCUMENTO_INICIAL integer,
  NR_SERIE varchar,
  VL_ICMS_ACRESCIMO numeric(18,4),
  VL_ICMS_CANCELADO numeric(18,4),
  VL_ICMS_DESCONTO numeric(18,4),
  VL_ICMS_ISENTO numeric(18,4),
  VL_ICMS_NAO_INCIDENCIA numeric(18,4),
  VL_ICMS_SUBSTITUICAO_TRIBUTARIA numeric(18,4),
  VL_ISSQN_ACRESCIMO numeric(18,4),
  VL_ISSQN_CANCELADO numeric(18,4),
  VL_ISSQN_DESCONTO numeric(18,4),
  VL_ISSQN_ISENTO numeric(18,4),
  VL_ISSQN_NAO_ICIDENCIA numeric(18,4),
  VL_ISSQN_SUBSTITUICAO_TRIBUTARIA numeric(18,4),
  VL_TOTAL_BRUTO numeric(18,4),
  VL_TOTAL_GERAL numeric(18,4),
  VL_TOTAL_OPERACAO_NAO_FISCAIS numeric(18,4),
  VL_VENDA_LIQUIDA numeric(18,4),
  X_GEROU_ARQUIVO_REDUCAOZ_MF_MFD boolean,
  X_TRANSMITIDA boolean,
  IM_XML bytea
);
CREATE TABLE TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS (
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MD5_INTEGRIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_ALIQUOTA numeric(18,4),
  NR_INDICE_ECF varchar,
  NR_SERIE varchar,
  VL_BASE_ICMS numeric(18,4),
  VL_ICMS numeric(18,4)
);
CREATE TABLE TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN (
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MD5_INTEGRIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_ALIQUOTA numeric(18,4),
  NR_INDICE_ECF varchar,
  NR_SERIE varchar,
  VL_BASE_CALCULO numeric(18,4),
  VL_ISSQN numeric(18,4)
);
CREATE TABLE TBL_PEDIDOS (
  CD_PEDIDO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CLIENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_INTEGRACAO integer,
  CD_ORCAMENTO integer,
  CD_ORDEM_SERVICO integer,
  CD_ORIGEM_DADOS integer,
  CD_PRAZO_ENTREGA integer,
  CD_STATUS integer,
  CD_TIPO_PEDIDO integer,
  CD_TRANSPORTADOR integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_ATENCAO varchar,
  DS_IMPOSTOS varchar,
  DS_OBS varchar,
  DS_OBS_INTERNA varchar,
  DS_VALIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_EMISSAO timestamp,
  DT_ENTREGA timestamp,
  NR_ITENS integer,
  VL_COTACAO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4)
);
CREATE TABLE TBL_PEDIDOS_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_ICMS numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_ITEM integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_PEDIDO integer,
  CD_PRODUTO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  COD_LANCAMENTO integer,
  DS_CME varchar,
  DS_MATERIAL varchar,
  DS_MD5_INTEGRIDADE varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_PESO_BRUTO numeric(18,4),
  -- The item's weight (jalneMex frm_Importar_Dados, order import).
  NR_PESO_LIQUIDO numeric(18,4),
  NR_QUANTIDADE numeric(18,4),
  PR_DESCONTO numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_IPI numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE TBL_PEDIDOS_NF_FATURAMENTO (
  CD_LANCAMENTO_FATURAMENTO integer,
  CD_PEDIDO integer
);
CREATE TABLE TBL_PEDIDOS_PARCELAS (
  CD_PEDIDO integer,
  NR_PARCELA integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TBL_POS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_FILIAL integer,
  CHAVE_ACESSO_VALIDADOR varchar,
  CHAVE_REQUISICAO varchar,
  DS_CAMPO_DOIS varchar,
  DS_CAMPO_HUM varchar,
  DS_CAMPO_TRES varchar,
  DS_CHAVE varchar,
  DS_CHAVE_REQUISICAO varchar,
  DS_NOME varchar,
  DS_SERIE varchar,
  DS_MERCHANTID varchar,
  DS_CNPJCONTRIBUINTE varchar,
  CD_USUARIO integer,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_ATUALIZACAO timestamp
);
CREATE TABLE TBL_SAT_ASSINATURA (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ASSINATURA varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp
);
CREATE TABLE TBL_SAT_ATIVACAO (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_ATIVACAO varchar,
  CD_EMPRESA integer,
  CD_EQUIPAMENTO integer,
  CD_FILIAL integer,
  CD_UF_IBGE varchar,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_CSR varchar,
  DS_LAYOUT varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_SUBCOMANDO integer,
  X_ATIVADO boolean,
  X_ATIVO_MFE boolean
);
CREATE TABLE TBL_SERVICOS_LISTA_SERVICOS (
  CD_LISTA integer,
  DS_CODIGO_LISTA varchar
);
CREATE TABLE TBL_STATUS_GLOBAL (
  CD_STATUS integer,
  DS_STATUS varchar,
  X_FINALIZACAO boolean,
  X_PERDIDO boolean
);
CREATE TABLE TBL_STATUS_ORDEM_SERVICO (
  CD_STATUS integer,
  DS_STATUS varchar,
  NR_TIPO_FATURAMENTO_NFCE integer,
  X_ALERTA_ESTOQUE boolean,
  X_FINALIZACAO boolean,
  X_PERMITE_ALTERAR_DADOS boolean,
  X_PERMITE_SOLICITACAO_TRANSFERENCIA boolean,
  X_PERMITIR_COPIA boolean,
  X_PERMITIR_GERAR_NF boolean,
  X_VALIDA_LIMITE_CREDITO boolean
);
CREATE TABLE TBL_TABELA_PRECOS_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_FORMA_PAGAMENTO integer,
  CD_MATERIAL integer,
  CD_TABELA_PRECO integer,
  VL_CUSTO numeric(18,4),
  VL_MINIMO numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE TBL_TIPO_DOCUMENTOS (
  CD_CARTEIRA integer,
  CD_CME integer,
  CD_FORMA_PAGAMENTO integer,
  CD_OPERACAO integer,
  CD_TIPODOCUMENTO integer,
  CD_TIPO_DEVOLUCAO integer,
  DS_TIPODOCUMENTO varchar,
  NR_FINALIDADE_NFE integer,
  NR_VALOR_UNITARIO numeric(18,4),
  X_ALTERAR_VALOR_TOTAL_ITEM boolean,
  X_BLOQUEAR_EDICAO_DADOS boolean,
  X_BUSCAR_CARTEIRA_ENTIDADE boolean,
  X_BUSCAR_FORMA_PAGAMENTO_ENTIDADE boolean,
  X_CREDITO_ICMS boolean,
  X_CREDITO_IPI boolean,
  X_CUPOM_REFERENCIADO boolean,
  X_ESTOQUE_FUTURO boolean,
  X_GERA_DEBITO_ENTREGA boolean,
  X_GERA_FIN_CP boolean,
  X_GERA_FIN_CR boolean,
  X_NOTA_EXPORTACAO boolean,
  X_NOTA_IMPORTACAO boolean,
  X_SIMPLES_REMESSA boolean,
  X_SOMA_FRETE_ADIANTAMENTO boolean,
  X_TRANSFERENCIA boolean,
  X_UTILIZA_ABREVIATURA_UNIDADE_CONVERSAO boolean,
  X_UTILIZA_GRADE_TRIBUTARIA boolean,
  X_ZERAR_FRETE_DOCUMENTO_ORIGEM boolean,
  X_VALOR_UNITARIO_RATEIO boolean DEFAULT false
);
CREATE TABLE TBL_USUARIOS (
  CD_CODUSUARIO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CODIGO_USUARIO integer,
  CD_CONTA_CORRENTE integer,
  CD_DEPARTAMENTO integer,
  CD_ENTIDADE integer,
  CD_GRUPO integer,
  CD_SUPERVISOR integer,
  CD_TIPO_ATENDIMENTO_OS_PADRAO integer,
  CD_USUARIO_EDITANDO_REGISTRO integer,
  CD_VENDEDOR integer,
  DS_EMAIL varchar,
  DS_EMAIL_NOME_CONTA varchar,
  DS_IMPRESSORA_PADRAO_DANFE varchar,
  DS_LOGIN varchar,
  DS_PRIMEIRA_ABA_PAINEL_GERENCIAL varchar,
  DS_QUARTA_ABA_PAINEL_GERENCIAL varchar,
  DS_SEGUNDA_ABA_PAINEL_GERENCIAL varchar,
  DS_SENHA varchar,
  DS_TERCEIRA_ABA_PAINEL_GERENCIAL varchar,
  DS_USUARIO varchar,
  NR_DESTINO_IMPRESSAO integer,
  NR_DIAS_ALTERAR_LANCAMENTOS integer,
  NR_DIAS_LOGAR_SISTEMA integer,
  NR_ESTILO_IMPRESSAO integer,
  NR_METODO_PADRAO_AGRUPAMENTO_FATURA integer,
  NR_MINIMO_CARACTER_PESQUISAS integer,
  NR_OPERACAO_CONFIRMAR_SITUACAO_NF integer,
  NR_PERMISSAO_ACESSO_IMPRESSAO_RELATORIO_CONFERENCIA integer,
  NR_PERMISSAO_GERAR_MARKUP integer,
  NR_SEGUNDOS_PESQUISA_ESTOQUE_MINIMO numeric(18,4),
  NR_SEGUNDOS_PESQUISA_ORCAMENTOS_PENDENTES integer,
  NR_SEGUNDOS_PESQUISA_ORDEMCOMPRA_PENDENTES integer,
  NR_SEGUNDOS_PESQUISA_REQUISICAO_PENDENTES integer,
  NR_TELA_CLIENTES_ABRIR integer,
  PR_MAXIMO_DESCONTO_FINANCEIRO numeric(18,4),
  PR_MAXIMO_DESCONTO_SAIDAS numeric(18,4),
  VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS numeric(18,4),
  VL_MAXIMO_BAIXA_TITULOS_CR numeric(18,4),
  X_ADMINISTRADOR boolean,
  X_ALTERAR_CME boolean,
  X_ALTERAR_ICMS boolean,
  X_ALTERA_ORCAMENTO_VENCIDO boolean,
  X_ALTERA_REQUISICAO_PARCIAL boolean,
  X_ALTERA_VALOR_FATURAMENTO boolean,
  X_ALTERA_VALOR_ORCAMENTO boolean,
  X_ALTERA_VALOR_PRE_VENDA boolean,
  X_ALTERA_VALOR_REQUISICAO boolean,
  X_ATIVO boolean,
  X_ATUALIZACAO boolean,
  X_AUTORIZAR_ORCAMENTO boolean,
  X_AUTORIZAR_REQUISICAO boolean,
  X_AUTORIZA_ATIVAR_INATIVAR_CLIENTE boolean,
  X_AUTORIZA_CREDITO boolean,
  X_AUTORIZA_DESCONTO_FINANCEIRO boolean,
  X_AUTORIZA_DESCONTO_TITULO_VENCIDO boolean,
  X_AUTORIZA_NF_ENTRADA_QTDE_DIFERENTE_OC boolean,
  X_AUTORIZA_ORDEM_COMPRA boolean,
  X_AUTORIZA_PAGAMENTO boolean,
  X_AUTORIZA_VENDA_VALOR_ABAIXO_MINIMO boolean,
  X_BAIXAR_FINANCEIRO_DEVOLUCAO boolean,
  X_BAIXA_CHEQUE boolean,
  X_BAIXA_FINANCEIRO_COM_REMESSA boolean,
  X_BLOQUEAR_GERAR_NF_AUTOMATICA boolean,
  X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE boolean,
  X_BLOQUEAR_TELA_REQUISICAO_AUTORIZACAO_PENDENTE boolean,
  X_CANCELA_CUPOM_NAO_FISCAL boolean,
  X_CANCELA_ITEM_CUPOM_FISCAL boolean,
  X_CANCELA_NF boolean,
  X_COMISSAO_NF boolean,
  X_COMISSAO_ORCAMENTO boolean,
  X_CONFERENCIA_PRODUTOS boolean,
  X_CONFERENCIA_PRODUTOS_CONTAGEM boolean,
  X_CONFERENCIA_PRODUTOS_NF_ENTRADA boolean,
  X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF boolean,
  X_CONFERENCIA_PRODUTOS_NF_VENDA boolean,
  X_CONFERENCIA_PRODUTOS_OUTRAS_NF boolean,
  X_CONTROLA_IMPRESSAO_NOTA_FISCAL boolean,
  X_COPIAR_ORCAMENTO boolean,
  X_EDOC boolean,
  X_EXIBIR_CARACTERISTICA_PRODUTO_CONSULTA_ESTOQUE boolean,
  X_EXIBIR_COMPROMISSOS_OUTROS_USUARIOS boolean,
  X_EXIBIR_COMPROMISSOS_PENDENTE boolean,
  X_EXIBIR_CONFIGURAR_IMPRESSAO boolean,
  X_EXIBIR_MARGEM_ORCAMENTOS boolean,
  X_EXIBIR_ORCAMENTOS_PENDENTES_SOMENTE_FILIAL_LOGADA boolean,
  X_EXIBIR_ORDEM_SERVICO_PENDENTE boolean,
  X_EXIBIR_PEDIDOS_PENDENTES_SOMENTE_FILIAL_LOGADA boolean,
  X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO boolean,
  X_EXIBIR_PENDENCIAS_FINANCEIRAS_ORCAMENTOS boolean,
  X_EXIBIR_SOMENTE_ORCAMENTOS_NAO_AUTORIZADOS boolean,
  X_EXIBIR_SOMENTE_REQUISICAO_NAO_AUTORIZADOS boolean,
  X_FINALIZAR_ENTRADA_TRANSFERENCIA boolean,
  X_HABILITAR_FILTRO_ORCAMENTOS_PENDENTES boolean,
  X_LIBERAR_CODIGO_BARRAS_CONFERENCIA boolean,
  X_LIBERAR_QUANTIDADE_CONFERENCIA boolean,
  X_MENSAGEM_ORCAMENTOS_PENDENTES boolean,
  X_MENSAGEM_REQUISICAO_PENDENTES boolean,
  X_PAINEL_FATURAMENTO_CIDADES_MAIS_VENDAS boolean,
  X_PAINEL_FATURAMENTO_CLIENTES_MAIS_VENDAS boolean,
  X_PAINEL_FATURAMENTO_ESTADOS_MAIS_VENDAS boolean,
  X_PAINEL_FATURAMENTO_FATURAMENTO_PERIODO boolean,
  X_PAINEL_FATURAMENTO_FATURAMENTO_PRAZO_AVISTA boolean,
  X_PAINEL_FATURAMENTO_FORMAS_PAGAMENTO boolean,
  X_PAINEL_FATURAMENTO_PRODUTOS_MAIS_VENDAS boolean,
  X_PAINEL_FINANCEIRO_BOLETOS_EMITIDOS boolean,
  X_PAINEL_FINANCEIRO_CHEQUES_EMITIDOS boolean,
  X_PAINEL_FINANCEIRO_CHEQUES_RECEBIDOS boolean,
  X_PAINEL_FINANCEIRO_CONTAS_A_PAGAR boolean,
  X_PAINEL_FINANCEIRO_CONTAS_A_RECEBER boolean,
  X_PAINEL_FINANCEIRO_PRAZO_MEDIO_PAGAMENTO boolean,
  X_PAINEL_FINANCEIRO_PRAZO_MEDIO_RECEBIMENTO boolean,
  X_PERMITE_AGRUPAR_FATURA_AGRUPADA boolean,
  X_PERMITE_ALTERAR_VALOR_LIMITE_CREDITO boolean,
  X_PERMITE_ALTERAR_VALOR_UNITARIO_SAT boolean,
  X_PERMITE_ATUALIZAR_SITUACAO_TITULOS boolean,
  X_PERMITE_CANCELAR_CUPOM_FISCAL boolean,
  X_PERMITE_CANCELAR_PEDIDO boolean,
  X_PERMITE_COPIAR_PEDIDO boolean,
  X_PERMITE_DESCONTO_ITEM_EM_PROMOCAO_PDV boolean,
  X_PERMITE_DESCONTO_ITEM_PDV boolean,
  X_PERMITE_DESCONTO_PDV boolean,
  X_PERMITE_EXCLUSAO_MULTIPLA_BAIXA_TITULO boolean,
  X_PERMITE_FECHAMENTO_NFCESAT_DAV boolean,
  X_PERMITE_FINALIZAR_CONFERENCIA_CEGA boolean,
  X_PERMITE_IMPORTAR_MULTIPLAS_ORDENS boolean,
  X_PERMITE_IMPORTAR_ORDEM_COMPRA_PARCIALMENTE boolean,
  X_PERMITE_IMPRIMIR_DANFE_CANCELADA boolean,
  X_PERMITE_LANCAR_PEDIDO_ORDEM_COMPRA_REPETIDA boolean,
  X_PERMITE_LIBERAR_VENDA_APRAZO boolean,
  X_PERMITE_NF_COMPRA_SEM_ORDEM_COMPRA boolean,
  X_PERMITE_SANGRIA boolean,
  X_PERMITE_SUPRIMENTO boolean,
  X_PERMITIR_ABRIR_GAVETA_PDV boolean,
  X_PERMITIR_AGRUPAR_FATURA_VENCIDA boolean,
  X_PERMITIR_ALTERAR_CARTEIRA_REQUISICAO boolean,
  X_PERMITIR_ALTERAR_DESCONTO_ORCAMENTO_NF boolean,
  X_PERMITIR_ALTERAR_FORMA_PGTO_REQUISICAO boolean,
  X_PERMITIR_ALTERAR_OPCOES_AGRUPAMENTO_FATURA boolean,
  X_PERMITIR_ALTERAR_ORDEM_COMPRA_AUTORIZADA boolean,
  X_PERMITIR_BAIXAR_ADIANTAMENTO_ENTIDADE boolean,
  X_PERMITIR_CANCELAR_ORCAMENTO boolean,
  X_PERMITIR_CANCELAR_ORDEM_SERVICO boolean,
  X_PERMITIR_CONFIGURAR_COLUNAS boolean,
  X_PERMITIR_COPIAR_NF_VENDA boolean,
  X_PERMITIR_CRIAR_COMPROMISSOS_OUTROS_USUARIOS boolean,
  X_PERMITIR_DESBLOQUEAR_REGISTRO boolean,
  X_PERMITIR_DESCONTO_ITEM boolean,
  X_PERMITIR_DIGITAR_QUANTIDADE_CONFERENCIA_ESTOQUE boolean,
  X_PERMITIR_EDITAR_VALOR_MARKUP_CALCULADO boolean,
  X_PERMITIR_FINALIZAR_ORCAMENTO boolean,
  X_PERMITIR_FINALIZAR_ORDEM_SERVICO boolean,
  X_PERMITIR_FUNCAO_ATUALIZAR_VL_UNITARIO integer DEFAULT 0,
  X_PERMITIR_GERAR_CONTAS_APAGAR_APARTIR_DA_PROJECAO_FINANCEIRA boolean,
  X_PERMITIR_GERAR_LANCAMENTO_FINANCEIRO_UNICO_CR boolean,
  X_PERMITIR_GERAR_SOLICITACAO_TRF boolean,
  X_PERMITIR_GERAR_SOLICITACAO_TRF_DIFERENCA_ESTOQUE boolean,
  X_PERMITIR_GERAR_SOLICITACAO_TRF_SEM_ESTOQUE boolean,
  X_PERMITIR_INFORMAR_ALMOXARIFADO boolean,
  X_PERMITIR_REIMPRIMIR_NOTA_FISCAL boolean,
  X_PERMITIR_SELECIONAR_PROMOCAO boolean,
  X_PERMITIR_VALOR_ABAIXO_MINIMO_CONDICOES_ESPECIAIS boolean,
  X_PERMITIR_ZERAR_ITENS_ENTREGA_NF boolean,
  X_PESQUISA_TITULOS_CR boolean,
  X_REGISTRO_EXCLUIDO boolean,
  X_SOLICITAR_BAIXA_ADIANTAMENTO_NFV boolean,
  X_SOLICITAR_SENHA_INTERNET_PROXY boolean,
  X_SUGERIR_DATA_ATUAL_LOGIN boolean,
  X_USAR_PADRAO_PARCIAL_IMPORTAR_PEDIDO boolean,
  X_UTILIZAR_FORMA_PAGAMENTO_TITULO_AGRUPAMENTO_FATURA boolean,
  X_VENDEDOR boolean,
  X_VISUALIZAR_TOTAL_ORDEM_SERVICO boolean,
  X_VISUALIZA_PRODUTO_INATIVOS boolean
);
CREATE TABLE TBL_USUARIOS_ACESSOS_EMPRESAS (
  CD_EMPRESA integer,
  CD_USUARIO integer
);
CREATE TABLE TBL_USUARIOS_ACESSOS_FILIAIS (
  CD_FILIAL integer,
  CD_USUARIO integer
);
CREATE TABLE TBL_USUARIOS_GRUPO_ACESSOS_EMPRESAS (
  CD_EMPRESA integer,
  CD_GRUPO integer
);
CREATE TABLE TBL_USUARIOS_GRUPO_ACESSOS_FILIAIS (
  CD_FILIAL integer,
  CD_GRUPO integer
);
CREATE TABLE TBL_USUARIOS_LOGIN (
  CD_SPID integer,
  CD_USUARIO integer,
  DS_APLICATIVO varchar,
  DT_LOGIN timestamp,
  DT_LOGOUT timestamp
);
CREATE TABLE TMP_IMPORTAR_LANCAMENTOS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_ICMS numeric(18,4),
  AL_ICMS_SUBST numeric(18,4),
  AL_IPI numeric(18,4),
  AL_ISS numeric(18,4),
  AL_MARGEM_SUBST numeric(18,4),
  CD_ALMOXARIFADO integer,
  CD_CME integer,
  CD_IMPORTACAO integer,
  CD_ITEM integer,
  CD_ITEM_CADASTRO integer,
  CD_LANCAMENTO integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_NOME_PROMOCAO integer,
  CD_TABELA_PRECO integer,
  CD_TIPO_DOCUMENTO integer,
  CD_USUARIO integer,
  CD_VENDEDOR integer,
  DS_CME varchar,
  DS_MATERIAL varchar,
  DS_OBS varchar,
  DS_UNIDADE varchar,
  DT_FIM_PROMOCAO timestamp,
  DT_INICIO_PROMOCAO timestamp,
  NR_QUANTIDADE numeric(18,4),
  PR_COMISSAO numeric(18,4),
  PR_DESCONTO numeric(18,4),
  PR_LUCRO_CALCULADO numeric(18,4),
  PR_MARGEM_CALCULADA numeric(18,4),
  VL_CUSTO_OS numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_MARGEM_CALCULADA numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MOEDA numeric(18,4),
  VL_UNITARIO numeric(18,4),
  VL_UNITARIO_MOEDA numeric(18,4),
  X_PROMOCAO boolean,
  X_SERVICO boolean
);
CREATE TABLE TMP_NFE_DANFE (
  AL_FUNRURAL numeric(18,4),
  CD_CLIENTE integer,
  CD_FRETE integer,
  CD_LANCAMENTO integer,
  CD_OPERACAO integer,
  CD_PDV integer,
  CD_STATUS_NFE_RETORNO integer,
  CD_USUARIO integer,
  DS_BAIRRO_CLIENTE varchar,
  DS_BAIRRO_EMITENTE varchar,
  DS_BAIRRO_TRANSPORTADOR varchar,
  DS_CIDADE_CLIENTE varchar,
  DS_CIDADE_EMITENTE varchar,
  DS_CIDADE_TRANSPORTADOR varchar,
  DS_CLIENTE varchar,
  DS_COMPLEMENTO_CLIENTE varchar,
  DS_EMAIL_EMITENTE varchar,
  DS_EMITENTE varchar,
  DS_ENDERECO_CLIENTE varchar,
  DS_ENDERECO_EMITENTE varchar,
  DS_ENDERECO_TRANSPORTADOR varchar,
  DS_ESPECIE varchar,
  DS_HOME_PAGE_EMITENTE varchar,
  DS_MARCA varchar,
  DS_MENSAGEM varchar,
  DS_NUMERACAO_VOLUMES varchar,
  DS_OBS varchar,
  DS_TRANSPORTADOR varchar,
  DS_UF_CLIENTE varchar,
  DS_UF_EMITENTE varchar,
  DS_UF_PLACA varchar,
  DS_UF_PLACA_REBOQUE varchar,
  DS_UF_PLACA_REBOQUE_EXTRA varchar,
  DS_UF_TRANSPORTADOR varchar,
  DT_EMISSAO timestamp,
  DT_PROTOCOLO_NFE timestamp,
  DT_SAIDA timestamp,
  HR_SAIDA timestamp,
  IM_CODIGO_BARRAS varchar,
  IM_LOGOMARCA bytea,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ANTT integer,
  NR_ANTT_REBOQUE integer,
  NR_ANTT_REBOQUE_EXTRA integer,
  NR_CEP_CLIENTE varchar,
  NR_CEP_FILIAL varchar,
  NR_CHAVE_NFE varchar,
  NR_CPFCNPJ_CLIENTE varchar,
  NR_CPFCNPJ_EMITENTE varchar,
  NR_CPFCNPJ_TRANSPORTADOR varchar,
  NR_DDD_CLIENTE varchar,
  NR_DDD_EMITENTE varchar,
  NR_DOCUMENTO integer,
  NR_IE_CLIENTE varchar,
  NR_IE_EMITENTE varchar,
  NR_IE_SUBSTITUTO_EMITENTE varchar,
  NR_IE_TRANSPORTADOR varchar,
  NR_INSCMUNICIPAL_EMITENTE integer,
  NR_NUMERO_CLIENTE integer,
  NR_NUMERO_EMITENTE integer,
  NR_NUMERO_TRANSPORTADOR integer,
  NR_ORDEM_COMPRA varchar,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_PLACA varchar,
  NR_PLACA_REBOQUE varchar,
  NR_PLACA_REBOQUE_EXTRA varchar,
  NR_PROTOCOLO_NFE varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE_DANFE varchar,
  NR_TELEFONE_CLIENTE varchar,
  NR_TELEFONE_EMITENTE varchar,
  NR_TIPO_NFE integer,
  PR_COTA_CAPITAL_FUNRURAL numeric(18,4),
  VL_BASE_CBS numeric(18,4),
  VL_BASE_IBS_ESTADUAL numeric(18,4),
  VL_BASE_IBS_MUNICIPAL numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_IMPOSTO_SELETIVO numeric(18,4),
  VL_BASE_ISS numeric(18,4),
  VL_CBS numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DIFERIMENTO_CBS numeric(18,4),
  VL_DIFERIMENTO_IBS_ESTADUAL numeric(18,4),
  VL_DIFERIMENTO_IBS_MUNICIPAL numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_FUNRURAL numeric(18,4),
  VL_IBS_ESTADUAL numeric(18,4),
  VL_IBS_MUNICIPAL numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IMPOSTO_SELETIVO numeric(18,4),
  VL_IPI numeric(18,4),
  VL_ISS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_ROYALTIE numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4)
);
CREATE TABLE TMP_NFE_DANFE_DEPENDENTES (
  CD_ENTIDADE integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  DS_NOME varchar,
  DT_NASCIMENTO timestamp,
  NR_CPF varchar
);
CREATE TABLE TMP_NFE_DANFE_MENSAGENS_PADRAO (
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  DS_MENSAGEM varchar
);
CREATE TABLE TMP_NFE_DANFE_PARCELAS (
  CD_LANCAMENTO integer,
  CD_PDV integer,
  CD_USUARIO integer,
  DT_VENCIMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELA integer,
  NR_PARCELAS integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TMP_NFE_DANFE_PRODUTOS_SERVICOS (
  AL_ICMS numeric(18,4),
  AL_IPI numeric(18,4),
  AL_ROYALTIE numeric(18,4),
  CD_CME integer,
  CD_IDENTIFICACAO varchar,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_MATERIAL_FORNECEDOR integer,
  CD_NCM varchar,
  CD_PDV integer,
  CD_SERVICO integer,
  CD_USUARIO integer,
  DS_CFOP varchar,
  DS_CHASSI varchar,
  DS_COR varchar,
  DS_ENDERECO_ENTREGA_EMBALAGEM varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_MATERIAL varchar,
  DS_NATUREZA varchar,
  DS_RESTRICAO varchar,
  DS_SERVICO varchar,
  DS_SITTRIBUTARIA varchar,
  DS_UNIDADE varchar,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ANO_FABRICACAO varchar,
  NR_ANO_MODELO integer,
  NR_CAPACIDADE_LOTACAO integer,
  NR_CAPACIDADE_TRACAO integer,
  NR_CILINDRADAS integer,
  NR_CODIGO_COR integer,
  NR_CODIGO_MARCA integer,
  NR_CODIGO_PRODUTO_NFE integer,
  NR_CONDICAO_CHASSI integer,
  NR_CONDICAO_VEICULO integer,
  NR_COR integer,
  NR_DISTANCIA_EIXOS integer,
  NR_ESPECIE_VEICULO integer,
  NR_MOTOR integer,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_POTENCIA integer,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE varchar,
  NR_TIPO_COMBUSTIVEL integer,
  NR_TIPO_OPERACAO integer,
  NR_TIPO_PINTURA integer,
  NR_TIPO_VEICULO integer,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_ROYALTIE numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_UNITARIO numeric(18,4),
  X_VEICULOS_NOVOS_NFE boolean
);
CREATE TABLE TMP_PDV_AUDITORIA_CAT (
  CD_USUARIO integer,
  DS_STATUS varchar,
  DT_CUPOM_FISCAL timestamp,
  NR_CNPJ_CPF varchar,
  NR_CONTADOR integer,
  NR_CUPOM integer,
  NR_SERIE_IMPRESSORA varchar,
  VL_ACRESCIMO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_TOTAL_CUPOM numeric(18,4),
  X_INSERIR boolean
);
CREATE TABLE TMP_PDV_AUDITORIA_CAT_ITENS (
  AL_ICMS numeric(18,4),
  CD_ITEM integer,
  CD_MATERIAL integer,
  CD_SITUACAO_TRIBUTARIA integer,
  CD_USUARIO integer,
  DS_PRODUTO varchar,
  DS_UNIDADE varchar,
  NR_CUPOM_FISCAL integer,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE_IMPRESSORA varchar,
  NR_SITTRIBUTARIA_ECF varchar,
  VL_ACRESCIMO_ITEM numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4),
  X_CANCELADO boolean
);
CREATE TABLE TMP_PDV_DEMAIS_DOCUMENTOS (
  CD_IMPRESSORA integer,
  CD_LANCAMENTO integer,
  CD_PDV integer,
  CD_USUARIO integer,
  DS_ORIGEM varchar,
  DS_TIPO_DOCUMENTO varchar,
  DT_FINAL timestamp,
  VL_CANCELAMENTO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_SUPRIMENTO numeric(18,4),
  VL_TOTAL_SUPRIMENTO_SANGRIA numeric(18,4),
  VL_TROCO numeric(18,4)
);
CREATE TABLE TMP_SAT_DANFE (
  CD_CLIENTE integer,
  CD_FRETE integer,
  CD_LANCAMENTO integer,
  CD_OPERACAO integer,
  CD_PDV integer,
  CD_USUARIO integer,
  DS_BAIRRO_CLIENTE varchar,
  DS_BAIRRO_EMITENTE varchar,
  DS_BAIRRO_TRANSPORTADOR varchar,
  DS_CARTEIRA varchar,
  DS_CIDADE_CLIENTE varchar,
  DS_CIDADE_EMITENTE varchar,
  DS_CIDADE_TRANSPORTADOR varchar,
  DS_CLIENTE varchar,
  DS_COMPLEMENTO_CLIENTE varchar,
  DS_EMAIL_EMITENTE varchar,
  DS_EMITENTE varchar,
  DS_ENDERECO_CLIENTE varchar,
  DS_ENDERECO_EMITENTE varchar,
  DS_ENDERECO_TRANSPORTADOR varchar,
  DS_ESPECIE varchar,
  DS_FANTASIA_EMITENTE varchar,
  DS_HOME_PAGE_EMITENTE varchar,
  DS_LETRA_EMITENTE varchar,
  DS_MARCA varchar,
  DS_MENSAGEM varchar,
  DS_NUMERACAO_VOLUMES varchar,
  DS_OBS varchar,
  DS_TRANSPORTADOR varchar,
  DS_UF_CLIENTE varchar,
  DS_UF_EMITENTE varchar,
  DS_UF_PLACA varchar,
  DS_UF_TRANSPORTADOR varchar,
  DT_EMISSAO timestamp,
  DT_PROTOCOLO_NFE timestamp,
  DT_SAIDA timestamp,
  HR_SAIDA timestamp,
  IM_LOGOMARCA bytea,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ANTT integer,
  NR_CEP_CLIENTE varchar,
  NR_CEP_FILIAL varchar,
  NR_CHAVE_NFE varchar,
  NR_CPFCNPJ_CLIENTE varchar,
  NR_CPFCNPJ_EMITENTE varchar,
  NR_CPFCNPJ_TRANSPORTADOR varchar,
  NR_DDD_CLIENTE varchar,
  NR_DDD_EMITENTE varchar,
  NR_DOCUMENTO integer,
  NR_IE_CLIENTE varchar,
  NR_IE_EMITENTE varchar,
  NR_IE_SUBSTITUTO_EMITENTE varchar,
  NR_IE_TRANSPORTADOR varchar,
  NR_INSCMUNICIPAL_EMITENTE integer,
  NR_NUMERO_CLIENTE integer,
  NR_NUMERO_EMITENTE integer,
  NR_NUMERO_TRANSPORTADOR integer,
  NR_ORDEM_COMPRA varchar,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_PLACA varchar,
  NR_PROTOCOLO_NFE varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE_DANFE varchar,
  NR_TELEFONE_CLIENTE varchar,
  NR_TELEFONE_EMITENTE varchar,
  NR_TIPO_NFE integer,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_BASE_ISS numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_ISS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_SERVICOS numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_TRIBUTOS_NF_ESTADUAL numeric(18,4),
  VL_TOTAL_TRIBUTOS_NF_FEDERAL numeric(18,4),
  VL_TOTAL_TRIBUTOS_NF_MUNICIPAL numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_TROCO numeric(18,4)
);
CREATE TABLE TMP_SAT_DANFE_DEPENDENTES (
  CD_USUARIO integer
);
CREATE TABLE TMP_SAT_DANFE_MENSAGENS_PADRAO (
  CD_USUARIO integer
);
CREATE TABLE TMP_SAT_DANFE_PARCELAS (
  CD_LANCAMENTO integer,
  CD_PDV integer,
  CD_USUARIO integer,
  DT_VENCIMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELA integer,
  NR_PARCELAS integer,
  VL_PARCELA numeric(18,4)
);
CREATE TABLE TMP_SAT_DANFE_PRODUTOS_SERVICOS (
  AL_ICMS numeric(18,4),
  AL_IPI numeric(18,4),
  CD_CME integer,
  CD_IDENTIFICACAO varchar,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_MATERIAL_FORNECEDOR integer,
  CD_NCM varchar,
  CD_PDV integer,
  CD_USUARIO integer,
  DS_CFOP varchar,
  DS_CHASSI varchar,
  DS_COR varchar,
  DS_ENDERECO_ENTREGA_EMBALAGEM varchar,
  DS_INFO_ADICIONAL_NFE varchar,
  DS_MATERIAL varchar,
  DS_NATUREZA varchar,
  DS_RESTRICAO varchar,
  DS_SITTRIBUTARIA varchar,
  DS_UNIDADE varchar,
  NR_ALIQUOTA_TRIBUTOS_NF numeric(18,4),
  NR_ANO_FABRICACAO varchar,
  NR_ANO_MODELO integer,
  NR_CAPACIDADE_LOTACAO integer,
  NR_CAPACIDADE_TRACAO integer,
  NR_CILINDRADAS integer,
  NR_CODIGO_COR integer,
  NR_CODIGO_MARCA integer,
  NR_CODIGO_PRODUTO_NFE integer,
  NR_CONDICAO_CHASSI integer,
  NR_CONDICAO_VEICULO integer,
  NR_COR integer,
  NR_DISTANCIA_EIXOS integer,
  NR_ESPECIE_VEICULO integer,
  NR_MOTOR integer,
  NR_PESO_BRUTO numeric(18,4),
  NR_PESO_LIQUIDO numeric(18,4),
  NR_POTENCIA integer,
  NR_QUANTIDADE numeric(18,4),
  NR_SERIE varchar,
  NR_TIPO_COMBUSTIVEL integer,
  NR_TIPO_OPERACAO integer,
  NR_TIPO_PINTURA integer,
  NR_TIPO_VEICULO integer,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_DESCONTO_ITEM numeric(18,4),
  VL_DESCONTO_RATEADO numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_ICMS_SUBST numeric(18,4),
  VL_IPI numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TRIBUTOS_NF numeric(18,4),
  VL_UNITARIO numeric(18,4),
  X_VEICULOS_NOVOS_NFE boolean
);
CREATE TABLE TMP_VALIDACAO_ESTOQUE (
  CD_ALMOXARIFADO integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_USUARIO integer,
  DS_ALMOXARIFADO varchar,
  DS_LOTE varchar,
  DS_MATERIAL varchar,
  NR_ESTOQUE_DISPONIVEL numeric(18,4),
  NR_QUANTIDADE_DISPONIVEL numeric(18,4),
  NR_QUANTIDADE_OUTROS_PEDIDOS numeric(18,4),
  NR_QUANTIDADE_SOLICITADA numeric(18,4),
  VL_DIFERENCA numeric(18,4)
);
CREATE TABLE TBL_CONFIGURACOES_PADRAO_SISTEMA (
  DS_CAMINHO_EXPORTAR_NFSE varchar,
  DS_CAMINHO_IMPORTAR_NFE varchar,
  NR_COPIAS_GERAR_DANFE bigint,
  NR_FILTRO_PADRAO_MONTAGEM_CARGA integer,
  NR_FORMATO_LETRAS bigint,
  NR_MAPA_LOCALIZACAO integer,
  NR_METODO_CONFERENCIA_PRODUTOS integer,
  NR_METODO_CONFERENCIA_PRODUTOS_CONTAGEM integer,
  NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA integer,
  NR_METODO_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF integer,
  NR_METODO_CONFERENCIA_PRODUTOS_NF_VENDA integer,
  NR_METODO_CONFERENCIA_PRODUTOS_OUTRAS_NF integer,
  NR_METODO_CONFERENCIA_PRODUTOS_PDV integer,
  NR_METODO_PERIODO_CONTABIL bigint,
  NR_PADRAO_CONFIGURACAO_COLUNAS_PESQUISAS bigint,
  NR_PADRAO_ORDENACAO_ESTOQUE_PESQUISA_MATERIAIS integer,
  NR_TEMPO_MESES_CALCULO_SUGESTAO_COMPRA integer,
  PR_CURVA_ABC_A numeric(18,4),
  PR_CURVA_ABC_B numeric(18,4),
  PR_CURVA_ABC_C numeric(18,4),
  X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE boolean,
  X_ATUALIZAR_OBSERVACAO_ITEM_SERIE boolean,
  X_ATUALIZAR_TABELA_PRECO_ALTERAR_VL_VENDA_PRODUTO boolean,
  X_BLOQUEAR_DESCONTO_CABECALHO_ITEM boolean,
  X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO boolean,
  X_BLOQUEAR_REGISTROS_EM_EDICAO boolean,
  X_CLASSIFICACAO_CLIENTE_OBRIGATORIO boolean,
  X_CONFERENCIA_PRODUTOS boolean,
  X_CONFERENCIA_PRODUTOS_CONTAGEM boolean,
  X_CONFERENCIA_PRODUTOS_NF_ENTRADA boolean,
  X_CONFERENCIA_PRODUTOS_NF_ENTRADA_TRF boolean,
  X_CONFERENCIA_PRODUTOS_NF_VENDA boolean,
  X_CONFIGURA_COLUNA_GRID_PESQUISA boolean,
  X_CONTABILIZAR boolean,
  X_CONTABILIZA_BAIXA_OUTRA_FILIAL boolean,
  X_CONTA_CORRENTE_OBRIGATORIA_REL_FINANCEIRO_EXTRATO boolean,
  X_CONTROLAR_ESTOQUE_SERVICOS boolean,
  X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS boolean,
  X_DDD_TELEFONE_CLIENTE_OBRIGATORIO boolean,
  X_DESDOBRAMENTO_CUSTO_OBRIGATORIO boolean,
  X_DIGITAR_QUANTIDADE_CONFERENCIA_PRODUTOS boolean,
  X_EMAIL_CLIENTE_OBRIGATORIO boolean,
  X_ENVIAR_EMAIL_NOTAS_FATURAMENTO boolean,
  X_ENVIAR_EMAIL_TRANSPORTADOR boolean,
  X_ENVIAR_NOME_FANTASIA_EMAIL_NOTA_FISCAL boolean,
  X_EXIBIR_ADIANTAMENTO_TODAS_FILIAIS boolean,
  X_EXIBIR_CONTAS_DEPENDENTES_PESQUISA_CTB boolean,
  X_EXIBIR_ESTOQUE_PESQUISA_MATERIAIS boolean,
  X_EXIBIR_ITENS_DEVOLUCAO_CUPOM boolean,
  X_EXIBIR_PRODUTO_INATIVO_CONSULTA_ESTOQUE boolean,
  X_GERAR_LOTE_CONSUMO_IGUAL_LOTE_PRODUZIDO_ORDEM_PRODUCAO boolean,
  X_GERA_CODIGO_BARRAS_PRODUTOS_NOVOS boolean,
  X_GRAVAR_CODIGO_VENDEDOR_EXTERNO_CADASTRO_NOVO_CLIENTE boolean,
  X_GRAVAR_SERIE_AO_DIGITAR boolean,
  X_GRUPO_CLIENTE_OBRIGATORIO boolean,
  X_IDENTIFICACAO_MATERIAL_OBS boolean,
  X_IMPRIMIR_BOLETO_GERAR_DANFE boolean,
  X_INFORMAR_MOTIVO_ALTERACAO_PRECO_VENDA boolean,
  X_LIB_EXT_NEG boolean,
  X_MOSTRAR_TODOS_PRODUTOS_PROMOCAO boolean,
  X_MOVIMENTAR_ESTOQUE_IMPORTAR_NFCE boolean,
  X_NOVO_REGISTRO_GRAVAR_DETALHAMENTO boolean,
  X_PERMISSAO_USUARIO_FILIAL boolean,
  X_PERMITE_ALTERAR_VEICULOS_NOVOS boolean,
  X_PERMITIR_ALTERAR_CLIENTE_LANCAMENTOS_SAIDA boolean,
  X_PERMITIR_COD_IDENTIFICACAO_IGUAL_CODBARRA_DETALHAMENTO boolean,
  X_PERMITIR_COD_IDENTIFICACAO_IGUAL_DETALHAMENTO boolean,
  X_PERMITIR_DEVOLUCAO_PARCIAL_CUPOM boolean,
  X_PERMITIR_ENTIDADE_DUPLICADA boolean,
  X_PERMITIR_ITEM_DUPLICADO boolean,
  X_PERMITIR_ITEM_DUPLICADO_ENTRADAS boolean,
  X_PERMITIR_PRODUTO_MESMO_CODIGO_BARRA boolean,
  X_PERMITIR_PRODUTO_MESMO_CODIGO_IDENTIFICACAO boolean,
  X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS boolean,
  X_RATEAR_DESCONTO_PRODUTO_PROMOCAO boolean,
  X_SUGERIR_ALMOXARIFADO_CONSULTA_ESTOQUE boolean,
  X_SUGERIR_DATA_LANCAMENTO_DESDOBRAMENTO boolean,
  X_USA_ATALHO_MENU boolean,
  X_UTILIZAR_DESCONTO_QUANTIDADE boolean,
  X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO boolean,
  X_UTILIZA_TAGS_COMPRAS_GOVERNAMENTAIS boolean,
  X_VALIDAR_CLIENTES_FILIAL boolean,
  X_VALIDAR_DESCONTO_MARCA boolean,
  X_VALIDAR_ENTIDADES_ESPECIFICAS_MATERIAL boolean,
  X_VALIDAR_FILIAL_PRODUTO_PROMOCAO boolean,
  X_VALIDAR_NATUREZA_SAIDA_GRADE_TRIBUTARIA boolean,
  X_VALIDAR_PESSOAS_AUTORIZADAS boolean,
  X_VENDEDOR_VISUALIZA_SOMENTE_NOTA_VENDA_PROPRIOS boolean,
  X_VENDEDOR_VISUALIZA_SOMENTE_ORCAMENTOS_PROPRIOS boolean,
  X_VENDEDOR_VISUALIZA_SOMENTE_PEDIDOS_PROPRIOS boolean,
  X_VERIFICAR_LIMITE_PRODUTO_EXERCITO_ANTES_DT_VENCIMENTO_EXERCITO boolean,
  X_VERIFICAR_LIMITE_PRODUTO_PF_ANTES_DT_VENCIMENTO_PF boolean,
  X_ZERAR_DECONTO_ITEM boolean
);
CREATE TABLE TBL_CONFIGURACOES_PDV_PRE_VENDA (
  CD_CARTEIRA_PADRAO integer,
  CD_CLIENTE_PADRAO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO_PADRAO integer,
  CD_VENDEDOR_PADRAO integer
);
CREATE TABLE TBL_FINANCEIRO_CONFIGURACOES (
  CD_CARTEIRA_BOLETO_AGRUPADO integer,
  CD_CARTEIRA_PADRAO_CHEQUES_RECEBIDOS varchar,
  CD_CONTA_CONTABIL_PADRAO integer,
  CD_CONTA_CONTABIL_PADRAO_CP integer,
  CD_CONTA_CORRENTE_PADRAO integer,
  CD_CONTA_CORRENTE_PADRAO_CHQ_EMITIDO integer,
  CD_CONTA_CORRENTE_PADRAO_CP integer,
  CD_CONTA_CORRENTE_TRF_PADRAO_CHQ_EMITIDO integer,
  CD_CONTA_CORRENTE_TRF_PADRAO_CHQ_RECEBIDO integer,
  CD_CONTA_CTB_ADIANTAMENTO integer,
  CD_CONTA_CTB_ADIANTAMENTO_FORNECEDOR integer,
  CD_CONTA_CTB_CLIENTE_EXTERIOR integer,
  CD_CONVENIO_BOLETO_AGRUPADO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO integer,
  CD_HISTORICO_CTB_PADRAO_CHQ_EMITIDO integer,
  CD_HISTORICO_PADRAO integer,
  CD_HISTORICO_PADRAO_CP integer,
  CD_MOEDA_PADRAO integer,
  CD_MOEDA_PADRAO_CP integer,
  DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CP varchar,
  DS_CLASSIFICACAO_PESQUISA_CONTA_CTB_BAIXA_CR varchar,
  DS_GRUPO_FORMA_PAGAMENTO varchar,
  DS_IMPRESSORA_PADRAO_CHEQUE varchar,
  NR_CASAS_DECIMAIS_PERCENTUAL_CUSTO numeric(18,4),
  NR_DIAS_DATA_BASE_JUROS_MULTA integer,
  NR_DIAS_VALIDADE_ANALISE_CREDITO integer,
  NR_METODO_ADIANTAMENTO_DEVOLUCAO_NF integer,
  NR_METODO_GERAR_TRANSFERENCIA_BAIXA_CHEQUE varchar,
  NR_METODO_RECALCULAR_PARCELAS integer,
  NR_PADRAO_EXIBIR_CHEQUE_RECEBIDO varchar,
  NR_RISCO_ALTO integer,
  NR_RISCO_BAIXO integer,
  NR_RISCO_MEDIO integer,
  PR_JUROS_PADRAO numeric(18,4),
  PR_MULTA_PADRAO numeric(18,4),
  X_ABRIR_CUSTOS_AUTOMATICAMENTE_CP boolean,
  X_ABRIR_CUSTOS_AUTOMATICAMENTE_CR boolean,
  X_AGRUPAR_LANCAMENTOS_BAIXA_MULTIPLA_VIA_TEF boolean,
  X_ALERTA_CP_PENDENTE_BAIXAR_CR boolean,
  X_ALERTA_CR_PENDENTE_BAIXAR_CP boolean,
  X_BAIXAR_TITULOS_RECEBIMENTO_VIA_TEF boolean,
  X_BLOQUEAR_NOSSO_NUMERO_IMPRESSAO_BOLETOS boolean,
  X_CONTABLIZA_MULTA_SEPARADO_BAIXA boolean,
  X_CONTA_CREDITO_OBRIGATORIO boolean,
  X_CONTA_DEBITO_OBRIGATORIO boolean,
  X_CONTROLAR_VENDEDOR_AGRUPAMENTO_FATURA boolean,
  X_CONTROLE_AUTORIZACAO_PAGAMENTO boolean,
  X_COPIAR_DESDOBRO_COPIAR_REGISTRO boolean,
  X_COPIAR_OBSERVACOES_TITULO_BAIXA_CHEQUE boolean,
  X_DEDUZIR_DESCONTO_CUSTO_CP boolean,
  X_DEDUZIR_DESCONTO_CUSTO_CR boolean,
  X_DESDOBRAR_CUSTOS_PARCELAS boolean,
  X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO boolean,
  X_DETALHAR_CUSTOS_CONTAS_APAGAR_AUTOMATICAMENTE boolean,
  X_DETALHAR_CUSTOS_CONTAS_ARECEBER_AUTOMATICAMENTE boolean,
  X_DETALHAR_CUSTOS_LANCAMENTO_DIARIO_AUTOMATICAMENTE boolean,
  X_DETALHAR_CUSTOS_TRANSFERENCIA_CONTAS_CORRENTES_AUTOMATICAMENTE boolean,
  X_EXIBE_SITUACAO_BAIXA_TITULO boolean,
  X_EXIBIR_ADIANTAMENTO_RELATORIOS boolean,
  X_EXIBIR_CENTRO_CUSTO_CONTA_GERENCIAL_BAIXA_MULTIPLA boolean,
  X_EXIBIR_CHEQUES_RECEBIDOS_CONCILIACAO boolean,
  X_EXIBIR_CHEQUES_RELATORIOS boolean,
  X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR boolean,
  X_EXIBIR_PRODUTOS_DUPLICATA boolean,
  X_EXPORTAR_REFERENTE_MOVIMENTACAO_CHQ_RECEBIDO boolean,
  X_GERAR_BOLETOS_SALDO_ZERO boolean,
  X_GERAR_CR_OPERADORA_CARTAO_BAIXA_VIA_TEF boolean,
  X_GERA_PARCELAS_AUTOMATICAMENTE_LANCAMENTO_CONTAS_PAGAR_RECEBER boolean,
  X_HISTORICO_OBRIGATORIO_CP boolean,
  X_HISTORICO_OBRIGATORIO_CR boolean,
  X_LANCAR_JUROS_DIFERENCA_TITULO_AGRUPADO_ORIGEM boolean,
  X_NUMERO_NFSE_AGRUPAMENTO_FATURA boolean,
  X_OBRIGATORIO_CONTA_CORRENTE_ENTRADA_BAIXA_CHEQUE_RECEBIDO boolean,
  X_OBRIGATORIO_CONTA_CORRENTE_TRANSFERENCIA_CHEQUES boolean,
  X_PADRAO_BAIXAR_ADIANTAMENTO_BAIXA_MULTIPLA boolean,
  X_PERMITE_BAIXA_TITULO_CHEQUE_VALOR_DIFERENTE boolean,
  X_PERMITE_EXCLUSAO_CHEQUES_VINCULADOS_BAIXA boolean,
  X_PERMITIR_AGRUPAR_TITULOS_MESES_DIFERENTES boolean,
  X_PERMITIR_AGRUPAR_TITULOS_MESES_EMISSAO_DIFERENTES boolean,
  X_PESQUISAR_DADOS_HISTORICO_CLIENTES boolean,
  X_PESQUISAR_DADOS_HISTORICO_FORNECEDOR boolean,
  X_RECALCULAR_PARCELAS boolean,
  X_REGRA_PAGAMENTO_RECEBIMENTO_MAIOR boolean,
  X_SOLICITA_IMPRESSAO_RECIBO boolean,
  X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO boolean,
  X_TRANSFERENCIA_FINANCEIRA_AUTOMATICA_DEVOLUCAO_NF boolean,
  X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO boolean,
  X_VERIFICAR_PENDENCIAS_FINANCEIRA_GRUPO_ENTIDADE boolean
);
CREATE TABLE TBL_IMPOSTOS (
  AL_CSLL numeric(18,4),
  AL_FUNRURAL numeric(18,4),
  AL_FUNRURAL_PJ numeric(18,4),
  CD_EMPRESA integer,
  CD_TRIBUTACAO integer,
  NR_BASE_CREDITO_SIMPLES_NACIONAL integer,
  PR_CREDITO_SIMPLES_NACIONAL numeric(18,4),
  PR_CSSL_SERVICO numeric(18,4),
  PR_INSS_SERVICO numeric(18,4),
  PR_IRRF_SERVICO numeric(18,4),
  X_REGRA_PIS_COFINS_CSLL_CUMULATIVA boolean
);
CREATE TABLE TBL_USUARIOS_PERMISSOES (
  CD_CAMPO integer DEFAULT 0,
  CD_CODUSUARIO integer,
  CD_FORMULARIO integer,
  NR_DIAS_ALTERAR_DADOS integer,
  X_ACESSO boolean,
  X_ALTERAR boolean,
  X_EXCLUIR boolean,
  X_INCLUIR boolean,
  X_METODO boolean DEFAULT false,
  X_HABILITA_CAMPOS boolean,
  X_OCULTA_PESQUISA boolean DEFAULT false,
  X_VISUALIZAR boolean
);
CREATE TABLE TBL_USUARIOS_PERMISSOES_FILIAIS (
  CD_CODUSUARIO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMULARIO integer,
  NR_DIAS_ALTERAR_DADOS integer,
  X_ACESSO boolean,
  X_ALTERAR boolean,
  X_EXCLUIR boolean,
  X_HABILITA_CAMPOS boolean,
  X_INCLUIR boolean,
  X_VISUALIZAR boolean
);
CREATE TABLE TBL_USUARIOS_GRUPO_PERMISSOES (
  CD_FORMULARIO integer,
  CD_GRUPO integer,
  NR_DIAS_ALTERAR_DADOS integer,
  X_ACESSO boolean,
  X_ALTERAR boolean,
  X_EXCLUIR boolean,
  X_HABILITA_CAMPOS boolean,
  X_INCLUIR boolean,
  X_VISUALIZAR boolean
);
CREATE TABLE TBL_USUARIOS_GRUPO_PERMISSOES_FILIAIS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMULARIO integer,
  CD_GRUPO integer,
  NR_DIAS_ALTERAR_DADOS integer,
  X_ACESSO boolean,
  X_ALTERAR boolean,
  X_EXCLUIR boolean,
  X_HABILITA_CAMPOS boolean,
  X_INCLUIR boolean,
  X_VISUALIZAR boolean
);
-- The CST and nature changes of materials (GeracaoBlocoH, H020 and Funcoes read them by the
-- CODIGO_, DADO_NOVO and DATA_ALTERACAO columns).
CREATE TABLE TBL_LOG_CST_NATUREZA (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_MATERIAL integer,
  CODIGO_EMPRESA integer,
  CODIGO_MATERIAL integer,
  CODIGO_NATUREZA integer,
  DADO_NOVO integer,
  DATA_ALTERACAO timestamp,
  DS_SITTRIBUTARIA varchar
);
-- An item of a tax grid (CD_GRADE, the grid it belongs to).
CREATE TABLE TBL_GRADE_TRIBUTARIA_ITENS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CME_SAIDA integer,
  CD_GRADE integer
);
CREATE TABLE TBL_MATERIAIS_UNIDADE (
  CD_UNIDADE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_UNIDADE_CONVERSAO integer,
  DS_ABREVIATURA varchar,
  DS_UNIDADE varchar,
  NR_DOSAGEM numeric(18,4),
  NR_FATOR_CONVERSAO numeric(18,4),
  X_INTEIRA boolean
);
-- A material's nature per company (GeracaoBlocoH takes the latest by DT_CADASTRO).
CREATE TABLE TBL_MATERIAIS_CME_EMPRESA (
  CD_EMPRESA integer,
  CD_CME_DUF integer,
  CD_MATERIAL integer,
  DT_CADASTRO timestamp
);
CREATE TABLE TBL_ENDERECO_PAIS (
  CD_PAIS integer,
  CD_PAIS_BACEN integer,
  DS_CAMPO_DOIS varchar,
  DS_CAMPO_HUM varchar,
  DS_CAMPO_TRES varchar,
  DS_PAIS varchar
);
CREATE TABLE TBL_MATERIAIS_CLASSIFICACAO_ITEM (
  CD_CLASSIFICACAO integer,
  DS_CLASSIFICACAO_ITEM varchar
);
-- A branch's SPED settings: block K, C170 for model 55, services in C170, the inventory's default
-- unit value, and the profile (A/B/C) and activity (0 industrial, 1 other) of record 0000.
CREATE TABLE TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED (
  CD_FILIAL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  DS_PERFIL varchar,
  DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO varchar,
  NR_INDICADOR_ATIVIDADE integer,
  NR_PADRAO_VALOR_UNITARIO_INVENTARIO numeric(18,4),
  X_BLOCO_K boolean,
  X_BLOCO_K280 boolean,
  X_C170_MODELO_55 boolean,
  X_GERAR_1601 boolean,
  X_GERAR_C177_MODELO_55 boolean,
  X_GERAR_C177_MODELO_65 boolean,
  X_GERAR_SOMENTE_K200_K280 boolean,
  X_SERVICOS_C170 boolean
);
CREATE TABLE TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  X_REGISTRO_50 boolean,
  X_REGISTRO_51 boolean,
  X_REGISTRO_53 boolean,
  X_REGISTRO_54 boolean,
  X_REGISTRO_60 boolean,
  X_REGISTRO_60D boolean,
  X_REGISTRO_60I boolean,
  X_REGISTRO_61 boolean,
  X_REGISTRO_61R boolean,
  X_REGISTRO_70 boolean,
  X_REGISTRO_74 boolean,
  X_REGISTRO_74_CONSOLIDADO boolean,
  X_REGISTRO_85 boolean,
  X_REGISTRO_86 boolean
);
CREATE TABLE TBL_COMPRAS_NOTAFISCAL_ENTRADA (
  CD_ENTRADA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CODIGO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FORNECEDOR integer,
  CD_FRETE integer,
  CD_LANCAMENTO integer,
  CD_NOTA integer,
  CD_NOTA_EMITIDA integer,
  CD_NOTA_ENTRADA_IMPORTADA integer,
  CD_ORIGEM_DADOS integer,
  CD_SINTEGRA integer,
  CD_STATUS integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_TRANSPORTADOR integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ESPECIE varchar,
  DS_OBS varchar,
  DS_ORIGEM varchar,
  DS_SERIE varchar,
  DS_SUBSERIE varchar,
  DT_ATUALIZACAO timestamp,
  DT_EMISSAO timestamp,
  DT_ENTRADA timestamp,
  NR_CHAVE_NFE varchar,
  NR_DOCUMENTO integer,
  NR_SERIE_DANFE varchar,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_FRETENF numeric(18,4),
  VL_MATERIAIS numeric(18,4),
  VL_OUTRAS numeric(18,4),
  VL_PIS numeric(18,4),
  VL_SEGURO numeric(18,4),
  VL_TOTAL numeric(18,4)
);
CREATE TABLE TMP_INVENTARIO (
  CD_EMPRESA integer,
  CD_ENTIDADE_PROPRIEDADE integer,
  CD_FILIAL integer,
  CD_GRUPO integer,
  CD_IDENTIFICACAO varchar,
  CD_MARCA integer,
  CD_MATERIAL integer,
  CD_SUBGRUPO integer,
  CD_USUARIO integer,
  DS_EMPRESA varchar,
  DS_FILIAL varchar,
  DS_GRUPO varchar,
  DS_MARCA varchar,
  DS_MATERIAL varchar,
  DS_SUBGRUPO varchar,
  DS_UNIDADE varchar,
  NR_CNPJ_EMPRESA varchar,
  NR_CNPJ_FILIAL varchar,
  NR_ESTOQUE_ATUAL numeric(18,4),
  NR_ESTOQUE_POSICAO numeric(18,4),
  NR_IE_EMPRESA varchar,
  NR_IE_FILIAL varchar,
  NR_INDICE numeric(18,4),
  NR_QUANTIDADE_ENTRADA numeric(18,4),
  NR_QUANTIDADE_SAIDA numeric(18,4),
  VL_CUSTO_MEDIO numeric(18,4),
  VL_CUSTO_MEDIO_POSICAO numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE TBL_CONFIGURACOES_CENTRAL_CERTIFICADOS (
  DS_CERTIFICADO varchar,
  DS_SENHA varchar,
  X_ATIVO boolean
);
CREATE TABLE TBL_FINANCEIRO_EXTRATO_BANCARIO (
  CD_CONTA_CORRENTE integer,
  CD_EMPRESA integer,
  CD_EXTRATO_BANCARIO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_FILIAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_BANCARIA varchar,
  DS_NATUREZA_OPERACAO varchar,
  DS_OBS varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_IDENTIFICADOR varchar,
  NR_SEQUENCIA integer,
  VL_LANCAMENTO numeric(18,4),
  X_IMPORTADO boolean,
  X_LANCAMENTO_CONCILIADO boolean
);
CREATE TABLE TBL_PEDIDOS_TIPOS (
  CD_TIPO_PEDIDO integer
);
CREATE TABLE TBL_MATERIAIS_PROMOCAO (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_MATERIAL integer,
  CD_NOME_PROMOCAO integer,
  CD_SUBGRUPO integer,
  DT_FIM timestamp,
  DT_INICIO timestamp,
  NR_QUANTIDADE_MINIMA numeric(18,4),
  PR_MAXIMO_DESCONTO numeric(18,4),
  VL_PROMOCIONAL numeric(18,4)
);
CREATE TABLE TBL_TABELA_PRECOS (
  CD_TABELA_PRECO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_MOEDA integer,
  DS_TABELA_PRECO varchar
);
CREATE TABLE TBL_FINANCEIRO_CHEQUES_RECEBIDOS (
  CD_BACEN integer,
  CD_CARTEIRA integer,
  CD_CLIENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_NOTA_FATURAMENTO integer,
  CD_PRACA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VENDEDOR integer,
  DS_EMISSOR_CHEQUE varchar,
  DS_OBS varchar,
  DS_VALOR_EXTENSO varchar,
  DT_ATUALIZACAO timestamp,
  DT_BOMPARA timestamp,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_EMISSAO timestamp,
  NR_DOCUMENTO integer,
  VL_CHEQUE numeric(18,4),
  X_BAIXADO boolean
);
CREATE TABLE TBL_FINANCEIRO_MOEDAS (
  CD_MOEDA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MOEDA varchar,
  DS_MOEDA_SINGULAR varchar,
  DS_OBS varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  X_ABRIR_CHEQUE_CONTAS_APAGAR boolean,
  X_CHEQUE boolean,
  X_GERA_COMISSAO_REC boolean,
  X_MOVIMENTA_LIMITE_CREDITO boolean
);
CREATE TABLE TBL_CONTABIL_PLANO_CONTAS_GERENCIAL (
  CD_CONTA_GERENCIAL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  DS_CLASSIFICACAO varchar,
  DS_CONTA_GERENCIAL varchar
);
CREATE TABLE TBL_ANALISE_CREDITO_CONTAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_BACEN integer,
  CD_ENTIDADE integer,
  CD_ID_CONTA integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_GERENTE varchar,
  DS_OBS varchar,
  DT_ABERTURA timestamp,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_AGENCIA varchar,
  NR_CONTA varchar,
  NR_DV integer,
  NR_MODALIDADE_PAGAMENTO integer,
  NR_TELEFONE varchar,
  X_UTILIZA_DDA boolean
);
CREATE TABLE TBL_CME_MENSAGEM_PADRAO (
  CD_CME integer,
  CD_MENSAGEM integer
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_APAGAR (
  CD_LANCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CARTEIRA integer,
  CD_CONTA_CREDITO integer,
  CD_CONTA_DEBITO integer,
  CD_EMPRESA integer,
  CD_ENTRADA_COMPRA integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FORNECEDOR integer,
  CD_HISTORICO integer,
  CD_NOTA_EMITIDA integer,
  CD_ORIGEM_DADOS integer,
  CD_PORTADOR integer,
  CD_TABELA_CONTABIL integer,
  CD_TIPO_DOCUMENTO_FER integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_ESPECIE varchar,
  DS_OBS varchar,
  DS_REFERENTE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_COMPETENCIA varchar,
  DT_EMISSAO timestamp,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELAS integer,
  VL_TITULO numeric(18,4),
  X_GEROU_PARCELAS boolean
);
CREATE TABLE TBL_MENSAGENS (
  CD_MENSAGEM integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_MENSAGEM varchar
);
CREATE TABLE TBL_CONFIGURACOES_FATURAMENTO (
  CD_FILIAL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  DS_CHAVE_STONE varchar,
  DS_URL_API_STONE varchar,
  X_IMPRIMIR_NFCE boolean
);
CREATE TABLE TBL_FINANCEIRO_CONTA_CORRENTE (
  CD_CONTA_CORRENTE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CME integer,
  CD_CONTA_CONTABIL integer,
  CD_ENTIDADE integer,
  CD_MENSAGEM integer,
  CD_VINCULADO integer,
  DS_CONTA_CORRENTE varchar,
  DS_MENSAGEM varchar,
  NR_AGENCIA varchar,
  NR_AGENCIA_DV varchar,
  NR_CONTACORRENTE integer,
  NR_CONTACORRENTE_DV integer,
  X_CONTA_ADIANTAMENTO_CLIENTE boolean DEFAULT false,
  -- The account's branch, and whether every branch sees it (the current-account search): one made without it is seen by all.
  CD_EMPRESA integer,
  CD_FILIAL integer,
  X_EXIBIR_TODAS_FILIAIS boolean DEFAULT true
);
CREATE TABLE TBL_FINANCEIRO_CAIXA (
  CD_CAIXA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CONTA_CORRENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_USUARIO integer,
  DT_ABERTURA timestamp,
  DT_FECHAMENTO timestamp
);
CREATE TABLE TBL_CONFIGURACOES_FINANCEIRO (
  CD_FILIAL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  X_RECALCULAR_PARCELAS boolean
);
CREATE TABLE TBL_MATERIAIS_ALMOXARIFADO (
  CD_ALMOXARIFADO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  DS_ALMOXARIFADO varchar,
  DS_CAMPO_DOIS varchar,
  DS_CAMPO_HUM varchar,
  DS_CAMPO_TRES varchar,
  DS_OBS varchar,
  X_PERMITE_VENDER boolean
);
CREATE TABLE TBL_TECLAS_USUARIO (
  CD_AJUDA integer,
  CD_CAMPO_PESQ integer,
  CD_CANCELAR integer,
  CD_EDITAR integer,
  CD_EXCLUIR integer,
  CD_IMPRIMIR integer,
  CD_INFOTAB integer,
  CD_NOVO integer,
  CD_PESQUISAR integer,
  CD_SAIR integer,
  CD_SALVAR integer,
  CD_USUARIO integer
);
CREATE TABLE TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS (
  CD_CONTA_CORRENTE integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  NR_CHEQUE varchar,
  NR_PARCELA integer,
  VL_JURO numeric(18,4),
  VL_PAGAMENTO numeric(18,4)
);
CREATE TABLE TBL_MODELO_RATEIO_ITENS (
  CD_CENTRO_CUSTO integer,
  CD_CONTA_GERENCIAL integer,
  CD_ITEM integer,
  CD_MODELO_RATEIO integer,
  PR_RATEIO numeric(18,4)
);
-- The tax database connections, numbered by the table (LeituraConexoes inserts them without a code).
CREATE TABLE TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO (
  CD_CONEXAO integer GENERATED BY DEFAULT AS IDENTITY,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_CONEXAO varchar,
  DS_NOME_BANCO varchar,
  DS_SENHA varchar,
  DS_SERVIDOR varchar,
  DS_USUARIO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_PORTA varchar
);
CREATE TABLE TBL_CONTABIL_LANCAMENTOS_CTB (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CHAVE varchar,
  CD_CONTA_CREDITO integer,
  CD_CONTA_DEBITO integer,
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_FILIAL integer,
  CD_HISTORICO integer,
  CD_ITEM integer,
  CD_ITEM_PARCELA integer,
  CD_LANCAMENTO integer,
  CD_NOTA_FATURAMENTO integer,
  CD_ORIGEM integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_COMPLEMENTO varchar,
  DS_REFERENTE varchar,
  DS_TEXTO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO integer,
  NR_PARCELA integer,
  NR_PARCELAS integer,
  VL_COTACAO numeric(18,4),
  VL_LANCAMENTO numeric(18,4),
  VL_TOTAL numeric(18,4),
  X_CONTABILIZACAO_MANUAL boolean
);
CREATE TABLE TBL_CONTABIL_HISTORICO (
  CD_HISTORICO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_HISTORICO_VINCULADO integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_HISTORICO varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  X_ATIVO boolean,
  X_CHEQUE boolean,
  X_COMPLEMENTO boolean,
  X_COMPLEMENTO_NOTA_FISCAL boolean,
  X_COTACAO boolean,
  X_DOCUMENTO boolean,
  X_ENTIDADE boolean,
  X_ESPECIE boolean,
  X_PARCELA boolean,
  X_REFERENTE boolean,
  X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO boolean,
  X_USAR_OBSERVACOES_COMPLEMENTO boolean,
  X_UTILIZAR_SEPARADOR_DADOS boolean
);
CREATE TABLE TBL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP (
  CD_EMPRESA integer,
  CD_ENTIDADE integer,
  CD_FILIAL integer,
  CD_MATERIAL integer,
  DS_UF varchar,
  PR_FCP_MATERIAL numeric(18,4)
);
CREATE TABLE TBL_CONFIGURACOES_CIDASC (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  DS_LOGIN varchar,
  DS_SENHA varchar
);
CREATE TABLE TBL_CONFIGURACOES_INTEGRACAO_SIGA (
  CD_FILIAL integer,
  DS_TOKEN varchar,
  X_ATIVO boolean
);
CREATE TABLE TBL_RECEITUARIOS_TRANSMITIDOS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_LANCAMENTO integer,
  CD_MATERIAL integer,
  CD_USUARIO integer,
  DS_ORIGEM varchar,
  DS_PROTOCOLO varchar,
  DT_TRANSMISSAO timestamp,
  NR_RECEITUARIO integer
);
CREATE TABLE TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ITEM integer,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  DS_PROTOCOLO varchar,
  DS_TIPO_OPERACAO varchar,
  DT_TRANSMISSAO timestamp
);

-- ---------------------------------------------------------------------------------------------
-- The sale read back: SEL_PDV (receipt with its names) and SEL_PDV_ITENS (lines with the
-- receipt's number, series and dates, and no tax-rule formulas: Funcoes.Verifica_Regra_Impostos).
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_PDV AS
SELECT p.*, e.CD_ENTIDADE, e.DS_ENTIDADE, e.NR_CPFCNPJ AS NR_CPFCNPJ_ENTIDADE, e.DS_ENDERECO, e.NR_NUMERO,
       e.NR_CEP, c.DS_CIDADE AS DS_CIDADE_CLIENTE, c.DS_UF AS DS_UF_CLIENTE, v.DS_ENTIDADE AS DS_VENDEDOR,
       f.DS_FORMA_PAGAMENTO, ca.DS_CARTEIRA, i.DS_IMPRESSORA, i.NR_SERIE AS NR_FABRICACAO,
       em.DS_EMPRESA, fi.DS_FILIAL, p.DT_LANCAMENTO AS DT_MOVIMENTO
  FROM TBL_PDV p
  LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = p.CD_CLIENTE
  LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
  LEFT JOIN TBL_ENTIDADES v ON v.CD_ENTIDADE = p.CD_VENDEDOR
  LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO f ON f.CD_FORMA_PAGAMENTO = p.CD_FORMA_PAGAMENTO
  LEFT JOIN TBL_FINANCEIRO_CARTEIRA ca ON ca.CD_CARTEIRA = p.CD_CARTEIRA
  LEFT JOIN TBL_PDV_IMPRESSORAS i ON i.CD_IMPRESSORA = p.CD_IMPRESSORA
  LEFT JOIN TBL_EMPRESAS em ON em.CD_EMPRESA = p.CD_EMPRESA
  LEFT JOIN TBL_EMPRESAS_FILIAIS fi ON fi.CD_FILIAL = p.CD_FILIAL;

-- The products the PDV sells, per branch (frm_Principal's product search by code or barcode).
CREATE VIEW SEL_MATERIAIS_ESTOQUE_PDV AS
SELECT m.*, f.CD_FILIAL, u.DS_ABREVIATURA
  FROM TBL_MATERIAIS m
 CROSS JOIN TBL_EMPRESAS_FILIAIS f
  LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE;

-- A receipt's payments (Procedures.Gravar_Meio_Pagamento): its lines in
-- TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS (the amount tendered, and the change given on it), or, when it
-- has none, its one payment form for the total.
CREATE VIEW SEL_PDV_MEIOS_DE_PAGAMENTO AS
SELECT p.CD_PDV AS CD_LANCAMENTO, p.CD_IMPRESSORA, p.NR_SERIE, m.CD_FORMA_PAGAMENTO, f.DS_FORMA_PAGAMENTO,
       f.DS_FORMA_PAGAMENTO_ECF, p.NR_CUPOM_FISCAL AS NR_DOCUMENTO, p.DT_LANCAMENTO, m.VL_PAGAMENTO AS VL_LANCAMENTO, m.VL_TROCO
  FROM TBL_PDV p
  JOIN TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS m ON m.CD_PDV = p.CD_PDV
  LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO f ON f.CD_FORMA_PAGAMENTO = m.CD_FORMA_PAGAMENTO
UNION ALL
SELECT p.CD_PDV, p.CD_IMPRESSORA, p.NR_SERIE, p.CD_FORMA_PAGAMENTO, f.DS_FORMA_PAGAMENTO, f.DS_FORMA_PAGAMENTO_ECF,
       p.NR_CUPOM_FISCAL, p.DT_LANCAMENTO, p.VL_TOTAL_CUPOM, 0
  FROM TBL_PDV p
  LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO f ON f.CD_FORMA_PAGAMENTO = p.CD_FORMA_PAGAMENTO
 WHERE NOT EXISTS (SELECT 1 FROM TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS m WHERE m.CD_PDV = p.CD_PDV) AND COALESCE(p.CD_STATUS, 0) <> 4;

-- An entity's state, through its city (Funcoes.Busca_UF_Entidades and the sale's UF checks).
CREATE VIEW SEL_ENTIDADES_UF AS
SELECT e.CD_ENTIDADE, c.DS_UF, c.DS_CIDADE
  FROM TBL_ENTIDADES e
  LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE;
CREATE VIEW SEL_PDV_ITENS AS
SELECT i.CD_ID, i.AL_COFINS, i.AL_ICMS, i.AL_ISS, i.AL_PIS, i.CD_ALMOXARIFADO, i.CD_CFOP, i.CD_CME, i.CD_ITEM, i.CD_LOTE, i.CD_MATERIAL, i.CD_PDV, i.CD_TECNICO, i.CD_USUARIO, i.CD_USUARIOAT, i.CD_VENDEDOR, i.DS_CFOP, i.DS_CME, i.DS_MATERIAL, i.DS_MD5_INTEGRIDADE, i.DS_NATUREZA, i.DS_SITTRIBUTARIA, i.DS_UNIDADE, i.DT_ATUALIZACAO, i.DT_CADASTRO, i.NR_QUANTIDADE, i.NR_SITTRIBUTARIA_ECF, i.PR_ACRESCIMO, i.PR_COMISSAO, i.PR_COMISSAO_SERV, i.PR_DESCONTO, i.ST_PDV, i.VL_ACRESCIMO_ITEM, i.VL_ACRESCIMO_RATEADO, i.VL_BASE_ICMS, i.VL_BASE_ICMS_SUBST, i.VL_COFINS, i.VL_COMISSAO, i.VL_DESCONTO, i.VL_DESCONTO_ITEM, i.VL_DESCONTO_RATEADO, i.VL_ICMS, i.VL_ICMS_SUBST, i.VL_PIS, i.VL_TOTAL, i.VL_TRIBUTOS_NF, i.VL_UNITARIO, i.X_ACRESCIMO_CANCELADO, i.X_CANCELADO, i.X_DESCONTO_CANCELADO, i.X_PROMOCAO, i.X_SERVICO, p.NR_SERIE, p.NR_CUPOM_FISCAL, p.NR_CONTADOR_CUPOM_FISCAL, p.CD_IMPRESSORA, p.DT_LANCAMENTO, p.VL_TOTAL_CUPOM, p.CD_EMPRESA, p.CD_FILIAL, p.CD_STATUS, p.DT_CUPOM_FISCAL, p.VL_TOTAL_CUPOM AS VL_TOTAL_NF, p.DT_LANCAMENTO AS DT_MOVIMENTO, p.DT_CUPOM_FISCAL AS DT_EMISSAO, (i.VL_TOTAL - COALESCE(i.VL_DESCONTO_ITEM, 0)) AS VL_LIQUIDO, m.CD_CENTRO_CUSTO_VENDA, m.CD_CONTA_GERENCIAL_SAIDA, m.CD_NCM, m.CD_CODBARRA,
       NULL::varchar AS DS_REGRA_RECEITA_PIS_COFINS, NULL::varchar AS DS_REGRA_BASE_PIS, NULL::varchar AS DS_REGRA_VALOR_PIS, NULL::varchar AS DS_REGRA_BASE_COFINS, NULL::varchar AS DS_REGRA_VALOR_COFINS, NULL::varchar AS DS_REGRA_BASE_IPI,
       NULL::varchar AS DS_REGRA_VALOR_IPI, NULL::varchar AS DS_REGRA_BASE_ICMS, NULL::varchar AS DS_REGRA_BASE_ICMSST, NULL::varchar AS DS_REGRA_VALOR_ICMS, NULL::varchar AS DS_REGRA_VALOR_ICMSST
  FROM TBL_PDV_ITENS i
  JOIN TBL_PDV p ON p.CD_PDV = i.CD_PDV
  LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL;

-- Views over the tables above (SEL_X over TBL_X, line views joined to their header): their
-- rows, with the names looked up from the codes they hold; a column no table holds is NULL.
CREATE VIEW SEL_CONFIGURACOES_PADRAO_SISTEMA AS SELECT b.*
FROM TBL_CONFIGURACOES_PADRAO_SISTEMA b;
CREATE VIEW SEL_CONFIGURACOES_ORCAMENTOS AS SELECT b.*,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  NULL::varchar AS DS_FRETE,
  (SELECT l.DS_EMPRESA FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  NULL::varchar AS DS_SERIE_PADRAO_NF,
  NULL::varchar AS DS_SERIE_PADRAO_NFS,
  NULL::varchar AS DS_STATUS_PADRAO,
  (SELECT l.DS_STATUS FROM TBL_STATUS_ORDEM_SERVICO l WHERE l.CD_STATUS = b.CD_STATUS_SITUACAO) AS DS_STATUS_SITUACAO,
  NULL::varchar AS DS_TIPO_ORCAMENTO_PADRAO
FROM TBL_CONFIGURACOES_ORCAMENTOS b;
CREATE VIEW SEL_CONFIGURACOES_ORDEM_SERVICO AS SELECT b.*,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  NULL::varchar AS DS_STATUS_PADRAO,
  NULL::varchar AS DS_STATUS_SITUACAO
FROM TBL_CONFIGURACOES_ORDEM_SERVICO b;
CREATE VIEW SEL_CONFIGURACOES_PDV_PRE_VENDA AS SELECT b.*,
  NULL::varchar AS DS_CARTEIRA_PADRAO,
  NULL::varchar AS DS_CLIENTE_PADRAO,
  NULL::varchar AS DS_FORMA_PAGAMENTO_PADRAO,
  NULL::varchar AS DS_VENDEDOR_PADRAO
FROM TBL_CONFIGURACOES_PDV_PRE_VENDA b;
CREATE VIEW SEL_FINANCEIRO_CONFIGURACOES AS SELECT b.*,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA_BOLETO_AGRUPADO) AS DS_CARTEIRA_BOLETO_AGRUPADO,
  (SELECT l.DS_CONTA FROM TBL_CONTABIL_PLANO_CONTAS l WHERE l.CD_CONTA = b.CD_CONTA_CONTABIL_PADRAO) AS DS_CONTA_CONTABIL_PADRAO,
  NULL::varchar AS DS_CONTA_CONTABIL_PADRAO_CP,
  (SELECT l.DS_CONTA_CORRENTE FROM TBL_FINANCEIRO_CONTA_CORRENTE l WHERE l.CD_CONTA_CORRENTE = b.CD_CONTA_CORRENTE_PADRAO) AS DS_CONTA_CORRENTE_PADRAO,
  NULL::varchar AS DS_CONTA_CORRENTE_PADRAO_CHQ_EMITIDO,
  NULL::varchar AS DS_CONTA_CORRENTE_PADRAO_CP,
  NULL::varchar AS DS_CONTA_CORRENTE_TRF_PADRAO_CHQ_EMITIDO,
  NULL::varchar AS DS_CONTA_CORRENTE_TRF_PADRAO_CHQ_RECEBIDO,
  NULL::varchar AS DS_CONVENIO_BOLETO_AGRUPADO,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO_BOLETO_AGRUPADO) AS DS_FORMA_PAGAMENTO_BOLETO_AGRUPADO,
  NULL::varchar AS DS_HISTORICO_CTB_PADRAO_CHQ_EMITIDO,
  (SELECT l.DS_HISTORICO FROM TBL_CONTABIL_HISTORICO l WHERE l.CD_HISTORICO = b.CD_HISTORICO_PADRAO) AS DS_HISTORICO_PADRAO,
  NULL::varchar AS DS_HISTORICO_PADRAO_CP,
  (SELECT l.DS_MOEDA FROM TBL_FINANCEIRO_MOEDAS l WHERE l.CD_MOEDA = b.CD_MOEDA_PADRAO) AS DS_MOEDA_PADRAO,
  NULL::varchar AS DS_MOEDA_PADRAO_CP
FROM TBL_FINANCEIRO_CONFIGURACOES b;
CREATE VIEW SEL_NOTAS_FATURAMENTO_CONFIGURACOES AS SELECT b.*,
  NULL::varchar AS DS_CME_PADRAO_CONTRATO,
  NULL::varchar AS DS_SERIE_PADRAO_CONTRATO,
  NULL::varchar AS DS_SERIE_PADRAO_NF,
  NULL::varchar AS DS_TIPO_DOCUMENTO_IMPORTAR_OUTRAS_NF
FROM TBL_NOTAS_FATURAMENTO_CONFIGURACOES b;
CREATE VIEW SEL_PDV_CONFIGURACOES AS SELECT b.*,
  NULL::varchar AS DS_CLIENTE_PADRAO,
  (SELECT l.DS_EMPRESA FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  NULL::varchar AS DS_FORMA_PAGAMENTO_PADRAO,
  (SELECT l.DS_IMPRESSORA FROM TBL_PDV_IMPRESSORAS l WHERE l.CD_IMPRESSORA = b.CD_IMPRESSORA) AS DS_IMPRESSORA
FROM TBL_PDV_CONFIGURACOES b;
CREATE VIEW SEL_IMPOSTOS AS SELECT b.*
FROM TBL_IMPOSTOS b;
CREATE VIEW SEL_USUARIOS_PESQUISA_SIMPLIFICADA AS SELECT b.*,
  NULL::varchar AS DS_DEPARTAMENTO
FROM TBL_USUARIOS b;
CREATE VIEW SEL_USUARIOS_PERMISSOES AS SELECT b.*,
  f.DS_NOMEFORM
FROM TBL_USUARIOS_PERMISSOES b LEFT JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = b.CD_FORMULARIO;
CREATE VIEW SEL_USUARIOS_PERMISSOES_FILIAIS AS SELECT b.*,
  f.DS_NOMEFORM
FROM TBL_USUARIOS_PERMISSOES_FILIAIS b LEFT JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = b.CD_FORMULARIO;
CREATE VIEW SEL_USUARIOS_GRUPO_PERMISSOES AS SELECT b.*,
  f.DS_NOMEFORM
FROM TBL_USUARIOS_GRUPO_PERMISSOES b LEFT JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = b.CD_FORMULARIO;
CREATE VIEW SEL_USUARIOS_GRUPO_PERMISSOES_FILIAIS AS SELECT b.*,
  f.DS_NOMEFORM
FROM TBL_USUARIOS_GRUPO_PERMISSOES_FILIAIS b LEFT JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = b.CD_FORMULARIO;
CREATE VIEW SEL_PDV_IMPRESSORAS AS SELECT b.*,
  (SELECT l.DS_EMPRESA FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  NULL::varchar AS DS_MARCA,
  (SELECT l.DS_MODELO FROM TBL_PDV_IMPRESSORAS_MODELOS l WHERE l.CD_MODELO = b.CD_MODELO) AS DS_MODELO,
  NULL::varchar AS DS_MODELO_ECF,
  NULL::varchar AS DS_TIPO_ECF,
  NULL::varchar AS DS_VERSAO_SOFTWARE_BASICO_ECF,
  NULL::timestamp AS DT_VERSAO_SOFTWARE_BASICO_ECF,
  NULL::timestamp AS HR_VERSAO_SOFTWARE_BASICO_ECF,
  NULL::varchar AS NR_CPFCNPJ_FILIAL,
  NULL::varchar AS NR_IE_FILIAL,
  NULL::integer AS NR_IM_FILIAL,
  NULL::boolean AS X_UTILIZA_PRODUTO_EM_PROMOCAO_NA_BALANCA
FROM TBL_PDV_IMPRESSORAS b;
CREATE VIEW SEL_EMPRESAS_FILIAIS AS SELECT b.*,
  (SELECT s.AL_ICMS_DENTRO FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE JOIN TBL_ENDERECO_ESTADOS s ON s.DS_UF = c.DS_UF WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS AL_ICMS_DENTRO,
  NULL::integer AS CD_CONTADOR,
  (SELECT c.CD_RAIS FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS CD_IBGE,
  (SELECT c.CD_RAIS FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS CD_RAIS_FILIAL,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_DUF) AS DS_CME_DUF,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_FUF) AS DS_CME_FUF,
  NULL::varchar AS DS_CONTADOR,
  (SELECT l.DS_ENDERECO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_ENDERECO,
  NULL::varchar AS DS_UF,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_CPFCNPJ,
  NULL::varchar AS NR_CPFCNPJ_CONTADOR,
  NULL::integer AS NR_CRC_CONTADOR,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_IE,
  (SELECT l.NR_INSCMUNICIPAL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_INSCMUNICIPAL
FROM TBL_EMPRESAS_FILIAIS b;
CREATE VIEW SEL_EMPRESAS_FILIAIS_SERIE_NOTAS AS SELECT b.*
FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS b;
CREATE VIEW SEL_ENTIDADES AS SELECT b.*,
  NULL::numeric(18,4) AS AL_ICMS_DENTRO,
  NULL::numeric(18,4) AS AL_ISS,
  NULL::integer AS CD_CLASSIFICACAO_FORNECEDOR,
  NULL::varchar AS CD_IDENTIFICACAO,
  (SELECT p.CD_PAIS_BACEN FROM TBL_ENDERECO_CIDADES l JOIN TBL_ENDERECO_ESTADOS s ON s.CD_ESTADO = l.CD_ESTADO JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = s.CD_PAIS WHERE l.CD_CIDADE = b.CD_CIDADE) AS CD_PAIS_BACEN,
  (SELECT l.CD_RAIS FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS CD_RAIS,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS DS_CIDADE,
  NULL::varchar AS DS_CONVENIO,
  NULL::varchar AS DS_GRUPO,
  (SELECT l.DS_UF FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS DS_UF,
  NULL::integer AS NR_INDICADOR_INSC_ESTADUAL,
  NULL::numeric(18,4) AS NR_QUANTIDADE,
  NULL::integer AS TIPOFORNECEDOR,
  NULL::numeric(18,4) AS VL_LIMITE,
  NULL::boolean AS X_ATIVO_EXTENSO,
  NULL::boolean AS X_GRADE_TRIBUTARIA,
  NULL::boolean AS X_GRADE_TRIBUTARIA_CLASSIFICACAO,
  NULL::boolean AS X_GRADE_TRIBUTARIA_CLASSIFICACAO_FORNECEDOR,
  NULL::boolean AS X_GRADE_TRIBUTARIA_FORNECEDOR
FROM TBL_ENTIDADES b;
CREATE VIEW SEL_ENTIDADES_CONDICOES_ESPECIAIS AS SELECT b.*,
  NULL::boolean AS X_GERAL_CONDICAO_ESPECIAL
FROM TBL_ENTIDADES_CONDICOES_ESPECIAIS b;
CREATE VIEW SEL_ENDERECO_CIDADES AS SELECT b.*
FROM TBL_ENDERECO_CIDADES b;
CREATE VIEW SEL_MATERIAIS AS SELECT b.*,
  NULL::integer AS CD_GRADE_TRIBUTARIA_SUBGRUPO,
  NULL::integer AS CD_GRUPO_MIVORIO_TRIBUTARIO,
  (SELECT u.DS_ABREVIATURA FROM TBL_MATERIAIS_UNIDADE u WHERE u.CD_UNIDADE = b.CD_UNIDADE) AS DS_ABREVIATURA,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_DUF) AS DS_CME_DUF,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_FUF) AS DS_CME_FUF,
  (SELECT l.DS_MARCA FROM TBL_MATERIAIS_MARCA l WHERE l.CD_MARCA = b.CD_MARCA) AS DS_MARCA,
  NULL::varchar AS DS_REGRA_OBS_IMPOSTOS_SERVICOS,
  NULL::varchar AS DS_SERVICO,
  NULL::numeric(18,4) AS NR_ALTURA,
  0::numeric(18,4) AS NR_ALTURA_MINIMA,
  NULL::integer AS NR_CERTIFICADO,
  NULL::numeric(18,4) AS NR_COMPRIMENTO,
  NULL::numeric(18,4) AS NR_DENSIDADE,
  NULL::integer AS NR_ESPESSURA,
  NULL::numeric(18,4) AS NR_INDICE,
  0::numeric(18,4) AS NR_INDICE_CALCULO_QUANTIDADE_PESO,
  NULL::numeric(18,4) AS NR_LARGURA,
  0::numeric(18,4) AS NR_LARGURA_MINIMA,
  NULL::integer AS NR_LUCRO_ESTIMADO,
  NULL::integer AS NR_LUCRO_ESTIMADO_SUBGRUPO,
  NULL::integer AS NR_LUCRO_MINIMO_ESTIMADO,
  NULL::integer AS NR_LUCRO_MINIMO_ESTIMADO_SUBGRUPO,
  0::numeric(18,4) AS NR_METRO_QUADRADO_MINIMO,
  NULL::numeric(18,4) AS VL_CUSTO_GERENCIAL,
  0::numeric(18,4) AS VL_VENDA_DOIS,
  false AS X_CALCULA_METRO_CUBICO,
  NULL::boolean AS X_CALCULA_METRO_LINEAR,
  false AS X_CALCULA_METRO_QUADRADO,
  NULL::boolean AS X_EXIBIR_OBSERVACAO_RENASEM,
  false AS X_ALTEROU_DADO_BANCO,
  md5(b.CD_MATERIAL::text) AS DS_MD5_CD_MATERIAL, md5(b.DS_MATERIAL) AS DS_MD5_DS_MATERIAL, md5(b.AL_ICMS_DENTRO_UF::text) AS DS_MD5_AL_ICMS,
  md5(b.VL_VENDA::text) AS DS_MD5_VL_VENDA, md5(b.NR_SITTRIBUTARIA_ECF) AS DS_MD5_NR_SITTRIBUTARIA_ECF
FROM TBL_MATERIAIS b;
CREATE VIEW SEL_MATERIAIS_PESQUISA AS SELECT b.*,
  f.CD_FILIAL,
  NULL::integer AS CD_LOCALIZACAO_ESTOQUE_CADASTRO,
  (SELECT l.DS_ABREVIATURA FROM TBL_MATERIAIS_UNIDADE l WHERE l.CD_UNIDADE = b.CD_UNIDADE) AS DS_ABREVIATURA,
  NULL::varchar AS DS_LOCALIZACAO_ESTOQUE,
  NULL::varchar AS DS_LOCALIZACAO_ESTOQUE_CADASTRO,
  (SELECT l.DS_MARCA FROM TBL_MATERIAIS_MARCA l WHERE l.CD_MARCA = b.CD_MARCA) AS DS_MARCA,
  NULL::varchar AS DS_NCM,
  (SELECT l.DS_SUBGRUPO FROM TBL_MATERIAIS_SUBGRUPO l WHERE l.CD_SUBGRUPO = b.CD_SUBGRUPO) AS DS_SUBGRUPO,
  NULL::timestamp AS DT_ATUALIZACAO_VL_VENDA,
  NULL::integer AS NR_CERTIFICADO,
  NULL::numeric(18,4) AS NR_INDICE,
  0::numeric(18,4) AS NR_INDICE_CALCULO_QUANTIDADE_PESO,
  0::numeric(18,4) AS VL_CUSTO_GERENCIAL,
  NULL::numeric(18,4) AS VL_CUSTO_MEDIO,
  0::numeric(18,4) AS VL_VENDA_DOIS,
  NULL::boolean AS X_EXIBIR_OBSERVACAO_RENASEM,
  (SELECT l.X_INTEIRA FROM TBL_MATERIAIS_UNIDADE l WHERE l.CD_UNIDADE = b.CD_UNIDADE) AS X_INTEIRA
FROM TBL_MATERIAIS b CROSS JOIN TBL_EMPRESAS_FILIAIS f;
-- A material's stock per branch; the I-SIMP stock lines copy it into TMP_INVENTARIO with the
-- material's brand, group and subgroup and the company's and branch's names and registrations.
-- The stock is the branch's own (no owner entity); the inventory lists goods, not services.
CREATE VIEW SEL_MATERIAIS_ESTOQUE AS SELECT b.*,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT k.DS_MARCA FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_MARCA k ON k.CD_MARCA = l.CD_MARCA WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MARCA,
  (SELECT l.DS_MATERIAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  (SELECT u.DS_ABREVIATURA FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = l.CD_UNIDADE WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_UNIDADE,
  (SELECT l.NR_ESTOQUE_MINIMO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS NR_ESTOQUE_MINIMO,
  (SELECT l.NR_SITTRIBUTARIA_ECF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS NR_SITTRIBUTARIA_ECF,
  (SELECT l.VL_CUSTO_REPOSICAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_CUSTO_REPOSICAO,
  NULL::numeric(18,4) AS VL_ULTIMA_COMPRA,
  (SELECT l.VL_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VENDA,
  (SELECT l.X_ATIVO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS X_ATIVO,
  (SELECT l.X_EXIBIR_PDV FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS X_EXIBIR_PDV,
  (SELECT l.X_SERVICO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS X_SERVICO,
  (SELECT l.CD_MARCA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_MARCA,
  (SELECT g.CD_GRUPO FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_SUBGRUPO g ON g.CD_SUBGRUPO = l.CD_SUBGRUPO WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GRUPO,
  (SELECT k.DS_GRUPO FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_SUBGRUPO g ON g.CD_SUBGRUPO = l.CD_SUBGRUPO JOIN TBL_MATERIAIS_GRUPO k ON k.CD_GRUPO = g.CD_GRUPO WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_GRUPO,
  (SELECT l.CD_SUBGRUPO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_SUBGRUPO,
  (SELECT g.DS_SUBGRUPO FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_SUBGRUPO g ON g.CD_SUBGRUPO = l.CD_SUBGRUPO WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_SUBGRUPO,
  (SELECT e.DS_EMPRESA FROM TBL_EMPRESAS e WHERE e.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  (SELECT e.NR_CNPJ FROM TBL_EMPRESAS e WHERE e.CD_EMPRESA = b.CD_EMPRESA) AS NR_CNPJ_EMPRESA,
  (SELECT n.NR_IE FROM TBL_EMPRESAS e JOIN TBL_ENTIDADES n ON n.CD_ENTIDADE = e.CD_ENTIDADE WHERE e.CD_EMPRESA = b.CD_EMPRESA) AS NR_IE_EMPRESA,
  (SELECT f.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS f WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT n.NR_CPFCNPJ FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES n ON n.CD_ENTIDADE = f.CD_ENTIDADE WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS NR_CNPJ_FILIAL,
  (SELECT n.NR_IE FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES n ON n.CD_ENTIDADE = f.CD_ENTIDADE WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS NR_IE_FILIAL,
  NULL::integer AS CD_ENTIDADE_PROPRIEDADE,
  0 AS NR_INDICADOR_PROPRIEDADE,
  (SELECT NOT COALESCE(l.X_SERVICO, false) FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS X_EXIBIR_RELATORIO_INVENTARIO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO, 1 AS NR_INDICE,
  (SELECT l.CD_REFERENCIA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_REFERENCIA,
  (SELECT l.CD_CONTA_CONTABIL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CONTA_CONTABIL,
  (SELECT f.CD_EMPRESA_MIVORIO FROM TBL_EMPRESAS_FILIAIS f WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS CD_EMPRESA_MIVORIO,
  (SELECT f.CD_FILIAL_MIVORIO FROM TBL_EMPRESAS_FILIAIS f WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS CD_FILIAL_MIVORIO
FROM TBL_MATERIAIS_ESTOQUE b;
CREATE VIEW SEL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO AS SELECT b.*,
  NULL::integer AS CD_ALMOXARIFADO,
  NULL::integer AS CD_EMPRESA,
  NULL::integer AS CD_FILIAL,
  NULL::integer AS CD_MATERIAL,
  NULL::varchar AS DS_ALMOXARIFADO,
  NULL::varchar AS DS_MATERIAL,
  NULL::integer AS NR_ENTRADA,
  NULL::numeric(18,4) AS NR_ESTOQUE,
  NULL::numeric(18,4) AS NR_ESTOQUE_DISPONIVEL,
  NULL::integer AS NR_SAIDA
FROM TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO b;
-- Each kardex line of a material with the balance it left (Integracao_Pedido_Web's opening balance takes the last).
CREATE VIEW SEL_MATERIAIS_KARDEX_ESTOQUE AS SELECT b.* FROM TBL_MATERIAIS_KARDEX_ESTOQUE b;
-- A lot's movements (SP_CALCULA_ESTOQUE_LOTES writes them) with the lot's and the material's data.
CREATE VIEW SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES AS SELECT b.*,
  (SELECT g.CD_GRUPO FROM TBL_MATERIAIS_SUBGRUPO g WHERE g.CD_SUBGRUPO = m.CD_SUBGRUPO) AS CD_GRUPO,
  l.CD_MATERIAL AS CD_MATERIAL_LOTE,
  l.CD_SAFRA,
  l.DS_CERTIFICADO,
  l.DS_ESPECIE,
  (SELECT f.DS_ENTIDADE FROM TBL_ENTIDADES f WHERE f.CD_ENTIDADE = l.CD_FORNECEDOR) AS DS_FORNECEDOR,
  l.DS_LOTE,
  m.DS_MATERIAL,
  l.DS_PENEIRA,
  l.DS_SAFRA,
  l.DT_FABRICACAO,
  l.DT_VENCIMENTO,
  b.NR_ENTRADA - b.NR_SAIDA AS NR_ESTOQUE,
  l.NR_LOTE_ORIGINAL,
  m.VL_MINIMO_VENDA,
  m.VL_VENDA
FROM TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES b LEFT JOIN TBL_LOTES l ON l.CD_LOTE = b.CD_LOTE
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL;
CREATE VIEW SEL_FINANCEIRO_FORMAS_PAGAMENTO AS SELECT b.*,
  NULL::integer AS CD_CODIGO,
  NULL::integer AS CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS,
  NULL::integer AS CD_TABELA_CONTABIL,
  NULL::varchar AS DS_CARTEIRA_PDV,
  NULL::varchar AS DS_ENTIDADE_TEF,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_MOEDA FROM TBL_FINANCEIRO_MOEDAS l WHERE l.CD_MOEDA = b.CD_MOEDA) AS DS_MOEDA,
  NULL::varchar AS DS_NOME,
  NULL::varchar AS DS_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS,
  NULL::timestamp AS DT_CADASTRO,
  NULL::numeric(18,4) AS PR_MAXIMO_DESCONTO_PRODUTO_PROMOCAO,
  NULL::numeric(18,4) AS PR_TABELA_PRECO_MARKUP
FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO b;
CREATE VIEW SEL_FINANCEIRO_TITULOS_ARECEBER AS SELECT b.*,
  (SELECT l.CD_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS CD_ENTIDADE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_ENTIDADE,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  NULL::varchar AS DS_FORMA_PAGAMENTO_ECF,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  NULL::numeric(18,4) AS VL_TOTAL
FROM TBL_FINANCEIRO_TITULOS_ARECEBER b;
CREATE VIEW SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS AS SELECT b.*,
  (SELECT t.CD_CLIENTE FROM TBL_FINANCEIRO_TITULOS_ARECEBER t WHERE t.CD_LANCAMENTO = b.CD_LANCAMENTO) AS CD_CLIENTE,
  (SELECT t.CD_NOTA_FATURAMENTO FROM TBL_FINANCEIRO_TITULOS_ARECEBER t WHERE t.CD_LANCAMENTO = b.CD_LANCAMENTO) AS CD_NOTA_FATURAMENTO,
  ((SELECT COALESCE(t.X_BOLETO_AGRUPADO, false) FROM TBL_FINANCEIRO_TITULOS_ARECEBER t WHERE t.CD_LANCAMENTO = b.CD_LANCAMENTO) OR b.CD_LANCAMENTO_AGRUPADO IS NOT NULL) AS X_BOLETO_AGRUPADO
FROM TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS b;
CREATE VIEW SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS AS SELECT b.*,
  NULL::varchar AS DS_CONTA_CORRENTE_ENTRADA,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_ENTIDADE,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  NULL::timestamp AS DT_EMISSAO,
  NULL::numeric(18,4) AS VL_TOTAL
FROM TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS b;
CREATE VIEW SEL_FORMULARIOS AS SELECT b.*,
  NULL::varchar AS DS_CAMPO_DOIS,
  NULL::varchar AS DS_CAMPO_HUM,
  NULL::varchar AS DS_CAMPO_TRES,
  NULL::varchar AS DS_REGRA_OBS,
  false AS X_UTILIZA_DADOS_ADICIONAIS
FROM TBL_FORMULARIOS b;
CREATE VIEW SEL_TABELA_PRECOS_ITENS AS SELECT b.*,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_MOEDA,
  h.DS_TABELA_PRECO,
  NULL::integer AS CD_ITEM,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_MATERIAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL,
  (SELECT u.DS_ABREVIATURA FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = l.CD_UNIDADE WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_UNIDADE,
  (SELECT l.PR_COMISSAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS PR_COMISSAO,
  NULL::numeric(18,4) AS PR_DESCONTO,
  (SELECT l.CD_MARCA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_MARCA,
  (SELECT l.CD_SUBGRUPO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_SUBGRUPO,
  (SELECT g.CD_GRUPO FROM TBL_MATERIAIS l JOIN TBL_MATERIAIS_SUBGRUPO g ON g.CD_SUBGRUPO = l.CD_SUBGRUPO WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GRUPO
FROM TBL_TABELA_PRECOS_ITENS b JOIN TBL_TABELA_PRECOS h ON h.CD_TABELA_PRECO = b.CD_TABELA_PRECO;
CREATE VIEW SEL_PDV_PRE_VENDA AS SELECT b.*,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT c.DS_CIDADE FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CIDADE_CLIENTE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_IMPRESSORA FROM TBL_PDV_IMPRESSORAS l WHERE l.CD_IMPRESSORA = b.CD_IMPRESSORA) AS DS_IMPRESSORA,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  NULL::varchar AS DS_STATUS,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_UF_CLIENTE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ_CLIENTE,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_IE_CLIENTE,
  COALESCE(b.VL_TOTAL, 0) - COALESCE(b.VL_DESCONTO, 0) - COALESCE(b.VL_DESCONTO_ITEM, 0) + COALESCE(b.VL_ACRESCIMO, 0) + COALESCE(b.VL_ACRESCIMO_ITEM, 0) AS VL_TOTAL_GERAL,
  NULL::boolean AS X_PDV
FROM TBL_PDV_PRE_VENDA b;
CREATE VIEW SEL_PDV_PRE_VENDA_ITENS AS SELECT b.*,
  b.CD_PRODUTO AS CD_MATERIAL,
  b.CD_ITEM AS CD_PRE_VENDA_ITEM,
  NULL::integer AS CD_TABELA_PRECO_ENTIDADE,
  (SELECT l.CD_STATUS FROM TBL_PDV_PRE_VENDA l WHERE l.CD_PRE_VENDA = b.CD_PRE_VENDA) AS CD_STATUS,
  (SELECT l.DS_MATERIAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_PRODUTO) AS DS_MATERIAL,
  (SELECT l.DS_MATERIAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_PRODUTO) AS DS_PRODUTO,
  (SELECT l.IM_FOTO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_PRODUTO) AS IM_FOTO,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  COALESCE(b.VL_TOTAL, 0) - COALESCE(b.VL_DESCONTO, 0) + COALESCE(b.VL_ACRESCIMO, 0) AS VL_LIQUIDO,
  b.VL_TOTAL AS VL_TOTAL_ITEM,
  (SELECT l.X_SERVICO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_PRODUTO) AS X_SERVICO
FROM TBL_PDV_PRE_VENDA_ITENS b;
CREATE VIEW SEL_NOTAS_EMITIDAS AS SELECT b.*,
  (SELECT t.CD_OPERACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO) AS CD_OPERACAO,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  NULL::varchar AS DS_FRETE,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_MENSAGEM FROM TBL_MENSAGENS l WHERE l.CD_MENSAGEM = b.CD_MENSAGEM) AS DS_MENSAGEM,
  NULL::varchar AS DS_STATUS,
  NULL::varchar AS DS_TABELA_CONTABIL,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TOMADOR_FRETE) AS DS_TOMADOR_FRETE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TRANSPORTADOR) AS DS_TRANSPORTADOR,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TRANSPORTADOR_REDESPACHO) AS DS_TRANSPORTADOR_REDESPACHO,
  NULL::varchar AS DS_VEICULO,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_IE_ENTIDADE,
  NULL::numeric(18,4) AS NR_PESO_DESTINO,
  (SELECT l.PR_COTA_CAPITAL_FUNRURAL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS PR_COTA_CAPITAL_FUNRURAL,
  false AS X_CONTRA_NOTA_PRODUTOR,
  COALESCE((SELECT t.X_ESTOQUE_FUTURO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_ESTOQUE_FUTURO_TIPO_DOCUMENTO,
  COALESCE((SELECT t.X_NOTA_EXPORTACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_NOTA_EXPORTACAO,
  (SELECT c.DS_CIDADE FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_CIDADE_ENTIDADE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_EMAIL,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_EMAIL_ENTIDADE,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TRANSPORTADOR) AS DS_EMAIL_TRANSPORTADOR,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_ENTIDADE,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  NULL::varchar AS DS_OPERACAO,
  NULL::varchar AS DS_ORIGEM,
  (SELECT s.DS_SERIE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF) AS DS_SERIE_NF,
  (SELECT t.DS_TIPODOCUMENTO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO) AS DS_TIPODOCUMENTO,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_UF_ENTIDADE,
  (SELECT c.DS_UF FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES l ON l.CD_ENTIDADE = f.CD_ENTIDADE JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS DS_UF_FILIAL,
  NULL::varchar AS DS_VERSAO_NFE_CANCELAMENTO,
  NULL::timestamp AS DT_PROTOCOLO_NFE_CANCELAMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ_CLIENTE,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_CPFCNPJ_ENTIDADE,
  (SELECT l.NR_CPFCNPJ FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES l ON l.CD_ENTIDADE = f.CD_ENTIDADE WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS NR_CPFCNPJ_FILIAL,
  (SELECT s.NR_SERIE_DANFE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF) AS NR_SERIE_DANFE,
  false AS X_ATUALIZA_DATA_ULTIMA_COMPRA,
  COALESCE((SELECT t.X_BLOQUEAR_EDICAO_DADOS FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_BLOQUEAR_EDICAO_DADOS,
  false AS X_CONFERENCIA_PRODUTO,
  COALESCE((SELECT t.X_CREDITO_IPI FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_CREDITO_IPI,
  COALESCE((SELECT t.X_NOTA_IMPORTACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_NOTA_IMPORTACAO,
  COALESCE((SELECT t.X_SIMPLES_REMESSA FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_SIMPLES_REMESSA,
  COALESCE((SELECT t.X_VALOR_UNITARIO_RATEIO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), false) AS X_VALOR_UNITARIO_RATEIO
FROM TBL_NOTAS_EMITIDAS b;
CREATE VIEW SEL_NOTAS_EMITIDAS_ITENS AS SELECT b.*,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::numeric(18,4) AS AL_ICMS_DENTRO_UF_MATERIAL,
  NULL::numeric(18,4) AS AL_ICMS_ZONA,
  NULL::integer AS CD_CENTRO_CUSTO_COMPRA,
  (SELECT l.CD_CENTRO_CUSTO_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CENTRO_CUSTO_VENDA,
  NULL::integer AS CD_CONTA_GERENCIAL_ENTRADA,
  (SELECT l.CD_CONTA_GERENCIAL_SAIDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CONTA_GERENCIAL_SAIDA,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT t.CD_OPERACAO FROM TBL_NOTAS_EMITIDAS n JOIN TBL_TIPO_DOCUMENTOS t ON t.CD_TIPODOCUMENTO = n.CD_TIPODOCUMENTO WHERE n.CD_NOTA = b.CD_NOTA) AS CD_OPERACAO,
  NULL::integer AS CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL,
  NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_LOTE FROM TBL_LOTES l WHERE l.CD_LOTE = b.CD_LOTE) AS DS_LOTE,
  NULL::varchar AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_BASE_COFINS,
  NULL::varchar AS DS_REGRA_BASE_ICMS,
  NULL::varchar AS DS_REGRA_BASE_ICMSST,
  NULL::varchar AS DS_REGRA_BASE_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_BASE_IPI,
  NULL::varchar AS DS_REGRA_BASE_PIS,
  NULL::varchar AS DS_REGRA_CUSTO_FINAL,
  NULL::varchar AS DS_REGRA_CUSTO_OPERACAO,
  NULL::varchar AS DS_REGRA_OBSERVACAO_DEVOLUCAO,
  (SELECT c.DS_REGRA_OBS_ITEM FROM TBL_CME c WHERE c.CD_CME = b.CD_CME) AS DS_REGRA_OBS_ITEM,
  (SELECT c.DS_REGRA_OBS_NF FROM TBL_CME c WHERE c.CD_CME = b.CD_CME) AS DS_REGRA_OBS_NF,
  NULL::varchar AS DS_REGRA_VALOR_COFINS,
  NULL::varchar AS DS_REGRA_VALOR_COFINS_RETIDO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS,
  NULL::varchar AS DS_REGRA_VALOR_ICMSST,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_REMETENTE,
  NULL::varchar AS DS_REGRA_VALOR_IPI,
  NULL::varchar AS DS_REGRA_VALOR_PIS,
  NULL::varchar AS DS_REGRA_VALOR_PIS_RETIDO,
  NULL::varchar AS DS_UNIDADE_CONVERSAO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  NULL::timestamp AS DT_EMISSAO,
  NULL::numeric(18,4) AS NR_INDICE,
  NULL::numeric(18,4) AS NR_MARGEM_ST_MATERIAL,
  NULL::numeric(18,4) AS VL_BASE_COFINS,
  NULL::numeric(18,4) AS VL_BASE_ICMS_ZONA,
  NULL::numeric(18,4) AS VL_BASE_PIS,
  NULL::numeric(18,4) AS VL_ICMS_ZONA,
  NULL::numeric(18,4) AS VL_SERVICOS,
  NULL::numeric(18,4) AS VL_TOTAL_NF,
  (SELECT l.VL_VALOR_PAUTA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VALOR_PAUTA,
  false AS X_ATUALIZA_VALOR_REPOSICAO,
  NULL::boolean AS X_ICMS_TOTAL_NF,
  (SELECT t.CD_TIPO_DEVOLUCAO FROM TBL_NOTAS_EMITIDAS n JOIN TBL_TIPO_DOCUMENTOS t ON t.CD_TIPODOCUMENTO = n.CD_TIPODOCUMENTO WHERE n.CD_NOTA = b.CD_NOTA) AS CD_TIPO_DEVOLUCAO,
  (SELECT n.CD_EMPRESA FROM TBL_NOTAS_EMITIDAS n WHERE n.CD_NOTA = b.CD_NOTA) AS CD_EMPRESA,
  (SELECT n.CD_FILIAL FROM TBL_NOTAS_EMITIDAS n WHERE n.CD_NOTA = b.CD_NOTA) AS CD_FILIAL,
  (SELECT l.DS_ALMOXARIFADO FROM TBL_MATERIAIS_ALMOXARIFADO l WHERE l.CD_ALMOXARIFADO = b.CD_ALMOXARIFADO) AS DS_ALMOXARIFADO,
  NULL::varchar AS DS_OBRA
FROM TBL_NOTAS_EMITIDAS_ITENS b;
-- The works table jalneMex ExportacaoNfseRioDeJaneiro (RPS of Rio de Janeiro) reads, with the name the
-- documents' works-site search and boxes show; the carriers' vehicles, the service orders' attendance
-- types and the products' models (their searches and boxes in the document windows, db/pesquisas.sql):
-- here, ahead of the document views that name them, as the freight and quote types are.
CREATE TABLE TBL_FRETES (
  CD_FRETE integer PRIMARY KEY,
  DS_FRETE varchar
);
-- The packaging types of a company that uses them (the counter quote's items, SEL_ORCAMENTOS_ITENS' names).
CREATE TABLE TBL_TIPO_EMBALAGEM (
  CD_TIPO_EMBALAGEM integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_TIPO_EMBALAGEM varchar
);
CREATE TABLE TBL_TIPO_ORCAMENTO (
  CD_TIPO_ORCAMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_TIPO_ORCAMENTO varchar,
  VL_FRETE numeric(18,4)
);
CREATE TABLE TBL_OBRAS (
  CD_OBRA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  NR_CD_OBRA varchar,
  DS_OBRA varchar
);
CREATE TABLE TBL_ENTIDADES_VEICULOS (
  CD_VEICULO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_TRANSPORTADOR integer,
  DS_VEICULO varchar,
  NR_PLACA varchar,
  NR_SERIE varchar,
  NR_RENAVAM integer,
  NR_ANO_FABRICACAO varchar,
  NR_ANO_MODELO integer,
  NR_QUILOMETRAGEM integer,
  NR_TIPO_HORIMETRO integer DEFAULT 0,
  X_ATIVO boolean DEFAULT true
);
CREATE TABLE TBL_TIPO_ATENDIMENTO (
  CD_TIPO_ATENDIMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_TIPO_ATENDIMENTO varchar,
  NR_FORMA_EXPORTACAO_ORCAMENTO integer DEFAULT 0,
  NR_FORMA_EXPORTACAO_FATURAMENTO integer DEFAULT 0,
  X_ATUALIZA_CUSTO_MATERIA_PRIMA boolean DEFAULT false
);
CREATE TABLE TBL_MATERIAIS_MODELO (
  CD_MODELO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_MODELO varchar
);
CREATE VIEW SEL_NOTAS_FATURAMENTO AS SELECT b.*,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_EMAIL,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_EMAIL_CLIENTE,
  NULL::varchar AS DS_EMAIL_TRANSPORTADOR,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_ENTIDADE,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  NULL::varchar AS DS_STATUS_RETORNO_NFE,
  NULL::varchar AS DS_UF_FILIAL,
  NULL::varchar AS DS_VERSAO_NFE_CANCELAMENTO,
  NULL::timestamp AS DT_PROTOCOLO_NFE_CANCELAMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ_CLIENTE,
  (SELECT e.NR_CPFCNPJ FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE WHERE f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL) AS NR_CPFCNPJ_FILIAL,
  (SELECT l.DS_FANTASIA FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_FANTASIA_CLIENTE,
  (SELECT l.NR_SERIE_DANFE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA AND l.CD_FILIAL = b.CD_FILIAL AND l.CD_SERIE = b.CD_SERIE_NF) AS NR_SERIE_DANFE,
  (SELECT c.DS_CIDADE FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CIDADE_CLIENTE,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_UF_CLIENTE,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_IE_CLIENTE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TRANSPORTADOR) AS DS_TRANSPORTADOR,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TRANSPORTADOR_REDESPACHO) AS DS_TRANSPORTADOR_REDESPACHO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TOMADOR_FRETE) AS DS_TOMADOR_FRETE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR_INDICADOR) AS DS_VENDEDOR_INDICADOR,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_MENSAGEM FROM TBL_MENSAGENS l WHERE l.CD_MENSAGEM = b.CD_MENSAGEM) AS DS_MENSAGEM,
  (SELECT l.DS_MOEDA FROM TBL_FINANCEIRO_MOEDAS l WHERE l.CD_MOEDA = b.CD_MOEDA) AS DS_MOEDA,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_SERIE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA AND l.CD_FILIAL = b.CD_FILIAL AND l.CD_SERIE = b.CD_SERIE_NF) AS DS_SERIE_NF,
  NULL::varchar AS DS_STATUS,
  NULL::varchar AS DS_FRETE,
  NULL::varchar AS DS_TABELA_CONTABIL,
  NULL::varchar AS DS_USUARIO_AUTORIZOU_CREDITO,
  (SELECT l.DS_VEICULO FROM TBL_ENTIDADES_VEICULOS l WHERE l.CD_VEICULO = b.CD_VEICULO) AS DS_VEICULO,
  NULL::numeric(18,4) AS NR_PESO_DESTINO
FROM TBL_NOTAS_FATURAMENTO b;
CREATE VIEW SEL_NOTAS_FATURAMENTO_ITENS AS SELECT b.*,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::numeric(18,4) AS AL_ICMS_DENTRO_UF_MATERIAL,
  NULL::integer AS CD_CENTRO_CUSTO_COMPRA,
  (SELECT l.CD_CENTRO_CUSTO_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CENTRO_CUSTO_VENDA,
  (SELECT h.CD_CLIENTE FROM TBL_NOTAS_FATURAMENTO h WHERE h.CD_LANCAMENTO = b.CD_LANCAMENTO) AS CD_CLIENTE,
  (SELECT a.DS_ALMOXARIFADO FROM TBL_MATERIAIS_ALMOXARIFADO a WHERE a.CD_ALMOXARIFADO = b.CD_ALMOXARIFADO) AS DS_ALMOXARIFADO,
  NULL::varchar AS DS_OBRA,
  NULL::integer AS CD_CONTA_GERENCIAL_ENTRADA,
  (SELECT l.CD_CONTA_GERENCIAL_SAIDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CONTA_GERENCIAL_SAIDA,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  NULL::integer AS CD_TABELA_PRECO_ENTIDADE,
  NULL::integer AS CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_ENTIDADE_VENDA_ORDEM,
  NULL::varchar AS DS_EXTENSAO_CONTABIL,
  NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  NULL::varchar AS DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO,
  (SELECT l.DS_LOTE FROM TBL_LOTES l WHERE l.CD_LOTE = b.CD_LOTE) AS DS_LOTE,
  NULL::varchar AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_BASE_COFINS,
  NULL::varchar AS DS_REGRA_BASE_ICMS,
  NULL::varchar AS DS_REGRA_BASE_ICMSST,
  NULL::varchar AS DS_REGRA_BASE_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_BASE_IPI,
  NULL::varchar AS DS_REGRA_BASE_PIS,
  NULL::varchar AS DS_REGRA_CUSTO_OPERACAO,
  NULL::varchar AS DS_REGRA_OBSERVACAO_DEVOLUCAO,
  (SELECT c.DS_REGRA_OBS_ITEM FROM TBL_CME c WHERE c.CD_CME = b.CD_CME) AS DS_REGRA_OBS_ITEM,
  (SELECT c.DS_REGRA_OBS_NF FROM TBL_CME c WHERE c.CD_CME = b.CD_CME) AS DS_REGRA_OBS_NF,
  NULL::varchar AS DS_REGRA_VALOR_COFINS,
  NULL::varchar AS DS_REGRA_VALOR_COFINS_RETIDO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS,
  NULL::varchar AS DS_REGRA_VALOR_ICMSST,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_REMETENTE,
  NULL::varchar AS DS_REGRA_VALOR_IPI,
  NULL::varchar AS DS_REGRA_VALOR_PIS,
  NULL::varchar AS DS_REGRA_VALOR_PIS_RETIDO,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  NULL::varchar AS DS_UNIDADE_CONVERSAO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  (SELECT h.DT_EMISSAO FROM TBL_NOTAS_FATURAMENTO h WHERE h.CD_LANCAMENTO = b.CD_LANCAMENTO) AS DT_EMISSAO,
  (SELECT h.NR_DOCUMENTO FROM TBL_NOTAS_FATURAMENTO h WHERE h.CD_LANCAMENTO = b.CD_LANCAMENTO) AS NR_DOCUMENTO,
  (SELECT h.NR_CHAVE_NFE FROM TBL_NOTAS_FATURAMENTO h WHERE h.CD_LANCAMENTO = b.CD_LANCAMENTO) AS NR_CHAVE_NFE,
  NULL::numeric(18,4) AS NR_FATOR_CONVERSAO,
  (SELECT COALESCE(l.NR_MARGEM_SITUACAO_TRIBUTARIA, 0) FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS NR_MARGEM_ST_MATERIAL,
  NULL::numeric(18,4) AS VL_LIQUIDO,
  NULL::numeric(18,4) AS VL_SERVICOS,
  NULL::numeric(18,4) AS VL_TOTAL_NF,
  (SELECT l.VL_VALOR_PAUTA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VALOR_PAUTA,
  false AS X_EXPORTACAO,
  NULL::boolean AS X_ICMS_TOTAL_NF,
  -- IPI stands outside the ICMS base and inside the ST base, as the item's procedure computes them.
  false AS X_IPI_BICMS,
  true AS X_IPI_BICMSST,
  true AS X_MOVIMENTA_LIMITE_CREDITO,
  (SELECT COALESCE(c.X_VENDA_ORDEM, false) FROM TBL_CME c WHERE c.CD_CME = b.CD_CME) AS X_VENDA_ORDEM
FROM TBL_NOTAS_FATURAMENTO_ITENS b;
CREATE VIEW SEL_NOTAS_FATURAMENTO_SERVICOS AS SELECT b.*,
  NULL::integer AS CD_CENTRO_CUSTO,
  NULL::integer AS CD_CENTRO_CUSTO_COFINS_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_CSLL_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_INSS_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_IRRF_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_ISS_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_PIS_RETIDO,
  NULL::integer AS CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CENTRO_CUSTO_SAIDA,
  NULL::integer AS CD_CENTRO_CUSTO_SAIDA_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL,
  NULL::integer AS CD_CONTA_GERENCIAL_COFINS_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_CSLL_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_CSLL_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_INSS_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_INSS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_IRRF_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_IRRF_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_ISS_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_ISS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_PIS_RETIDO,
  NULL::integer AS CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO,
  NULL::integer AS CD_CONTA_GERENCIAL_SAIDA,
  NULL::integer AS CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO,
  NULL::varchar AS DS_REGRA_BASE_INSS,
  NULL::varchar AS DS_REGRA_BASE_ISS,
  NULL::varchar AS DS_REGRA_VALOR_ISS,
  NULL::timestamp AS DT_EMISSAO,
  NULL::numeric(18,4) AS VL_PRODUTOS,
  NULL::numeric(18,4) AS VL_SERVICOS,
  NULL::numeric(18,4) AS VL_TOTAL_NF
FROM TBL_NOTAS_FATURAMENTO_SERVICOS b;
CREATE VIEW SEL_ORCAMENTOS AS SELECT b.*,
  (SELECT COALESCE(l.NR_DIAS_VALIDADE_ORCAMENTO, 0) FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_DIAS_VALIDADE_ORCAMENTO,
  NULL::varchar AS DS_CONTATO,
  (SELECT l.DS_MOEDA FROM TBL_FINANCEIRO_MOEDAS l WHERE l.CD_MOEDA = b.CD_MOEDA) AS DS_MOEDA,
  (SELECT l.DS_VEICULO FROM TBL_ENTIDADES_VEICULOS l WHERE l.CD_VEICULO = b.CD_VEICULO) AS DS_VEICULO,
  NULL::integer AS CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS,
  (SELECT l.CD_TIPO_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_BAIRRO_ENTIDADE,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  NULL::varchar AS DS_CIDADE_ENTIDADE,
  NULL::varchar AS DS_CIDADE_FILIAL,
  NULL::varchar AS DS_CLASSIFICACAO,
  NULL::varchar AS DS_COMPLEMENTO_ENTIDADE,
  NULL::varchar AS DS_EMAIL_ENTIDADE,
  (SELECT l.DS_EMPRESA FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  NULL::varchar AS DS_ENDERECO_ENTIDADE,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_ENTIDADE,
  NULL::varchar AS DS_FANTASIA_ENTIDADE,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_FRETE FROM TBL_FRETES l WHERE l.CD_FRETE = b.CD_FRETE) AS DS_FRETE,
  NULL::varchar AS DS_HOME_PAGE_ENTIDADE,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_OBRA FROM TBL_OBRAS l WHERE l.CD_OBRA = b.CD_OBRA) AS DS_OBRA,
  NULL::varchar AS DS_PRAZO_ENTREGA,
  NULL::varchar AS DS_STATUS,
  (SELECT l.DS_STATUS FROM TBL_STATUS_ORDEM_SERVICO l WHERE l.CD_STATUS = b.CD_STATUS_SITUACAO) AS DS_STATUS_SITUACAO,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_TIPO_ORCAMENTO FROM TBL_TIPO_ORCAMENTO l WHERE l.CD_TIPO_ORCAMENTO = b.CD_TIPO_ORCAMENTO) AS DS_TIPO_ORCAMENTO,
  NULL::varchar AS DS_TRANSPORTADOR,
  NULL::varchar AS DS_UF_ENTIDADE,
  NULL::varchar AS DS_UF_FILIAL,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO_AUTORIZOU) AS DS_USUARIO_AUTORIZOU,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR_INDICADOR) AS DS_VENDEDOR_INDICADOR,
  NULL::varchar AS NR_CEP_ENTIDADE,
  NULL::varchar AS NR_CPFCNPJ_ENTIDADE,
  NULL::integer AS NR_CUPOM_FISCAL,
  NULL::varchar AS NR_DDD_ENTIDADE,
  NULL::varchar AS NR_IE_ENTIDADE,
  NULL::integer AS NR_NUMERO_ENTIDADE,
  NULL::varchar AS NR_TELEFONE_ENTIDADE,
  NULL::numeric(18,4) AS PR_INDICE_VENDA,
  COALESCE(b.VL_MATERIAIS, 0) - COALESCE(b.VL_DESCONTO_ITENS, 0) + COALESCE(b.VL_SERVICOS, 0) - COALESCE(b.VL_DESCONTO_SERVICOS, 0) AS VL_TOTAL_LIQUIDO,
  NULL::boolean AS X_GERAR_NF_TRANSFERENCIA_AUTOMATICA,
  NULL::boolean AS X_PDV
FROM TBL_ORCAMENTOS b;
CREATE VIEW SEL_ORCAMENTOS_ITENS AS SELECT b.*,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  (SELECT l.DS_ALMOXARIFADO FROM TBL_MATERIAIS_ALMOXARIFADO l WHERE l.CD_ALMOXARIFADO = b.CD_ALMOXARIFADO) AS DS_ALMOXARIFADO,
  NULL::varchar AS DS_LOTE,
  (SELECT l.VL_MINIMO_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_MINIMO_VENDA,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_INTELIGENTE FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_INTELIGENTE,
  NULL::integer AS CD_TABELA_PRECO_ENTIDADE,
  NULL::varchar AS DS_DEPARTAMENTO,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  NULL::varchar AS DS_LOGIN_AUTORIZOU_DESCONTO,
  NULL::varchar AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_BASE_COFINS,
  NULL::varchar AS DS_REGRA_BASE_ICMS,
  NULL::varchar AS DS_REGRA_BASE_ICMSST,
  NULL::varchar AS DS_REGRA_BASE_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_BASE_IPI,
  NULL::varchar AS DS_REGRA_BASE_PIS,
  NULL::varchar AS DS_REGRA_CUSTO_OPERACAO,
  NULL::varchar AS DS_REGRA_VALOR_COFINS,
  NULL::varchar AS DS_REGRA_VALOR_COFINS_RETIDO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS,
  NULL::varchar AS DS_REGRA_VALOR_ICMSST,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_REMETENTE,
  NULL::varchar AS DS_REGRA_VALOR_IPI,
  NULL::varchar AS DS_REGRA_VALOR_PIS,
  NULL::varchar AS DS_REGRA_VALOR_PIS_RETIDO,
  NULL::varchar AS DS_SUBDEPARTAMENTO,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_TIPO_EMBALAGEM FROM TBL_TIPO_EMBALAGEM l WHERE l.CD_TIPO_EMBALAGEM = b.CD_TIPO_EMBALAGEM) AS DS_TIPO_EMBALAGEM,
  NULL::numeric(18,4) AS NR_METRO_QUADRADO_MINIMO,
  (SELECT l.VL_CUSTO_FINAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_CUSTO_FINAL,
  NULL::numeric(18,4) AS VL_LIQUIDO,
  (SELECT l.VL_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VENDA,
  (SELECT l.VL_VALOR_PAUTA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VALOR_PAUTA,
  NULL::boolean AS X_EXCLUIR_PRODUTO,
  NULL::boolean AS X_ITEM_CANCELADO
FROM TBL_ORCAMENTOS_ITENS b;
CREATE VIEW SEL_ORDEM_SERVICO AS SELECT b.*,
  (SELECT l.DS_OBRA FROM TBL_OBRAS l WHERE l.CD_OBRA = b.CD_OBRA) AS DS_OBRA,
  (SELECT l.DS_PAIS FROM TBL_ENDERECO_PAIS l WHERE l.CD_PAIS = b.CD_PAIS_ORIGEM) AS DS_PAIS_ORIGEM,
  (SELECT l.DS_PAIS FROM TBL_ENDERECO_PAIS l WHERE l.CD_PAIS = b.CD_PAIS_DESTINO) AS DS_PAIS_DESTINO,
  (SELECT l.DS_PAIS FROM TBL_ENDERECO_PAIS l WHERE l.CD_PAIS = b.CD_PAIS_ORIGEM_CARGA) AS DS_PAIS_ORIGEM_CARGA,
  (SELECT l.DS_PAIS FROM TBL_ENDERECO_PAIS l WHERE l.CD_PAIS = b.CD_PAIS_DESTINO_CARGA) AS DS_PAIS_DESTINO_CARGA,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TERCEIRO) AS DS_TERCEIRO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR_INDICADOR) AS DS_VENDEDOR_INDICADOR,
  (SELECT l.DS_TIPO_ATENDIMENTO FROM TBL_TIPO_ATENDIMENTO l WHERE l.CD_TIPO_ATENDIMENTO = b.CD_TIPO_ATENDIMENTO) AS DS_TIPO_ATENDIMENTO,
  NULL::varchar AS DS_USUARIO_AUTORIZOU_CREDITO,
  NULL::timestamp AS DT_AUTORIZACAO_CREDITO,
  NULL::integer AS CD_USUARIO_EDITANDO_REGISTRO,
  (SELECT l.DS_BAIRRO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_BAIRRO_CLIENTE,
  NULL::varchar AS DS_BAIRRO_FILIAL,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT c.DS_CIDADE FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CIDADE_CLIENTE,
  NULL::varchar AS DS_CIDADE_FILIAL,
  (SELECT l.DS_COMPLEMENTO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_COMPLEMENTO_CLIENTE,
  (SELECT l.DS_EMAIL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_EMAIL_CLIENTE,
  NULL::varchar AS DS_EMAIL_FILIAL,
  (SELECT l.DS_EMPRESA FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  (SELECT l.DS_ENDERECO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_ENDERECO_CLIENTE,
  NULL::varchar AS DS_ENDERECO_FILIAL,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_ENTIDADE_CLIENTE,
  NULL::varchar AS DS_FANTASIA_FILIAL,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_HOME_PAGE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_HOME_PAGE_CLIENTE,
  NULL::varchar AS DS_HOME_PAGE_FILIAL,
  (SELECT l.DS_LETRA FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_LETRA_CLIENTE,
  NULL::varchar AS DS_LETRA_FILIAL,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_LOGOMARCA FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_LOGOMARCA,
  (SELECT l.DS_MARCA FROM TBL_MATERIAIS_MARCA l WHERE l.CD_MARCA = b.CD_MARCA) AS DS_MARCA,
  (SELECT l.DS_MODELO FROM TBL_MATERIAIS_MODELO l WHERE l.CD_MODELO = b.CD_MODELO) AS DS_MODELO,
  NULL::varchar AS DS_STATUS,
  NULL::varchar AS DS_STATUS_SITUACAO,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_UF_CLIENTE,
  NULL::varchar AS DS_UF_FILIAL,
  (SELECT l.DS_VEICULO FROM TBL_ENTIDADES_VEICULOS l WHERE l.CD_VEICULO = b.CD_VEICULO) AS DS_VEICULO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  NULL::integer AS NR_CAIXAPOSTAL_CLIENTE,
  NULL::integer AS NR_CAIXAPOSTAL_FILIAL,
  (SELECT l.NR_CEP FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CEP_CLIENTE,
  NULL::varchar AS NR_CEP_FILIAL,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ_CLIENTE,
  NULL::varchar AS NR_CPFCNPJ_FILIAL,
  NULL::integer AS NR_CUPOM_FISCAL,
  NULL::varchar AS NR_DDD_FILIAL,
  NULL::varchar AS NR_FAX_FILIAL,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_IE_CLIENTE,
  NULL::varchar AS NR_IE_FILIAL,
  (SELECT l.NR_NUMERO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_NUMERO_CLIENTE,
  NULL::integer AS NR_NUMERO_FILIAL,
  NULL::integer AS NR_REGISTRO_BLOQUEADO_EDICAO,
  (SELECT l.NR_TELEFONE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_TELEFONE_CLIENTE,
  NULL::varchar AS NR_TELEFONE_FILIAL,
  NULL::boolean AS X_PERMITIR_GERAR_CUPOM
FROM TBL_ORDEM_SERVICO b;
CREATE VIEW SEL_ORDEM_SERVICO_ITENS AS SELECT b.*,
  NULL::integer AS CD_TABELA_PRECO_ENTIDADE,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_MARCA FROM TBL_MATERIAIS_MARCA l WHERE l.CD_MARCA = b.CD_MARCA) AS DS_MARCA,
  (SELECT l.DS_MODELO FROM TBL_PDV_IMPRESSORAS_MODELOS l WHERE l.CD_MODELO = b.CD_MODELO) AS DS_MODELO,
  NULL::varchar AS DS_DEPARTAMENTO,
  NULL::varchar AS DS_SUBDEPARTAMENTO,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_TECNICO) AS DS_TECNICO,
  NULL::timestamp AS DT_EMISSAO
FROM TBL_ORDEM_SERVICO_ITENS b;
CREATE VIEW SEL_PEDIDOS_ITENS AS SELECT b.*,
  NULL::numeric(18,4) AS AL_ICMS_SUBST,
  (SELECT l.AL_IPI FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_IPI,
  NULL::integer AS CD_EMPRESA,
  NULL::integer AS CD_FILIAL,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  NULL::integer AS CD_INTEGRACAO,
  NULL::varchar AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_BASE_COFINS,
  NULL::varchar AS DS_REGRA_BASE_ICMS,
  NULL::varchar AS DS_REGRA_BASE_ICMSST,
  NULL::varchar AS DS_REGRA_BASE_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_BASE_IPI,
  NULL::varchar AS DS_REGRA_BASE_PIS,
  NULL::varchar AS DS_REGRA_CUSTO_OPERACAO,
  NULL::varchar AS DS_REGRA_OBS_ITEM,
  NULL::varchar AS DS_REGRA_VALOR_COFINS,
  NULL::varchar AS DS_REGRA_VALOR_COFINS_RETIDO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS,
  NULL::varchar AS DS_REGRA_VALOR_ICMSST,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_REMETENTE,
  NULL::varchar AS DS_REGRA_VALOR_IPI,
  NULL::varchar AS DS_REGRA_VALOR_PIS,
  NULL::varchar AS DS_REGRA_VALOR_PIS_RETIDO,
  NULL::timestamp AS DT_EMISSAO,
  (SELECT l.VL_CUSTO_FINAL FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_CUSTO_FINAL,
  NULL::numeric(18,4) AS VL_FRETE,
  NULL::numeric(18,4) AS VL_OUTRAS,
  NULL::numeric(18,4) AS VL_SEGURO,
  (SELECT l.VL_VALOR_PAUTA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VALOR_PAUTA,
  NULL::boolean AS X_FINALIZACAO,
  NULL::boolean AS X_ICMS_TOTAL_NF,
  NULL::boolean AS X_ORCAMENTO,
  NULL::boolean AS X_PERDIDO
FROM TBL_PEDIDOS_ITENS b;
CREATE VIEW SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS AS SELECT b.*,
  NULL::integer AS CD_EMPRESA,
  NULL::integer AS CD_FILIAL,
  NULL::integer AS CD_LANCAMENTO,
  NULL::integer AS CD_NOTA,
  NULL::integer AS CD_NOTA_EMITIDA_DEVOLUCAO,
  NULL::integer AS CD_NOTA_FATURAMENTO_DEVOLUCAO,
  NULL::integer AS CD_STATUS,
  NULL::integer AS CD_TIPO_DEVOLUCAO,
  NULL::varchar AS DS_REGRA_BASE_CALCULO_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_BASE_COFINS,
  NULL::varchar AS DS_REGRA_BASE_ICMS,
  NULL::varchar AS DS_REGRA_BASE_ICMSST,
  NULL::varchar AS DS_REGRA_BASE_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_BASE_IPI,
  NULL::varchar AS DS_REGRA_BASE_PIS,
  NULL::varchar AS DS_REGRA_CUSTO_FINAL,
  NULL::varchar AS DS_REGRA_CUSTO_OPERACAO,
  NULL::varchar AS DS_REGRA_VALOR_COFINS,
  NULL::varchar AS DS_REGRA_VALOR_COFINS_RETIDO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS,
  NULL::varchar AS DS_REGRA_VALOR_ICMSST,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_ST_GNRE,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_DESTINO,
  NULL::varchar AS DS_REGRA_VALOR_ICMS_UF_REMETENTE,
  NULL::varchar AS DS_REGRA_VALOR_IPI,
  NULL::varchar AS DS_REGRA_VALOR_PIS,
  NULL::varchar AS DS_REGRA_VALOR_PIS_RETIDO,
  (SELECT l.DT_CADASTRO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DT_CADASTRO,
  NULL::timestamp AS DT_EMISSAO,
  NULL::timestamp AS DT_ENTRADA,
  NULL::numeric(18,4) AS NR_QUANTIDADE_CONVERTIDA,
  NULL::numeric(18,4) AS VL_PRODUTOS,
  NULL::numeric(18,4) AS VL_SERVICOS,
  (SELECT l.VL_UNITARIO_CONVERTIDO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_UNITARIO_CONVERTIDO,
  (SELECT l.VL_VALOR_PAUTA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VALOR_PAUTA,
  NULL::boolean AS X_ATUALIZA_VALOR_REPOSICAO,
  NULL::boolean AS X_ICMS_TOTAL_NF,
  (SELECT l.X_SERVICO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS X_SERVICO
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS b;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60M AS SELECT b.*,
  NULL::numeric(18,4) AS NR_ALIQUOTA,
  (SELECT p.NR_CAIXA FROM TBL_PDV_IMPRESSORAS p WHERE p.CD_IMPRESSORA = b.CD_IMPRESSORA) AS NR_EQUIPAMENTO,
  NULL::numeric(18,4) AS VL_ACUMULADO
FROM TBL_PDV_REDUCAO_Z b;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60A AS SELECT b.CD_ITEM, b.CD_LANCAMENTO, b.CD_USUARIO, b.CD_USUARIOAT, b.DS_MD5_INTEGRIDADE, b.DT_ATUALIZACAO, b.DT_CADASTRO, b.NR_ALIQUOTA, b.NR_INDICE_ECF, b.VL_BASE_ICMS, b.VL_ICMS, COALESCE(b.NR_SERIE, h.NR_SERIE) AS NR_SERIE,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_IMPRESSORA,
  h.CD_RZ_PDV,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_PDV_STANDALONE,
  h.CD_STATUS_TRANSMISSAO,
  h.DS_ERRO_TRANSMISSSAO,
  h.DS_RECIBO,
  h.DT_MOVIMENTO,
  h.DT_REDUCAO_Z,
  h.HR_REDUCAO_Z,
  h.NR_CONTADOR_CUPOM_FISCAL,
  h.NR_CONTADOR_CUPOM_NAO_FISCAL,
  h.NR_CONTADOR_FITA_DETALHE,
  h.NR_CONTADOR_ORDEM_OPERACAO,
  h.NR_CONTADOR_REDUCAO_Z,
  h.NR_CONTADOR_REINICIO,
  h.NR_CONTADOR_RELATORIO_GERENCIAL,
  h.NR_DOCUMENTO_FINAL,
  h.NR_DOCUMENTO_INICIAL,
  h.VL_ICMS_ACRESCIMO,
  h.VL_ICMS_CANCELADO,
  h.VL_ICMS_DESCONTO,
  h.VL_ICMS_ISENTO,
  h.VL_ICMS_NAO_INCIDENCIA,
  h.VL_ICMS_SUBSTITUICAO_TRIBUTARIA,
  h.VL_ISSQN_ACRESCIMO,
  h.VL_ISSQN_DESCONTO,
  h.VL_ISSQN_ISENTO,
  h.VL_ISSQN_NAO_ICIDENCIA,
  h.VL_ISSQN_SUBSTITUICAO_TRIBUTARIA,
  h.VL_TOTAL_BRUTO,
  h.VL_TOTAL_GERAL,
  h.VL_TOTAL_OPERACAO_NAO_FISCAIS,
  h.VL_VENDA_LIQUIDA,
  h.X_GEROU_ARQUIVO_REDUCAOZ_MF_MFD,
  h.X_TRANSMITIDA,
  NULL::numeric(18,4) AS AL_ICMS,
  NULL::integer AS CD_MATERIAL,
  NULL::timestamp AS DT_LANCAMENTO,
  NULL::numeric(18,4) AS NR_QUANTIDADE,
  NULL::varchar AS NR_SITTRIBUTARIA_ECF,
  b.VL_BASE_ICMS AS VL_ACUMULADO,
  h.VL_ISSQN_CANCELADO,
  NULL::numeric(18,4) AS VL_TOTAL_CUPOM,
  NULL::boolean AS X_REGISTRO_60D,
  NULL::boolean AS X_REGISTRO_60I
FROM TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS b JOIN TBL_PDV_REDUCAO_Z h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60A_ISSQN AS SELECT b.CD_ITEM, b.CD_LANCAMENTO, b.CD_USUARIO, b.CD_USUARIOAT, b.DS_MD5_INTEGRIDADE, b.DT_ATUALIZACAO, b.DT_CADASTRO, b.NR_ALIQUOTA, b.NR_INDICE_ECF, b.VL_BASE_CALCULO, b.VL_ISSQN, COALESCE(b.NR_SERIE, h.NR_SERIE) AS NR_SERIE,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_IMPRESSORA,
  h.CD_RZ_PDV,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_PDV_STANDALONE,
  h.CD_STATUS_TRANSMISSAO,
  h.DS_ERRO_TRANSMISSSAO,
  h.DS_RECIBO,
  h.DT_MOVIMENTO,
  h.DT_REDUCAO_Z,
  h.HR_REDUCAO_Z,
  h.NR_CONTADOR_CUPOM_FISCAL,
  h.NR_CONTADOR_CUPOM_NAO_FISCAL,
  h.NR_CONTADOR_FITA_DETALHE,
  h.NR_CONTADOR_ORDEM_OPERACAO,
  h.NR_CONTADOR_REDUCAO_Z,
  h.NR_CONTADOR_REINICIO,
  h.NR_CONTADOR_RELATORIO_GERENCIAL,
  h.NR_DOCUMENTO_FINAL,
  h.NR_DOCUMENTO_INICIAL,
  h.VL_ICMS_ACRESCIMO,
  h.VL_ICMS_CANCELADO,
  h.VL_ICMS_DESCONTO,
  h.VL_ICMS_ISENTO,
  h.VL_ICMS_NAO_INCIDENCIA,
  h.VL_ICMS_SUBSTITUICAO_TRIBUTARIA,
  h.VL_ISSQN_ACRESCIMO,
  h.VL_ISSQN_DESCONTO,
  h.VL_ISSQN_ISENTO,
  h.VL_ISSQN_NAO_ICIDENCIA,
  h.VL_ISSQN_SUBSTITUICAO_TRIBUTARIA,
  h.VL_TOTAL_BRUTO,
  h.VL_TOTAL_GERAL,
  h.VL_TOTAL_OPERACAO_NAO_FISCAIS,
  h.VL_VENDA_LIQUIDA,
  h.X_GEROU_ARQUIVO_REDUCAOZ_MF_MFD,
  h.X_TRANSMITIDA,
  NULL::numeric(18,4) AS AL_ICMS,
  NULL::integer AS CD_MATERIAL,
  NULL::timestamp AS DT_LANCAMENTO,
  NULL::integer AS NR_CUPOM_FISCAL,
  NULL::numeric(18,4) AS NR_QUANTIDADE,
  NULL::varchar AS NR_SITTRIBUTARIA_ECF,
  b.VL_BASE_CALCULO AS VL_ACUMULADO,
  NULL::numeric(18,4) AS VL_BASE_ICMS,
  NULL::numeric(18,4) AS VL_ICMS,
  NULL::numeric(18,4) AS VL_TOTAL,
  NULL::numeric(18,4) AS VL_TOTAL_CUPOM,
  NULL::numeric(18,4) AS VL_UNITARIO,
  NULL::boolean AS X_REGISTRO_60,
  NULL::boolean AS X_REGISTRO_60D,
  NULL::boolean AS X_REGISTRO_60I,
  NULL::boolean AS X_SERVICO
FROM TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN b JOIN TBL_PDV_REDUCAO_Z h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;
-- Records 60D, 60I and 60R: the fiscal-printer tills' coupon items (not the NFC-e or SAT tills'; cancelled
-- items left out of the summaries), of coupons closed (CD_STATUS 2, as record 61 takes the NFC-e's; a cancelled
-- coupon is 4), with the fiscal printer's serial; an item's ICMS base is its total where it is taxed (T).
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60I AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.CD_IMPRESSORA, h.DT_LANCAMENTO, COALESCE(b.NR_SERIE, p.NR_SERIE) AS NR_SERIE,
  COALESCE(b.NR_CUPOM_FISCAL, h.NR_CUPOM_FISCAL) AS NR_CUPOM_FISCAL, b.CD_ITEM, b.CD_MATERIAL, b.NR_QUANTIDADE, b.VL_UNITARIO,
  b.VL_TOTAL, COALESCE(b.VL_BASE_ICMS, CASE WHEN b.NR_SITTRIBUTARIA_ECF = 'T' THEN b.VL_TOTAL ELSE 0 END) AS VL_BASE_ICMS,
  COALESCE(b.AL_ICMS, 0) AS AL_ICMS, b.NR_SITTRIBUTARIA_ECF,
  COALESCE(b.VL_ICMS, CASE WHEN b.NR_SITTRIBUTARIA_ECF = 'T' THEN ROUND(b.VL_TOTAL * b.AL_ICMS / 100, 2) ELSE 0 END) AS VL_ICMS,
  COALESCE(b.X_CANCELADO, false) AS X_CANCELADO, COALESCE(b.X_SERVICO, false) AS X_SERVICO,
  m.AL_ICMS_DENTRO_UF, m.NR_SITTRIBUTARIA_ECF AS NR_SITTRIBUTARIA_ECF_CADASTRO_MATERIAL
FROM TBL_PDV_ITENS b JOIN TBL_PDV h ON h.CD_PDV = b.CD_PDV
LEFT JOIN TBL_PDV_IMPRESSORAS p ON p.CD_IMPRESSORA = h.CD_IMPRESSORA
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
WHERE NOT COALESCE(p.X_NFCE, false) AND NOT COALESCE(p.X_SAT_CFE, false) AND h.CD_STATUS = 2
ORDER BY NR_CUPOM_FISCAL, b.CD_ITEM;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60D AS
SELECT CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, DT_LANCAMENTO, NR_SERIE, CD_MATERIAL, AL_ICMS, NR_SITTRIBUTARIA_ECF,
  SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_TOTAL) AS VL_TOTAL_CUPOM, SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_ICMS) AS VL_ICMS
FROM SEL_EXPORTAR_SINTEGRA_REGISTRO_60I WHERE NOT X_CANCELADO
GROUP BY CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, DT_LANCAMENTO, NR_SERIE, CD_MATERIAL, AL_ICMS, NR_SITTRIBUTARIA_ECF
ORDER BY CD_MATERIAL;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_60R AS
SELECT CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, date_trunc('month', DT_LANCAMENTO) AS DT_MOVIMENTO, CD_MATERIAL, AL_ICMS,
  NR_SITTRIBUTARIA_ECF, X_SERVICO, AL_ICMS_DENTRO_UF, NR_SITTRIBUTARIA_ECF_CADASTRO_MATERIAL,
  SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_TOTAL) AS VL_TOTAL
FROM SEL_EXPORTAR_SINTEGRA_REGISTRO_60I WHERE NOT X_CANCELADO
GROUP BY CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, date_trunc('month', DT_LANCAMENTO), CD_MATERIAL, AL_ICMS, NR_SITTRIBUTARIA_ECF,
  X_SERVICO, AL_ICMS_DENTRO_UF, NR_SITTRIBUTARIA_ECF_CADASTRO_MATERIAL;
-- Sintegra's sales (records 50, 53 and 54) of the billing notes frm_Notas_Faturamento saves: the note's
-- date is its issue date (DT_EMISSAO, as record 75 takes it; the window writes no DT_LANCAMENTO), its
-- series and model those of its series code (CD_SERIE_NF: NR_SERIE_DANFE and CD_SINTEGRA), else the typed
-- series and the company's model; the items carry the note's company and branch (the items window
-- writes neither), their discount and their situation, else their nature's. A note gives one record 50
-- for each CFOP and ICMS rate of its items (g: their values summed; the note's total shared over them,
-- what its items don't hold, such as its own freight, by each one's part of the items, rounded on their
-- running sum in CFOP and rate order, so that the note's 50s add up to its total). Sintegra's records are
-- the goods': the total shared is the note's less its services net of their discount (what its total holds of them).
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS AS SELECT b.CD_EMPRESA, b.CD_FILIAL, b.NR_DOCUMENTO,
  COALESCE(ROUND(b.VL_MERCADORIAS * SUM(g.VL_ITENS) OVER c / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2) - ROUND(b.VL_MERCADORIAS * (SUM(g.VL_ITENS) OVER c - g.VL_ITENS) / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2), g.VL_ITENS)::numeric(18,2) AS VL_TOTAL, g.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  g.VL_ICMS::numeric(18,2) AS VL_ICMS, g.VL_PRODUTOS::numeric(18,2) AS VL_PRODUTOS, g.VL_IPI::numeric(18,2) AS VL_IPI,
  g.VL_BASE_ICMS_SUBST::numeric(18,2) AS VL_BASE_ICMS_SUBST, g.VL_ICMS_SUBST::numeric(18,2) AS VL_ICMS_SUBST,
  g.AL_ICMS::numeric(18,2) AS AL_ICMS,
  COALESCE(s.CD_SINTEGRA, (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA)) AS CD_MODELO,
  NULL::integer AS CD_OPERACAO,
  NULL::integer AS CD_ORIGEM,
  g.DS_CFOP,
  COALESCE(b.NR_SERIE_NF, s.NR_SERIE_DANFE) AS DS_SERIE,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_UF,
  b.DT_EMISSAO AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_IE,
  0::numeric(18,2) AS VL_ISENTAS_ICMS,
  0::numeric(18,2) AS VL_OUTRAS_ICMS,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_51,
  NULL::boolean AS X_REGISTRO_53,
  NULL::boolean AS X_REGISTRO_54
FROM (SELECT n.*, n.VL_TOTAL - COALESCE((SELECT SUM(s.VL_TOTAL - COALESCE(s.VL_DESCONTO_ITEM, 0)) FROM TBL_NOTAS_FATURAMENTO_SERVICOS s WHERE s.CD_LANCAMENTO = n.CD_LANCAMENTO), 0) AS VL_MERCADORIAS
  FROM TBL_NOTAS_FATURAMENTO n) b
JOIN (SELECT CD_LANCAMENTO, DS_CFOP, COALESCE(AL_ICMS, 0) AS AL_ICMS, SUM(COALESCE(VL_TOTAL, 0)) AS VL_PRODUTOS,
    SUM(COALESCE(VL_TOTAL, 0) - COALESCE(VL_DESCONTO_ITEM, 0) - COALESCE(VL_DESCONTO_RATEADO, 0) + COALESCE(VL_IPI, 0) + COALESCE(VL_ICMS_SUBST, 0) + COALESCE(VL_FRETE, 0) + COALESCE(VL_SEGURO, 0) + COALESCE(VL_OUTRAS, 0)) AS VL_ITENS,
    SUM(COALESCE(VL_BASE_ICMS, 0)) AS VL_BASE_ICMS, SUM(COALESCE(VL_ICMS, 0)) AS VL_ICMS, SUM(COALESCE(VL_IPI, 0)) AS VL_IPI,
    SUM(COALESCE(VL_BASE_ICMS_SUBST, 0)) AS VL_BASE_ICMS_SUBST, SUM(COALESCE(VL_ICMS_SUBST, 0)) AS VL_ICMS_SUBST
  FROM TBL_NOTAS_FATURAMENTO_ITENS GROUP BY CD_LANCAMENTO, DS_CFOP, COALESCE(AL_ICMS, 0)) g ON g.CD_LANCAMENTO = b.CD_LANCAMENTO
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF
WHERE b.CD_STATUS = 2
WINDOW w AS (PARTITION BY b.CD_LANCAMENTO), c AS (w ORDER BY g.DS_CFOP, g.AL_ICMS ROWS UNBOUNDED PRECEDING);
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_50_VENDAS_CANCELADAS AS SELECT b.CD_EMPRESA, b.CD_FILIAL, b.NR_DOCUMENTO,
  COALESCE(ROUND(b.VL_MERCADORIAS * SUM(g.VL_ITENS) OVER c / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2) - ROUND(b.VL_MERCADORIAS * (SUM(g.VL_ITENS) OVER c - g.VL_ITENS) / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2), g.VL_ITENS)::numeric(18,2) AS VL_TOTAL, g.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  g.VL_ICMS::numeric(18,2) AS VL_ICMS, g.VL_PRODUTOS::numeric(18,2) AS VL_PRODUTOS, g.VL_IPI::numeric(18,2) AS VL_IPI,
  g.AL_ICMS::numeric(18,2) AS AL_ICMS,
  COALESCE(s.CD_SINTEGRA, (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA)) AS CD_MODELO,
  NULL::integer AS CD_ORIGEM,
  g.DS_CFOP,
  COALESCE(b.NR_SERIE_NF, s.NR_SERIE_DANFE) AS DS_SERIE,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_UF,
  b.DT_EMISSAO AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_IE,
  0::numeric(18,2) AS VL_ISENTAS_ICMS,
  0::numeric(18,2) AS VL_OUTRAS_ICMS,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_51
FROM (SELECT n.*, n.VL_TOTAL - COALESCE((SELECT SUM(s.VL_TOTAL - COALESCE(s.VL_DESCONTO_ITEM, 0)) FROM TBL_NOTAS_FATURAMENTO_SERVICOS s WHERE s.CD_LANCAMENTO = n.CD_LANCAMENTO), 0) AS VL_MERCADORIAS
  FROM TBL_NOTAS_FATURAMENTO n) b
JOIN (SELECT CD_LANCAMENTO, DS_CFOP, COALESCE(AL_ICMS, 0) AS AL_ICMS, SUM(COALESCE(VL_TOTAL, 0)) AS VL_PRODUTOS,
    SUM(COALESCE(VL_TOTAL, 0) - COALESCE(VL_DESCONTO_ITEM, 0) - COALESCE(VL_DESCONTO_RATEADO, 0) + COALESCE(VL_IPI, 0) + COALESCE(VL_ICMS_SUBST, 0) + COALESCE(VL_FRETE, 0) + COALESCE(VL_SEGURO, 0) + COALESCE(VL_OUTRAS, 0)) AS VL_ITENS,
    SUM(COALESCE(VL_BASE_ICMS, 0)) AS VL_BASE_ICMS, SUM(COALESCE(VL_ICMS, 0)) AS VL_ICMS, SUM(COALESCE(VL_IPI, 0)) AS VL_IPI,
    SUM(COALESCE(VL_BASE_ICMS_SUBST, 0)) AS VL_BASE_ICMS_SUBST, SUM(COALESCE(VL_ICMS_SUBST, 0)) AS VL_ICMS_SUBST
  FROM TBL_NOTAS_FATURAMENTO_ITENS GROUP BY CD_LANCAMENTO, DS_CFOP, COALESCE(AL_ICMS, 0)) g ON g.CD_LANCAMENTO = b.CD_LANCAMENTO
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF
WHERE b.CD_STATUS = 4
WINDOW w AS (PARTITION BY b.CD_LANCAMENTO), c AS (w ORDER BY g.DS_CFOP, g.AL_ICMS ROWS UNBOUNDED PRECEDING);
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_54_VENDAS AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, b.CD_LANCAMENTO, b.CD_ITEM, b.CD_MATERIAL, b.DS_MATERIAL, b.NR_QUANTIDADE, b.DS_CFOP,
  COALESCE(b.DS_SITTRIBUTARIA, (SELECT c.DS_SITTRIBUTARIA FROM TBL_CME c WHERE c.CD_CME = b.CD_CME)) AS DS_SITTRIBUTARIA,
  b.VL_TOTAL, COALESCE(b.VL_DESCONTO, b.VL_DESCONTO_ITEM, 0) + COALESCE(b.VL_DESCONTO_RATEADO, 0) AS VL_DESCONTO, b.VL_BASE_ICMS, b.VL_ICMS, b.AL_ICMS,
  COALESCE(b.VL_BASE_ICMS_SUBST, 0)::numeric(18,2) AS VL_BASE_ICMS_SUBST, COALESCE(b.VL_ICMS_SUBST, 0)::numeric(18,2) AS VL_ICMS_SUBST, COALESCE(b.VL_IPI, 0) AS VL_IPI,
  h.NR_DOCUMENTO, h.DT_EMISSAO AS DT_MOVIMENTO, COALESCE(h.NR_SERIE_NF, s.NR_SERIE_DANFE) AS DS_SERIE,
  COALESCE(s.CD_SINTEGRA, (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = h.CD_EMPRESA)) AS CD_MODELO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = h.CD_CLIENTE) AS NR_CPFCNPJ
FROM TBL_NOTAS_FATURAMENTO_ITENS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_EMPRESA = h.CD_EMPRESA AND s.CD_FILIAL = h.CD_FILIAL AND s.CD_SERIE = h.CD_SERIE_NF
WHERE h.CD_STATUS = 2;
-- Sintegra's records 50 and 54 of the other notes frm_Outras_Notas saves: the note's entity (CD_ENTIDADE) and its
-- items' discount (VL_DESCONTO_ITEM, and their share of the note's, VL_DESCONTO_RATEADO); a 50 for each CFOP and rate, as the sales'; the
-- operation (1 entry, 2 exit) that of the note's document type (CD_TIPODOCUMENTO, which the window writes), else its own.
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS AS SELECT b.CD_EMPRESA, b.CD_FILIAL, b.NR_DOCUMENTO,
  COALESCE(ROUND(b.VL_TOTAL * SUM(g.VL_ITENS) OVER c / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2) - ROUND(b.VL_TOTAL * (SUM(g.VL_ITENS) OVER c - g.VL_ITENS) / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2), g.VL_ITENS)::numeric(18,2) AS VL_TOTAL, g.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  g.VL_ICMS::numeric(18,2) AS VL_ICMS, g.VL_PRODUTOS::numeric(18,2) AS VL_PRODUTOS, g.VL_IPI::numeric(18,2) AS VL_IPI,
  g.VL_BASE_ICMS_SUBST::numeric(18,2) AS VL_BASE_ICMS_SUBST, g.VL_ICMS_SUBST::numeric(18,2) AS VL_ICMS_SUBST,
  g.AL_ICMS::numeric(18,2) AS AL_ICMS,
  COALESCE((SELECT s.CD_SINTEGRA FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF), (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA)) AS CD_MODELO,
  COALESCE((SELECT t.CD_OPERACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), b.NR_OPERACAO) AS CD_OPERACAO,
  (SELECT l.CD_ORIGEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_ORIGEM,
  g.DS_CFOP,
  (SELECT s.NR_SERIE_DANFE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF) AS DS_SERIE,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_UF,
  b.DT_LANCAMENTO AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_CPFCNPJ,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_IE,
  0::numeric(18,2) AS VL_ISENTAS_ICMS,
  0::numeric(18,2) AS VL_OUTRAS_ICMS,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_51,
  NULL::boolean AS X_REGISTRO_53,
  NULL::boolean AS X_REGISTRO_54
FROM TBL_NOTAS_EMITIDAS b
JOIN (SELECT CD_NOTA, DS_CFOP, COALESCE(AL_ICMS, 0) AS AL_ICMS, SUM(COALESCE(VL_TOTAL, 0)) AS VL_PRODUTOS,
    SUM(COALESCE(VL_TOTAL, 0) - COALESCE(VL_DESCONTO_ITEM, 0) - COALESCE(VL_DESCONTO_RATEADO, 0) + COALESCE(VL_IPI, 0) + COALESCE(VL_ICMS_SUBST, 0) + COALESCE(VL_FRETE, 0) + COALESCE(VL_SEGURO, 0) + COALESCE(VL_OUTRAS, 0)) AS VL_ITENS,
    SUM(COALESCE(VL_BASE_ICMS, 0)) AS VL_BASE_ICMS, SUM(COALESCE(VL_ICMS, 0)) AS VL_ICMS, SUM(COALESCE(VL_IPI, 0)) AS VL_IPI,
    SUM(COALESCE(VL_BASE_ICMS_SUBST, 0)) AS VL_BASE_ICMS_SUBST, SUM(COALESCE(VL_ICMS_SUBST, 0)) AS VL_ICMS_SUBST
  FROM TBL_NOTAS_EMITIDAS_ITENS GROUP BY CD_NOTA, DS_CFOP, COALESCE(AL_ICMS, 0)) g ON g.CD_NOTA = b.CD_NOTA
WHERE b.CD_STATUS = 2
WINDOW w AS (PARTITION BY b.CD_NOTA), c AS (w ORDER BY g.DS_CFOP, g.AL_ICMS ROWS UNBOUNDED PRECEDING);
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_50_NOTAS_EMITIDAS_CANCELADAS AS SELECT b.CD_EMPRESA, b.CD_FILIAL, b.NR_DOCUMENTO,
  COALESCE(ROUND(b.VL_TOTAL * SUM(g.VL_ITENS) OVER c / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2) - ROUND(b.VL_TOTAL * (SUM(g.VL_ITENS) OVER c - g.VL_ITENS) / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2), g.VL_ITENS)::numeric(18,2) AS VL_TOTAL, g.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  g.VL_ICMS::numeric(18,2) AS VL_ICMS, g.VL_PRODUTOS::numeric(18,2) AS VL_PRODUTOS, g.VL_IPI::numeric(18,2) AS VL_IPI,
  g.AL_ICMS::numeric(18,2) AS AL_ICMS,
  COALESCE((SELECT s.CD_SINTEGRA FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF), (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA)) AS CD_MODELO,
  COALESCE((SELECT t.CD_OPERACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = b.CD_TIPODOCUMENTO), b.NR_OPERACAO) AS CD_OPERACAO,
  (SELECT l.CD_ORIGEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_ORIGEM,
  g.DS_CFOP,
  (SELECT s.NR_SERIE_DANFE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL AND s.CD_SERIE = b.CD_SERIE_NF) AS DS_SERIE,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_UF,
  b.DT_LANCAMENTO AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_CPFCNPJ,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_IE,
  0::numeric(18,2) AS VL_ISENTAS_ICMS,
  0::numeric(18,2) AS VL_OUTRAS_ICMS,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_51
FROM TBL_NOTAS_EMITIDAS b
JOIN (SELECT CD_NOTA, DS_CFOP, COALESCE(AL_ICMS, 0) AS AL_ICMS, SUM(COALESCE(VL_TOTAL, 0)) AS VL_PRODUTOS,
    SUM(COALESCE(VL_TOTAL, 0) - COALESCE(VL_DESCONTO_ITEM, 0) - COALESCE(VL_DESCONTO_RATEADO, 0) + COALESCE(VL_IPI, 0) + COALESCE(VL_ICMS_SUBST, 0) + COALESCE(VL_FRETE, 0) + COALESCE(VL_SEGURO, 0) + COALESCE(VL_OUTRAS, 0)) AS VL_ITENS,
    SUM(COALESCE(VL_BASE_ICMS, 0)) AS VL_BASE_ICMS, SUM(COALESCE(VL_ICMS, 0)) AS VL_ICMS, SUM(COALESCE(VL_IPI, 0)) AS VL_IPI,
    SUM(COALESCE(VL_BASE_ICMS_SUBST, 0)) AS VL_BASE_ICMS_SUBST, SUM(COALESCE(VL_ICMS_SUBST, 0)) AS VL_ICMS_SUBST
  FROM TBL_NOTAS_EMITIDAS_ITENS GROUP BY CD_NOTA, DS_CFOP, COALESCE(AL_ICMS, 0)) g ON g.CD_NOTA = b.CD_NOTA
WHERE b.CD_STATUS = 4
WINDOW w AS (PARTITION BY b.CD_NOTA), c AS (w ORDER BY g.DS_CFOP, g.AL_ICMS ROWS UNBOUNDED PRECEDING);
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_54_NOTAS_EMITIDAS AS SELECT b.CD_ITEM, b.CD_MATERIAL, b.DS_MATERIAL, b.DS_SITTRIBUTARIA, b.NR_QUANTIDADE, b.DS_CFOP,
  b.VL_TOTAL, b.VL_PRODUTOS, COALESCE(b.VL_DESCONTO, b.VL_DESCONTO_ITEM, 0) + COALESCE(b.VL_DESCONTO_RATEADO, 0) AS VL_DESCONTO, b.VL_BASE_ICMS, b.VL_ICMS, b.AL_ICMS, b.VL_BASE_ICMS_SUBST, b.VL_ICMS_SUBST, b.VL_IPI,
  h.CD_CARTEIRA,
  h.CD_CEREAIS,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_EMPRESA,
  h.CD_ENTIDADE,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_NOTA_ENTRADA_IMPORTADA,
  h.CD_NOTA_FATURAMENTO_IMPORTADA,
  h.CD_NOTA_FATURAMENTO_VENDA_ORDEM,
  h.CD_NOTA_IMPORTADA,
  h.CD_ORDEM_SERVICO,
  h.CD_ORIGEM_DADOS,
  h.CD_SERIE_NF,
  h.CD_SINTEGRA,
  h.CD_SOLICITACAO,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFE_RETORNO,
  h.CD_TIPODOCUMENTO,
  h.CD_TOMADOR_FRETE,
  h.CD_TRANSPORTADOR,
  h.CD_TRANSPORTADOR_REDESPACHO,
  h.CD_VEICULO,
  h.DS_DIGEST_VALUE_NFE,
  h.DS_ESPECIE,
  h.DS_LOCAL_EMBARQUE_EXPORTACAO,
  h.DS_MARCA,
  h.DS_MOTIVO_CANCELAMENTO,
  h.DS_OBS,
  h.DS_STATUS_RETORNO_NFE,
  h.DS_UF_EMBARQUE_EXPORTACAO,
  h.DS_VERSAO_NFE,
  h.DT_DISTRATO,
  h.DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_PROTOCOLO_NFE,
  h.DT_SAIDA,
  h.HR_SAIDA,
  h.NR_AMBIENTE_NFE,
  h.NR_CHAVE_NFE,
  h.NR_COMPOE_CHAVE_NFE,
  h.NR_DESTINO_OPERACAO,
  h.NR_DOCUMENTO,
  h.NR_FINALIDADE_NFE,
  h.NR_IE_ST,
  h.NR_IND_PRES,
  h.NR_ITENS,
  h.NR_LOTE_NFE,
  h.NR_NSU,
  h.NR_OPERACAO,
  h.NR_ORDEM_COMPRA,
  h.NR_PARCELAS,
  h.NR_PESO_BRUTO,
  h.NR_PESO_LIQUIDO,
  h.NR_PLACA,
  h.NR_PROTOCOLO_NFE,
  h.NR_RECIBO_NFE,
  h.NR_TIPO_NFE,
  h.VL_COFINS_TOTAL_NF,
  h.VL_DESCONTO_ITENS,
  h.VL_FRETEAP,
  h.VL_FRETE_FOB,
  h.VL_FUNRURAL,
  h.VL_ICMS_TOTAL_FCP_UF_DEST,
  h.VL_ICMS_TOTAL_UF_DEST,
  h.VL_ICMS_TOTAL_UF_REMET,
  h.VL_II,
  h.VL_II_TOTAL_NF,
  h.VL_MATERIAIS,
  h.VL_OUTRAS_ADICAO,
  h.VL_PIS_TOTAL_NF,
  h.VL_TOTAL_ADICIONAL_RATEAR,
  h.X_CONFERIDO,
  h.X_ESTOQUE_FUTURO,
  h.X_GRAVOU_XML_FTP,
  NULL::integer AS CD_IMPRESSORA,
  COALESCE((SELECT s.CD_SINTEGRA FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = h.CD_EMPRESA AND s.CD_FILIAL = h.CD_FILIAL AND s.CD_SERIE = h.CD_SERIE_NF), (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = h.CD_EMPRESA)) AS CD_MODELO,
  COALESCE((SELECT t.CD_OPERACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = h.CD_TIPODOCUMENTO), h.NR_OPERACAO) AS CD_OPERACAO,
  (SELECT l.CD_ORIGEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_ORIGEM,
  (SELECT s.NR_SERIE_DANFE FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s WHERE s.CD_EMPRESA = h.CD_EMPRESA AND s.CD_FILIAL = h.CD_FILIAL AND s.CD_SERIE = h.CD_SERIE_NF) AS DS_SERIE,
  h.DT_LANCAMENTO AS DT_MOVIMENTO,
  NULL::numeric(18,4) AS NR_ALIQUOTA,
  NULL::integer AS NR_CONTADOR_REDUCAO_Z,
  NULL::integer AS NR_CONTADOR_REINICIO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = h.CD_ENTIDADE) AS NR_CPFCNPJ,
  NULL::integer AS NR_DOCUMENTO_FINAL,
  NULL::integer AS NR_DOCUMENTO_INICIAL,
  NULL::integer AS NR_EQUIPAMENTO,
  NULL::varchar AS NR_SERIE,
  NULL::numeric(18,4) AS VL_ACUMULADO,
  NULL::numeric(18,4) AS VL_TOTAL_BRUTO,
  NULL::numeric(18,4) AS VL_TOTAL_GERAL,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_60
FROM TBL_NOTAS_EMITIDAS_ITENS b JOIN TBL_NOTAS_EMITIDAS h ON h.CD_NOTA = b.CD_NOTA
WHERE h.CD_STATUS = 2;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_50_COMPRAS AS SELECT b.CD_EMPRESA, b.CD_FILIAL, b.NR_DOCUMENTO,
  COALESCE(ROUND(b.VL_TOTAL * SUM(g.VL_ITENS) OVER c / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2) - ROUND(b.VL_TOTAL * (SUM(g.VL_ITENS) OVER c - g.VL_ITENS) / NULLIF(SUM(g.VL_ITENS) OVER w, 0), 2), g.VL_ITENS)::numeric(18,2) AS VL_TOTAL, g.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  b.DS_SERIE,
  g.AL_ICMS::numeric(18,2) AS AL_ICMS,
  b.CD_SINTEGRA AS CD_MODELO,
  1 AS CD_OPERACAO,
  NULL::integer AS CD_ORIGEM,
  g.DS_CFOP,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS DS_UF,
  b.DT_ENTRADA AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS NR_CPFCNPJ,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS NR_IE,
  g.VL_ICMS::numeric(18,2) AS VL_ICMS,
  g.VL_BASE_ICMS_SUBST::numeric(18,2) AS VL_BASE_ICMS_SUBST, g.VL_ICMS_SUBST::numeric(18,2) AS VL_ICMS_SUBST,
  g.VL_IPI::numeric(18,2) AS VL_IPI,
  0::numeric(18,2) AS VL_ISENTAS_ICMS,
  0::numeric(18,2) AS VL_OUTRAS_ICMS,
  g.VL_PRODUTOS::numeric(18,2) AS VL_PRODUTOS,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_51,
  NULL::boolean AS X_REGISTRO_53,
  NULL::boolean AS X_REGISTRO_54
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA b
JOIN (SELECT CD_ENTRADA, DS_CFOP, COALESCE(AL_ICMS, 0) AS AL_ICMS, SUM(COALESCE(VL_TOTAL, 0)) AS VL_PRODUTOS,
    SUM(COALESCE(VL_TOTAL, 0) + COALESCE(VL_IPI, 0) + COALESCE(VL_ICMS_SUBST, 0)) AS VL_ITENS,
    SUM(COALESCE(VL_BASE_ICMS, 0)) AS VL_BASE_ICMS, SUM(COALESCE(VL_ICMS, 0)) AS VL_ICMS, SUM(COALESCE(VL_IPI, 0)) AS VL_IPI,
    SUM(COALESCE(VL_BASE_ICMS_SUBST, 0)) AS VL_BASE_ICMS_SUBST, SUM(COALESCE(VL_ICMS_SUBST, 0)) AS VL_ICMS_SUBST
  FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS GROUP BY CD_ENTRADA, DS_CFOP, COALESCE(AL_ICMS, 0)) g ON g.CD_ENTRADA = b.CD_ENTRADA
WHERE COALESCE(b.CD_SINTEGRA, 0) NOT IN (7, 8, 9, 10, 11, 26, 27, 57) -- the transport documents are record 70
  AND b.CD_STATUS = 2 -- closed purchases, as SPED takes them
WINDOW w AS (PARTITION BY b.CD_ENTRADA), c AS (w ORDER BY g.DS_CFOP, g.AL_ICMS ROWS UNBOUNDED PRECEDING);
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_70_COMPRAS AS SELECT b.*,
  (SELECT MIN(i.DS_CFOP) FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i WHERE i.CD_ENTRADA = b.CD_ENTRADA) AS DS_CFOP,
  (SELECT c.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS DS_UF_FORNECEDOR,
  NULL::varchar AS DS_UF_REMETENTE,
  b.DT_ENTRADA AS DT_MOVIMENTO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS NR_CPFCNPJ_FORNECEDOR,
  NULL::varchar AS NR_CPFCNPJ_REMETENTE,
  (SELECT l.NR_IE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_FORNECEDOR) AS NR_IE_FORNECEDOR,
  NULL::varchar AS NR_IE_REMETENTE,
  b.DS_SERIE AS NR_SERIE,
  COALESCE((SELECT SUM(i.VL_ICMS) FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i WHERE i.CD_ENTRADA = b.CD_ENTRADA), 0)::numeric(18,4) AS VL_ICMS,
  0::numeric(18,4) AS VL_ISENTAS_ICMS,
  0::numeric(18,4) AS VL_OUTRAS_ICMS,
  NULL::boolean AS X_REGISTRO_70
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA b
WHERE b.CD_SINTEGRA IN (7, 8, 9, 10, 11, 26, 27, 57); -- the transport documents' models
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_54_COMPRAS AS SELECT b.CD_ID, b.AL_COFINS, b.AL_ICMS::numeric(18,2) AS AL_ICMS, b.AL_ICMS_SUBST, b.AL_IPI,
  b.AL_MARGEM_SUBST, b.AL_PIS, b.CD_ALMOXARIFADO, b.CD_CME, b.CD_ENTRADA, b.CD_ITEM, b.CD_LOTE,
  b.CD_MATERIAL, b.CD_SITTRIBUTARIA, b.CD_USUARIO, b.CD_USUARIOAT, b.DS_CFOP, b.DS_CME, b.DS_MATERIAL,
  b.DS_UNIDADE, b.DT_ATUALIZACAO, b.NR_QUANTIDADE, b.PR_REDUCAO, b.PR_REDUCAO_ST,
  b.VL_BASE_ICMS::numeric(18,2) AS VL_BASE_ICMS,
  b.VL_BASE_ICMS_SUBST::numeric(18,2) AS VL_BASE_ICMS_SUBST, b.VL_BASE_IPI, b.VL_CUSTO_COMPRA,
  b.VL_CUSTO_FINAL, b.VL_DESCONTO, b.VL_DESCONTO_RATEADO, b.VL_FRETE, b.VL_FRETENF, b.VL_ICMS,
  b.VL_ICMS_SUBST, b.VL_IPI, b.VL_OUTRAS, b.VL_OUTROS, b.VL_SEGURO, b.VL_TOTAL, b.VL_UNITARIO,
  h.CD_CARTEIRA,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CODIGO,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_LANCAMENTO,
  h.CD_NOTA,
  h.CD_NOTA_EMITIDA,
  h.CD_NOTA_ENTRADA_IMPORTADA,
  h.CD_ORIGEM_DADOS,
  h.CD_SINTEGRA,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_TRANSPORTADOR,
  h.DS_ESPECIE,
  h.DS_OBS,
  h.DS_ORIGEM,
  h.DS_SERIE,
  h.DS_SUBSERIE,
  h.DT_EMISSAO,
  h.DT_ENTRADA,
  h.NR_CHAVE_NFE,
  h.NR_DOCUMENTO,
  h.NR_SERIE_DANFE,
  h.VL_COFINS,
  h.VL_MATERIAIS,
  h.VL_PIS,
  NULL::integer AS CD_IMPRESSORA,
  h.CD_SINTEGRA AS CD_MODELO,
  1 AS CD_OPERACAO,
  (SELECT l.CD_ORIGEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_ORIGEM,
  b.CD_SITTRIBUTARIA AS DS_SITTRIBUTARIA,
  h.DT_ENTRADA AS DT_MOVIMENTO,
  NULL::integer AS NR_CONTADOR_REDUCAO_Z,
  NULL::integer AS NR_CONTADOR_REINICIO,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = h.CD_FORNECEDOR) AS NR_CPFCNPJ,
  NULL::integer AS NR_DOCUMENTO_FINAL,
  NULL::integer AS NR_DOCUMENTO_INICIAL,
  NULL::integer AS NR_EQUIPAMENTO,
  NULL::varchar AS NR_SERIE,
  NULL::numeric(18,4) AS VL_PRODUTOS,
  NULL::numeric(18,4) AS VL_TOTAL_BRUTO,
  NULL::numeric(18,4) AS VL_TOTAL_GERAL,
  0 AS X_CONTRA_NOTA_PRODUTOR,
  NULL::boolean AS X_REGISTRO_60
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS b JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA h ON h.CD_ENTRADA = b.CD_ENTRADA
WHERE COALESCE(h.CD_SINTEGRA, 0) NOT IN (7, 8, 9, 10, 11, 26, 27, 57) AND h.CD_STATUS = 2;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_PDV_ITENS AS SELECT b.*,
  h.CD_CARTEIRA,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_CONVENIO,
  h.CD_DAV,
  h.CD_DAV_OS,
  h.CD_EMPRESA,
  h.CD_ENTIDADE_AUTORIZADA,
  h.CD_ENTIDADE_COMPRADORA,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FRETE,
  h.CD_IMPRESSORA,
  h.CD_INDICADOR_PRESENCA,
  h.CD_LANCAMENTO,
  h.CD_ORDEM,
  h.CD_PRE_VENDA,
  h.CD_REDUCAO_Z,
  h.CD_SERIE_NF,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFE_RETORNO,
  h.CD_STATUS_PDV_STANDALONE,
  h.CD_TRANSPORTADOR,
  h.CD_USUARIO_AUTORIZOU_DESCONTO,
  h.CD_USUARIO_CANCELOU,
  h.COD_LANCAMENTO,
  h.DS_CHAVE_CONSULTA_SAT,
  h.DS_ENDERECO_ENTIDADE_PDV,
  h.DS_ENTIDADE_PDV,
  h.DS_MD5,
  h.DS_OBS,
  h.DS_QRCODE_SAT,
  h.DS_STATUS_RETORNO_NFE,
  h.DT_CUPOM_FISCAL,
  h.DT_CUPOM_FISCAL AS DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_PROTOCOLO_NFE,
  h.HR_CUPOM_FISCAL,
  h.HR_LANCAMENTO,
  h.IM_XML,
  h.NR_ALIQUOTA_TRIBUTOS_NF,
  h.NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_IMPORTADO_FEDERAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL,
  h.NR_AMBIENTE_NFE,
  h.NR_CAIXA,
  h.NR_CHAVE_NFE,
  h.NR_CPFCNPJ,
  h.NR_DOCUMENTO,
  h.NR_ITENS,
  h.NR_NOTA_EMITIDA_MANUAL,
  h.NR_NSU,
  h.NR_SESSAO_MFE,
  h.NR_TIPO_NFE,
  h.VL_ACRESCIMO,
  h.VL_FRETE,
  h.VL_MATERIAIS,
  h.VL_TOTAL_CUPOM,
  h.VL_TRIBUTOS_NF_ESTADUAL,
  h.VL_TRIBUTOS_NF_FEDERAL,
  h.VL_TRIBUTOS_NF_IMPORTADO_FEDERAL,
  h.VL_TRIBUTOS_NF_MUNICIPAL,
  h.VL_TROCO,
  h.X_ACRESCIMO,
  h.X_CUPOM_CONTINGENCIA,
  h.X_DESCONTO,
  h.X_INFORMOU_CPFCNPJ_CUPOM,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::varchar AS DS_UNIDADE_CONVERSAO_ABREVIATURA,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_PDV_ITENS b JOIN TBL_PDV h ON h.CD_PDV = b.CD_PDV;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_PDV_ITENS_MODELO_65 AS SELECT b.*,
  h.CD_CARTEIRA,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_CONVENIO,
  h.CD_DAV,
  h.CD_DAV_OS,
  h.CD_EMPRESA,
  h.CD_ENTIDADE_AUTORIZADA,
  h.CD_ENTIDADE_COMPRADORA,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FRETE,
  h.CD_IMPRESSORA,
  h.CD_INDICADOR_PRESENCA,
  h.CD_LANCAMENTO,
  h.CD_ORDEM,
  h.CD_PRE_VENDA,
  h.CD_REDUCAO_Z,
  h.CD_SERIE_NF,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFE_RETORNO,
  h.CD_STATUS_PDV_STANDALONE,
  h.CD_TRANSPORTADOR,
  h.CD_USUARIO_AUTORIZOU_DESCONTO,
  h.CD_USUARIO_CANCELOU,
  h.COD_LANCAMENTO,
  h.DS_CHAVE_CONSULTA_SAT,
  h.DS_ENDERECO_ENTIDADE_PDV,
  h.DS_ENTIDADE_PDV,
  h.DS_MD5,
  h.DS_OBS,
  h.DS_QRCODE_SAT,
  h.DS_STATUS_RETORNO_NFE,
  h.DT_CUPOM_FISCAL,
  h.DT_CUPOM_FISCAL AS DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_PROTOCOLO_NFE,
  h.HR_CUPOM_FISCAL,
  h.HR_LANCAMENTO,
  h.IM_XML,
  h.NR_ALIQUOTA_TRIBUTOS_NF,
  h.NR_ALIQUOTA_TRIBUTOS_NF_ESTADUAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_FEDERAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_IMPORTADO_FEDERAL,
  h.NR_ALIQUOTA_TRIBUTOS_NF_MUNICIPAL,
  h.NR_AMBIENTE_NFE,
  h.NR_CAIXA,
  h.NR_CHAVE_NFE,
  h.NR_CPFCNPJ,
  h.NR_DOCUMENTO,
  h.NR_ITENS,
  h.NR_NOTA_EMITIDA_MANUAL,
  h.NR_NSU,
  h.NR_SESSAO_MFE,
  h.NR_TIPO_NFE,
  h.VL_ACRESCIMO,
  h.VL_FRETE,
  h.VL_MATERIAIS,
  h.VL_TOTAL_CUPOM,
  h.VL_TRIBUTOS_NF_ESTADUAL,
  h.VL_TRIBUTOS_NF_FEDERAL,
  h.VL_TRIBUTOS_NF_IMPORTADO_FEDERAL,
  h.VL_TRIBUTOS_NF_MUNICIPAL,
  h.VL_TROCO,
  h.X_ACRESCIMO,
  h.X_CUPOM_CONTINGENCIA,
  h.X_DESCONTO,
  h.X_INFORMOU_CPFCNPJ_CUPOM,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::varchar AS DS_UNIDADE_CONVERSAO_ABREVIATURA,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_PDV_ITENS b JOIN TBL_PDV h ON h.CD_PDV = b.CD_PDV;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS AS SELECT b.*,
  h.CD_CARTEIRA,
  h.CD_CEREAIS,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_CODIGO,
  h.CD_CONVENIO,
  h.CD_ENTIDADE_AUTORIZADA,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_MENSAGEM,
  h.CD_MOEDA,
  h.CD_MUNICIPIO_SERVICO,
  h.CD_NOTA_FATURAMENTO_IMPORTADA,
  h.CD_ORCAMENTO,
  h.CD_ORCAMENTOS_IMPORTADOS,
  h.CD_ORDEM_SERVICO,
  h.CD_ORDENS_SERVICO_IMPORTADOS,
  h.CD_ORIGEM_DADOS,
  h.CD_PEDIDO,
  h.CD_PRE_VENDA,
  h.CD_PRE_VENDAS_IMPORTADAS,
  h.CD_SERIE,
  h.CD_SERIE_NF,
  h.CD_SINTEGRA,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFSE,
  h.CD_TOMADOR_FRETE,
  h.CD_TRANSPORTADOR,
  h.CD_TRANSPORTADOR_REDESPACHO,
  h.CD_VEICULO,
  h.DS_ESPECIE,
  h.DS_LOCAL_EMBARQUE_EXPORTACAO,
  h.DS_MARCA,
  h.DS_MOTIVO_CANCELAMENTO,
  h.DS_OBS,
  h.DS_ORIGEM,
  h.DS_UF_EMBARQUE_EXPORTACAO,
  h.DS_VERIFICACAO_NFSE,
  h.DT_CANCELAMENTO_NFSE,
  h.DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_SAIDA,
  h.HR_SAIDA,
  h.NR_CHAVE_NFE,
  h.NR_DESTINO_OPERACAO,
  h.NR_DOCUMENTO,
  h.NR_FINALIDADE_NFE,
  h.NR_IE_ST,
  h.NR_IND_PRES,
  h.NR_ITENS,
  h.NR_LOTE_NFSE,
  h.NR_NSU,
  h.NR_NUMERO_NFSE,
  h.NR_ORDEM_COMPRA,
  h.NR_PARCELAS,
  h.NR_PESO_BRUTO,
  h.NR_PESO_LIQUIDO,
  h.NR_PLACA,
  h.NR_PROTOCOLO_NFSE,
  h.NR_RECIBO_NFE,
  h.NR_SERIE_NF,
  h.NR_TIPO_NFE,
  h.PR_DESCONTO_FINANCEIRO,
  h.VL_COTACAO,
  h.VL_DESCONTO_FINANCEIRO,
  h.VL_DESCONTO_ITENS,
  h.VL_DESCONTO_PIS_COFINS,
  h.VL_DESCONTO_SERVICOS,
  h.VL_FRETE_FOB,
  h.VL_ICMS_TOTAL_FCP_UF_DEST,
  h.VL_ICMS_TOTAL_UF_DEST,
  h.VL_ICMS_TOTAL_UF_REMET,
  h.VL_IMPOSTO_RETIDO_PRODUTOS,
  h.VL_IMPOSTO_RETIDO_SERVICOS,
  h.VL_MATERIAIS,
  h.VL_MATERIAIS_CONTRATO,
  h.VL_RETENCOES,
  h.VL_RETENCOES_PRODUTOS,
  h.VL_SERVICOS,
  h.X_CANCELAMENTO_NFSE,
  h.X_GRAVOU_XML_FTP,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS CD_MODELO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::varchar AS DS_UNIDADE_CONVERSAO,
  NULL::varchar AS DS_UNIDADE_CONVERSAO_ABREVIATURA,
  NULL::numeric(18,4) AS NR_FATOR_CONVERSAO,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_NOTAS_FATURAMENTO_ITENS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_SERVICOS AS SELECT b.*,
  h.AL_CBS_REGULAR,
  h.AL_IBS_ESTADUAL_REGULAR,
  h.AL_IBS_MUNICIPAL_REGULAR,
  h.CD_CARTEIRA,
  h.CD_CEREAIS,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_CODIGO,
  h.CD_CONVENIO,
  h.CD_EMPRESA,
  h.CD_ENTIDADE_AUTORIZADA,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_MENSAGEM,
  h.CD_MOEDA,
  h.CD_MUNICIPIO_SERVICO,
  h.CD_NOTA_FATURAMENTO_IMPORTADA,
  h.CD_ORCAMENTO,
  h.CD_ORCAMENTOS_IMPORTADOS,
  h.CD_ORDEM_SERVICO,
  h.CD_ORDENS_SERVICO_IMPORTADOS,
  h.CD_ORIGEM_DADOS,
  h.CD_PEDIDO,
  h.CD_PRE_VENDA,
  h.CD_PRE_VENDAS_IMPORTADAS,
  h.CD_SERIE,
  h.CD_SERIE_NF,
  h.CD_SINTEGRA,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFSE,
  h.CD_TABELA_PRECO,
  h.CD_TOMADOR_FRETE,
  h.CD_TRANSPORTADOR,
  h.CD_TRANSPORTADOR_REDESPACHO,
  h.CD_VEICULO,
  h.CD_VENDEDOR_INDICADOR,
  h.DS_ESPECIE,
  h.DS_LOCAL_EMBARQUE_EXPORTACAO,
  h.DS_MARCA,
  h.DS_MD5_INTEGRIDADE,
  h.DS_MOTIVO_CANCELAMENTO,
  h.DS_OBS,
  h.DS_ORIGEM,
  h.DS_UF_EMBARQUE_EXPORTACAO,
  h.DS_VERIFICACAO_NFSE,
  h.DT_CANCELAMENTO_NFSE,
  h.DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_SAIDA,
  h.HR_SAIDA,
  h.NR_CHAVE_NFE,
  h.NR_DESTINO_OPERACAO,
  h.NR_DOCUMENTO,
  h.NR_FINALIDADE_NFE,
  h.NR_IE_ST,
  h.NR_IND_PRES,
  h.NR_ITENS,
  h.NR_LOTE_NFSE,
  h.NR_NSU,
  h.NR_NUMERO_NFSE,
  h.NR_ORDEM_COMPRA,
  h.NR_PARCELAS,
  h.NR_PESO_BRUTO,
  h.NR_PESO_LIQUIDO,
  h.NR_PLACA,
  h.NR_PROTOCOLO_NFSE,
  h.NR_RECIBO_NFE,
  h.NR_SERIE_NF,
  h.NR_TIPO_NFE,
  h.PR_DESCONTO_FINANCEIRO,
  h.VL_BASE_ICMS,
  h.VL_BASE_ICMS_SUBST,
  h.VL_CBS_REGULAR,
  h.VL_COTACAO,
  h.VL_DESCONTO,
  h.VL_DESCONTO_FINANCEIRO,
  h.VL_DESCONTO_ITENS,
  h.VL_DESCONTO_PIS_COFINS,
  h.VL_DESCONTO_SERVICOS,
  h.VL_FRETE,
  h.VL_FRETE_FOB,
  h.VL_IBS_ESTADUAL_REGULAR,
  h.VL_IBS_MUNICIPAL_REGULAR,
  h.VL_ICMS,
  h.VL_ICMS_SUBST,
  h.VL_ICMS_TOTAL_FCP_UF_DEST,
  h.VL_ICMS_TOTAL_NF,
  h.VL_ICMS_TOTAL_UF_DEST,
  h.VL_ICMS_TOTAL_UF_REMET,
  h.VL_IMPOSTO_RETIDO_PRODUTOS,
  h.VL_IMPOSTO_RETIDO_SERVICOS,
  h.VL_IPI,
  h.VL_MATERIAIS,
  h.VL_MATERIAIS_CONTRATO,
  h.VL_OUTRAS,
  h.VL_PRE_EMPREGO,
  h.VL_PRODUTOS,
  h.VL_RETENCOES,
  h.VL_RETENCOES_PRODUTOS,
  h.VL_SEGURO,
  h.VL_SERVICOS,
  h.X_CANCELAMENTO_NFSE,
  h.X_GRAVOU_XML_FTP,
  NULL::numeric(18,4) AS AL_ICMS_DENTRO_UF,
  NULL::varchar AS CD_CEST,
  NULL::varchar AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  NULL::varchar AS CD_GENERO,
  NULL::varchar AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = h.CD_CLIENTE) AS CD_IMPORTACAO,
  NULL::integer AS CD_MATERIAL,
  NULL::varchar AS CD_NCM,
  NULL::varchar AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  NULL::varchar AS DS_MATERIAL,
  NULL::varchar AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_NOTAS_FATURAMENTO_SERVICOS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS AS SELECT b.*,
  h.CD_CARTEIRA,
  h.CD_CEREAIS,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CLIENTE,
  h.CD_EMPRESA,
  h.CD_ENTIDADE,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_NOTA_ENTRADA_IMPORTADA,
  h.CD_NOTA_FATURAMENTO_IMPORTADA,
  h.CD_NOTA_FATURAMENTO_VENDA_ORDEM,
  h.CD_NOTA_IMPORTADA,
  h.CD_ORDEM_SERVICO,
  h.CD_ORIGEM_DADOS,
  h.CD_SERIE_NF,
  h.CD_SINTEGRA,
  h.CD_SOLICITACAO,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_STATUS_NFE_RETORNO,
  h.CD_TIPODOCUMENTO,
  h.CD_TOMADOR_FRETE,
  h.CD_TRANSPORTADOR,
  h.CD_TRANSPORTADOR_REDESPACHO,
  h.CD_VEICULO,
  h.DS_DIGEST_VALUE_NFE,
  h.DS_ESPECIE,
  h.DS_LOCAL_EMBARQUE_EXPORTACAO,
  h.DS_MARCA,
  h.DS_MOTIVO_CANCELAMENTO,
  h.DS_OBS,
  h.DS_STATUS_RETORNO_NFE,
  h.DS_UF_EMBARQUE_EXPORTACAO,
  h.DS_VERSAO_NFE,
  h.DT_DISTRATO,
  h.DT_EMISSAO,
  h.DT_GERACAO_NSU,
  h.DT_LANCAMENTO,
  h.DT_PROTOCOLO_NFE,
  h.DT_SAIDA,
  h.HR_SAIDA,
  h.NR_AMBIENTE_NFE,
  h.NR_CHAVE_NFE,
  h.NR_COMPOE_CHAVE_NFE,
  h.NR_DESTINO_OPERACAO,
  h.NR_DOCUMENTO,
  h.NR_FINALIDADE_NFE,
  h.NR_IE_ST,
  h.NR_IND_PRES,
  h.NR_ITENS,
  h.NR_LOTE_NFE,
  h.NR_NSU,
  h.NR_OPERACAO,
  h.NR_ORDEM_COMPRA,
  h.NR_PARCELAS,
  h.NR_PESO_BRUTO,
  h.NR_PESO_LIQUIDO,
  h.NR_PLACA,
  h.NR_PROTOCOLO_NFE,
  h.NR_RECIBO_NFE,
  h.NR_TIPO_NFE,
  h.VL_COFINS_TOTAL_NF,
  h.VL_DESCONTO_ITENS,
  h.VL_FRETEAP,
  h.VL_FRETE_FOB,
  h.VL_FUNRURAL,
  h.VL_ICMS_TOTAL_FCP_UF_DEST,
  h.VL_ICMS_TOTAL_UF_DEST,
  h.VL_ICMS_TOTAL_UF_REMET,
  h.VL_II,
  h.VL_II_TOTAL_NF,
  h.VL_MATERIAIS,
  h.VL_OUTRAS_ADICAO,
  h.VL_PIS_TOTAL_NF,
  h.VL_TOTAL_ADICIONAL_RATEAR,
  h.X_CONFERIDO,
  h.X_ESTOQUE_FUTURO,
  h.X_GRAVOU_XML_FTP,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = h.CD_EMPRESA) AS CD_MODELO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::varchar AS DS_UNIDADE_CONVERSAO,
  NULL::varchar AS DS_UNIDADE_CONVERSAO_ABREVIATURA,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_NOTAS_EMITIDAS_ITENS b JOIN TBL_NOTAS_EMITIDAS h ON h.CD_NOTA = b.CD_NOTA;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS AS SELECT b.*,
  h.CD_CARTEIRA,
  h.CD_CHAVE_MIVORIO_TRIBUTARIO,
  h.CD_CODIGO,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_FORMA_PAGAMENTO,
  h.CD_FORNECEDOR,
  h.CD_FRETE,
  h.CD_LANCAMENTO,
  h.CD_NOTA,
  h.CD_NOTA_EMITIDA,
  h.CD_NOTA_ENTRADA_IMPORTADA,
  h.CD_ORIGEM_DADOS,
  h.CD_SINTEGRA,
  h.CD_STATUS,
  h.CD_STATUS_INTEGRACAO_MIVORIO,
  h.CD_TRANSPORTADOR,
  h.DS_ESPECIE,
  h.DS_OBS,
  h.DS_ORIGEM,
  h.DS_SERIE,
  h.DS_SUBSERIE,
  h.DT_EMISSAO,
  h.DT_ENTRADA,
  h.NR_CHAVE_NFE,
  h.NR_DOCUMENTO,
  h.NR_SERIE_DANFE,
  h.VL_COFINS,
  h.VL_MATERIAIS,
  h.VL_PIS,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = h.CD_EMPRESA) AS CD_MODELO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  NULL::varchar AS DS_CODIGO_NFCE,
  (SELECT l.DS_MATERIAL_NF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS DS_MATERIAL_NF,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::varchar AS DS_UNIDADE_CONVERSAO,
  NULL::varchar AS DS_UNIDADE_CONVERSAO_ABREVIATURA,
  NULL::numeric(18,4) AS NR_FATOR_CONVERSAO,
  NULL::boolean AS X_BLOCO_K,
  NULL::boolean AS X_C170_MODELO_55,
  NULL::boolean AS X_SERVICOS_C170
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS b JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA h ON h.CD_ENTRADA = b.CD_ENTRADA;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C195 AS SELECT b.*,
  NULL::numeric(18,4) AS AL_COMPLEMENTAR,
  (SELECT l.CD_FILIAL_MIVORIO FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS CD_FILIAL_MIVORIO,
  NULL::varchar AS CD_IDENTIFICACAO,
  NULL::integer AS CD_ITEM,
  NULL::integer AS CD_MATERIAL,
  NULL::varchar AS DS_CODIGO_AJUSTE_OPERACAO,
  NULL::varchar AS DS_DESCRICAO_COMPLEMENTAR,
  (SELECT l.DS_MENSAGEM FROM TBL_MENSAGENS l WHERE l.CD_MENSAGEM = b.CD_MENSAGEM) AS DS_MENSAGEM,
  NULL::numeric(18,4) AS VL_BASE_COMPLEMENTAR,
  NULL::numeric(18,4) AS VL_COMPLEMENTAR
FROM TBL_NOTAS_FATURAMENTO b;
-- A note's adjustments (C197): one row per complement the invoice wrote (its fiscal operation in CD_OPERACAO),
-- with the CFOP of the note's item of its product and, unless it has its own, that item's nature's
-- standard message (the note's messages, which the export writes to SPEDFIS0460 first) as its description.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C197 AS SELECT b.*,
  c.AL_COMPLEMENTAR,
  (SELECT l.CD_FILIAL_MIVORIO FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS CD_FILIAL_MIVORIO,
  NULL::varchar AS CD_IDENTIFICACAO,
  c.CD_ITEM,
  c.CD_MATERIAL,
  c.CD_OPERACAO AS CD_OPERACAO_FISCAL,
  i.DS_CFOP,
  NULL::varchar AS DS_CODIGO_AJUSTE_OPERACAO,
  COALESCE(c.DS_DESCRICAO_COMPLEMENTAR, (SELECT MIN(m.DS_MENSAGEM) FROM TBL_CME_MENSAGEM_PADRAO p JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = p.CD_MENSAGEM
                                         WHERE p.CD_CME = i.CD_CME)) AS DS_DESCRICAO_COMPLEMENTAR,
  NULL::varchar AS DS_EXTENSAO_CONTABIL,
  c.VL_BASE_COMPLEMENTAR,
  c.VL_COMPLEMENTAR
FROM TBL_NOTAS_FATURAMENTO b JOIN TBL_NOTAS_FATURAMENTO_COMPLEMENTARES c ON c.CD_LANCAMENTO = b.CD_LANCAMENTO
LEFT JOIN LATERAL (SELECT t.DS_CFOP, t.CD_CME FROM TBL_NOTAS_FATURAMENTO_ITENS t WHERE t.CD_LANCAMENTO = c.CD_LANCAMENTO AND t.CD_MATERIAL = c.CD_MATERIAL
                   ORDER BY t.CD_ITEM LIMIT 1) i ON true;
CREATE VIEW SEL_MATERIAIS_PROMOCAO AS SELECT b.*,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.DS_SUBGRUPO FROM TBL_MATERIAIS_SUBGRUPO l WHERE l.CD_SUBGRUPO = b.CD_SUBGRUPO) AS DS_SUBGRUPO
FROM TBL_MATERIAIS_PROMOCAO b;
CREATE VIEW SEL_TABELA_PRECOS_FILIAL_PESQUISA AS SELECT b.*,
  h.CD_EMPRESA,
  h.CD_FILIAL,
  h.CD_MOEDA,
  h.DS_TABELA_PRECO
FROM TBL_TABELA_PRECOS_ITENS b JOIN TBL_TABELA_PRECOS h ON h.CD_TABELA_PRECO = b.CD_TABELA_PRECO;
CREATE VIEW SEL_TABELA_PRECOS AS SELECT b.*
FROM TBL_TABELA_PRECOS b;
CREATE VIEW SEL_MATERIAIS_CME_EMPRESA AS SELECT b.*,
  NULL::integer AS CD_CME_FUF,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_DUF) AS DS_CME,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = b.CD_CME_DUF) AS DS_CME_DUF,
  NULL::varchar AS DS_CME_FUF
FROM TBL_MATERIAIS_CME_EMPRESA b;
CREATE VIEW SEL_GRADE_TRIBUTARIA_ITENS AS SELECT b.*,
  NULL::numeric(18,4) AS AL_COFINS,
  NULL::numeric(18,4) AS AL_ICMS,
  NULL::numeric(18,4) AS AL_ICMS_MARGEM_LUCRO,
  NULL::numeric(18,4) AS AL_ICMS_SUBST,
  NULL::numeric(18,4) AS AL_PIS,
  NULL::integer AS CD_CLASSIFICACAO_ENTIDADE,
  NULL::integer AS CD_CME_ENTRADA,
  NULL::integer AS CD_CME_SIMPLES_REMESSA,
  NULL::integer AS CD_ESTADO,
  NULL::varchar AS DS_CME_ENTRADA,
  NULL::varchar AS DS_CME_SAIDA,
  NULL::varchar AS DS_CME_SIMPLES_REMESSA,
  NULL::varchar AS DS_OBSERVACOES,
  NULL::varchar AS DS_UF,
  NULL::numeric(18,4) AS NR_MARGEM_LUCRO,
  NULL::numeric(18,4) AS NR_MARGEM_SITUACAO_TRIBUTARIA,
  NULL::numeric(18,4) AS NR_MARGEM_SITUACAO_TRIBUTARIA_AJUSTAVEL,
  NULL::numeric(18,4) AS NR_PERCENTUAL_RED_ICMS,
  NULL::numeric(18,4) AS NR_PERCENTUAL_RED_ICMSST,
  NULL::numeric(18,4) AS VL_PAUTA
FROM TBL_GRADE_TRIBUTARIA_ITENS b;
CREATE VIEW SEL_FINANCEIRO_MOEDAS AS SELECT b.*,
  NULL::integer AS CD_CODIGO,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  NULL::varchar AS DS_NOME
FROM TBL_FINANCEIRO_MOEDAS b;
CREATE VIEW SEL_FINANCEIRO_MOEDAS_COTACAO AS SELECT b.*,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT
FROM TBL_FINANCEIRO_MOEDAS_COTACAO b;
CREATE VIEW SEL_CONTABIL_PLANO_CONTAS_GERENCIAL AS SELECT b.*
FROM TBL_CONTABIL_PLANO_CONTAS_GERENCIAL b;
CREATE VIEW SEL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP AS SELECT b.*,
  NULL::numeric(18,4) AS AL_ICMS_DIFAL_INTERNA
FROM TBL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP b;

-- ---------------------------------------------------------------------------------------------
-- SQL Server's catalog views the login reads (frm_Logon: who is connected, the date format).
-- MASTER.DBO.SYSPROCESSES / SYSDATABASES reach these once the stand-in drops "MASTER."; the
-- program name is the connection's application_name.
-- ---------------------------------------------------------------------------------------------
CREATE VIEW sysprocesses AS
SELECT a.pid AS spid, a.datid AS dbid, a.backend_start::timestamp AS login_time,
       COALESCE(a.state_change, a.backend_start)::timestamp AS last_batch,
       COALESCE(a.client_hostname, host(a.client_addr), '') AS hostname,
       a.application_name AS program_name, a.pid::varchar AS hostprocess,
       COALESCE(host(a.client_addr), '') AS net_address, a.usename::varchar AS loginame
  FROM pg_stat_activity a WHERE a.backend_type = 'client backend';
CREATE VIEW sysdatabases AS SELECT d.oid AS dbid, d.datname::varchar AS name FROM pg_database d;
-- dbcc useroptions
CREATE VIEW useroptions AS
SELECT * FROM (VALUES ('textsize', '2147483647'), ('language', 'Português'), ('dateformat', 'dmy'),
                      ('datefirst', '7')) AS o("Set Option", "Value");
CREATE SCHEMA IF NOT EXISTS sys;
CREATE OR REPLACE VIEW sys.dm_exec_connections AS
SELECT a.pid AS session_id, COALESCE(host(a.client_addr), '127.0.0.1') AS client_net_address
  FROM pg_stat_activity a WHERE a.backend_type = 'client backend';

-- ---------------------------------------------------------------------------------------------
-- Procedures the sale calls ("[EXEC] SP_NAME arg, ..." in T-SQL): functions here, which the
-- stand-in calls as SELECT * FROM SP_NAME(arg, ...).
-- ---------------------------------------------------------------------------------------------
-- SP_RATEIO_DESCONTOS_PVD @CD_PDV: spreads the receipt's discount and surcharge over its
-- lines that are not cancelled, in proportion to each line's total; the last line takes what
-- rounding to cents leaves over.
CREATE FUNCTION sp_rateio_descontos_pvd(p_cd_pdv integer) RETURNS void LANGUAGE plpgsql AS $$
DECLARE
  v_desconto numeric; v_acrescimo numeric; v_total numeric; v_ultimo integer;
BEGIN
  SELECT COALESCE(VL_DESCONTO, 0), COALESCE(VL_ACRESCIMO, 0) INTO v_desconto, v_acrescimo
    FROM TBL_PDV WHERE CD_PDV = p_cd_pdv;
  SELECT SUM(VL_TOTAL), MAX(CD_ITEM) INTO v_total, v_ultimo
    FROM TBL_PDV_ITENS WHERE CD_PDV = p_cd_pdv AND X_CANCELADO IS NOT TRUE;
  UPDATE TBL_PDV_ITENS SET VL_DESCONTO_RATEADO = 0, VL_ACRESCIMO_RATEADO = 0 WHERE CD_PDV = p_cd_pdv;
  IF COALESCE(v_total, 0) = 0 THEN RETURN; END IF;
  UPDATE TBL_PDV_ITENS SET VL_DESCONTO_RATEADO = round(v_desconto * VL_TOTAL / v_total, 2),
                           VL_ACRESCIMO_RATEADO = round(v_acrescimo * VL_TOTAL / v_total, 2)
   WHERE CD_PDV = p_cd_pdv AND X_CANCELADO IS NOT TRUE;
  UPDATE TBL_PDV_ITENS i SET VL_DESCONTO_RATEADO = i.VL_DESCONTO_RATEADO + v_desconto - s.d,
                             VL_ACRESCIMO_RATEADO = i.VL_ACRESCIMO_RATEADO + v_acrescimo - s.a
    FROM (SELECT SUM(VL_DESCONTO_RATEADO) AS d, SUM(VL_ACRESCIMO_RATEADO) AS a FROM TBL_PDV_ITENS
           WHERE CD_PDV = p_cd_pdv AND X_CANCELADO IS NOT TRUE) s
   WHERE i.CD_PDV = p_cd_pdv AND i.CD_ITEM = v_ultimo;
END $$;

-- ---------------------------------------------------------------------------------------------
-- jalneMex's Sintegra export (frm_Exportar_Sintegra.Gera_Arquivo_Sintegra).
-- ---------------------------------------------------------------------------------------------
-- LIMPAR_CNPJ_ALFANUMERICO(text): a CNPJ/CPF with its punctuation dropped (letters and digits
-- stay, as the alphanumeric CNPJ has letters).
CREATE FUNCTION limpar_cnpj_alfanumerico(text) RETURNS text LANGUAGE sql IMMUTABLE
  AS $$SELECT regexp_replace($1, '[^0-9A-Za-z]', '', 'g')$$;

-- Transport documents (CT-e) the branch issues, and the invoices each one carries.
CREATE TABLE TBL_TRANSPORTES_CONHECIMENTO_FRETE (
  CD_CONHECIMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  AL_ICMS numeric(18,4),
  CD_CARTEIRA integer,
  CD_CFOP integer,
  CD_CHAVE_MIVORIO_TRIBUTARIO varchar,
  CD_CIDADE_ENTREGA_NF integer,
  CD_CIDADE_FINAL integer,
  CD_CIDADE_INICIAL integer,
  CD_CME integer,
  CD_CONSIGNATARIO integer,
  CD_DESTINATARIO integer,
  CD_EMPRESA integer,
  CD_ENTIDADE_TITULOS_RECEBER integer,
  CD_FILIAL integer,
  CD_FORMA_PAGAMENTO integer,
  CD_FRETE integer,
  CD_MODALIDADE_CTE integer,
  CD_MOTORISTA integer,
  CD_NATUREZA integer,
  CD_OUTROS_TOMADOR integer,
  CD_REDESPACHO integer,
  CD_REGIAO integer,
  CD_REMETENTE integer,
  CD_SERIE_NF integer,
  CD_STATUS integer,
  CD_STATUS_CTE integer,
  CD_STATUS_CTE_RETORNO integer,
  CD_STATUS_INTEGRACAO_MIVORIO integer,
  CD_TIPO_CONHECIMENTO integer,
  CD_TIPO_CTE integer,
  CD_TIPO_SERVICO integer,
  CD_TOMADOR_SERVICO integer,
  CD_TRANSPORTADOR_EXPEDIDOR integer,
  CD_TRANSPORTADOR_RECEBEDOR integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  CD_VEICULO integer,
  DS_BAIRRO_ENTREGA_NF varchar,
  DS_CARACTERISTICAS_CARGA varchar,
  DS_CARACT_ADICIONAL_SERVICO varchar,
  DS_CARACT_ADICIONAL_TRANSPORTE varchar,
  DS_CFOP varchar,
  DS_COMPLEMENTO_ENTREGA_NF varchar,
  DS_DIGEST_VALUE_CTE varchar,
  DS_FUNCIONARIO_EMISSOR_CTE varchar,
  DS_LOCAL varchar,
  DS_LOGRADOURO_ENTREGA_NF varchar,
  DS_MARCA varchar,
  DS_MOTIVO_CANCELAMENTO varchar,
  DS_NATUREZA_CARGA varchar,
  DS_NOME_ENTREGA_NF varchar,
  DS_OBS varchar,
  DS_OBS_INTERNA varchar,
  DS_PRODUTO_PREDOMINANTE varchar,
  DS_SEC_CAT varchar,
  DS_SEGURADORA varchar,
  DS_STATUS_RETORNO_CTE varchar,
  DS_UF varchar,
  DS_VERSAO_CTE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_CARREGAMENTO_CTE timestamp,
  DT_CTE_ANULACAO timestamp,
  DT_EMISSAO timestamp,
  DT_PREVISAO_ENTREGA timestamp,
  DT_PREVISAO_FIM timestamp,
  DT_PREVISAO_INICIO timestamp,
  DT_PROTOCOLO_CTE timestamp,
  HR_EMISSAO timestamp,
  HR_PREVISAO_FIM timestamp,
  HR_PREVISAO_INICIO timestamp,
  NR_AMBIENTE_CTE integer,
  NR_APOLICE varchar,
  NR_AVERBACAO varchar,
  NR_CHAVE_CONTINGENCIA varchar,
  NR_CHAVE_CTE varchar,
  NR_CHAVE_CTE_ANULACAO varchar,
  NR_CIOT varchar,
  NR_COMPOE_CHAVE_CTE varchar,
  NR_CONHECIMENTO integer,
  NR_CPF_CNPJ_ENTREGA_NF varchar,
  NR_ENTREGA_NF integer,
  NR_FINALIDADE_CTE integer,
  NR_LOTE_CTE integer,
  NR_PESO numeric(18,4),
  NR_PLACA varchar,
  NR_PREVISAO_DATA integer,
  NR_PREVISAO_HORA integer,
  NR_PROTOCOLO_CTE varchar,
  NR_RECIBO_CTE varchar,
  NR_RESPONSAVEL_SEGURO integer,
  NR_SERIE varchar,
  NR_TAMANHO_XML integer,
  NR_TIPO_CTE integer,
  NR_TIPO_FORPAG integer,
  NR_TIPO_MODAL_RODOVIARIO integer,
  PR_COFINS numeric(18,4),
  PR_PIS numeric(18,4),
  PR_REDUCAO numeric(18,4),
  VL_BASE_COMISSAO_MOTORISTA numeric(18,4),
  VL_BASE_ICMS numeric(18,4),
  VL_COFINS numeric(18,4),
  VL_CREDITO_OUTORGADO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_DESPACHO numeric(18,4),
  VL_FRETE numeric(18,4),
  VL_ICMS numeric(18,4),
  VL_KMFINAL numeric(18,4),
  VL_KMINICIAL numeric(18,4),
  VL_MERCADORIA_SEGURO numeric(18,4),
  VL_OUTROS numeric(18,4),
  VL_PEDAGIO numeric(18,4),
  VL_PIS numeric(18,4),
  VL_RECEBER numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_TOTAL_MERCADORIA numeric(18,4),
  VL_TOTAL_TRIBUTOS numeric(18,4),
  X_CONSIGNATARIO_PAGO boolean,
  X_ENTREGA_NF boolean,
  X_GRAVOU_XML_FTP boolean,
  X_REDESPACHO_PAGO boolean,
  X_REGISTRO_EXCLUIDO boolean,
  X_RETIRA boolean
);
CREATE TABLE TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS (
  CD_CONHECIMENTO integer,
  CD_ITEM integer,
  CD_ORIGEM integer,
  CD_SINTEGRA integer,
  CD_UNIDADE integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_CFOP varchar,
  DS_ENTIDADE varchar,
  DS_LOCAL varchar,
  DS_MARCA varchar,
  DS_MEDIDA varchar,
  DS_PRODUTO_PREDOMINANTE varchar,
  DS_SERIE varchar,
  DS_UF varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_EMISSAO timestamp,
  NR_CHAVE_NFE varchar,
  NR_CPFCNPJ varchar,
  NR_CPFCNPJ_DESTINATARIO varchar,
  NR_DOCUMENTO integer,
  NR_IE varchar,
  NR_PEDIDO integer,
  NR_PESO numeric(18,4),
  NR_PLACA varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_ROMANEIO integer,
  PIN_SUFRAMA varchar,
  VL_BASE_ICMS numeric(18,4),
  VL_BASE_ICMS_SUBST numeric(18,4),
  VL_PRODUTOS numeric(18,4),
  VL_TOTAL numeric(18,4)
);
-- Export data of a sale invoice, and of the exported items of sale and other invoices.
CREATE TABLE TBL_NOTAS_FATURAMENTO_EXPORTACAO (
  CD_LANCAMENTO integer PRIMARY KEY,
  CD_MOEDA integer,
  CD_PAIS_DESTINO integer,
  DS_NATUREZA_EXPORTACAO varchar,
  DS_TIPO_CONHECIMENTO_EMBARQUE varchar,
  DT_AVERBACAO_DECLARACAO_EXPORTACAO timestamp,
  DT_CONHECIMENTO_EMBARQUE timestamp,
  DT_DECLARACAO timestamp,
  DT_REGISTRO_EXPORTACAO timestamp,
  NR_CONHECIMENTO_EMBARQUE varchar,
  NR_DECLARACAO varchar,
  NR_REGISTRO_EXPORTACAO varchar,
  VL_MERCADORIAS numeric(18,4)
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO (
  CD_LANCAMENTO integer,
  CD_ITEM_NF integer,
  DT_REGISTRO_EXPORTACAO timestamp,
  NR_REGISTRO_EXPORTACAO varchar
);
CREATE TABLE TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO (
  CD_NOTA integer,
  CD_ITEM_NF integer,
  CD_PAIS_DESTINO integer,
  DS_NATUREZA_EXPORTACAO varchar,
  DS_TIPO_CONHECIMENTO_EMBARQUE varchar,
  DT_AVERBACAO_DECLARACAO_EXPORTACAO timestamp,
  DT_CONHECIMENTO_EMBARQUE timestamp,
  DT_DECLARACAO timestamp,
  DT_REGISTRO_EXPORTACAO timestamp,
  NR_CONHECIMENTO_EMBARQUE varchar,
  NR_DECLARACAO varchar,
  NR_REGISTRO_EXPORTACAO varchar
);

-- Records 10 and 11: the branch (its entity, city and UF), its accountant (the branch's
-- accounting office entity) and which records the branch's Sintegra settings ask for. A branch
-- without a settings row gives no row ("Filial não Configurada").
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_10_11 AS
SELECT b.*, e.DS_ENTIDADE, e.NR_CPFCNPJ, e.NR_IE, e.DS_ENDERECO, e.NR_NUMERO, e.DS_COMPLEMENTO, e.DS_BAIRRO,
  e.NR_CEP, e.NR_TELEFONE, c.DS_CIDADE, c.DS_UF,
  b.CD_ENTIDADE_ESCRITORIO_CTB AS CD_CONTADOR, ct.DS_ENTIDADE AS DS_CONTADOR, ct.NR_TELEFONE AS NR_TELEFONE_CONTADOR,
  COALESCE(s.X_REGISTRO_50, false) AS X_REGISTRO_50, COALESCE(s.X_REGISTRO_51, false) AS X_REGISTRO_51,
  COALESCE(s.X_REGISTRO_53, false) AS X_REGISTRO_53, COALESCE(s.X_REGISTRO_54, false) AS X_REGISTRO_54,
  COALESCE(s.X_REGISTRO_60, false) AS X_REGISTRO_60, COALESCE(s.X_REGISTRO_60D, false) AS X_REGISTRO_60D,
  COALESCE(s.X_REGISTRO_60I, false) AS X_REGISTRO_60I, COALESCE(s.X_REGISTRO_61, false) AS X_REGISTRO_61,
  COALESCE(s.X_REGISTRO_61R, false) AS X_REGISTRO_61R, COALESCE(s.X_REGISTRO_70, false) AS X_REGISTRO_70,
  COALESCE(s.X_REGISTRO_74, false) AS X_REGISTRO_74, COALESCE(s.X_REGISTRO_74_CONSOLIDADO, false) AS X_REGISTRO_74_CONSOLIDADO,
  COALESCE(s.X_REGISTRO_85, false) AS X_REGISTRO_85, COALESCE(s.X_REGISTRO_86, false) AS X_REGISTRO_86
FROM TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA s
JOIN TBL_EMPRESAS_FILIAIS b ON b.CD_EMPRESA = s.CD_EMPRESA AND b.CD_FILIAL = s.CD_FILIAL
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = b.CD_ENTIDADE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENTIDADES ct ON ct.CD_ENTIDADE = b.CD_ENTIDADE_ESCRITORIO_CTB;

-- Record 70: the CT-e (model 57), with its sender; CD_STATUS 4 is cancelled.
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_70_CTE AS
SELECT t.CD_EMPRESA, t.CD_FILIAL, t.CD_CONHECIMENTO, t.DT_EMISSAO AS DT_MOVIMENTO,
  r.NR_CPFCNPJ AS NR_CPFCNPJ_REMETENTE, r.NR_IE AS NR_IE_REMETENTE, rc.DS_UF AS DS_UF_REMETENTE,
  57 AS CD_SINTEGRA, t.NR_SERIE, t.NR_CONHECIMENTO AS NR_DOCUMENTO, t.DS_CFOP, t.VL_TOTAL, t.VL_BASE_ICMS, t.VL_ICMS,
  t.CD_FRETE, t.CD_STATUS
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE t
LEFT JOIN TBL_ENTIDADES r ON r.CD_ENTIDADE = t.CD_REMETENTE
LEFT JOIN TBL_ENDERECO_CIDADES rc ON rc.CD_CIDADE = r.CD_CIDADE
WHERE NOT COALESCE(t.X_REGISTRO_EXCLUIDO, false);

-- Record 71: each invoice a CT-e carries, with the CT-e's recipient (its service taker).
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_71_CTE AS
SELECT t.CD_EMPRESA, t.CD_FILIAL, t.CD_CONHECIMENTO, n.CD_ITEM, t.DT_EMISSAO AS DT_MOVIMENTO,
  d.NR_CPFCNPJ AS NR_CPFCNPJ_DESTINATARIO_TOMADOR, d.NR_IE AS NR_IE_DESTINATARIO_TOMADOR, dc.DS_UF AS DS_UF_DESTINATARIO_TOMADOR,
  57 AS CD_SINTEGRA, t.NR_SERIE AS DS_SERIE, t.NR_CONHECIMENTO AS NR_DOCUMENTO, rc.DS_UF AS DS_UF_REMETENTE,
  n.NR_CPFCNPJ AS NR_CPFCNPJ_DESTINATARIO, n.NR_IE AS NR_IE_DESTINATARIO, n.DS_UF AS DS_UF_DESTINATARIO,
  n.DT_EMISSAO AS DT_EMISSAO_NF, n.CD_SINTEGRA AS CD_SINTEGRA_NF, n.DS_SERIE AS DS_SERIE_NF,
  n.NR_DOCUMENTO AS NR_DOCUMENTO_NF, n.VL_TOTAL AS VL_TOTAL_NF
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE t
JOIN TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS n ON n.CD_CONHECIMENTO = t.CD_CONHECIMENTO
LEFT JOIN TBL_ENTIDADES d ON d.CD_ENTIDADE = t.CD_DESTINATARIO
LEFT JOIN TBL_ENDERECO_CIDADES dc ON dc.CD_CIDADE = d.CD_CIDADE
LEFT JOIN TBL_ENTIDADES r ON r.CD_ENTIDADE = t.CD_REMETENTE
LEFT JOIN TBL_ENDERECO_CIDADES rc ON rc.CD_CIDADE = r.CD_CIDADE
WHERE NOT COALESCE(t.X_REGISTRO_EXCLUIDO, false)
ORDER BY t.CD_CONHECIMENTO, n.CD_ITEM;

-- Record 75 of the consolidated inventory: the products of the user's TMP_INVENTARIO.
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_75_INVENTARIO_CONSOLIDADO AS
SELECT i.CD_USUARIO, i.CD_EMPRESA, i.CD_FILIAL, m.CD_MATERIAL, m.CD_NCM, m.DS_MATERIAL, u.DS_ABREVIATURA,
  m.AL_IPI::numeric(18,2) AS AL_IPI, m.NR_PERCENTUAL_RED_ICMS, m.VL_VENDA, m.AL_ICMS_DENTRO_UF::numeric(18,2) AS AL_ICMS_DENTRO_UF
FROM TMP_INVENTARIO i
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE;

-- Record 75: the products moved in the period, one row per item of the sale invoices (invoiced, as record 54's), the
-- PDV's receipts (closed, as records 60 and 61 take them), the other invoices (CD_OPERACAO 1 entry, 2 exit; invoiced)
-- and the purchases (closed), each as its record 50, 54 or 60 counts it.
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_75_VENDAS AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.DT_EMISSAO AS DT_MOVIMENTO, b.CD_LANCAMENTO, b.CD_ITEM, m.CD_MATERIAL, m.CD_NCM, m.DS_MATERIAL, u.DS_ABREVIATURA, m.AL_IPI::numeric(18,2) AS AL_IPI, m.NR_PERCENTUAL_RED_ICMS, m.VL_VENDA, m.AL_ICMS_DENTRO_UF::numeric(18,2) AS AL_ICMS_DENTRO_UF
FROM TBL_NOTAS_FATURAMENTO_ITENS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
WHERE h.CD_STATUS = 2;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_75_PDV AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.CD_IMPRESSORA, h.DT_LANCAMENTO AS DT_MOVIMENTO, b.CD_PDV, b.CD_ITEM, m.CD_MATERIAL, m.CD_NCM, m.DS_MATERIAL, u.DS_ABREVIATURA, m.AL_IPI::numeric(18,2) AS AL_IPI, m.NR_PERCENTUAL_RED_ICMS, m.VL_VENDA, m.AL_ICMS_DENTRO_UF::numeric(18,2) AS AL_ICMS_DENTRO_UF
FROM TBL_PDV_ITENS b JOIN TBL_PDV h ON h.CD_PDV = b.CD_PDV
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
WHERE h.CD_STATUS = 2;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_75_NOTAS_EMITIDAS AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.DT_EMISSAO AS DT_MOVIMENTO, COALESCE((SELECT t.CD_OPERACAO FROM TBL_TIPO_DOCUMENTOS t WHERE t.CD_TIPODOCUMENTO = h.CD_TIPODOCUMENTO), h.NR_OPERACAO) AS CD_OPERACAO, b.CD_NOTA, b.CD_ITEM, m.CD_MATERIAL, m.CD_NCM, m.DS_MATERIAL, u.DS_ABREVIATURA, m.AL_IPI::numeric(18,2) AS AL_IPI, m.NR_PERCENTUAL_RED_ICMS, m.VL_VENDA, m.AL_ICMS_DENTRO_UF::numeric(18,2) AS AL_ICMS_DENTRO_UF
FROM TBL_NOTAS_EMITIDAS_ITENS b JOIN TBL_NOTAS_EMITIDAS h ON h.CD_NOTA = b.CD_NOTA
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
WHERE h.CD_STATUS = 2;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_75_COMPRAS AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.DT_ENTRADA AS DT_MOVIMENTO, b.CD_ENTRADA, b.CD_ITEM, m.CD_MATERIAL, m.CD_NCM, m.DS_MATERIAL, u.DS_ABREVIATURA, m.AL_IPI::numeric(18,2) AS AL_IPI, m.NR_PERCENTUAL_RED_ICMS, m.VL_VENDA, m.AL_ICMS_DENTRO_UF::numeric(18,2) AS AL_ICMS_DENTRO_UF
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS b JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA h ON h.CD_ENTRADA = b.CD_ENTRADA
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
WHERE h.CD_STATUS = 2;

-- Records 85 and 86: exports (the export declaration of sale invoices and of the items of other
-- invoices); CD_SINTEGRA is the invoice's model, NR_SERIE_DANFE its series.
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_85_VENDAS AS
SELECT n.CD_EMPRESA, n.CD_FILIAL, n.CD_LANCAMENTO, n.DT_EMISSAO AS DT_MOVIMENTO, n.NR_DOCUMENTO, n.CD_SINTEGRA,
  n.NR_SERIE_NF AS NR_SERIE_DANFE, x.NR_DECLARACAO, x.DT_DECLARACAO, x.DS_NATUREZA_EXPORTACAO, x.NR_REGISTRO_EXPORTACAO,
  x.DT_REGISTRO_EXPORTACAO, x.NR_CONHECIMENTO_EMBARQUE, x.DT_CONHECIMENTO_EMBARQUE, x.DS_TIPO_CONHECIMENTO_EMBARQUE,
  x.CD_PAIS_DESTINO, x.DT_AVERBACAO_DECLARACAO_EXPORTACAO
FROM TBL_NOTAS_FATURAMENTO n
JOIN TBL_NOTAS_FATURAMENTO_EXPORTACAO x ON x.CD_LANCAMENTO = n.CD_LANCAMENTO
ORDER BY n.NR_DOCUMENTO;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_85_OUTRAS AS
SELECT DISTINCT ON (n.CD_NOTA) n.CD_EMPRESA, n.CD_FILIAL, n.CD_NOTA, n.DT_EMISSAO AS DT_MOVIMENTO, n.NR_DOCUMENTO,
  n.CD_SINTEGRA, n.CD_SERIE_NF AS NR_SERIE_DANFE, x.NR_DECLARACAO, x.DT_DECLARACAO, x.DS_NATUREZA_EXPORTACAO,
  x.NR_REGISTRO_EXPORTACAO, x.DT_REGISTRO_EXPORTACAO, x.NR_CONHECIMENTO_EMBARQUE, x.DT_CONHECIMENTO_EMBARQUE,
  x.DS_TIPO_CONHECIMENTO_EMBARQUE, x.CD_PAIS_DESTINO, x.DT_AVERBACAO_DECLARACAO_EXPORTACAO
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO x ON x.CD_NOTA = n.CD_NOTA
ORDER BY n.CD_NOTA, x.CD_ITEM_NF;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_86_VENDAS AS
SELECT n.CD_EMPRESA, n.CD_FILIAL, n.CD_LANCAMENTO, n.DT_EMISSAO AS DT_MOVIMENTO, n.NR_DOCUMENTO, n.CD_SINTEGRA,
  n.NR_SERIE_NF AS NR_SERIE_DANFE, x.NR_REGISTRO_EXPORTACAO, x.DT_REGISTRO_EXPORTACAO, e.NR_CPFCNPJ, e.NR_IE, c.DS_UF,
  i.CD_MATERIAL, i.NR_QUANTIDADE, i.VL_UNITARIO::numeric(18,2) AS VL_UNITARIO, i.VL_TOTAL::numeric(18,2) AS VL_TOTAL
FROM TBL_NOTAS_FATURAMENTO n
JOIN TBL_NOTAS_FATURAMENTO_ITENS i ON i.CD_LANCAMENTO = n.CD_LANCAMENTO
JOIN TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO x ON x.CD_LANCAMENTO = i.CD_LANCAMENTO AND x.CD_ITEM_NF = i.CD_ITEM
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
ORDER BY n.NR_DOCUMENTO, i.CD_MATERIAL;
CREATE VIEW SEL_EXPORTAR_SINTEGRA_REGISTRO_86_OUTRAS AS
SELECT n.CD_EMPRESA, n.CD_FILIAL, n.CD_NOTA, n.DT_EMISSAO AS DT_MOVIMENTO, n.NR_DOCUMENTO, n.CD_SINTEGRA,
  n.CD_SERIE_NF AS NR_SERIE_DANFE, x.NR_REGISTRO_EXPORTACAO, x.DT_REGISTRO_EXPORTACAO, e.NR_CPFCNPJ, e.NR_IE, c.DS_UF,
  i.CD_MATERIAL, i.NR_QUANTIDADE, i.VL_UNITARIO::numeric(18,2) AS VL_UNITARIO, i.VL_TOTAL::numeric(18,2) AS VL_TOTAL
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_NOTAS_EMITIDAS_ITENS i ON i.CD_NOTA = n.CD_NOTA
JOIN TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO x ON x.CD_NOTA = i.CD_NOTA AND x.CD_ITEM_NF = i.CD_ITEM
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE;

-- ---------------------------------------------------------------------------------------------
-- SPED Fiscal views of the tax-bookkeeping integration (jalneMex's Mivorio_Tributario, Mivorio's
-- ViewExportaSpedFiscalC113/C110/OutrasNotas0450). 0450 and C110: the messages of an invoice,
-- the standard messages of its items' CMEs (and a sale invoice's own message); C113: the
-- documents an other-invoice refers to (the imported sale or purchase invoice, or the purchase
-- it returns). CD_OPERACAO: 0 sale invoice, 1 purchase; an other-invoice's own NR_OPERACAO.
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450 AS
SELECT DISTINCT n.CD_LANCAMENTO, n.CD_EMPRESA, n.CD_FILIAL, f.CD_FILIAL_MIVORIO, n.CD_CHAVE_MIVORIO_TRIBUTARIO, n.DT_EMISSAO,
  n.CD_STATUS, n.CD_SINTEGRA, 0 AS CD_OPERACAO, n.CD_NOTA_FATURAMENTO_IMPORTADA, NULL::integer AS CD_NOTA_ENTRADA_IMPORTADA,
  NULL::integer AS CD_LANCAMENTO_DEVOLUCAO, NULL::integer AS CD_NOTA_EMITIDA_DEVOLUCAO, NULL::integer AS CD_NOTA_FATURAMENTO_DEVOLUCAO,
  m.CD_MENSAGEM, m.DS_MENSAGEM
FROM TBL_NOTAS_FATURAMENTO n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = n.CD_EMPRESA AND f.CD_FILIAL = n.CD_FILIAL
JOIN (SELECT i.CD_LANCAMENTO, p.CD_MENSAGEM FROM TBL_NOTAS_FATURAMENTO_ITENS i JOIN TBL_CME_MENSAGEM_PADRAO p ON p.CD_CME = i.CD_CME
      UNION SELECT CD_LANCAMENTO, CD_MENSAGEM FROM TBL_NOTAS_FATURAMENTO WHERE CD_MENSAGEM IS NOT NULL) k ON k.CD_LANCAMENTO = n.CD_LANCAMENTO
JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = k.CD_MENSAGEM;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_C110 AS SELECT * FROM SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_0450;

CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 AS
SELECT DISTINCT n.CD_NOTA, n.CD_NOTA AS CD_LANCAMENTO, n.CD_EMPRESA, n.CD_FILIAL, f.CD_FILIAL_MIVORIO, n.CD_CHAVE_MIVORIO_TRIBUTARIO,
  n.DT_EMISSAO, n.CD_STATUS, n.CD_SINTEGRA, n.NR_OPERACAO AS CD_OPERACAO, n.NR_OPERACAO AS CD_OPERACAO_FISCAL,
  n.CD_NOTA_FATURAMENTO_IMPORTADA, n.CD_NOTA_ENTRADA_IMPORTADA, n.CD_LANCAMENTO_DEVOLUCAO,
  NULL::integer AS CD_NOTA_EMITIDA_DEVOLUCAO, NULL::integer AS CD_NOTA_FATURAMENTO_DEVOLUCAO, m.CD_MENSAGEM, m.DS_MENSAGEM
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = n.CD_EMPRESA AND f.CD_FILIAL = n.CD_FILIAL
JOIN TBL_NOTAS_EMITIDAS_ITENS i ON i.CD_NOTA = n.CD_NOTA
JOIN TBL_CME_MENSAGEM_PADRAO p ON p.CD_CME = i.CD_CME
JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = p.CD_MENSAGEM;
-- C110 of an other-invoice; the printer columns belong to C114 (coupon referred to), none here.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C110 AS
SELECT o.*, NULL::integer AS CD_IMPRESSORA, NULL::varchar AS DS_IMPRESSORA, NULL::integer AS NR_CAIXA, NULL::varchar AS NR_SERIE
FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450 o;
-- C195 of an other note: its observations, its messages (as a purchase's C195 its 0450).
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C195 AS SELECT * FROM SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_0450;

CREATE VIEW SEL_EXPORTA_SPED_FISCAL_ENTRADAS_0450 AS
SELECT DISTINCT n.CD_ENTRADA, n.CD_EMPRESA, n.CD_FILIAL, f.CD_FILIAL_MIVORIO, n.CD_CHAVE_MIVORIO_TRIBUTARIO, n.DT_EMISSAO, n.CD_STATUS,
  n.CD_SINTEGRA, 1 AS CD_OPERACAO, NULL::integer AS CD_NOTA_FATURAMENTO_IMPORTADA, n.CD_NOTA_ENTRADA_IMPORTADA,
  NULL::integer AS CD_LANCAMENTO_DEVOLUCAO, m.CD_MENSAGEM, m.DS_MENSAGEM
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = n.CD_EMPRESA AND f.CD_FILIAL = n.CD_FILIAL
JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i ON i.CD_ENTRADA = n.CD_ENTRADA
JOIN TBL_CME_MENSAGEM_PADRAO p ON p.CD_CME = i.CD_CME
JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = p.CD_MENSAGEM;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_ENTRADAS_C110 AS SELECT * FROM SEL_EXPORTA_SPED_FISCAL_ENTRADAS_0450;

CREATE VIEW SEL_EXPORTA_SPED_FISCAL_C113 AS
SELECT n.CD_NOTA, n.CD_EMPRESA, n.CD_FILIAL, n.NR_OPERACAO AS CD_OPERACAO, n.CD_ENTIDADE, n.CD_SINTEGRA::varchar AS CD_MODELO,
  n.CD_SERIE_NF::varchar AS NR_SERIE_DANFE, n.DT_EMISSAO, n.NR_DOCUMENTO::varchar AS NR_DOCUMENTO, n.CD_STATUS,
  NULL::integer AS CD_TIPO_DEVOLUCAO, f.CD_FILIAL_MIVORIO, n.CD_CHAVE_MIVORIO_TRIBUTARIO, n.CD_LANCAMENTO_DEVOLUCAO,
  n.CD_NOTA_FATURAMENTO_IMPORTADA, v.NR_DOCUMENTO::varchar AS NR_DOCUMENTO_FATURAMENTO, v.NR_SERIE_NF::varchar AS NR_SERIE_FATURAMENTO,
  v.DT_EMISSAO AS DT_EMISSAO_FATURAMENTO, v.CD_SINTEGRA::varchar AS CD_MODELO_FATURAMENTO,
  v.CD_CHAVE_MIVORIO_TRIBUTARIO AS CD_CHAVE_MIVORIO_TRIBUTARIO_FATURAMENTO,
  n.CD_NOTA_ENTRADA_IMPORTADA, c.NR_DOCUMENTO::varchar AS NR_DOCUMENTO_COMPRA, c.DS_SERIE AS NR_SERIE_COMPRA,
  c.DS_SUBSERIE AS NR_SUBSERIE_COMPRA, c.DT_EMISSAO AS DT_EMISSAO_COMPRA, c.CD_SINTEGRA::varchar AS CD_MODELO_COMPRA,
  c.CD_CHAVE_MIVORIO_TRIBUTARIO AS CD_CHAVE_MIVORIO_TRIBUTARIO_ENTRADA
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = n.CD_EMPRESA AND f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_NOTAS_FATURAMENTO v ON v.CD_LANCAMENTO = n.CD_NOTA_FATURAMENTO_IMPORTADA
LEFT JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA c ON c.CD_ENTRADA = n.CD_NOTA_ENTRADA_IMPORTADA;

CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_COMPRAS AS
SELECT n.CD_NOTA, n.CD_EMPRESA, n.CD_FILIAL, n.NR_OPERACAO AS CD_OPERACAO, c.CD_FORNECEDOR AS CD_ENTIDADE,
  c.CD_SINTEGRA::varchar AS CD_MODELO, c.DT_EMISSAO, c.NR_DOCUMENTO::varchar AS NR_DOCUMENTO, f.CD_FILIAL_MIVORIO,
  n.CD_CHAVE_MIVORIO_TRIBUTARIO, n.CD_LANCAMENTO_DEVOLUCAO, c.CD_CHAVE_MIVORIO_TRIBUTARIO AS CD_CHAVE_MIVORIO_TRIBUTARIO_DEVOLUCAO,
  n.CD_NOTA_FATURAMENTO_IMPORTADA, n.CD_NOTA_ENTRADA_IMPORTADA
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = n.CD_EMPRESA AND f.CD_FILIAL = n.CD_FILIAL
JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA c ON c.CD_ENTRADA = n.CD_LANCAMENTO_DEVOLUCAO;

-- ---------------------------------------------------------------------------------------------
-- Search forms of jalneMex (frm_PesqCME, frm_PesqMateriais_SubGrupo).
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_CME AS SELECT * FROM TBL_CME;
CREATE VIEW SEL_MATERIAIS_SUBGRUPO AS
SELECT s.*, g.DS_GRUPO, (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = s.CD_CME_DUF) AS DS_CME_DUF,
  (SELECT l.DS_CME FROM TBL_CME l WHERE l.CD_CME = s.CD_CME_FUF) AS DS_CME_FUF
FROM TBL_MATERIAIS_SUBGRUPO s LEFT JOIN TBL_MATERIAIS_GRUPO g ON g.CD_GRUPO = s.CD_GRUPO;

-- ---------------------------------------------------------------------------------------------
-- Production orders made from a quote or a service order (frm_Orcamentos, frm_Orcamentos_Balcao,
-- frm_Ordem_Servico): the order, the products it makes and the items it consumes.
-- ---------------------------------------------------------------------------------------------
CREATE TABLE TBL_ORDEM_PRODUCAO (
  CD_ENTRADA integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CLIENTE integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ORCAMENTO integer,
  CD_ORDEM_SERVICO integer,
  CD_ORIGEM_DADOS integer,
  CD_STATUS integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_OBS varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  DT_ENTRADA timestamp,
  DT_ENTREGA timestamp
);
CREATE TABLE TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (
  CD_ENTRADA integer,
  CD_ITEM integer,
  CD_LOTE integer,
  CD_MATERIAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MATERIAL varchar,
  DS_UNIDADE varchar,
  DT_ATUALIZACAO timestamp,
  DT_CADASTRO timestamp,
  NR_QUANTIDADE_PRODUZIDA numeric(18,4),
  NR_QUANTIDADE_SOLICITADA numeric(18,4)
);
CREATE TABLE TBL_ORDEM_PRODUCAO_CONSUMO (
  CD_ENTRADA integer,
  CD_ITEM integer,
  CD_ITEM_PRODUZIDO integer,
  CD_MATERIAL integer,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DS_MATERIAL varchar,
  DS_UNIDADE varchar,
  NR_QUANTIDADE_APONTADA numeric(18,4),
  NR_QUANTIDADE_FT numeric(18,4),
  VL_CUSTO_MEDIO numeric(18,4),
  VL_CUSTO_TOTAL_QUANTIDADE_APONTADA numeric(18,4),
  VL_CUSTO_TOTAL_QUANTIDADE_FT numeric(18,4)
);
-- SPED Fiscal K290-K292 (Mivorio's BlocoK): joint production, the orders that make more than one
-- product, with their products (K291) and the items they consumed (K292).
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K290 AS
SELECT o.CD_EMPRESA, o.CD_FILIAL, o.CD_ENTRADA::varchar AS COD_DOC_OP, o.DT_ENTRADA AS DT_INI_OP, o.DT_ENTREGA AS DT_FIM_OP
FROM TBL_ORDEM_PRODUCAO o
WHERE (SELECT COUNT(*) FROM TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO p WHERE p.CD_ENTRADA = o.CD_ENTRADA) > 1;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K291 AS
SELECT k.CD_EMPRESA, k.CD_FILIAL, k.COD_DOC_OP, k.DT_FIM_OP, p.CD_MATERIAL::bigint AS CD_MATERIAL, p.NR_QUANTIDADE_PRODUZIDA AS NR_QUANTIDADE
FROM SEL_EXPORTA_SPED_FISCAL_K290 k JOIN TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO p ON p.CD_ENTRADA::varchar = k.COD_DOC_OP;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_K292 AS
SELECT k.CD_EMPRESA, k.CD_FILIAL, k.COD_DOC_OP, k.DT_FIM_OP, c.CD_MATERIAL::bigint AS CD_MATERIAL, c.NR_QUANTIDADE_APONTADA AS NR_QUANTIDADE
FROM SEL_EXPORTA_SPED_FISCAL_K290 k JOIN TBL_ORDEM_PRODUCAO_CONSUMO c ON c.CD_ENTRADA::varchar = k.COD_DOC_OP;

-- ---------------------------------------------------------------------------------------------
-- Lookups of the search forms (jalneMex's frm_PesqPadrao, frm_PesqContabil_*, prjPDV's
-- frm_PesqTabela_Contabil) and the import screens.
-- ---------------------------------------------------------------------------------------------
CREATE TABLE TBL_CONTABIL_TABELA_CONTABIL (
  CD_TABELA_CONTABIL integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  DS_TABELA_CONTABIL varchar,
  NR_METODO_USO_MULTIPLA_CONTABILIZACAO integer
);
CREATE TABLE TBL_CONTABIL_MODELO_RATEIO (
  CD_MODELO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_MODELO varchar
);
-- SPED's item types and goods genres: two-character codes ('00', '99').
CREATE TABLE TBL_MATERIAIS_TIPO_ITEM (
  CD_TIPOITEM varchar PRIMARY KEY,
  DS_TIPOITEM varchar
);
CREATE TABLE TBL_MATERIAIS_GENERO (
  CD_GENERO varchar PRIMARY KEY,
  DS_GENERO varchar
);
-- The accounts with their users' logins and company's name (the chart import lists them); no
-- column gives the wording of an account's type or active flag, so those texts are left empty.
CREATE VIEW SEL_CONTABIL_PLANO_CONTAS AS SELECT b.*,
  (SELECT u.DS_LOGIN FROM TBL_USUARIOS u WHERE u.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT u.DS_LOGIN FROM TBL_USUARIOS u WHERE u.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT e.DS_EMPRESA FROM TBL_EMPRESAS e WHERE e.CD_EMPRESA = b.CD_EMPRESA) AS DS_EMPRESA,
  NULL::varchar AS X_TIPO_CONTA, NULL::varchar AS DS_TIPO, NULL::varchar AS DS_ATIVO_EXTENSO
FROM TBL_CONTABIL_PLANO_CONTAS b;
CREATE VIEW SEL_CONTABIL_HISTORICOS AS SELECT * FROM TBL_CONTABIL_HISTORICO;
CREATE VIEW SEL_CONTABIL_TABELA_CONTABIL AS SELECT * FROM TBL_CONTABIL_TABELA_CONTABIL;
CREATE VIEW SEL_CONTABIL_MODELO_RATEIO AS SELECT * FROM TBL_CONTABIL_MODELO_RATEIO;

-- Boletos (jalneMex Boleto.Gerar_Boleto_Bancario, VerificarOrigem, LimparTemporaria; prjPDV frm_Notas_Faturamento).
CREATE TABLE TBL_FINANCEIRO_BOLETOS_CONVENIOS (
  CD_CONVENIO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_BANCO_CORRESPONDENTE integer,
  CD_CARTEIRA integer,
  NR_AGENCIA varchar,
  NR_BANCO integer,
  NR_CARTEIRA varchar,
  NR_CONTA_CORRENTE varchar,
  NR_COOPERATIVA varchar,
  NR_NOSSO_NUMERO_INI bigint,
  X_GERAR_CHAVE_NFE_ARQUIVO_REMESSA boolean
);
CREATE TABLE TMP_BOLETOS (
  CD_USUARIO integer,
  CD_CONVENIO integer,
  CD_LANCAMENTO integer,
  NR_PARCELA integer,
  DT_VENCIMENTO timestamp,
  VL_SALDO numeric(18,4),
  NR_NOSSO_NUMERO bigint,
  NR_NOSSO_NUMERO_DV varchar,
  DS_CODBARRAS varchar,
  NR_CABNUMERICO varchar
);
CREATE VIEW SRE_FINANCEIRO_BOLETOS_PARCELAS AS
SELECT P.CD_LANCAMENTO, P.NR_PARCELA, P.DT_VENCIMENTO, P.VL_PARCELA, P.VL_SALDO, P.NR_DOCUMENTO,
  T.CD_EMPRESA, T.CD_CLIENTE, T.CD_NOTA_FATURAMENTO, T.CD_NOTA_EMITIDA
FROM TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS P
JOIN TBL_FINANCEIRO_TITULOS_ARECEBER T ON T.CD_LANCAMENTO = P.CD_LANCAMENTO;

-- ---------------------------------------------------------------------------------------------
-- SPED Fiscal (jalneMex's frm_Exportar_SPED_Fiscal and GeracaoBloco0/1/H/K).
-- SEL_EXPORTA_SPED_FISCAL_ABERTURA_ARQUIVO_DIGITAL, the opening of the file: the branch with its
-- SPED settings, its entity (records 0000 and 0005) and its accounting office (record 0100); a
-- branch without SPED settings has no row.
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_ABERTURA_ARQUIVO_DIGITAL AS
SELECT b.*, s.DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO, s.NR_PADRAO_VALOR_UNITARIO_INVENTARIO,
  COALESCE(s.X_BLOCO_K, false) AS X_BLOCO_K, COALESCE(s.X_C170_MODELO_55, false) AS X_C170_MODELO_55,
  COALESCE(s.X_SERVICOS_C170, false) AS X_SERVICOS_C170, s.DS_PERFIL, s.NR_INDICADOR_ATIVIDADE,
  e.DS_ENTIDADE, e.DS_FANTASIA, e.NR_CPFCNPJ, e.NR_IE, e.NR_INSCMUNICIPAL, e.NR_IE_SUFRAMA, e.DS_ENDERECO, e.NR_NUMERO,
  e.DS_COMPLEMENTO, e.DS_BAIRRO, e.NR_CEP, e.NR_TELEFONE, e.DS_EMAIL, c.CD_RAIS, c.DS_UF,
  ct.DS_ENTIDADE AS DS_CONTADOR, ct.NR_CPFCNPJ AS NR_CPFCNPJ_CONTADOR, ct.NR_CEP AS NR_CEP_CONTADOR,
  ct.DS_ENDERECO AS DS_ENDERECO_CONTADOR, ct.NR_NUMERO AS NR_NUMERO_CONTADOR, ct.DS_COMPLEMENTO AS DS_COMPLEMENTO_CONTADOR,
  ct.DS_BAIRRO AS DS_BAIRRO_CONTADOR, ct.NR_TELEFONE AS NR_TELEFONE_CONTADOR, ct.DS_EMAIL AS DS_EMAIL_CONTADOR,
  cc.CD_RAIS AS CD_RAIS_CONTADOR
FROM TBL_EMPRESAS_FILIAIS b
JOIN TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED s ON s.CD_EMPRESA = b.CD_EMPRESA AND s.CD_FILIAL = b.CD_FILIAL
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = b.CD_ENTIDADE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENTIDADES ct ON ct.CD_ENTIDADE = b.CD_ENTIDADE_ESCRITORIO_CTB
LEFT JOIN TBL_ENDERECO_CIDADES cc ON cc.CD_CIDADE = ct.CD_CIDADE;

-- Records 1100/1105 (exports): the export data of sale invoices and of other invoices, and their
-- exported items with the item columns of record 0200. Record 1600: card sales per card operator.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1100 AS
SELECT h.CD_EMPRESA, h.CD_FILIAL, h.DT_EMISSAO, h.CD_LANCAMENTO, x.NR_DECLARACAO, x.DT_DECLARACAO,
  NULL::integer AS NR_TIPO_DOCUMENTO, NULL::integer AS NR_TIPO_EXPORTACAO, x.NR_REGISTRO_EXPORTACAO, x.DT_REGISTRO_EXPORTACAO,
  x.NR_CONHECIMENTO_EMBARQUE, x.DT_CONHECIMENTO_EMBARQUE, x.DS_TIPO_CONHECIMENTO_EMBARQUE, x.CD_PAIS_DESTINO,
  x.DT_AVERBACAO_DECLARACAO_EXPORTACAO
FROM TBL_NOTAS_FATURAMENTO_EXPORTACAO x JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = x.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1100 AS
SELECT i.CD_EMPRESA, i.CD_FILIAL, i.DT_EMISSAO, i.CD_NOTA, x.NR_DECLARACAO, x.DT_DECLARACAO,
  NULL::integer AS NR_TIPO_DOCUMENTO, NULL::integer AS NR_TIPO_EXPORTACAO, x.NR_REGISTRO_EXPORTACAO, x.DT_REGISTRO_EXPORTACAO,
  x.NR_CONHECIMENTO_EMBARQUE, x.DT_CONHECIMENTO_EMBARQUE, x.DS_TIPO_CONHECIMENTO_EMBARQUE, x.CD_PAIS_DESTINO,
  x.DT_AVERBACAO_DECLARACAO_EXPORTACAO
FROM TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO x JOIN SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS i ON i.CD_NOTA = x.CD_NOTA AND i.CD_ITEM = x.CD_ITEM_NF;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1105 AS
SELECT i.*, i.NR_SERIE_NF AS NR_SERIE_DANFE
FROM SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_NOTAS_FATURAMENTO_ITENS_EXPORTACAO x ON x.CD_LANCAMENTO = i.CD_LANCAMENTO AND x.CD_ITEM_NF = i.CD_ITEM;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1105 AS
SELECT i.*, NULL::varchar AS NR_SERIE_DANFE
FROM SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS_ITENS_EXPORTACAO x ON x.CD_NOTA = i.CD_NOTA AND x.CD_ITEM_NF = i.CD_ITEM;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_1600 AS
SELECT CD_EMPRESA, CD_FILIAL, DT_EMISSAO, CD_CLIENTE AS CD_ENTIDADE, VL_CARTAO_CREDITO, VL_CARTAO_DEBITO
FROM TBL_FINANCEIRO_TITULOS_ARECEBER
WHERE COALESCE(VL_CARTAO_CREDITO, 0) + COALESCE(VL_CARTAO_DEBITO, 0) > 0;


-- ---------------------------------------------------------------------------------------------
-- Tax bookkeeping integration (jalneMex's frm_Integracao_Mivorio_Tributario / Mivorio_Tributario):
-- the company's export settings and the documents' headers and totals per CFOP and ICMS rate
-- that the fiscal exports (sales, purchases, incoming other notes, CT-e) read.
-- ---------------------------------------------------------------------------------------------
CREATE TABLE TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (
  CD_EMPRESA integer PRIMARY KEY,
  CD_EMPRESA_MIVORIO integer,
  -- The services' ICMS detail setting the PDV receipts' export reads.
  NR_EXPORTACAO_SERVICOS_DETALHAMENTO_ICMS integer,
  X_CONTABILIZA_BAIXA_OUTRA_FILIAL boolean,
  X_INTEGRAR_DESDOBRAMENTO_CUSTO_CONFORME_VL_LANCAMENTO_CONTABIL boolean,
  X_INTEGRAR_PRODUTO_REFERENCIA integer,
  X_REGISTRO_A boolean, X_REGISTRO_B boolean, X_REGISTRO_F boolean, X_REGISTRO_G boolean, X_REGISTRO_H boolean,
  X_REGISTRO_M boolean, X_REGISTRO_O boolean, X_REGISTRO_R boolean,
  X_VALIDAR_PERIODO_TRIBUTARIO boolean,
  X_WEBSERVICE_ATUALIZA_CLIENTE boolean,
  X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA boolean,
  X_WEBSERVICE_CONTA_CONTABIL_DETALHAMENTO boolean,
  X_WEBSERVICE_DOCUMENTO_NFSE boolean,
  X_WEBSERVICE_SAIDA_CENTRO_CUSTO boolean,
  X_WEBSERVICE_SAIDA_COBRANCA boolean,
  X_WEBSERVICE_SAIDA_ITENS boolean,
  X_WEBSERVICE_SAIDA_PESSOA boolean,
  X_WEBSERVICE_SAIDA_PIS_COFINS boolean,
  X_WEBSERVICE_SAIDA_PRODUTO boolean,
  X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA boolean,
  X_WEBSERVICE_SAIDA_ST boolean,
  -- The rest of the settings ConfiguracaoExportacaoCtb.CarregarConfiguracao reads (the subgroups
  -- are one text of codes separated by semicolons).
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY,
  CD_MOVIMENTO_APRESENTACAO_INVENTARIO integer,
  DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO varchar,
  NR_EXPORTAR_NFSE_VALOR_TOTAL integer,
  X_CONTABILIZAR_DESCONTO_FINANCEIRO_NF_FATURAMENTO boolean,
  X_EXPORTAR_VALOR_BRUTO_RECEITA_PIS_COFINS_ECF boolean,
  X_REGISTRO_C boolean, X_REGISTRO_D boolean, X_REGISTRO_E boolean, X_REGISTRO_J boolean, X_REGISTRO_K boolean,
  X_WEBSERVICE_ATUALIZA_FORNECEDOR boolean,
  X_WEBSERVICE_ATUALIZA_PRODUTO_ENTRADA boolean,
  X_WEBSERVICE_ENTRADA_CENTRO_CUSTO boolean,
  X_WEBSERVICE_ENTRADA_COBRANCA boolean,
  X_WEBSERVICE_ENTRADA_DESCONTA_FUNRURAL boolean,
  X_WEBSERVICE_ENTRADA_EXTENSAO_CFOP boolean,
  X_WEBSERVICE_ENTRADA_ITENS boolean,
  X_WEBSERVICE_ENTRADA_PESSOA boolean,
  X_WEBSERVICE_ENTRADA_PIS_COFINS boolean,
  X_WEBSERVICE_ENTRADA_PRODUTO boolean,
  X_WEBSERVICE_ENTRADA_PRODUTO_REFERENCIA boolean,
  X_WEBSERVICE_ENTRADA_ST boolean,
  X_WEBSERVICE_SAIDA_COMBUSTIVEL boolean,
  X_WEBSERVICE_SAIDA_EMITENTE boolean,
  X_WEBSERVICE_SAIDA_EXTENSAO_CFOP boolean,
  X_WEBSERVICE_SAIDA_RETIDO boolean
);
-- The participant of a document as the tax database's PESSOA finds it (CPF/CNPJ, sequence, state, country).
CREATE VIEW SEL_EXPORTAR_MIVORIO_PARTICIPANTES AS
SELECT e.CD_ENTIDADE, e.NR_CPFCNPJ, e.NR_SEQUENCIAL, c.DS_UF, p.CD_PAIS_BACEN, NULL::boolean AS X_PRODUTOR_RURAL
FROM TBL_ENTIDADES e
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.CD_ESTADO = c.CD_ESTADO
LEFT JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = s.CD_PAIS;
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO AS
SELECT n.CD_LANCAMENTO, n.CD_EMPRESA, n.CD_FILIAL, n.CD_STATUS, n.CD_CLIENTE AS CD_ENTIDADE_PARTICIPANTE, n.DT_EMISSAO, f.CD_FILIAL_MIVORIO, CAST(n.NR_DOCUMENTO AS varchar) AS NR_DOCUMENTO,
  COALESCE(n.DS_ESPECIE, s.DS_ESPECIE_NF) AS DS_ESPECIE_NF, COALESCE(n.NR_SERIE_NF, CAST(s.NR_SERIE_DANFE AS varchar)) AS DS_SERIE, n.VL_TOTAL, x.NR_CPFCNPJ, x.NR_SEQUENCIAL, x.DS_UF, x.CD_PAIS_BACEN, x.X_PRODUTOR_RURAL,
  -- The accounting file's C line: documents as text (the export strips their punctuation and tests
  -- the registration for ISENTO), the IPI base summed from the items (compared with 0).
  n.CD_SERIE_NF, s.NR_SERIE_DANFE, COALESCE(n.CD_SINTEGRA, s.CD_SINTEGRA) AS CD_SINTEGRA, n.CD_FRETE, fp.CD_TIPO_PAGAMENTO, c.DS_CIDADE,
  COALESCE(x.NR_CPFCNPJ, '') AS NR_CPFCNPJ_CLIENTE, COALESCE(e.NR_IE, '') AS NR_IE_CLIENTE, COALESCE(fe.NR_CPFCNPJ, '') AS NR_CPFCNPJ_FILIAL,
  n.DS_OBS, n.NR_CHAVE_NFE, COALESCE(t.VL_BASE_IPI, 0) AS VL_BASE_IPI, n.VL_IPI, n.VL_DESCONTO, n.VL_FRETE, n.VL_SEGURO, n.VL_OUTRAS
FROM TBL_NOTAS_FATURAMENTO n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = COALESCE(n.CD_SERIE_NF, n.CD_SERIE)
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = n.CD_CLIENTE
LEFT JOIN (SELECT CD_LANCAMENTO, SUM(VL_BASE_IPI) AS VL_BASE_IPI FROM TBL_NOTAS_FATURAMENTO_ITENS GROUP BY CD_LANCAMENTO) t ON t.CD_LANCAMENTO = n.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP AS
-- Per CFOP and rate, with the note's payment type; no table holds the accounting extensions or the
-- table code (NULL), nor where a value outside the ICMS base goes (0, other: the export compares it with 1).
-- An item's accounting value: its total less its discounts, with its shares of the note's charges, its IPI and ST, as the note's total.
SELECT i.CD_LANCAMENTO, i.DS_CFOP, i.AL_ICMS, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TABELA_CONTABIL, SUM(COALESCE(i.VL_TOTAL, 0) - COALESCE(i.VL_DESCONTO_ITEM, 0) - COALESCE(i.VL_DESCONTO_RATEADO, 0) + COALESCE(i.VL_FRETE, 0)
  + COALESCE(i.VL_SEGURO, 0) + COALESCE(i.VL_OUTRAS, 0) + COALESCE(i.VL_IPI, 0) + COALESCE(i.VL_ICMS_SUBST, 0)) AS VL_CONTABIL, SUM(i.VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(i.VL_ICMS) AS VL_ICMS
FROM TBL_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = i.CD_LANCAMENTO
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO
GROUP BY i.CD_LANCAMENTO, i.DS_CFOP, i.AL_ICMS, fp.CD_TIPO_PAGAMENTO;
CREATE VIEW SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA AS
SELECT n.CD_ENTRADA AS CD_LANCAMENTO, n.CD_ENTRADA, n.CD_EMPRESA, n.CD_FILIAL, n.CD_STATUS, n.DT_EMISSAO, n.DT_ENTRADA, f.CD_FILIAL_MIVORIO, n.CD_FORNECEDOR AS CD_ENTIDADE_PARTICIPANTE,
  CAST(n.NR_DOCUMENTO AS varchar) AS NR_DOCUMENTO, n.DS_ESPECIE AS DS_ESPECIE_NF, n.DS_ESPECIE, n.DS_SERIE, n.DS_SUBSERIE, n.VL_TOTAL,
  x.NR_CPFCNPJ, x.NR_SEQUENCIAL, x.DS_UF, x.CD_PAIS_BACEN, x.X_PRODUTOR_RURAL,
  -- The accounting file's C line: documents and notes as text (the export strips their punctuation),
  -- the IPI summed from the items (compared with 0), and no FUNRURAL (no purchase column holds it).
  COALESCE(x.NR_CPFCNPJ, '') AS NR_CPFCNPJ_FORNECEDOR, COALESCE(fe.NR_CPFCNPJ, '') AS NR_CPFCNPJ_FILIAL, x.DS_UF AS DS_UF_ORIGEM,
  COALESCE(n.DS_OBS, '') AS DS_OBS, n.CD_SINTEGRA, n.CD_FRETE, n.NR_CHAVE_NFE, n.VL_DESCONTO, n.VL_FRETENF, n.VL_SEGURO, n.VL_OUTRAS,
  COALESCE(t.VL_BASE_IPI, 0) AS VL_BASE_IPI, COALESCE(t.VL_IPI, 0) AS VL_IPI, NULL::numeric(18,4) AS VL_BASE_FUNRURAL,
  NULL::numeric(18,4) AS VL_FUNRURAL
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = n.CD_FORNECEDOR
LEFT JOIN (SELECT CD_ENTRADA, SUM(VL_BASE_IPI) AS VL_BASE_IPI, SUM(VL_IPI) AS VL_IPI FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS GROUP BY CD_ENTRADA) t
  ON t.CD_ENTRADA = n.CD_ENTRADA;
CREATE VIEW SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CFOP AS
-- Per CFOP and rate, with the note's payment type; no table holds the accounting extensions or the
-- table code (NULL), nor where a value outside the ICMS base goes (0, other: the export compares it with 1).
SELECT i.CD_ENTRADA AS CD_LANCAMENTO, i.CD_ENTRADA, CAST(c.CD_CFOP_CONTRIBUINTE AS varchar) AS DS_CFOP, i.AL_ICMS, fp.CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, 0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TABELA_CONTABIL,
  SUM(i.VL_TOTAL) AS VL_CONTABIL, SUM(i.VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(i.VL_ICMS) AS VL_ICMS
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i
JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA n ON n.CD_ENTRADA = i.CD_ENTRADA
LEFT JOIN TBL_CME c ON c.CD_CME = i.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO
GROUP BY i.CD_ENTRADA, c.CD_CFOP_CONTRIBUINTE, i.AL_ICMS, fp.CD_TIPO_PAGAMENTO;
-- Other notes issued as entries: CD_OPERACAO 1 = entry, as the screen filters them, that of the note's
-- document type (CD_TIPODOCUMENTO, which the window writes), else its own; the note's date of entry is
-- its NF-e exit/entry date; its species its own, else its series', and its series the one its NF-e prints,
-- as the exits' export takes them.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA AS
SELECT n.CD_NOTA AS CD_LANCAMENTO, n.CD_NOTA, COALESCE(t.CD_OPERACAO, n.NR_OPERACAO) AS CD_OPERACAO, n.CD_EMPRESA, n.CD_FILIAL, n.CD_STATUS, n.DT_EMISSAO, n.CD_SERIE_NF, f.CD_FILIAL_MIVORIO,
  CAST(n.NR_DOCUMENTO AS varchar) AS NR_DOCUMENTO, n.DT_SAIDA AS DT_ENTRADA, COALESCE(n.DS_ESPECIE, s.DS_ESPECIE_NF) AS DS_ESPECIE_NF,
  CAST(s.NR_SERIE_DANFE AS varchar) AS DS_SERIE, n.VL_TOTAL, x.NR_CPFCNPJ, x.NR_SEQUENCIAL, x.DS_UF, x.CD_PAIS_BACEN, x.X_PRODUTOR_RURAL, s.CD_SINTEGRA,
  n.CD_ENTIDADE AS CD_ENTIDADE_PARTICIPANTE
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = n.CD_SERIE_NF
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = n.CD_ENTIDADE
LEFT JOIN TBL_TIPO_DOCUMENTOS t ON t.CD_TIPODOCUMENTO = n.CD_TIPODOCUMENTO
WHERE COALESCE(t.CD_OPERACAO, n.NR_OPERACAO) = 1;
-- An item's accounting value: its total less its discounts, with its shares of the note's charges, its IPI and ST, so that the rows sum to the note's total.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_CFOP AS
SELECT i.CD_NOTA AS CD_LANCAMENTO, i.DS_CFOP, i.AL_ICMS, SUM(COALESCE(i.VL_TOTAL, 0) - COALESCE(i.VL_DESCONTO_ITEM, 0) - COALESCE(i.VL_DESCONTO_RATEADO, 0) + COALESCE(i.VL_FRETE, 0)
  + COALESCE(i.VL_SEGURO, 0) + COALESCE(i.VL_OUTRAS, 0) + COALESCE(i.VL_IPI, 0) + COALESCE(i.VL_ICMS_SUBST, 0)) AS VL_CONTABIL, SUM(i.VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(i.VL_ICMS) AS VL_ICMS
FROM TBL_NOTAS_EMITIDAS_ITENS i
GROUP BY i.CD_NOTA, i.DS_CFOP, i.AL_ICMS;
-- A freight bill's participant is its service taker (0 sender, 1 dispatcher, 2 receiver, 3 addressee, 4 other).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE AS
SELECT c.CD_CONHECIMENTO AS CD_LANCAMENTO, c.CD_CONHECIMENTO, c.CD_EMPRESA, c.CD_FILIAL, c.CD_STATUS, c.DT_EMISSAO, f.CD_FILIAL_MIVORIO,
  CAST(c.NR_CONHECIMENTO AS varchar) AS NR_DOCUMENTO, 'CTE'::varchar AS DS_ESPECIE_NF, c.NR_SERIE AS DS_SERIE, c.VL_TOTAL, x.NR_CPFCNPJ,
  x.NR_SEQUENCIAL, x.DS_UF, x.CD_PAIS_BACEN, x.X_PRODUTOR_RURAL,
  -- The accounting file's C line: the taker's and the addressee's documents as text (the export
  -- strips their punctuation and tests the registrations for ISENTO), no IPI (base 0, compared
  -- with 0) and no insurance value (no column holds them); the D line takes the bill's value.
  c.CD_TOMADOR_SERVICO, COALESCE(x.NR_CPFCNPJ, '') AS NR_CPFCNPJ_CLIENTE, COALESCE(te.NR_IE, '') AS NR_IE_CLIENTE, tc.DS_CIDADE,
  COALESCE(de.NR_CPFCNPJ, '') AS NR_CPFCNPJ_DESTINATARIO, COALESCE(de.NR_IE, '') AS NR_IE_DESTINATARIO, dc.DS_UF AS DS_UF_DESTINATARIO,
  dc.DS_CIDADE AS DS_CIDADE_DESTINATARIO, COALESCE(fe.NR_CPFCNPJ, '') AS NR_CPFCNPJ_FILIAL, s.NR_SERIE_DANFE, COALESCE(s.CD_SINTEGRA, 57) AS CD_SINTEGRA, c.CD_FRETE,
  fp.CD_TIPO_PAGAMENTO, c.DS_OBS, c.NR_CHAVE_CTE AS NR_CHAVE_NFE, 0::numeric(18,4) AS VL_BASE_IPI, NULL::numeric(18,4) AS VL_IPI,
  c.VL_DESCONTO, c.VL_FRETE, NULL::numeric(18,4) AS VL_SEGURO, c.VL_OUTROS AS VL_OUTRAS, c.VL_TOTAL AS VL_CONTABIL, te.CD_ENTIDADE AS CD_ENTIDADE_PARTICIPANTE
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE c
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = c.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = c.CD_SERIE_NF
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = c.CD_FORMA_PAGAMENTO
LEFT JOIN TBL_ENTIDADES te ON te.CD_ENTIDADE = CASE c.CD_TOMADOR_SERVICO WHEN 1 THEN c.CD_TRANSPORTADOR_EXPEDIDOR
  WHEN 2 THEN c.CD_TRANSPORTADOR_RECEBEDOR WHEN 3 THEN c.CD_DESTINATARIO WHEN 4 THEN c.CD_OUTROS_TOMADOR ELSE c.CD_REMETENTE END
LEFT JOIN TBL_ENDERECO_CIDADES tc ON tc.CD_CIDADE = te.CD_CIDADE
LEFT JOIN TBL_ENTIDADES de ON de.CD_ENTIDADE = c.CD_DESTINATARIO
LEFT JOIN TBL_ENDERECO_CIDADES dc ON dc.CD_CIDADE = de.CD_CIDADE
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = te.CD_ENTIDADE;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_CFOP AS
-- The bill's nature with its status and payment type; no table holds the accounting extensions or the
-- table code (NULL), nor where a value outside the ICMS base goes (0, other: the export compares it with 1).
SELECT c.CD_CONHECIMENTO AS CD_LANCAMENTO, c.CD_CONHECIMENTO, c.CD_STATUS, c.DS_CFOP, c.AL_ICMS, fp.CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, 0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TABELA_CONTABIL,
  c.VL_TOTAL AS VL_CONTABIL, c.VL_BASE_ICMS, c.VL_ICMS
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE c
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = c.CD_FORMA_PAGAMENTO;

-- SPED Fiscal inventory (block H and the inventory's 0200/0190): each material's stock of a
-- branch with the material's brand, group, subgroup and unit and the company's and branch's
-- names and documents, as GeracaoBlocoH, GeracaoBloco0 and frm_Exportar_SPED_Fiscal copy them
-- into TMP_INVENTARIO (and the block K stock, from the material's first kardex movement on); and the cost history the inventory's unit values come from (its average
-- cost, VL_CUSTO_MEDIO, the settings' default).
CREATE VIEW SEL_MATERIAIS_ESTOQUE_SPEDFISCAL AS
SELECT b.*, m.AL_ICMS_DENTRO_UF, m.CD_CEST, m.CD_CODBARRA, NULL::integer AS CD_EX, m.CD_GENERO, m.CD_IDENTIFICACAO, m.CD_NCM,
  m.CD_TIPO_ITEM, m.DS_MATERIAL, u.DS_ABREVIATURA AS DS_UNIDADE_ABREVIATURA, u.DS_ABREVIATURA AS DS_UNIDADE,
  NULL::numeric(18,4) AS NR_ESTOQUE_POSICAO, NULL::integer AS NR_INDICADOR_PROPRIEDADE, NULL::integer AS CD_ENTIDADE_PROPRIEDADE, NULL::numeric(18,4) AS VL_CUSTO_MEDIO_POSICAO,
  m.CD_MARCA, ma.DS_MARCA, sg.CD_GRUPO, g.DS_GRUPO, m.CD_SUBGRUPO, sg.DS_SUBGRUPO,
  em.DS_EMPRESA, ee.NR_CPFCNPJ AS NR_CNPJ_EMPRESA, ee.NR_IE AS NR_IE_EMPRESA,
  f.DS_FILIAL, fe.NR_CPFCNPJ AS NR_CNPJ_FILIAL, fe.NR_IE AS NR_IE_FILIAL,
  (SELECT MIN(k.DT_LANCAMENTO) FROM TBL_MATERIAIS_KARDEX_ESTOQUE k WHERE k.CD_EMPRESA = b.CD_EMPRESA AND k.CD_FILIAL = b.CD_FILIAL AND k.CD_MATERIAL = b.CD_MATERIAL) AS DT_MOVKARDEX
FROM TBL_MATERIAIS_ESTOQUE b
JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = b.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
LEFT JOIN TBL_MATERIAIS_MARCA ma ON ma.CD_MARCA = m.CD_MARCA
LEFT JOIN TBL_MATERIAIS_SUBGRUPO sg ON sg.CD_SUBGRUPO = m.CD_SUBGRUPO
LEFT JOIN TBL_MATERIAIS_GRUPO g ON g.CD_GRUPO = sg.CD_GRUPO
LEFT JOIN TBL_EMPRESAS em ON em.CD_EMPRESA = b.CD_EMPRESA
LEFT JOIN TBL_ENTIDADES ee ON ee.CD_ENTIDADE = em.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = b.CD_EMPRESA AND f.CD_FILIAL = b.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE;
-- Third-party stock (SPED Fiscal's "Gerar Inventário Estoque Terceiros"): the movements that
-- frm_Exportar_SPED_Fiscal adds to TMP_INVENTARIO, and the stock counts (apurações) and their
-- items that block H reads (InventarioEstoqueTerceiro, InventarioEstoqueTerceiroItem). No table of
-- this schema records stock held by or for third parties, so they come with the columns their
-- callers read and no rows.
CREATE VIEW SEL_MATERIAIS_APURACAO_INVENTARIO_TERCEIROS AS
SELECT NULL::integer AS CD_EMPRESA, NULL::integer AS CD_FILIAL, NULL::integer AS CD_MATERIAL, NULL::integer AS CD_MARCA, NULL::varchar AS DS_MARCA,
  NULL::varchar AS DS_MATERIAL, NULL::varchar AS DS_UNIDADE, NULL::varchar AS DS_EMPRESA, NULL::integer AS CD_GRUPO, NULL::varchar AS DS_GRUPO,
  NULL::integer AS CD_SUBGRUPO, NULL::varchar AS DS_SUBGRUPO, NULL::varchar AS NR_CNPJ_EMPRESA, NULL::varchar AS NR_IE_EMPRESA, NULL::varchar AS DS_FILIAL,
  NULL::varchar AS NR_CNPJ_FILIAL, NULL::varchar AS NR_IE_FILIAL, NULL::integer AS CD_ENTIDADE_PROPRIEDADE, NULL::numeric(18,4) AS NR_QUANTIDADE_ENTRADA,
  NULL::numeric(18,4) AS NR_QUANTIDADE_SAIDA, NULL::numeric(18,4) AS VL_UNITARIO, NULL::numeric(18,4) AS VL_TOTAL, NULL::timestamp AS DT_LANCAMENTO
WHERE false;
CREATE VIEW SEL_TMP_INVENTARIO_APURACAO_ESTOQUE_TERCEIROS AS
SELECT NULL::integer AS CD_LANCAMENTO, NULL::integer AS CD_USUARIO, NULL::integer AS CD_USUARIO_GERA_SPED, NULL::timestamp AS DT_LANCAMENTO
WHERE false;
CREATE VIEW SEL_MATERIAIS_APURACAO_ESTOQUE_TERCEIROS AS
SELECT NULL::integer AS CD_LANCAMENTO, NULL::integer AS CD_EMPRESA, NULL::integer AS CD_FILIAL, NULL::integer AS CD_ENTIDADE, NULL::varchar AS DS_ENTIDADE,
  NULL::timestamp AS DT_LANCAMENTO
WHERE false;
CREATE VIEW SEL_MATERIAIS_APURACAO_ESTOQUE_TERCEIROS_ITENS AS
SELECT NULL::integer AS CD_LANCAMENTO, NULL::integer AS CD_ID, NULL::integer AS CD_ITEM, NULL::integer AS CD_MATERIAL, NULL::numeric(18,4) AS NR_QUANTIDADE_SAIDA,
  NULL::numeric(18,4) AS NR_QUANTIDADE_ENTRADA, NULL::numeric(18,4) AS VL_UNITARIO, NULL::numeric(18,4) AS VL_TOTAL, NULL::timestamp AS DT_LANCAMENTO,
  NULL::integer AS NR_INDICADOR_PROPRIEDADE, NULL::varchar AS DS_INDICADOR_PROPRIEDADE
WHERE false;
CREATE VIEW SEL_MATERIAIS_KARDEX_CUSTO AS
SELECT b.* FROM TBL_MATERIAIS_KARDEX_CUSTO b;
-- The inventory's items with the material's tax grid and nature (GeracaoBlocoH's H010 natures
-- and CSTs read CD_GRADE_TRIBUTARIA and CD_CME_DUF) and its identification code, the item code
-- of 0200 and H010 under TBL_EMPRESAS.NR_CODIGO_PRODUTO_NFE 1 (block H's refill leaves it out).
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_H010 AS SELECT b.CD_EMPRESA, b.CD_ENTIDADE_PROPRIEDADE, b.CD_FILIAL, b.CD_GRUPO, b.CD_MARCA,
  b.CD_MATERIAL, b.CD_SUBGRUPO, b.CD_USUARIO, b.DS_EMPRESA, b.DS_FILIAL, b.DS_GRUPO, b.DS_MARCA, b.DS_MATERIAL, b.DS_SUBGRUPO,
  b.DS_UNIDADE, b.NR_CNPJ_EMPRESA, b.NR_CNPJ_FILIAL, b.NR_ESTOQUE_ATUAL, b.NR_ESTOQUE_POSICAO, b.NR_IE_EMPRESA, b.NR_IE_FILIAL,
  b.NR_INDICE, b.NR_QUANTIDADE_ENTRADA, b.NR_QUANTIDADE_SAIDA, b.VL_CUSTO_MEDIO, b.VL_CUSTO_MEDIO_POSICAO, b.VL_TOTAL, b.VL_UNITARIO,
  (SELECT l.CD_IDENTIFICACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IDENTIFICACAO,
  (SELECT l.AL_ICMS_DENTRO_UF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS AL_ICMS_DENTRO_UF,
  (SELECT l.CD_CEST FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CEST,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  (SELECT l.CD_CONTA_CONTABIL_SPED FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CONTA_CONTABIL_SPED,
  NULL::integer AS CD_EX,
  (SELECT l.CD_GENERO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GENERO,
  (SELECT l.CD_IMPORTACAO FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_IMPORTACAO,
  (SELECT l.CD_NCM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_NCM,
  NULL::integer AS CD_PARTICIPANTE,
  (SELECT l.CD_TIPO_ITEM FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_TIPO_ITEM,
  b.DS_UNIDADE AS DS_UNIDADE_ABREVIATURA,
  NULL::integer AS NR_INDICADOR_PROPRIEDADE,
  (SELECT l.VL_VENDA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS VL_VENDA,
  (SELECT l.CD_GRADE_TRIBUTARIA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_GRADE_TRIBUTARIA,
  (SELECT l.CD_CME_DUF FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CME_DUF
FROM TMP_INVENTARIO b;

-- jalneMex frm_Importar_Dados (order import): the status flow of the company.
CREATE TABLE TBL_EMPRESAS_FLUXOGRAMA_FATURAMENTO (
  CD_EMPRESA integer,
  CD_ITEM integer,
  CD_STATUS integer
);

-- jalneMex NFS-e settings of a branch (nfse_proprio.Ambiente_NFSE and Get_Configuracoes_NFSE, which
-- nfse's sending reads; the RPS exports; prjPDV's settings search): environment (1 production,
-- 2 homologation), the municipal login and the service address.
CREATE TABLE TBL_NFSE_CONFIGURACOES (
  CD_CONFIGURACAO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  NR_AMBIENTE integer,
  NR_CPFCNPJ varchar,
  DS_SENHA varchar,
  DS_CODIGO_NFSE varchar,
  DS_CHAVE_NFSE varchar,
  DS_URL_NFSE varchar,
  NR_INSCRICAO_MOBILIARIA integer,
  NR_REGIME_TRIBUTACAO integer,
  X_INCENTIVO_CULTURAL boolean
);
CREATE VIEW SEL_NFSE_CONFIGURACOES AS SELECT c.*, f.DS_FILIAL,
  (SELECT l.NR_INSCMUNICIPAL FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = f.CD_ENTIDADE) AS NR_INSCMUNICIPAL_FILIAL,
  (SELECT m.DS_CIDADE FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES m ON m.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = f.CD_ENTIDADE) AS DS_CIDADE_FILIAL,
  (SELECT m.DS_UF FROM TBL_ENTIDADES l JOIN TBL_ENDERECO_CIDADES m ON m.CD_CIDADE = l.CD_CIDADE WHERE l.CD_ENTIDADE = f.CD_ENTIDADE) AS DS_UF_FILIAL
FROM TBL_NFSE_CONFIGURACOES c
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = c.CD_EMPRESA AND f.CD_FILIAL = c.CD_FILIAL;

-- The tax database connection a company integrates with (frm_Integracao_Mivorio_Tributario picks it
-- when no code is typed).
CREATE TABLE TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO (
  CD_EMPRESA integer PRIMARY KEY,
  CD_CONEXAO_INTEGRACAO integer
);


-- NF-e/NFS-e web-service addresses of a branch (prjPDV's frm_Fisco_WebServices; read by the NF-e
-- and NFS-e sending through DS_URL).
CREATE TABLE TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE (
  CD_WEBSERVICE integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  DS_URL varchar,
  DS_SERVICO varchar,
  DS_SCHEMA varchar,
  CD_USUARIO integer,
  CD_USUARIOAT integer,
  DT_CADASTRO timestamp DEFAULT now(),
  DT_ATUALIZACAO timestamp
);
CREATE VIEW SEL_PDV_CONFIGURACOES_FISCO_WEBSERVICE AS SELECT b.*,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_EMPRESA = b.CD_EMPRESA AND l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL
FROM TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE b;

-- ---------------------------------------------------------------------------------------------
-- I-SIMP (ANP) export, jalneMex's frm_Exportar_Outros.Gerar_Arquivo_ISimp: the control record and the movement sources
-- it reads, each with the columns its SQL names. The ANP registrations, installations, operation
-- codes, masses and unit conversions have no table in this schema, so the sources are plain
-- tables under the views' names, filled with the rows the export is to carry.
-- TMP_ISIMP: the movements of a user's run, for the subtotals, totals and stock lines.
-- ---------------------------------------------------------------------------------------------
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_CONTROLE (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  NR_REGISTRO_ANP varchar
);
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ENTRADAS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FRETE integer,
  CD_MATERIAL_ANP integer,
  CD_RAIS_ANP integer,
  DS_SERIE varchar,
  DT_EMISSAO timestamp,
  NR_CHAVE_NFE varchar,
  NR_CNAE varchar,
  NR_CPFCNPJ_ENTIDADE varchar,
  NR_DOCUMENTO integer,
  NR_INSTALACAO_ENTIDADE varchar,
  NR_INSTALACAO_FILIAL varchar,
  NR_MASSA_ANP numeric(18,4),
  NR_OPERACAO_ANP varchar,
  NR_OPERACAO_ANP_NAO_REGULADO varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_REGISTRO_ANP_FILIAL varchar,
  NR_UNIDADE_ANP integer,
  VL_CONVERSAO_UNIDADE_ISIMP numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_ENTRADAS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FRETE integer,
  CD_MATERIAL_ANP integer,
  CD_RAIS_ANP integer,
  DT_EMISSAO timestamp,
  NR_CHAVE_NFE varchar,
  NR_CNAE varchar,
  NR_CPFCNPJ_ENTIDADE varchar,
  NR_DECLARACAO integer,
  NR_DOCUMENTO integer,
  NR_DOCUMENTO_DI integer,
  NR_INSTALACAO_ENTIDADE varchar,
  NR_INSTALACAO_FILIAL varchar,
  NR_MASSA_ANP numeric(18,4),
  NR_OPERACAO_ANP varchar,
  NR_OPERACAO_ANP_NAO_REGULADO varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_REGISTRO_ANP_FILIAL varchar,
  NR_SERIE_DANFE varchar,
  NR_UNIDADE_ANP integer,
  VL_CONVERSAO_UNIDADE_ISIMP numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_NOTAS_FATURAMENTO (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FRETE integer,
  CD_MATERIAL integer,
  CD_MATERIAL_ANP integer,
  CD_RAIS_ANP integer,
  DS_MATERIAL varchar,
  DT_EMISSAO timestamp,
  NR_CHAVE_NFE varchar,
  NR_CNAE varchar,
  NR_CPFCNPJ_ENTIDADE varchar,
  NR_DOCUMENTO integer,
  NR_INSTALACAO_ENTIDADE varchar,
  NR_INSTALACAO_FILIAL varchar,
  NR_MASSA_ANP numeric(18,4),
  NR_OPERACAO_ANP varchar,
  NR_OPERACAO_ANP_NAO_REGULADO varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_REGISTRO_ANP_FILIAL varchar,
  NR_SERIE_DANFE varchar,
  NR_UNIDADE_ANP integer,
  VL_CONVERSAO_UNIDADE_ISIMP numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_SAIDAS (
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_FRETE integer,
  CD_MATERIAL_ANP integer,
  CD_RAIS_ANP integer,
  DT_EMISSAO timestamp,
  NR_CHAVE_NFE varchar,
  NR_CNAE varchar,
  NR_CPFCNPJ_ENTIDADE varchar,
  NR_DOCUMENTO integer,
  NR_INSTALACAO_ENTIDADE varchar,
  NR_INSTALACAO_FILIAL varchar,
  NR_MASSA_ANP numeric(18,4),
  NR_OPERACAO_ANP varchar,
  NR_OPERACAO_ANP_NAO_REGULADO varchar,
  NR_QUANTIDADE numeric(18,4),
  NR_REGISTRO_ANP_FILIAL varchar,
  NR_SERIE_DANFE varchar,
  NR_UNIDADE_ANP integer,
  VL_CONVERSAO_UNIDADE_ISIMP numeric(18,4),
  VL_TOTAL numeric(18,4),
  VL_UNITARIO numeric(18,4)
);
-- Production orders (Mivorio's IsimpRepositorio): what the orders produce (entries) and consume (exits).
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_ENTRADAS (
  LIKE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ENTRADAS,
  CD_MATERIAL integer
);
CREATE TABLE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_SAIDAS (
  LIKE SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_ENTRADAS
);
CREATE TABLE TMP_ISIMP (
  CD_USUARIO integer,
  NR_REGISTRO_ANP varchar,
  NR_INSTALACAO_ANP varchar,
  NR_OPERACAO_ANP varchar,
  NR_CLASSE integer,
  CD_MATERIAL_ANP integer,
  NR_QUANTIDADE numeric(18,4),
  NR_QUANTIDADE_ANP numeric(18,4),
  CD_OPERACAO integer,
  X_ENTRADA boolean,
  NR_ESTOQUE_ANTERIOR numeric(18,4)
);
-- A material's additional data, with the I-SIMP unit conversion and mass the stock lines read.
CREATE VIEW SEL_MATERIAIS_DADOS_ADICIONAIS AS SELECT b.* FROM TBL_MATERIAIS_DADOS_ADICIONAIS b;

-- Payment forms linked to a payment form (prjPDV's Procedures.Relatorio_DANFE_SATCFe reads, for each of the till's forms,
-- the form linked to it and that form's name on the fiscal printer).
CREATE TABLE TBL_FINANCEIRO_FORMAS_PAGAMENTO_VINCULADA (
  CD_FORMA_PAGAMENTO integer,
  CD_FORMA_PAGAMENTO_VINCULADA integer
);
CREATE VIEW SEL_FINANCEIRO_FORMAS_PAGAMENTO_VINCULADA AS SELECT b.*,
  f.DS_FORMA_PAGAMENTO AS DS_FORMA_PAGAMENTO_VINCULADA, f.DS_FORMA_PAGAMENTO_ECF
FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO_VINCULADA b
JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO f ON f.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO_VINCULADA;

-- ---------------------------------------------------------------------------------------------
-- Tax bookkeeping export of outgoing other notes (jalneMex Mivorio_Tributario.LctoFisSai_Outras_Notas_Saidas,
-- Mivorio BuscarTributarioServico/IntegracaoContabilBancoDados, frm_Exportar_Contabilidade): the note's
-- participant, header, items, totals per CFOP, PIS/COFINS, DIFAL, tax substitution, cost split and
-- RS annexes. Outgoing notes are those of operation 2 (the entry view takes 1); their cost split is
-- TBL_CUSTOS_DESDOBRADOS origin 7 (frm_Outras_Notas deletes it with the note).
-- No table holds X_CONTABILIDADE (items sent to the bookkeeping: all of them), the untaxed
-- rebate (0) or the issuer form (0, the note is issued by the company itself).
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS AS
SELECT n.CD_NOTA AS CD_LANCAMENTO, e.CD_ENTIDADE, e.DS_ENTIDADE, e.NR_CPFCNPJ, e.NR_SEQUENCIAL, e.NR_IE, e.NR_IE_SUFRAMA, e.NR_INSCMUNICIPAL,
  e.DS_ENDERECO, e.NR_NUMERO, e.DS_COMPLEMENTO, e.DS_BAIRRO, e.NR_CEP, e.NR_DDD, e.NR_TELEFONE, e.DS_EMAIL, e.DS_HOME_PAGE,
  c.CD_RAIS, c.DS_UF, x.CD_PAIS_BACEN, (COALESCE(e.NR_IE_PRODUTOR_RURAL, '') <> '') AS X_PRODUTOR_RURAL, NULL::integer AS TIPOFORNECEDOR
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_ENTIDADE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = e.CD_ENTIDADE;

-- The note's header (CD_OPERACAO 2 = exit, as the screen filters them, that of its document type, else its
-- own); whether it references fiscal coupons is its document type's flag; its species its own, else its
-- series' (the note window writes none).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS AS
SELECT n.CD_NOTA AS CD_LANCAMENTO, n.CD_NOTA, COALESCE(td.CD_OPERACAO, n.NR_OPERACAO) AS CD_OPERACAO, n.CD_EMPRESA, n.CD_FILIAL, n.CD_ENTIDADE, n.CD_STATUS, n.CD_STATUS_NFE_RETORNO, n.DT_EMISSAO,
  CAST(n.NR_DOCUMENTO AS varchar) AS NR_DOCUMENTO, n.CD_SERIE_NF, COALESCE(n.DS_ESPECIE, s.DS_ESPECIE_NF) AS DS_ESPECIE_NF, s.DS_SERIE, s.NR_SERIE_DANFE, NULL::varchar AS DS_SUBSERIE,
  COALESCE(n.CD_SINTEGRA, s.CD_SINTEGRA) AS CD_SINTEGRA, f.CD_FILIAL_MIVORIO, n.CD_FRETE, NULL::integer AS CD_MENSAGEM,
  NULL::integer AS CD_CODIGO_HIST_FIS, NULL::varchar AS DS_CODIGO_HIST_FIS, fp.CD_TIPO_PAGAMENTO, NULL::integer AS NR_FORMA_PAGAMENTO_NFE,
  0 AS NR_FORMA_EMISSAO, NULL::varchar AS DS_ADICIONALISS, n.NR_CHAVE_NFE, NULL::varchar AS NR_CHAVE_NFE_REF, n.DS_OBS,
  p.DS_ENTIDADE, p.NR_CPFCNPJ, p.NR_CPFCNPJ AS NR_CPFCNPJ_FORNECEDOR, p.NR_SEQUENCIAL, p.NR_IE, e.NR_IE_PRODUTOR_RURAL,
  p.DS_ENDERECO, p.NR_NUMERO, p.DS_COMPLEMENTO, p.DS_BAIRRO, p.NR_CEP, p.NR_DDD, p.NR_TELEFONE, p.DS_EMAIL, p.DS_HOME_PAGE,
  c.DS_CIDADE, c.DS_CIDADE AS DS_CIDADE_ORIGEM, p.DS_UF, p.DS_UF AS DS_UF_ORIGEM, p.CD_RAIS, p.CD_PAIS_BACEN, p.X_PRODUTOR_RURAL,
  fe.NR_CPFCNPJ AS NR_CPFCNPJ_FILIAL,
  COALESCE((SELECT SUM(i.VL_BASE_IPI) FROM TBL_NOTAS_EMITIDAS_ITENS i WHERE i.CD_NOTA = n.CD_NOTA), 0) AS VL_BASE_IPI,
  n.VL_IPI, n.VL_DESCONTO, n.VL_FRETE, n.VL_SEGURO, n.VL_OUTRAS, n.VL_TOTAL, 0::numeric(18,4) AS VL_ABTNAOTRIBUTADO,
  td.X_CUPOM_REFERENCIADO
FROM TBL_NOTAS_EMITIDAS n
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = n.CD_SERIE_NF
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO
LEFT JOIN SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS p ON p.CD_LANCAMENTO = n.CD_NOTA
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = n.CD_ENTIDADE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_TIPO_DOCUMENTOS td ON td.CD_TIPODOCUMENTO = n.CD_TIPODOCUMENTO
WHERE COALESCE(td.CD_OPERACAO, n.NR_OPERACAO) = 2;

-- One row per item with its material's tax registration and the note's branch and payment type
-- (CD_INTF_BASE_ICMS: no table holds it and the exports compare it with 1, so 0, other).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS AS
SELECT i.CD_NOTA AS CD_LANCAMENTO, i.CD_NOTA, i.CD_ITEM, i.CD_MATERIAL, m.DS_MATERIAL, ee.NR_CPFCNPJ AS NR_CPFCNPJ_EMPRESA, m.CD_NCM,
  NULL::integer AS CD_GRUPO_MIVORIO_TRIBUTARIO, i.DS_UNIDADE, u.DS_ABREVIATURA, u.DS_UNIDADE AS UNIDADEMEDIDA, m.CD_TIPO_ITEM,
  m.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, m.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS,
  m.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, m.AL_PIS_DACON, m.AL_COFINS_DACON, m.CD_TIPO_APURACAO_DACON, m.CD_MATERIAL_DACON, m.X_GERA_DACON,
  m.AL_PIS_DACON_ENTRADA, m.AL_COFINS_DACON_ENTRADA, m.CD_REFERENCIA, m.CD_CODBARRA, m.CD_CONTA_CONTABIL_SPED,
  m.CD_PLANO_CONTA_RECEITA_EFD, m.CD_PLANO_CONTA_DESPESA_EFD, f.CD_FILIAL_MIVORIO, n.DT_EMISSAO, NULL::timestamp AS DT_ENTRADA,
  i.DS_CFOP, i.DS_SITTRIBUTARIA AS CD_SITTRIBUTARIA, cme.CD_SITTRIBUTARIA_IPI_ENTRADA, cme.CD_SITTRIBUTARIA_IPI_SAIDA,
  0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TIPO_ESTOQUE, cme.X_ESTOQUE, fp.CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  i.NR_QUANTIDADE, i.VL_UNITARIO, i.VL_TOTAL, i.VL_DESCONTO, i.VL_FRETE, i.VL_SEGURO, i.VL_OUTRAS, i.AL_ICMS, i.VL_BASE_ICMS, i.VL_ICMS,
  i.AL_ICMS_SUBST, i.AL_MARGEM_SUBST, i.VL_BASE_ICMS_SUBST, i.VL_ICMS_SUBST, i.AL_IPI, i.VL_BASE_IPI, i.VL_IPI,
  NULL::numeric(18,4) AS VL_FUNRURAL, 1 AS X_CONTABILIDADE
FROM TBL_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = i.CD_NOTA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_EMPRESAS em ON em.CD_EMPRESA = n.CD_EMPRESA
LEFT JOIN TBL_ENTIDADES ee ON ee.CD_ENTIDADE = em.CD_ENTIDADE
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
LEFT JOIN TBL_CME cme ON cme.CD_CME = i.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO;

-- Per item, as BuscarImpostosAgrupadosCfopAliquotaIcmsOutrasNotasSaida sums them per CFOP and rate; its accounting value as the entries'.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP AS
SELECT i.CD_LANCAMENTO, i.CD_NOTA, n.CD_STATUS, i.CD_ITEM, i.CD_FILIAL_MIVORIO, i.DS_CFOP, i.AL_ICMS, NULL::numeric(18,4) AS PR_FCP,
  (SELECT COALESCE(t.VL_TOTAL, 0) - COALESCE(t.VL_DESCONTO_ITEM, 0) - COALESCE(t.VL_DESCONTO_RATEADO, 0) + COALESCE(t.VL_FRETE, 0) + COALESCE(t.VL_SEGURO, 0)
     + COALESCE(t.VL_OUTRAS, 0) + COALESCE(t.VL_IPI, 0) + COALESCE(t.VL_ICMS_SUBST, 0) FROM TBL_NOTAS_EMITIDAS_ITENS t WHERE t.CD_NOTA = i.CD_NOTA AND t.CD_ITEM = i.CD_ITEM LIMIT 1) AS VL_CONTABIL,
  i.VL_BASE_ICMS, i.VL_ICMS, i.VL_ICMS_SUBST AS VL_ICMS_ST, NULL::numeric(18,4) AS VL_FCP_ICMS, NULL::numeric(18,4) AS VL_FCP_ST,
  i.CD_INTF_BASE_ICMS, i.CD_INTF_BASE_ICMS AS CD_INTERNO_FISCAL_BASE_ICMS, n.CD_STATUS_NFE_RETORNO, i.CD_TIPO_PAGAMENTO,
  i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, NULL::varchar AS DS_EXTENSAO_CONTABIL_FORMA_PAGAMENTO,
  NULL::integer AS CD_TABELA_CONTABIL, NULL::numeric AS NR_TIPO_IMPOSTO_INTEGRADO, NULL::boolean AS X_CREDITA_ICMS_ST
FROM SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = i.CD_NOTA;

CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PISCOFINS AS
SELECT i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL, i.CD_REFERENCIA, i.CD_FILIAL_MIVORIO, i.DS_CFOP, i.CD_TIPO_PAGAMENTO,
  i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, NULL::varchar AS DS_EXTENSAO_CONTABIL_FR_PGTO,
  i.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, i.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA AS CST_PIS_SAIDA,
  m.CD_SITTRIBUTARIA_COFINS_SAIDA AS CST_COFINS_SAIDA, i.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, i.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,
  i.NR_QUANTIDADE, NULL::numeric(18,4) AS NR_CAPACIDADE_UNIDADE, i.VL_TOTAL, i.VL_TOTAL AS VL_BASE_PIS, i.VL_TOTAL AS VL_RECEITA_PIS_COFINS,
  t.AL_PIS, t.VL_PIS, t.AL_COFINS, t.VL_COFINS, i.X_CONTABILIDADE
FROM SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS_ITENS t ON t.CD_NOTA = i.CD_NOTA AND t.CD_ITEM = i.CD_ITEM
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL;

-- Items with the interstate ICMS share (DIFAL) for a final consumer in another state, with the
-- note's status (the export counts the authorised ones).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_DIFAL AS
SELECT i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL, i.CD_REFERENCIA, i.CD_FILIAL_MIVORIO, p.DS_UF,
  t.VL_BC_ICMS_UF_DEST, t.PR_ICMS_FCP_UF_DEST, t.PR_ICMS_INTERNA_UF_DEST, t.PR_ICMS_INTEREST_UFS_ENVOL, t.PR_ICMS_PARTILHA,
  t.VL_ICMS_RELATIVO_FCP_UF_DEST, t.VL_ICMS_UF_DEST, t.VL_ICMS_UF_REMET, p2.CD_STATUS
FROM SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS_ITENS t ON t.CD_NOTA = i.CD_NOTA AND t.CD_ITEM = i.CD_ITEM
JOIN TBL_NOTAS_EMITIDAS p2 ON p2.CD_NOTA = i.CD_NOTA
LEFT JOIN SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_PESSOAS p ON p.CD_LANCAMENTO = i.CD_LANCAMENTO
WHERE COALESCE(t.VL_BC_ICMS_UF_DEST, 0) > 0;

-- Items with ICMS tax substitution; the fiscal operation is that of the note's complementary entry of the
-- item's product (CD_OPERACAO: the complements are numbered per product and rate, not per item).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA AS
SELECT i.CD_LANCAMENTO, i.CD_NOTA, i.CD_ITEM, i.CD_MATERIAL, i.CD_REFERENCIA, i.CD_FILIAL_MIVORIO, i.DS_CFOP, i.CD_TIPO_PAGAMENTO,
  i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, NULL::varchar AS DS_EXTENSAO_CONTABIL_FR_PGTO,
  (SELECT MIN(c.CD_OPERACAO) FROM TBL_NOTAS_EMITIDAS_COMPLEMENTARES c WHERE c.CD_NOTA = i.CD_NOTA AND c.CD_MATERIAL = i.CD_MATERIAL) AS CD_OPERACAO_FISCAL,
  NULL::integer AS CD_ANTECIPACAO, i.AL_ICMS, i.AL_ICMS_SUBST AS PR_ST, m.NR_PERCENTUAL_RED_ICMS, i.VL_BASE_ICMS_SUBST, i.VL_ICMS_SUBST,
  NULL::numeric(18,4) AS VL_BASE_ICMS_SUBST_RETIDO, NULL::numeric(18,4) AS VL_ICMS_SUBST_RETIDO, NULL::numeric(18,4) AS VL_FCP_ST_RET,
  COALESCE(i.VL_OUTRAS, 0) AS VL_DESPESAS_ACESSORIAS, NULL::boolean AS X_CREDITA_ICMS_ST, ee.NR_CPFCNPJ AS NR_CPFCNPJ_FILIAL, i.X_CONTABILIDADE
FROM SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = i.CD_NOTA
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_ENTIDADES ee ON ee.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
WHERE COALESCE(i.VL_ICMS_SUBST, 0) > 0;

CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO AS
SELECT d.CD_LANCAMENTO, d.CD_ITEM, d.CD_CENTRO_CUSTO, d.NR_PERCENTUAL, d.VL_CUSTO, d.DT_LANCAMENTO, f.CD_FILIAL_MIVORIO,
  NULL::bigint AS CD_CONTA_CTB
FROM TBL_CUSTOS_DESDOBRADOS d
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = d.CD_LANCAMENTO
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
WHERE d.CD_ORIGEM = 7;

-- The RS annex of a nature: no table holds a nature's annex, so the view lists none.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS_CME_ANEXO AS
SELECT i.CD_LANCAMENTO, i.DT_EMISSAO, i.CD_GRUPO_MIVORIO_TRIBUTARIO, i.CD_FILIAL_MIVORIO, i.DT_ENTRADA, i.VL_TOTAL, i.DS_CFOP,
  NULL::integer AS CD_TIPO_ANEXO, NULL::integer AS ID_CME_ANEXO, NULL::varchar AS NR_CODIGO_ANEXO, NULL::varchar AS DS_ANEXO
FROM SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS i
WHERE false;

-- SPED record C114 of a note (jalneMex LctoFisSai_Outras_Notas_Saidas): the PDV coupons its items
-- reference (NR_CUPOM_REF, a coupon number of the note's branch) with the coupon's printer; and the
-- printer as the tax database's IMPRESSORAFISCAL takes it.
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_C114 AS
SELECT DISTINCT i.CD_NOTA, p.CD_PDV, p.CD_IMPRESSORA, p.NR_CUPOM_FISCAL AS NR_DOCUMENTO, p.DT_CUPOM_FISCAL
FROM TBL_NOTAS_EMITIDAS_ITENS i
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = i.CD_NOTA
JOIN TBL_PDV p ON p.CD_FILIAL = n.CD_FILIAL AND p.NR_CUPOM_FISCAL = i.NR_CUPOM_REF;
CREATE VIEW SEL_EXPORTA_MIVORIO_OUTRAS_NOTAS_C114 AS
SELECT m.CD_IMPRESSORA, m.DS_IMPRESSORA, m.NR_SERIE, m.NR_CAIXA, m.CD_EMPRESA, m.CD_FILIAL, f.CD_FILIAL_MIVORIO
FROM TBL_PDV_IMPRESSORAS m
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = m.CD_FILIAL;

-- The pharmacy (FARMACIAS SESI) export of billed notes (frm_Exportar_Outros.Gerar_Arquivo_Farmacia_Caltavex):
-- the notes with the branch's and the customer's CNPJ and the company's model, their items (company,
-- branch, customer, number and date from the note, the bar code from the material) and installments.
CREATE VIEW SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO AS
SELECT b.CD_LANCAMENTO, b.CD_EMPRESA, b.CD_FILIAL, b.CD_CLIENTE, b.NR_DOCUMENTO, b.DT_EMISSAO,
  (SELECT e.NR_CPFCNPJ FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE WHERE f.CD_FILIAL = b.CD_FILIAL) AS NR_CPFCNPJ_FILIAL,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS NR_CPFCNPJ_CLIENTE,
  b.VL_TOTAL, b.VL_BASE_ICMS, b.VL_ICMS, b.VL_BASE_ICMS_SUBST, b.VL_ICMS_SUBST, b.VL_IPI, b.VL_PRODUTOS, b.VL_DESCONTO,
  (SELECT l.CD_MODELO FROM TBL_EMPRESAS l WHERE l.CD_EMPRESA = b.CD_EMPRESA) AS CD_MODELO
FROM TBL_NOTAS_FATURAMENTO b;
CREATE VIEW SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_ITENS AS
SELECT b.CD_LANCAMENTO, b.CD_ITEM, h.CD_EMPRESA, h.CD_FILIAL, h.CD_CLIENTE, h.NR_DOCUMENTO, h.DT_EMISSAO, b.CD_MATERIAL,
  (SELECT l.CD_CODBARRA FROM TBL_MATERIAIS l WHERE l.CD_MATERIAL = b.CD_MATERIAL) AS CD_CODBARRA,
  b.AL_ICMS, b.NR_QUANTIDADE, b.VL_UNITARIO, b.VL_TOTAL, b.VL_ICMS_SUBST, b.DS_CFOP, b.AL_MARGEM_SUBST, b.VL_BASE_ICMS,
  b.VL_BASE_ICMS_SUBST, b.VL_ICMS, b.AL_IPI, b.VL_IPI, b.VL_DESCONTO_RATEADO
FROM TBL_NOTAS_FATURAMENTO_ITENS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;
CREATE VIEW SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_PARCELAS AS
SELECT b.CD_LANCAMENTO, h.CD_EMPRESA, h.CD_FILIAL, h.CD_CLIENTE, h.NR_DOCUMENTO, h.DT_EMISSAO, b.NR_PARCELA, b.DT_VENCIMENTO, b.VL_PARCELA
FROM TBL_NOTAS_FATURAMENTO_PARCELAS b JOIN TBL_NOTAS_FATURAMENTO h ON h.CD_LANCAMENTO = b.CD_LANCAMENTO;

-- Z reduction export to the tax bookkeeping (jalneMex Mivorio_Tributario.LctoFisSai_Reducao_Z): the
-- reduction's totals per ICMS and ISSQN rate.
CREATE VIEW SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ICMS AS SELECT b.* FROM TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS b;
CREATE VIEW SEL_EXPORTAR_MIVORIO_REDUCAO_Z_TOTAIS_ISSQN AS SELECT b.* FROM TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN b;

-- prjPDV's NFC-e and SAT XML distribution screens (frm_NFCe_/frm_SATCFe_Gerenciamento_Arquivo_XML):
-- the user's selection of receipts copied from SEL_PDV_PESQUISA_NFCE, ticked (X_GERAR) for export.
CREATE TABLE TMP_NFE_DISTRIBUICAO (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_LANCAMENTO integer,
  CD_USUARIO integer,
  CD_FILIAL integer,
  CD_STATUS_NFE_RETORNO integer,
  DS_ORIGEM varchar,
  DS_STATUS_NFE_RETORNO varchar,
  NR_CHAVE_NFE varchar,
  CD_ENTIDADE integer,
  DS_ENTIDADE varchar,
  DT_EMISSAO timestamp,
  NR_DOCUMENTO integer,
  NR_RECIBO_NFE varchar,
  NR_PROTOCOLO_NFE varchar,
  DT_PROTOCOLO_NFE timestamp,
  VL_TOTAL numeric(18,4),
  IM_XML_CANCELAMENTO varchar,
  IM_XML varchar,
  X_GERAR boolean DEFAULT false
);
CREATE TABLE TMP_SAT_DISTRIBUICAO (
  LIKE TMP_NFE_DISTRIBUICAO INCLUDING DEFAULTS INCLUDING IDENTITY,
  DS_CHAVE_CONSULTA_SAT varchar
);

-- A customer's delivery addresses (prjPDV Procedures_Lancamentos.Get_Endereco_Entrega and
-- frm_PesqEntidades_Endereco_Entrega): no table holds a delivery address apart from the
-- customer's own, so each customer lists none (CD_CIDADE_ENTREGA empty) and no search opens.
CREATE VIEW SEL_ENTIDADES_ENDERECO_ENTREGA AS
SELECT e.CD_ENTIDADE, e.DS_ENTIDADE, e.NR_CPFCNPJ, NULL::integer AS CD_CIDADE_ENTREGA, NULL::varchar AS DS_CIDADE_ENTREGA,
  NULL::varchar AS DS_UF_ENTREGA, NULL::varchar AS DS_BAIRRO_ENTREGA, NULL::varchar AS DS_ENDERECO_ENTREGA, NULL::varchar AS DS_COMPLEMENTO_ENTREGA, NULL::varchar AS NR_CEP_ENTREGA
FROM TBL_ENTIDADES e;

-- ---------------------------------------------------------------------------------------------
-- Tax bookkeeping export of PDV receipts (NFC-e/SAT/coupons, jalneMex Mivorio_Tributario.LctoFisSai_NFCe,
-- frm_Exportar_Contabilidade): the receipt (CD_LANCAMENTO = CD_PDV) with its series, printer and
-- customer, its items (cancelled items left out), totals per CFOP and rate, PIS/COFINS and tax
-- substitution. No table holds a receipt's insurance, other expenses, IPI or untaxed rebate (0),
-- nor an item's ISS situation, base and value.
-- ---------------------------------------------------------------------------------------------
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PESSOAS AS
SELECT p.CD_PDV, p.CD_PDV AS CD_LANCAMENTO, e.CD_ENTIDADE, e.DS_ENTIDADE, e.NR_CPFCNPJ, e.NR_SEQUENCIAL, e.NR_IE, e.NR_IE_SUFRAMA,
  e.NR_INSCMUNICIPAL, e.DS_ENDERECO, e.NR_NUMERO, e.DS_COMPLEMENTO, e.DS_BAIRRO, e.NR_CEP, e.NR_DDD, e.NR_TELEFONE, e.DS_EMAIL,
  e.DS_HOME_PAGE, c.CD_RAIS, c.DS_UF, x.CD_PAIS_BACEN, (COALESCE(e.NR_IE_PRODUTOR_RURAL, '') <> '') AS X_PRODUTOR_RURAL,
  NULL::integer AS TIPOFORNECEDOR
FROM TBL_PDV p
JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = p.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN SEL_EXPORTAR_MIVORIO_PARTICIPANTES x ON x.CD_ENTIDADE = e.CD_ENTIDADE;

-- CD_INTF_BASE_ICMS says where the part of a value outside the ICMS base goes (1 exempt, else
-- other); no table holds it, and the receipts' export compares it with 1, so it is 0 (other).
-- The till saves its items without CFOP or ICMS base: they go out as the NFC-e's XML gives them
-- (CFOP 5102) and with no base (0).
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS AS
SELECT i.CD_PDV AS CD_LANCAMENTO, i.CD_PDV, i.CD_ITEM, i.CD_MATERIAL, COALESCE(m.DS_MATERIAL, i.DS_MATERIAL) AS DS_MATERIAL,
  ee.NR_CPFCNPJ AS NR_CPFCNPJ_EMPRESA, m.CD_NCM, NULL::integer AS CD_GRUPO_MIVORIO_TRIBUTARIO, i.DS_UNIDADE, u.DS_ABREVIATURA,
  u.DS_UNIDADE AS UNIDADEMEDIDA, m.CD_TIPO_ITEM, m.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA,
  m.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, m.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, m.AL_PIS_DACON, m.AL_COFINS_DACON,
  m.CD_TIPO_APURACAO_DACON, m.CD_MATERIAL_DACON, m.X_GERA_DACON, m.AL_PIS_DACON_ENTRADA, m.AL_COFINS_DACON_ENTRADA, m.CD_REFERENCIA,
  m.CD_CODBARRA, m.CD_CONTA_CONTABIL_SPED, m.CD_PLANO_CONTA_RECEITA_EFD, m.CD_PLANO_CONTA_DESPESA_EFD, i.X_SERVICO,
  NULL::varchar AS CD_SITTRIBUTARIA_ISS, f.CD_FILIAL_MIVORIO, p.DT_CUPOM_FISCAL AS DT_EMISSAO, p.DT_CUPOM_FISCAL AS DT_MOVIMENTO,
  COALESCE(i.DS_CFOP, '5.102') AS DS_CFOP, i.DS_SITTRIBUTARIA, cme.CD_SITTRIBUTARIA_IPI_SAIDA, 0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TIPO_ESTOQUE,
  cme.X_ESTOQUE, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  NULL::varchar AS DS_EXTENSAO_CONTABIL_FR_PGTO, NULL::integer AS CD_TABELA_CONTABIL,
  i.NR_QUANTIDADE, i.VL_UNITARIO, i.VL_TOTAL, COALESCE(i.VL_DESCONTO_ITEM, 0) + COALESCE(i.VL_DESCONTO_RATEADO, 0) AS VL_DESCONTO,
  i.VL_TOTAL - COALESCE(i.VL_DESCONTO_ITEM, 0) - COALESCE(i.VL_DESCONTO_RATEADO, 0) + COALESCE(i.VL_ACRESCIMO_ITEM, 0)
    + COALESCE(i.VL_ACRESCIMO_RATEADO, 0) AS VL_CONTABIL,
  COALESCE(i.VL_ACRESCIMO_ITEM, 0) + COALESCE(i.VL_ACRESCIMO_RATEADO, 0) AS VL_OUTRAS, 0::numeric(18,4) AS VL_FRETE, 0::numeric(18,4) AS VL_SEGURO,
  i.AL_ICMS, COALESCE(i.VL_BASE_ICMS, 0) AS VL_BASE_ICMS, COALESCE(i.VL_ICMS, 0) AS VL_ICMS, NULL::numeric(18,4) AS AL_ICMS_SUBST, NULL::numeric(18,4) AS AL_MARGEM_SUBST, i.VL_BASE_ICMS_SUBST,
  i.VL_ICMS_SUBST, 0::numeric(18,4) AS AL_IPI, 0::numeric(18,4) AS VL_BASE_IPI, 0::numeric(18,4) AS VL_IPI, i.AL_ISS,
  NULL::numeric(18,4) AS VL_BASE_ISS, NULL::numeric(18,4) AS VL_ISS, i.AL_PIS, i.VL_PIS, i.AL_COFINS, i.VL_COFINS
FROM TBL_PDV_ITENS i
JOIN TBL_PDV p ON p.CD_PDV = i.CD_PDV
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = p.CD_FILIAL
LEFT JOIN TBL_EMPRESAS em ON em.CD_EMPRESA = p.CD_EMPRESA
LEFT JOIN TBL_ENTIDADES ee ON ee.CD_ENTIDADE = em.CD_ENTIDADE
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
LEFT JOIN TBL_CME cme ON cme.CD_CME = i.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = p.CD_FORMA_PAGAMENTO
WHERE NOT COALESCE(i.X_CANCELADO, false);

-- The receipt's header: the export tests the customer's registration and the fiscal history code
-- and complement as text, and none (no table holds a history) is blank.
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_NFCE AS
SELECT p.CD_PDV AS CD_LANCAMENTO, p.CD_PDV, p.CD_CLIENTE AS CD_ENTIDADE, COALESCE(x.NR_IE, '') AS NR_IE_CLIENTE, fp.CD_TIPO_PAGAMENTO,
  NULL::integer AS NR_FORMA_PAGAMENTO_NFE, NULL::varchar AS DS_ADICIONALISS, p.NR_CUPOM_FISCAL AS NR_DOCUMENTO,
  p.NR_CUPOM_FISCAL AS NR_DOCUMENTO_INICIAL, p.NR_CUPOM_FISCAL AS NR_DOCUMENTO_FINAL, s.DS_ESPECIE_NF, s.DS_SERIE, NULL::varchar AS DS_SUBSERIE,
  s.CD_SINTEGRA, p.CD_IMPRESSORA, COALESCE(imp.NR_SERIE, p.NR_SERIE) AS NR_SERIE, f.CD_FILIAL_MIVORIO,
  COALESCE(x.NR_CPFCNPJ, p.NR_CPFCNPJ) AS NR_CPFCNPJ_CLIENTE, fe.NR_CPFCNPJ AS NR_CPFCNPJ_FILIAL, p.DT_CUPOM_FISCAL AS DT_EMISSAO, p.CD_STATUS,
  x.DS_UF, x.DS_UF AS DS_UF_ORIGEM, x.CD_RAIS, x.NR_SEQUENCIAL, x.CD_PAIS_BACEN, x.X_PRODUTOR_RURAL,
  ''::varchar AS CD_CODIGO_HIST_FIS, ''::varchar AS DS_CODIGO_HIST_FIS, p.NR_CHAVE_NFE, NULL::varchar AS NR_CHAVE_NFE_REF, p.CD_FRETE,
  0::numeric(18,4) AS VL_SEGURO, 0::numeric(18,4) AS VL_OUTRAS, COALESCE(p.VL_FRETE, 0) AS VL_FRETE, 0::numeric(18,4) AS VL_ABTNAOTRIBUTADO,
  COALESCE((SELECT SUM(i.VL_TOTAL) FROM TBL_PDV_ITENS i WHERE i.CD_PDV = p.CD_PDV AND NOT COALESCE(i.X_CANCELADO, false)), 0) AS VL_TOTAL,
  COALESCE((SELECT SUM(i.VL_DESCONTO_RATEADO) FROM TBL_PDV_ITENS i WHERE i.CD_PDV = p.CD_PDV AND NOT COALESCE(i.X_CANCELADO, false)), 0) AS VL_DESCONTO_RATEADO,
  COALESCE((SELECT SUM(i.VL_DESCONTO_ITEM) FROM TBL_PDV_ITENS i WHERE i.CD_PDV = p.CD_PDV AND NOT COALESCE(i.X_CANCELADO, false)), 0) AS VL_DESCONTO_ITEM,
  COALESCE((SELECT SUM(i.VL_ACRESCIMO_RATEADO) FROM TBL_PDV_ITENS i WHERE i.CD_PDV = p.CD_PDV AND NOT COALESCE(i.X_CANCELADO, false)), 0) AS VL_ACRESCIMO_RATEADO,
  COALESCE((SELECT SUM(i.VL_ACRESCIMO_ITEM) FROM TBL_PDV_ITENS i WHERE i.CD_PDV = p.CD_PDV AND NOT COALESCE(i.X_CANCELADO, false)), 0) AS VL_ACRESCIMO_ITEM,
  0::numeric(18,4) AS VL_BASE_IPI, 0::numeric(18,4) AS VL_IPI
FROM TBL_PDV p
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = p.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = p.CD_SERIE_NF
LEFT JOIN TBL_PDV_IMPRESSORAS imp ON imp.CD_IMPRESSORA = p.CD_IMPRESSORA
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = p.CD_FORMA_PAGAMENTO
LEFT JOIN SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PESSOAS x ON x.CD_PDV = p.CD_PDV;

CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP AS
SELECT i.CD_LANCAMENTO, i.CD_FILIAL_MIVORIO, i.DT_EMISSAO, i.DS_CFOP, i.AL_ICMS, i.AL_ISS, i.X_SERVICO, i.CD_INTF_BASE_ICMS, i.CD_TABELA_CONTABIL,
  i.CD_TIPO_PAGAMENTO, i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, i.DS_EXTENSAO_CONTABIL_FR_PGTO, SUM(i.VL_CONTABIL) AS VL_CONTABIL,
  SUM(i.VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(i.VL_ICMS) AS VL_ICMS, SUM(i.VL_BASE_ISS) AS VL_BASE_ISS, SUM(i.VL_ISS) AS VL_ISS
FROM SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS i
GROUP BY i.CD_LANCAMENTO, i.CD_FILIAL_MIVORIO, i.DT_EMISSAO, i.DS_CFOP, i.AL_ICMS, i.AL_ISS, i.X_SERVICO, i.CD_INTF_BASE_ICMS, i.CD_TABELA_CONTABIL,
  i.CD_TIPO_PAGAMENTO, i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, i.DS_EXTENSAO_CONTABIL_FR_PGTO;
-- The natures of a cancelled receipt (CD_STATUS 4), which the export writes with zero values.
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP_CANCELADOS AS
SELECT c.* FROM SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP c JOIN TBL_PDV p ON p.CD_PDV = c.CD_LANCAMENTO WHERE p.CD_STATUS = 4;

CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_PIS_COFINS AS
SELECT i.CD_PDV, i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL, i.CD_REFERENCIA, i.CD_FILIAL_MIVORIO, i.DS_CFOP, i.CD_TIPO_PAGAMENTO,
  i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, i.DS_EXTENSAO_CONTABIL_FR_PGTO, i.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA,
  i.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS, i.AL_PIS, i.VL_PIS, i.AL_COFINS, i.VL_COFINS, i.VL_TOTAL, i.VL_CONTABIL AS VL_RECEITA_PIS_COFINS
FROM SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS i;

CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_SUBSTITUICAO_TRIBUTARIA AS
SELECT i.CD_PDV, i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL, i.CD_REFERENCIA, i.CD_FILIAL_MIVORIO, i.DS_CFOP, i.CD_TIPO_PAGAMENTO,
  i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA, i.DS_EXTENSAO_CONTABIL_FR_PGTO, NULL::integer AS CD_OPERACAO_FISCAL,
  NULL::integer AS CD_ANTECIPACAO, i.AL_ICMS, i.VL_BASE_ICMS_SUBST, i.VL_ICMS_SUBST, i.VL_OUTRAS AS VL_DESPESAS_ACESSORIAS, i.VL_DESCONTO, i.VL_TOTAL
FROM SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS i
WHERE COALESCE(i.VL_ICMS_SUBST, 0) > 0;

-- The messages of a note (prjPDV frm_Outras_Notas / frm_Notas_Faturamento generate them from the
-- natures' standard messages, the DANFE and the tax exports' observations read them), and
-- SPED record C197 of an other note: its complementary ICMS entries (their fiscal operation in CD_OPERACAO)
-- with the branch's tax code.
CREATE TABLE TBL_NOTAS_EMITIDAS_MENSAGENS (
  CD_NOTA integer,
  CD_MENSAGEM integer,
  DS_MENSAGEM varchar
);
CREATE TABLE TBL_NOTAS_FATURAMENTO_MENSAGENS (
  CD_LANCAMENTO integer,
  CD_MENSAGEM integer,
  DS_MENSAGEM varchar
);
CREATE VIEW SEL_GERA_NOTAS_EMITIDAS_MENSAGENS AS
SELECT DISTINCT i.CD_NOTA, m.CD_MENSAGEM, m.DS_MENSAGEM
FROM TBL_NOTAS_EMITIDAS_ITENS i
JOIN TBL_CME_MENSAGEM_PADRAO p ON p.CD_CME = i.CD_CME
JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = p.CD_MENSAGEM;
CREATE VIEW SEL_GERA_NOTAS_FATURAMENTO_MENSAGENS AS
SELECT DISTINCT i.CD_LANCAMENTO, m.CD_MENSAGEM, m.DS_MENSAGEM
FROM TBL_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_CME_MENSAGEM_PADRAO p ON p.CD_CME = i.CD_CME
JOIN TBL_MENSAGENS m ON m.CD_MENSAGEM = p.CD_MENSAGEM;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_MENSAGENS AS
SELECT g.CD_NOTA, g.CD_MENSAGEM, g.DS_MENSAGEM, f.CD_FILIAL_MIVORIO
FROM TBL_NOTAS_EMITIDAS_MENSAGENS g
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = g.CD_NOTA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_MENSAGENS AS
SELECT g.CD_LANCAMENTO, g.CD_MENSAGEM, g.DS_MENSAGEM, f.CD_FILIAL_MIVORIO
FROM TBL_NOTAS_FATURAMENTO_MENSAGENS g
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = g.CD_LANCAMENTO
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL;
CREATE VIEW SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C197 AS
SELECT c.CD_NOTA, c.CD_ITEM, c.CD_MATERIAL, c.CD_OPERACAO, c.CD_OPERACAO AS CD_OPERACAO_FISCAL, c.AL_COMPLEMENTAR, c.VL_BASE_COMPLEMENTAR,
  c.VL_COMPLEMENTAR, c.DS_DESCRICAO_COMPLEMENTAR, f.CD_FILIAL_MIVORIO
FROM TBL_NOTAS_EMITIDAS_COMPLEMENTARES c
JOIN TBL_NOTAS_EMITIDAS n ON n.CD_NOTA = c.CD_NOTA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL;

-- The Z reduction and its printer as jalneMex LctoFisSai_Reducao_Z exports them; nothing records the
-- non-fiscal operations' cancellations, discounts, surcharges and IOF of a reduction (0).
CREATE VIEW SEL_EXPORTAR_MIVORIO_REDUCAO_Z AS
SELECT z.*, f.CD_FILIAL_MIVORIO, NULL::varchar AS DS_OBS,
  0::numeric(18,4) AS VL_TOTAL_OPERACAO_NAO_FISCAIS_ACRESCIMOS, 0::numeric(18,4) AS VL_TOTAL_OPERACAO_NAO_FISCAIS_CANCELADAS,
  0::numeric(18,4) AS VL_TOTAL_OPERACAO_NAO_FISCAIS_DESCONTOS, 0::numeric(18,4) AS VL_TOTAL_OPERACAO_NAO_FISCAIS_IOF
FROM TBL_PDV_REDUCAO_Z z
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = z.CD_FILIAL;
CREATE VIEW SEL_EXPORTAR_MIVORIO_REDUCAO_Z_IMPRESSORAS AS
SELECT z.CD_LANCAMENTO, m.CD_IMPRESSORA, m.DS_IMPRESSORA, m.NR_CAIXA, COALESCE(z.NR_SERIE, m.NR_SERIE) AS NR_SERIE, f.CD_FILIAL_MIVORIO
FROM TBL_PDV_REDUCAO_Z z
JOIN TBL_PDV_IMPRESSORAS m ON m.CD_IMPRESSORA = z.CD_IMPRESSORA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = z.CD_FILIAL;

-- The accounting entries (TBL_CONTABIL_LANCAMENTOS_CTB) as jalneMex frm_Exportar_Contabilidade writes them
-- to Lanc_CTB_TabCtb.txt and Lanc_CTB_Desp.txt: the history's flags choose which texts make the
-- complement (the entry's own referent, its complement, document, entity, instalment); no column
-- holds a cheque number of an entry (NULL, the code skips it).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANC_CTB AS
SELECT b.CD_ID, b.CD_LANCAMENTO, b.CD_ORIGEM, b.CD_EMPRESA, b.CD_FILIAL, b.CD_ENTIDADE, b.CD_CONTA_DEBITO, b.CD_CONTA_CREDITO,
  b.CD_HISTORICO, b.DT_LANCAMENTO, b.NR_DOCUMENTO, b.VL_LANCAMENTO, b.NR_PARCELA, b.NR_PARCELAS, b.CD_ITEM_PARCELA,
  b.DS_REFERENTE AS DS_REFERENTE_LANCAMENTO, b.DS_COMPLEMENTO AS DS_REFERENTE, NULL::varchar AS NR_CHEQUE,
  h.X_REFERENTE, h.X_COMPLEMENTO, h.X_DOCUMENTO, h.X_ENTIDADE, h.X_PARCELA, h.X_CHEQUE,
  e.DS_ENTIDADE, f.CD_EMPRESA_MIVORIO, f.CD_FILIAL_MIVORIO
FROM TBL_CONTABIL_LANCAMENTOS_CTB b
LEFT JOIN TBL_CONTABIL_HISTORICO h ON h.CD_HISTORICO = b.CD_HISTORICO
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = b.CD_ENTIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = b.CD_FILIAL;
-- A cost split with the value of the document it splits (VL_TOTAL), which the export matches
-- with the entry's value; its origin is the split's own (the export maps the entry's origin to it).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANC_CTB_CENTRO_CUSTOS AS
SELECT b.*, b.VL_TOTAL AS VL_LANCAMENTO
FROM TBL_CUSTOS_DESDOBRADOS b;
-- The entries of purchase notes (origin 30, NOTAS_COMPRAS of prjPDV Contabilizacao) and their cost
-- splits (origin 1, the split origin the table export gives entries of origin 30).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS AS
SELECT b.CD_ID, b.CD_LANCAMENTO, b.CD_ORIGEM, b.CD_EMPRESA, b.CD_FILIAL, b.CD_ENTIDADE, b.CD_CONTA_DEBITO, b.CD_CONTA_CREDITO,
  b.CD_HISTORICO, b.DT_LANCAMENTO, b.NR_DOCUMENTO, b.VL_LANCAMENTO, b.NR_PARCELA, b.NR_PARCELAS, b.CD_ITEM_PARCELA,
  b.DS_COMPLEMENTO AS DS_REFERENTE, NULL::varchar AS NR_CHEQUE,
  h.X_COMPLEMENTO, h.X_DOCUMENTO, h.X_PARCELA, h.X_CHEQUE, f.CD_EMPRESA_MIVORIO
FROM TBL_CONTABIL_LANCAMENTOS_CTB b
LEFT JOIN TBL_CONTABIL_HISTORICO h ON h.CD_HISTORICO = b.CD_HISTORICO
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = b.CD_FILIAL
WHERE b.CD_ORIGEM = 30;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS_CENTRO_CUSTOS AS
SELECT b.*
FROM TBL_CUSTOS_DESDOBRADOS b
WHERE b.CD_ORIGEM = 1;
-- The chart of accounts under the tax system's company code, with the date each account was made
-- (the export takes the accounts made in its period).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_PLANO_CONTAS AS
SELECT b.CD_CONTA, b.DS_CLASSIFICACAO, b.DS_CONTA, b.NR_NATUREZA, b.X_TIPO, b.CD_EMPRESA AS CD_EMPRESA_PLANO_CONTAS,
  e.CD_EMPRESA_MIVORIO AS CD_EMPRESA, b.DT_CADASTRO
FROM TBL_CONTABIL_PLANO_CONTAS b
LEFT JOIN TBL_EMPRESAS e ON e.CD_EMPRESA = b.CD_EMPRESA;

-- The cost splits (TBL_CUSTOS_DESDOBRADOS) of each accounting origin, as the accounting
-- integration (jalneMex LancamentoContabil, Mivorio_Tributario.DesdobrarCentroDeCusto) and its file
-- export read them; the split's origin is the one prjPDV frm_Custos_Desdobramentos and the
-- settlement screens give it (1 purchase notes, 2 billed notes, 3 payables, 4 receivables,
-- 5 daily cash book, 6 transfers, 10 payables settlements, 11 receivables settlements). A split
-- names no accounting account of its own (CD_CONTA_CTB NULL: the entry's own accounts apply).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 6;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 5;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 5;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 3;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 10;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 4;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 11;
-- A billed note's split names no item of the note nor whether it is a service (NULL: the
-- item joins the export adds find nothing).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS AS
SELECT b.*, NULL::bigint AS CD_CONTA_CTB, NULL::integer AS CD_ITEM_NF, NULL::integer AS X_SERVICO
FROM TBL_CUSTOS_DESDOBRADOS b WHERE b.CD_ORIGEM = 2;
CREATE VIEW SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO AS
SELECT b.*, b.CD_LANCAMENTO AS CD_ENTRADA, n.DT_ENTRADA, NULL::bigint AS CD_CONTA_CTB
FROM TBL_CUSTOS_DESDOBRADOS b
LEFT JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA n ON n.CD_ENTRADA = b.CD_LANCAMENTO
WHERE b.CD_ORIGEM = 1;

-- The Z reductions of the PDV and their ICMS totals per rate, as jalneMex frm_Exportar_Contabilidade
-- writes them (J and K lines); the reduction's emission date is the day of its movement.
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z AS
SELECT b.*, b.DT_MOVIMENTO AS DT_EMISSAO
FROM TBL_PDV_REDUCAO_Z b;
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z_TOTAIS AS
SELECT b.*
FROM TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS b;

-- The PDV receipts as jalneMex frm_Exportar_Contabilidade writes them (C lines of the coupons' file):
-- the receipt number as text (the export filters NR_DOCUMENTO <> ''), the series in the layout's
-- series column (CD_MODELO), the customer's state and city; the export replaces and compares the
-- customer's document, registration and the observation as text, so a missing one is blank, and a
-- receipt has no IPI (0: the export compares its base with 0).
CREATE VIEW SEL_EXPORTAR_MIVORIO_SAIDAS_PDV AS
SELECT p.CD_PDV AS CD_LANCAMENTO, p.CD_PDV, p.CD_EMPRESA, p.CD_FILIAL, p.CD_STATUS, p.DT_CUPOM_FISCAL AS DT_EMISSAO, CAST(p.NR_CUPOM_FISCAL AS varchar) AS NR_DOCUMENTO,
  s.DS_ESPECIE_NF, s.DS_SERIE AS CD_MODELO, s.CD_SINTEGRA, COALESCE(e.NR_CPFCNPJ, p.NR_CPFCNPJ, '') AS NR_CPFCNPJ_CLIENTE,
  COALESCE(e.NR_IE, '') AS NR_IE_CLIENTE, fe.NR_CPFCNPJ AS NR_CPFCNPJ_FILIAL, c.DS_UF AS DS_UF_ORIGEM, c.DS_CIDADE AS DS_CIDADE_ORIGEM,
  COALESCE(p.DS_OBS, '') AS DS_OBS, p.CD_FRETE, p.VL_TOTAL_CUPOM, p.VL_DESCONTO, 0::numeric(18,4) AS VL_BASE_IPI, fp.CD_TIPO_PAGAMENTO
FROM TBL_PDV p
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = p.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = p.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS s ON s.CD_SERIE = p.CD_SERIE_NF
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = p.CD_FORMA_PAGAMENTO;

-- SPED record 1600 for the tax system (jalneMex frm_Integracao_Mivorio_Tributario / Mivorio_Tributario.SPED_1600):
-- the card sales of the receivables per card operator (the title's customer), as
-- SEL_EXPORTA_SPED_FISCAL_1600 takes them, with the month as 'MM/YYYY' (the screen compares and
-- groups it as that text), and the operator as a participant of the tax system. The participant's
-- rural-producer flag is whether it has a rural registration (the export compares it with True).
CREATE VIEW SEL_EXPORTAR_MIVORIO_SPED_1600 AS
SELECT b.CD_EMPRESA, b.CD_FILIAL, b.CD_CLIENTE AS CD_ENTIDADE, to_char(b.DT_EMISSAO, 'MM/YYYY') AS DT_EMISSAO,
  b.VL_CARTAO_CREDITO, b.VL_CARTAO_DEBITO, f.CD_EMPRESA_MIVORIO, f.CD_FILIAL_MIVORIO,
  e.NR_CPFCNPJ, e.NR_SEQUENCIAL, c.DS_UF, p.CD_PAIS_BACEN, (COALESCE(e.NR_IE_PRODUTOR_RURAL, '') <> '') AS X_PRODUTOR_RURAL
FROM TBL_FINANCEIRO_TITULOS_ARECEBER b
LEFT JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = b.CD_FILIAL
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = b.CD_CLIENTE
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.CD_ESTADO = c.CD_ESTADO
LEFT JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = s.CD_PAIS
WHERE COALESCE(b.VL_CARTAO_CREDITO, 0) + COALESCE(b.VL_CARTAO_DEBITO, 0) > 0;
CREATE VIEW SEL_EXPORTAR_MIVORIO_SPED_1600_FORNECEDOR AS
SELECT e.CD_ENTIDADE, e.DS_ENTIDADE, e.NR_CPFCNPJ, e.NR_SEQUENCIAL, e.NR_IE, e.NR_IE_SUFRAMA, e.NR_INSCMUNICIPAL, e.DS_ENDERECO, e.NR_NUMERO,
  e.DS_COMPLEMENTO, e.DS_BAIRRO, e.NR_CEP, e.NR_DDD, e.NR_TELEFONE, e.DS_EMAIL, e.DS_HOME_PAGE, c.CD_RAIS, c.DS_UF, p.CD_PAIS_BACEN,
  (COALESCE(e.NR_IE_PRODUTOR_RURAL, '') <> '') AS X_PRODUTOR_RURAL
FROM TBL_ENTIDADES e
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.CD_ESTADO = c.CD_ESTADO
LEFT JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = s.CD_PAIS;

-- An entity's client and supplier accounts for the tax system's people-accounts integration
-- (jalneMex Mivorio_Tributario.Pessoa_Conta_Ctb_Tabela_Entidade): the chart's accounts tied to the
-- entity as client (X_ATRIBUTO 1) and as supplier (2), as frm_Exportar_Contabilidade looks them up.
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_CTB_DETALHAMENTO AS
SELECT e.CD_ENTIDADE, e.NR_CPFCNPJ, e.NR_SEQUENCIAL, c.DS_UF, p.CD_PAIS_BACEN, (COALESCE(e.NR_IE_PRODUTOR_RURAL, '') <> '') AS X_PRODUTOR_RURAL,
  (SELECT MIN(l.CD_CONTA) FROM TBL_CONTABIL_PLANO_CONTAS l WHERE l.CD_ENTIDADE = e.CD_ENTIDADE AND l.X_ATRIBUTO = 1) AS CD_CONTA_CTB_CLI,
  (SELECT MIN(l.CD_CONTA) FROM TBL_CONTABIL_PLANO_CONTAS l WHERE l.CD_ENTIDADE = e.CD_ENTIDADE AND l.X_ATRIBUTO = 2) AS CD_CONTA_CTB_FOR
FROM TBL_ENTIDADES e
LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE
LEFT JOIN TBL_ENDERECO_ESTADOS s ON s.CD_ESTADO = c.CD_ESTADO
LEFT JOIN TBL_ENDERECO_PAIS p ON p.CD_PAIS = s.CD_PAIS;

-- The accounting entries that frm_Integracao_Mivorio_Tributario integrates ("Lançamentos Contábeis"):
-- each entry with its chart accounts (the company's, as the entry's code names them), its history's
-- flags and the branch's tax-system codes, the columns frm_Exportar_Contabilidade's
-- QueryCarregarLancamentos selects for the same entries.
CREATE VIEW SEL_LANCAMENTOS_CONTABEIS AS
SELECT l.CD_ID, l.CD_LANCAMENTO, l.CD_ORIGEM, l.CD_EMPRESA, l.CD_FILIAL,
  l.CD_CONTA_DEBITO AS CD_CONTA_DEBITO_OLD, d.CD_CONTA AS CD_CONTA_DEBITO, d.CD_CONTA_VINCULADA AS CD_CONTA_DEBITO_VINCULADA,
  l.CD_CONTA_CREDITO AS CD_CONTA_CREDITO_OLD, c.CD_CONTA AS CD_CONTA_CREDITO, c.CD_CONTA_VINCULADA AS CD_CONTA_CREDITO_VINCULADA,
  l.CD_HISTORICO, l.DT_LANCAMENTO, l.DS_COMPLEMENTO, l.NR_DOCUMENTO, l.VL_LANCAMENTO, l.VL_COTACAO, l.DS_TEXTO, l.CD_USUARIO,
  d.DS_CONTA AS DS_CONTA_DEBITO, d.X_CONTA_IMPOSTO AS ContaContabilDebitoImposto, h.DS_HISTORICO, c.DS_CONTA AS DS_CONTA_CREDITO,
  l.NR_PARCELA, l.NR_PARCELAS, l.CD_ITEM_PARCELA, l.CD_CHAVE, l.CD_USUARIOAT, l.DT_CADASTRO, l.DT_ATUALIZACAO,
  h.CD_HISTORICO_VINCULADO, h.X_COMPLEMENTO, h.X_DOCUMENTO, h.X_ENTIDADE, h.X_PARCELA, h.X_CHEQUE, h.X_ATIVO, ''::varchar AS NR_CHEQUE,
  l.CD_ENTIDADE, e.DS_ENTIDADE, f.CD_EMPRESA_MIVORIO, f.CD_FILIAL_MIVORIO, h.X_USAR_OBSERVACOES_COMPLEMENTO,
  h.X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO, h.X_REFERENTE, l.DS_REFERENTE, h.X_UTILIZAR_SEPARADOR_DADOS, h.X_COTACAO,
  h.X_COMPLEMENTO_NOTA_FISCAL
FROM TBL_CONTABIL_LANCAMENTOS_CTB l
JOIN TBL_EMPRESAS m ON m.CD_EMPRESA = l.CD_EMPRESA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_EMPRESA = m.CD_EMPRESA AND f.CD_FILIAL = l.CD_FILIAL
LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = l.CD_ENTIDADE
LEFT JOIN TBL_CONTABIL_HISTORICO h ON h.CD_HISTORICO = l.CD_HISTORICO
LEFT JOIN TBL_CONTABIL_PLANO_CONTAS c ON c.CD_CONTA = l.CD_CONTA_CREDITO AND c.CD_EMPRESA = l.CD_EMPRESA
LEFT JOIN TBL_CONTABIL_PLANO_CONTAS d ON d.CD_CONTA = l.CD_CONTA_DEBITO AND d.CD_EMPRESA = l.CD_EMPRESA;

-- An entity's accounts in a company's chart: the account tied to it as client (X_ATRIBUTO 1) and
-- as supplier (2), one row per entity and company that has either.
CREATE VIEW SEL_ENTIDADES_CONTA_CONTABEIS AS
SELECT k.CD_ENTIDADE, k.CD_EMPRESA, e.DS_ENTIDADE, e.NR_CPFCNPJ,
  c.CD_CONTA AS CD_CONTA_CTB_CLI, c.DS_CONTA AS DS_CONTA_CTB_CLI, f.CD_CONTA AS CD_CONTA_CTB_FOR, f.DS_CONTA AS DS_CONTA_CTB_FOR
FROM (SELECT DISTINCT CD_ENTIDADE, CD_EMPRESA FROM TBL_CONTABIL_PLANO_CONTAS WHERE X_ATRIBUTO IN (1, 2) AND CD_ENTIDADE IS NOT NULL) k
JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = k.CD_ENTIDADE
LEFT JOIN LATERAL (SELECT p.CD_CONTA, p.DS_CONTA FROM TBL_CONTABIL_PLANO_CONTAS p
  WHERE p.CD_ENTIDADE = k.CD_ENTIDADE AND p.CD_EMPRESA = k.CD_EMPRESA AND p.X_ATRIBUTO = 1 ORDER BY p.CD_CONTA LIMIT 1) c ON true
LEFT JOIN LATERAL (SELECT p.CD_CONTA, p.DS_CONTA FROM TBL_CONTABIL_PLANO_CONTAS p
  WHERE p.CD_ENTIDADE = k.CD_ENTIDADE AND p.CD_EMPRESA = k.CD_EMPRESA AND p.X_ATRIBUTO = 2 ORDER BY p.CD_CONTA LIMIT 1) f ON true;

-- The services of a billing note (TBL_NOTAS_FATURAMENTO_SERVICOS) per CFOP and ISS rate, for the
-- outgoing accounting file's service D lines and the tax integration's CFOP rows: the CFOP as the
-- note's NF-e gives it (its four digits, else 5933), the value net of the service's discount, as the
-- note's total takes it, no ICMS base (0, the export compares it with the
-- value), the note's status and payment type, no accounting extensions or table code (NULL).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP_SERVICOS AS
SELECT v.CD_LANCAMENTO, COALESCE(NULLIF(left(regexp_replace(COALESCE(v.DS_CFOP, ''), '[^0-9]', '', 'g'), 4), ''), '5933')::varchar AS DS_CFOP, v.AL_ISS, n.CD_STATUS, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL,
  NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, 0 AS CD_INTF_BASE_ICMS, NULL::integer AS CD_TABELA_CONTABIL,
  v.VL_TOTAL - COALESCE(v.VL_DESCONTO_ITEM, 0) AS VL_CONTABIL, 0::numeric(18,4) AS VL_BASE_ICMS, v.VL_BASE_ISS, v.VL_ISS
FROM TBL_NOTAS_FATURAMENTO_SERVICOS v
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = v.CD_LANCAMENTO
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO;

-- The detail registers of jalneMex frm_Exportar_Contabilidade's purchase, billing-note and CT-e files
-- (F items, G PIS/COFINS, H tax substitution, M a CT-e's notes, O cost centres, R withheld taxes),
-- whose item views jalneMex Mivorio_Tributario's tax-reform integration (.19) and IPI split (.31) also
-- read. No table holds the accounting extensions (NULL), where a value outside the ICMS base goes
-- (0, other: the exports compare it with 1), nor an ISS situation or an ST anticipation (NULL).
-- A purchase item's CFOP is its nature's; the situations are the nature's and the material's.
CREATE VIEW SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS AS
SELECT i.CD_ENTRADA AS CD_LANCAMENTO, i.CD_ENTRADA, i.CD_ITEM, i.CD_MATERIAL, m.CD_REFERENCIA, f.CD_FILIAL_MIVORIO,
  CAST(c.CD_CFOP_CONTRIBUINTE AS varchar) AS DS_CFOP, c.DS_SITTRIBUTARIA AS CD_SITTRIBUTARIA, c.CD_SITTRIBUTARIA_IPI_ENTRADA, fp.CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, 0 AS CD_INTF_BASE_ICMS, i.DS_UNIDADE,
  i.NR_QUANTIDADE, i.VL_UNITARIO, i.VL_TOTAL, i.VL_BASE_ICMS, i.AL_ICMS, i.VL_ICMS, i.VL_BASE_IPI, i.AL_IPI, i.VL_IPI,
  i.VL_BASE_ICMS_SUBST, i.AL_MARGEM_SUBST, i.VL_ICMS_SUBST, i.VL_DESCONTO, i.VL_OUTROS
FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i
JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA n ON n.CD_ENTRADA = i.CD_ENTRADA
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
LEFT JOIN TBL_CME c ON c.CD_CME = i.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO;
-- A purchase item's PIS and COFINS: the item holds the rates, its value is their base.
CREATE VIEW SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_PISCOFINS AS
SELECT i.CD_LANCAMENTO, i.CD_MATERIAL, i.DS_CFOP, i.CD_TIPO_PAGAMENTO, i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA,
  m.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA, m.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, i.NR_QUANTIDADE, i.VL_TOTAL,
  t.AL_PIS, round(i.VL_TOTAL * t.AL_PIS / 100, 2) AS VL_PIS, t.AL_COFINS, round(i.VL_TOTAL * t.AL_COFINS / 100, 2) AS VL_COFINS
FROM SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS i
JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS t ON t.CD_ENTRADA = i.CD_ENTRADA AND t.CD_ITEM = i.CD_ITEM
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL;

-- A billing note's goods items (X_SERVICO false: the services stand in ..._SERVICOS; all go to the
-- bookkeeping, X_CONTABILIDADE 1) with the material's tax registration and the note's branch and
-- payment type; the accounting value of an item is its total.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS AS
SELECT i.CD_ID, i.CD_LANCAMENTO, i.CD_ITEM, i.CD_MATERIAL, m.CD_REFERENCIA, f.CD_FILIAL_MIVORIO, i.DS_CFOP, i.DS_SITTRIBUTARIA,
  c.CD_SITTRIBUTARIA_IPI_SAIDA, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  0 AS CD_INTF_BASE_ICMS, false AS X_SERVICO, 1 AS X_CONTABILIDADE, i.DS_UNIDADE, i.NR_QUANTIDADE, i.VL_UNITARIO, i.VL_PRODUTOS, i.VL_TOTAL,
  i.VL_TOTAL AS VL_CONTABIL, i.VL_BASE_ICMS, i.AL_ICMS, i.VL_ICMS, i.VL_BASE_IPI, i.AL_IPI, i.VL_IPI, i.VL_BASE_ICMS_SUBST, i.AL_MARGEM_SUBST,
  i.VL_ICMS_SUBST, i.VL_DESCONTO, i.VL_FRETE, i.VL_OUTRAS
FROM TBL_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = i.CD_LANCAMENTO
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
LEFT JOIN TBL_CME c ON c.CD_CME = i.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO;
-- Its services (a service is a material, CD_SERVICO).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SERVICOS AS
SELECT v.CD_LANCAMENTO, v.CD_ITEM, v.CD_SERVICO AS CD_MATERIAL, v.DS_CFOP, NULL::varchar AS CD_SITTRIBUTARIA_ISS, fp.CD_TIPO_PAGAMENTO,
  NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, v.DS_UNIDADE, v.NR_QUANTIDADE, v.VL_UNITARIO, v.VL_TOTAL
FROM TBL_NOTAS_FATURAMENTO_SERVICOS v
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = v.CD_LANCAMENTO
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = n.CD_FORMA_PAGAMENTO;
-- PIS and COFINS of its items and of its services, with the material's situation and SPED tables.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS AS
SELECT i.CD_LANCAMENTO, i.CD_MATERIAL, i.DS_CFOP, i.CD_TIPO_PAGAMENTO, i.DS_EXTENSAO_CONTABIL, i.DS_EXTENSAO_CONTABIL_AVISTA,
  m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, m.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, m.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,
  i.VL_TOTAL, t.AL_PIS, t.VL_PIS, t.AL_COFINS, t.VL_COFINS
FROM SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_NOTAS_FATURAMENTO_ITENS t ON t.CD_ID = i.CD_ID
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL;
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS_SERVICOS AS
SELECT v.CD_LANCAMENTO, v.CD_MATERIAL, v.DS_CFOP, v.CD_TIPO_PAGAMENTO, v.DS_EXTENSAO_CONTABIL, v.DS_EXTENSAO_CONTABIL_AVISTA,
  m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, m.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS, m.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,
  v.VL_TOTAL, t.AL_PIS, t.VL_PIS, t.AL_COFINS, t.VL_COFINS
FROM SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SERVICOS v
JOIN TBL_NOTAS_FATURAMENTO_SERVICOS t ON t.CD_LANCAMENTO = v.CD_LANCAMENTO AND t.CD_ITEM = v.CD_ITEM
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = v.CD_MATERIAL;
-- Its items with ICMS tax substitution; the fiscal operation is that of the note's complementary entry of
-- the item's product (CD_OPERACAO), the accessory expenses the item's other expenses, the branch's document as text (the export
-- strips its punctuation).
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SUBSTITUICAO_TRIBUTARIA AS
SELECT i.CD_LANCAMENTO, i.CD_MATERIAL, i.DS_CFOP, i.AL_ICMS, i.VL_BASE_ICMS_SUBST, i.VL_ICMS_SUBST, COALESCE(i.VL_OUTRAS, 0) AS VL_DESPESAS_ACESSORIAS,
  (SELECT MIN(c.CD_OPERACAO) FROM TBL_NOTAS_FATURAMENTO_COMPLEMENTARES c WHERE c.CD_LANCAMENTO = i.CD_LANCAMENTO AND c.CD_MATERIAL = i.CD_MATERIAL) AS CD_OPERACAO_FISCAL,
  NULL::integer AS CD_ANTECIPACAO, COALESCE(fe.NR_CPFCNPJ, '') AS NR_CPFCNPJ_FILIAL,
  -- jalneMex's LctoFisSai_Faturamento (LCTOFISSAISUBTRIBUT): the item, the branch, the product's reference and reduction, the ST rate; no retained ST is held (NULL).
  i.CD_ITEM, f.CD_FILIAL_MIVORIO, m.CD_REFERENCIA, i.AL_ICMS_SUBST AS PR_ST, m.NR_PERCENTUAL_RED_ICMS,
  NULL::numeric(18,4) AS VL_BASE_ICMS_SUBST_RETIDO, NULL::numeric(18,4) AS VL_ICMS_SUBST_RETIDO
FROM TBL_NOTAS_FATURAMENTO_ITENS i
JOIN TBL_NOTAS_FATURAMENTO n ON n.CD_LANCAMENTO = i.CD_LANCAMENTO
JOIN TBL_EMPRESAS_FILIAIS f ON f.CD_FILIAL = n.CD_FILIAL
LEFT JOIN TBL_ENTIDADES fe ON fe.CD_ENTIDADE = f.CD_ENTIDADE
LEFT JOIN TBL_MATERIAIS m ON m.CD_MATERIAL = i.CD_MATERIAL
WHERE COALESCE(i.VL_ICMS_SUBST, 0) > 0;
-- Its services with taxes withheld by the customer: their bases and rates with the withheld values.
CREATE VIEW SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SERVICOS_RETIDOS AS
SELECT v.CD_LANCAMENTO, v.CD_ITEM, v.VL_BASE_INSS, v.AL_INSS, v.VL_INSS_RETIDO AS VL_INSS, v.VL_BASE_ISS, v.AL_ISS, v.VL_ISS_RETIDO AS VL_ISS,
  v.VL_BASE_IRRF, v.AL_IRRF, v.VL_IRRF_RETIDO AS VL_IRRF, v.VL_BASE_PIS, v.AL_PIS, v.VL_PIS_RETIDO AS VL_PIS,
  v.VL_BASE_COFINS, v.AL_COFINS, v.VL_COFINS_RETIDO AS VL_COFINS, v.VL_BASE_CSLL, v.AL_CSLL, v.VL_CSLL_RETIDO AS VL_CSLL
FROM TBL_NOTAS_FATURAMENTO_SERVICOS v
WHERE COALESCE(v.VL_INSS_RETIDO, 0) + COALESCE(v.VL_ISS_RETIDO, 0) + COALESCE(v.VL_IRRF_RETIDO, 0) + COALESCE(v.VL_PIS_RETIDO, 0)
  + COALESCE(v.VL_COFINS_RETIDO, 0) + COALESCE(v.VL_CSLL_RETIDO, 0) > 0;

-- A freight bill is its own single item, the freight service under its nature (situations, PIS and
-- COFINS); no material, item number, quantity or unit value is held for it (NULL) and no unit ('':
-- the export trims it).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_ITENS AS
SELECT c.CD_CONHECIMENTO, c.CD_STATUS, NULL::integer AS CD_ITEM, NULL::integer AS CD_MATERIAL, c.DS_CFOP, m.DS_SITTRIBUTARIA,
  m.CD_SITTRIBUTARIA_IPI_SAIDA, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL, NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA,
  ''::varchar AS DS_UNIDADE, NULL::numeric(18,4) AS NR_QUANTIDADE, NULL::numeric(18,4) AS VL_UNITARIO, c.VL_TOTAL, c.VL_BASE_ICMS, c.AL_ICMS,
  c.VL_ICMS, c.VL_DESCONTO, c.VL_OUTROS AS VL_OUTRAS
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE c
LEFT JOIN TBL_CME m ON m.CD_CME = c.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = c.CD_FORMA_PAGAMENTO;
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_PIS_COFINS AS
SELECT c.CD_CONHECIMENTO, NULL::integer AS CD_MATERIAL, c.DS_CFOP, fp.CD_TIPO_PAGAMENTO, NULL::varchar AS DS_EXTENSAO_CONTABIL,
  NULL::varchar AS DS_EXTENSAO_CONTABIL_AVISTA, m.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA, m.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS,
  c.VL_TOTAL, c.PR_PIS AS AL_PIS, c.VL_PIS, c.PR_COFINS AS AL_COFINS, c.VL_COFINS
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE c
LEFT JOIN TBL_CME m ON m.CD_CME = c.CD_CME
LEFT JOIN TBL_FINANCEIRO_FORMAS_PAGAMENTO fp ON fp.CD_FORMA_PAGAMENTO = c.CD_FORMA_PAGAMENTO;
-- The notes a freight bill carries; their documents as text (the export strips their punctuation);
-- no column holds a carried note's species (NULL).
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_NOTAS AS
SELECT n.CD_CONHECIMENTO, n.CD_ITEM, COALESCE(n.NR_CPFCNPJ, '') AS NR_CPFCNPJ_NOTA, COALESCE(n.NR_IE, '') AS NR_IE_NOTA, n.DS_UF AS DS_UF_NOTA,
  n.DT_EMISSAO AS DT_EMISSAO_NOTA, n.CD_SINTEGRA AS CD_SINTEGRA_NOTA, n.NR_DOCUMENTO AS NR_DOCUMENTO_NOTA, NULL::varchar AS DS_ESPECIE_NOTA,
  n.DS_SERIE AS CD_SERIE_NOTA, n.VL_TOTAL AS VL_TOTAL_NOTA
FROM TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS n;
-- No cost-split origin names a freight bill (prjPDV frm_Custos_Desdobramentos has none), so the view lists none.
CREATE VIEW SEL_EXPORTAR_MIVORIO_CONHECIMENTO_FRETE_CENTRO_CUSTO AS
SELECT b.CD_LANCAMENTO AS CD_CONHECIMENTO, b.CD_CENTRO_CUSTO, b.NR_PERCENTUAL
FROM TBL_CUSTOS_DESDOBRADOS b
WHERE false;

-- Permissions, customers, contacts, credit and receivables
-- The rights of a user (or of a user's group) on each form, by the form's name, as
-- Get_Permissao_Usuario reads them; the _FILIAIS views for per-branch rights.
CREATE VIEW SEL_PESQUISA_PERMISSOES_USUARIOS AS SELECT p.*, f.DS_NOMEFORM, f.DS_FORMULARIO, f.CD_MODULO
FROM TBL_USUARIOS_PERMISSOES p INNER JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = p.CD_FORMULARIO;
CREATE VIEW SEL_PESQUISA_PERMISSOES_USUARIOS_FILIAIS AS SELECT p.*, f.DS_NOMEFORM, f.DS_FORMULARIO, f.CD_MODULO
FROM TBL_USUARIOS_PERMISSOES_FILIAIS p INNER JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = p.CD_FORMULARIO;
CREATE VIEW SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO AS SELECT p.*, f.DS_NOMEFORM, f.DS_FORMULARIO, f.CD_MODULO
FROM TBL_USUARIOS_GRUPO_PERMISSOES p INNER JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = p.CD_FORMULARIO;
CREATE VIEW SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO_FILIAIS AS SELECT p.*, f.DS_NOMEFORM, f.DS_FORMULARIO, f.CD_MODULO
FROM TBL_USUARIOS_GRUPO_PERMISSOES_FILIAIS p INNER JOIN TBL_FORMULARIOS f ON f.CD_FORMULARIO = p.CD_FORMULARIO;
-- Lookups of the customer form and of the documents that read a customer.
CREATE TABLE TBL_STATUS (
  CD_STATUS integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_STATUS varchar,
  X_AGRUPAMENTO boolean DEFAULT false
);
CREATE TABLE TBL_REGIAO (
  CD_REGIAO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_REGIAO varchar
);
CREATE VIEW SEL_REGIAO AS SELECT b.* FROM TBL_REGIAO b;
CREATE TABLE TBL_ENTIDADES_TIPO (
  CD_TIPO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_TIPO varchar
);
CREATE VIEW SEL_ENTIDADES_TIPO AS SELECT b.* FROM TBL_ENTIDADES_TIPO b;
CREATE TABLE TBL_ENTIDADES_GRUPO (
  CD_GRUPO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_GRUPO varchar
);
CREATE VIEW SEL_ENTIDADES_GRUPO AS SELECT b.* FROM TBL_ENTIDADES_GRUPO b;
CREATE TABLE TBL_ENTIDADES_ORIGENS (
  CD_ORIGEM integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  DS_ORIGEM varchar
);
CREATE VIEW SEL_ENTIDADES_ORIGENS AS SELECT b.* FROM TBL_ENTIDADES_ORIGENS b;
CREATE VIEW SEL_ENTIDADES_CLASSIFICACAO AS SELECT b.* FROM TBL_ENTIDADES_CLASSIFICACAO b;
-- A customer with the names of its codes, as frm_Clientes' Localizar and the documents read it
-- (one table, so that the window's edit writes back through it).
CREATE VIEW SEL_CLIENTES AS SELECT b.*,
  (SELECT l.DS_ATIVIDADE_FEDERAL FROM TBL_ATIVIDADE_FEDERAL l WHERE l.CD_ATIVIDADE_FEDERAL = b.CD_ATIVIDADE_FEDERAL) AS DS_ATIVIDADE_FEDERAL,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS DS_CIDADE,
  (SELECT l.DS_UF FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS DS_UF,
  (SELECT l.X_ESTRANGEIRA FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE) AS X_ESTRANGEIRA,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE_COBRANCA) AS DS_CIDADE_COBRANCA,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE_ENTREGA) AS DS_CIDADE_ENTREGA,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE_TRABALHO) AS DS_CIDADE_TRABALHO,
  (SELECT l.DS_CIDADE FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_CIDADE_TRABALHO_CONJUGE) AS DS_CIDADE_TRABALHO_CONJUGE,
  (SELECT l.DS_CLASSIFICACAO FROM TBL_ENTIDADES_CLASSIFICACAO l WHERE l.CD_CLASSIFICACAO = b.CD_CLASSIFICACAO) AS DS_CLASSIFICACAO,
  (SELECT l.DS_CONVENIO FROM TBL_CONVENIOS l WHERE l.CD_CONVENIO = b.CD_CONVENIO) AS DS_CONVENIO,
  (SELECT l.DS_FORMA_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS DS_FORMA_PAGAMENTO,
  (SELECT l.PR_MAXIMO_DESCONTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO l WHERE l.CD_FORMA_PAGAMENTO = b.CD_FORMA_PAGAMENTO) AS PR_MAXIMO_DESCONTO,
  (SELECT l.DS_FRETE FROM TBL_FRETES l WHERE l.CD_FRETE = b.CD_FRETE) AS DS_FRETE,
  (SELECT l.DS_GRUPO FROM TBL_ENTIDADES_GRUPO l WHERE l.CD_GRUPO = b.CD_GRUPO) AS DS_GRUPO,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_MOEDA FROM TBL_FINANCEIRO_MOEDAS l WHERE l.CD_MOEDA = b.CD_MOEDA) AS DS_MOEDA,
  (SELECT l.DS_ORIGEM FROM TBL_ENTIDADES_ORIGENS l WHERE l.CD_ORIGEM = b.CD_ORIGEM) AS DS_ORIGEM,
  (SELECT l.DS_REGIAO FROM TBL_REGIAO l WHERE l.CD_REGIAO = b.CD_REGIAO) AS DS_REGIAO,
  (SELECT l.DS_TABELA_PRECO FROM TBL_TABELA_PRECOS l WHERE l.CD_TABELA_PRECO = b.CD_TABELA_PRECO) AS DS_TABELA_PRECO,
  (SELECT l.DS_TIPO FROM TBL_ENTIDADES_TIPO l WHERE l.CD_TIPO = b.CD_TIPO) AS DS_TIPO,
  (SELECT l.DS_TIPO_ORCAMENTO FROM TBL_TIPO_ORCAMENTO l WHERE l.CD_TIPO_ORCAMENTO = b.CD_TIPO_ORCAMENTO) AS DS_TIPO_ORCAMENTO
FROM TBL_ENTIDADES b
WHERE b.X_CLIENTE;
-- The digits of a text (the duplicate CPF/CNPJ and IE check compares them).
CREATE FUNCTION numeros_string(text) RETURNS text LANGUAGE sql IMMUTABLE
  AS $$SELECT regexp_replace($1, '[^0-9]', '', 'g')$$;
-- jalneMex's exports, imports and boletos
-- The SITEF card-sales import: the file's lines per user, grouped into receivable titles.
CREATE TABLE TMP_FINANCEIRO_SITEF (
  CD_USUARIO integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_CLIENTE integer,
  CD_CARTEIRA integer,
  CD_FORMA_PAGAMENTO integer,
  DS_OPERACAO varchar,
  DT_CADASTRO timestamp,
  DT_EMISSAO timestamp,
  DT_LANCAMENTO timestamp,
  NR_DOCUMENTO varchar,
  NR_PARCELA integer,
  NR_TIPO_TRANSACAO_TEF integer,
  VL_BRUTO numeric(18,2),
  VL_LIQUIDO numeric(18,2),
  VL_TITULO numeric(18,2)
);
-- Freight bills issued from service orders, beside TBL_TRANSPORTES_CONHECIMENTO_FRETE.
CREATE TABLE TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS (
  CD_CONHECIMENTO integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_DESTINATARIO integer,
  CD_SERIE_NF integer,
  CD_STATUS integer,
  DT_EMISSAO timestamp,
  NR_CONHECIMENTO integer
);
-- FORMAT(date, 'd', 'pt-br'): the short date of the Brazilian culture (the pesticide screen's last transmission).
CREATE FUNCTION format(valor timestamp, formato varchar, cultura varchar) RETURNS varchar
  LANGUAGE sql IMMUTABLE AS $$ SELECT to_char(valor, 'DD/MM/YYYY') $$;
-- frm_Exportar_Inventario's accounting entries (type 8): each entry with its debit and credit
-- accounts' names, and the user's copy of them for the file.
CREATE VIEW SRE_CONTABIL_LANCAMENTOS_CTB AS SELECT l.*,
  (SELECT c.DS_CONTA FROM TBL_CONTABIL_PLANO_CONTAS c WHERE c.CD_CONTA = l.CD_CONTA_CREDITO) AS DS_CONTA_CREDITO,
  (SELECT c.DS_CONTA FROM TBL_CONTABIL_PLANO_CONTAS c WHERE c.CD_CONTA = l.CD_CONTA_DEBITO) AS DS_CONTA_DEBITO
FROM TBL_CONTABIL_LANCAMENTOS_CTB l;
CREATE TABLE TMP_CONTABIL_LANCAMENTOS_CTB (
  CD_USUARIO integer,
  CD_LANCAMENTO integer,
  CD_FILIAL integer,
  CD_EMPRESA integer,
  CD_ORIGEM integer,
  CD_CONTA_CREDITO integer,
  CD_CONTA_DEBITO integer,
  DS_CONTA_CREDITO varchar,
  DS_CONTA_DEBITO varchar,
  CD_ENTIDADE integer,
  DT_LANCAMENTO timestamp,
  DS_TEXTO varchar,
  DS_COMPLEMENTO varchar,
  NR_DOCUMENTO integer,
  NR_PARCELA integer,
  CD_ITEM_PARCELA integer,
  VL_LANCAMENTO numeric(18,4)
);
-- search-window columns
-- Each user's columns of each search window's grids (Configura_Colunas_Pesquisa, the column setup window).
CREATE TABLE TBL_CONFIGURACOES_PESQUISAS (
  CD_ID integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  CD_CODUSUARIO integer,
  CD_INDICE_COLUNA integer,
  DS_APLICACAO varchar,
  DS_FORM_PESQUISA varchar,
  DS_NOME_GRID varchar,
  DS_COLUNA varchar,
  DS_COLUNA_DATA_PROPERTY varchar,
  DS_COLUNA_HEADER varchar,
  NR_COLUNAS integer,
  X_VISIVEL boolean
);
-- A text column compared with a number converts the text, as SQL Server does ('' is 0): CD_TIPO_ITEM = 00.
CREATE FUNCTION text_int_eq(text, integer) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS 'SELECT COALESCE(NULLIF(btrim($1), ''''), ''0'')::numeric = $2';
CREATE FUNCTION text_int_ne(text, integer) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS 'SELECT COALESCE(NULLIF(btrim($1), ''''), ''0'')::numeric <> $2';
CREATE OPERATOR = (LEFTARG = text, RIGHTARG = integer, FUNCTION = text_int_eq, NEGATOR = <>);
CREATE OPERATOR <> (LEFTARG = text, RIGHTARG = integer, FUNCTION = text_int_ne, NEGATOR = =);
-- FCI (frm_Exportar_FCI): the branch that declares (records 0000 and 0010) and the products that
-- have an FCI, with their sale value, imported parcel and import coefficient (the parcel over the
-- sale value, in %).
CREATE VIEW SEL_EXPORTAR_FCI_REGISTRO_0000 AS
SELECT f.CD_EMPRESA, f.CD_FILIAL, f.DS_FILIAL, e.DS_ENTIDADE AS DS_EMPRESA, e.DS_FANTASIA, e.NR_CPFCNPJ, e.NR_IE, e.DS_ENDERECO,
  e.NR_NUMERO, e.NR_CEP, c.DS_CIDADE, c.DS_UF
FROM TBL_EMPRESAS_FILIAIS f JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE LEFT JOIN TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE;
CREATE VIEW SEL_EXPORTAR_FCI_REGISTRO_5020 AS
SELECT m.CD_MATERIAL, m.DS_MATERIAL, m.CD_NCM, m.CD_CODBARRA, u.DS_ABREVIATURA AS DS_UNIDADE_FCI, m.VL_VENDA::numeric(18,2) AS VL_VENDA,
  x.VL_PARCELA_IMPORTADA::numeric(18,2) AS VL_PARCELA_IMPORTADA,
  CASE WHEN m.VL_VENDA > 0 THEN round(x.VL_PARCELA_IMPORTADA / m.VL_VENDA * 100, 2) ELSE 0 END AS PR_COEFICIENTE,
  s.CD_GRUPO, m.CD_SUBGRUPO, m.CD_MARCA, g.DS_GRUPO, s.DS_SUBGRUPO, k.DS_MARCA, m.DT_ATUALIZACAO
FROM TBL_MATERIAIS m JOIN TBL_MATERIAIS_FCI x ON x.CD_MATERIAL = m.CD_MATERIAL
LEFT JOIN TBL_MATERIAIS_UNIDADE u ON u.CD_UNIDADE = m.CD_UNIDADE
LEFT JOIN TBL_MATERIAIS_SUBGRUPO s ON s.CD_SUBGRUPO = m.CD_SUBGRUPO
LEFT JOIN TBL_MATERIAIS_GRUPO g ON g.CD_GRUPO = s.CD_GRUPO
LEFT JOIN TBL_MATERIAIS_MARCA k ON k.CD_MARCA = m.CD_MARCA;
-- Receivables (frm_Financeiro_Baixa_Titulos): a date plus a number of days, as T-SQL adds them.
CREATE FUNCTION timestamp_plus_days(timestamp, integer) RETURNS timestamp LANGUAGE sql IMMUTABLE
  AS $$SELECT $1 + make_interval(days => $2)$$;
CREATE OPERATOR + (LEFTARG = timestamp, RIGHTARG = integer, FUNCTION = timestamp_plus_days);
-- Each installment of a receivable title with what was received on it (its settlements).
CREATE VIEW SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA AS SELECT p.CD_ID,
  COALESCE((SELECT y.CD_ITEM FROM TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS y WHERE y.CD_ID = b.CD_ID_BAIXA), p.CD_ITEM) AS CD_ITEM, p.CD_LANCAMENTO, p.NR_PARCELA,
  t.CD_EMPRESA, t.CD_FILIAL, t.CD_CLIENTE, e.DS_ENTIDADE AS DS_CLIENTE, e.CD_GRUPO, t.CD_NOTA_FATURAMENTO,
  t.CD_FORMA_PAGAMENTO, t.CD_CARTEIRA, p.CD_CARTEIRA AS CD_CARTEIRA_PARCELA, t.CD_CONVENIO, p.CD_CONTA_CORRENTE,
  NULL::integer AS CD_PORTADOR, NULL::varchar AS NR_NOSSO_NUMERO,
  (SELECT c.DS_ABREVIACAO FROM TBL_FINANCEIRO_CARTEIRA c WHERE c.CD_CARTEIRA = t.CD_CARTEIRA) AS DS_ABREVIACAO_CARTEIRA,
  (SELECT c.DS_ABREVIACAO FROM TBL_FINANCEIRO_CARTEIRA c WHERE c.CD_CARTEIRA = p.CD_CARTEIRA) AS DS_ABREVIACAO_CARTEIRA_PARCELA,
  t.DT_EMISSAO, p.DT_VENCIMENTO, t.NR_DOCUMENTO, t.DS_ESPECIE, t.NR_PARCELAS, t.NR_NUMERO_NFSE,
  GREATEST(0, CURRENT_DATE - p.DT_VENCIMENTO::date) AS NR_ATRASO, p.NR_CODIGO_BARRAS,
  p.VL_PARCELA, t.VL_TITULO, p.VL_SALDO, b.VL_RECEBIDO, b.VL_DESCONTO, b.VL_JURO, b.DT_PAGAMENTO, b.CD_ID_BAIXA,
  (COALESCE(t.X_BOLETO_AGRUPADO, false) OR p.CD_LANCAMENTO_AGRUPADO IS NOT NULL) AS X_BOLETO_AGRUPADO, t.X_MOVIMENTA_LIMITE_CREDITO,
  p.X_DESCONTADO, p.X_ENDOSSO, p.X_SEM_LUCRO, p.X_CARTORIO, p.X_PROTESTADO, p.X_SPC, p.X_SERASA, p.X_SUSTADO,
  p.X_BAIXADO, p.X_CANCELADO, p.X_CHEQUE_DEVOLVIDO, p.X_LIQUIDACAO_DESCONTO
FROM TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS p
  INNER JOIN TBL_FINANCEIRO_TITULOS_ARECEBER t ON t.CD_LANCAMENTO = p.CD_LANCAMENTO
  LEFT JOIN TBL_ENTIDADES e ON e.CD_ENTIDADE = t.CD_CLIENTE
  LEFT JOIN (SELECT x.CD_LANCAMENTO, x.NR_PARCELA, sum(x.VL_PAGAMENTO) AS VL_RECEBIDO, sum(x.VL_DESCONTO) AS VL_DESCONTO,
               sum(x.VL_JURO) AS VL_JURO, max(x.DT_PAGAMENTO) AS DT_PAGAMENTO, max(x.CD_ID) AS CD_ID_BAIXA
             FROM TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS x GROUP BY x.CD_LANCAMENTO, x.NR_PARCELA) b
    ON b.CD_LANCAMENTO = p.CD_LANCAMENTO AND b.NR_PARCELA = p.NR_PARCELA;
-- The installments a user ticked in the list, and the titles a search hands to the settling.
CREATE TABLE TMP_FINANCEIRO_BAIXA_SELECAO (
  CD_USUARIO integer,
  CD_ID_PARCELA integer,
  CD_LANCAMENTO integer,
  NR_DOCUMENTO varchar,
  NR_PARCELA integer,
  CD_CLIENTE integer,
  VL_JURO numeric(18,4),
  VL_MULTA numeric(18,4),
  VL_RECEBIDO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_SALDO numeric(18,4)
);
CREATE TABLE TMP_FINANCEIRO_TITULOS_ABAIXAR (
  CD_USUARIO integer,
  CD_LANCAMENTO integer,
  NR_PARCELA integer,
  CD_EMPRESA integer,
  CD_FILIAL integer,
  CD_ENTIDADE integer,
  DS_ENTIDADE varchar,
  DT_EMISSAO timestamp,
  DT_VENCIMENTO timestamp,
  NR_DOCUMENTO varchar,
  NR_NOSSO_NUMERO varchar,
  CD_CONVENIO integer,
  NR_PARCELAS integer,
  VL_PARCELA numeric(18,4),
  VL_PAGAMENTO numeric(18,4),
  VL_DESCONTO numeric(18,4),
  VL_JURO numeric(18,4),
  VL_JUROS_MENSAL numeric(18,4),
  VL_MULTA_MENSAL numeric(18,4),
  VL_TITULO numeric(18,4),
  VL_SALDO numeric(18,4),
  NR_NUMERO_NFSE integer,
  CD_ID_BAIXA integer,
  X_CONTAS_CP boolean DEFAULT false
);
-- The central bank's list of banks (cheques and credit analysis name a bank by it).
CREATE TABLE TBL_FINANCEIRO_CONTA_CORRENTE_BACEN (
  CD_BACEN integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY,
  NR_BANCO varchar,
  DS_BANCO varchar
);
CREATE VIEW SEL_FINANCEIRO_CHEQUES_RECEBIDOS AS SELECT b.*,
  (SELECT l.DS_BANCO FROM TBL_FINANCEIRO_CONTA_CORRENTE_BACEN l WHERE l.CD_BACEN = b.CD_BACEN) AS DS_BACEN,
  (SELECT l.DS_CARTEIRA FROM TBL_FINANCEIRO_CARTEIRA l WHERE l.CD_CARTEIRA = b.CD_CARTEIRA) AS DS_CARTEIRA,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_CLIENTE) AS DS_CLIENTE,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIO) AS DS_LOGIN,
  (SELECT l.DS_LOGIN FROM TBL_USUARIOS l WHERE l.CD_CODUSUARIO = b.CD_USUARIOAT) AS DS_LOGINAT,
  (SELECT l.DS_CIDADE || '/' || l.DS_UF FROM TBL_ENDERECO_CIDADES l WHERE l.CD_CIDADE = b.CD_PRACA) AS DS_PRACA,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_VENDEDOR) AS DS_VENDEDOR,
  (SELECT l.NR_BANCO FROM TBL_FINANCEIRO_CONTA_CORRENTE_BACEN l WHERE l.CD_BACEN = b.CD_BACEN) AS NR_BANCO,
  NULL::integer AS NR_DOCUMENTO_FATURAMENTO,
  NULL::numeric(18,4) AS VL_SALDO
FROM TBL_FINANCEIRO_CHEQUES_RECEBIDOS b;
CREATE VIEW SEL_FINANCEIRO_CONTA_CORRENTE AS SELECT b.*,
  (SELECT l.DS_ENTIDADE FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS DS_ENTIDADE,
  (SELECT l.NR_CPFCNPJ FROM TBL_ENTIDADES l WHERE l.CD_ENTIDADE = b.CD_ENTIDADE) AS NR_CPFCNPJ,
  (SELECT l.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS l WHERE l.CD_EMPRESA = b.CD_EMPRESA AND l.CD_FILIAL = b.CD_FILIAL) AS DS_FILIAL
FROM TBL_FINANCEIRO_CONTA_CORRENTE b;
