-- The plainest data a first start needs: one company and branch, one user, one PDV (cash
-- register) with its printer model, and the settings rows the login reads.
-- Passwords are stored as the program compares them: Cryptografia.clsCrypto(text, True)
-- (frm_Logon.Conectar; Mivorio's CriptografiaServico.Cifra is the same cipher). The values below
-- were produced by running the program's own prjPDV/src/Cryptografia.vb.
-- User ADMIN, password admin.

INSERT INTO TBL_ENDERECO_ESTADOS (CD_ESTADO, DS_ESTADO, DS_UF, CD_PAIS) VALUES (1, 'SAO PAULO', 'SP', 1058);
INSERT INTO TBL_ENDERECO_CIDADES (CD_CIDADE, CD_ESTADO, CD_RAIS, DS_CIDADE, DS_UF, NR_CEP) VALUES (3550308, 1, '3550308', 'SAO PAULO', 'SP', '01001000');

INSERT INTO TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, NR_NUMERO, DS_BAIRRO,
                           NR_CEP, CD_CIDADE, X_ATIVO, X_CLIENTE, X_FORNECEDOR, X_VENDEDOR, X_FUNCIONARIO, X_TRANSPORTADOR)
VALUES (1, 'EMPRESA PADRAO LTDA', 'EMPRESA PADRAO', '11.222.333/0001-81', 'ISENTO', 'PRACA DA SE', '1', 'SE', '01001000', 3550308, 1, 0, 0, 0, 0, 0),
       (2, 'CONSUMIDOR FINAL', 'CONSUMIDOR FINAL', '000.000.000-00', NULL, 'PRACA DA SE', '1', 'SE', '01001000', 3550308, 1, 1, 0, 0, 0, 0),
       (3, 'VENDEDOR PADRAO', 'VENDEDOR PADRAO', NULL, NULL, NULL, NULL, NULL, NULL, 3550308, 1, 0, 0, 1, 1, 0),
       (4, 'ESCRITORIO CONTABIL PADRAO', 'CONTADOR', '22.333.444/0001-05', 'ISENTO', 'RUA DIREITA', '10', 'SE', '01002000', 3550308, 1, 0, 1, 0, 0, 0);
UPDATE TBL_ENTIDADES SET NR_TELEFONE = CASE CD_ENTIDADE WHEN 1 THEN '11-3333-4444' ELSE '11-3333-5555' END WHERE CD_ENTIDADE IN (1, 4);

INSERT INTO TBL_EMPRESAS (CD_EMPRESA, DS_EMPRESA, NR_CNPJ, NR_CNPJCPF, CD_ENTIDADE, NR_REGIME_TRIBUTACAO, NR_TIPO_EMPRESA)
VALUES (1, 'EMPRESA PADRAO LTDA', '11222333000181', '11222333000181', 1, 1, '1');
INSERT INTO TBL_EMPRESAS_FILIAIS (CD_EMPRESA, CD_FILIAL, DS_FILIAL, CD_ENTIDADE, NR_CASAS_DECIMAIS_QUANTIDADES,
                                  NR_CASAS_DECIMAIS_VALOR_UNITARIO, NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA, NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA)
VALUES (1, 1, 'MATRIZ', 1, 3, 2, 3, 2);
-- The branch's accounting office (its accountant in Sintegra's record 11) and its Sintegra
-- settings: records 10, 11 and 90 only (every record flag off).
UPDATE TBL_EMPRESAS_FILIAIS SET CD_ENTIDADE_ESCRITORIO_CTB = 4 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1;
INSERT INTO TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SINTEGRA (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);

INSERT INTO TBL_USUARIOS (CD_CODUSUARIO, DS_LOGIN, DS_SENHA, DS_USUARIO, CD_ENTIDADE, X_ATIVO, X_ATUALIZACAO, X_ADMINISTRADOR,
                          X_VENDEDOR, NR_MINIMO_CARACTER_PESQUISAS, NR_DIAS_ALTERAR_LANCAMENTOS, NR_ESTILO_IMPRESSAO,
                          NR_DESTINO_IMPRESSAO, NR_PERMISSAO_GERAR_MARKUP, VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS)
VALUES (1, 'ADMIN', 'mVN787kh3h4=', 'ADMINISTRADOR', 3, 1, 0, 1, 0, 3, 0, 0, 0, 0, 0);
INSERT INTO TBL_USUARIOS_ACESSOS_EMPRESAS (CD_USUARIO, CD_EMPRESA) VALUES (1, 1);
INSERT INTO TBL_USUARIOS_ACESSOS_FILIAIS (CD_USUARIO, CD_FILIAL) VALUES (1, 1);

-- Licence/personalisation row: the CNPJ ciphered as the licence check reads it, and no
-- CHECKSUM (no licence key), so frm_Logon.Verifica_Licenca refuses.
INSERT INTO TBL_CONFIGURACOES_PERSONALIZACAO (CD_ID, NR_CNPJCPF, DS_DATABASE, CHECKSUM)
VALUES (1, '8AjsK56sC1e5ad1SxHPdGQ==', 'pdv', NULL);
INSERT INTO TBL_CONFIGURACOES_SERVER_APP (DS_VERSAO, NR_SEGUNDOS, X_CONTROLA_APENAS_LICENCA) VALUES ('1.0.0.0', 60, 0);
INSERT INTO TBL_CONFIGURACOES_PADRAO_SISTEMA (NR_FORMATO_LETRAS) VALUES (0);

-- The PDV: printer 1 of branch 1, model 11 (NFC-e: no fiscal printer device).
INSERT INTO TBL_PDV_IMPRESSORAS_MODELOS (CD_MODELO, DS_MODELO) VALUES (9, 'NFC-E');
INSERT INTO TBL_PDV_IMPRESSORAS (CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DS_IMPRESSORA, CD_MODELO, NR_SERIE, NR_CAIXA, X_NFCE,
                                 X_SAT_CFE, NR_ARREDONDAR_TRUNCAR, NR_CASAS_DECIMAIS_QUANTIDADE,
                                 NR_CASAS_DECIMAIS_VALOR_UNITARIO, CD_USUARIO)
VALUES (1, 1, 1, 'CAIXA 01', 9, 'EMULADOR', 1, 1, 0, 0, 3, 2, 1);
-- The till issues NFC-e in offline contingency (emission type 9): no SEFAZ is reachable here.
INSERT INTO TBL_PDV_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, CD_CLIENTE_PADRAO, CD_FORMA_PAGAMENTO_PADRAO,
                                   NR_TIPO_EMISSAO_NFCE, NR_IMPRESSAO_NFCESAT, CD_FRETE, NR_MODO_CONTINGENCIA, CD_USUARIO)
VALUES (1, 1, 1, 2, 1, 9, 0, 9, 0, 1);
INSERT INTO TBL_FINANCEIRO_CARTEIRA (CD_CARTEIRA, DS_CARTEIRA, X_ATIVO) VALUES (1, 'CARTEIRA', 1);
INSERT INTO TBL_FINANCEIRO_FORMAS_PAGAMENTO (CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO_ECF, DS_ABREVIACAO,
                                             CD_TIPO_PAGAMENTO, X_PDV, X_ATIVO)
VALUES (1, 'DINHEIRO', 'Dinheiro', 'DIN', 0, 1, 1);

-- One product to sell, in unit UN, shown on the PDV of every branch.
INSERT INTO TBL_MATERIAIS_UNIDADE (CD_UNIDADE, DS_UNIDADE, DS_ABREVIATURA) VALUES (1, 'UNIDADE', 'UN');
INSERT INTO TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, CD_CODBARRA, CD_UNIDADE, CD_NCM, CD_TIPO_ITEM, CD_GENERO, NR_SITTRIBUTARIA_ECF,
                           AL_ICMS_DENTRO_UF, VL_VENDA, NR_ESTOQUE_DISPONIVEL, X_ATIVO, X_EXIBIR_PDV, X_SERVICO)
VALUES (1, 'PRODUTO PADRAO', 'PRODUTO PADRAO', '7891234567895', 1, '21069090', '00', '21', 'F', 0, 10.00, 100, 1, 1, 0);

-- The company's and branch's settings rows (all options off) that the main window reads; a new
-- quote takes the situation that the company's flow of situations (db/orcamentos.sql) starts with;
-- an installment changed or deleted is recalculated by method 1, the one taken without a row.
INSERT INTO TBL_CONFIGURACOES_ORDEM_SERVICO (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);
INSERT INTO TBL_CONFIGURACOES_ORCAMENTOS (CD_EMPRESA, CD_FILIAL, CD_STATUS_SITUACAO) VALUES (1, 1, 1);
INSERT INTO TBL_CONFIGURACOES_PDV_PRE_VENDA (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);
INSERT INTO TBL_NOTAS_FATURAMENTO_CONFIGURACOES (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);
INSERT INTO TBL_FINANCEIRO_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, NR_METODO_RECALCULAR_PARCELAS) VALUES (1, 1, 1);
INSERT INTO TBL_NFCE_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, NR_AMBIENTE, DS_VERSAO_SCHEMA) VALUES (1, 1, 2, '4.00');
INSERT INTO TBL_NFE_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, X_RECEPCAO_NFE_EVENTOS) VALUES (1, 1, true); -- layout 4.00 cancels by event only
INSERT INTO TBL_IMPOSTOS (CD_EMPRESA) VALUES (1);
INSERT INTO TBL_CONFIGURACOES_FATURAMENTO (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);
INSERT INTO TBL_CONFIGURACOES_FINANCEIRO (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);
INSERT INTO TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED (CD_EMPRESA, CD_FILIAL) VALUES (1, 1);

-- Flags the rows above leave unset are off (SQL Server bit columns default to 0), and the
-- system settings' numbers are 0.
DO $$
DECLARE c record;
BEGIN
  FOR c IN SELECT table_name, column_name, data_type FROM information_schema.columns
            WHERE table_schema = 'dbo' AND (data_type = 'boolean' OR table_name = 'tbl_configuracoes_padrao_sistema')
              AND table_name IN (SELECT table_name FROM information_schema.tables WHERE table_schema = 'dbo' AND table_type = 'BASE TABLE')
  LOOP
    IF c.data_type IN ('boolean', 'numeric', 'integer', 'bigint', 'smallint') THEN
      EXECUTE format('UPDATE %I SET %I = %s WHERE %I IS NULL', c.table_name, c.column_name,
                     CASE WHEN c.data_type = 'boolean' THEN 'false' ELSE '0' END, c.column_name);
    END IF;
  END LOOP;
END $$;

-- Identity counters continue after the codes given above.
DO $$
DECLARE c record;
BEGIN
  FOR c IN SELECT table_name, column_name FROM information_schema.columns
            WHERE table_schema = 'dbo' AND is_identity = 'YES'
  LOOP
    EXECUTE format('SELECT setval(pg_get_serial_sequence(%L, %L), GREATEST(1, (SELECT COALESCE(MAX(%I), 0) FROM %I)), (SELECT COUNT(*) > 0 FROM %I))',
                   'dbo.' || c.table_name, c.column_name, c.column_name, c.table_name, c.table_name);
  END LOOP;
END $$;

-- The branch's NFS-e settings: homologation environment (nfse_proprio.Ambiente_NFSE).
INSERT INTO TBL_NFSE_CONFIGURACOES (CD_EMPRESA, CD_FILIAL, NR_AMBIENTE) VALUES (1, 1, 2);

-- The till's cash account, accounting accounts and history, which frm_Principal.Abrir_Cupom_Global
-- asks of the PDV's printer before it opens a receipt (Buscas.ObterContasPDV reads them), the
-- printer's NFC-e series and the settings frm_Principal.Busca_Impressora reads.
INSERT INTO TBL_FINANCEIRO_CONTA_CORRENTE (CD_CONTA_CORRENTE, DS_CONTA_CORRENTE) VALUES (1, 'CAIXA');
INSERT INTO TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, DS_CLASSIFICACAO, DS_CONTA, X_ATIVO)
VALUES (1, 1, '1.1.01', 'CAIXA', 1), (2, 1, '1.1.02', 'SUPRIMENTO DE CAIXA', 1);
INSERT INTO TBL_CONTABIL_HISTORICO (CD_HISTORICO, DS_HISTORICO, X_ATIVO) VALUES (1, 'VENDA NO PDV', 1);
SELECT setval(pg_get_serial_sequence('dbo.' || t, c), 10) FROM (VALUES ('tbl_financeiro_conta_corrente', 'cd_conta_corrente'),
  ('tbl_contabil_plano_contas', 'cd_conta'), ('tbl_contabil_historico', 'cd_historico')) AS s(t, c);
UPDATE TBL_PDV_IMPRESSORAS SET CD_CONTA_CORRENTE = 1, CD_CONTA_CONTABIL = 1, CD_CONTA_CONTABIL_SUPRIMENTO = 2, CD_HISTORICO = 1,
  CD_SERIE_NFCE = 2, CD_PESQUISA_PRODUTO = 0, DS_CODIGO_NACIONAL_ECF = '', DS_TECLA_ATALHO_PESQUISA_PRODUTO = NULL,
  DS_TEXTO_PROMOCIONAL = '', VL_SALDO_VENDA_DIA = 0, VL_SOLICITAR_CPF_CONSUMIDOR = 0,
  X_MOSTRA_LIMITE_CREDITO = 0, X_SOLICITA_CPF_ABERTURA_CUPOM = 0, X_SOLICITA_CPF_FECHAMENTO_CUPOM = 0
WHERE CD_IMPRESSORA = 1;

-- The country of the seed state (SP, CD_PAIS 1058), whose central-bank code the tax exports read.
INSERT INTO TBL_ENDERECO_PAIS (CD_PAIS, CD_PAIS_BACEN, DS_PAIS) VALUES (1058, 1058, 'BRASIL');

-- Permissions, customers, contacts, credit and receivables
-- Every form of prjPDV and jalneMex registered by its name (as jalneMex's Verifica_Modulo registers a new
-- one), and ADMIN holding on each the rights the code gives its master user, for all and for
-- company 1 / branch 1.
INSERT INTO TBL_FORMULARIOS (CD_MODULO, CD_USUARIO, CD_USUARIOAT, DS_FORMULARIO, DS_NOMEFORM, DT_CADASTRO, DT_ATUALIZACAO)
SELECT 0, 1, 1, n, n, now(), now() FROM (VALUES
  ('FrmLocalidade'), ('FrmTransmitirMovimentacoesAgrotoxicos'), ('FrmTransmitirReceituarios'),
  ('TransmissaoNFCe'), ('frmBuscaPos'), ('frmCadastroPOS'), ('frmDigitacaoManualMfe'),
  ('frmIdentificadorPresenca'), ('frmImportarRetornoRpsNFSe'), ('frmLogEstoque'),
  ('frmLogReducaoZ'), ('frmMensagem'), ('frmPesquisaPadraoPraticagem'),
  ('frmProcessarReducoesPendentes'), ('frmTransmitirMFe'), ('frm_Acrescimos'),
  ('frm_Adiantamento_TEF'), ('frm_Aguarde_Processamento'), ('frm_Analise_Credito'),
  ('frm_ArqAC_1704'), ('frm_Arquivo_MF'), ('frm_Arquivo_MFD'), ('frm_AssociacaoACSAT'),
  ('frm_Autoriza_Credito'), ('frm_Biblioteca_Documentos_Pastas'), ('frm_Busca_Dados_SEFAZ'),
  ('frm_Busca_Dados_SRF'), ('frm_CAT52'), ('frm_Cadastro_Certificado_SATCFe'),
  ('frm_Cadastro_SATCFe'), ('frm_Cancela_Descontos_Acrescimo_Item'), ('frm_Cancelar_Item'),
  ('frm_Carne'), ('frm_Clientes'), ('frm_Clientes_Comentarios'), ('frm_Clientes_Simplificado'),
  ('frm_Comprovante_Entrega'), ('frm_Conferencias_Produtos'),
  ('frm_Conferencias_Produtos_Quantidades'), ('frm_Configura_Balanca'), ('frm_Configura_Gaveta'),
  ('frm_Configuracao_Campos'), ('frm_Configuracao_PAFECF'), ('frm_Configuracoes_Impressao'),
  ('frm_Consulta_Estoque_Lotes'), ('frm_Consulta_Pendencias_Serasa'), ('frm_Contatos'),
  ('frm_Custos_Desdobramentos'), ('frm_Descontos'), ('frm_Descontos_Acrescimo_Item'),
  ('frm_Email'), ('frm_Empresa_Selecao'), ('frm_Entidades_Pessoas_Autorizadas'), ('frm_Erros'),
  ('frm_Espelho_MFD'), ('frm_Exportar_Arquivo_Livro_ISS_Eletronico'),
  ('frm_Exportar_Contabilidade'), ('frm_Exportar_Contabilidade_Layout_Fixo'), ('frm_Exportar_FCI'),
  ('frm_Exportar_Inventario'), ('frm_Exportar_Modelo'), ('frm_Exportar_Nota_Paulista'),
  ('frm_Exportar_Outros'), ('frm_Exportar_RPS'), ('frm_Exportar_SERASA'),
  ('frm_Exportar_SPED_Fiscal'), ('frm_Exportar_Sintegra'), ('frm_Fechamento_Caixa'),
  ('frm_Finaliza_Venda'), ('frm_Financeiro_Baixa_Titulos'), ('frm_Financeiro_Baixa_Titulos_Baixa'),
  ('frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal'),
  ('frm_Financeiro_Cheques_Recebidos'), ('frm_Financeiro_Forma_Pagamento_Parcelas'),
  ('frm_Fisco_WebServices'), ('frm_Historico_Clientes_Resumido'),
  ('frm_Importar_Arquivo_Entrada_MD'), ('frm_Importar_Arquivo_MFD_PDV_Cotepe'),
  ('frm_Importar_Arquivos'), ('frm_Importar_Cupom'), ('frm_Importar_DAV'), ('frm_Importar_DAV_OS'),
  ('frm_Importar_Dados'), ('frm_Importar_Extrato_Bancario'), ('frm_Importar_IBPT'),
  ('frm_Importar_IE_SINTEGRA'), ('frm_Importar_Mivorio_Box'), ('frm_Importar_NFCeSAT'),
  ('frm_Importar_Pre_Venda'), ('frm_Importar_SITEF'), ('frm_Importar_SPED'), ('frm_Informar_CPF'),
  ('frm_Informar_NF_Emitida_Manualmente'), ('frm_Integracao_Mivorio_Tributario'),
  ('frm_Interface_Rede'), ('frm_Logon'), ('frm_MF'), ('frm_MemoriaFical_Total'),
  ('frm_Mesclar_Dav'), ('frm_Mesclar_PreVenda'), ('frm_Modelo_Balanca'),
  ('frm_NFCe_Configuracoes'), ('frm_NFCe_Gerenciamento'), ('frm_NFCe_Gerenciamento_Arquivo_XML'),
  ('frm_NFCe_Inutilizacao'), ('frm_NFCe_Transmitir'), ('frm_Nfe_Consulta'),
  ('frm_Notas_Faturamento'), ('frm_Notas_Faturamento_Carta_Correcao'),
  ('frm_Notas_Faturamento_Itens'), ('frm_Notas_Faturamento_Parcelas'), ('frm_Orcamentos'),
  ('frm_Orcamentos_Balcao'), ('frm_Orcamentos_Itens'), ('frm_Orcamentos_Parcelas'),
  ('frm_Orcamentos_Servicos'), ('frm_Ordem_Servico'), ('frm_Ordem_Servico_Equipamentos'),
  ('frm_Ordem_Servico_Produtos'), ('frm_Ordem_Servico_Servicos'), ('frm_Outras_Notas'),
  ('frm_Outras_Notas_Carta_Correcao'), ('frm_Outras_Notas_Itens'), ('frm_Outras_Notas_Parcelas'),
  ('frm_Pagamento_Avuslo_TEF'), ('frm_Pedidos_Desconto_Cascata'), ('frm_Pendencias_Financeiras'),
  ('frm_PesqAdiantamentos_Entidade'), ('frm_PesqAtividade_Federal'), ('frm_PesqBase'),
  ('frm_PesqBiblioteca_Documentos_Pastas'), ('frm_PesqCME'), ('frm_PesqCarteira'),
  ('frm_PesqCentro_Custos'), ('frm_PesqCidade'), ('frm_PesqCod_Barras_Materiais_Duplicados'),
  ('frm_PesqComprovante_Entrega_Cupom_Duplicado'), ('frm_PesqContabil_Historicos'),
  ('frm_PesqContabil_Plano_Contas'), ('frm_PesqContabil_Plano_Contas_Gerencial'),
  ('frm_PesqConvenios'), ('frm_PesqCupomFiscal'), ('frm_PesqEmpresa'), ('frm_PesqEntidades'),
  ('frm_PesqEntidades_CPFCNPJ_Duplicados'), ('frm_PesqEntidades_Endereco_Entrega'),
  ('frm_PesqEntidades_Grupos'), ('frm_PesqEntidades_Pessoas_Autorizadas'), ('frm_PesqFilial'),
  ('frm_PesqFilial_Serie_NF'), ('frm_PesqFinanceiro_Baixa_Titulos'),
  ('frm_PesqFinanceiro_Baixa_Titulos_Baixa'), ('frm_PesqFinanceiro_Cheques_Recebidos'),
  ('frm_PesqFinanceiro_Conta_Corrente'), ('frm_PesqFinanceiro_Conta_Corrente_Bacen'),
  ('frm_PesqFinanceiro_Moedas'), ('frm_PesqFinanceiro_Titulos_AReceber'),
  ('frm_PesqFisco_WebServices'), ('frm_PesqForma_Pagamento'), ('frm_PesqImportar_Arquivos'),
  ('frm_PesqInterfaceRedeSAT'), ('frm_PesqLog_Alteracoes'), ('frm_PesqLotes'),
  ('frm_PesqMateriais'), ('frm_PesqMateriais_Codigos_Identificacao'),
  ('frm_PesqMateriais_Gravar_Itens'), ('frm_PesqMateriais_Grupo'), ('frm_PesqMateriais_SubGrupo'),
  ('frm_PesqNFCE_Inutilizacoes'), ('frm_PesqNFe'), ('frm_PesqNFe_Motivos_Cancelamento'),
  ('frm_PesqNotaFiscal_Entrada'), ('frm_PesqNotas_Faturamento'),
  ('frm_PesqNotas_Faturamento_Outras'), ('frm_PesqOrcamentos'), ('frm_PesqOrdem_Servico'),
  ('frm_PesqOutras_Notas'), ('frm_PesqPDV_Impressoras'), ('frm_PesqPDV_ReducaoZ'),
  ('frm_PesqPadrao'), ('frm_PesqPadrao_Tres_Colunas'), ('frm_PesqPrazo_Entrega'),
  ('frm_PesqPreVenda'), ('frm_PesqServicos'), ('frm_PesqSubDepartamentos'),
  ('frm_PesqTabela_Contabil'), ('frm_PesqTabela_Preco'), ('frm_PesqTabela_Precos_Itens'),
  ('frm_PesqTipo_Documentos'), ('frm_PesqTransportador_Veiculos'), ('frm_Pesq_Contatos'),
  ('frm_Pre_Venda'), ('frm_Pre_Venda_Itens'), ('frm_Principal'), ('frm_Programa_Aliquotas_ICMS'),
  ('frm_Programa_Forma_Pagamento'), ('frm_Programa_Relatorio_Gerencial'),
  ('frm_Programa_Totalizador_Nao_Fiscal'), ('frm_Registros_Meios_Pagamento_PAF_NFCe'),
  ('frm_Registros_PAF_ECF'), ('frm_Registros_PAF_NFCe_SC'), ('frm_Relatorio_Padrao'),
  ('frm_SATCFe_Consulta_LOG'), ('frm_SATCFe_Gerenciamento'),
  ('frm_SATCFe_Gerenciamento_Arquivo_XML'), ('frm_SATCFe_Transmitir'),
  ('frm_SATCFe_TrocaCodigoAtivacao'), ('frm_Sangria_Suprimento'), ('frm_Senha_Proxy'),
  ('frm_TEF_Dedicado'), ('frm_TEF_Dedicado_Confirmar_Impressao_NFCe'),
  ('frm_TEF_Dedicado_Confirmar_Impressao_SAT_CFe'), ('frm_TEF_Dedicado_Informar_Dados'),
  ('frm_TEF_Discado'), ('frm_TEF_Selecionar_Opcao'), ('frm_Troca_Mercadoria'),
  ('frm_Usuarios_Configuracao_Grid'), ('frm_Usuarios_Configuracao_Grid_Pesquisas'),
  ('frm_Usuarios_Configuracao_Pesquisas'), ('frm_Validacao_MD5_Divergente_PAF'),
  ('frm_Vendas_Identificadas_CPF_CNPJ')) AS f(n);
INSERT INTO TBL_USUARIOS_PERMISSOES (CD_CODUSUARIO, CD_FORMULARIO, X_ACESSO, X_VISUALIZAR, X_EXCLUIR, X_ALTERAR, X_INCLUIR)
SELECT 1, CD_FORMULARIO, 1, 1, 1, 1, 1 FROM TBL_FORMULARIOS;
INSERT INTO TBL_USUARIOS_PERMISSOES_FILIAIS (CD_CODUSUARIO, CD_EMPRESA, CD_FILIAL, CD_FORMULARIO, X_ACESSO, X_VISUALIZAR, X_EXCLUIR, X_ALTERAR, X_INCLUIR)
SELECT 1, 1, 1, CD_FORMULARIO, 1, 1, 1, 1, 1 FROM TBL_FORMULARIOS;
-- The freight modes of a document (the NF-e's modFrete codes).
INSERT INTO TBL_FRETES (CD_FRETE, DS_FRETE) VALUES (0, 'POR CONTA DO EMITENTE'), (1, 'POR CONTA DO DESTINATÁRIO'),
  (2, 'POR CONTA DE TERCEIROS'), (9, 'SEM FRETE');
-- Each state's IE mask (Funcoes.Mascara_IE masks a valid IE with it), and the other states.
UPDATE TBL_ENDERECO_ESTADOS SET DS_MARCARA_INSCRICAO = '000.000.000.000' WHERE DS_UF = 'SP';
INSERT INTO TBL_ENDERECO_ESTADOS (CD_ESTADO, DS_ESTADO, DS_UF, CD_PAIS, DS_MARCARA_INSCRICAO) VALUES
  (2, 'ACRE', 'AC', 1058, '00.000.000/000-00'), (3, 'ALAGOAS', 'AL', 1058, '000000000'),
  (4, 'AMAPA', 'AP', 1058, '000000000'), (5, 'AMAZONAS', 'AM', 1058, '00.000.000-0'),
  (6, 'BAHIA', 'BA', 1058, '0000000-00'), (7, 'CEARA', 'CE', 1058, '00000000-0'),
  (8, 'DISTRITO FEDERAL', 'DF', 1058, '00000000000-00'), (9, 'ESPIRITO SANTO', 'ES', 1058, '000.000.00-0'),
  (10, 'GOIAS', 'GO', 1058, '00.000.000-0'), (11, 'MARANHAO', 'MA', 1058, '000000000'),
  (12, 'MATO GROSSO', 'MT', 1058, '0000000000-0'), (13, 'MATO GROSSO DO SUL', 'MS', 1058, '000000000'),
  (14, 'MINAS GERAIS', 'MG', 1058, '000.000.000/0000'), (15, 'PARA', 'PA', 1058, '00-000000-0'),
  (16, 'PARAIBA', 'PB', 1058, '00000000-0'), (17, 'PARANA', 'PR', 1058, '00000000-00'),
  (18, 'PERNAMBUCO', 'PE', 1058, '0000000-00'), (19, 'PIAUI', 'PI', 1058, '000000000'),
  (20, 'RIO DE JANEIRO', 'RJ', 1058, '00.000.00-0'), (21, 'RIO GRANDE DO NORTE', 'RN', 1058, '00.000.000-0'),
  (22, 'RIO GRANDE DO SUL', 'RS', 1058, '000/0000000'), (23, 'RONDONIA', 'RO', 1058, '0000000000000-0'),
  (24, 'RORAIMA', 'RR', 1058, '000000000'), (25, 'SANTA CATARINA', 'SC', 1058, '000.000.000'),
  (26, 'SERGIPE', 'SE', 1058, '00000000-0'), (27, 'TOCANTINS', 'TO', 1058, '00000000000');
SELECT setval(pg_get_serial_sequence('dbo.tbl_endereco_estados', 'cd_estado'), 27);
-- Three open receivable titles (one installment each), for the settling window (their customer: db/financeiro.sql).
INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO,
  DS_ESPECIE, DT_EMISSAO, DT_LANCAMENTO, NR_DOCUMENTO, NR_PARCELA, NR_PARCELAS, VL_TITULO, X_BOLETO_AGRUPADO, X_MOVIMENTA_LIMITE_CREDITO)
VALUES (1, 1, 1, 2, 1, 1, 'DM', '2026-11-01', '2026-11-01', 101, 1, 1, 100, 0, 0),
       (2, 1, 1, 2, 1, 1, 'DM', '2026-11-05', '2026-11-05', 102, 1, 1, 50, 0, 0),
       (3, 1, 1, 2, 1, 1, 'DM', '2026-11-10', '2026-11-10', 103, 1, 1, 30, 0, 0);
INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA, CD_CARTEIRA, DT_VENCIMENTO, NR_DOCUMENTO,
  VL_PARCELA, VL_SALDO, VL_TITULO)
VALUES (1, 1, 1, '2026-12-01', '101', 100, 100, 100), (2, 1, 1, '2026-12-05', '102', 50, 50, 50), (3, 1, 1, '2026-12-10', '103', 30, 30, 30);
SELECT setval(pg_get_serial_sequence('dbo.tbl_financeiro_titulos_areceber', 'cd_lancamento'), 10);
-- ADMIN may search the receivables (frm_Financeiro_Baixa_Titulos checks it before listing).
UPDATE TBL_USUARIOS SET X_PESQUISA_TITULOS_CR = true WHERE CD_CODUSUARIO = 1;

-- Documents
-- The seller's maximum discounts (Verifica_Desconto_Vendedor reads them as numbers; 0: no limit).
UPDATE TBL_ENTIDADES SET PR_MAXIMO_DESCONTO_AVISTA = 0, PR_MAXIMO_DESCONTO_APRAZO = 0 WHERE CD_ENTIDADE = 3;
