' Handles the information button of a shared search form by working out which lookup table the
' search was opened for and passing that table to Procedures.Informacao_Tabelas. The choice
' depends only on the string in Variaveis.frm_Chamou. That string must already hold a caller key
' when the button is pressed, and many different keys lead to the same table. Control runs from
' the click handler through one Select Case arm into a single call, which receives this form, a
' TBL_ name and the matching SEL_ name. Any exception on that path goes to Procedures.Trata_Erros
' instead of escaping the event.
Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

#Region "BOTÕES DA CONSULTA"
    ''' <summary>
    ''' Runs once per click of btn_Informacao through the Handles clause. It ignores sender and e
    ''' and returns nothing, so its whole visible effect is the one Informacao_Tabelas call it
    ''' makes, or nothing at all when no key matches.
    ''' </summary>
    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click

        ' The Try covers the whole dispatch. A failure while reading the shared key or inside
        ' Informacao_Tabelas lands in the Catch below rather than rising out of the click event.
        Try

            ' The arms are tested from top to bottom and only the first matching one runs. A key
            ' listed in two arms would therefore only ever reach the earlier one. There is no Case
            ' Else, so an unrecognised key, including one for a newly added caller, makes the
            ' click do nothing and show no message. Matching compares whole strings, exactly,
            ' unless the project sets Option Compare Text.
            Select Case Variaveis.frm_Chamou

                ' Three Cheques_Linhas keys. In every arm of this Select the call passes Me first,
                ' then a TBL_ name, then the same suffix with SEL_ in front. Keep that pairing
                ' when adding an arm, so the two names always refer to the same table.
                Case "frm_Financeiro_Cheques_Linhas_Linha",
                 "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha",
                 "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    ' The line screen and both Movimentacao screens reach this same call. A search
                    ' opened from any of the three therefore shows the same table information.
                    Procedures.Informacao_Tabelas(Me, "TBL_FINANCEIRO_CHEQUES_LINHAS", "SEL_FINANCEIRO_CHEQUES_LINHAS")

                ' The largest group: fifty-five keys ending in FrPagto, two of them followed by
                ' _OS or _Boleto. All of them resolve to one payment table. A new caller that
                ' needs this table should have its key appended to this list rather than given a
                ' new arm.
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
                    ' Example: if frm_Chamou holds "frm_Pedidos_Balcao_FrPagto", this arm matches,
                    ' and the call receives "TBL_FINANCEIRO_FORMAS_PAGAMENTO" and
                    ' "SEL_FINANCEIRO_FORMAS_PAGAMENTO".
                    Procedures.Informacao_Tabelas(Me, "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "SEL_FINANCEIRO_FORMAS_PAGAMENTO")

                ' Three Caracteristicas keys share one table. Note that the indentation of the
                ' continued keys varies, but only the commas and the line continuation matter to
                ' the compiler.
                Case "frm_Laudo_Analise_Caracteristicas_Caracteristicas",
                     "frm_Laudo_Analise_Caracteristicas_Quimicas_Caracteristicas",
                 "frm_Materiais_Caracteristicas_Caracteristicas"
                    ' The Materiais key in this arm also lands on a TBL_LAUDO_ table. The table
                    ' comes from the arm a key sits in, not from the words inside the key.
                    Procedures.Informacao_Tabelas(Me, "TBL_LAUDO_ANALISE_CARACTERISTICAS", "SEL_LAUDO_ANALISE_CARACTERISTICAS")

                ' Nineteen keys ending in Frete, collected from many calling screens, all lead to
                ' the single freight table pair below.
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
                    Procedures.Informacao_Tabelas(Me, "TBL_FRETES", "SEL_FRETES")

                ' Seven Tipos keys go to the entidades table. The Materiais and Servicos Tipos
                ' keys sit in a separate arm further down with a different table, so the suffix of
                ' a key alone does not decide where it goes.
                Case "frm_Entidades_Tipos_Tipos",
                 "frm_Contatos_Tipos",
                 "frm_Rel_Faturamento_Tipos",
                 "frm_Rel_Financeiro_Tipos",
                 "frm_Clientes_Tipos",
                 "frm_Rel_Cadastros_Tipos",
                 "frm_Fornecedor_Tipos"
                    Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES_TIPO", "SEL_ENTIDADES_TIPO")

                ' Eleven Grupos keys lead to one table. Each key appears once in this Select, so
                ' none of them is shadowed by an earlier arm.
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
                    Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES_GRUPO", "SEL_ENTIDADES_GRUPO")

                ' Seven Classificacao keys go to the entidades table. The Materiais Classificacao
                ' keys further down go elsewhere, so a new Classificacao caller must be placed in
                ' the arm whose table it needs.
                Case "frm_Entidades_Classificacao_Classificacao",
                 "frm_Contatos_Classificacao",
                 "frm_Fornecedor_Classificacao",
                 "frm_Grade_Tributaria_Itens_Classificacao",
                 "frm_Tabela_Precos_Manutencao_Classificacao",
                 "frm_Materiais_Promocao_Agrupamento_Classificacao",
                 "frm_Clientes_Classificacao"
                    Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES_CLASSIFICACAO", "SEL_ENTIDADES_CLASSIFICACAO")

                ' Fourteen Marca keys. The plain "frm_Materiais_Marca" key and the longer keys
                ' that start with it are separate entries, because matching compares whole
                ' strings, not prefixes.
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
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_MARCA", "SEL_MATERIAIS_MARCA")

                ' Both the doubled-suffix key and the plain form name map here. The call is
                ' reached whether or not the caller's key carries the field suffix.
                Case "frm_Formularios_Modulos_Modulos",
                     "frm_Formularios_Modulos"
                    Procedures.Informacao_Tabelas(Me, "TBL_FORMULARIOS_MODULOS", "SEL_FORMULARIOS_MODULOS")

                ' Five Materiais Classificacao keys, kept apart from the entidades Classificacao
                ' arm above because they need a different table pair.
                Case "frm_Materiais_Classificacao_Classificacao",
                     "frm_Materiais_Classificacao",
                     "frm_Materiais_Etiquetas_Classificacao",
                     "frm_Materiais_Manutencao_Classificacao",
                     "frm_Rel_Materiais_Classificacao"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_CLASSIFICACAO", "SEL_MATERIAIS_CLASSIFICACAO")

                ' Two keys, the doubled-suffix form and the plain form, both leading to the Formas
                ' table.
                Case "frm_Materiais_Formas_Formas",
                 "frm_Materiais_Formas"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_FORMAS", "SEL_MATERIAIS_FORMAS")

                ' The second key begins with txt_ rather than frm_. Because the match is on the
                ' whole string, any text stored in frm_Chamou can select an arm, whatever prefix
                ' it has.
                Case "frm_Materiais_Formas_Dispositivo_Peso_Dispositivo_Peso",
                 "txt_Dispostivo_Dispositivo_Peso"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_FORMAS_DISPOSITIVOS_PESO", "SEL_MATERIAIS_FORMAS_DISPOSITIVOS_PESO")

                ' Two Funcao keys. One comes from a salary screen, and both resolve to the same
                ' functions table.
                Case "frm_Funcao_Funcao",
                 "frm_Entidades_Funcionario_Salarios_Funcao"
                    Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES_FUNCOES", "SEL_ENTIDADES_FUNCOES")

                ' Includes a Servicos key even though the table named is a MATERIAIS one. The arm,
                ' not the key text, fixes the table.
                Case "frm_Materiais_Genero_Genero",
                 "frm_Materiais_Genero",
                "frm_Servicos_Genero"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_GENERO", "SEL_MATERIAIS_GENERO")

                ' Three Modelo keys. Three more keys that reach the same TBL_MATERIAIS_MODELO pair
                ' sit in the last arm of this Select, so renaming this table means editing both
                ' places.
                Case "frm_Materiais_Modelo_Modelo",
                 "frm_Ordem_Servico_Modelo",
                 "frm_Ordem_Servico_Produtos_Modelo"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_MODELO", "SEL_MATERIAIS_MODELO")

                Case "frm_Materiais_Medidas_Medidas",
                 "frm_Materiais_Medidas"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_MEDIDAS", "SEL_MATERIAIS_MEDIDAS")

                ' The materials key and both the Entrada and the Saida CME keys share one IPI
                ' table. Entry and exit callers are not told apart here.
                Case "frm_Materiais_SitTributaria_IPI_IPI",
                 "frm_CME_SitTributaria_IPI_Entrada_IPI",
                 "frm_CME_SitTributaria_IPI_Saida_IPI"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_SITTRIBUTARIA_IPI", "SEL_MATERIAIS_SITTRIBUTARIA_IPI")

                ' Same arrangement as the IPI arm: one materials key plus Entrada and Saida CME
                ' variants, all mapped to the PIS_COFINS table pair.
                Case "frm_Materiais_SitTributaria_PIS_COFINS_PIS_COFINS",
                 "frm_CME_SitTributaria_PIS_COFINS_Entrada_PIS_COFINS",
                 "frm_CME_SitTributaria_PIS_COFINS_Saida_PIS_COFINS"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS", "SEL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS")

                ' Five Tipos keys, including a Servicos caller, lead to the materials types table
                ' rather than the entidades one above.
                Case "frm_Materiais_Tipos_Tipos",
                    "frm_Rel_Materiais_Tipos",
                    "frm_Tabela_Precos_Manutencao_Tipos",
                    "frm_Materiais_Tipos",
                    "frm_Servicos_Tipos"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_TIPOS", "SEL_MATERIAIS_TIPOS")

                ' Eight Mensagem keys, including two _SPED variants. All of them show the same
                ' messages table.
                Case "frm_Mensagem_Mensagem",
                     "frm_NotaFiscal_Entrada_Mensagem",
                     "frm_PesqCME_Mensagens_Mensagem",
                     "frm_Notas_Faturamento_Mensagem",
                     "frm_Outras_Notas_Mensagem",
                     "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Mensagem",
                    "frm_Notas_Faturamento_Mensagem_SPED",
                    "frm_Outras_Notas_Mensagem_SPED"
                    Procedures.Informacao_Tabelas(Me, "TBL_MENSAGENS", "SEL_MENSAGENS")

                ' Five Origem keys from different entity screens share one origins table.
                Case "frm_Origem_Origem",
                     "frm_Clientes_Origem",
                     "frm_Fornecedor_Origem",
                     "frm_Transportador_Origem",
                     "frm_Vendedor_Origem"
                    Procedures.Informacao_Tabelas(Me, "TBL_ENTIDADES_ORIGENS", "SEL_ENTIDADES_ORIGENS")

                ' Two printer-model keys lead to the PDV printer models table.
                Case "frm_PDV_Impressoras_Modelo_Impressoras_Modelo",
                     "frm_PDV_Impressoras_Impressoras_Modelo"
                    Procedures.Informacao_Tabelas(Me, "TBL_PDV_IMPRESSORAS_MODELOS", "SEL_PDV_IMPRESSORAS_MODELOS")

                ' Three Rotas keys, two of them from Montagem_Cargas screens.
                Case "frm_Rotas_Rotas",
                     "frm_Montagem_Cargas_Rotas",
                     "frm_Montagem_Cargas_Detalhamento_Rotas"
                    Procedures.Informacao_Tabelas(Me, "TBL_ROTAS", "SEL_ROTAS")

                ' Seven Regiao keys, including two report callers, share one region table.
                Case "frm_Regiao_Regiao",
                     "frm_Clientes_Regiao",
                     "frm_Fornecedor_Regiao",
                     "frm_Transportador_Regiao",
                     "frm_Vendedor_Regiao",
                     "frm_Rel_Faturamento_Regiao",
                     "frm_Rel_Financeiro_Regiao"
                    Procedures.Informacao_Tabelas(Me, "TBL_REGIAO", "SEL_REGIAO")

                ' Twenty-three Moeda keys. Example: "frm_Pedidos_Moeda" matches here, and the call
                ' receives "TBL_FINANCEIRO_MOEDAS" and "SEL_FINANCEIRO_MOEDAS".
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
                     "frm_Ordem_Servico_Moeda"
                    Procedures.Informacao_Tabelas(Me, "TBL_FINANCEIRO_MOEDAS", "SEL_FINANCEIRO_MOEDAS")

                ' Fifty-two Carteira keys, including _OS, _Boleto and _Parcela variants. A key
                ' that differs by a single character from an entry here will not match it and will
                ' fall to whichever later arm, if any, lists it.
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
                    "frm_Importar_NFe_NotaFiscal_Entrada_Carteira",
                    "frm_Importar_NFe_Outras_Notas_Carteira",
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
                    Procedures.Informacao_Tabelas(Me, "TBL_FINANCEIRO_CARTEIRA", "SEL_FINANCEIRO_CARTEIRA")

                ' Three keys, one of them a bare form name. They go to the payroll-import
                ' configuration table, not to the Carteira table used by the similarly named key
                ' above.
                Case "frm_Filial_Configuracoes_Importar_Folha_Pagamento",
                     "frm_Importar_Folha_Pagamento",
                     "frm_Filial_Configuracoes_Importar_Folha_Pagamento_Cateira"
                    Procedures.Informacao_Tabelas(Me, "TBL_CONFIGURACOES_IMPORTAR_FOLHA_PAGAMENTO", "SEL_CONFIGURACOES_IMPORTAR_FOLHA_PAGAMENTO")

                ' Three Usuarios keys share the users table.
                Case "frm_Usuarios_Usuarios",
                     "frm_Agenda_Compromissos_Itens_Usuarios",
                     "frm_Computadores_Usuarios"
                    Procedures.Informacao_Tabelas(Me, "TBL_USUARIOS", "SEL_USUARIOS")

                ' Six Tipo_Embalagem keys from order, report and materials screens lead to one
                ' table.
                Case "frm_Tipo_Embalagem_Tipo_Embalagem",
                     "frm_Rel_Faturamento_Tipo_Embalagem",
                     "frm_Pedidos_Itens_Tipo_Embalagem",
                     "frm_Pedidos_Rapido_Tipo_Embalagem",
                     "frm_Pedidos_Balcao_Tipo_Embalagem",
                     "frm_Materiais_Tipo_Embalagem"
                    Procedures.Informacao_Tabelas(Me, "TBL_TIPO_EMBALAGEM", "SEL_TIPO_EMBALAGEM")

                ' Nine Status keys go to TBL_STATUS. Keys that contain Status_Situacao are listed
                ' in a later arm with the TBL_STATUS_ORDEM_SERVICO pair, so the two families must
                ' not be mixed.
                Case "frm_Status_Status",
                    "frm_Rel_Faturamento_Status",
                    "frm_Rel_Compras_Status",
                    "frm_Ordem_Servico_Configuracoes_Status",
                    "frm_Orcamentos_Configuracoes_Status",
                    "frm_Compras_Cotacao_Status",
                    "frm_Compras_Solicitacao_Status",
                    "frm_Notas_Faturamento_Status",
                    "frm_Rel_Materiais_Status"
                    Procedures.Informacao_Tabelas(Me, "TBL_STATUS", "SEL_STATUS")

                ' Four Portador keys. Two of them come from the Titulos APagar and AReceber
                ' screens.
                Case "frm_Financeiro_Portador_Portador",
                    "frm_Financeiro_GNRE_Portador",
                    "frm_Financeiro_Titulos_APagar_Portador",
                    "frm_Financeiro_Titulos_AReceber_Portador"
                    Procedures.Informacao_Tabelas(Me, "TBL_FINANCEIRO_PORTADOR", "SEL_FINANCEIRO_PORTADOR")

                ' Five Grade_Tributaria keys, including both Importar_NFe variants.
                Case "frm_Grade_Tributaria_Grade_Tributaria",
                     "frm_Importar_NFe_NotaFiscal_Entrada_Grade_Tributaria",
                     "frm_Importar_NFe_Outras_Notas_Grade_Tributaria",
                     "frm_Materiais_SubGrupo_Grade_Tributaria",
                     "frm_Materiais_Grade_Tributaria"
                    Procedures.Informacao_Tabelas(Me, "TBL_GRADE_TRIBUTARIA", "SEL_GRADE_TRIBUTARIA")

                ' Eight keys, some ending in Departamentos and some in the singular Departamento.
                ' Both spellings are listed explicitly, because matching is exact.
                Case "frm_Departamentos_Departamentos",
                     "frm_Contatos_Departamentos",
                     "frm_Usuarios_Departamentos",
                     "frm_Usuarios_Departamentos_Permitidos_Departamentos",
                     "frm_Agenda_Compromissos_Itens_Departamentos",
                     "frm_Entidades_Funcionario_Salarios_Departamentos",
                     "frm_Orcamentos_Itens_Departamento",
                     "frm_Ordem_Servico_Produtos_Departamento"
                    Procedures.Informacao_Tabelas(Me, "TBL_DEPARTAMENTOS", "SEL_DEPARTAMENTOS")

                ' Thirty-two Historicos keys, including a _CP variant and several PDV and Filial
                ' callers. All of them lead to the accounting history table.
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
                    Procedures.Informacao_Tabelas(Me, "TBL_CONTABIL_HISTORICO", "SEL_CONTABIL_HISTORICO")

                ' Nine keys. The bare "frm_Ordem_Servico_Agrupamento" matches only that exact
                ' text. Longer keys that start with it, such as the FrPagto and Carteira ones, are
                ' caught by their own arms above.
                Case "frm_Status_Ordem_Servico_Status_Situacao_OS",
                     "frm_Ordem_Servico_Agrupamento",
                     "frm_Ordem_Servico_Agrupamento_Status_Situacao_Filtro",
                     "frm_Orcamentos_Configuracoes_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Balcao_Status_Situacao_Orcamento",
                     "frm_Ordem_Servico_Configuracoes_Status_Situacao_OS",
                     "frm_Rel_Faturamento_Status_Situacao_OS",
                     "frm_Ordem_Servico_Status_Situacao_OS"
                    Procedures.Informacao_Tabelas(Me, "TBL_STATUS_ORDEM_SERVICO", "SEL_STATUS_ORDEM_SERVICO")

                ' The only single-key arm. Its one caller goes to the consumption table.
                Case "frm_Materiais_Ficha_Tecnica_Tabela_Consumo_Tabela_Consumo"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_TABELA_CONSUMO", "SEL_MATERIAIS_TABELA_CONSUMO")

                ' Twenty-one Obras keys. The first is a bare form name and the rest carry the
                ' _Obras suffix.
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
                     "frm_Compras_Solicitacao_Obras"
                    Procedures.Informacao_Tabelas(Me, "TBL_OBRAS", "SEL_OBRAS")

                ' Five Tipo_Orcamento keys, one of them from a stock-minimum screen.
                Case "frm_Tipo_Orcamento_Tipo_Orcamento",
                     "frm_Materiais_Atualiza_Estoque_Minimo_Filial_Tipo_Orcamento",
                     "frm_Orcamentos_Tipo_Orcamento",
                     "frm_Orcamentos_Balcao_Tipo_Orcamento",
                     "frm_Orcamentos_Configuracoes_Tipo_Orcamento"
                    Procedures.Informacao_Tabelas(Me, "TBL_TIPO_ORCAMENTO", "SEL_TIPO_ORCAMENTO")

                ' Four keys. The first two share a line, which works the same as one key per line
                ' because they are separated by commas.
                Case "frm_Tipo_Atendimento", "frm_Compras_Configuracoes_Tipo_Atendimento",
                     "frm_Rel_Faturamento_Tipo_Atendimento",
                     "frm_Ordem_Servico_Tipo_Atendimento",
                     "frm_Ordem_Servico_Simplificado_Tipo_Atendimento"
                    Procedures.Informacao_Tabelas(Me, "TBL_TIPO_ATENDIMENTO", "SEL_TIPO_ATENDIMENTO")

                ' These three keys reach the same TBL_MATERIAIS_MODELO pair as the Modelo arm
                ' above. None of them appears in an earlier arm, so they arrive here, and moving
                ' them into that arm would produce the same call.
                Case "frm_Ordem_Servico_Servicos_Dados_Adicionais_Modelo",
                     "frm_Ordem_Servico_Equipamentos_Modelo",
                     "frm_Ordem_Servico_Simplificado_Modelo"
                    Procedures.Informacao_Tabelas(Me, "TBL_MATERIAIS_MODELO", "SEL_MATERIAIS_MODELO")

            End Select

        Catch ex As Exception

            ' Builds one message from the exception text, a line break and the running method's
            ' name, and passes it with this form's name and Nothing as the third argument.
            ' Example: a failure gives "<exception message>", CR LF, then "Natureza do Evento:
            ' btn_Informacao_Click".
            Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub
#End Region

End Class
