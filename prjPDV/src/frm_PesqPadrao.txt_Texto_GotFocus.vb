' Shows a short hint in one of the search form's status labels each time the search text box gains
' focus. The handler first passes the box to ComFocus, then matches frm_Chamou against groups of
' caller names, and within the matching group turns the selected index of cmb_Campos into a
' Portuguese description of the field being searched, usually its code or its name. Most groups
' write the hint to st_Pesquisa. The Grupo, Módulo, Mensagem, Origem, Rota, Região and Tipo de
' Embalagem groups write it to sta_Info instead. Any exception is passed to Trata_Erros with the
' handler name and the form name.
Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every focus gain of txt_Texto, so the hint is rebuilt from frm_Chamou and cmb_Campos
    ''' as they stand at that moment. A different field chosen in the combo shows its hint the next
    ''' time the box is entered. The handler only changes label text and returns nothing.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.GotFocus

        ' Every step, including the ComFocus call, is inside the Try, so a failure in any of them
        ' ends in Trata_Erros rather than leaving the GotFocus event as an unhandled exception.
        Try
            ' ComFocus runs before any hint is chosen, so its effect on the text box happens even
            ' when frm_Chamou matches none of the groups below. The empty string and the zero are
            ' passed as they stand.
            Call ComFocus(txt_Texto, "", 0)

            ' frm_Chamou is compared with the listed strings and only the first Case containing it
            ' runs. There is no Case Else, so a value found in no list leaves both st_Pesquisa and
            ' sta_Info as they were, and no error is raised.
            Select Case frm_Chamou

                ' Cheque-related line lookups share one pair of hints. Index 0 shows the line-code
                ' hint and index 1 the line-name hint, both in st_Pesquisa.
                Case "frm_Financeiro_Cheques_Linhas_Linha", "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha", "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"

                    ' Only indices 0 and 1 are handled here, as in most groups. A ComboBox reports
                    ' -1 when nothing is selected, and that index, like any index above 1, matches
                    ' no Case and leaves the label unchanged, so an earlier hint can stay on
                    ' screen.
                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Linha."
                        Case 1 : st_Pesquisa.Text = "Nome da Linha."

                    End Select

                ' Every caller whose lookup is for a payment form shares this single pair of
                ' hints. A new caller of that kind only needs its name added to this list, and a
                ' name missing from it gets no hint at all.
                Case "frm_Forma_Pagamento_FrPagto", "frm_Orcamentos_Balcao_FrPagto", "frm_Contratos_Gestao_Gerar_Nota_Fiscal_FrPagto", "frm_Materiais_Forma_Pagamento_Autorizada_FrPagto", "frm_Ordem_Servico_Agrupamento_FrPagto", "frm_Ordem_Servico_Agrupamento_FrPagto_OS", "frm_PDV_Configuracoes_FrPagto", "frm_Rel_Materiais_FrPagto", "frm_Financeiro_Agrupamento_Fatura_FrPagto_Boleto", "frm_Financeiro_GNRE_FrPagto", "frm_Financeiro_Impressao_Coletiva_Duplicata_FrPagto", "frm_Tabela_Precos_Manutencao_FrPagto", "frm_Materiais_Promocao_Agrupamento_FrPagto", "frm_NotaFiscal_Entrada_FrPagto", "frm_Pre_Calculo_Importacao_FrPagto", "frm_Notas_Faturamento_FrPagto", "frm_Financeiro_Titulos_APagar_FrPagto", "frm_Financeiro_Titulos_AReceber_FrPagto", "frm_Entidades_Condicoes_Especiais_FrPagto", "frm_Orcamentos_FrPagto", "frm_Outras_Notas_FrPagto", "frm_Financeiro_Manutencao_FrPagto", "frm_Filial_Configuracoes_Importar_Folha_Pagamento_FrPagto", "frm_Compras_Ordem_Compra_FrPagto", "frm_Compras_Cotacao_FrPagto", "frm_Clientes_FrPagto", "frm_CTe_FrPagto", "frm_Pedidos_Rapido_FrPagto", "frm_Rel_Compras_FrPagto", "frm_Pedidos_FrPagto", "frm_Pedidos_Balcao_FrPagto", "frm_Financeiro_Projecoes_FrPagto", "frm_Ordem_Servico_FrPagto", "frm_Fornecedor_FrPagto", "frm_Pre_Venda_FrPagto", "frm_Importar_Lancamentos_FrPagto", "frm_Financeiro_Baixa_Titulos_FrPagto", "frm_Importar_NFe_NotaFiscal_Entrada_FrPagto", "frm_Importar_NFe_Outras_Notas_FrPagto", "frm_Pedidos_Impressao_Coletiva_FrPagto", "frm_Pedidos_Configuracoes_FrPagto", "frm_Financeiro_Boletos_Impressao_Coletiva_FrPagto", "frm_Rel_Faturamento_FrPagto", "frm_Rel_Contabil_FrPagto", "frm_Rel_Financeiro_FrPagto", "frm_Rel_Fiscal_FrPagto", "frm_Rel_CTE_FrPagto", "frm_Tipo_Documentos_FrPagto", "frm_Tabela_Precos_Itens_FrPagto", "frm_Entidades_Forma_Pagamento_Autorizada_FrPagto", "frm_Financeiro_Configuracoes_FrPagto", "frm_Financeiro_Agrupamento_Fatura_FrPagto", "frm_Pedidos_Faturamento_Agrupado_FrPagto", "frm_Materiais_Promocao_FrPagto", "frm_Financeiro_Baixa_Titulos_Baixa_FrPagto"

                    ' Example: with frm_Chamou equal to "frm_Pedidos_FrPagto" and the second combo
                    ' item selected, SelectedIndex is 1 and st_Pesquisa receives the payment-form
                    ' name hint.
                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Forma de Pagamento."
                        Case 1 : st_Pesquisa.Text = "Nome da Forma de Pagamento."

                    End Select

                ' Characteristic lookups from the lab-report and material screens write their code
                ' and name hints to st_Pesquisa.
                Case "frm_Laudo_Analise_Caracteristicas_Caracteristicas", "frm_Laudo_Analise_Caracteristicas_Quimicas_Caracteristicas", "frm_Materiais_Caracteristicas_Caracteristicas"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Característica."
                        Case 1 : st_Pesquisa.Text = "Nome da Característica."

                    End Select

                ' Freight lookups from orders, quotes, invoices, purchasing, service orders and
                ' reports share these two st_Pesquisa hints.
                Case "frm_Frete_Frete", "frm_NFCe_Transmitir_Frete", "frm_Orcamentos_Balcao_Frete", "frm_Contratos_Gestao_Gerar_Nota_Fiscal_Frete", "frm_Rel_Faturamento_Frete", "frm_Orcamentos_Frete", "frm_NotaFiscal_Entrada_Frete", "frm_Notas_Faturamento_Frete", "frm_Outras_Notas_Frete", "frm_Ordem_Servico_Frete", "frm_Importar_Lancamentos_Frete", "frm_Clientes_Frete", "frm_Pedidos_Frete", "frm_Pedidos_Balcao_Frete", "frm_Compras_Ordem_Compra_Frete", "frm_Compras_Cotacao_Frete", "frm_Pedidos_Configuracoes_Frete", "frm_Pedidos_Rapido_Frete", "frm_Pedidos_Faturamento_Agrupado_Frete"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Frete."
                        Case 1 : st_Pesquisa.Text = "Nome da Frete."

                    End Select

                ' Entity type lookups for contacts, clients, suppliers and reports. Material and
                ' service types have their own Case further down, with the same two texts but a
                ' separate list of callers.
                Case "frm_Entidades_Tipos_Tipos", "frm_Contatos_Tipos", "frm_Rel_Faturamento_Tipos", "frm_Rel_Financeiro_Tipos", "frm_Clientes_Tipos", "frm_Rel_Cadastros_Tipos", "frm_Fornecedor_Tipos"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Tipo."
                        Case 1 : st_Pesquisa.Text = "Nome da Tipo."

                    End Select

                ' Group lookups write to sta_Info, not st_Pesquisa. For these callers st_Pesquisa
                ' therefore keeps whatever text it already had.
                Case "frm_Entidades_Grupos_Grupos", "frm_Clientes_Grupos", "frm_Fornecedor_Grupos", "frm_Financeiro_Baixa_Titulos_Grupos", "frm_Financeiro_Conciliacao_Grupos", "frm_Financeiro_Conciliacao_Extrato_Manual_Grupos", "frm_Financeiro_Manutencao_Grupos", "frm_Rel_Financeiro_Grupos", "frm_Rel_Faturamento_Grupos", "frm_Rel_Compras_Grupos", "frm_Pedidos_Faturamento_Agrupado_Grupos"

                    Select Case cmb_Campos.SelectedIndex

                        ' Example: a caller of "frm_Clientes_Grupos" with the first combo item
                        ' selected gives SelectedIndex 0, and sta_Info shows the group-code hint.
                        Case 0 : sta_Info.Text = "Código do Grupo."
                        Case 1 : sta_Info.Text = "Nome do Grupo."

                    End Select

                ' Classification lookups from entity, contact, supplier, tax-grid, pricing and
                ' promotion screens. Material classifications have a separate Case with identical
                ' texts, so a new caller belongs in the list that matches its lookup.
                Case "frm_Entidades_Classificacao_Classificacao", "frm_Contatos_Classificacao", "frm_Fornecedor_Classificacao", "frm_Grade_Tributaria_Itens_Classificacao", "frm_Tabela_Precos_Manutencao_Classificacao", "frm_Materiais_Promocao_Agrupamento_Classificacao", "frm_Clientes_Classificacao"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Classificação."
                        Case 1 : st_Pesquisa.Text = "Nome da Classificação."

                    End Select

                ' Brand lookups from materials, service orders, pricing, promotions, labels,
                ' stock, exports and reports write code and name hints to st_Pesquisa.
                Case "frm_Materiais_Marca_Marca", "frm_Rel_Compras_Marca", "frm_Tabela_Precos_Manutencao_Marca", "frm_Materiais_Promocao_Agrupamento_Marca", "frm_Materiais_Marca", "frm_Ordem_Servico_Marca", "frm_Materiais_Etiquetas_Marca", "frm_Rel_Materiais_Marca", "frm_Materiais_Manutencao_Marca", "frm_Rel_Faturamento_Marca", "frm_Ordem_Servico_Produtos_Marca", "frm_Exportar_Outros_Marca", "frm_Consulta_Estoque_Marca", "frm_Ordem_Servico_Equipamentos_Marca"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Marca."
                        Case 1 : st_Pesquisa.Text = "Nome da Marca."

                    End Select

                ' Module lookups write to sta_Info, as the group, message, origin, route, region
                ' and packaging-type cases do.
                Case "frm_Formularios_Modulos_Modulos", "frm_Formularios_Modulos"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código do Módulo."
                        Case 1 : sta_Info.Text = "Nome do Módulo."

                    End Select

                ' Material classification callers produce the same st_Pesquisa texts as the entity
                ' classification Case above, but are listed on their own.
                Case "frm_Materiais_Classificacao_Classificacao", "frm_Materiais_Classificacao", "frm_Materiais_Etiquetas_Classificacao", "frm_Materiais_Manutencao_Classificacao", "frm_Rel_Materiais_Classificacao"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Classificação."
                        Case 1 : st_Pesquisa.Text = "Nome da Classificação."

                    End Select

                ' Material shape lookups, code or name, written to st_Pesquisa.
                Case "frm_Materiais_Formas_Formas", "frm_Materiais_Formas"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Forma."
                        Case 1 : st_Pesquisa.Text = "Nome da Forma."

                    End Select

                ' One name in this list starts with "txt_" rather than "frm_". It is matched like
                ' the others because frm_Chamou is compared only as a plain string.
                Case "frm_Materiais_Formas_Dispositivo_Peso_Dispositivo_Peso", "txt_Dispostivo_Dispositivo_Peso"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Dispositivo."
                        Case 1 : st_Pesquisa.Text = "Nome do Dispositivo."

                    End Select

                ' Function lookups from the function register and the employee salary screen.
                Case "frm_Funcao_Funcao", "frm_Entidades_Funcionario_Salarios_Funcao"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Função."
                        Case 1 : st_Pesquisa.Text = "Nome da Função."

                    End Select

                ' Genre lookups from the materials and services screens share these hints.
                Case "frm_Materiais_Genero_Genero", "frm_Materiais_Genero", "frm_Servicos_Genero"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Genero."
                        Case 1 : st_Pesquisa.Text = "Nome da Genero."

                    End Select

                ' Model lookups for materials and for service-order products and equipment.
                ' Printer models use a separate Case with the same texts.
                Case "frm_Materiais_Modelo_Modelo", "frm_Ordem_Servico_Modelo", "frm_Ordem_Servico_Produtos_Modelo", "frm_Ordem_Servico_Equipamentos_Modelo"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Modelo."
                        Case 1 : st_Pesquisa.Text = "Nome do Modelo."

                    End Select

                ' Measurement unit lookups, code or name, written to st_Pesquisa.
                Case "frm_Materiais_Medidas_Medidas", "frm_Materiais_Medidas"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Medida."
                        Case 1 : st_Pesquisa.Text = "Nome da Medida."

                    End Select

                ' IPI tax-situation lookups. The PIS/COFINS group below sets identical texts but
                ' keeps its own caller list.
                Case "frm_Materiais_SitTributaria_IPI_IPI", "frm_CME_SitTributaria_IPI_Entrada_IPI", "frm_CME_SitTributaria_IPI_Saida_IPI"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da ST."
                        Case 1 : st_Pesquisa.Text = "Nome da ST."

                    End Select

                ' PIS/COFINS tax-situation lookups for materials and for entry and exit
                ' operations.
                Case "frm_Materiais_SitTributaria_PIS_COFINS_PIS_COFINS", "frm_CME_SitTributaria_PIS_COFINS_Entrada_PIS_COFINS", "frm_CME_SitTributaria_PIS_COFINS_Saida_PIS_COFINS"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da ST."
                        Case 1 : st_Pesquisa.Text = "Nome da ST."

                    End Select

                ' Material and service type lookups. The texts match the entity-type Case, but the
                ' caller lists are separate.
                Case "frm_Materiais_Tipos_Tipos", "frm_Rel_Materiais_Tipos", "frm_Tabela_Precos_Manutencao_Tipos", "frm_Materiais_Tipos", "frm_Servicos_Tipos"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Tipo."
                        Case 1 : st_Pesquisa.Text = "Nome da Tipo."

                    End Select

                ' Message lookups, including the SPED message callers, write to sta_Info.
                Case "frm_Mensagem_Mensagem", "frm_NotaFiscal_Entrada_Mensagem", "frm_PesqCME_Mensagens_Mensagem", "frm_Notas_Faturamento_Mensagem", "frm_Outras_Notas_Mensagem", "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Mensagem", "frm_Notas_Faturamento_Mensagem_SPED", "frm_Outras_Notas_Mensagem_SPED"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código da Mensagem."
                        Case 1 : sta_Info.Text = "Nome da Mensagem."

                    End Select

                ' Origin lookups from clients, suppliers, carriers and salespeople write to
                ' sta_Info.
                Case "frm_Origem_Origem", "frm_Clientes_Origem", "frm_Fornecedor_Origem", "frm_Transportador_Origem", "frm_Vendedor_Origem"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código da Origem."
                        Case 1 : sta_Info.Text = "Nome da Origem."

                    End Select

                ' Printer model lookups from the PDV printer screens write to st_Pesquisa.
                Case "frm_PDV_Impressoras_Modelo_Impressoras_Modelo", "frm_PDV_Impressoras_Impressoras_Modelo"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Modelo."
                        Case 1 : st_Pesquisa.Text = "Nome do Modelo."

                    End Select

                ' Route lookups from route registration and load assembly write to sta_Info.
                Case "frm_Rotas_Rotas", "frm_Montagem_Cargas_Rotas", "frm_Montagem_Cargas_Detalhamento_Rotas"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código da Rota."
                        Case 1 : sta_Info.Text = "Nome da Rota."

                    End Select

                ' Region lookups from registers and reports write to sta_Info, like the origin
                ' Case.
                Case "frm_Regiao_Regiao", "frm_Clientes_Regiao", "frm_Fornecedor_Regiao", "frm_Transportador_Regiao", "frm_Vendedor_Regiao", "frm_Rel_Faturamento_Regiao", "frm_Rel_Financeiro_Regiao"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código da Região."
                        Case 1 : sta_Info.Text = "Nome da Região."

                    End Select

                ' Currency lookups. Index 1 describes the field as the currency description
                ' ("Descrição") rather than its name.
                Case "frm_Financeiro_Moedas_Moeda", "frm_Financeiro_Configuracoes_Moeda", "frm_Rel_Financeiro_Moeda", "frm_Financeiro_Baixa_Titulos_Baixa_Moeda", "frm_Financeiro_Baixa_Titulos_Contas_AReceber_Moeda", "frm_Financeiro_Baixa_Titulos_Contas_APagar_Moeda", "frm_Pedidos_Moeda", "frm_Pedidos_Balcao_Moeda", "frm_Compras_Cotacao_Moeda", "frm_Compras_Ordem_Compra_Moeda", "frm_Financeiro_Baixa_Titulos_Moeda", "frm_Financeiro_Boletos_Arquivo_Retorno_Moeda", "frm_Clientes_Moeda", "frm_Pedidos_Configuracoes_Moeda", "frm_Financeiro_Titulos_APagar_Moeda", "frm_Financeiro_Titulos_AReceber_Moeda", "frm_NotaFiscal_Entrada_Moeda", "frm_Pedidos_Rapido_Moeda", "frm_Pre_Calculo_Importacao_Moeda", "frm_Importar_Lancamentos_Moeda", "frm_Notas_Faturamento_Moeda", "frm_Financeiro_Manutencao_Moeda", "frm_Orcamentos_Moeda", "frm_Ordem_Servico_Moeda"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Moeda."
                        Case 1 : st_Pesquisa.Text = "Descrição da Moeda."

                    End Select

                ' Wallet lookups have the largest caller list after payment forms. Index 1
                ' describes the field as a description rather than a name.
                Case "frm_Carteira_Carteira", "frm_Orcamentos_Balcao_Carteira", "frm_Contratos_Gestao_Gerar_Nota_Fiscal_Carteira", "frm_Materiais_Carteiras_Autorizada_Carteira", "frm_Ordem_Servico_Agrupamento_Carteira", "frm_Ordem_Servico_Agrupamento_Carteira_OS", "frm_Financeiro_Agrupamento_Fatura_Carteira_Boleto", "frm_Financeiro_GNRE_Carteira", "frm_Financeiro_Impressao_Coletiva_Duplicata_Carteira", "frm_NotaFiscal_Entrada_Carteira", "frm_Financeiro_Cheques_Recebidos_Carteira", "frm_Notas_Faturamento_Carteira", "frm_Financeiro_Titulos_APagar_Carteira", "frm_Financeiro_Titulos_AReceber_Carteira", "frm_Financeiro_Titulos_AReceber_Parcelas_Carteira", "frm_Filial_Configuracoes_Importar_Folha_Pagamento_Carteira", "frm_Orcamentos_Carteira", "frm_Outras_Notas_Carteira", "frm_Compras_Ordem_Compra_Carteira", "frm_Compras_Cotacao_Carteira", "frm_Clientes_Carteira", "frm_Financeiro_Manutencao_Carteira", "frm_Rel_Compras_Carteira", "frm_Financeiro_Boletos_Arquivo_Remessa_Carteira", "frm_Pedidos_Carteira", "frm_Pedidos_Balcao_Carteira", "frm_Ordem_Servico_Carteira", "frm_Fornecedor_Carteira", "frm_Pre_Venda_Carteira", "frm_Importar_Lancamentos_Carteira", "frm_Financeiro_Baixa_Titulos_Carteira", "frm_Importar_NFe_Outras_Notas_Carteira", "frm_Importar_NFe_NotaFiscal_Entrada_Carteira", "frm_Pedidos_Impressao_Coletiva_Carteira", "frm_Financeiro_Boletos_Impressao_Coletiva_Carteira", "frm_Forma_Pagamento_Carteira", "frm_Pedidos_Rapido_Carteira", "frm_Pedidos_Configuracoes_Carteira", "frm_Rel_Faturamento_Carteira", "frm_Rel_Financeiro_Carteira", "frm_Rel_Financeiro_Carteira_Parcela", "frm_Rel_Contabil_Carteira", "frm_Rel_Fiscal_Carteira", "frm_CTe_Carteira", "frm_Rel_CTE_Carteira", "frm_Notas_Faturamento_Parcelas_Carteira", "frm_Pedidos_Parcelas_Carteira", "frm_Tipo_Documentos_Carteira", "frm_Entidades_Carteiras_Autorizada_Carteira", "frm_Financeiro_Configuracoes_Carteira", "frm_Financeiro_Agrupamento_Fatura_Carteira", "frm_Pedidos_Faturamento_Agrupado_Carteira"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Carteira."
                        Case 1 : st_Pesquisa.Text = "Descrição da Carteira."

                    End Select

                ' Payroll-import configuration lookups. Index 0 is the configuration code, but
                ' index 1 describes the branch name, so the second search field here belongs to
                ' the branch and not to the configuration.
                Case "frm_Filial_Configuracoes_Importar_Folha_Pagamento", "frm_Importar_Folha_Pagamento"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Configuração."
                        Case 1 : st_Pesquisa.Text = "Nome da Filial."

                    End Select

                ' User lookups form the only group that handles three indices. The login-name hint
                ' can appear only when cmb_Campos holds at least three items.
                Case "frm_Usuarios_Usuarios", "frm_Agenda_Compromissos_Itens_Usuarios", "frm_Computadores_Usuarios"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Usuário."
                        Case 1 : st_Pesquisa.Text = "Nome do Usuário."
                        ' Example: choosing the third combo item gives SelectedIndex 2, and
                        ' st_Pesquisa shows the login-name hint. Indices 0 and 1 behave as in the
                        ' other groups.
                        Case 2 : st_Pesquisa.Text = "Nome de Login."

                    End Select

                ' Packaging-type lookups from orders, materials and reports write to sta_Info.
                Case "frm_Tipo_Embalagem_Tipo_Embalagem", "frm_Rel_Faturamento_Tipo_Embalagem", "frm_Pedidos_Itens_Tipo_Embalagem", "frm_Pedidos_Rapido_Tipo_Embalagem", "frm_Pedidos_Balcao_Tipo_Embalagem", "frm_Materiais_Tipo_Embalagem"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : sta_Info.Text = "Código do Tipo de Embalagem."
                        Case 1 : sta_Info.Text = "Nome do Tipo de Embalagem."

                    End Select

                ' Status lookups from registers, purchasing, invoices and reports. The
                ' service-order and budget status-situation callers have their own Case below with
                ' the same texts.
                Case "frm_Status_Status", "frm_Rel_Faturamento_Status", "frm_Rel_Compras_Status", "frm_Ordem_Servico_Configuracoes_Status", "frm_Orcamentos_Configuracoes_Status", "frm_Compras_Cotacao_Status", "frm_Compras_Solicitacao_Status", "frm_Notas_Faturamento_Status", "frm_Rel_Materiais_Status"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Status."
                        Case 1 : st_Pesquisa.Text = "Nome do Status."

                    End Select

                ' Bearer lookups from the financial bearer, GNRE and payable/receivable title
                ' screens.
                Case "frm_Financeiro_Portador_Portador", "frm_Financeiro_GNRE_Portador", "frm_Financeiro_Titulos_APagar_Portador", "frm_Financeiro_Titulos_AReceber_Portador"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Portador."
                        Case 1 : st_Pesquisa.Text = "Nome do Portador."

                    End Select

                ' Tax-grid lookups from the grid register, NF-e imports and material screens write
                ' code and name hints to st_Pesquisa.
                Case "frm_Grade_Tributaria_Grade_Tributaria", "frm_Importar_NFe_NotaFiscal_Entrada_Grade_Tributaria", "frm_Importar_NFe_Outras_Notas_Grade_Tributaria", "frm_Materiais_SubGrupo_Grade_Tributaria", "frm_Materiais_Grade_Tributaria"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Grade."
                        Case 1 : st_Pesquisa.Text = "Nome da Grade."

                    End Select

                ' Department lookups from contacts, users, agenda, salaries, budgets and service
                ' orders.
                Case "frm_Departamentos_Departamentos", "frm_Contatos_Departamentos", "frm_Usuarios_Departamentos", "frm_Usuarios_Departamentos_Permitidos_Departamentos", "frm_Agenda_Compromissos_Itens_Departamentos", "frm_Entidades_Funcionario_Salarios_Departamentos", "frm_Orcamentos_Itens_Departamento", "frm_Ordem_Servico_Servicos_Departamento"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Departamento."
                        Case 1 : st_Pesquisa.Text = "Nome do Departamento."

                    End Select

                ' History lookups come from financial, accounting, branch, cheque, PDV and payroll
                ' screens. All of them share the code and name hints in st_Pesquisa.
                Case "frm_Contabil_Historicos_Historicos", "frm_Filial_Recebimentos_Adiantamento_Historicos", "frm_Financeiro_Configuracoes_Historicos", "frm_Financeiro_Configuracoes_Historicos_CP", "frm_Materiais_Historicos", "frm_Tabela_Contabil_Historicos", "frm_Financeiro_Conta_Corrente_Transferencias_Historicos", "frm_Financeiro_Cheques_Recebidos_Baixas_Historicos", "frm_Financeiro_Cheques_Emitidos_Historicos", "frm_Financeiro_Cheques_Emitidos_Movimentacao_Historicos", "frm_Financeiro_Cheques_Recebidos_Movimentacao_Historicos", "frm_Financeiro_Titulos_APagar_Historicos", "frm_Filial_Configuracoes_Importar_Folha_Pagamento_Historicos", "frm_Financeiro_Titulos_AReceber_Historicos", "frm_NotaFiscal_Entrada_Itens_Historicos", "frm_Financeiro_Lancamentos_Diarios_Historicos", "frm_Financeiro_Baixa_Titulos_Baixa_Historicos", "frm_Filial_Recebimentos_Historicos", "frm_Filial_Pagamentos_Historicos", "frm_Financeiro_Baixa_Titulos_Historicos", "frm_Filial_Juros_Pagamento_Historicos", "frm_Filial_Juros_Recebimentos_Historicos", "frm_Filial_Desconto_Pagamento_Historicos", "frm_Filial_Desconto_Recebimentos_Historicos", "frm_PDV_Impressoras_Historico_PDV_Historicos", "frm_PDV_Impressoras_Historico_Sangria_PDV_Historicos", "frm_Filial_Historico_RecebimentosAVista_Historicos", "frm_Financeiro_Recibos_Historicos", "frm_Financeiro_Boletos_Arquivo_Retorno_Historicos", "frm_Contabil_Lancamentos_CTB_Historicos", "frm_Importar_Folha_Pagamento_Historicos", "frm_Plano_Contas_Gerencial_Historicos"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Histórico."
                        Case 1 : st_Pesquisa.Text = "Nome do Histórico."

                    End Select

                ' Status-situation lookups for service orders and budgets. They write the same
                ' texts as the general status Case but are matched separately.
                Case "frm_Status_Ordem_Servico_Status_Situacao_OS", "frm_Ordem_Servico_Agrupamento", "frm_Ordem_Servico_Agrupamento_Status_Situacao_Filtro", "frm_Orcamentos_Configuracoes_Status_Situacao_Orcamento", "frm_Orcamentos_Status_Situacao_Orcamento", "frm_Orcamentos_Balcao_Status_Situacao_Orcamento", "frm_Ordem_Servico_Configuracoes_Status_Situacao_OS", "frm_Rel_Faturamento_Status_Situacao_OS", "frm_Ordem_Servico_Status_Situacao_OS"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Status."
                        Case 1 : st_Pesquisa.Text = "Nome do Status."

                    End Select

                ' The only group with a single caller, for the consumption table of a material's
                ' technical sheet.
                Case "frm_Materiais_Ficha_Tecnica_Tabela_Consumo_Tabela_Consumo"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Tabela."
                        Case 1 : st_Pesquisa.Text = "Nome da Tabela."

                    End Select

                ' Work lookups from notes, contracts, orders, service orders, requisitions,
                ' production, purchasing and reports write to st_Pesquisa.
                Case "frm_Obras", "frm_Veiculos_Horas_Trabalhadas_Obras", "frm_Custos_Desdobramentos_Obras", "frm_Notas_Faturamento_Servicos_Obras", "frm_Notas_Faturamento_Itens_Obras", "frm_Contratos_Gestao_Obras", "frm_Contratos_Gestao_Valores_Variaveis_Obras", "frm_Pedidos_Obras", "frm_Pedidos_Balcao_Obras", "frm_Pedidos_Rapido_Obras", "frm_Ordem_Servico_Obras", "frm_Ordem_Servico_Simplificado_Obras", "frm_Requisicao_Obras", "frm_Requisicao_Simplificada_Obras", "frm_Rel_Materiais_Obras", "frm_Ordem_Producao_Obras", "frm_Rel_Contabil_Obras", "frm_Rel_Faturamento_Obras", "frm_Orcamentos_Balcao_Obras", "frm_Importar_Lancamentos_Obras", "frm_Compras_Solicitacao_Obras", "frm_Outras_Notas_Itens_Obras"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código da Obra."
                        Case 1 : st_Pesquisa.Text = "Nome da Obra."

                    End Select

                ' Budget-type lookups. Index 1 describes the field as the budget type's
                ' description.
                Case "frm_Tipo_Orcamento_Tipo_Orcamento", "frm_Materiais_Atualiza_Estoque_Minimo_Filial_Tipo_Orcamento", "frm_Orcamentos_Tipo_Orcamento", "frm_Orcamentos_Balcao_Tipo_Orcamento", "frm_Orcamentos_Configuracoes_Tipo_Orcamento"

                    Select Case cmb_Campos.SelectedIndex

                        Case 0 : st_Pesquisa.Text = "Código do Tipo de Orçamento."
                        Case 1 : st_Pesquisa.Text = "Descrição do Tipo de Orçamento."

                    End Select

            End Select

        Catch ex As Exception
            ' The text passed to Trata_Erros is the exception message, a new line, and "Natureza
            ' do Evento:" followed by the name reflection reports for the running method, which
            ' here is txt_Texto_GotFocus. Me.Name identifies the form, and Nothing fills the third
            ' argument.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
