' Maps a screen key to a fixed list of database object names, then feeds those names and their
' direct dependencies to Atualiza_Scripts through the shared arrays Vetor_Tabela and Vetor_View.
' For each listed name, an ADO Recordset on CnBanco_Limpa reads SQL Server's dependency catalog.
' The referenced names are counted and stored in two passes, split by prefix, and Atualiza_Scripts
' is called once for each name that returned rows. A final round applies the same two-pass split
' to the listed names themselves and calls Atualiza_Scripts once more, so referenced objects are
' handled before the objects that use them. Conectar_Remoto is called before the first query, each
' fill of the arrays is finished before Atualiza_Scripts reads them, and a run without exceptions
' ends with a message and the form closing.
Imports ADODB
Imports scg = System.Collections.Generic
Imports System.Net.Mail
Imports FirebirdSql.Data.FirebirdClient

Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the list of database objects used by the screen named in Formulario, regenerates the
    ''' direct dependencies of each listed object, then regenerates the listed objects themselves.
    ''' Atualiza_Scripts takes no arguments, so it works on whatever Vetor_Tabela and Vetor_View
    ''' hold when it is called. Names are sorted by prefix only: TBL_ and TMP_ go to Vetor_Tabela,
    ''' SEL_ and SRE_ go to Vetor_View, and any other prefix is ignored.
    ''' </summary>
    Private Sub Carrega_Vetor_Correcoes(ByVal Formulario As String)

        ' Everything from the Select Case to Me.Close sits inside this Try. An exception from the
        ' connection, the dependency query, a field read, Atualiza_Scripts or the message box ends
        ' in the Catch below, which skips any remaining names and the final pass.
        Try

            ' If Formulario matches no Case below, this single element is never set. The loops
            ' still run once for it, but it falls into neither array in the final pass.
            Dim Vetor_Tabelas(0) As String

            ' Each Case replaces the whole list. ReDim Vetor_Tabelas(n) makes n + 1 slots, so n
            ' must equal the highest index assigned. A slot that is never assigned stays Nothing
            ' and is still visited by every loop below. To cover a new screen, add a Case with its
            ' object names.
            Select Case Formulario

                ' One-name screens. A screen mapped to "" has no object to look up or regenerate,
                ' but it still reaches the final Atualiza_Scripts call and the success message.
                Case "frm_Agenda_Compromissos_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_AGENDA_COMPROMISSOS"
                ' Worked case for a one-name screen: the dependency phase runs one query for
                ' SEL_ANALISE_CREDITO. The final pass then puts that name in Vetor_View(0), and
                ' Vetor_Tabela keeps its single "" slot because no TBL_ or TMP_ name is listed.
                Case "frm_Autoriza_Credito" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ANALISE_CREDITO"
                Case "frm_Backup" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Cidades" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_CIDADES"
                Case "frm_Computadores" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONFIGURACOES_COMPUTADORES"
                Case "frm_Email" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"
                ' frm_Email above maps to the same view, so either key regenerates
                ' SEL_CONFIGURACOES_EMAIL and its direct dependencies.
                Case "frm_Email_Configuracao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"
                Case "frm_Estados" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_ESTADOS"
                Case "frm_Formularios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FORMULARIOS"
                Case "frm_Pais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_PAIS"
                Case "frm_PDV_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_CONFIGURACOES"
                ' frm_PesqBiblioteca_Documentos_Pastas maps to this same view, so both keys
                ' produce the same run.
                Case "frm_Biblioteca_Documentos_Pastas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS"
                Case "frm_Busca_Dados_SRF" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Clientes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CLIENTES"
                Case "frm_Clientes_Limite_Credito" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_LIMITE_CREDITO"
                Case "frm_Contatos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTATOS"
                Case "frm_Departamentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_DEPARTAMENTOS"
                Case "frm_Entidades_Classificacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_CLASSIFICACAO"
                Case "frm_Entidades_Conta_Contabil" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTA_CONTABEIS"
                Case "frm_Entidades_Dados_Adicionais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_DADOS_ADICIONAIS"
                Case "frm_Entidades_Dependentes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_DEPENDENTES"
                Case "frm_Entidades_Grupos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_GRUPO"
                Case "frm_Entidades_Tipos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_TIPO"
                Case "frm_Fornecedor" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FORNECEDORES"
                Case "frm_Funcionario" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FUNCIONARIOS"
                Case "frm_Origem" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_ORIGENS"
                Case "frm_PDV_Impressoras" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_IMPRESSORAS"
                Case "frm_Prazo_Entrega" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PRAZO_ENTREGA"
                Case "frm_Regiao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REGIAO"
                Case "frm_Status_Global" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_STATUS_GLOBAL"
                Case "frm_Tabela_Precos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TABELA_PRECOS"
                Case "frm_Tabela_Precos_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TABELA_PRECOS_ITENS"
                Case "frm_Tipo_Documentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TIPO_DOCUMENTOS"
                Case "frm_Transportador" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TRANSPORTADORES"
                Case "frm_Transportador_Veiculos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_VEICULOS"
                Case "frm_Vendedor" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_VENDEDORES"
                Case "frm_Compras_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Compras_Cotacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO"
                Case "frm_Compras_Cotacao_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO_ITENS"
                Case "frm_Compras_Ordem_Compra" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"
                Case "frm_Compras_Ordem_Compra_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA_ITENS"
                Case "frm_Compras_Ordem_Compra_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA_PARCELAS"
                Case "frm_Compras_Solicitacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO"
                Case "frm_Compras_Solicitacao_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO_ITENS"
                Case "frm_NotaFiscal_Entrada" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA"
                Case "frm_NotaFiscal_Entrada_Ajuste" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_NotaFiscal_Entrada_Contabil" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_NotaFiscal_Entrada_Imposto_Retido" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO"
                Case "frm_NotaFiscal_Entrada_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS"
                Case "frm_NotaFiscal_Entrada_Itens_Numero_Serie" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_NUMEROS_SERIE"
                Case "frm_NotaFiscal_Entrada_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS"
                Case "frm_CME" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CME"
                Case "frm_CME_Contabilizacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CME_CONTABILIZACAO"
                Case "frm_Contabil_Historicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_HISTORICO"
                Case "frm_Impostos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_IMPOSTOS"
                Case "frm_Mensagem" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MENSAGENS"
                Case "frm_Plano_Contas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS"
                Case "frm_Plano_Contas_Gerencial" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL"
                Case "frm_Tabela_Contabil" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_TABELA_CONTABIL"
                Case "frm_CTe" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TRANSPORTES_CONHECIMENTO_FRETE"
                ' The CTe query, inutilization and invoice keys map to "", while frm_CTe and
                ' frm_PesqCTe both name SEL_TRANSPORTES_CONHECIMENTO_FRETE.
                Case "frm_Cte_Consulta" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Cte_Inutilizacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_CTe_Notas_Fiscais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Centro_Custos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CUSTOS_CENTRO_CUSTOS"
                Case "frm_Custos_Desdobramentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CUSTOS_DESDOBRADOS"
                Case "frm_Rateio_Custos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Consulta_Estoque" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE_KARDEX"
                Case "frm_Consulta_Estoque_Lotes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_ESTOQUE_LOTES"
                Case "frm_Controle_Entrega" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTROLE_ENTREGAS"
                Case "frm_Fracionamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO"
                Case "frm_Fracionamento_Entrada" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO_ENTRADA"
                Case "frm_Fracionamento_Saida" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO_SAIDA"
                Case "frm_Historico_Materiais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_HISTORICO_ALTERACOES"
                Case "frm_Laudo_Analise_Caracteristicas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS"
                Case "frm_Laudo_Analise_Caracteristicas_Quimicas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS_QUIMICAS"
                Case "frm_Lotes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_LOTES"
                ' SEL_MATERIAIS is also listed for frm_Servicos, frm_PesqServicos,
                ' frm_PesqMateriais and frm_Exportar_Outros, so each of those keys also looks it
                ' up and regenerates it.
                Case "frm_Materiais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS"
                Case "frm_Materiais_Agrotoxicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS"
                Case "frm_Materiais_Agrotoxicos_Cultura" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS_CULTURAS"
                Case "frm_Materiais_Classificacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_CLASSIFICACAO"
                Case "frm_Materiais_Etiquetas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Materiais_Ficha_Tecnica" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_FICHA_TECNICA"
                Case "frm_Materiais_Grupo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_GRUPO"
                Case "frm_Materiais_Marca" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_MARCA"
                Case "frm_Materiais_Margem_ST_Estados" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_MARGEM_ST_ESTADOS"
                Case "frm_Materiais_Modelo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_MODELO"
                Case "frm_Materiais_Reducao_Base_Calculo_ICMS" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_REDUCOES_BASE_CALCULO_ICMS"
                Case "frm_Materiais_SubGrupo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO"
                Case "frm_Materiais_SubGrupo_Regras_Venda" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO_REGRAS_VENDA"
                Case "frm_Materiais_Transferencia_Estoque" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Materiais_Unidade" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_UNIDADE"
                Case "frm_Ordem_Producao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO"
                Case "frm_Ordem_Producao_Consumo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO_CONSUMO"
                Case "frm_Ordem_Producao_Produto_Produzido" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO"
                Case "frm_Receituarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_RECEITUARIOS_GERADOS"
                Case "frm_Requisicao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REQUISICAO"
                Case "frm_Requisicao_Contabilizacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REQUISICAO_CONTABILIZACAO"
                Case "frm_Requisicao_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REQUISICAO_ITENS"
                Case "frm_Requisicao_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REQUISICAO_SERVICOS"
                ' This key maps to the same single view as frm_Materiais.
                Case "frm_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS"
                Case "frm_Exportar_Balanca_Filizola" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Cla_Cereais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                ' 38 slots, indexes 0 to 37. SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS appears at
                ' both 7 and 17. Duplicates are never removed, so that name is looked up and
                ' regenerated twice.
                Case "frm_Exportar_Contabilidade"
                    ' All 38 names start with SEL_. In the final pass Vetor_View gets 38 slots,
                    ' with the repeated name filling two of them, and Vetor_Tabela keeps its
                    ' single "" slot.
                    ReDim Vetor_Tabelas(37)
                    Vetor_Tabelas(0) = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA"
                    Vetor_Tabelas(1) = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CFOP"
                    Vetor_Tabelas(2) = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_ITENS"
                    Vetor_Tabelas(3) = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO"
                    Vetor_Tabelas(4) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA"
                    Vetor_Tabelas(5) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_CFOP"
                    Vetor_Tabelas(6) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ENTRADA_COMPLEMENTOS"
                    Vetor_Tabelas(7) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS"
                    Vetor_Tabelas(8) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(9) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP"
                    Vetor_Tabelas(10) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CFOP_SERVICOS"
                    Vetor_Tabelas(11) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_ITENS"
                    Vetor_Tabelas(12) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_PISCOFINS"
                    Vetor_Tabelas(13) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_SUBSTITUICAO_TRIBUTARIA"
                    Vetor_Tabelas(14) = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS"
                    Vetor_Tabelas(15) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS"
                    Vetor_Tabelas(16) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_CFOP"
                    Vetor_Tabelas(17) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS"
                    Vetor_Tabelas(18) = "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS_SUBSTITUICAO_TRIBUTARIA"
                    Vetor_Tabelas(19) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS"
                    Vetor_Tabelas(20) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS_CENTRO_CUSTOS"
                    Vetor_Tabelas(21) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS"
                    Vetor_Tabelas(22) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS_CENTRO_CUSTOS"
                    Vetor_Tabelas(23) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS"
                    Vetor_Tabelas(24) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR"
                    Vetor_Tabelas(25) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_CENTRO_CUSTOS"
                    Vetor_Tabelas(26) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS"
                    Vetor_Tabelas(27) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_JUROS"
                    Vetor_Tabelas(28) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_DESCONTOS"
                    Vetor_Tabelas(29) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER"
                    Vetor_Tabelas(30) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_CENTRO_CUSTOS"
                    Vetor_Tabelas(31) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS"
                    Vetor_Tabelas(32) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_JUROS"
                    Vetor_Tabelas(33) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_DESCONTOS"
                    Vetor_Tabelas(34) = "SEL_EXPORTAR_MIVORIO_SAIDAS_PDV"
                    Vetor_Tabelas(35) = "SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP"
                    Vetor_Tabelas(36) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS"
                    Vetor_Tabelas(37) = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_DESPESAS_COMPRAS_CENTRO_CUSTOS"
                ' These export keys, down to frm_Importar_Mivorio_Tributario, each map to "". For
                ' them, only the final Atualiza_Scripts call runs, with both arrays holding one ""
                ' slot.
                Case "frm_Exportar_Farmacias_Sesi" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Pegasus" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Preco_Gertec" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Mivorio_OnLine" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Sintegra" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_SPED_Fiscal" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Importar_Mivorio_Tributario" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                ' Twelve names. The final pass sorts them into eleven views (six SEL_ and five
                ' SRE_) and one table (TMP_PEGASUS_ESTOQUE).
                Case "frm_Exportar_Outros"
                    ReDim Vetor_Tabelas(11)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_ESTOQUE"
                    Vetor_Tabelas(1) = "SEL_EXPORTAR_CLA_CEREAIS"
                    Vetor_Tabelas(2) = "SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO"
                    Vetor_Tabelas(3) = "SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_ITENS"
                    Vetor_Tabelas(4) = "SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_PARCELAS"
                    Vetor_Tabelas(5) = "SEL_MATERIAIS"
                    Vetor_Tabelas(6) = "SRE_KARDEX_COMPRAS_NOTAFISCAL_ENTRADA"
                    Vetor_Tabelas(7) = "SRE_KARDEX_NOTAS_EMITIDAS_ENTRADAS"
                    Vetor_Tabelas(8) = "SRE_KARDEX_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(9) = "SRE_KARDEX_NOTAS_EMITIDAS_SAIDAS"
                    Vetor_Tabelas(10) = "SRE_KARDEX_PDV"
                    Vetor_Tabelas(11) = "TMP_PEGASUS_ESTOQUE"
                Case "frm_Notas_Faturamento"
                    ' Seven names: one view and six tables. In the final pass
                    ' SEL_NOTAS_FATURAMENTO lands in Vetor_View(0), and the six TMP_ names fill
                    ' Vetor_Tabela(0) to (5) in the order listed here.
                    ReDim Vetor_Tabelas(6)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(1) = "TMP_NOTAS_FISCAIS_ETIQUETAS"
                    Vetor_Tabelas(2) = "TMP_NFE_DANFE"
                    Vetor_Tabelas(3) = "TMP_NFE_DANFE_PRODUTOS_SERVICOS"
                    Vetor_Tabelas(4) = "TMP_NFE_DANFE_PARCELAS"
                    Vetor_Tabelas(5) = "TMP_NFE_DANFE_DEPENDENTES"
                    Vetor_Tabelas(6) = "TMP_DUPLICATA"
                Case "frm_Notas_Faturamento_Contabil" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Notas_Faturamento_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_ITENS"
                Case "frm_Notas_Faturamento_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_PARCELAS"
                Case "frm_Notas_Faturamento_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_SERVICOS"
                Case "frm_Orcamentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORCAMENTOS"
                Case "frm_Orcamentos_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORCAMENTOS_ITENS"
                Case "frm_Orcamentos_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORCAMENTOS_PARCELAS"
                Case "frm_Orcamentos_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORCAMENTOS_SERVICOS"
                Case "frm_Ordem_Servico" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO"
                Case "frm_Ordem_Servico_Produtos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO_ITENS"
                Case "frm_Ordem_Servico_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO_SERVICOS"
                Case "frm_Outras_Notas"
                    ' This follows the frm_Notas_Faturamento pattern with a different view and
                    ' without TMP_DUPLICATA. The final pass gives Vetor_View one slot and
                    ' Vetor_Tabela five.
                    ReDim Vetor_Tabelas(5)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS"
                    Vetor_Tabelas(1) = "TMP_NOTAS_FISCAIS_ETIQUETAS"
                    Vetor_Tabelas(2) = "TMP_NFE_DANFE"
                    Vetor_Tabelas(3) = "TMP_NFE_DANFE_PRODUTOS_SERVICOS"
                    Vetor_Tabelas(4) = "TMP_NFE_DANFE_PARCELAS"
                    Vetor_Tabelas(5) = "TMP_NFE_DANFE_DEPENDENTES"
                Case "frm_Outras_Notas_Ajuste" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Outras_Notas_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS"
                Case "frm_Outras_Notas_Itens_Declaracao_Importacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO"
                Case "frm_Outras_Notas_Itens_Declaracao_Importacao_Adicao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES"
                Case "frm_Outras_Notas_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_PARCELAS"
                Case "frm_Outras_Notas_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_SERVICOS"
                Case "frm_Pedidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PEDIDOS"
                Case "frm_Pedidos_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PEDIDOS_ITENS"
                Case "frm_Pedidos_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PEDIDOS_PARCELAS"
                Case "frm_Pre_Venda" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA"
                Case "frm_Pre_Venda_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA_ITENS"
                Case "frm_Carteira" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CARTEIRA"
                Case "frm_Financeiro_Baixa_Titulos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                ' Both names start with SEL_. The final pass gives Vetor_View upper bound 1, with
                ' the APAGAR name first and the ARECEBER name second, and Vetor_Tabela keeps its
                ' "" slot.
                Case "frm_Financeiro_Baixa_Titulos_Baixa" : ReDim Vetor_Tabelas(1) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS" : Vetor_Tabelas(1) = "SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS"
                ' This list mixes prefixes. The final pass puts TMP_BOLETOS and
                ' TBL_FINANCEIRO_BOLETOS_CONVENIOS in Vetor_Tabela and the two SRE_ names in
                ' Vetor_View.
                Case "frm_Financeiro_Boletos"
                    ReDim Vetor_Tabelas(3)
                    Vetor_Tabelas(0) = "TMP_BOLETOS"
                    Vetor_Tabelas(1) = "TBL_FINANCEIRO_BOLETOS_CONVENIOS"
                    Vetor_Tabelas(2) = "SRE_FINANCEIRO_BOLETOS_CONVENIO"
                    Vetor_Tabelas(3) = "SRE_FINANCEIRO_BOLETOS_PARCELAS"
                Case "frm_Exportar_Boletos_Arquivo_Remessa" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Exportar_Boletos_Arquivo_Retorno" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Financeiro_Boletos_Carteira" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CARTEIRAS"
                Case "frm_Financeiro_Boletos_Comando" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_COMANDOS"
                Case "frm_Financeiro_Boletos_Convenio" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CONVENIOS"
                Case "frm_Financeiro_Boletos_Especies" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_ESPECIES"
                Case "frm_Financeiro_Boletos_Impressao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Financeiro_Cheques_Emitidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_EMITIDOS"
                Case "frm_Financeiro_Cheques_Emitidos_Baixas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Financeiro_Cheques_Impressao_Coletiva" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Financeiro_Cheques_Recebidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_RECEBIDOS"
                Case "frm_Financeiro_Conciliacao"
                    ' Six SEL_ names: Vetor_View ends with indexes 0 to 5 in this order, and
                    ' Vetor_Tabela keeps its single "" slot.
                    ReDim Vetor_Tabelas(5)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONCILIACAO_CDE"
                    Vetor_Tabelas(1) = "SEL_FINANCEIRO_CONCILIACAO_CDS"
                    Vetor_Tabelas(2) = "SEL_FINANCEIRO_CONCILIACAO_CP"
                    Vetor_Tabelas(3) = "SEL_FINANCEIRO_CONCILIACAO_CR"
                    Vetor_Tabelas(4) = "SEL_FINANCEIRO_CONCILIACAO_TRF_CREDITOS"
                    Vetor_Tabelas(5) = "SEL_FINANCEIRO_CONCILIACAO_TRF_DEBITOS"
                Case "frm_Financeiro_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONFIGURACOES"
                Case "frm_Financeiro_Conta_Corrente" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE"
                Case "frm_Financeiro_Conta_Corrente_Transferencias" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"
                Case "frm_Financeiro_Lancamentos_Diarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"
                Case "frm_Financeiro_Moedas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_MOEDAS"
                Case "frm_Financeiro_Projecoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES"
                Case "frm_Financeiro_Projecoes_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES_PARCELAS"
                Case "frm_Financeiro_Recibos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_RECIBO"
                Case "frm_Financeiro_Saldos_Conta_Corrente" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_SALDOS"
                Case "frm_Financeiro_Titulos_APagar" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR"
                Case "frm_Financeiro_Titulos_APagar_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR_PARCELAS"
                Case "frm_Financeiro_Titulos_AReceber" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER"
                Case "frm_Financeiro_Titulos_AReceber_Parcelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS"
                Case "frm_Forma_Pagamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_FORMAS_PAGAMENTO"
                Case "frm_Historico_Clientes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Historico_Fornecedor" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_CFOP" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CFOP"
                Case "frm_Empresa" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS"
                Case "frm_Empresa_Fluxograma_Faturamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FLUXOGRAMA_FATURAMENTO"
                Case "frm_Filial" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS"
                Case "frm_Filial_Configuracoes_Markup" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Filial_Configuracoes_Sintegra" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Filial_Configuracoes_SPED" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED"
                Case "frm_Filial_Receita_Crea" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_RECEITAS_CREA"
                Case "frm_Filial_Receituarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Filial_Serie_NF" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Usuarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_USUARIOS"
                Case "frm_Usuarios_Acessos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_USUARIOS_PERMISSOES"
                Case "frm_Usuarios_Fluxograma_Faturamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_USUARIOS_FLUXOGRAMA_FATURAMENTO"
                Case "frm_Usuarios_Teclas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Importar_Arquivos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS"
                Case "frm_Importar_Cupom" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Importar_Lancamentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_NFe_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NFE_CONFIGURACOES"
                Case "frm_Nfe_Consulta" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_NFe_Gerenciamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Nfe_Inutilizacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NFE_INUTILIZADAS"
                ' Both keys share one list. These keys have no frm_ prefix, so the caller must
                ' pass exactly these strings.
                Case "NFE_FATURAMENTO", "NFE_FATURAMENTO_2"
                    ' ReDim 8 gives nine slots, all holding SEL_ names. The final pass fills
                    ' Vetor_View(0) to (8) and leaves Vetor_Tabela at one "" slot.
                    ReDim Vetor_Tabelas(8)
                    Vetor_Tabelas(0) = "SEL_NFE_FATURAMENTO_CABECALHO"
                    Vetor_Tabelas(1) = "SEL_NFE_FATURAMENTO_EMITENTE"
                    Vetor_Tabelas(2) = "SEL_NFE_FATURAMENTO_DESTINATARIO"
                    Vetor_Tabelas(3) = "SEL_NFE_FATURAMENTO_PRODUTOS"
                    Vetor_Tabelas(4) = "SEL_NFE_FATURAMENTO_SERVICOS"
                    Vetor_Tabelas(5) = "SEL_NFE_FATURAMENTO_TOTAIS_PRODUTOS"
                    Vetor_Tabelas(6) = "SEL_NFE_FATURAMENTO_TOTAIS_SERVICOS"
                    Vetor_Tabelas(7) = "SEL_NFE_FATURAMENTO_TRANSPORTE"
                    Vetor_Tabelas(8) = "SEL_NFE_FATURAMENTO_PARCELAS"
                Case "NFE_OUTRAS", "NFE_OUTRAS_2"
                    ' Thirteen slots, indexes 0 to 12, again all SEL_. This list has the nine
                    ' parts of the NFE_FATURAMENTO case plus four more: NFE_REFERENCIADA,
                    ' PRODUTOS_IMPORTACAO, RETENCOES and DEPENDENTES.
                    ReDim Vetor_Tabelas(12)
                    Vetor_Tabelas(0) = "SEL_NFE_OUTRAS_NOTAS_CABECALHO"
                    Vetor_Tabelas(1) = "SEL_NFE_OUTRAS_NOTAS_EMITENTE"
                    Vetor_Tabelas(2) = "SEL_NFE_OUTRAS_NOTAS_DESTINATARIO"
                    Vetor_Tabelas(3) = "SEL_NFE_OUTRAS_NOTAS_PRODUTOS"
                    Vetor_Tabelas(4) = "SEL_NFE_OUTRAS_NOTAS_SERVICOS"
                    Vetor_Tabelas(5) = "SEL_NFE_OUTRAS_NOTAS_TOTAIS_PRODUTOS"
                    Vetor_Tabelas(6) = "SEL_NFE_OUTRAS_NOTAS_TOTAIS_SERVICOS"
                    Vetor_Tabelas(7) = "SEL_NFE_OUTRAS_NOTAS_TRANSPORTE"
                    Vetor_Tabelas(8) = "SEL_NFE_OUTRAS_NOTAS_PARCELAS"
                    Vetor_Tabelas(9) = "SEL_NFE_OUTRAS_NOTAS_NFE_REFERENCIADA"
                    Vetor_Tabelas(10) = "SEL_NFE_OUTRAS_NOTAS_PRODUTOS_IMPORTACAO"
                    Vetor_Tabelas(11) = "SEL_NFE_OUTRAS_NOTAS_RETENCOES"
                    Vetor_Tabelas(12) = "SEL_NFE_OUTRAS_NOTAS_DEPENDENTES"
                Case "frm_Atualiza_Tabelas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_Aviso_Estoque_Minimo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE"
                ' This search key reuses the object of the matching edit screen,
                ' SEL_COMPRAS_ORDEM_COMPRA. The next key does the same with SEL_PEDIDOS.
                Case "frm_Busca_Compras_Ordem_Compra_Pendentes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"
                Case "frm_Busca_Pedidos_Pendentes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PEDIDOS"
                ' Each frm_Pesq key that follows maps to one name or to "", except
                ' frm_PesqMateriais, which lists two. Many of these names are the same objects
                ' listed for the matching edit screens.
                Case "frm_PesqAtividade_Federal" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ATIVIDADE_FEDERAL"
                Case "frm_PesqBiblioteca_Documentos_Pastas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS"
                Case "frm_PesqCarteira" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CARTEIRA"
                Case "frm_PesqCentro_Custos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CUSTOS_CENTRO_CUSTOS"
                Case "frm_PesqCFOP" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CFOP"
                Case "frm_PesqCidade" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_CIDADES"
                Case "frm_PesqCME" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CME"
                Case "frm_PesqCME_Contabilizacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CME_CONTABILIZACAO"
                Case "frm_PesqCME_Mensagens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CME_MENSAGEM_PADRAO"
                Case "frm_PesqCompras_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqCompras_Cotacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO"
                Case "frm_PesqCompras_Ordem_Compra" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"
                Case "frm_PesqCompras_Solicitacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO"
                Case "frm_PesqComputadores" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONFIGURACOES_COMPUTADORES"
                Case "frm_PesqConfiguracao_NFe" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NFE_CONFIGURACOES"
                Case "frm_PesqContabil_Historicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_HISTORICO"
                Case "frm_PesqContabil_Plano_Contas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS"
                Case "frm_PesqContabil_Plano_Contas_Gerencial" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL"
                Case "frm_PesqContas_Contabeis_Entidades" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTA_CONTABEIS"
                Case "frm_PesqControle_Entrega" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTROLE_ENTREGAS"
                Case "frm_PesqCTe" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TRANSPORTES_CONHECIMENTO_FRETE"
                Case "frm_PesqDepartamentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_DEPARTAMENTOS"
                Case "frm_PesqEmail_Configuracao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"
                Case "frm_PesqEmail_Contatos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMAIL_CONTATOS"
                Case "frm_PesqEmpresa" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS"
                Case "frm_PesqEntidades" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES"
                Case "frm_PesqEntidades_Classificacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_CLASSIFICACAO"
                Case "frm_PesqEntidades_Grupos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_GRUPO"
                Case "frm_PesqEntidades_Tipos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_TIPO"
                Case "frm_PesqEstados" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_ESTADOS"
                Case "frm_PesqFilial" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS"
                Case "frm_PesqFilial_Receita_Crea" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_RECEITAS_CREA"
                Case "frm_PesqFilial_Serie_NF" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_SERIE_NOTAS"
                ' This key maps to "", so only the final Atualiza_Scripts call runs for it. By
                ' contrast, frm_Financeiro_Baixa_Titulos_Baixa lists two views.
                Case "frm_PesqFinanceiro_Baixa_Titulos_Baixa" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqFinanceiro_Boletos_Carteiras" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CARTEIRAS"
                Case "frm_PesqFinanceiro_Boletos_Comandos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_COMANDOS"
                Case "frm_PesqFinanceiro_Boletos_Convenios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CONVENIOS"
                Case "frm_PesqFinanceiro_Boletos_Especies" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_ESPECIES"
                Case "frm_PesqFinanceiro_Boletos_Instrucoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqFinanceiro_Boletos_Operacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqFinanceiro_Cheques_Emitidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_EMITIDOS"
                Case "frm_PesqFinanceiro_Cheques_Recebidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_RECEBIDOS"
                Case "frm_PesqFinanceiro_Conta_Corrente" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE"
                Case "frm_PesqFinanceiro_Conta_Corrente_Bacen" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_BACEN"
                Case "frm_PesqFinanceiro_Conta_Corrente_Tipos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TIPOS"
                Case "frm_PesqFinanceiro_Conta_Corrente_Transferencias" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"
                Case "frm_PesqFinanceiro_Lancamentos_Diarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"
                Case "frm_PesqFinanceiro_Moedas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_MOEDAS"
                Case "frm_PesqFinanceiro_Portador" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_PORTADOR"
                Case "frm_PesqFinanceiro_Projecoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES"
                Case "frm_PesqFinanceiro_Recibo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_RECIBO"
                Case "frm_PesqFinanceiro_Titulos_APagar" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR"
                Case "frm_PesqFinanceiro_Titulos_AReceber" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER"
                Case "frm_PesqForma_Pagamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FINANCEIRO_FORMAS_PAGAMENTO"
                Case "frm_PesqFormularios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FORMULARIOS"
                Case "frm_PesqFormularios_Modulos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqFracionamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO"
                Case "frm_PesqFrete" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqImportar_Arquivos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS"
                Case "frm_PesqImpostos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_IMPOSTOS"
                Case "frm_PesqImpostos_Retido" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqLaudo_Analise_Caracteristicas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS"
                Case "frm_PesqLotes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_LOTES"
                ' This is the same view listed for frm_Consulta_Estoque.
                Case "frm_PesqLotes_Estoque" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE_KARDEX"
                ' Two SEL_ names: the final pass puts SEL_MATERIAIS in Vetor_View(0) and
                ' SEL_MATERIAIS_PESQUISA in Vetor_View(1).
                Case "frm_PesqMateriais" : ReDim Vetor_Tabelas(1) : Vetor_Tabelas(0) = "SEL_MATERIAIS" : Vetor_Tabelas(1) = "SEL_MATERIAIS_PESQUISA"
                Case "frm_PesqMateriais_Agrotoxicos_Cultura" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS_CULTURAS"
                Case "frm_PesqMateriais_Classificacao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_CLASSIFICACAO"
                Case "frm_PesqMateriais_Genero" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_Grupo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_GRUPO"
                Case "frm_PesqMateriais_Historico_Markup" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_Historicos_Alteracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_HISTORICO_ALTERACOES"
                Case "frm_PesqMateriais_Marca" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_MARCA"
                Case "frm_PesqMateriais_Modelo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_MODELO"
                Case "frm_PesqMateriais_Reducao_Base_Calculo_ICMS" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_REDUCOES_BASE_CALCULO_ICMS"
                Case "frm_PesqMateriais_SitTributaria" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_SitTributaria_IPI" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_SitTributaria_PIS_COFINS" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_SubGrupo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO"
                Case "frm_PesqMateriais_Tipo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqMateriais_Unidade" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS_UNIDADE"
                Case "frm_PesqMensagem" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MENSAGENS"
                Case "frm_PesqNFe" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqNFE_Inutilizacoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NFE_INUTILIZADAS"
                Case "frm_PesqNotaFiscal_Entrada" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA"
                Case "frm_PesqNotaFiscal_Entrada_Itens_Numero_Serie" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS_NUMEROS_SERIE"
                Case "frm_PesqNotas_Faturamento" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO"
                Case "frm_PesqOrcamentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORCAMENTOS"
                Case "frm_PesqOrdem_Producao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO"
                Case "frm_PesqOrdem_Servico" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO"
                Case "frm_PesqOrigem" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_ORIGENS"
                Case "frm_PesqOutras_Notas" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS"
                Case "frm_PesqPais" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENDERECO_PAIS"
                Case "frm_PesqPDV_Configuracoes" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_CONFIGURACOES"
                Case "frm_PesqPDV_Impressoras" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_IMPRESSORAS"
                Case "frm_PesqPDV_Impressoras_Modelo" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqPedidos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PEDIDOS"
                Case "frm_PesqPrazo_Entrega" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PRAZO_ENTREGA"
                Case "frm_PesqPreVenda" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA"
                Case "frm_PesqRegiao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REGIAO"
                Case "frm_PesqRequisicao" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_REQUISICAO"
                Case "frm_PesqServicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_MATERIAIS"
                Case "frm_PesqServicos_Lista_Servicos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqSintegra" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqStatus" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqStatus_Global" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = ""
                Case "frm_PesqTabela_Contabil" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_CONTABIL_TABELA_CONTABIL"
                Case "frm_PesqTabela_Preco" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TABELA_PRECOS"
                Case "frm_PesqTabela_Precos_Itens" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TABELA_PRECOS_ITENS"
                Case "frm_PesqTipo_Documentos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_TIPO_DOCUMENTOS"
                Case "frm_PesqTransportador_Veiculos" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES_VEICULOS"
                Case "frm_PesqUsuarios" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_USUARIOS"
                ' frm_PesqEntidades names the same view.
                Case "frm_Rel_Cadastros" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_ENTIDADES"
                ' All four names are SRE_. Vetor_View gets four slots, and Vetor_Tabela keeps its
                ' single "" slot when Atualiza_Scripts runs.
                Case "frm_Rel_Compras" : ReDim Vetor_Tabelas(3) : Vetor_Tabelas(0) = "SRE_REL_COMPRAS" : Vetor_Tabelas(1) = "SRE_TMP_COMPRAS" : Vetor_Tabelas(2) = "SRE_REL_OUTRAS_ENTRADAS" : Vetor_Tabelas(3) = "SRE_TMP_OUTRAS_ENTRADAS"
                ' Ten names: the nine SRE_ ones fill Vetor_View(0) to (8) in this order, and
                ' TMP_CUSTOS, the only table, becomes Vetor_Tabela(0).
                Case "frm_Rel_Contabil" : ReDim Vetor_Tabelas(9) : Vetor_Tabelas(0) = "SRE_TMP_BALANCETE" : Vetor_Tabelas(1) = "SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA" : Vetor_Tabelas(2) = "SRE_CUSTOS_NOTAS_FATURAMENTO" : Vetor_Tabelas(3) = "SRE_CUSTOS_COMPRAS_TITULOS_APAGAR" : Vetor_Tabelas(4) = "SRE_CUSTOS_TITULOS_ARECEBER" : Vetor_Tabelas(5) = "SRE_CUSTOS_LANCAMENTOS_DIARIOS_SAIDA" : Vetor_Tabelas(6) = "SRE_CUSTOS_LANCAMENTOS_DIARIOS_ENTRADA" : Vetor_Tabelas(7) = "SRE_CUSTOS_TRANSFERENCIAS" : Vetor_Tabelas(8) = "SRE_BALANCETE" : Vetor_Tabelas(9) = "TMP_CUSTOS"
                ' Twelve names: eleven SRE_ views fill Vetor_View(0) to (10), and
                ' TMP_HISTORICO_FATURAMENTO is the only entry in Vetor_Tabela.
                Case "frm_Rel_Faturamento" : ReDim Vetor_Tabelas(11) : Vetor_Tabelas(0) = "SRE_TMP_FATURAMENTO" : Vetor_Tabelas(1) = "SRE_TMP_FATURAMENTO_COMISSOES" : Vetor_Tabelas(2) = "SRE_TMP_ORDEM_SERVICO" : Vetor_Tabelas(3) = "SRE_TMP_PEDIDOS" : Vetor_Tabelas(4) = "SRE_REL_FATURAMENTO" : Vetor_Tabelas(5) = "SRE_REL_FATURAMENTO_PDV" : Vetor_Tabelas(6) = "SRE_REL_FATURAMENTO_SERVICOS" : Vetor_Tabelas(7) = "SRE_REL_ORCAMENTOS" : Vetor_Tabelas(8) = "SRE_REL_ORDEM_SERVICO_ITENS" : Vetor_Tabelas(9) = "SRE_REL_ORDEM_SERVICO_SERVICOS" : Vetor_Tabelas(10) = "SRE_REL_PEDIDOS" : Vetor_Tabelas(11) = "TMP_HISTORICO_FATURAMENTO"
                ' 29 slots, indexes 0 to 28. SRE_TMP_FINANCEIRO_CONTAS_ARECEBER appears at 0 and
                ' 2, TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO at 3 and 27, and
                ' SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER at 17 and 20. Each repeat is
                ' processed again.
                Case "frm_Rel_Financeiro" : ReDim Vetor_Tabelas(28) : Vetor_Tabelas(0) = "SRE_TMP_FINANCEIRO_CONTAS_ARECEBER" : Vetor_Tabelas(1) = "SRE_TMP_FINANCEIRO_TITULOS_ARECEBER_POSICAO" : Vetor_Tabelas(2) = "SRE_TMP_FINANCEIRO_CONTAS_ARECEBER" : Vetor_Tabelas(3) = "TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO" : Vetor_Tabelas(4) = "SRE_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE" : Vetor_Tabelas(5) = "SRE_TMP_FINANCEIRO_CONTAS_APAGAR" : Vetor_Tabelas(6) = "SRE_TMP_FINANCEIRO_CONTAS_APAGAR_POSICAO" : Vetor_Tabelas(7) = "SRE_TMP_FINANCEIRO_PAGAMENTOS" : Vetor_Tabelas(8) = "SRE_TMP_FINANCEIRO_RECEBIMENTOS" : Vetor_Tabelas(9) = "SRE_TMP_FINANCEIRO_CHEQUES_EMITIDOS" : Vetor_Tabelas(10) = "SRE_TMP_FINANCEIRO_CHEQUES_RECEBIDOS" : Vetor_Tabelas(11) = "SRE_FINANCEIRO_CHEQUES_EMITIDOS" : Vetor_Tabelas(12) = "SRE_FINANCEIRO_CHEQUES_RECEBIDOS" : Vetor_Tabelas(13) = "SRE_FINANCEIRO_TITULOS_APAGAR" : Vetor_Tabelas(14) = "SRE_FINANCEIRO_TITULOS_APAGAR_POSICAO" : Vetor_Tabelas(15) = "SRE_FINANCEIRO_TITULOS_ARECEBER" : Vetor_Tabelas(16) = "SRE_FINANCEIRO_TITULOS_ARECEBER_POSICAO" : Vetor_Tabelas(17) = "SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER" : Vetor_Tabelas(18) = "SRE_FINANCEIRO_RECEBIMENTOS_TRANSFERENCIAS" : Vetor_Tabelas(19) = "SRE_FINANCEIRO_RECEBIMENTOS_LANCAMENTOS_DIARIOS" : Vetor_Tabelas(20) = "SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER" : Vetor_Tabelas(21) = "SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR" : Vetor_Tabelas(22) = "SRE_FINANCEIRO_PAGAMENTOS_TRANSFERENCIAS" : Vetor_Tabelas(23) = "SRE_FINANCEIRO_PAGAMENTOS_LANCAMENTOS_DIARIOS" : Vetor_Tabelas(24) = "SRE_FINANCEIRO_PAGAMENTOS_PROJECOES" : Vetor_Tabelas(25) = "SRE_FINANCEIRO_RECEBIMENTOS_PROJECOES" : Vetor_Tabelas(26) = "SRE_FINANCEIRO_PREVISAO_PEDIDOS" : Vetor_Tabelas(27) = "TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO" : Vetor_Tabelas(28) = "TMP_FINANCEIRO_PROJECOES"
                ' Seven SRE_ names and no table, so Vetor_Tabela keeps its "" slot. Five of them
                ' also appear in other report keys: the three SRE_REL_FATURAMENTO views in
                ' frm_Rel_Faturamento, and SRE_REL_COMPRAS and SRE_REL_OUTRAS_ENTRADAS in
                ' frm_Rel_Compras.
                Case "frm_Rel_Fiscal" : ReDim Vetor_Tabelas(6) : Vetor_Tabelas(0) = "SRE_TMP_REL_FISCAL" : Vetor_Tabelas(1) = "SRE_REL_FATURAMENTO" : Vetor_Tabelas(2) = "SRE_REL_FATURAMENTO_SERVICOS" : Vetor_Tabelas(3) = "SRE_REL_OUTRAS_SAIDAS" : Vetor_Tabelas(4) = "SRE_REL_FATURAMENTO_PDV" : Vetor_Tabelas(5) = "SRE_REL_OUTRAS_ENTRADAS" : Vetor_Tabelas(6) = "SRE_REL_COMPRAS"
                ' Sixteen names, indexes 0 to 15. The twelve SRE_ names and SEL_MATERIAIS_ESTOQUE
                ' give Vetor_View thirteen slots, and the three TMP_ names at the end give
                ' Vetor_Tabela indexes 0 to 2.
                Case "frm_Rel_Materiais" : ReDim Vetor_Tabelas(15) : Vetor_Tabelas(0) = "SRE_TMP_MATERIAIS_ESTOQUE" : Vetor_Tabelas(1) = "SRE_TMP_MATERIAIS_FICHA_TECNICA" : Vetor_Tabelas(2) = "SRE_CONTROLE_ENTREGAS" : Vetor_Tabelas(3) = "SEL_MATERIAIS_ESTOQUE" : Vetor_Tabelas(4) = "SRE_KARDEX_COMPRAS_NOTAFISCAL_ENTRADA" : Vetor_Tabelas(5) = "SRE_KARDEX_NOTAS_EMITIDAS_ENTRADAS" : Vetor_Tabelas(6) = "SRE_KARDEX_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO" : Vetor_Tabelas(7) = "SRE_KARDEX_NOTAS_FATURAMENTO" : Vetor_Tabelas(8) = "SRE_KARDEX_NOTAS_EMITIDAS_SAIDAS" : Vetor_Tabelas(9) = "SRE_KARDEX_ORDEM_PRODUCAO_CONSUMO" : Vetor_Tabelas(10) = "SRE_KARDEX_REQUISICAO" : Vetor_Tabelas(11) = "SRE_KARDEX_PDV" : Vetor_Tabelas(12) = "SRE_MATERIAIS_FICHA_TECNICA" : Vetor_Tabelas(13) = "TMP_INVENTARIO" : Vetor_Tabelas(14) = "TMP_KARDEX" : Vetor_Tabelas(15) = "TMP_CONTROLE_ENTREGAS"
                ' Three SEL_ names fill Vetor_View(0) to (2), and Vetor_Tabela keeps its "" slot.
                Case "frm_Empresa_Selecao" : ReDim Vetor_Tabelas(2) : Vetor_Tabelas(0) = "SEL_EMPRESAS" : Vetor_Tabelas(1) = "SEL_EMPRESAS_FILIAIS" : Vetor_Tabelas(2) = "SEL_NFE_CONFIGURACOES"
                ' Worked split: SEL_USUARIOS goes to Vetor_View(0), and the two TBL_ names go to
                ' Vetor_Tabela(0) and (1) in the order listed. The final Atualiza_Scripts call
                ' therefore sees one view and two tables.
                Case "frm_Login" : ReDim Vetor_Tabelas(2) : Vetor_Tabelas(0) = "SEL_USUARIOS" : Vetor_Tabelas(1) = "TBL_CONFIGURACOES_SERVER_APP" : Vetor_Tabelas(2) = "TBL_CONFIGURACOES_PERSONALIZACAO"
                ' SEL_USUARIOS is also listed for frm_Login, frm_Usuarios and frm_PesqUsuarios.
                Case "frm_Principal" : ReDim Vetor_Tabelas(0) : Vetor_Tabelas(0) = "SEL_USUARIOS"

            End Select

            ' The form is resized to a fixed size before the work starts, so that the status strip
            ' is on screen while the loops run.
            Me.Width = 397
            Me.Height = 239

            ' The progress text is written after this point, so the strip is visible before the
            ' first update.
            Me.StatusStrip.Visible = True

            ' The dependency query below runs on CnBanco_Limpa, right after this call.
            Conectar_Remoto()

            ' One Recordset serves every listed name. Each pass opens it on a new query and closes
            ' it before the next, and it is released only after the loop.
            Dim Rst As New Recordset
            ' Holds the SQL text for the current name and is rebuilt from scratch on every pass.
            Dim Comando As String = ""
            ' Contador_01 tracks TBL_ and TMP_ names for Vetor_Tabela. It serves first as a
            ' running count that sets the upper bound, then as the write index.
            Dim Contador_01 As Long = 0
            ' Contador_02 plays the same two roles for SEL_ and SRE_ names in Vetor_View.
            Dim Contador_02 As Long = 0

            ' ReDim to -1 leaves both arrays with zero length. If no listed name returns any
            ' dependency rows, they stay empty until the reset before the final pass.
            ReDim Vetor_Tabela(-1)
            ReDim Vetor_View(-1)

            ' First phase. For each listed name, read its direct dependencies and regenerate them.
            ' The arrays are rebuilt for each name, so each Atualiza_Scripts call sees only that
            ' one name's dependencies.
            For Contador As Integer = 0 To Vetor_Tabelas.Length - 1

                ' The text is the same for every name, so it shows that this phase is running, not
                ' which name is being read.
                st_Status.Text = "Aguarde... Carregando Dependências da Tabela."
                ' DoEvents lets the label repaint during this blocking loop. It also processes
                ' other pending window messages in the meantime.
                System.Windows.Forms.Application.DoEvents()

                ' Every dotted member inside this block refers to Rst.
                With Rst
                    ' Each pass starts with Rst closed, because the pass before closed it at its
                    ' end, so the connection can be assigned again here. OBJECT_ID in the query
                    ' resolves the one-part name against this connection's current database.
                    .ActiveConnection = CnBanco_Limpa
                    ' A client-side cursor makes RecordCount return the real row count instead of
                    ' -1. It also allows the two MoveFirst rewinds below. This must be set before
                    ' Open.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' The same Recordset is reused on every pass of the loop. It must be closed
                    ' (State 1 is adStateOpen) before it can be opened again.
                    If .State = 1 Then .Close()

                    ' sys.sql_expression_dependencies lists the objects that the named object's
                    ' definition references by name. It goes one level deep only: objects used by
                    ' those dependencies are not followed here. The server, database and schema
                    ' columns are selected, but only TBL_REFERENCIADA is read below, so a
                    ' dependency in another schema or database is sorted by its bare name.
                    Comando = "SELECT " &
                              "OBJECT_NAME(REFERENCING_ID) AS TBL_PRINCIPAL, " &
                              "REFERENCED_SERVER_NAME AS SERVER_NAME, " &
                              "REFERENCED_DATABASE_NAME AS DATABASE_NAME, " &
                              "REFERENCED_SCHEMA_NAME AS SCHEMA_NAME, " &
                              "REFERENCED_ENTITY_NAME AS TBL_REFERENCIADA " &
                              "FROM SYS.SQL_EXPRESSION_DEPENDENCIES " &
                              "WHERE REFERENCING_ID = OBJECT_ID(N'" & Vetor_Tabelas(Contador) & "')"

                    ' With a client-side cursor, ADO opens a static cursor whatever cursor type is
                    ' requested here. This is what makes the row set stable for the two passes
                    ' below.
                    .Open(Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    ' Open has already taken the query text, so clearing it here does not touch
                    ' the open cursor, and the next pass assigns a new query.
                    Comando = String.Empty

                    ' A name with no rows, such as an empty entry or an object that references
                    ' nothing, skips straight to Close. In that case the arrays keep their
                    ' previous contents and Atualiza_Scripts is not called for it.
                    If .RecordCount > 0 Then

                        ' Reset to one "" slot each, so that names from the previous entry do not
                        ' carry over. If every row falls under only one prefix group, the other
                        ' array stays at this single "" slot when Atualiza_Scripts runs.
                        ReDim Vetor_Tabela(0)
                        ReDim Vetor_View(0)

                        ' This "" survives only in an array that no row matches. Otherwise the
                        ' first ReDim in the sizing pass discards it, and the fill pass writes a
                        ' real name at index 0.
                        Vetor_Tabela(0) = ""
                        Vetor_View(0) = ""

                        ' The counts start over for each listed name. A count left over from the
                        ' previous name would size the arrays past this name's matches.
                        Contador_01 = 0
                        Contador_02 = 0

                        ' RecordCount was checked above, so the counting pass starts from a real
                        ' first row.
                        .MoveFirst()

                        ' First pass: count only. It sizes each array to the number of matching
                        ' rows before any value is stored.
                        Do While Not .EOF

                            ' Rows with any other prefix are skipped. The second pass must use
                            ' exactly the same tests. Otherwise its indexes would run past the
                            ' sizes set here or leave unfilled slots.
                            If Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TBL_" Or
                                   Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TMP_" Then
                                ' ReDim without Preserve discards any contents and sets the upper
                                ' bound to Contador_01. After the last match, the array has
                                ' exactly as many slots as there were matches. Values cannot be
                                ' stored in this pass, because each ReDim would wipe them.
                                ' Example: rows TBL_A, SEL_B, TMP_C give Vetor_Tabela upper bound
                                ' 1 (two slots) and Vetor_View upper bound 0 (one slot).
                                ReDim Vetor_Tabela(Contador_01)
                                ' Contador_01 now equals the number of TBL_ or TMP_ rows seen so
                                ' far, which is also the upper bound the next match will use. In
                                ' the example, TBL_A leaves it at 1 and TMP_C leaves it at 2.
                                Contador_01 += 1
                            ElseIf Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SEL_" Or
                                       Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SRE_" Then
                                ' Views are counted the same way: each SEL_ or SRE_ row resizes
                                ' Vetor_View to the count so far. In the example, SEL_B gives
                                ' ReDim Vetor_View(0).
                                ReDim Vetor_View(Contador_02)
                                Contador_02 += 1
                            End If

                            ' MoveNext runs for every row, matched or not. Without it, a skipped
                            ' row would repeat and the loop would never reach EOF.
                            .MoveNext()

                        Loop

                        ' The counters go back to 0 so they can serve as write indexes in the fill
                        ' pass.
                        Contador_01 = 0
                        Contador_02 = 0

                        ' Rewind to the first row for the second pass. This relies on the
                        ' scrollable client-side cursor.
                        .MoveFirst()

                        ' Second pass: store each name in the slot sized for it. In the example
                        ' above, Vetor_Tabela becomes {TBL_A, TMP_C} and Vetor_View becomes
                        ' {SEL_B}.
                        Do While Not .EOF

                            ' Mid from position 1 for 4 characters returns the whole value when it
                            ' is shorter than four. A name such as AB therefore matches none of
                            ' the prefixes and is skipped in both passes.
                            If Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TBL_" Or
                                   Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TMP_" Then
                                ' Names are written in row order. The query has no ORDER BY, so
                                ' that order is whatever SQL Server returns.
                                Vetor_Tabela(Contador_01) = .Fields("TBL_REFERENCIADA").Value
                                ' After the last row, Contador_01 equals the array's length from
                                ' the sizing pass, so every slot has been written.
                                Contador_01 += 1
                            ElseIf Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SEL_" Or
                                       Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SRE_" Then
                                ' Views are written the same way. In the example, SEL_B lands in
                                ' Vetor_View(0) and Contador_02 ends at 1, the array's length.
                                Vetor_View(Contador_02) = .Fields("TBL_REFERENCIADA").Value
                                Contador_02 += 1
                            End If

                            .MoveNext()

                        Loop

                        ' This runs once per listed name that returned rows, using only that
                        ' name's direct dependencies.
                        Atualiza_Scripts()

                    End If

                    ' Close here so the next iteration, or the end of the method, does not leave
                    ' the cursor open on CnBanco_Limpa.
                    If .State = 1 Then .Close()

                End With

            Next

            ' Rst was already closed by the last pass, so only the reference is dropped here, once
            ' every listed name has been handled.
            Rst = Nothing

            ' Second phase. Both arrays are reset to one "" slot. Any prefix group with no listed
            ' names keeps that single "" slot in the final Atualiza_Scripts call.
            ReDim Vetor_Tabela(0)
            ReDim Vetor_View(0)

            Vetor_Tabela(0) = ""
            Vetor_View(0) = ""

            ' The counters restart for the sizing pass over the listed names, which reuses the
            ' same two arrays.
            Contador_01 = 0
            Contador_02 = 0

            ' The dependencies have already been regenerated above, so the listed objects are
            ' regenerated last, after the objects they reference.
            st_Status.Text = "Aguarde... Carregando Tabelas do Módulo."
            ' DoEvents lets the new text repaint before the remaining passes and the last
            ' Atualiza_Scripts call run on this thread.
            System.Windows.Forms.Application.DoEvents()

            ' Sizing pass over the listed names themselves. It uses the same prefix rules and the
            ' same ReDim-without-Preserve counting as the dependency passes. An empty or unset
            ' entry matches neither branch.
            For Contador As Integer = 0 To Vetor_Tabelas.Length - 1

                ' The entries here are the literal names from the Case list, not catalog rows.
                ' Worked case for frm_Financeiro_Boletos: TMP_BOLETOS and
                ' TBL_FINANCEIRO_BOLETOS_CONVENIOS bring Contador_01 to 2, and the two SRE_ names
                ' bring Contador_02 to 2, so each array gets upper bound 1.
                If Mid(Vetor_Tabelas(Contador), 1, 4) = "TBL_" Or
                       Mid(Vetor_Tabelas(Contador), 1, 4) = "TMP_" Then
                    ' Without Preserve, this ReDim also discards the "" placed above the first
                    ' time it runs.
                    ReDim Vetor_Tabela(Contador_01)
                    Contador_01 += 1
                ElseIf Mid(Vetor_Tabelas(Contador), 1, 4) = "SEL_" Or
                           Mid(Vetor_Tabelas(Contador), 1, 4) = "SRE_" Then
                    ' An entry of "" reaches neither branch, so a screen mapped to "" leaves both
                    ' arrays at their single "" slot.
                    ReDim Vetor_View(Contador_02)
                    Contador_02 += 1
                End If

            Next

            ' Back to zero, so the counters become write indexes for the fill pass.
            Contador_01 = 0
            Contador_02 = 0

            ' Fill pass. The order within each array follows the order of the Case list.
            For Contador As Integer = 0 To Vetor_Tabelas.Length - 1

                ' These tests match the sizing pass over the listed names just above. A change to
                ' one set must be made to the other, or a write would fall outside the bounds set
                ' there.
                If Mid(Vetor_Tabelas(Contador), 1, 4) = "TBL_" Or
                       Mid(Vetor_Tabelas(Contador), 1, 4) = "TMP_" Then
                    ' For frm_Financeiro_Boletos this writes TMP_BOLETOS to Vetor_Tabela(0) and
                    ' TBL_FINANCEIRO_BOLETOS_CONVENIOS to Vetor_Tabela(1).
                    Vetor_Tabela(Contador_01) = Vetor_Tabelas(Contador)
                    Contador_01 += 1
                ElseIf Mid(Vetor_Tabelas(Contador), 1, 4) = "SEL_" Or
                           Mid(Vetor_Tabelas(Contador), 1, 4) = "SRE_" Then
                    ' The two SRE_ names of frm_Financeiro_Boletos go to Vetor_View(0) and (1)
                    ' here, in Case order.
                    Vetor_View(Contador_02) = Vetor_Tabelas(Contador)
                    Contador_02 += 1
                End If

            Next

            ' This final call always runs, even when the screen listed no objects or every entry
            ' was "".
            Atualiza_Scripts()

            ' This message is shown whenever no exception was raised. That includes the case where
            ' no dependency rows were found for any name.
            Call MsgBox("COMANDO EXECUTADO COM SUCESSO!" & vbCrLf & vbCrLf & "Se o Procedimento não Solucionou o Problema, entre em Contato com o [Administrador do Sistema].", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            ' MsgBox is modal, so the form closes only after the user dismisses the message.
            Me.Close()

        Catch ex As Exception

            ' On any failure the run stops at that point, and no success message is shown. The
            ' form is not closed. Scripts already regenerated by earlier Atualiza_Scripts calls
            ' are not rolled back here. The method name is added to help locate the error.
            Trata_Erros(ex.Message & vbCrLf &
                            "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "")

            Exit Sub

        End Try

    End Sub

End Class
