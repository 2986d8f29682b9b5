' Sets up one shared search window for whichever screen opened it, the first time it is shown. The
' handler reads a caller key from the shared Variaveis state, falling back to frm_Nome when the
' key is empty. One large Select Case maps that key to a window title, a label for the DS_NOME
' grid column and one or two search-field items appended to cmb_Campos. One caller also gets an
' extra freight column built in code. Only after that setup does it restore the saved field and
' method selections from Variaveis, because those indexes count the items just appended. Any
' exception goes to Procedures.Trata_Erros and is not passed on.
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown fires only the first time a form instance is displayed. The appended combo items and
    ''' the extra column are therefore added once per instance, and showing the same instance again
    ''' does not duplicate them.
    ''' </summary>
    Private Sub frm_PesqPadrao_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' The whole setup sits in one Try, so a failure at any step skips every later step,
        ' including both restores, and the window is still displayed. The order of the steps below
        ' decides how much of the setup survives a failure.
        Try
            ' These calls run before the caller-specific setup. The title, header and field items
            ' set in the branches below are applied after whatever these calls do, so the branches
            ' take precedence for those.
            Carrega_Imagens()
            ' This helper receives the form and its Nav_Bar. If it throws, control goes straight
            ' to the Catch, so the caller-key fallback, the branch setup and both index restores
            ' never run.
            Procedures.Dicas_BarraMenu(Me, Nav_Bar)
            ' This runs before frm_Chamou is examined, so the fallback below has not been applied
            ' yet and frm_Chamou may still be empty while it runs. An exception here also skips
            ' all caller-specific setup.
            Procedures.Carrega_Configuracoes_Formulario(Me)

            ' In Visual Basic, Nothing compares equal to "", so an unset caller key also falls
            ' back to frm_Nome. The fallback is written back to the shared Variaveis field, so it
            ' stays set after this window closes and anything reading frm_Chamou later sees it
            ' too.
            If Variaveis.frm_Chamou = "" Then
                ' For example, if frm_Chamou is "" and frm_Nome is "frm_Rotas_Rotas", frm_Chamou
                ' becomes "frm_Rotas_Rotas" and the route branch runs. If frm_Chamou already holds
                ' any non-empty text, frm_Nome is never consulted. If frm_Nome is also empty or
                ' Nothing, the key matches no Case and no branch setup happens.
                Variaveis.frm_Chamou = Variaveis.frm_Nome
            End If

            ' Select Case uses the first branch that lists a key, so a key added to a later branch
            ' that an earlier branch already lists never reaches it. A key found in no branch
            ' leaves the designer's title and DS_NOME header as they are and appends no field. The
            ' restore at the end then only has whatever items the designer supplied.
            Select Case Variaveis.frm_Chamou
                ' Each branch sets the window title, relabels the DS_NOME column and appends the
                ' searchable field item for that kind of record. Every key listed on a Case line
                ' shares that setup.
                Case "frm_Financeiro_Cheques_Linhas_Linha",
                     "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha",
                     "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    ' This is the only write to Me.Text in the handler for these callers. It
                    ' replaces whatever title the designer or the setup calls above gave the
                    ' window.
                    Me.Text = "Pesquisa Linhas de Cheque"
                    ' Columns("DS_NOME") returns Nothing when no column has that Name, so setting
                    ' HeaderText then throws NullReferenceException. Every branch depends on that
                    ' column existing. If it fails, the field item is not appended and neither
                    ' saved selection is restored.
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Linha de Cheque"
                    ' Items.Add appends after any items already in cmb_Campos, so LINHA's index
                    ' equals the designer's item count. With two designer items, LINHA is index 2,
                    ' and Variaveis.Codigo_Campo must hold 2 for the restore below to select it.
                    cmb_Campos.Items.Add("LINHA")

                ' Payment-term lookups from many screens share this setup. A screen whose exact
                ' key is not listed here falls through every branch and gets no title, header or
                ' field item for payment terms.
                Case "frm_Forma_Pagamento_FrPagto",
                     "frm_Orcamentos_Balcao_FrPagto",
                     "frm_Contratos_Gestao_Gerar_Nota_Fiscal_FrPagto",
                     "frm_Materiais_Forma_Pagamento_Autorizada_FrPagto",
                     "frm_Ordem_Servico_Agrupamento_FrPagto",
                     "frm_Ordem_Servico_Agrupamento_FrPagto_OS",
                     "frm_PDV_Configuracoes_FrPagto",
                     "frm_Rel_Materiais_FrPagto",
                     "frm_Financeiro_Agrupamento_Fatura_FrPagto_Boleto",
                     "frm_Financeiro_GNRE_FrPagto",
                     "frm_Financeiro_Impressao_Coletiva_Duplicata_FrPagto",
                     "frm_Tabela_Precos_Manutencao_FrPagto",
                     "frm_Materiais_Promocao_Agrupamento_FrPagto",
                     "frm_NotaFiscal_Entrada_FrPagto",
                     "frm_Pre_Calculo_Importacao_FrPagto",
                     "frm_Notas_Faturamento_FrPagto",
                     "frm_Financeiro_Titulos_APagar_FrPagto",
                     "frm_Financeiro_Titulos_AReceber_FrPagto",
                     "frm_Entidades_Condicoes_Especiais_FrPagto",
                     "frm_Orcamentos_FrPagto",
                     "frm_Outras_Notas_FrPagto",
                     "frm_Financeiro_Manutencao_FrPagto",
                     "frm_Filial_Configuracoes_Importar_Folha_Pagamento_FrPagto",
                     "frm_Compras_Ordem_Compra_FrPagto",
                     "frm_Compras_Cotacao_FrPagto",
                     "frm_Clientes_FrPagto",
                     "frm_CTe_FrPagto",
                     "frm_Pedidos_Rapido_FrPagto",
                     "frm_Rel_Compras_FrPagto",
                     "frm_Pedidos_FrPagto",
                     "frm_Pedidos_Balcao_FrPagto",
                     "frm_Financeiro_Projecoes_FrPagto",
                     "frm_Ordem_Servico_FrPagto",
                     "frm_Fornecedor_FrPagto",
                     "frm_Pre_Venda_FrPagto",
                     "frm_Importar_Lancamentos_FrPagto",
                     "frm_Financeiro_Baixa_Titulos_FrPagto",
                     "frm_Importar_NFe_NotaFiscal_Entrada_FrPagto",
                     "frm_Importar_NFe_Outras_Notas_FrPagto",
                     "frm_Pedidos_Impressao_Coletiva_FrPagto",
                     "frm_Pedidos_Configuracoes_FrPagto",
                     "frm_Financeiro_Boletos_Impressao_Coletiva_FrPagto",
                     "frm_Rel_Faturamento_FrPagto",
                     "frm_Rel_Financeiro_FrPagto",
                     "frm_Rel_Contabil_FrPagto",
                     "frm_Rel_Fiscal_FrPagto",
                     "frm_Rel_CTE_FrPagto",
                     "frm_Tipo_Documentos_FrPagto",
                     "frm_Tabela_Precos_Itens_FrPagto",
                     "frm_Entidades_Forma_Pagamento_Autorizada_FrPagto",
                     "frm_Financeiro_Configuracoes_FrPagto",
                     "frm_Financeiro_Agrupamento_Fatura_FrPagto",
                     "frm_Pedidos_Faturamento_Agrupado_FrPagto",
                     "frm_Materiais_Promocao_FrPagto",
                     "frm_Financeiro_Baixa_Titulos_Baixa_FrPagto"
                    ' Keys must match character for character (case included under the default
                    ' Option Compare Binary).
                    ' "frm_Filial_Configuracoes_Importar_Folha_Pagamento_FrPagto" lands here, the
                    ' same name without the suffix lands in the payroll-import branch, and the
                    ' "_Carteira" and "_Historicos" variants land in their own branches.
                    Me.Text = "Pesquisa Formas de Pagamento"
                    ' Columns("DS_NOME") finds the column by its Name, not by its header text.
                    ' Relabelling it here does not change the key that later lookups use.
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Forma de Pagamento"
                    ' Every branch except the user branch appends exactly one item. For these
                    ' callers, valid saved field indexes therefore run from -1 up to the
                    ' designer's item count.
                    cmb_Campos.Items.Add("FORMA DE PAGAMENTO")

                ' All three keys share one title, including the materials caller. The window text
                ' is the same whichever of the three opened it.
                Case "frm_Laudo_Analise_Caracteristicas_Caracteristicas",
                     "frm_Laudo_Analise_Caracteristicas_Quimicas_Caracteristicas",
                     "frm_Materiais_Caracteristicas_Caracteristicas"
                    Me.Text = "Pesquisa Característica Químicas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Característica"
                    ' This item is spelled with accents. The materials classification branch
                    ' further down appends its item without them, so the two lists differ in text
                    ' even where titles match.
                    cmb_Campos.Items.Add("CARACTERÍSTICA")

                ' Each freight key ends in "_Frete". Only the exact strings listed here select
                ' this branch, so a caller with a different suffix gets none of this setup.
                Case "frm_Frete_Frete",
                     "frm_NFCe_Transmitir_Frete",
                     "frm_Orcamentos_Balcao_Frete",
                     "frm_Contratos_Gestao_Gerar_Nota_Fiscal_Frete",
                     "frm_Rel_Faturamento_Frete",
                     "frm_Orcamentos_Frete",
                     "frm_NotaFiscal_Entrada_Frete",
                     "frm_Notas_Faturamento_Frete",
                     "frm_Outras_Notas_Frete",
                     "frm_Ordem_Servico_Frete",
                     "frm_Importar_Lancamentos_Frete",
                     "frm_Clientes_Frete",
                     "frm_Pedidos_Frete",
                     "frm_Pedidos_Balcao_Frete",
                     "frm_Compras_Ordem_Compra_Frete",
                     "frm_Compras_Cotacao_Frete",
                     "frm_Pedidos_Configuracoes_Frete",
                     "frm_Pedidos_Rapido_Frete",
                     "frm_Pedidos_Faturamento_Agrupado_Frete"
                    Me.Text = "Pesquisa Fretes"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Frete"
                    cmb_Campos.Items.Add("FRETE")

                ' "TIPO" is also appended by the materials-type, packaging-type and
                ' attendance-type branches. For those callers, the appended item text alone does
                ' not show which kind of record is being searched; the title does.
                Case "frm_Entidades_Tipos_Tipos",
                     "frm_Contatos_Tipos",
                     "frm_Rel_Faturamento_Tipos",
                     "frm_Rel_Financeiro_Tipos",
                     "frm_Clientes_Tipos",
                     "frm_Rel_Cadastros_Tipos",
                     "frm_Fornecedor_Tipos"
                    Me.Text = "Pesquisa Tipos de Entidades"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tipo"
                    cmb_Campos.Items.Add("TIPO")

                ' Entity groups serve client, supplier, financial and report screens. All of them
                ' end up with the same title, the "Grupo" header and one GRUPO item.
                Case "frm_Entidades_Grupos_Grupos",
                     "frm_Clientes_Grupos",
                     "frm_Fornecedor_Grupos",
                     "frm_Financeiro_Baixa_Titulos_Grupos",
                     "frm_Financeiro_Conciliacao_Grupos",
                     "frm_Financeiro_Conciliacao_Extrato_Manual_Grupos",
                     "frm_Financeiro_Manutencao_Grupos",
                     "frm_Rel_Financeiro_Grupos",
                     "frm_Rel_Faturamento_Grupos",
                     "frm_Rel_Compras_Grupos",
                     "frm_Pedidos_Faturamento_Agrupado_Grupos"
                    Me.Text = "Pesquisa Grupo de Entidades"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Grupo"
                    cmb_Campos.Items.Add("GRUPO")

                ' This branch and the materials classification branch set the same title and
                ' header. The caller key decides which one runs, and the appended item text
                ' differs only in its accents.
                Case "frm_Entidades_Classificacao_Classificacao",
                     "frm_Contatos_Classificacao",
                     "frm_Fornecedor_Classificacao",
                     "frm_Grade_Tributaria_Itens_Classificacao",
                     "frm_Tabela_Precos_Manutencao_Classificacao",
                     "frm_Materiais_Promocao_Agrupamento_Classificacao",
                     "frm_Clientes_Classificacao"
                    Me.Text = "Pesquisa Classificação"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Classificação"
                    cmb_Campos.Items.Add("CLASSIFICAÇÃO")

                ' "frm_Materiais_Marca" and "frm_Materiais_Marca_Marca" are separate keys and both
                ' are listed. The longer name does not match the shorter by prefix, so each key
                ' had to be listed on its own.
                Case "frm_Materiais_Marca_Marca",
                     "frm_Rel_Compras_Marca",
                     "frm_Tabela_Precos_Manutencao_Marca",
                     "frm_Materiais_Promocao_Agrupamento_Marca",
                     "frm_Materiais_Marca",
                     "frm_Ordem_Servico_Marca",
                     "frm_Materiais_Etiquetas_Marca",
                     "frm_Rel_Materiais_Marca",
                     "frm_Materiais_Manutencao_Marca",
                     "frm_Rel_Faturamento_Marca",
                     "frm_Ordem_Servico_Produtos_Marca",
                     "frm_Exportar_Outros_Marca",
                     "frm_Consulta_Estoque_Marca",
                     "frm_Ordem_Servico_Equipamentos_Marca"
                    Me.Text = "Pesquisa Marcas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Marca"
                    cmb_Campos.Items.Add("MARCA")

                ' Both module keys share this setup. A key such as "frm_Formularios" alone would
                ' match neither of them and fall through every branch.
                Case "frm_Formularios_Modulos_Modulos",
                     "frm_Formularios_Modulos"
                    Me.Text = "Pesquisa Módulos"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Módulo"
                    cmb_Campos.Items.Add("MÓDULO")

                ' This branch differs from the entity classification branch only in its caller
                ' keys and in the unaccented "CLASSIFICACAO" item. Code comparing the combo text
                ' to a literal would see different strings for the two.
                Case "frm_Materiais_Classificacao_Classificacao",
                     "frm_Materiais_Classificacao",
                     "frm_Materiais_Etiquetas_Classificacao",
                     "frm_Materiais_Manutencao_Classificacao",
                     "frm_Rel_Materiais_Classificacao"
                    Me.Text = "Pesquisa Classificação"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Classificação"
                    cmb_Campos.Items.Add("CLASSIFICACAO")

                ' Forms of materials get a plain "Forma" header. This is separate from the
                ' payment-form branch, whose keys end in "_FrPagto".
                Case "frm_Materiais_Formas_Formas",
                     "frm_Materiais_Formas"
                    Me.Text = "Pesquisa Formas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Forma"
                    cmb_Campos.Items.Add("FORMA")

                ' One key here begins with "txt_" rather than "frm_". Select Case compares any
                ' text the same way, so that exact value in frm_Chamou still selects this branch.
                Case "frm_Materiais_Formas_Dispositivo_Peso_Dispositivo_Peso",
                     "txt_Dispostivo_Dispositivo_Peso"
                    Me.Text = "Pesquisa Dispositivos de Peso para Formas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Dispositivo"
                    cmb_Campos.Items.Add("DISPOSITIVO")

                ' Job-function lookups come from two callers. Both get the accented FUNÇÃO item as
                ' the only appended field.
                Case "frm_Funcao_Funcao",
                     "frm_Entidades_Funcionario_Salarios_Funcao"
                    Me.Text = "Pesquisa de Funções"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Função"
                    cmb_Campos.Items.Add("FUNÇÃO")

                ' Materials and services gender callers share one branch. The appended item is the
                ' accented GÊNERO.
                Case "frm_Materiais_Genero_Genero",
                     "frm_Materiais_Genero",
                     "frm_Servicos_Genero"
                    Me.Text = "Pesquisa Gêneros"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Gênero"
                    cmb_Campos.Items.Add("GÊNERO")

                ' "MODELO" and the "Modelo" header are also set by the PDV printer model branch.
                ' The title is the only visible difference between the two lookups.
                Case "frm_Materiais_Modelo_Modelo",
                     "frm_Ordem_Servico_Modelo",
                     "frm_Ordem_Servico_Produtos_Modelo",
                     "frm_Ordem_Servico_Equipamentos_Modelo"
                    Me.Text = "Pesquisa Modelos"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Modelo"
                    cmb_Campos.Items.Add("MODELO")

                ' Measure callers get one MEDIDA item appended after the designer's items.
                Case "frm_Materiais_Medidas_Medidas",
                     "frm_Materiais_Medidas"
                    Me.Text = "Pesquisa Medidas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Medida"
                    cmb_Campos.Items.Add("MEDIDA")

                Case "frm_Materiais_SitTributaria_IPI_IPI",
                     "frm_CME_SitTributaria_IPI_Entrada_IPI",
                     "frm_CME_SitTributaria_IPI_Saida_IPI"
                    ' The IPI branch and the PIS / COFINS branch below set the same header and
                    ' append the same field text; only the window title tells them apart.
                    Me.Text = "Pesquisa Situação Tributária IPI"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Situação Tributária"
                    cmb_Campos.Items.Add("SIT. TRIBUTÁRIA")

                Case "frm_Materiais_SitTributaria_PIS_COFINS_PIS_COFINS",
                     "frm_CME_SitTributaria_PIS_COFINS_Entrada_PIS_COFINS",
                     "frm_CME_SitTributaria_PIS_COFINS_Saida_PIS_COFINS"
                    Me.Text = "Pesquisa Situação Tributária PIS / COFINS"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Situação Tributária"
                    cmb_Campos.Items.Add("SIT. TRIBUTÁRIA")

                ' This materials-type branch is distinct from the entity-type branch above. Both
                ' set the "Tipo" header and append "TIPO" and differ only in the title.
                Case "frm_Materiais_Tipos_Tipos",
                     "frm_Rel_Materiais_Tipos",
                     "frm_Tabela_Precos_Manutencao_Tipos",
                     "frm_Materiais_Tipos",
                     "frm_Servicos_Tipos"
                    Me.Text = "Pesquisa Tipos"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tipo"
                    cmb_Campos.Items.Add("TIPO")

                ' The two "_Mensagem_SPED" keys are listed separately from their plain "_Mensagem"
                ' counterparts. Each exact name must appear here to reach this setup.
                Case "frm_Mensagem_Mensagem",
                     "frm_NotaFiscal_Entrada_Mensagem",
                     "frm_PesqCME_Mensagens_Mensagem",
                     "frm_Notas_Faturamento_Mensagem",
                     "frm_Outras_Notas_Mensagem",
                     "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Mensagem",
                     "frm_Notas_Faturamento_Mensagem_SPED",
                     "frm_Outras_Notas_Mensagem_SPED"
                    Me.Text = "Pesquisa Mensagens"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Mensagem"
                    cmb_Campos.Items.Add("MENSAGEM")

                ' Origin lookups from client, supplier, carrier and salesperson screens all share
                ' one title, header and ORIGEM item.
                Case "frm_Origem_Origem",
                     "frm_Clientes_Origem",
                     "frm_Fornecedor_Origem",
                     "frm_Transportador_Origem",
                     "frm_Vendedor_Origem"
                    Me.Text = "Pesquisa Origem"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Origem"
                    cmb_Campos.Items.Add("ORIGEM")

                ' This branch repeats the model branch's header and item text. For PDV printer
                ' callers the window title is what tells them apart.
                Case "frm_PDV_Impressoras_Modelo_Impressoras_Modelo",
                     "frm_PDV_Impressoras_Impressoras_Modelo"
                    Me.Text = "Pesquisa Modelos Impressoras PDV"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Modelo"
                    cmb_Campos.Items.Add("MODELO")

                ' Route lookups from load-assembly screens share this branch with the route screen
                ' itself.
                Case "frm_Rotas_Rotas",
                     "frm_Montagem_Cargas_Rotas",
                     "frm_Montagem_Cargas_Detalhamento_Rotas"
                    Me.Text = "Pesquisa Rotas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Rota"
                    cmb_Campos.Items.Add("ROTA")

                ' Region callers include two report screens. All of them get the accented REGIÃO
                ' item.
                Case "frm_Regiao_Regiao",
                     "frm_Clientes_Regiao",
                     "frm_Fornecedor_Regiao",
                     "frm_Transportador_Regiao",
                     "frm_Vendedor_Regiao",
                     "frm_Rel_Faturamento_Regiao",
                     "frm_Rel_Financeiro_Regiao"
                    Me.Text = "Pesquisa Regiões"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Região"
                    cmb_Campos.Items.Add("REGIÃO")

                ' Currency lookups reach this branch from many financial, sales and purchasing
                ' screens. Each key ends in "_Moeda" and is matched in full.
                Case "frm_Financeiro_Moedas_Moeda",
                     "frm_Financeiro_Configuracoes_Moeda",
                     "frm_Rel_Financeiro_Moeda",
                     "frm_Financeiro_Baixa_Titulos_Baixa_Moeda",
                     "frm_Financeiro_Baixa_Titulos_Contas_AReceber_Moeda",
                     "frm_Financeiro_Baixa_Titulos_Contas_APagar_Moeda",
                     "frm_Pedidos_Moeda",
                     "frm_Pedidos_Balcao_Moeda",
                     "frm_Compras_Cotacao_Moeda",
                     "frm_Compras_Ordem_Compra_Moeda",
                     "frm_Financeiro_Baixa_Titulos_Moeda",
                     "frm_Financeiro_Boletos_Arquivo_Retorno_Moeda",
                     "frm_Clientes_Moeda",
                     "frm_Pedidos_Configuracoes_Moeda",
                     "frm_Financeiro_Titulos_APagar_Moeda",
                     "frm_Financeiro_Titulos_AReceber_Moeda",
                     "frm_NotaFiscal_Entrada_Moeda",
                     "frm_Pedidos_Rapido_Moeda",
                     "frm_Pre_Calculo_Importacao_Moeda",
                     "frm_Importar_Lancamentos_Moeda",
                     "frm_Notas_Faturamento_Moeda",
                     "frm_Financeiro_Manutencao_Moeda",
                     "frm_Orcamentos_Moeda",
                     "frm_Ordem_Servico_Moeda"
                    Me.Text = "Pesquisa Moedas"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Moeda"
                    cmb_Campos.Items.Add("MOEDA")

                ' Among the wallet keys are "_Carteira_Parcela", "_Parcelas_Carteira" and
                ' "_Carteira_OS" variants. Each one is listed separately because matching is by
                ' whole string.
                Case "frm_Carteira_Carteira",
                     "frm_Orcamentos_Balcao_Carteira",
                     "frm_Contratos_Gestao_Gerar_Nota_Fiscal_Carteira",
                     "frm_Materiais_Carteiras_Autorizada_Carteira",
                     "frm_Ordem_Servico_Agrupamento_Carteira",
                     "frm_Ordem_Servico_Agrupamento_Carteira_OS",
                     "frm_Financeiro_Agrupamento_Fatura_Carteira_Boleto",
                     "frm_Financeiro_GNRE_Carteira",
                     "frm_Financeiro_Impressao_Coletiva_Duplicata_Carteira",
                     "frm_NotaFiscal_Entrada_Carteira",
                     "frm_Financeiro_Cheques_Recebidos_Carteira",
                     "frm_Notas_Faturamento_Carteira",
                     "frm_Financeiro_Titulos_APagar_Carteira",
                     "frm_Financeiro_Titulos_AReceber_Carteira",
                     "frm_Financeiro_Titulos_AReceber_Parcelas_Carteira",
                     "frm_Filial_Configuracoes_Importar_Folha_Pagamento_Carteira",
                     "frm_Orcamentos_Carteira",
                     "frm_Outras_Notas_Carteira",
                     "frm_Compras_Ordem_Compra_Carteira",
                     "frm_Compras_Cotacao_Carteira",
                     "frm_Clientes_Carteira",
                     "frm_Financeiro_Manutencao_Carteira",
                     "frm_Rel_Compras_Carteira",
                     "frm_Financeiro_Boletos_Arquivo_Remessa_Carteira",
                     "frm_Pedidos_Carteira",
                     "frm_Pedidos_Balcao_Carteira",
                     "frm_Ordem_Servico_Carteira",
                     "frm_Fornecedor_Carteira",
                     "frm_Pre_Venda_Carteira",
                     "frm_Importar_Lancamentos_Carteira",
                     "frm_Financeiro_Baixa_Titulos_Carteira",
                     "frm_Importar_NFe_Outras_Notas_Carteira",
                     "frm_Importar_NFe_NotaFiscal_Entrada_Carteira",
                     "frm_Pedidos_Impressao_Coletiva_Carteira",
                     "frm_Financeiro_Boletos_Impressao_Coletiva_Carteira",
                     "frm_Forma_Pagamento_Carteira",
                     "frm_Pedidos_Rapido_Carteira",
                     "frm_Pedidos_Configuracoes_Carteira",
                     "frm_Rel_Faturamento_Carteira",
                     "frm_Rel_Financeiro_Carteira",
                     "frm_Rel_Financeiro_Carteira_Parcela",
                     "frm_Rel_Contabil_Carteira",
                     "frm_Rel_Fiscal_Carteira",
                     "frm_CTe_Carteira",
                     "frm_Rel_CTE_Carteira",
                     "frm_Notas_Faturamento_Parcelas_Carteira",
                     "frm_Pedidos_Parcelas_Carteira",
                     "frm_Tipo_Documentos_Carteira",
                     "frm_Entidades_Carteiras_Autorizada_Carteira",
                     "frm_Financeiro_Configuracoes_Carteira",
                     "frm_Financeiro_Agrupamento_Fatura_Carteira",
                     "frm_Pedidos_Faturamento_Agrupado_Carteira"
                    Me.Text = "Pesquisa Carteira"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Carteira"
                    cmb_Campos.Items.Add("CARTEIRA")

                ' Here the header reads "Filial" while the appended search item is "ATIVIDADE".
                ' The label over DS_NOME and the field name offered in cmb_Campos are independent
                ' texts.
                Case "frm_Filial_Configuracoes_Importar_Folha_Pagamento",
                     "frm_Importar_Folha_Pagamento"
                    Me.Text = "Pesquisa Configuração Importar Folha de Pagamento"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Filial"
                    cmb_Campos.Items.Add("ATIVIDADE")

                Case "frm_Usuarios_Usuarios",
                     "frm_Agenda_Compromissos_Itens_Usuarios",
                     "frm_Computadores_Usuarios"
                    ' This branch appends two searchable fields in this order. For these callers,
                    ' LOGIN sits one index past USUÁRIO, and a saved field index must account for
                    ' both.
                    Me.Text = "Pesquisa Usuários"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Usuário"
                    cmb_Campos.Items.Add("USUÁRIO")
                    cmb_Campos.Items.Add("LOGIN")

                ' The header is relabelled "Tipo de Embalagem", but the appended item is the same
                ' "TIPO" used by other type branches.
                Case "frm_Tipo_Embalagem_Tipo_Embalagem",
                     "frm_Rel_Faturamento_Tipo_Embalagem",
                     "frm_Pedidos_Itens_Tipo_Embalagem",
                     "frm_Pedidos_Rapido_Tipo_Embalagem",
                     "frm_Pedidos_Balcao_Tipo_Embalagem",
                     "frm_Materiais_Tipo_Embalagem",
                     "frm_Orcamentos_Balcao_Tipo_Embalagem"
                    Me.Text = "Pesquisa Tipos de Embalagem"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tipo de Embalagem"
                    cmb_Campos.Items.Add("TIPO")

                ' This branch and the service-order status branch both set the "Status" header and
                ' append "STATUS". Only the title and the caller keys differ.
                Case "frm_Status_Status",
                     "frm_Rel_Faturamento_Status",
                     "frm_Rel_Compras_Status",
                     "frm_Ordem_Servico_Configuracoes_Status",
                     "frm_Orcamentos_Configuracoes_Status",
                     "frm_Compras_Cotacao_Status",
                     "frm_Compras_Solicitacao_Status",
                     "frm_Notas_Faturamento_Status",
                     "frm_Rel_Materiais_Status"
                    Me.Text = "Pesquisa Status"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Status"
                    cmb_Campos.Items.Add("STATUS")

                ' Bearer lookups come from GNRE and payable and receivable title screens. Each
                ' gets one PORTADOR item.
                Case "frm_Financeiro_Portador_Portador",
                     "frm_Financeiro_GNRE_Portador",
                     "frm_Financeiro_Titulos_APagar_Portador",
                     "frm_Financeiro_Titulos_AReceber_Portador"
                    Me.Text = "Pesquisa Portador"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Portador"
                    cmb_Campos.Items.Add("PORTADOR")

                ' Tax-grid callers include NF-e import screens. All of them share the "Grade"
                ' header and the GRADE item.
                Case "frm_Grade_Tributaria_Grade_Tributaria",
                     "frm_Importar_NFe_NotaFiscal_Entrada_Grade_Tributaria",
                     "frm_Importar_NFe_Outras_Notas_Grade_Tributaria",
                     "frm_Materiais_SubGrupo_Grade_Tributaria",
                     "frm_Materiais_Grade_Tributaria"
                    Me.Text = "Pesquisa Grade Tributária"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Grade"
                    cmb_Campos.Items.Add("GRADE")

                ' Two keys end in "_Departamento" and the rest in "_Departamentos". Both spellings
                ' must appear exactly as the callers set them.
                Case "frm_Departamentos_Departamentos",
                     "frm_Contatos_Departamentos",
                     "frm_Usuarios_Departamentos",
                     "frm_Usuarios_Departamentos_Permitidos_Departamentos",
                     "frm_Agenda_Compromissos_Itens_Departamentos",
                     "frm_Entidades_Funcionario_Salarios_Departamentos",
                     "frm_Orcamentos_Itens_Departamento",
                     "frm_Ordem_Servico_Produtos_Departamento",
                     "frm_Ordem_Servico_Servicos_Departamento"
                    Me.Text = "Pesquisa Departamentos"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Departamento"
                    cmb_Campos.Items.Add("DEPARTAMENTO")

                ' Accounting-history lookups have the longest list of callers in this Select.
                ' Every one of them shares the same title, the "Histórico" header and one
                ' HISTÓRICO item.
                Case "frm_Contabil_Historicos_Historicos",
                     "frm_Filial_Recebimentos_Adiantamento_Historicos",
                     "frm_Financeiro_Configuracoes_Historicos",
                     "frm_Financeiro_Configuracoes_Historicos_CP",
                     "frm_Materiais_Historicos",
                     "frm_Tabela_Contabil_Historicos",
                     "frm_Financeiro_Conta_Corrente_Transferencias_Historicos",
                     "frm_Financeiro_Cheques_Recebidos_Baixas_Historicos",
                     "frm_Financeiro_Cheques_Emitidos_Historicos",
                     "frm_Financeiro_Cheques_Emitidos_Movimentacao_Historicos",
                     "frm_Financeiro_Cheques_Recebidos_Movimentacao_Historicos",
                     "frm_Financeiro_Titulos_APagar_Historicos",
                     "frm_Filial_Configuracoes_Importar_Folha_Pagamento_Historicos",
                     "frm_Financeiro_Titulos_AReceber_Historicos",
                     "frm_NotaFiscal_Entrada_Itens_Historicos",
                     "frm_Financeiro_Lancamentos_Diarios_Historicos",
                     "frm_Financeiro_Baixa_Titulos_Baixa_Historicos",
                     "frm_Filial_Recebimentos_Historicos",
                     "frm_Filial_Pagamentos_Historicos",
                     "frm_Financeiro_Baixa_Titulos_Historicos",
                     "frm_Filial_Juros_Pagamento_Historicos",
                     "frm_Filial_Juros_Recebimentos_Historicos",
                     "frm_Filial_Desconto_Pagamento_Historicos",
                     "frm_Filial_Desconto_Recebimentos_Historicos",
                     "frm_PDV_Impressoras_Historico_PDV_Historicos",
                     "frm_PDV_Impressoras_Historico_Sangria_PDV_Historicos",
                     "frm_Filial_Historico_RecebimentosAVista_Historicos",
                     "frm_Financeiro_Recibos_Historicos",
                     "frm_Financeiro_Boletos_Arquivo_Retorno_Historicos",
                     "frm_Contabil_Lancamentos_CTB_Historicos",
                     "frm_Importar_Folha_Pagamento_Historicos",
                     "frm_Plano_Contas_Gerencial_Historicos"
                    Me.Text = "Pesquisa Histórico Contábil"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Histórico"
                    cmb_Campos.Items.Add("HISTÓRICO")

                ' "frm_Ordem_Servico_Agrupamento" with no suffix selects this status branch. The
                ' same name with "_FrPagto" or "_Carteira" suffixes selects the payment-form or
                ' wallet branch instead.
                Case "frm_Status_Ordem_Servico_Status_Situacao_OS",
                     "frm_Ordem_Servico_Agrupamento",
                     "frm_Ordem_Servico_Agrupamento_Status_Situacao_Filtro",
                     "frm_Orcamentos_Configuracoes_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Balcao_Status_Situacao_Orcamento",
                     "frm_Ordem_Servico_Configuracoes_Status_Situacao_OS",
                     "frm_Rel_Faturamento_Status_Situacao_OS",
                     "frm_Ordem_Servico_Status_Situacao_OS"
                    Me.Text = "Pesquisa Status de Situação de Ordem de Serviço"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Status"
                    cmb_Campos.Items.Add("STATUS")

                ' Only one caller reaches this branch. Its "TABELA" item text is also appended by
                ' the works branch below, which uses the "Obra" header.
                Case "frm_Materiais_Ficha_Tecnica_Tabela_Consumo_Tabela_Consumo"
                    Me.Text = "Pesquisa Tabela de Consumo"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tabela"
                    cmb_Campos.Items.Add("TABELA")

                ' "frm_Obras" on its own is a caller key here. The search field appended for works
                ' is "TABELA", not a works-specific name.
                Case "frm_Obras",
                     "frm_Veiculos_Horas_Trabalhadas_Obras",
                     "frm_Custos_Desdobramentos_Obras",
                     "frm_Notas_Faturamento_Servicos_Obras",
                     "frm_Notas_Faturamento_Itens_Obras",
                     "frm_Contratos_Gestao_Obras",
                     "frm_Contratos_Gestao_Valores_Variaveis_Obras",
                     "frm_Pedidos_Obras",
                     "frm_Pedidos_Balcao_Obras",
                     "frm_Pedidos_Rapido_Obras",
                     "frm_Ordem_Servico_Obras",
                     "frm_Ordem_Servico_Simplificado_Obras",
                     "frm_Requisicao_Obras",
                     "frm_Requisicao_Simplificada_Obras",
                     "frm_Rel_Materiais_Obras",
                     "frm_Ordem_Producao_Obras",
                     "frm_Rel_Contabil_Obras",
                     "frm_Rel_Faturamento_Obras",
                     "frm_Orcamentos_Balcao_Obras",
                     "frm_Importar_Lancamentos_Obras",
                     "frm_Orcamentos_Obras",
                     "frm_Compras_Solicitacao_Obras",
                     "frm_Outras_Notas_Itens_Obras"
                    Me.Text = "Pesquisa Tabela de Obra"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Obra"
                    cmb_Campos.Items.Add("TABELA")

                ' Attendance-type callers get the "Tipo" header and "TIPO" item. The title
                ' "Pesquisa Tipo de Atendimento" is the only distinguishing text.
                Case "frm_Tipo_Atendimento",
                     "frm_Compras_Configuracoes_Tipo_Atendimento",
                     "frm_Rel_Faturamento_Tipo_Atendimento",
                     "frm_Ordem_Servico_Tipo_Atendimento",
                     "frm_Ordem_Servico_Simplificado_Tipo_Atendimento",
                     "frm_Usuarios_Tipo_Atendimento"
                    Me.Text = "Pesquisa Tipo de Atendimento"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tipo"
                    cmb_Campos.Items.Add("TIPO")

                ' Budget-type callers get one TIPO ORÇAMENTO item. One of them also gets the extra
                ' column added by the nested Select just below.
                Case "frm_Tipo_Orcamento_Tipo_Orcamento",
                     "frm_Materiais_Atualiza_Estoque_Minimo_Filial_Tipo_Orcamento",
                     "frm_Orcamentos_Tipo_Orcamento",
                     "frm_Orcamentos_Balcao_Tipo_Orcamento",
                     "frm_Orcamentos_Configuracoes_Tipo_Orcamento"
                    Me.Text = "Pesquisa Tipo de Orçamento"
                    dgv_Pesquisa.Columns("DS_NOME").HeaderText = "Tipo Orçamento"
                    cmb_Campos.Items.Add("TIPO ORÇAMENTO")

                    ' This checks the same key again inside the budget-type branch. Of the five
                    ' callers that share that branch, only the counter budget caller gets the
                    ' extra freight-value column; the other four keep the grid's designed columns.
                    Select Case Variaveis.frm_Chamou
                        ' The nested Select compares frm_Chamou after the fallback. For example, a
                        ' window opened with frm_Chamou empty and frm_Nome set to
                        ' "frm_Orcamentos_Balcao_Tipo_Orcamento" also gets the freight column.
                        Case "frm_Orcamentos_Balcao_Tipo_Orcamento"
                            ' The column is built in code rather than by the designer, so only
                            ' this caller's grid has it and other callers see no freight column.
                            Dim _coluna_vl_frete As DataGridViewColumn = New DataGridViewTextBoxColumn()
                            ' Only this caller's grid gets a second relabelled header. It shows
                            ' "Tipo Orçamento" over DS_NOME and "Vl. Frete" over the new column at
                            ' the end.
                            _coluna_vl_frete.HeaderText = "Vl. Frete"
                            ' With auto-size off, the fixed width of 85 pixels set below holds
                            ' instead of being recalculated from the cell contents.
                            _coluna_vl_frete.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                            ' Cells fill from a data-source field named VL_FRETE. The Name set on
                            ' the next line is what the later lookup by "VL_FRETE" relies on to
                            ' find this column.
                            _coluna_vl_frete.DataPropertyName = "VL_FRETE"
                            _coluna_vl_frete.Name = "VL_FRETE"
                            ' The width is in pixels and stays fixed because auto-sizing was
                            ' turned off for this column.
                            _coluna_vl_frete.Width = 85
                            ' This alignment is stored on the column's own default cell style. It
                            ' affects only this column's cells and is replaced by MiddleRight once
                            ' the column is in the grid.
                            _coluna_vl_frete.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                            ' Columns.Add places the new column at the end of the collection, so
                            ' it appears after the designer's columns.
                            dgv_Pesquisa.Columns.Add(_coluna_vl_frete)

                            ' This runs after the alignment set while building the column, so the
                            ' freight value shows right-aligned and vertically centred rather than
                            ' bottom-right.
                            dgv_Pesquisa.Columns("VL_FRETE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End Select
            End Select

            ' This runs after the Select so that the caller's field items are already in the list.
            ' The saved index counts across the whole list, which includes any items the designer
            ' placed ahead of the appended ones. SelectedIndex accepts -1 (no selection) up to
            ' Items.Count - 1. Any other value throws ArgumentOutOfRangeException, which jumps to
            ' the Catch and skips the method restore on the next line.
            cmb_Campos.SelectedIndex = Variaveis.Codigo_Campo
            ' X_Metodo is converted to an index before use. A value that cannot convert throws and
            ' lands in the Catch. The result must also fall in the -1 to Items.Count - 1 range of
            ' cmb_Metodo, or setting it throws.
            cmb_Metodo.SelectedIndex = Convert.ToInt32(Variaveis.X_Metodo)

        Catch ex As Exception
            ' Any failure above is passed to Procedures.Trata_Erros with this handler's name from
            ' reflection and the form's Name, and is not rethrown. The window stays open with
            ' whatever setup finished before the failing step.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
End Class
