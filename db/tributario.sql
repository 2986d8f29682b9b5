-- The tax bookkeeping integration (frm_Integracao_Mivorio_Tributario): the tax system's database,
-- stubs/tributario/tributario.sql loaded by db/setup.sh as "tributario" on this server, registered
-- as a connection and linked to company 1; branch 1 is the tax system's company 1, establishment 1.
INSERT INTO TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO (DS_CONEXAO, DS_SERVIDOR, NR_PORTA, DS_NOME_BANCO, DS_USUARIO, DS_SENHA, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO)
VALUES ('TRIBUTARIO', 'localhost', '5432', 'tributario', 'pdv', 'pdv', 1, 1, now(), now());
INSERT INTO TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO (CD_EMPRESA, CD_CONEXAO_INTEGRACAO)
SELECT 1, CD_CONEXAO FROM TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO WHERE DS_CONEXAO = 'TRIBUTARIO';
UPDATE TBL_EMPRESAS_FILIAIS SET CD_EMPRESA_MIVORIO = 1, CD_FILIAL_MIVORIO = 1 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1;
-- The note window saves the note's series (CD_SERIE_NF) and leaves its model to the database: a
-- note saved without one takes its series' (the E113 export reads TBL_NOTAS_FATURAMENTO.CD_SINTEGRA).
CREATE FUNCTION TRG_NOTAS_FATURAMENTO_MODELO() RETURNS trigger LANGUAGE plpgsql AS $$
BEGIN
  NEW.CD_SINTEGRA := (SELECT CD_SINTEGRA FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = NEW.CD_SERIE_NF);
  RETURN NEW;
END $$;
CREATE TRIGGER TRG_NOTAS_FATURAMENTO_MODELO BEFORE INSERT OR UPDATE ON TBL_NOTAS_FATURAMENTO
  FOR EACH ROW WHEN (NEW.CD_SINTEGRA IS NULL) EXECUTE FUNCTION TRG_NOTAS_FATURAMENTO_MODELO();
-- Company 1's export registers its documents' people in the tax system (the exports' people step),
-- which the tax documents and E113 find them by.
UPDATE TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB SET X_WEBSERVICE_SAIDA_PESSOA = true, X_WEBSERVICE_ENTRADA_PESSOA = true WHERE CD_EMPRESA = 1;
