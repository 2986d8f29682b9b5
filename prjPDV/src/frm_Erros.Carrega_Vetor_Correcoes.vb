' Takes the name of a screen, looks up the fixed set of database object names tied to it, and
' passes those names, along with the objects each one references directly, to Atualiza_Scripts.
' ADODB supplies the recordset that reads SQL Server's sys.sql_expression_dependencies catalog,
' and System.Reflection supplies the method name handed to Abrir_RecordSet and Trata_Erros. Names
' move from the local list Vetor_Tabelas into Vetor_Tabela and Vetor_View, which live outside this
' method and are not passed as arguments, so each Atualiza_Scripts call must come after those
' arrays are filled. Conectar_Remoto runs before the first query, and any exception stops the run
' in the Catch with the form left open.
Imports ADODB
Imports System.Reflection

Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

#Region "Botões - Navegação"

#End Region
#Region "Botões - Controle Tela"

#End Region
#Region "Rotinas"

    ''' <summary>
    ''' Finds the objects used by the screen named in Formulario and runs Atualiza_Scripts in two
    ''' stages. First it runs for the direct dependencies of each listed object, then once for the
    ''' listed objects themselves. It finishes by showing a success message and closing the form.
    ''' Only names starting with TBL_, TMP_, SEL_ or SRE_ are passed on: TBL_ and TMP_ in
    ''' Vetor_Tabela, SEL_ and SRE_ in Vetor_View. Each array always keeps at least one slot.
    ''' </summary>
    Private Sub Carrega_Vetor_Correcoes(ByVal Formulario As String)

        ' Everything from choosing the list to closing the form sits inside this one Try. Nothing
        ' in this method undoes earlier work, so Atualiza_Scripts calls already made for earlier
        ' objects stay done when a later step throws.
        Try

            ' Starts with one slot holding Nothing. A screen name not listed in the Select Case
            ' keeps it. Nothing concatenates as an empty string in the query and matches no
            ' prefix, so no object is processed, yet Atualiza_Scripts still runs and the success
            ' message is still shown.
            Dim Vetor_Tabelas(0) As String
            Dim Vetor_Views_Selects(0) As String

            ' Each Case sets the full list for one screen. The ReDim bound is the highest index
            ' used, so a list of n names needs ReDim(n - 1). An entry of "" means the screen has
            ' no object to look up. Keys such as NFE_FATURAMENTO and NFE_OUTRAS do not follow the
            ' frm_ pattern but are matched the same way.
            Select Case Formulario
                ' Labels are compared with Formulario in the order written, and the first equal
                ' one runs; there is no Case Else. A second label with the same text further down
                ' would never be reached, so a screen's list has to be changed in its existing
                ' Case rather than added again lower in the block.
                Case "frm_Agenda_Compromissos_Itens"
                    ' ReDim without Preserve builds a fresh one-slot array and drops the Nothing
                    ' slot made at the declaration; the next line then fills that slot. Every
                    ' single-name Case uses this same two-line pattern, so a one-name list becomes
                    ' longer by raising this bound and adding assignments below it.
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_AGENDA_COMPROMISSOS"

                Case "frm_Autoriza_Credito"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ANALISE_CREDITO"

                ' Ends the same way as a screen missing from this Select Case: the single
                ' dependency query matches nothing, Atualiza_Scripts is not called inside the
                ' loop, and the final call gets Vetor_Tabela = {""} and Vetor_View = {""}. The
                ' only difference is that the slot holds "" here and Nothing there, and both fail
                ' every prefix test.
                Case "frm_Backup"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Cidades"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_CIDADES"

                Case "frm_Computadores"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONFIGURACOES_COMPUTADORES"

                Case "frm_Email"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"

                Case "frm_Email_Configuracao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"

                Case "frm_Estados"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_ESTADOS"

                Case "frm_Formularios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FORMULARIOS"

                Case "frm_Pais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_PAIS"

                Case "frm_PDV_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_CONFIGURACOES"

                Case "frm_Biblioteca_Documentos_Pastas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS"

                Case "frm_Busca_Dados_SRF"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                ' Traced for this screen: the first loop sends one catalog query for SEL_CLIENTES.
                ' If the catalog lists, say, two TBL_ tables and one SEL_ view for it,
                ' Atualiza_Scripts is first called with Vetor_Tabela holding the two table names
                ' and Vetor_View holding the one view name, before the final call for SEL_CLIENTES
                ' itself.
                Case "frm_Clientes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CLIENTES"

                Case "frm_Clientes_Limite_Credito"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_LIMITE_CREDITO"

                Case "frm_Contatos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTATOS"

                Case "frm_Departamentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_DEPARTAMENTOS"

                Case "frm_Entidades_Classificacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_CLASSIFICACAO"

                Case "frm_Entidades_Conta_Contabil"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTA_CONTABEIS"

                Case "frm_Entidades_Dados_Adicionais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_DADOS_ADICIONAIS"

                Case "frm_Entidades_Dependentes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_DEPENDENTES"

                Case "frm_Entidades_Grupos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_GRUPO"

                Case "frm_Entidades_Tipos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_TIPO"

                Case "frm_Fornecedor"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FORNECEDORES"

                Case "frm_Funcionario"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FUNCIONARIOS"

                Case "frm_Origem"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_ORIGENS"

                Case "frm_PDV_Impressoras"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_IMPRESSORAS"

                Case "frm_Prazo_Entrega"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PRAZO_ENTREGA"

                Case "frm_Regiao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REGIAO"

                Case "frm_Status_Global"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_STATUS_GLOBAL"

                Case "frm_Tabela_Precos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TABELA_PRECOS"

                Case "frm_Tabela_Precos_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TABELA_PRECOS_ITENS"

                Case "frm_Tipo_Documentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TIPO_DOCUMENTOS"

                Case "frm_Transportador"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TRANSPORTADORES"

                Case "frm_Transportador_Veiculos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_VEICULOS"

                Case "frm_Vendedor"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_VENDEDORES"

                Case "frm_Compras_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Compras_Cotacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO"

                Case "frm_Compras_Cotacao_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO_ITENS"

                Case "frm_Compras_Ordem_Compra"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"

                Case "frm_Compras_Ordem_Compra_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA_ITENS"

                Case "frm_Compras_Ordem_Compra_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA_PARCELAS"

                Case "frm_Compras_Solicitacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO"

                Case "frm_Compras_Solicitacao_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO_ITENS"

                Case "frm_NotaFiscal_Entrada"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA"

                Case "frm_NotaFiscal_Entrada_Ajuste"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_NotaFiscal_Entrada_Contabil"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_NotaFiscal_Entrada_Imposto_Retido"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO"

                Case "frm_NotaFiscal_Entrada_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS"

                Case "frm_NotaFiscal_Entrada_Itens_Numero_Serie"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_NUMEROS_SERIE"

                Case "frm_NotaFiscal_Entrada_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS"

                Case "frm_CME"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CME"

                Case "frm_CME_Contabilizacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CME_CONTABILIZACAO"

                Case "frm_Contabil_Historicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_HISTORICO"

                Case "frm_Impostos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_IMPOSTOS"

                Case "frm_Mensagem"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MENSAGENS"

                Case "frm_Plano_Contas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS"

                Case "frm_Plano_Contas_Gerencial"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL"

                Case "frm_Tabela_Contabil"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_TABELA_CONTABIL"

                Case "frm_CTe"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TRANSPORTES_CONHECIMENTO_FRETE"

                Case "frm_Cte_Consulta"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Cte_Inutilizacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_CTe_Notas_Fiscais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Centro_Custos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CUSTOS_CENTRO_CUSTOS"

                Case "frm_Custos_Desdobramentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CUSTOS_DESDOBRADOS"

                Case "frm_Rateio_Custos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Consulta_Estoque"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE_KARDEX"

                Case "frm_Consulta_Estoque_Lotes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_ESTOQUE_LOTES"

                Case "frm_Controle_Entrega"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTROLE_ENTREGAS"

                Case "frm_Fracionamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO"

                Case "frm_Fracionamento_Entrada"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO_ENTRADA"

                Case "frm_Fracionamento_Saida"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO_SAIDA"

                Case "frm_Historico_Materiais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_HISTORICO_ALTERACOES"

                Case "frm_Laudo_Analise_Caracteristicas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS"

                Case "frm_Laudo_Analise_Caracteristicas_Quimicas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS_QUIMICAS"

                Case "frm_Lotes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_LOTES"

                ' SEL_MATERIAIS is also listed for frm_Servicos, frm_PesqMateriais,
                ' frm_PesqServicos and frm_Exportar_Outros. The name is written out in each Case,
                ' so renaming that object means editing all five places; a place left unchanged
                ' queries OBJECT_ID of a name that resolves to NULL, gets no rows, and still sends
                ' the old name in the final call.
                Case "frm_Materiais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS"

                Case "frm_Materiais_Agrotoxicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS"

                Case "frm_Materiais_Agrotoxicos_Cultura"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS_CULTURAS"

                Case "frm_Materiais_Classificacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_CLASSIFICACAO"

                Case "frm_Materiais_Etiquetas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Materiais_Ficha_Tecnica"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_FICHA_TECNICA"

                Case "frm_Materiais_Grupo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_GRUPO"

                Case "frm_Materiais_Marca"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_MARCA"

                Case "frm_Materiais_Margem_ST_Estados"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_MARGEM_ST_ESTADOS"

                Case "frm_Materiais_Modelo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_MODELO"

                Case "frm_Materiais_Reducao_Base_Calculo_ICMS"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_REDUCOES_BASE_CALCULO_ICMS"

                Case "frm_Materiais_SubGrupo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO"

                Case "frm_Materiais_SubGrupo_Regras_Venda"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO_REGRAS_VENDA"

                Case "frm_Materiais_Transferencia_Estoque"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Materiais_Unidade"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_UNIDADE"

                Case "frm_Ordem_Producao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO"

                Case "frm_Ordem_Producao_Consumo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO_CONSUMO"

                Case "frm_Ordem_Producao_Produto_Produzido"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO"

                Case "frm_Receituarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_RECEITUARIOS_GERADOS"

                Case "frm_Requisicao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REQUISICAO"

                Case "frm_Requisicao_Contabilizacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REQUISICAO_CONTABILIZACAO"

                Case "frm_Requisicao_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REQUISICAO_ITENS"

                Case "frm_Requisicao_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REQUISICAO_SERVICOS"

                ' Points at the same view as frm_Materiais, so either screen produces the same
                ' queries and the same Atualiza_Scripts calls.
                Case "frm_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS"

                Case "frm_Exportar_Balanca_Filizola"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_DormeVo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                ' Every one of the 38 names starts with SEL_, so in the final call Vetor_Tabela
                ' stays {""} and Vetor_View receives all 38 in this order. The dependency loop
                ' first sends 38 catalog queries, one per name, with up to 38 Atualiza_Scripts
                ' calls before the final one. Indexes 7 and 17 hold the same name, so that view is
                ' queried twice and fills two slots of Vetor_View.
                Case "frm_Exportar_Contabilidade"
                    ' 38 names, indexes 0 to 37. Adding a name means raising this bound. An
                    ' assignment past it throws, and the whole routine ends in the Catch before
                    ' anything is refreshed.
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

                Case "frm_Exportar_Farmacias_Sesi"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_Pegasus"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_Preco_Gertec"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_Mivorio_OnLine"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_Sintegra"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_SPED_Fiscal"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Importar_Mivorio_Tributario"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Exportar_Outros"
                    ' Twelve names, bound 11. Six start with SEL_ and five with SRE_, giving
                    ' Vetor_View eleven slots, upper bound 10, in the final call;
                    ' TMP_PEGASUS_ESTOQUE is the only name routed to Vetor_Tabela, which ends with
                    ' upper bound 0.
                    ReDim Vetor_Tabelas(11)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_ESTOQUE"
                    Vetor_Tabelas(1) = "SEL_EXPORTAR_DORMEVO"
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
                    ' Seven names, bound 6. SEL_NOTAS_FATURAMENTO goes to Vetor_View and the six
                    ' TMP_ names go to Vetor_Tabela, so the final call sees Vetor_View with upper
                    ' bound 0 and Vetor_Tabela with upper bound 5, in the listed order.
                    ReDim Vetor_Tabelas(6)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(1) = "TMP_NOTAS_FISCAIS_ETIQUETAS"
                    Vetor_Tabelas(2) = "TMP_NFE_DANFE"
                    Vetor_Tabelas(3) = "TMP_NFE_DANFE_PRODUTOS_SERVICOS"
                    Vetor_Tabelas(4) = "TMP_NFE_DANFE_PARCELAS"
                    Vetor_Tabelas(5) = "TMP_NFE_DANFE_DEPENDENTES"
                    Vetor_Tabelas(6) = "TMP_DUPLICATA"

                Case "frm_Notas_Faturamento_Contabil"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Notas_Faturamento_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_ITENS"

                Case "frm_Notas_Faturamento_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_PARCELAS"

                Case "frm_Notas_Faturamento_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO_SERVICOS"

                Case "frm_Orcamentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORCAMENTOS"

                Case "frm_Orcamentos_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORCAMENTOS_ITENS"

                Case "frm_Orcamentos_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORCAMENTOS_PARCELAS"

                Case "frm_Orcamentos_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORCAMENTOS_SERVICOS"

                Case "frm_Ordem_Servico"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO"

                Case "frm_Ordem_Servico_Produtos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO_ITENS"

                Case "frm_Ordem_Servico_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO_SERVICOS"

                Case "frm_Outras_Notas"
                    ' Same shape as frm_Notas_Faturamento without TMP_DUPLICATA: six names, one
                    ' SEL_ and five TMP_, so the final Vetor_Tabela has upper bound 4 and
                    ' Vetor_View upper bound 0.
                    ReDim Vetor_Tabelas(5)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS"
                    Vetor_Tabelas(1) = "TMP_NOTAS_FISCAIS_ETIQUETAS"
                    Vetor_Tabelas(2) = "TMP_NFE_DANFE"
                    Vetor_Tabelas(3) = "TMP_NFE_DANFE_PRODUTOS_SERVICOS"
                    Vetor_Tabelas(4) = "TMP_NFE_DANFE_PARCELAS"
                    Vetor_Tabelas(5) = "TMP_NFE_DANFE_DEPENDENTES"

                Case "frm_Outras_Notas_Ajuste"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Outras_Notas_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS"

                Case "frm_Outras_Notas_Itens_Declaracao_Importacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO"

                Case "frm_Outras_Notas_Itens_Declaracao_Importacao_Adicao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES"

                Case "frm_Outras_Notas_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_PARCELAS"

                Case "frm_Outras_Notas_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS_SERVICOS"

                Case "frm_Pedidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PEDIDOS"

                Case "frm_Pedidos_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PEDIDOS_ITENS"

                Case "frm_Pedidos_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PEDIDOS_PARCELAS"

                Case "frm_Pre_Venda"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA"

                Case "frm_Pre_Venda_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA_ITENS"

                Case "frm_Carteira"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CARTEIRA"

                Case "frm_Financeiro_Baixa_Titulos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Baixa_Titulos_Baixa"
                    ' Two names, bound 1, both SEL_. Each gets its own dependency query and, when
                    ' it has dependencies, its own Atualiza_Scripts call; the final call then has
                    ' both in Vetor_View and Vetor_Tabela = {""}.
                    ReDim Vetor_Tabelas(1)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS"
                    Vetor_Tabelas(1) = "SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS"

                Case "frm_Financeiro_Boletos"
                    ' Four names, bound 3, with both kinds present. The first loop runs four
                    ' catalog queries in this order: TMP_BOLETOS, the TBL_ table, then the two
                    ' SRE_ views. Only objects whose definitions reference others return rows, so
                    ' the number of Atualiza_Scripts calls before the final one depends on the
                    ' catalog and can be anything from zero to four.
                    ReDim Vetor_Tabelas(3)
                    Vetor_Tabelas(0) = "TMP_BOLETOS"
                    Vetor_Tabelas(1) = "TBL_FINANCEIRO_BOLETOS_CONVENIOS"
                    Vetor_Tabelas(2) = "SRE_FINANCEIRO_BOLETOS_CONVENIO"
                    Vetor_Tabelas(3) = "SRE_FINANCEIRO_BOLETOS_PARCELAS"

                Case "frm_Financeiro_Boletos_Arquivo_Remessa"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Boletos_Arquivo_Retorno"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Boletos_Carteira"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CARTEIRAS"

                Case "frm_Financeiro_Boletos_Comando"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_COMANDOS"

                Case "frm_Financeiro_Boletos_Convenio"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CONVENIOS"

                Case "frm_Financeiro_Boletos_Especies"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_ESPECIES"

                Case "frm_Financeiro_Boletos_Impressao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Cheques_Emitidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_EMITIDOS"

                Case "frm_Financeiro_Cheques_Emitidos_Baixas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Cheques_Impressao_Coletiva"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Financeiro_Cheques_Recebidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_RECEBIDOS"

                Case "frm_Financeiro_Conciliacao"
                    ' Six SEL_ names, bound 5. Up to six dependency calls run before the final
                    ' call, which has all six in Vetor_View in the listed order and Vetor_Tabela =
                    ' {""}.
                    ReDim Vetor_Tabelas(5)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONCILIACAO_CDE"
                    Vetor_Tabelas(1) = "SEL_FINANCEIRO_CONCILIACAO_CDS"
                    Vetor_Tabelas(2) = "SEL_FINANCEIRO_CONCILIACAO_CP"
                    Vetor_Tabelas(3) = "SEL_FINANCEIRO_CONCILIACAO_CR"
                    Vetor_Tabelas(4) = "SEL_FINANCEIRO_CONCILIACAO_TRF_CREDITOS"
                    Vetor_Tabelas(5) = "SEL_FINANCEIRO_CONCILIACAO_TRF_DEBITOS"

                Case "frm_Financeiro_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONFIGURACOES"

                Case "frm_Financeiro_Conta_Corrente"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE"

                Case "frm_Financeiro_Conta_Corrente_Transferencias"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"

                Case "frm_Financeiro_Lancamentos_Diarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"

                Case "frm_Financeiro_Moedas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_MOEDAS"

                Case "frm_Financeiro_Projecoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES"

                Case "frm_Financeiro_Projecoes_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES_PARCELAS"

                Case "frm_Financeiro_Recibos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_RECIBO"

                Case "frm_Financeiro_Saldos_Conta_Corrente"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_SALDOS"

                Case "frm_Financeiro_Titulos_APagar"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR"

                Case "frm_Financeiro_Titulos_APagar_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR_PARCELAS"

                Case "frm_Financeiro_Titulos_AReceber"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER"

                Case "frm_Financeiro_Titulos_AReceber_Parcelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS"

                Case "frm_Forma_Pagamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_FORMAS_PAGAMENTO"

                Case "frm_Historico_Clientes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Historico_Fornecedor"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_CFOP"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CFOP"

                Case "frm_Empresa"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS"

                Case "frm_Empresa_Fluxograma_Faturamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FLUXOGRAMA_FATURAMENTO"

                Case "frm_Filial"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS"

                Case "frm_Filial_Configuracoes_Markup"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Filial_Configuracoes_Sintegra"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Filial_Configuracoes_SPED"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED"

                Case "frm_Filial_Receita_Crea"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_RECEITAS_CREA"

                Case "frm_Filial_Receituarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Filial_Serie_NF"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Usuarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_USUARIOS"

                Case "frm_Usuarios_Acessos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_USUARIOS_PERMISSOES"

                Case "frm_Usuarios_Fluxograma_Faturamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_USUARIOS_FLUXOGRAMA_FATURAMENTO"

                Case "frm_Usuarios_Teclas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Importar_Arquivos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS"

                Case "frm_Importar_Cupom"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Importar_Lancamentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_NFe_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NFE_CONFIGURACOES"

                Case "frm_Nfe_Consulta"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_NFe_Gerenciamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Nfe_Inutilizacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NFE_INUTILIZADAS"

                ' Both keys share the same nine objects.
                Case "NFE_FATURAMENTO", "NFE_FATURAMENTO_2"
                    ' Nine names need bound 8. Both labels on the Case line select this same list,
                    ' so the two keys give identical queries and calls.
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

                    ' Thirteen names, bound 12, shared by NFE_OUTRAS and NFE_OUTRAS_2. The first
                    ' nine carry the same suffixes in the same order as the NFE_FATURAMENTO list,
                    ' and indexes 9 to 12 are extra objects. All start with SEL_, so the final
                    ' call has Vetor_View with upper bound 12 and Vetor_Tabela = {""}.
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

                Case "frm_Atualiza_Tabelas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_Aviso_Estoque_Minimo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE"

                Case "frm_Busca_Compras_Ordem_Compra_Pendentes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"

                Case "frm_Busca_Pedidos_Pendentes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PEDIDOS"

                Case "frm_PesqAtividade_Federal"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ATIVIDADE_FEDERAL"

                Case "frm_PesqBiblioteca_Documentos_Pastas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS_PASTAS"

                Case "frm_PesqCarteira"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CARTEIRA"

                Case "frm_PesqCentro_Custos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CUSTOS_CENTRO_CUSTOS"

                Case "frm_PesqCFOP"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CFOP"

                Case "frm_PesqCidade"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_CIDADES"

                Case "frm_PesqCME"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CME"

                Case "frm_PesqCME_Contabilizacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CME_CONTABILIZACAO"

                Case "frm_PesqCME_Mensagens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CME_MENSAGEM_PADRAO"

                Case "frm_PesqCompras_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqCompras_Cotacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_COTACAO"

                Case "frm_PesqCompras_Ordem_Compra"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_ORDEM_COMPRA"

                Case "frm_PesqCompras_Solicitacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_SOLICITACAO"

                Case "frm_PesqComputadores"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONFIGURACOES_COMPUTADORES"

                Case "frm_PesqConfiguracao_NFe"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NFE_CONFIGURACOES"

                Case "frm_PesqContabil_Historicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_HISTORICO"

                Case "frm_PesqContabil_Plano_Contas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS"

                Case "frm_PesqContabil_Plano_Contas_Gerencial"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_PLANO_CONTAS_GERENCIAL"

                Case "frm_PesqContas_Contabeis_Entidades"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_CONTA_CONTABEIS"

                Case "frm_PesqControle_Entrega"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTROLE_ENTREGAS"

                Case "frm_PesqCTe"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TRANSPORTES_CONHECIMENTO_FRETE"

                Case "frm_PesqDepartamentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_DEPARTAMENTOS"

                Case "frm_PesqEmail_Configuracao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONFIGURACOES_EMAIL"

                Case "frm_PesqEmail_Contatos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMAIL_CONTATOS"

                Case "frm_PesqEmpresa"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS"

                ' SEL_ENTIDADES is also the single entry of frm_Rel_Cadastros, so both screens
                ' lead to the same queries and calls.
                Case "frm_PesqEntidades"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES"

                Case "frm_PesqEntidades_Classificacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_CLASSIFICACAO"

                Case "frm_PesqEntidades_Grupos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_GRUPO"

                Case "frm_PesqEntidades_Tipos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_TIPO"

                Case "frm_PesqEstados"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_ESTADOS"

                Case "frm_PesqFilial"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS"

                Case "frm_PesqFilial_Receita_Crea"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_RECEITAS_CREA"

                Case "frm_PesqFilial_Serie_NF"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS_FILIAIS_SERIE_NOTAS"

                Case "frm_PesqFinanceiro_Baixa_Titulos_Baixa"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqFinanceiro_Boletos_Carteiras"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CARTEIRAS"

                Case "frm_PesqFinanceiro_Boletos_Comandos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_COMANDOS"

                Case "frm_PesqFinanceiro_Boletos_Convenios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_CONVENIOS"

                Case "frm_PesqFinanceiro_Boletos_Especies"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_BOLETOS_ESPECIES"

                Case "frm_PesqFinanceiro_Boletos_Instrucoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqFinanceiro_Boletos_Operacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqFinanceiro_Cheques_Emitidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_EMITIDOS"

                Case "frm_PesqFinanceiro_Cheques_Recebidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CHEQUES_RECEBIDOS"

                Case "frm_PesqFinanceiro_Conta_Corrente"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE"

                Case "frm_PesqFinanceiro_Conta_Corrente_Bacen"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_BACEN"

                Case "frm_PesqFinanceiro_Conta_Corrente_Tipos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TIPOS"

                Case "frm_PesqFinanceiro_Conta_Corrente_Transferencias"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"

                Case "frm_PesqFinanceiro_Lancamentos_Diarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"

                Case "frm_PesqFinanceiro_Moedas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_MOEDAS"

                Case "frm_PesqFinanceiro_Portador"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_PORTADOR"

                Case "frm_PesqFinanceiro_Projecoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_PROJECOES"

                Case "frm_PesqFinanceiro_Recibo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_RECIBO"

                Case "frm_PesqFinanceiro_Titulos_APagar"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_APAGAR"

                Case "frm_PesqFinanceiro_Titulos_AReceber"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_TITULOS_ARECEBER"

                Case "frm_PesqForma_Pagamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FINANCEIRO_FORMAS_PAGAMENTO"

                Case "frm_PesqFormularios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FORMULARIOS"

                Case "frm_PesqFormularios_Modulos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqFracionamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_FRACIONAMENTO_PRODUCAO"

                Case "frm_PesqFrete"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqImportar_Arquivos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_BIBLIOTECA_DOCUMENTOS"

                Case "frm_PesqImpostos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_IMPOSTOS"

                Case "frm_PesqImpostos_Retido"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqLaudo_Analise_Caracteristicas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_LAUDO_ANALISE_CARACTERISTICAS"

                Case "frm_PesqLotes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_LOTES"

                Case "frm_PesqLotes_Estoque"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONSULTA_ESTOQUE_KARDEX"

                Case "frm_PesqMateriais"
                    ' Two SEL_ names, bound 1. The dependency loop queries SEL_MATERIAIS and then
                    ' SEL_MATERIAIS_PESQUISA, and the final call gets Vetor_View =
                    ' {"SEL_MATERIAIS", "SEL_MATERIAIS_PESQUISA"} with Vetor_Tabela = {""}.
                    ReDim Vetor_Tabelas(1)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS"
                    Vetor_Tabelas(1) = "SEL_MATERIAIS_PESQUISA"

                Case "frm_PesqMateriais_Agrotoxicos_Cultura"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_AGROTOXICOS_CULTURAS"

                Case "frm_PesqMateriais_Classificacao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_CLASSIFICACAO"

                Case "frm_PesqMateriais_Genero"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_Grupo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_GRUPO"

                Case "frm_PesqMateriais_Historico_Markup"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_Historicos_Alteracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_HISTORICO_ALTERACOES"

                Case "frm_PesqMateriais_Marca"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_MARCA"

                Case "frm_PesqMateriais_Modelo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_MODELO"

                Case "frm_PesqMateriais_Reducao_Base_Calculo_ICMS"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_REDUCOES_BASE_CALCULO_ICMS"

                Case "frm_PesqMateriais_SitTributaria"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_SitTributaria_IPI"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_SitTributaria_PIS_COFINS"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_SubGrupo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_SUBGRUPO"

                Case "frm_PesqMateriais_Tipo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqMateriais_Unidade"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS_UNIDADE"

                Case "frm_PesqMensagem"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MENSAGENS"

                Case "frm_PesqNFe"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqNFE_Inutilizacoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NFE_INUTILIZADAS"

                Case "frm_PesqNotaFiscal_Entrada"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA"

                Case "frm_PesqNotaFiscal_Entrada_Itens_Numero_Serie"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS_NUMEROS_SERIE"

                Case "frm_PesqNotas_Faturamento"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_FATURAMENTO"

                Case "frm_PesqOrcamentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORCAMENTOS"

                Case "frm_PesqOrdem_Producao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_PRODUCAO"

                Case "frm_PesqOrdem_Servico"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ORDEM_SERVICO"

                Case "frm_PesqOrigem"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_ORIGENS"

                Case "frm_PesqOutras_Notas"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_NOTAS_EMITIDAS"

                Case "frm_PesqPais"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENDERECO_PAIS"

                Case "frm_PesqPDV_Configuracoes"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_CONFIGURACOES"

                Case "frm_PesqPDV_Impressoras"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_IMPRESSORAS"

                Case "frm_PesqPDV_Impressoras_Modelo"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqPedidos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PEDIDOS"

                Case "frm_PesqPrazo_Entrega"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PRAZO_ENTREGA"

                Case "frm_PesqPreVenda"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_PDV_PRE_VENDA"

                Case "frm_PesqRegiao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REGIAO"

                Case "frm_PesqRequisicao"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_REQUISICAO"

                Case "frm_PesqServicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_MATERIAIS"

                Case "frm_PesqServicos_Lista_Servicos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqSintegra"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqStatus"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqStatus_Global"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = ""

                Case "frm_PesqTabela_Contabil"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_CONTABIL_TABELA_CONTABIL"

                Case "frm_PesqTabela_Preco"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TABELA_PRECOS"

                Case "frm_PesqTabela_Precos_Itens"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TABELA_PRECOS_ITENS"

                Case "frm_PesqTipo_Documentos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_TIPO_DOCUMENTOS"

                Case "frm_PesqTransportador_Veiculos"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES_VEICULOS"

                Case "frm_PesqUsuarios"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_USUARIOS"

                Case "frm_Rel_Cadastros"
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_ENTIDADES"

                Case "frm_Rel_Compras"
                    ' Routing looks only at the first four characters, so SRE_TMP_COMPRAS and
                    ' SRE_TMP_OUTRAS_ENTRADAS go to Vetor_View with the SRE_REL_ names even though
                    ' TMP appears in their names. All four end in Vetor_View, upper bound 3, and
                    ' Vetor_Tabela stays {""}.
                    ReDim Vetor_Tabelas(3)
                    Vetor_Tabelas(0) = "SRE_REL_COMPRAS"
                    Vetor_Tabelas(1) = "SRE_TMP_COMPRAS"
                    Vetor_Tabelas(2) = "SRE_REL_OUTRAS_ENTRADAS"
                    Vetor_Tabelas(3) = "SRE_TMP_OUTRAS_ENTRADAS"

                Case "frm_Rel_Contabil"
                    ' Ten names, bound 9. Nine start with SRE_ and TMP_CUSTOS comes last, so the
                    ' final call has Vetor_View with upper bound 8 and Vetor_Tabela =
                    ' {"TMP_CUSTOS"}. Each array keeps the relative order of the list, not the
                    ' indexes used here.
                    ReDim Vetor_Tabelas(9)
                    Vetor_Tabelas(0) = "SRE_TMP_BALANCETE"
                    Vetor_Tabelas(1) = "SRE_CUSTOS_COMPRAS_NOTAFISCAL_ENTRADA"
                    Vetor_Tabelas(2) = "SRE_CUSTOS_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(3) = "SRE_CUSTOS_COMPRAS_TITULOS_APAGAR"
                    Vetor_Tabelas(4) = "SRE_CUSTOS_TITULOS_ARECEBER"
                    Vetor_Tabelas(5) = "SRE_CUSTOS_LANCAMENTOS_DIARIOS_SAIDA"
                    Vetor_Tabelas(6) = "SRE_CUSTOS_LANCAMENTOS_DIARIOS_ENTRADA"
                    Vetor_Tabelas(7) = "SRE_CUSTOS_TRANSFERENCIAS"
                    Vetor_Tabelas(8) = "SRE_BALANCETE"
                    Vetor_Tabelas(9) = "TMP_CUSTOS"

                Case "frm_Rel_Faturamento"
                    ' Twelve names, bound 11. Indexes 0 to 10 all begin with SRE_, the SRE_TMP_
                    ' ones included, and TMP_HISTORICO_FATURAMENTO is the only TMP_ entry, so
                    ' Vetor_View ends with upper bound 10 and Vetor_Tabela with upper bound 0.
                    ReDim Vetor_Tabelas(11)
                    Vetor_Tabelas(0) = "SRE_TMP_FATURAMENTO"
                    Vetor_Tabelas(1) = "SRE_TMP_FATURAMENTO_COMISSOES"
                    Vetor_Tabelas(2) = "SRE_TMP_ORDEM_SERVICO"
                    Vetor_Tabelas(3) = "SRE_TMP_PEDIDOS"
                    Vetor_Tabelas(4) = "SRE_REL_FATURAMENTO"
                    Vetor_Tabelas(5) = "SRE_REL_FATURAMENTO_PDV"
                    Vetor_Tabelas(6) = "SRE_REL_FATURAMENTO_SERVICOS"
                    Vetor_Tabelas(7) = "SRE_REL_ORCAMENTOS"
                    Vetor_Tabelas(8) = "SRE_REL_ORDEM_SERVICO_ITENS"
                    Vetor_Tabelas(9) = "SRE_REL_ORDEM_SERVICO_SERVICOS"
                    Vetor_Tabelas(10) = "SRE_REL_PEDIDOS"
                    Vetor_Tabelas(11) = "TMP_HISTORICO_FATURAMENTO"

                Case "frm_Rel_Financeiro"
                    ' Twenty-nine names, bound 28. Three are TMP_ (indexes 3, 27 and 28) and
                    ' twenty-six are SRE_, so the final call has Vetor_Tabela with upper bound 2
                    ' and Vetor_View with upper bound 25. Index 2 repeats index 0, 27 repeats 3
                    ' and 20 repeats 17; each repeat is queried again and fills its own slot, so
                    ' TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO appears twice in Vetor_Tabela.
                    ReDim Vetor_Tabelas(28)
                    Vetor_Tabelas(0) = "SRE_TMP_FINANCEIRO_CONTAS_ARECEBER"
                    Vetor_Tabelas(1) = "SRE_TMP_FINANCEIRO_TITULOS_ARECEBER_POSICAO"
                    Vetor_Tabelas(2) = "SRE_TMP_FINANCEIRO_CONTAS_ARECEBER"
                    Vetor_Tabelas(3) = "TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO"
                    Vetor_Tabelas(4) = "SRE_TMP_FINANCEIRO_EXTRATO_CONTA_CORRENTE"
                    Vetor_Tabelas(5) = "SRE_TMP_FINANCEIRO_CONTAS_APAGAR"
                    Vetor_Tabelas(6) = "SRE_TMP_FINANCEIRO_CONTAS_APAGAR_POSICAO"
                    Vetor_Tabelas(7) = "SRE_TMP_FINANCEIRO_PAGAMENTOS"
                    Vetor_Tabelas(8) = "SRE_TMP_FINANCEIRO_RECEBIMENTOS"
                    Vetor_Tabelas(9) = "SRE_TMP_FINANCEIRO_CHEQUES_EMITIDOS"
                    Vetor_Tabelas(10) = "SRE_TMP_FINANCEIRO_CHEQUES_RECEBIDOS"
                    Vetor_Tabelas(11) = "SRE_FINANCEIRO_CHEQUES_EMITIDOS"
                    Vetor_Tabelas(12) = "SRE_FINANCEIRO_CHEQUES_RECEBIDOS"
                    Vetor_Tabelas(13) = "SRE_FINANCEIRO_TITULOS_APAGAR"
                    Vetor_Tabelas(14) = "SRE_FINANCEIRO_TITULOS_APAGAR_POSICAO"
                    Vetor_Tabelas(15) = "SRE_FINANCEIRO_TITULOS_ARECEBER"
                    Vetor_Tabelas(16) = "SRE_FINANCEIRO_TITULOS_ARECEBER_POSICAO"
                    Vetor_Tabelas(17) = "SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER"
                    Vetor_Tabelas(18) = "SRE_FINANCEIRO_RECEBIMENTOS_TRANSFERENCIAS"
                    Vetor_Tabelas(19) = "SRE_FINANCEIRO_RECEBIMENTOS_LANCAMENTOS_DIARIOS"
                    Vetor_Tabelas(20) = "SRE_FINANCEIRO_RECEBIMENTOS_TITULOS_ARECEBER"
                    Vetor_Tabelas(21) = "SRE_FINANCEIRO_PAGAMENTOS_TITULOS_APAGAR"
                    Vetor_Tabelas(22) = "SRE_FINANCEIRO_PAGAMENTOS_TRANSFERENCIAS"
                    Vetor_Tabelas(23) = "SRE_FINANCEIRO_PAGAMENTOS_LANCAMENTOS_DIARIOS"
                    Vetor_Tabelas(24) = "SRE_FINANCEIRO_PAGAMENTOS_PROJECOES"
                    Vetor_Tabelas(25) = "SRE_FINANCEIRO_RECEBIMENTOS_PROJECOES"
                    Vetor_Tabelas(26) = "SRE_FINANCEIRO_PREVISAO_PEDIDOS"
                    Vetor_Tabelas(27) = "TMP_FINANCEIRO_FLUXO_CAIXA_PREVISTO"
                    Vetor_Tabelas(28) = "TMP_FINANCEIRO_PROJECOES"

                Case "frm_Rel_Fiscal"
                    ' Seven SRE_ names, bound 6. SRE_REL_FATURAMENTO, SRE_REL_FATURAMENTO_SERVICOS
                    ' and SRE_REL_FATURAMENTO_PDV also appear under frm_Rel_Faturamento, and
                    ' SRE_REL_OUTRAS_ENTRADAS and SRE_REL_COMPRAS under frm_Rel_Compras, so
                    ' renaming one of them means updating each list that holds it.
                    ReDim Vetor_Tabelas(6)
                    Vetor_Tabelas(0) = "SRE_TMP_REL_FISCAL"
                    Vetor_Tabelas(1) = "SRE_REL_FATURAMENTO"
                    Vetor_Tabelas(2) = "SRE_REL_FATURAMENTO_SERVICOS"
                    Vetor_Tabelas(3) = "SRE_REL_OUTRAS_SAIDAS"
                    Vetor_Tabelas(4) = "SRE_REL_FATURAMENTO_PDV"
                    Vetor_Tabelas(5) = "SRE_REL_OUTRAS_ENTRADAS"
                    Vetor_Tabelas(6) = "SRE_REL_COMPRAS"

                Case "frm_Rel_Materiais"
                    ' Sixteen names, bound 15. Indexes 0 to 12 start with SRE_ or SEL_ and go to
                    ' Vetor_View, upper bound 12; indexes 13 to 15 are TMP_ and go to
                    ' Vetor_Tabela, upper bound 2.
                    ReDim Vetor_Tabelas(15)
                    Vetor_Tabelas(0) = "SRE_TMP_MATERIAIS_ESTOQUE"
                    Vetor_Tabelas(1) = "SRE_TMP_MATERIAIS_FICHA_TECNICA"
                    Vetor_Tabelas(2) = "SRE_CONTROLE_ENTREGAS"
                    Vetor_Tabelas(3) = "SEL_MATERIAIS_ESTOQUE"
                    Vetor_Tabelas(4) = "SRE_KARDEX_COMPRAS_NOTAFISCAL_ENTRADA"
                    Vetor_Tabelas(5) = "SRE_KARDEX_NOTAS_EMITIDAS_ENTRADAS"
                    Vetor_Tabelas(6) = "SRE_KARDEX_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO"
                    Vetor_Tabelas(7) = "SRE_KARDEX_NOTAS_FATURAMENTO"
                    Vetor_Tabelas(8) = "SRE_KARDEX_NOTAS_EMITIDAS_SAIDAS"
                    Vetor_Tabelas(9) = "SRE_KARDEX_ORDEM_PRODUCAO_CONSUMO"
                    Vetor_Tabelas(10) = "SRE_KARDEX_REQUISICAO"
                    Vetor_Tabelas(11) = "SRE_KARDEX_PDV"
                    Vetor_Tabelas(12) = "SRE_MATERIAIS_FICHA_TECNICA"
                    Vetor_Tabelas(13) = "TMP_INVENTARIO"
                    Vetor_Tabelas(14) = "TMP_KARDEX"
                    Vetor_Tabelas(15) = "TMP_CONTROLE_ENTREGAS"

                Case "frm_Empresa_Selecao"
                    ' Three SEL_ names, bound 2. Each is also the sole entry of frm_Empresa,
                    ' frm_Filial and frm_NFe_Configuracoes respectively, so this screen sends to
                    ' Atualiza_Scripts in one run what those three send separately.
                    ReDim Vetor_Tabelas(2)
                    Vetor_Tabelas(0) = "SEL_EMPRESAS"
                    Vetor_Tabelas(1) = "SEL_EMPRESAS_FILIAIS"
                    Vetor_Tabelas(2) = "SEL_NFE_CONFIGURACOES"

                Case "frm_Login"
                    ' One SEL_ and two TBL_ names, bound 2. The final call gets Vetor_View =
                    ' {"SEL_USUARIOS"} and Vetor_Tabela = {"TBL_CONFIGURACOES_SERVER_APP",
                    ' "TBL_CONFIGURACOES_PERSONALIZACAO"}, in that order.
                    ReDim Vetor_Tabelas(2)
                    Vetor_Tabelas(0) = "SEL_USUARIOS"
                    Vetor_Tabelas(1) = "TBL_CONFIGURACOES_SERVER_APP"
                    Vetor_Tabelas(2) = "TBL_CONFIGURACOES_PERSONALIZACAO"

                Case "frm_Principal"
                    ' SEL_USUARIOS is also listed for frm_Usuarios, frm_PesqUsuarios and
                    ' frm_Login, so all four screens pass this view through the same dependency
                    ' query.
                    ReDim Vetor_Tabelas(0)
                    Vetor_Tabelas(0) = "SEL_USUARIOS"

            End Select

            ' The window is resized in code before any database work, so it has this size while
            ' the status messages below are shown, whatever size it had when opened.
            Me.Width = 397
            Me.Height = 239

            ' Made visible before the loops, which report their progress by setting
            ' st_Status.Text.
            Me.StatusStrip.Visible = True
            ' Conectar_Remoto runs before the first query. Every query below uses CnBanco_Limpa.
            Conectar_Remoto()

            ' One Recordset serves every catalog query. It is closed before each Open and again
            ' after each object, so at most one result set is held at a time and the same object
            ' is reused with a new SQL string on each pass.
            Dim Rst_Pesquisa As New ADODB.Recordset
            Dim Txt_SQL As String = ""
            ' Each counter has two roles: during a sizing pass it is the next ReDim bound, and
            ' once a pass ends it equals the number of names routed to its array.
            Dim Contador_Tabela As Long = 0
            Dim Contador_View As Long = 0

            ' Gives both arrays a single slot before the loop. They then exist even when no listed
            ' object has dependencies and Atualiza_Scripts is never called inside the loop.
            ReDim Vetor_Tabela(0)
            ReDim Vetor_View(0)

            ' Length is the upper bound plus one, so a list made with ReDim(n) gives n + 1
            ' iterations. Every entry is queried, including "" and the Nothing slot, each costing
            ' one round trip that returns no rows.
            For Vetor_I As Integer = 0 To Vetor_Tabelas.Length - 1

                ' The same text is written on every pass; it shows that the dependency stage is
                ' running, not which object is being read.
                Me.st_Status.Text = "Aguarde... Carregando Dependências da Tabela."
                ' DoEvents lets the status strip repaint during the blocking queries. It also lets
                ' other queued window events run in the middle of this loop.
                Application.DoEvents()

                With Rst_Pesquisa
                    .ActiveConnection = CnBanco_Limpa
                    ' A client-side cursor makes RecordCount report the real number of rows. A
                    ' server-side forward-only cursor reports -1, and the block below would never
                    ' run. It also allows the two MoveFirst calls over the same rows.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' An ADO recordset raises an error if it is opened while already open, so an
                    ' open one is closed before the next query.
                    If .State = ObjectStateEnum.adStateOpen Then .Close()

                    ' sys.sql_expression_dependencies lists only the objects named directly in the
                    ' definition of the given object, one level deep; references of those objects
                    ' are not followed. An empty name gives OBJECT_ID(N'') = NULL, which matches
                    ' no row.
                    Txt_SQL = "SELECT OBJECT_NAME(REFERENCING_ID) AS TBL_PRINCIPAL, REFERENCED_SERVER_NAME AS SERVER_NAME, REFERENCED_DATABASE_NAME AS DATABASE_NAME, REFERENCED_SCHEMA_NAME AS SCHEMA_NAME, REFERENCED_ENTITY_NAME AS TBL_REFERENCIADA" &
                        " FROM SYS.SQL_EXPRESSION_DEPENDENCIES WHERE REFERENCING_ID = OBJECT_ID(N'" & Vetor_Tabelas(Vetor_I) & "')"

                    ' OBJECT_ID with a one-part name resolves in the connection's current database
                    ' and default schema, so an object under another schema is not found and gives
                    ' no rows. The prefix tests below look only at TBL_REFERENCIADA, so a
                    ' reference to another database or server is routed like a local one when its
                    ' name has a matching prefix. The catalog records references by name, so a
                    ' referenced object that no longer exists still comes back. Abrir_RecordSet
                    ' receives this method's name and Me.Name with the SQL.
                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, Txt_SQL)
                    Txt_SQL = String.Empty

                    ' Objects with no recorded direct dependencies return no rows. Empty names
                    ' also return none. Atualiza_Scripts is not called for these here, and the
                    ' arrays keep what they last held until the next matching object or the reset
                    ' after the loop.
                    If .RecordCount > 0 Then
                        ' Cleared for each object. The sizing pass only ReDims an array when a row
                        ' of its kind exists. Without this reset, an object whose dependencies are
                        ' all SEL_ or SRE_ would hand Atualiza_Scripts the TBL_ and TMP_ names
                        ' left from the previous object.
                        ReDim Vetor_Tabela(0)
                        ReDim Vetor_View(0)

                        ' Slot 0 is set to "" rather than left as Nothing, so an array that gets
                        ' no row of its kind hands Atualiza_Scripts an empty string. When a row of
                        ' that kind does exist, the sizing pass ReDims the array again and this ""
                        ' is dropped with it.
                        Vetor_Tabela(0) = ""
                        Vetor_View(0) = ""
                        Contador_Tabela = 0
                        Contador_View = 0

                        ' The query has no ORDER BY, so rows come in whatever order the server
                        ' returns them. Both passes walk the same cursor in that same order, which
                        ' keeps the slots counted in the first pass aligned with the names written
                        ' in the second.
                        .MoveFirst()
                        Do While Not .EOF

                            ' Sizing pass only. ReDim without Preserve throws away what the array
                            ' held, so the arrays are grown here one slot per matching row and
                            ' filled in the second pass below. With three TBL_ or TMP_ rows the
                            ' array goes ReDim(0), ReDim(1), ReDim(2) and ends with upper bound 2,
                            ' that is three empty slots.
                            If Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TBL_" Or Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TMP_" Then
                                ' Example with hypothetical rows TBL_A, SEL_B, TMP_C and X_D:
                                ' TBL_A does ReDim Vetor_Tabela(0), SEL_B does ReDim
                                ' Vetor_View(0), TMP_C does ReDim Vetor_Tabela(1), and X_D matches
                                ' neither test. The counters end at 2 and 1, equal to the slot
                                ' counts of the two arrays.
                                ReDim Vetor_Tabela(Contador_Tabela)
                                Contador_Tabela += 1
                            ElseIf Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SEL_" Or Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SRE_" Then
                                ReDim Vetor_View(Contador_View)
                                Contador_View += 1
                            End If

                            ' MoveNext has to stay inside the loop; without it EOF never becomes
                            ' true and the loop never ends. The same holds for the fill loop
                            ' below.
                            .MoveNext()
                        Loop

                        ' Counters go back to 0 so each name lands at the same index its row was
                        ' counted for in the sizing pass.
                        Contador_Tabela = 0
                        Contador_View = 0

                        ' This second pass over the same rows depends on the scrollable
                        ' client-side cursor chosen above.
                        .MoveFirst()
                        Do While Not .EOF

                            ' Names are routed by their first four characters: TBL_ and TMP_ go to
                            ' Vetor_Tabela, SEL_ and SRE_ go to Vetor_View. A name with any other
                            ' prefix, or shorter than four characters, goes to neither and is
                            ' dropped. These tests must stay identical to the ones in the sizing
                            ' pass, or the fill indexes past the slots counted there.
                            If Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TBL_" Or Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "TMP_" Then
                                ' The query has no DISTINCT, so if the catalog returns the same
                                ' referenced name on more than one row, each of those rows takes
                                ' its own slot and the name reaches Atualiza_Scripts more than
                                ' once in the same call.
                                Vetor_Tabela(Contador_Tabela) = .Fields("TBL_REFERENCIADA").Value
                                Contador_Tabela += 1
                            ElseIf Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SEL_" Or Mid(.Fields("TBL_REFERENCIADA").Value, 1, 4) = "SRE_" Then
                                Vetor_View(Contador_View) = .Fields("TBL_REFERENCIADA").Value
                                Contador_View += 1
                            End If

                            .MoveNext()
                        Loop

                        ' Called once for every listed object that has dependencies, with only
                        ' that object's direct dependencies in the arrays. The listed objects
                        ' themselves reach Atualiza_Scripts later, in the final call after the
                        ' loop, so all their dependencies are handled first. Atualiza_Scripts
                        ' takes no arguments, so Vetor_Tabela and Vetor_View must hold the
                        ' intended names at the moment it is called.
                        Atualiza_Scripts()
                    End If

                    ' Closed after each object so the state check at the top of the next pass
                    ' finds it closed, and so no result set is left open once the loop ends.
                    If .State = ObjectStateEnum.adStateOpen Then .Close()
                End With

            Next

            ' Releases the recordset. It was already closed at the end of each pass through the
            ' loop.
            Rst_Pesquisa = Nothing

            ' Reset before the final pass. When none of the listed names is a TBL_ or TMP_ name,
            ' Vetor_Tabela stays a single empty string, and the same holds for Vetor_View. For
            ' frm_Clientes the final call gets Vetor_View = {"SEL_CLIENTES"} and Vetor_Tabela =
            ' {""}.
            ReDim Vetor_Tabela(0)
            ReDim Vetor_View(0)

            Vetor_Tabela(0) = ""
            Vetor_View(0) = ""

            ' Counters restart at 0 because the fill pass of the last object with dependencies
            ' left them at that object's counts; sizing from those values would give the arrays
            ' too many slots and shift every name.
            Contador_Tabela = 0
            Contador_View = 0

            ' Second status text, marking the move from dependencies to the listed objects; the
            ' DoEvents after it lets the label repaint before the loops below and the final
            ' Atualiza_Scripts call.
            Me.st_Status.Text = "Aguarde... Carregando Tabelas do Módulo."
            Application.DoEvents()

            ' Repeats are not removed anywhere in this method. A name listed twice for a screen
            ' takes two slots here and reaches Atualiza_Scripts twice in the final call.
            For Vetor_I As Integer = 0 To Vetor_Tabelas.Length - 1

                ' Same two-pass sizing as for the dependencies, now over the listed names
                ' themselves. For frm_Financeiro_Boletos (TMP_BOLETOS,
                ' TBL_FINANCEIRO_BOLETOS_CONVENIOS and two SRE_ names) both arrays end with upper
                ' bound 1, two slots each.
                If Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "TBL_" Or Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "TMP_" Then

                    ' Traced for frm_Login: SEL_USUARIOS does ReDim Vetor_View(0), then the two
                    ' TBL_ names do ReDim Vetor_Tabela(0) and ReDim Vetor_Tabela(1). The counters
                    ' end at 1 for views and 2 for tables.
                    ReDim Vetor_Tabela(Contador_Tabela)
                    Contador_Tabela += 1

                ElseIf Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "SEL_" Or Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "SRE_" Then

                    ReDim Vetor_View(Contador_View)
                    Contador_View += 1

                End If

            Next

            ' Reset between sizing and filling, as in the dependency pass, so the fill writes
            ' indexes 0 to count minus 1 of each array.
            Contador_Tabela = 0
            Contador_View = 0
            ' Fill pass. Its prefix tests must match the sizing loop above, or an index past the
            ' counted slots throws and the routine ends in the Catch.
            For Vetor_I As Integer = 0 To Vetor_Tabelas.Length - 1

                If Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "TBL_" Or Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "TMP_" Then

                    ' Continuing frm_Login: Vetor_View(0) gets SEL_USUARIOS, and Vetor_Tabela(0)
                    ' and Vetor_Tabela(1) get the two TBL_ names, one slot for each of the three
                    ' ReDims in the sizing loop.
                    Vetor_Tabela(Contador_Tabela) = Vetor_Tabelas(Vetor_I)
                    Contador_Tabela += 1

                ElseIf Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "SEL_" Or Mid(Vetor_Tabelas(Vetor_I), 1, 4) = "SRE_" Then

                    Vetor_View(Contador_View) = Vetor_Tabelas(Vetor_I)
                    Contador_View += 1

                End If

            Next

            ' Final call, with the listed objects themselves. It runs even when every listed name
            ' was empty or unknown. In that case both arrays hold a single empty string.
            Atualiza_Scripts()

            ' Shown whenever no exception was raised, including when no name was processed at all.
            ' The text tells the user to contact the administrator if the problem remains.
            MsgBox("COMANDO EXECUTADO COM SUCESSO!" & vbNewLine & vbNewLine & "Se o Procedimento não Solucionou o Problema, entre em Contato com o [Administrador do Sistema].", MsgBoxStyle.Information, My.Application.Info.Title)
            ' Runs only after the user dismisses the message box, since MsgBox is modal.
            Me.Close()

        Catch ex As Exception

            ' Any exception ends here, including an index outside one of the ReDim bounds above.
            ' The success message and Me.Close are then skipped and the form stays open.
            ' MethodBase.GetCurrentMethod().Name gives "Carrega_Vetor_Correcoes".
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)

        End Try

    End Sub

#End Region

End Class
