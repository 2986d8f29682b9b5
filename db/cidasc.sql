-- The agrochemical transmissions to CIDASC/SIGA: jalneMex's FrmTransmitirMovimentacoesAgrotoxicos
-- and FrmTransmitirReceituarios, through Mivorio's Cidasc and IntegracaoSigaServico.
-- The pesticide registrations, the agronomic prescriptions, their technicians' CREA and the
-- producers have no table in this schema, so the two sources are plain tables under the views'
-- names, filled with the records to send. Each holds the columns the screens show and the
-- columns their filters name (Empresa, Filial, dtOperacao, nrNotaFiscal, csTipoOperacao of the
-- movements; CD_EMPRESA, CD_FILIAL, CD_RECEITUARIO, CD_RESPTECNICO, DT_EMISSAO of the prescriptions),
-- the filter's name computed from the screen's where both stand for one value. StatusTransmissao (1:
-- sent) follows what a transmission records: the protocol's row in TBL_*_TRANSMITIDOS.
CREATE TABLE SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS (
  CodigoEmpresa integer,
  CodigoFilial integer,
  CodigoLancamento integer,
  ItemLancamento integer,
  CodigoMaterial integer,
  DescricaoMaterial varchar,
  CodigoAgrotoxico varchar,
  DataOperacao timestamp,
  TipoOperacao varchar,
  Operacao varchar,
  NotaFiscal varchar,
  QuantidadeMovimentada numeric(18,4),
  StatusTransmissao integer DEFAULT 0,
  Empresa integer GENERATED ALWAYS AS (CodigoEmpresa) STORED,
  Filial integer GENERATED ALWAYS AS (CodigoFilial) STORED,
  dtOperacao timestamp GENERATED ALWAYS AS (DataOperacao) STORED,
  nrNotaFiscal varchar GENERATED ALWAYS AS (NotaFiscal) STORED,
  csTipoOperacao varchar GENERATED ALWAYS AS (TipoOperacao) STORED
);
CREATE TABLE SEL_CIDASC_RECEITUARIOS (
  CodigoEmpresa integer,
  CodigoFilial integer,
  CodigoLancamento integer,
  OrigemLancamento varchar,
  CodigoReceituario bigint,
  NumeroReceituario bigint,
  CodigoMaterial integer,
  DescricaoMaterial varchar,
  Registro varchar,
  CD_RESPTECNICO integer,
  ReponsavelTecnico varchar,
  CreaSC varchar,
  DocumentoProdutor varchar,
  DT_EMISSAO timestamp,
  StatusTransmissao integer DEFAULT 0,
  CD_EMPRESA integer GENERATED ALWAYS AS (CodigoEmpresa) STORED,
  CD_FILIAL integer GENERATED ALWAYS AS (CodigoFilial) STORED,
  CD_RECEITUARIO bigint GENERATED ALWAYS AS (CodigoReceituario) STORED
);
CREATE FUNCTION TRG_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS() RETURNS trigger LANGUAGE plpgsql AS $$
DECLARE r TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS := CASE WHEN TG_OP = 'DELETE' THEN OLD ELSE NEW END;
BEGIN
  UPDATE SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS SET StatusTransmissao = CASE WHEN TG_OP = 'DELETE' THEN 0 ELSE 1 END
  WHERE CodigoEmpresa = r.CD_EMPRESA AND CodigoFilial = r.CD_FILIAL AND CodigoLancamento = r.CD_LANCAMENTO
    AND ItemLancamento = r.CD_ITEM AND TipoOperacao = r.DS_TIPO_OPERACAO;
  RETURN NULL;
END $$;
CREATE TRIGGER TRG_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS AFTER INSERT OR DELETE ON TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS
  FOR EACH ROW EXECUTE FUNCTION TRG_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS();
CREATE FUNCTION TRG_RECEITUARIOS_TRANSMITIDOS() RETURNS trigger LANGUAGE plpgsql AS $$
DECLARE r TBL_RECEITUARIOS_TRANSMITIDOS := CASE WHEN TG_OP = 'DELETE' THEN OLD ELSE NEW END;
BEGIN
  UPDATE SEL_CIDASC_RECEITUARIOS SET StatusTransmissao = CASE WHEN TG_OP = 'DELETE' THEN 0 ELSE 1 END
  WHERE CodigoEmpresa = r.CD_EMPRESA AND CodigoFilial = r.CD_FILIAL AND CodigoLancamento = r.CD_LANCAMENTO
    AND NumeroReceituario = r.NR_RECEITUARIO AND CodigoMaterial = r.CD_MATERIAL AND OrigemLancamento = r.DS_ORIGEM;
  RETURN NULL;
END $$;
CREATE TRIGGER TRG_RECEITUARIOS_TRANSMITIDOS AFTER INSERT OR DELETE ON TBL_RECEITUARIOS_TRANSMITIDOS
  FOR EACH ROW EXECUTE FUNCTION TRG_RECEITUARIOS_TRANSMITIDOS();

-- Branch 1's CIDASC login (the stand-in server, stubs/cidasc, takes any login and password given).
INSERT INTO TBL_CONFIGURACOES_CIDASC (CD_EMPRESA, CD_FILIAL, DS_LOGIN, DS_SENHA) VALUES (1, 1, 'filial1', 'cidasc');
