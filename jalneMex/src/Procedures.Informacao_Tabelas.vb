' Shows an information dialog naming a form's module, database table and view, and records that
' table and view in the shared Variaveis state. Informacao_Tabelas receives a form plus a table
' and view name from its caller. A Select Case on the form's Name lets a few forms replace those
' values, and the final pair is written into Variaveis.Ds_Tabela and Variaveis.Ds_View before
' MsgBox displays it. Of the long case list, only frm_Cidades supplies its own table and view, and
' only frm_Integracao_Mivorio_Tributario changes the module name shown. Any exception is passed to
' Trata_Erros and does not reach the caller.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports TalneTix
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.BD
Imports Mivorio.Empresaria.DBO
Imports TalneTix.NOTAFISCAL
Imports TalneTix.Utilitarios
Imports TalneTix.Validacoes
Imports Mivorio.GeradorArquivoTexto

Imports nMivorio.TabOrder
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports nMivorio.Configuracoes


Partial Module Procedures

    ''' <summary>
    ''' Tabela and View carry no ByRef modifier, so they are ByVal. Reassigning them inside the
    ''' Select Case changes only this call's copies: the caller's variables keep their values, while
    ''' Variaveis and the dialog see the replaced ones. Formulario supplies two things: its caption
    ''' becomes the module name shown, and its Name picks the case.
    ''' </summary>
    Public Sub Informacao_Tabelas(Formulario As Form, Tabela As String, View As String)
        ' The Try covers every step, including the first read of Formulario. A Nothing form throws
        ' at that point, so neither Variaveis field is written and no dialog appears; the error
        ' goes to the Catch instead.
        Try
            ' The module name shown defaults to the form's caption (Text), not its design name.
            ' Only the frm_Integracao_Mivorio_Tributario branch below replaces it, so forms that
            ' share a caption look the same in the dialog unless a branch changes NM_FORMULARIO.
            Dim NM_FORMULARIO As String = Formulario.Text

            ' Selection uses Formulario.Name, which is separate from the caption read above. There
            ' is no Case Else, so a name missing from the list takes the same path as a listed
            ' name with an empty body: straight to the assignments after End Select, with the
            ' caller's Tabela and View unchanged. VB tests the labels in order, runs only the
            ' first match, and an empty branch never falls into the next one.
            Select Case Formulario.Name
                ' Each label from frm_Agenda_Compromissos through frm_PDV_Configuracoes, except
                ' frm_Cidades, is its own Case with no statements. For these forms the dialog
                ' shows exactly the table and view the caller passed.
                Case "frm_Agenda_Compromissos"
                Case "frm_Agenda_Compromissos_Itens"
                Case "frm_Autoriza_Credito"
                Case "frm_Backup"
                Case "frm_Cidades"
                    ' This is the only branch that overrides both names. Worked example: a call
                    ' for frm_Cidades with Tabela "A" and View "B" turns the locals into
                    ' TBL_ENDERECO_CIDADES and SEL_ENDERECO_CIDADES. Variaveis receives those two
                    ' and the dialog lists them, while the caller still holds "A" and "B".
                    Tabela = "TBL_ENDERECO_CIDADES" : View = "SEL_ENDERECO_CIDADES"
                Case "frm_Computadores"
                Case "frm_Email"
                Case "frm_Email_Configuracao"
                Case "frm_Estados"
                Case "frm_Formularios"
                Case "frm_Pais"
                Case "frm_PDV_Configuracoes"


                    '
                    '-> BIBLIOTECA DE DOCUMENTOS
                    '
                Case "frm_Biblioteca_Documentos_Pastas"


                    '
                    '-> CADASTROS PESSOA
                    '
                Case "frm_Busca_Dados_SRF"
                ' The forms in this group, like those in the groups that follow, are only named.
                ' None of their branches assigns anything, so a form here gets its own table and
                ' view only once statements are placed under its Case line, as in the frm_Cidades
                ' branch.
                Case "frm_Clientes"
                Case "frm_Clientes_Limite_Credito"
                Case "frm_Contatos"
                Case "frm_Departamentos"
                Case "frm_Entidades_Classificacao"
                Case "frm_Entidades_Conta_Contabil"
                Case "frm_Entidades_Dados_Adicionais"
                Case "frm_Entidades_Dependentes"
                Case "frm_Entidades_Grupos"
                Case "frm_Entidades_Tipos"
                Case "frm_Fornecedor"
                Case "frm_Funcionario"
                Case "frm_Origem"
                Case "frm_PDV_Impressoras"
                Case "frm_Prazo_Entrega"
                Case "frm_Regiao"
                Case "frm_Status_Global"
                Case "frm_Tabela_Precos"
                Case "frm_Tabela_Precos_Itens"
                Case "frm_Tipo_Documentos"
                Case "frm_Transportador"
                Case "frm_Transportador_Veiculos"
                Case "frm_Vendedor"


                    '
                    '-> COMPRAS
                    '
                Case "frm_Compras_Configuracoes"
                Case "frm_Compras_Cotacao"
                Case "frm_Compras_Cotacao_Itens"
                Case "frm_Compras_Ordem_Compra"
                Case "frm_Compras_Ordem_Compra_Itens"
                Case "frm_Compras_Ordem_Compra_Parcelas"
                Case "frm_Compras_Solicitacao"
                Case "frm_Compras_Solicitacao_Itens"


                    '
                    '-> COMPRAS -> NOTA FISCAL DE ENTRADA
                    '
                Case "frm_NotaFiscal_Entrada"
                ' Entrada note forms are matched one by one, down to items, serial numbers,
                ' parcels and retained taxes. Related forms share no lookup, so a branch body
                ' takes effect only for the form whose Name matches that exact label.
                Case "frm_NotaFiscal_Entrada_Ajuste"
                Case "frm_NotaFiscal_Entrada_Contabil"
                Case "frm_NotaFiscal_Entrada_Imposto_Retido"
                Case "frm_NotaFiscal_Entrada_Itens"
                Case "frm_NotaFiscal_Entrada_Itens_Numero_Serie"
                Case "frm_NotaFiscal_Entrada_Parcelas"


                    '
                    '-> CONTABIL
                    '
                Case "frm_CME"
                Case "frm_CME_Contabilizacao"
                Case "frm_Contabil_Historicos"
                Case "frm_Impostos"
                Case "frm_Mensagem"
                Case "frm_Plano_Contas"
                Case "frm_Plano_Contas_Gerencial"
                Case "frm_Tabela_Contabil"


                    '
                    '-> CTE (CONHECIMENTOS DE TRANSPORTE)
                    '
                Case "frm_CTe"
                Case "frm_Cte_Consulta"
                Case "frm_Cte_Inutilizacao"
                Case "frm_CTe_Notas_Fiscais"


                    '
                    '-> CUSTOS
                    '
                Case "frm_Centro_Custos"
                Case "frm_Custos_Desdobramentos"
                Case "frm_Rateio_Custos"


                    '
                    '-> ESTOQUE POSICAO
                    '
                Case "frm_Consulta_Estoque"
                Case "frm_Consulta_Estoque_Lotes"


                    '
                    '-> EXPEDICAO
                    '
                Case "frm_Controle_Entrega"


                    '
                    '-> FRACIONAMENTO
                    '
                Case "frm_Fracionamento"
                Case "frm_Fracionamento_Entrada"
                Case "frm_Fracionamento_Saida"


                    '
                    '-> FRENTE DE CAIXA
                    '
                Case "frm_Historico_Materiais"


                    '
                    '-> LAUDO
                    '
                Case "frm_Laudo_Analise_Caracteristicas"
                Case "frm_Laudo_Analise_Caracteristicas_Quimicas"


                    '
                    '-> LOTES
                    '
                Case "frm_Lotes"



                    '
                    '-> MATERIAIS
                    '
                Case "frm_Materiais"
                Case "frm_Materiais_Agrotoxicos"
                Case "frm_Materiais_Agrotoxicos_Cultura"
                Case "frm_Materiais_Classificacao"
                Case "frm_Materiais_Etiquetas"
                Case "frm_Materiais_Ficha_Tecnica"
                Case "frm_Materiais_Grupo"
                Case "frm_Materiais_Marca"
                Case "frm_Materiais_Margem_ST_Estados"
                Case "frm_Materiais_Modelo"
                Case "frm_Materiais_Reducao_Base_Calculo_ICMS"
                Case "frm_Materiais_SubGrupo"
                Case "frm_Materiais_SubGrupo_Regras_Venda"
                Case "frm_Materiais_Transferencia_Estoque"
                Case "frm_Materiais_Unidade"


                    '
                    '-> PCP
                    '
                Case "frm_Ordem_Producao"
                Case "frm_Ordem_Producao_Consumo"
                Case "frm_Ordem_Producao_Produto_Produzido"


                    '
                    '-> RECEITUARIO AGRICOLA
                    '
                Case "frm_Receituarios"


                    '
                    '-> REQUISICAO
                    '
                Case "frm_Requisicao"
                Case "frm_Requisicao_Contabilizacao"
                Case "frm_Requisicao_Itens"
                Case "frm_Requisicao_Servicos"


                    '
                    '-> SERVICOS
                    '
                Case "frm_Servicos"


                    '
                    '-> UTILITARIOS
                    '
                Case "frm_Exportar_Balanca_Filizola"
                Case "frm_Exportar_Cla_Cereais"
                Case "frm_Exportar_Contabilidade"
                Case "frm_Exportar_Farmacias_Sesi"
                Case "frm_Exportar_Pegasus"
                Case "frm_Exportar_Preco_Gertec"
                Case "frm_Exportar_Mivorio_OnLine"
                Case "frm_Exportar_Sintegra"
                Case "frm_Exportar_SPED_Fiscal"
                Case "frm_Importar_Mivorio_Tributario"


                    '
                    '-> VENDAS
                    '
                Case "frm_Notas_Faturamento"
                Case "frm_Notas_Faturamento_Contabil"
                Case "frm_Notas_Faturamento_Itens"
                Case "frm_Notas_Faturamento_Parcelas"
                Case "frm_Notas_Faturamento_Servicos"
                Case "frm_Orcamentos"
                Case "frm_Orcamentos_Itens"
                Case "frm_Orcamentos_Parcelas"
                Case "frm_Orcamentos_Servicos"


                    '
                    '-> SERVICOS    
                    '
                Case "frm_Ordem_Servico"
                Case "frm_Ordem_Servico_Produtos"
                Case "frm_Ordem_Servico_Servicos"
                Case "frm_Outras_Notas"
                Case "frm_Outras_Notas_Ajuste"
                Case "frm_Outras_Notas_Itens"
                Case "frm_Outras_Notas_Itens_Declaracao_Importacao"
                Case "frm_Outras_Notas_Itens_Declaracao_Importacao_Adicao"
                Case "frm_Outras_Notas_Parcelas"
                Case "frm_Outras_Notas_Servicos"
                Case "frm_Pedidos"
                Case "frm_Pedidos_Itens"
                Case "frm_Pedidos_Parcelas"
                Case "frm_Pre_Venda"
                Case "frm_Pre_Venda_Itens"


                    '
                    '-> TESOURARIA
                    '
                Case "frm_Carteira"
                ' The boleto remittance and return export forms (frm_Exportar_Boletos_...) sit
                ' inside this TESOURARIA list rather than under UTILITARIOS. A label's position
                ' only affects first-match order, and since every name here is distinct, moving it
                ' would not change behaviour.
                Case "frm_Financeiro_Baixa_Titulos"
                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                Case "frm_Financeiro_Boletos"
                Case "frm_Exportar_Boletos_Arquivo_Remessa"
                Case "frm_Exportar_Boletos_Arquivo_Retorno"
                Case "frm_Financeiro_Boletos_Carteira"
                Case "frm_Financeiro_Boletos_Comando"
                Case "frm_Financeiro_Boletos_Convenio"
                Case "frm_Financeiro_Boletos_Especies"
                Case "frm_Financeiro_Boletos_Impressao"
                Case "frm_Financeiro_Cheques_Emitidos"
                Case "frm_Financeiro_Cheques_Emitidos_Baixas"
                Case "frm_Financeiro_Cheques_Impressao_Coletiva"
                Case "frm_Financeiro_Cheques_Recebidos"
                Case "frm_Financeiro_Conciliacao"
                Case "frm_Financeiro_Configuracoes"
                Case "frm_Financeiro_Conta_Corrente"
                Case "frm_Financeiro_Conta_Corrente_Transferencias"
                Case "frm_Financeiro_Lancamentos_Diarios"
                Case "frm_Financeiro_Moedas"
                Case "frm_Financeiro_Projecoes"
                Case "frm_Financeiro_Projecoes_Parcelas"
                Case "frm_Financeiro_Recibos"
                Case "frm_Financeiro_Saldos_Conta_Corrente"
                Case "frm_Financeiro_Titulos_APagar"
                Case "frm_Financeiro_Titulos_APagar_Parcelas"
                Case "frm_Financeiro_Titulos_AReceber"
                Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                Case "frm_Forma_Pagamento"
                Case "frm_Historico_Clientes"
                Case "frm_Historico_Fornecedor"

                    '                                  
                    '-> MENU EMPRESA
                    '
                Case "frm_CFOP"
                Case "frm_Empresa"
                Case "frm_Empresa_Fluxograma_Faturamento"
                Case "frm_Filial"
                Case "frm_Filial_Configuracoes_Markup"
                Case "frm_Filial_Configuracoes_Sintegra"
                Case "frm_Filial_Configuracoes_SPED"
                Case "frm_Filial_Receita_Crea"
                Case "frm_Filial_Receituarios"
                Case "frm_Filial_Serie_NF"


                    '
                    '-> MENU SEGURANCA
                    '
                Case "frm_Usuarios"
                Case "frm_Usuarios_Acessos"
                Case "frm_Usuarios_Fluxograma_Faturamento"
                Case "frm_Usuarios_Teclas"


                    '
                    '-> MENU UTILITARIO
                    '
                Case "frm_Importar_Arquivos"
                Case "frm_Importar_Cupom"
                Case "frm_Importar_Lancamentos"


                    '
                    '-> NFE (NOTA FISCAL ELETRONICA)
                    '
                Case "frm_NFe_Configuracoes"
                Case "frm_Nfe_Consulta"
                Case "frm_NFe_Gerenciamento"
                Case "frm_Nfe_Inutilizacao"


                    '
                    '-> OUTROS
                    '
                Case "frm_Atualiza_Tabelas"
                Case "frm_Aviso_Estoque_Minimo"


                    '
                    '-> PESQUISA - OUTROS
                    '
                Case "frm_Busca_Compras_Ordem_Compra_Pendentes"
                ' From the next label on, the frm_Pesq search forms are cases separate from their
                ' registration forms. For example, frm_PesqCidade does not get the
                ' TBL_ENDERECO_CIDADES override that frm_Cidades gets, and shows whatever table
                ' and view the caller passed.
                Case "frm_Busca_Pedidos_Pendentes"


                    '
                    '-> CADASTROS PESSOA
                    '
                Case "frm_PesqAtividade_Federal"


                    '
                    '-> BIBLIOTECA DE DOCUMENTOS
                    '
                Case "frm_PesqBiblioteca_Documentos_Pastas"


                    '
                    '-> TESOURARIA
                    '
                Case "frm_PesqCarteira"


                    '
                    '-> CUSTOS
                    '
                Case "frm_PesqCentro_Custos"


                    '
                    '-> NOTA FISCAL
                    '
                Case "frm_PesqCFOP"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqCidade"


                    '
                    '-> CONTABIL
                    '
                Case "frm_PesqCME"
                Case "frm_PesqCME_Contabilizacao"
                Case "frm_PesqCME_Mensagens"


                    '
                    '-> COMPRAS
                    '
                Case "frm_PesqCompras_Configuracoes"
                Case "frm_PesqCompras_Cotacao"
                Case "frm_PesqCompras_Ordem_Compra"
                Case "frm_PesqCompras_Solicitacao"

                    '
                    '-> OUTRAS SETINGS PARA CDIGIOS NFE
                    '
                Case "frm_PesqComputadores"
                Case "frm_PesqConfiguracao_NFe"


                    '
                    '-> CONTABIL
                    '
                Case "frm_PesqContabil_Historicos"
                Case "frm_PesqContabil_Plano_Contas"
                Case "frm_PesqContabil_Plano_Contas_Gerencial"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqContas_Contabeis_Entidades"


                    '
                    '-> CONTROLE DE ENTREGA
                    '
                Case "frm_PesqControle_Entrega"

                    '
                    '-> OUTRAS TELAS DE NFE E CTE
                    '
                Case "frm_PesqCTe"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqDepartamentos"


                    '
                    '-> OUTRAS SETINGS PARA CDIGIOS
                    '
                Case "frm_PesqEmail_Configuracao"
                Case "frm_PesqEmail_Contatos"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqEmpresa"
                ' Headings in this search section repeat (MENU EMPRESA appears several times)
                ' because the labels run roughly in alphabetical order of form name rather than by
                ' menu. The heading comments group nothing and have no effect on matching.
                Case "frm_PesqEntidades"
                Case "frm_PesqEntidades_Classificacao"
                Case "frm_PesqEntidades_Grupos"
                Case "frm_PesqEntidades_Tipos"


                    '
                    '-> CADASTRO DE PESSOA
                    '
                Case "frm_PesqEstados"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqFilial"
                Case "frm_PesqFilial_Receita_Crea"
                Case "frm_PesqFilial_Serie_NF"


                    '
                    '-> TESOURARIA
                    '
                Case "frm_PesqFinanceiro_Baixa_Titulos_Baixa"
                Case "frm_PesqFinanceiro_Boletos_Carteiras"
                Case "frm_PesqFinanceiro_Boletos_Comandos"
                Case "frm_PesqFinanceiro_Boletos_Convenios"
                Case "frm_PesqFinanceiro_Boletos_Especies"
                Case "frm_PesqFinanceiro_Boletos_Instrucoes"
                Case "frm_PesqFinanceiro_Boletos_Operacao"
                Case "frm_PesqFinanceiro_Cheques_Emitidos"
                Case "frm_PesqFinanceiro_Cheques_Recebidos"
                Case "frm_PesqFinanceiro_Conta_Corrente"
                Case "frm_PesqFinanceiro_Conta_Corrente_Bacen"
                Case "frm_PesqFinanceiro_Conta_Corrente_Tipos"
                Case "frm_PesqFinanceiro_Conta_Corrente_Transferencias"
                Case "frm_PesqFinanceiro_Lancamentos_Diarios"
                Case "frm_PesqFinanceiro_Moedas"
                Case "frm_PesqFinanceiro_Portador"
                Case "frm_PesqFinanceiro_Projecoes"
                Case "frm_PesqFinanceiro_Recibo"
                Case "frm_PesqFinanceiro_Titulos_APagar"
                Case "frm_PesqFinanceiro_Titulos_AReceber"
                Case "frm_PesqForma_Pagamento"


                    '
                    '-> MENU SEGURANCA
                    '
                Case "frm_PesqFormularios"
                Case "frm_PesqFormularios_Modulos"


                    '
                    '-> FRACIONAMENTO
                    '
                Case "frm_PesqFracionamento"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqFrete"


                    '
                    '-> MENU UTILITARIO
                    '
                Case "frm_PesqImportar_Arquivos"


                    '
                    '-> OUTRAS SETINGS PARA CDIGIOS
                    '
                Case "frm_PesqImpostos"
                Case "frm_PesqImpostos_Retido"


                    '
                    '-> LAUDO
                    '
                Case "frm_PesqLaudo_Analise_Caracteristicas"


                    '
                    '-> LOTES
                    '
                Case "frm_PesqLotes"
                Case "frm_PesqLotes_Estoque"


                    '
                    '-> MENU MATERIAIS
                    '
                Case "frm_PesqMateriais"
                Case "frm_PesqMateriais_Agrotoxicos_Cultura"
                Case "frm_PesqMateriais_Classificacao"
                Case "frm_PesqMateriais_Genero"
                Case "frm_PesqMateriais_Grupo"
                Case "frm_PesqMateriais_Historico_Markup"
                Case "frm_PesqMateriais_Historicos_Alteracoes"
                Case "frm_PesqMateriais_Marca"
                Case "frm_PesqMateriais_Modelo"
                Case "frm_PesqMateriais_Reducao_Base_Calculo_ICMS"
                Case "frm_PesqMateriais_SitTributaria"
                Case "frm_PesqMateriais_SitTributaria_IPI"
                Case "frm_PesqMateriais_SitTributaria_PIS_COFINS"
                Case "frm_PesqMateriais_SubGrupo"
                Case "frm_PesqMateriais_Tipo"
                Case "frm_PesqMateriais_Unidade"

                    '
                    '-> OUTRAS SETINGS PARA CDIGIOS
                    '
                Case "frm_PesqMensagem"


                    '
                    '-> NFE
                    '
                Case "frm_PesqNFe"
                Case "frm_PesqNFE_Inutilizacoes"


                    '
                    '-> NOTAS FISCAIS
                    '
                Case "frm_PesqNotaFiscal_Entrada"
                Case "frm_PesqNotaFiscal_Entrada_Itens_Numero_Serie"


                    '
                    '-> VENDAS
                    '
                Case "frm_PesqNotas_Faturamento"
                Case "frm_PesqOrcamentos"


                    '
                    '-> PCP
                    '
                Case "frm_PesqOrdem_Producao"


                    '
                    '-> SERVICOS    
                    '
                Case "frm_PesqOrdem_Servico"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqOrigem"

                    '
                    '-> NOTAS FISCAIS
                    '
                Case "frm_PesqOutras_Notas"

                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqPais"


                    '
                    '-> FRENTE DE CAIXA
                    '
                Case "frm_PesqPDV_Configuracoes"
                Case "frm_PesqPDV_Impressoras"
                Case "frm_PesqPDV_Impressoras_Modelo"

                    '
                    '-> VENDAS
                    '
                Case "frm_PesqPedidos"

                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqPrazo_Entrega"


                    '
                    '-> VENDAS
                    '
                Case "frm_PesqPreVenda"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqRegiao"

                    '
                    '-> REQUISICAO
                    '
                Case "frm_PesqRequisicao"


                    '
                    '-> SERVICOS
                    '
                Case "frm_PesqServicos"
                Case "frm_PesqServicos_Lista_Servicos"


                    '
                    '-> INTEGRACAO
                    '
                Case "frm_PesqSintegra"


                    '
                    '-> MENU EMPRESA
                    '
                Case "frm_PesqStatus"
                Case "frm_PesqStatus_Global"


                    '
                    '-> NOTA FISCAL ?
                    '
                Case "frm_PesqTabela_Contabil"


                    '
                    '-> VENDAS
                    '
                Case "frm_PesqTabela_Preco"
                Case "frm_PesqTabela_Precos_Itens"
                Case "frm_PesqTipo_Documentos"
                Case "frm_PesqTransportador_Veiculos"


                    '
                    '-> CONFIGURAOES DO SISTEMA
                    '
                Case "frm_PesqUsuarios"


                    '
                    '-> MENU RELATORIO 
                    '
                Case "frm_Rel_Cadastros"
                Case "frm_Rel_Compras"
                Case "frm_Rel_Contabil"
                Case "frm_Rel_Faturamento"
                Case "frm_Rel_Financeiro"
                Case "frm_Rel_Fiscal"
                ' The label after the report group, FrmTransmitirMovimentacoesAgrotoxicos, breaks
                ' the frm_ prefix pattern. Matching compares the whole string, so that case
                ' applies only to a form whose Name is spelled exactly that way.
                Case "frm_Rel_Materiais"


                    '
                    '-> GESTORA (TENDENCIA)
                    '
                Case "FrmTransmitirMovimentacoesAgrotoxicos"

                    '
                    '-> OPERACOES MIVORIO TRIBUTARIO
                    '
                Case "frm_Integracao_Mivorio_Tributario"
                    ' This puts the design name in place of the caption read at the start, so the
                    ' Módulo line of the dialog shows frm_Integracao_Mivorio_Tributario. The
                    ' Tabela and View from the caller are kept as they were.
                    NM_FORMULARIO = "frm_Integracao_Mivorio_Tributario"


            End Select


            '
            '-> MONTAR AS TABELA DO MODULO
            '
            Variaveis.Ds_Tabela = Tabela
            ' Both fields are written before the dialog opens, so the shared Ds_Tabela and Ds_View
            ' already hold this form's pair while the message is showing. Each call overwrites
            ' both together, so they always hold the table and view from the same, most recent
            ' call.
            Variaveis.Ds_View = View

            ' MsgBox is modal, so this call does not return until the user closes the dialog. The
            ' vbTab after each label lines the values up in a column, and the View label carries
            ' two padding spaces toward the length of the longer labels. The window title comes
            ' from the application's assembly Title.
            MsgBox("Informações deste Módulo" & vbCrLf & vbCrLf &
                   "Módulo:" & vbTab & NM_FORMULARIO & vbCrLf &
                   "Tabela:" & vbTab & Tabela & vbCrLf &
                   "View:  " & vbTab & View & vbCrLf, MsgBoxStyle.Information, My.Application.Info.Title)


        Catch ex As Exception

            ' The text sent to Trata_Erros joins the exception message with the running method's
            ' name, obtained by reflection (here Informacao_Tabelas), so the report shows where
            ' the failure happened. The exception stops here and callers never see it. If the
            ' failure came before the assignments, Variaveis keeps the values from the previous
            ' call.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try
    End Sub



End Module
