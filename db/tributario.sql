-- The tax bookkeeping integration (frm_Integracao_Mivorio_Tributario): the tax system's database,
-- stubs/tributario/tributario.sql loaded by db/setup.sh as "tributario" on this server, registered
-- as a connection and linked to company 1; branch 1 is the tax system's company 1, establishment 1.
INSERT INTO TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO (DS_CONEXAO, DS_SERVIDOR, NR_PORTA, DS_NOME_BANCO, DS_USUARIO, DS_SENHA, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO)
VALUES ('TRIBUTARIO', 'localhost', '5432', 'tributario', 'pdv', 'pdv', 1, 1, now(), now());
INSERT INTO TBL_EMPRESAS_CONFIGURACOES_INTEGRACAO (CD_EMPRESA, CD_CONEXAO_INTEGRACAO)
SELECT 1, CD_CONEXAO FROM TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO WHERE DS_CONEXAO = 'TRIBUTARIO';
UPDATE TBL_EMPRESAS_FILIAIS SET CD_EMPRESA_MIVORIO = 1, CD_FILIAL_MIVORIO = 1 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1;
