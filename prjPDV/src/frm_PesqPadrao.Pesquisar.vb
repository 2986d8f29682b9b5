' Runs the search for a shared lookup dialog that many screens open to pick a code and a
' description. The caller key in Variaveis.frm_Chamou, or frm_Nome when the key is empty, selects
' one Case. That Case picks a view or table, a base code filter, any caller restriction and the
' typed-text condition, and returns code and name under the aliases CD_CODIGO and DS_NOME.
' Set_Data_Pesquisa fills a fresh DataSet, which one BindingSource binds to both the grid and the
' navigator. The handlers in the other part of the class call Pesquisar on Enter in the text box
' and on a method change, and clear both caller variables when the dialog closes.
Partial Public Class frm_PesqPadrao
    Inherits Form

#Region "Rotinas"

    ''' <summary>
    ''' Runs one lookup. It picks the table from the caller key in Variaveis.frm_Chamou, then builds
    ''' a WHERE clause from three parts: the base code filter, any caller-specific restriction and
    ''' the typed text. Finally it fills and binds the grid.
    ''' </summary>
    Private Sub Pesquisar()
        ' The whole search sits in one Try. A failure at any step, from parsing the code to
        ' binding the grid, goes to Trata_Erros. The dialog then stays open with the previous
        ' result, because the Catch block neither closes the form nor clears the grid.
        Try
            ' An empty caller key falls back to the form name in Variaveis.frm_Nome, so a screen
            ' that set only the name can still match a Case below. When the key matches no Case,
            ' vNomeObjeto stays empty and the method leaves quietly further down.
            If Variaveis.frm_Chamou = "" Then Variaveis.frm_Chamou = Variaveis.frm_Nome
            ' Declared empty on every call, so a table name from an earlier search cannot carry
            ' over. Only a matched Case gives it a value. It then serves both as the DataTable
            ' name passed to Set_Data_Pesquisa and as the key the binding uses to find that table.
            Dim vNomeObjeto As String = ""
            ' Each branch builds this in stages that append " AND (...)": first the base code
            ' filter, then any caller restriction, then the typed-text condition. The wallet and
            ' payment-term branches also add a purchase or sale flag last. Every later stage
            ' starts with AND, so the first stage must leave a complete condition in place.
            Dim vCampos_Where As String = ""
            ' Receives the finished SELECT. Every branch wraps vCampos_Where in one more pair of
            ' parentheses. For example, "(CD_TABELA > 0) AND (CD_TABELA =5)" is sent as WHERE
            ' ((CD_TABELA > 0) AND (CD_TABELA =5)).
            Dim vQuery As String = ""
            ' A new DataSet and BindingSource are created on every search, so an earlier result is
            ' replaced rather than merged with the new one.
            Dim vDataSet As New DataSet

            ' Its DataSource and DataMember are set only after the fill has returned. If the query
            ' throws, the grid and the navigator stay bound to the BindingSource of the previous
            ' search.
            Dim vBind_Dados As New BindingSource


            ' Trata Valores Passados A QUery ...
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")
            ' Single quotes have already been removed from the text above, so a description typed
            ' as D'Avila is searched as DAvila. When Get_Texto_Pesquisa returns False nothing is
            ' queried and the grid keeps whatever it showed before.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Pesquisa por Código: somente números inteiros ...
            If cmb_Campos.SelectedIndex = 0 AndAlso Trim(txt_Texto.Text) <> "" Then
                ' Only the code field (index 0) is normalised here. NumberStyles.Integer accepts
                ' surrounding blanks and a leading sign, so " 0042 " becomes "42" and "+7" becomes
                ' "7", and the rewritten text is shown back in the box. Letters, decimals or a
                ' value outside the Int64 range throw here and end in the Catch block before any
                ' query runs.
                txt_Texto.Text = Long.Parse(Trim(txt_Texto.Text), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
            End If


            ' ********************************************************
            '  Significado dos Indices usados :

            '  Indice  ( 0 ) = Numérico  >= 0  considerando os valores maiores do que zero: >  0
            '  Indice  (-1 ) = Numérico  >= 0  desconsiderando os valores maiores do que zero: >  -1

            ' Qq outro caso considerar como foi criado  ...

            '    Vlrs. a serem considerados são números inteiros
            ' ********************************************************

            Select Case Variaveis.frm_Chamou
                ' Each Case lists the caller keys that share one lookup table. Matching is on the
                ' exact string, so a new calling field must add its key to the right list or the
                ' dialog shows nothing.
                Case "frm_Materiais_Ficha_Tecnica_Tabela_Consumo_Tabela_Consumo"

                    ' Base filter from the index rule above. With "> 0", code 0 is never listed.
                    vCampos_Where = "(CD_TABELA > 0)"
                    ' Blank or whitespace-only text adds no condition, so the branch lists every
                    ' row that passes the base filter.
                    If Trim(txt_Texto.Text) <> "" Then
                        ' Only field indices 0 and 1 add a condition in this branch. Index 2, or
                        ' -1 when nothing is selected, matches no Case, so the typed text is
                        ' ignored and every row that passes the base filter is listed. The Users
                        ' branch further down is the only one with a Case for index 2.
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Code search is an exact equality on the integer produced by the
                                ' normalisation above. A negative code such as "-3" parses but
                                ' finds nothing under a "> 0" or "> -1" filter.
                                vCampos_Where = vCampos_Where & " AND (CD_TABELA =" & txt_Texto.Text & ")"
                            Case 1
                                ' Index 0 of cmb_Metodo means "starts with" (text followed by %);
                                ' any other index means "contains" (% on both sides). Every
                                ' description search below uses the same pattern.
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    ' Example with starts-with: the text Agu gives "(CD_TABELA >
                                    ' 0) AND (DS_TABELA Like 'Agu%')". Description text is not
                                    ' trimmed before it goes into the pattern. Text typed as "
                                    ' Agu" passes the Trim check above but keeps its two leading
                                    ' blanks inside the LIKE pattern, so it only matches
                                    ' descriptions that begin with those blanks.
                                    vCampos_Where = vCampos_Where & " AND (DS_TABELA Like '" & txt_Texto.Text & "%')"
                                Else
                                    ' Only single quotes are stripped from the text, so a typed %
                                    ' or _ reaches the pattern and acts as a LIKE wildcard. With
                                    ' contains, the text ana produces '%ana%', which also matches
                                    ' a description such as Banana.
                                    vCampos_Where = vCampos_Where & " AND (DS_TABELA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' The aliases keep the grid columns named CD_CODIGO and DS_NOME whatever the
                    ' table, so a new branch must return these two names as well.
                    vQuery = "SELECT CD_TABELA AS CD_CODIGO, DS_TABELA AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_TABELA_CONSUMO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_TABELA"

                    ' This string also names the DataTable inside vDataSet. The binding step looks
                    ' the table up by this name, so it must match the name under which
                    ' Set_Data_Pesquisa stores the filled table.
                    vNomeObjeto = "DBO.SEL_MATERIAIS_TABELA_CONSUMO"


                ' Select Case tests the Case lists from top to bottom and runs only the first one
                ' that holds the key, so a key listed in two branches would only reach the upper
                ' one. These keys read SEL_STATUS_ORDEM_SERVICO. The keys of the Status branch
                ' further down read TBL_STATUS instead, although both return CD_STATUS and
                ' DS_STATUS.
                Case "frm_Status_Ordem_Servico_Status_Situacao_OS",
                     "frm_Ordem_Servico_Agrupamento",
                     "frm_Ordem_Servico_Agrupamento_Status_Situacao_Filtro",
                     "frm_Ordem_Servico_Status_Situacao_OS",
                     "frm_Orcamentos_Configuracoes_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Status_Situacao_Orcamento",
                     "frm_Orcamentos_Balcao_Status_Situacao_Orcamento",
                     "frm_Ordem_Servico_Configuracoes_Status_Situacao_OS",
                     "frm_Rel_Faturamento_Status_Situacao_OS"

                    ' Order of service and budget screens all share this one status view.
                    vCampos_Where = "(CD_STATUS > 0)"
                    ' This view has no caller-specific restriction, so the typed text is applied
                    ' directly on top of the base filter.
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: typing 3 with the code field gives "(CD_STATUS > 0) AND
                                ' (CD_STATUS =3)". Typing 0 gives "(CD_STATUS > 0) AND (CD_STATUS
                                ' =0)", which can never match, so status 0 cannot be found even by
                                ' its code.
                                vCampos_Where = vCampos_Where & " AND (CD_STATUS =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_STATUS Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_STATUS Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' Rows come back sorted by code ascending whatever search field was used; a
                    ' description search does not change the order.
                    vQuery = "SELECT CD_STATUS AS CD_CODIGO, DS_STATUS AS DS_NOME" _
                            & " FROM DBO.SEL_STATUS_ORDEM_SERVICO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_STATUS"

                    vNomeObjeto = "DBO.SEL_STATUS_ORDEM_SERVICO"

                ' All these history keys read the same view and share one base filter. Whether a
                ' caller also sees inactive histories is decided by the nested Select Case below,
                ' not by this list.
                Case "frm_Contabil_Historicos_Historicos",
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
                     "frm_Filial_Recebimentos_Adiantamento_Historicos",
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

                    ' The positive-code filter comes first. The active flag is appended next, and
                    ' the typed text after it.
                    vCampos_Where = "(CD_HISTORICO > 0)"

                    ' Every history caller except frm_Contabil_Historicos_Historicos is limited to
                    ' active rows (X_ATIVO = 1). That screen matches the empty Case and therefore
                    ' also sees inactive histories.
                    Select Case Variaveis.frm_Chamou
                        Case "frm_Contabil_Historicos_Historicos"
                        Case Else
                            vCampos_Where += " AND (X_ATIVO = 1)"
                    End Select


                    ' Example: frm_Materiais_Historicos with code 12 typed builds "(CD_HISTORICO >
                    ' 0) AND (X_ATIVO = 1) AND (CD_HISTORICO = 12)", so history 12 is not found
                    ' there when its X_ATIVO is not 1. frm_Contabil_Historicos_Historicos finds it
                    ' with "(CD_HISTORICO > 0) AND (CD_HISTORICO = 12)".
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_HISTORICO = " & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_HISTORICO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_HISTORICO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' X_ATIVO is used only in WHERE. The grid receives only code and description,
                    ' so the list gives no sign of which rows are inactive.
                    vQuery = "SELECT CD_HISTORICO AS CD_CODIGO, DS_HISTORICO AS DS_NOME" _
                            & " FROM DBO.SEL_CONTABIL_HISTORICOS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_HISTORICO"

                    vNomeObjeto = "DBO.SEL_CONTABIL_HISTORICOS"

                ' Atendimentos
                Case "frm_Tipo_Atendimento",
                     "frm_Compras_Configuracoes_Tipo_Atendimento",
                     "frm_Rel_Faturamento_Tipo_Atendimento",
                     "frm_Ordem_Servico_Tipo_Atendimento",
                     "frm_Ordem_Servico_Simplificado_Tipo_Atendimento",
                     "frm_Usuarios_Tipo_Atendimento"


                    ' Example with contains: the text Ext builds "(CD_TIPO_ATENDIMENTO > 0) AND
                    ' (DS_TIPO_ATENDIMENTO Like '%Ext%')". It lists every positive-coded service
                    ' type with Ext anywhere in its description.
                    vCampos_Where = "(CD_TIPO_ATENDIMENTO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_TIPO_ATENDIMENTO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_ATENDIMENTO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_ATENDIMENTO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_TIPO_ATENDIMENTO AS CD_CODIGO, DS_TIPO_ATENDIMENTO AS DS_NOME" _
                            & " FROM DBO.TBL_TIPO_ATENDIMENTO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_TIPO_ATENDIMENTO"

                    vNomeObjeto = "DBO.TBL_TIPO_ATENDIMENTO"

                ' No key in this list gets a restriction of its own, so each of them sees the same
                ' positive-coded budget types.
                Case "frm_Tipo_Orcamento_Tipo_Orcamento",
                     "frm_Materiais_Atualiza_Estoque_Minimo_Filial_Tipo_Orcamento",
                     "frm_Clientes_Tipo_Orcamento",
                     "frm_Orcamentos_Tipo_Orcamento",
                     "frm_Orcamentos_Balcao_Tipo_Orcamento",
                     "frm_Orcamentos_Configuracoes_Tipo_Orcamento"

                    vCampos_Where = "(CD_TIPO_ORCAMENTO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: code 2 gives "(CD_TIPO_ORCAMENTO > 0) AND
                                ' (CD_TIPO_ORCAMENTO =2)". Because of the extra column, the result
                                ' still has one row per budget type, now with three fields.
                                vCampos_Where = vCampos_Where & " AND (CD_TIPO_ORCAMENTO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_ORCAMENTO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_ORCAMENTO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' This branch returns a third column, VL_FRETE, beside the usual code and
                    ' name, so the selected row also carries the freight value of the budget type.
                    vQuery = "SELECT CD_TIPO_ORCAMENTO AS CD_CODIGO, DS_TIPO_ORCAMENTO AS DS_NOME, VL_FRETE" _
                            & " FROM DBO.TBL_TIPO_ORCAMENTO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_TIPO_ORCAMENTO"

                    ' AutoGenerateColumns is turned off in Alinha_Header when the form loads.
                    ' Binding this table therefore adds no grid column for VL_FRETE on its own,
                    ' and the value stays in the bound row.
                    vNomeObjeto = "DBO.TBL_TIPO_ORCAMENTO"

                ' Departamentos
                Case "frm_Departamentos_Departamentos",
                     "frm_Contatos_Departamentos",
                     "frm_Usuarios_Departamentos",
                     "frm_Usuarios_Departamentos_Permitidos_Departamentos",
                     "frm_Agenda_Compromissos_Itens_Departamentos",
                     "frm_Entidades_Funcionario_Salarios_Departamentos",
                     "frm_Orcamentos_Itens_Departamento",
                     "frm_Ordem_Servico_Produtos_Departamento",
                     "frm_Ordem_Servico_Servicos_Departamento"


                    ' Example: code 7 gives "(CD_DEPARTAMENTO > 0) AND (CD_DEPARTAMENTO =7)".
                    ' Starts-with Fin gives "(CD_DEPARTAMENTO > 0) AND (DS_DEPARTAMENTO Like
                    ' 'Fin%')".
                    vCampos_Where = "(CD_DEPARTAMENTO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_DEPARTAMENTO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_DEPARTAMENTO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_DEPARTAMENTO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_DEPARTAMENTO AS CD_CODIGO, DS_DEPARTAMENTO AS DS_NOME" _
                            & " FROM DBO.SEL_DEPARTAMENTOS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_DEPARTAMENTO"

                    vNomeObjeto = "DBO.SEL_DEPARTAMENTOS"

                ' Grades Tributárias
                Case "frm_Grade_Tributaria_Grade_Tributaria",
                     "frm_Importar_NFe_NotaFiscal_Entrada_Grade_Tributaria",
                     "frm_Importar_NFe_Outras_Notas_Grade_Tributaria",
                     "frm_Materiais_Grade_Tributaria",
                     "frm_Materiais_SubGrupo_Grade_Tributaria"


                    ' Tax grids follow the plain pattern: the base "(CD_GRADE > 0)" and at most
                    ' one text condition. Example: starts-with ICMS gives "(CD_GRADE > 0) AND
                    ' (DS_GRADE Like 'ICMS%')".
                    vCampos_Where = "(CD_GRADE > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_GRADE =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_GRADE Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_GRADE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' Sorted by CD_GRADE, so with an empty text box the first grid row is the
                    ' lowest positive grid code.
                    vQuery = "SELECT CD_GRADE AS CD_CODIGO, DS_GRADE AS DS_NOME" _
                            & " FROM DBO.SEL_GRADE_TRIBUTARIA" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_GRADE"

                    vNomeObjeto = "DBO.SEL_GRADE_TRIBUTARIA"

                ' Portador
                Case "frm_Financeiro_Portador_Portador",
                     "frm_Financeiro_GNRE_Portador",
                     "frm_Financeiro_Titulos_APagar_Portador",
                     "frm_Financeiro_Titulos_AReceber_Portador"


                    ' Example: the text 0042 with the code field has already been rewritten to 42
                    ' by the normalisation. This branch then builds "(CD_PORTADOR > 0) AND
                    ' (CD_PORTADOR =42)", and the box now shows 42.
                    vCampos_Where = "(CD_PORTADOR > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex

                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_PORTADOR =" & txt_Texto.Text & ")"

                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_PORTADOR Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_PORTADOR Like '%" & txt_Texto.Text & "%')"
                                End If

                        End Select
                    End If

                    vQuery = "SELECT CD_PORTADOR AS CD_CODIGO, DS_PORTADOR AS DS_NOME" &
                             " FROM DBO.SEL_FINANCEIRO_PORTADOR" &
                             " WHERE (" & vCampos_Where & ")" &
                             " ORDER BY CD_PORTADOR"

                    vNomeObjeto = "DBO.SEL_FINANCEIRO_PORTADOR"

                ' Linhas
                Case "frm_Financeiro_Cheques_Linhas_Linha",
                     "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha",
                     "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"


                    ' The base filter names the column with its table. The later CD_LINHA
                    ' comparisons are unqualified and resolve against the single table in FROM.
                    vCampos_Where = "(TBL_FINANCEIRO_CHEQUES_LINHAS.CD_LINHA > 0)"
                    ' Three cheque-line keys share this table. Example: contains Pre builds
                    ' "(TBL_FINANCEIRO_CHEQUES_LINHAS.CD_LINHA > 0) AND (DS_LINHA Like '%Pre%')".
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex

                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_LINHA =" & txt_Texto.Text & ")"

                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_LINHA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_LINHA Like '%" & txt_Texto.Text & "%')"
                                End If

                        End Select
                    End If

                    vQuery = "SELECT CD_LINHA AS CD_CODIGO, DS_LINHA AS DS_NOME" & _
                             " FROM DBO.TBL_FINANCEIRO_CHEQUES_LINHAS" & _
                             " WHERE (" & vCampos_Where & ")" & _
                             " ORDER BY CD_LINHA"

                    vNomeObjeto = "DBO.TBL_FINANCEIRO_CHEQUES_LINHAS"

                ' Wallet lookups take up to four steps: the base filter, an optional replacement
                ' by the authorised-wallet clause, the typed text, and then a purchase or sale
                ' flag. The nested lists below are matched separately from this one. A new wallet
                ' caller that needs a restriction must be added here and to the right nested list.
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

                    ' Example for frm_Clientes_Carteira with starts-with Bol. The clause begins as
                    ' "(CD_CARTEIRA > 0)", becomes "(CD_CARTEIRA > 0) AND (DS_CARTEIRA Like
                    ' 'Bol%')", and ends as "... AND (X_SOMENTE_VENDA = 1)".
                    vCampos_Where = "(CD_CARTEIRA > 0)"

                    ' For four callers the base filter is replaced, not extended, by the clause
                    ' Get_Carteira_Autorizada_Pesquisa builds from the client or entity code on
                    ' the calling screen. The " AND ..." clauses added afterwards rely on that
                    ' returned text being a complete condition. frm_Pedidos_Carteira hits an empty
                    ' Case and keeps the plain CD_CARTEIRA > 0 filter.
                    Select Case Variaveis.frm_Chamou
                        Case "frm_Notas_Faturamento_Carteira"
                            ' The client code is read through the default instance of
                            ' frm_Notas_Faturamento. It reflects the open screen only when that
                            ' screen was shown as its default instance; the same holds for the
                            ' other three callers.
                            vCampos_Where = Get_Carteira_Autorizada_Pesquisa(frm_Notas_Faturamento.txt_Cliente.Text)
                        Case "frm_Pedidos_Carteira"
                        Case "frm_Pre_Venda_Carteira"
                            ' Reads the client box of the default frm_Pre_Venda instance and
                            ' passes its text on as it is. Whatever clause comes back is used
                            ' unchanged as the start of the filter.
                            vCampos_Where = Get_Carteira_Autorizada_Pesquisa(frm_Pre_Venda.txt_Cliente.Text)
                        Case "frm_Orcamentos_Carteira"
                            vCampos_Where = Get_Carteira_Autorizada_Pesquisa(frm_Orcamentos.txt_Cliente.Text)
                        Case "frm_Outras_Notas_Carteira"
                            ' For other invoices the entity box is read instead of a client box.
                            ' The operation label of the same screen picks the purchase or sale
                            ' flag further down, so both values come from frm_Outras_Notas.
                            vCampos_Where = Get_Carteira_Autorizada_Pesquisa(frm_Outras_Notas.txt_Entidade.Text)
                    End Select

                    ' The text filter has to come after the authorised-wallet assignment above.
                    ' Otherwise that assignment would overwrite the typed condition instead of
                    ' being narrowed by it.
                    If Trim(txt_Texto.Text) <> "" Then
                        ' Example for frm_Outras_Notas_Carteira with the label ENTRADA and code 3:
                        ' "<clause returned by Get_Carteira_Autorizada_Pesquisa> AND (CD_CARTEIRA
                        ' =3) AND (X_SOMENTE_COMPRA = 1)".
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_CARTEIRA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_CARTEIRA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_CARTEIRA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' Purchase or sale restriction. Callers in the first list see only wallets
                    ' flagged for purchases, callers in the second list only wallets flagged for
                    ' sales, and any other caller sees both kinds.
                    Select Case Variaveis.frm_Chamou

                        ' Somente Entrada
                        Case "frm_NotaFiscal_Entrada_Carteira",
                             "frm_Financeiro_GNRE_Carteira",
                             "frm_Financeiro_Impressao_Coletiva_Duplicata_Carteira",
                             "frm_Financeiro_Titulos_APagar_Carteira",
                             "frm_Compras_Ordem_Compra_Carteira",
                             "frm_Compras_Cotacao_Carteira",
                             "frm_Fornecedor_Carteira",
                             "frm_Importar_NFe_NotaFiscal_Entrada_Carteira",
                             "frm_Importar_NFe_Outras_Notas_Carteira"

                            ' Appended after the text condition. All parts are joined by AND, so
                            ' this order changes the wording of the query but not which rows
                            ' match.
                            vCampos_Where += " AND (X_SOMENTE_COMPRA = 1)"

                        ' Somente Saida
                        Case "frm_Notas_Faturamento_Carteira",
                             "frm_Financeiro_Titulos_AReceber_Carteira",
                             "frm_Orcamentos_Carteira",
                             "frm_Entidades_Condicoes_Especiais_Carteira",
                             "frm_Clientes_Carteira",
                             "frm_CTe_Carteira",
                             "frm_Pedidos_Rapido_Carteira",
                             "frm_Pedidos_Carteira",
                             "frm_Pedidos_Balcao_Carteira",
                             "frm_Ordem_Servico_Carteira",
                             "frm_Pre_Venda_Carteira",
                             "frm_Pedidos_Configuracoes_Carteira",
                             "frm_Tabela_Precos_Itens_Carteira"

                            ' The sale-side callers include frm_Pedidos_Carteira, which kept the
                            ' plain base filter above. With a blank text box its whole clause is
                            ' "(CD_CARTEIRA > 0) AND (X_SOMENTE_VENDA = 1)".
                            vCampos_Where += " AND (X_SOMENTE_VENDA = 1)"

                        ' Entrada / Saida
                        Case "frm_Outras_Notas_Carteira"

                            ' The label must read exactly "ENTRADA" to get purchase wallets. Any
                            ' other text, including an empty label, falls to the sale restriction.
                            If frm_Outras_Notas.lbl_Operacao.Text = "ENTRADA" Then
                                vCampos_Where += " AND (X_SOMENTE_COMPRA = 1)"
                            Else
                                vCampos_Where += " AND (X_SOMENTE_VENDA = 1)"
                            End If

                    End Select

                    vQuery = "SELECT CD_CARTEIRA AS CD_CODIGO, DS_CARTEIRA AS DS_NOME" _
                            & " FROM DBO.SEL_FINANCEIRO_CARTEIRA" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_CARTEIRA"

                    vNomeObjeto = "DBO.SEL_FINANCEIRO_CARTEIRA"

                ' Many keys here pair with a wallet key of the same screen, such as ..._Carteira
                ' and ..._FrPagto. The two lists are kept apart, so adding a screen to one does
                ' not add it to the other.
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
                     "frm_Rel_Contabil_FrPagto",
                     "frm_Rel_Financeiro_FrPagto",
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

                    ' Example for frm_Compras_Cotacao_FrPagto with contains Vista:
                    ' "(CD_FORMA_PAGAMENTO > 0) AND (DS_FORMA_PAGAMENTO Like '%Vista%') AND
                    ' (X_SOMENTE_COMPRA = 1)".
                    vCampos_Where = "(CD_FORMA_PAGAMENTO > 0)"

                    ' Same scheme as the wallet branch. For these four callers,
                    ' Get_Forma_Pagamento_Autorizada_Pesquisa replaces the base filter with the
                    ' payment terms authorised for the client or entity on the calling screen.
                    ' frm_Pedidos_FrPagto keeps the plain "> 0" filter.
                    Select Case Variaveis.frm_Chamou
                        Case "frm_Notas_Faturamento_FrPagto"
                            ' Uses the client code of the default frm_Notas_Faturamento instance.
                            ' The same key later also gets the sale-only flag, so its final filter
                            ' is the authorised-terms clause, then any text, then X_SOMENTE_VENDA
                            ' = 1.
                            vCampos_Where = Get_Forma_Pagamento_Autorizada_Pesquisa(frm_Notas_Faturamento.txt_Cliente.Text)
                        Case "frm_Pedidos_FrPagto"
                        Case "frm_Pre_Venda_FrPagto"
                            vCampos_Where = Get_Forma_Pagamento_Autorizada_Pesquisa(frm_Pre_Venda.txt_Cliente.Text)
                        Case "frm_Orcamentos_FrPagto"
                            vCampos_Where = Get_Forma_Pagamento_Autorizada_Pesquisa(frm_Orcamentos.txt_Cliente.Text)
                        Case "frm_Outras_Notas_FrPagto"
                            vCampos_Where = Get_Forma_Pagamento_Autorizada_Pesquisa(frm_Outras_Notas.txt_Entidade.Text)
                    End Select

                    ' Must stay after the authorised-terms assignment, which would otherwise
                    ' discard the typed condition.
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_FORMA_PAGAMENTO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_FORMA_PAGAMENTO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_FORMA_PAGAMENTO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' Same purchase/sale split as for wallets. Callers outside both lists get
                    ' every payment term; this includes the report and configuration screens.
                    Select Case Variaveis.frm_Chamou

                        ' Somente Entrada
                        Case "frm_NotaFiscal_Entrada_FrPagto",
                             "frm_Financeiro_Titulos_APagar_FrPagto",
                             "frm_Compras_Ordem_Compra_FrPagto",
                             "frm_Compras_Cotacao_FrPagto",
                             "frm_Fornecedor_FrPagto",
                             "frm_Importar_Lancamentos_FrPagto",
                             "frm_Importar_NFe_NotaFiscal_Entrada_FrPagto",
                             "frm_Importar_NFe_Outras_Notas_FrPagto",
                             "frm_Financeiro_Boletos_Impressao_Coletiva_FrPagto"

                            ' frm_Financeiro_Boletos_Impressao_Coletiva_FrPagto is in this
                            ' purchase-only list. Its wallet counterpart,
                            ' frm_Financeiro_Boletos_Impressao_Coletiva_Carteira, is in neither
                            ' wallet list. On that screen the payment-term lookup is narrowed to
                            ' purchase terms and the wallet lookup is not narrowed.
                            vCampos_Where += " AND (X_SOMENTE_COMPRA = 1)"

                        ' Somente Saida
                        Case "frm_Notas_Faturamento_FrPagto",
                             "frm_Financeiro_Titulos_AReceber_FrPagto",
                             "frm_Orcamentos_FrPagto",
                             "frm_Entidades_Condicoes_Especiais_FrPagto",
                             "frm_Clientes_FrPagto",
                             "frm_CTe_FrPagto",
                             "frm_Pedidos_Rapido_FrPagto",
                             "frm_Pedidos_FrPagto",
                             "frm_Pedidos_Balcao_FrPagto",
                             "frm_Ordem_Servico_FrPagto",
                             "frm_Pre_Venda_FrPagto",
                             "frm_Pedidos_Configuracoes_FrPagto",
                             "frm_Tabela_Precos_Itens_FrPagto"

                            ' frm_Pre_Venda_FrPagto gets both the authorised-terms clause and this
                            ' flag. With nothing typed its clause is "<returned clause> AND
                            ' (X_SOMENTE_VENDA = 1)".
                            vCampos_Where += " AND (X_SOMENTE_VENDA = 1)"


                        ' Entrada / Saida
                        Case "frm_Outras_Notas_FrPagto"

                            ' Same exact "ENTRADA" rule as for wallets: any other label text means
                            ' sale terms.
                            If frm_Outras_Notas.lbl_Operacao.Text = "ENTRADA" Then
                                vCampos_Where += " AND (X_SOMENTE_COMPRA = 1)"
                            Else
                                vCampos_Where += " AND (X_SOMENTE_VENDA = 1)"
                            End If

                    End Select

                    vQuery = "SELECT CD_FORMA_PAGAMENTO AS CD_CODIGO, DS_FORMA_PAGAMENTO AS DS_NOME" _
                            & " FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_FORMA_PAGAMENTO"

                    vNomeObjeto = "DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO"


                ' Three keys, from analysis-report and material screens, share one characteristics
                ' view. None of them adds a restriction.
                Case "frm_Laudo_Analise_Caracteristicas_Caracteristicas",
                     "frm_Laudo_Analise_Caracteristicas_Quimicas_Caracteristicas",
                     "frm_Materiais_Caracteristicas_Caracteristicas"


                    ' Example with starts-with Dens: "(CD_CARACTERISTICA > 0) AND
                    ' (DS_CARACTERISTICA Like 'Dens%')". Typing code 15 instead gives
                    ' "(CD_CARACTERISTICA > 0) AND (CD_CARACTERISTICA =15)".
                    vCampos_Where = "(CD_CARACTERISTICA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_CARACTERISTICA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_CARACTERISTICA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_CARACTERISTICA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_CARACTERISTICA AS CD_CODIGO, DS_CARACTERISTICA AS DS_NOME" _
                            & " FROM DBO.SEL_LAUDO_ANALISE_CARACTERISTICAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_CARACTERISTICA"

                    vNomeObjeto = "DBO.SEL_LAUDO_ANALISE_CARACTERISTICAS"


                ' Sales, purchase and invoice screens all reach this one freight table, and each
                ' of them sees the same rows.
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

                    ' Freight uses "> -1", so code 0 is a selectable freight option here, unlike
                    ' most lookups in this method.
                    vCampos_Where = "(CD_FRETE > -1)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: typing 0 with the code field gives "(CD_FRETE > -1) AND
                                ' (CD_FRETE =0)", which finds freight 0. The same input in a "> 0"
                                ' branch, such as wallets, finds nothing.
                                vCampos_Where = vCampos_Where & " AND (CD_FRETE =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_FRETE Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_FRETE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_FRETE AS CD_CODIGO, DS_FRETE AS DS_NOME" _
                            & " FROM DBO.TBL_FRETES" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_FRETE"

                    vNomeObjeto = "DBO.TBL_FRETES"

                ' Tipos de Entidades
                Case "frm_Entidades_Tipos_Tipos",
                     "frm_Rel_Faturamento_Tipos",
                     "frm_Contatos_Tipos",
                     "frm_Rel_Financeiro_Tipos",
                     "frm_Clientes_Tipos",
                     "frm_Rel_Cadastros_Tipos",
                     "frm_Fornecedor_Tipos"


                    ' CD_TIPO here is the entity type from SEL_ENTIDADES_TIPO, filtered with ">
                    ' 0". The material-type branch further down also returns a CD_TIPO, but from
                    ' TBL_MATERIAIS_TIPOS with "> -1". The caller key alone decides which of the
                    ' two is used.
                    vCampos_Where = "(CD_TIPO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_TIPO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_TIPO AS CD_CODIGO, DS_TIPO AS DS_NOME" _
                            & " FROM DBO.SEL_ENTIDADES_TIPO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_TIPO"

                    vNomeObjeto = "DBO.SEL_ENTIDADES_TIPO"

                ' Grupos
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


                    ' Example: contains Atac gives "(CD_GRUPO > 0) AND (DS_GRUPO Like '%Atac%')".
                    ' Code 5 gives "(CD_GRUPO > 0) AND (CD_GRUPO =5)".
                    vCampos_Where = "(CD_GRUPO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_GRUPO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_GRUPO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_GRUPO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_GRUPO AS CD_CODIGO, DS_GRUPO AS DS_NOME" _
                            & " FROM DBO.SEL_ENTIDADES_GRUPO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_GRUPO"

                    vNomeObjeto = "DBO.SEL_ENTIDADES_GRUPO"

                ' Classificação
                Case "frm_Entidades_Classificacao_Classificacao",
                     "frm_Contatos_Classificacao",
                     "frm_Fornecedor_Classificacao",
                     "frm_Grade_Tributaria_Itens_Classificacao",
                     "frm_Tabela_Precos_Manutencao_Classificacao",
                     "frm_Materiais_Promocao_Agrupamento_Classificacao",
                     "frm_Clientes_Classificacao"

                    ' This branch and the materials classification branch below both filter on
                    ' CD_CLASSIFICACAO and DS_CLASSIFICACAO, but on different objects:
                    ' SEL_ENTIDADES_CLASSIFICACAO here and SEL_MATERIAIS_CLASSIFICACAO there.
                    ' frm_Clientes_Classificacao and frm_Materiais_Classificacao therefore get
                    ' unrelated lists.
                    vCampos_Where = "(CD_CLASSIFICACAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_CLASSIFICACAO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_CLASSIFICACAO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_CLASSIFICACAO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_CLASSIFICACAO AS CD_CODIGO, DS_CLASSIFICACAO AS DS_NOME" _
                            & " FROM DBO.SEL_ENTIDADES_CLASSIFICACAO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_CLASSIFICACAO"

                    vNomeObjeto = "DBO.SEL_ENTIDADES_CLASSIFICACAO"

                ' frm_Materiais_Marca_Marca and frm_Materiais_Marca are separate keys. Each must
                ' be spelled exactly as the calling screen sets it.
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

                    ' Example: starts-with Sam gives "(CD_MARCA > 0) AND (DS_MARCA Like 'Sam%')".
                    ' With a blank text box every positive brand code is listed in code order.
                    vCampos_Where = "(CD_MARCA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MARCA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MARCA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MARCA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MARCA AS CD_CODIGO, DS_MARCA AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_MARCA" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MARCA"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_MARCA"

                ' Modulos e Models
                Case "frm_Formularios_Modulos_Modulos",
                     "frm_Formularios_Modulos"

                    ' Only two keys reach the module table. Example: code 4 gives "(CD_MODULO > 0)
                    ' AND (CD_MODULO =4)".
                    vCampos_Where = "(CD_MODULO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MODULO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MODULO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MODULO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MODULO AS CD_CODIGO, DS_MODULO AS DS_NOME" _
                            & " FROM DBO.TBL_FORMULARIOS_MODULOS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MODULO"

                    vNomeObjeto = "DBO.TBL_FORMULARIOS_MODULOS"

                ' Materiais - Classificação
                Case "frm_Materiais_Classificacao_Classificacao",
                     "frm_Materiais_Classificacao",
                     "frm_Materiais_Etiquetas_Classificacao",
                     "frm_Materiais_Manutencao_Classificacao",
                     "frm_Rel_Materiais_Classificacao"

                    ' Example: contains Ferr gives "(CD_CLASSIFICACAO > 0) AND (DS_CLASSIFICACAO
                    ' Like '%Ferr%')", run against SEL_MATERIAIS_CLASSIFICACAO.
                    vCampos_Where = "(CD_CLASSIFICACAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_CLASSIFICACAO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_CLASSIFICACAO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_CLASSIFICACAO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_CLASSIFICACAO AS CD_CODIGO, DS_CLASSIFICACAO AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_CLASSIFICACAO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_CLASSIFICACAO"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_FORMAS"

                ' Materiais - Formas
                Case "frm_Materiais_Formas_Formas",
                     "frm_Materiais_Formas"

                    ' Uses "> -1", so code 0 is listed.
                    vCampos_Where = "(CD_FORMA  > -1)"
                    ' Example: code 0 gives "(CD_FORMA  > -1) AND (CD_FORMA =0)" and finds shape
                    ' 0. The double blank inside the base filter does not change the SQL.
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_FORMA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_FORMA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_FORMA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' This list is ordered by description, not by code as in the other branches.
                    vQuery = "SELECT CD_FORMA AS CD_CODIGO, DS_FORMA AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_FORMAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY DS_FORMA"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_FORMAS"

                ' One of the two keys, txt_Dispostivo_Dispositivo_Peso, is used as it stands. The
                ' calling screen must set exactly that string for this branch to run.
                Case "frm_Materiais_Formas_Dispositivo_Peso_Dispositivo_Peso",
                      "txt_Dispostivo_Dispositivo_Peso"

                    ' Example: code 2 gives "(CD_DISPOSITIVO > 0) AND (CD_DISPOSITIVO =2)".
                    ' Starts-with Bal gives "(CD_DISPOSITIVO > 0) AND (DS_DISPOSITIVO Like
                    ' 'Bal%')".
                    vCampos_Where = "(CD_DISPOSITIVO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_DISPOSITIVO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_DISPOSITIVO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_DISPOSITIVO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_DISPOSITIVO AS CD_CODIGO, DS_DISPOSITIVO AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_FORMAS_DISPOSITIVOS_PESO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_DISPOSITIVO"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_FORMAS_DISPOSITIVOS_PESO"

                Case "frm_Funcao_Funcao",
                     "frm_Entidades_Funcionario_Salarios_Funcao"

                    ' Example: starts-with Aux gives "(CD_FUNCAO > 0) AND (DS_FUNCAO Like
                    ' 'Aux%')", run against TBL_ENTIDADES_FUNCOES.
                    vCampos_Where = "(CD_FUNCAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_FUNCAO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_FUNCAO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_FUNCAO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_FUNCAO AS CD_CODIGO, DS_FUNCAO AS DS_NOME" _
                            & " FROM DBO.TBL_ENTIDADES_FUNCOES" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_FUNCAO"

                    vNomeObjeto = "DBO.TBL_ENTIDADES_FUNCOES"

                ' Material and service screens share one genre table; frm_Servicos_Genero reads
                ' TBL_MATERIAIS_GENERO just as the material keys do.
                Case "frm_Materiais_Genero_Genero",
                     "frm_Materiais_Genero",
                     "frm_Servicos_Genero"

                    ' Example: code 9 gives "(CD_GENERO > 0) AND (CD_GENERO =9)".
                    vCampos_Where = "(CD_GENERO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_GENERO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_GENERO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_GENERO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_GENERO AS CD_CODIGO, DS_GENERO AS DS_NOME" _
                            & " FROM DBO.TBL_MATERIAIS_GENERO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_GENERO"

                    vNomeObjeto = "DBO.TBL_MATERIAIS_GENERO"

                Case "frm_Materiais_Medidas_Medidas",
                     "frm_Materiais_Medidas"

                    ' Example: contains kg gives "(CD_MEDIDA > 0) AND (DS_MEDIDA Like '%kg%')". A
                    ' measure described only as KG may or may not match, depending on how the
                    ' database compares case.
                    vCampos_Where = "(CD_MEDIDA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MEDIDA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MEDIDA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MEDIDA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MEDIDA AS CD_CODIGO, DS_MEDIDA AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_MEDIDAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MEDIDA"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_MEDIDAS"

                ' These four keys get models from SEL_MATERIAIS_MODELO. The printer-model keys
                ' further down also filter CD_MODELO and DS_MODELO, but on
                ' TBL_PDV_IMPRESSORAS_MODELOS.
                Case "frm_Materiais_Modelo_Modelo",
                     "frm_Ordem_Servico_Modelo",
                     "frm_Ordem_Servico_Produtos_Modelo",
                     "frm_Ordem_Servico_Equipamentos_Modelo"

                    ' Example: starts-with XR gives "(CD_MODELO > 0) AND (DS_MODELO Like 'XR%')".
                    vCampos_Where = "(CD_MODELO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MODELO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MODELO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MODELO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MODELO AS CD_CODIGO, DS_MODELO AS DS_NOME" _
                            & " FROM DBO.SEL_MATERIAIS_MODELO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MODELO"

                    vNomeObjeto = "DBO.SEL_MATERIAIS_MODELO"

                ' Only the three keys listed here reach this branch. The nested range lists below
                ' test the key again, and only keys that appear both here and there get a range.
                Case "frm_Materiais_SitTributaria_IPI_IPI",
                     "frm_CME_SitTributaria_IPI_Entrada_IPI",
                     "frm_CME_SitTributaria_IPI_Saida_IPI"

                    ' Uses "> -1", so tax situation code 0 is listed.
                    vCampos_Where = "(CD_SITTRIBUTARIA_IPI > -1)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: the exit caller frm_CME_SitTributaria_IPI_Saida_IPI
                                ' typing 50 gets "(CD_SITTRIBUTARIA_IPI > -1) AND
                                ' (CD_SITTRIBUTARIA_IPI = 50) AND (CD_SITTRIBUTARIA_IPI > 49)",
                                ' which can return code 50.
                                vCampos_Where = vCampos_Where & " AND (CD_SITTRIBUTARIA_IPI = " & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_SITTRIBUTARIA_IPI Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_SITTRIBUTARIA_IPI Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    ' Entry callers see codes 0 to 49 and exit callers codes 50 and above.
                    ' frm_Materiais_SitTributaria_IPI_IPI matches neither branch and lists both
                    ' ranges. Because the range is appended after the text filter, a code outside
                    ' the caller's range finds nothing. For example, an entry caller searching 50
                    ' gets "(> -1) AND (= 50) AND (< 50)", which matches no row.
                    Select Case Variaveis.frm_Chamou

                        Case "frm_Materiais_SitTributaria_IPI_Entrada",
                             "frm_CME_SitTributaria_IPI_Entrada_IPI"

                            ' 49 is the highest code an entry caller can see. Code 0 is included
                            ' because the base filter is "> -1".
                            vCampos_Where += " AND (CD_SITTRIBUTARIA_IPI < 50)"

                        Case "frm_Materiais_SitTributaria_IPI_Saida",
                             "frm_CME_SitTributaria_IPI_Saida_IPI"

                            ' 50 is the lowest code an exit caller can see.
                            vCampos_Where += " AND (CD_SITTRIBUTARIA_IPI > 49)"

                    End Select

                    vQuery = "SELECT CD_SITTRIBUTARIA_IPI AS CD_CODIGO, DS_SITTRIBUTARIA_IPI AS DS_NOME" _
                            & " FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA_IPI" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_SITTRIBUTARIA_IPI"

                    vNomeObjeto = "DBO.TBL_MATERIAIS_SITTRIBUTARIA_IPI"

                ' Unlike the IPI branch, no range split is applied here: entry and exit CME
                ' callers both see every positive code.
                Case "frm_Materiais_SitTributaria_PIS_COFINS_PIS_COFINS",
                     "frm_CME_SitTributaria_PIS_COFINS_Entrada_PIS_COFINS",
                     "frm_CME_SitTributaria_PIS_COFINS_Saida_PIS_COFINS"

                    ' PIS/COFINS uses "> 0", so code 0 is not listed here even though the IPI
                    ' lookup does list it.
                    vCampos_Where = "(CD_SITTRIBUTARIA_PIS_COFINS > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: code 1 gives "(CD_SITTRIBUTARIA_PIS_COFINS > 0) AND
                                ' (CD_SITTRIBUTARIA_PIS_COFINS =1)".
                                vCampos_Where = vCampos_Where & " AND (CD_SITTRIBUTARIA_PIS_COFINS =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_SITTRIBUTARIA_PIS_COFINS Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_SITTRIBUTARIA_PIS_COFINS Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_SITTRIBUTARIA_PIS_COFINS AS CD_CODIGO, DS_SITTRIBUTARIA_PIS_COFINS AS DS_NOME" _
                            & " FROM DBO.TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_SITTRIBUTARIA_PIS_COFINS"

                    vNomeObjeto = "DBO.TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS"

                ' Five keys share the material-type table, and service screens read it through
                ' frm_Servicos_Tipos as well.
                Case "frm_Materiais_Tipos_Tipos",
                     "frm_Rel_Materiais_Tipos",
                     "frm_Tabela_Precos_Manutencao    ",
                     "frm_Materiais_Tipos",
                     "frm_Servicos_Tipos"

                    ' Uses "> -1", so material type 0 is listed.
                    vCampos_Where = "(CD_TIPO  > -1)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: typing 0 gives "(CD_TIPO  > -1) AND (CD_TIPO =0)" and
                                ' finds material type 0. The entity-type branch would drop that
                                ' row.
                                vCampos_Where = vCampos_Where & " AND (CD_TIPO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_TIPO AS CD_CODIGO, DS_TIPO AS DS_NOME" _
                            & " FROM DBO.TBL_MATERIAIS_TIPOS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_TIPO"

                    vNomeObjeto = "DBO.TBL_MATERIAIS_TIPOS"

                ' Two invoice screens reach this list with two keys each, one ending in _Mensagem
                ' and one in _Mensagem_SPED. Both keys get the same messages.
                Case "frm_Mensagem_Mensagem",
                     "frm_NotaFiscal_Entrada_Mensagem",
                     "frm_PesqCME_Mensagens_Mensagem",
                     "frm_Notas_Faturamento_Mensagem",
                     "frm_Outras_Notas_Mensagem",
                     "frm_Notas_Faturamento_Mensagem_SPED",
                     "frm_Outras_Notas_Mensagem_SPED",
                     "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Mensagem"

                    vCampos_Where = "(CD_MENSAGEM > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: code 10 gives "(CD_MENSAGEM > 0) AND (CD_MENSAGEM
                                ' =10)". Contains ICMS gives "(CD_MENSAGEM > 0) AND (DS_MENSAGEM
                                ' Like '%ICMS%')".
                                vCampos_Where = vCampos_Where & " AND (CD_MENSAGEM =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MENSAGEM Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MENSAGEM Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MENSAGEM AS CD_CODIGO, DS_MENSAGEM AS DS_NOME" _
                            & " FROM DBO.SEL_MENSAGENS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MENSAGEM"

                    vNomeObjeto = "DBO.SEL_MENSAGENS"

                ' Origens
                Case "frm_Origem_Origem",
                     "frm_Clientes_Origem",
                     "frm_Fornecedor_Origem",
                     "frm_Transportador_Origem",
                     "frm_Vendedor_Origem"

                    ' Example: starts-with Ind gives "(CD_ORIGEM > 0) AND (DS_ORIGEM Like
                    ' 'Ind%')", run against SEL_ENTIDADES_ORIGENS.
                    vCampos_Where = "(CD_ORIGEM > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_ORIGEM =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_ORIGEM Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_ORIGEM Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_ORIGEM AS CD_CODIGO, DS_ORIGEM AS DS_NOME" _
                            & " FROM DBO.SEL_ENTIDADES_ORIGENS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_ORIGEM"

                    vNomeObjeto = "DBO.SEL_ENTIDADES_ORIGENS"

                Case "frm_PDV_Impressoras_Modelo_Impressoras_Modelo",
                     "frm_PDV_Impressoras_Impressoras_Modelo"


                    ' Only the two printer-model keys reach this table. Example: code 3 gives
                    ' "(CD_MODELO > 0) AND (CD_MODELO =3)".
                    vCampos_Where = "(CD_MODELO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MODELO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MODELO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MODELO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MODELO AS CD_CODIGO, DS_MODELO AS DS_NOME" _
                            & " FROM DBO.TBL_PDV_IMPRESSORAS_MODELOS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MODELO"

                    vNomeObjeto = "DBO.TBL_PDV_IMPRESSORAS_MODELOS"

                Case "frm_Rotas_Rotas",
                     "frm_Montagem_Cargas_Rotas",
                     "frm_Montagem_Cargas_Detalhamento_Rotas"

                    ' Example: contains Sul gives "(CD_ROTA > 0) AND (DS_ROTA Like '%Sul%')".
                    vCampos_Where = "(CD_ROTA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_ROTA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_ROTA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_ROTA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_ROTA AS CD_CODIGO, DS_ROTA AS DS_NOME" _
                            & " FROM DBO.SEL_ROTAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_ROTA"

                    vNomeObjeto = "DBO.SEL_ROTAS"

                    ' Regiao
                Case "frm_Regiao_Regiao",
                     "frm_Clientes_Regiao",
                     "frm_Fornecedor_Regiao",
                     "frm_Transportador_Regiao",
                     "frm_Vendedor_Regiao",
                     "frm_Rel_Faturamento_Regiao",
                     "frm_Rel_Financeiro_Regiao"

                    ' Example: starts-with Nor gives "(CD_REGIAO > 0) AND (DS_REGIAO Like
                    ' 'Nor%')".
                    vCampos_Where = "(CD_REGIAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_REGIAO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_REGIAO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_REGIAO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_REGIAO AS CD_CODIGO, DS_REGIAO AS DS_NOME" _
                            & " FROM DBO.SEL_REGIAO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_REGIAO"

                    vNomeObjeto = "DBO.SEL_REGIAO"


                    ' Status
                Case "frm_Status_Status",
                     "frm_Rel_Faturamento_Status",
                     "frm_Rel_Compras_Status",
                     "frm_Ordem_Servico_Configuracoes_Status",
                     "frm_Orcamentos_Configuracoes_Status",
                     "frm_Compras_Cotacao_Status",
                     "frm_Compras_Solicitacao_Status",
                     "frm_Notas_Faturamento_Status",
                     "frm_Rel_Materiais_Status"


                    ' TBL_STATUS serves purchase, budget, order-of-service configuration, invoice
                    ' and report screens.
                    vCampos_Where = "(CD_STATUS > 0)"

                    ' Applied before the typed text, so a typed code can only narrow what is left
                    ' after these exclusions.
                    Select Case Variaveis.frm_Chamou
                        Case "frm_Orcamentos_Configuracoes_Status",
                             "frm_Ordem_Servico_Configuracoes_Status"

                            ' The two configuration callers never see status codes 2 and 4, nor
                            ' rows whose X_AGRUPAMENTO is not 0. The other status callers see
                            ' every positive code.
                            vCampos_Where += " AND (CD_STATUS <> 2 AND CD_STATUS <> 4) AND (X_AGRUPAMENTO = 0)"

                    End Select

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: frm_Orcamentos_Configuracoes_Status typing 4 builds
                                ' "(CD_STATUS > 0) AND (CD_STATUS <> 2 AND CD_STATUS <> 4) AND
                                ' (X_AGRUPAMENTO = 0) AND (CD_STATUS =4)", which returns nothing.
                                ' frm_Rel_Faturamento_Status typing 4 gets "(CD_STATUS > 0) AND
                                ' (CD_STATUS =4)".
                                vCampos_Where = vCampos_Where & " AND (CD_STATUS =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_STATUS Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_STATUS Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_STATUS AS CD_CODIGO, DS_STATUS AS DS_NOME" _
                            & " FROM DBO.TBL_STATUS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_STATUS"
                    vNomeObjeto = "DBO.TBL_STATUS"

                ' Moeda
                Case "frm_Financeiro_Moedas_Moeda",
                     "frm_Financeiro_Configuracoes_Moeda",
                     "frm_Financeiro_Configuracoes_Moeda_CP",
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

                    ' Example: code 1 gives "(CD_MOEDA > 0) AND (CD_MOEDA =1)". Starts-with Dol
                    ' gives "(CD_MOEDA > 0) AND (DS_MOEDA Like 'Dol%')".
                    vCampos_Where = "(CD_MOEDA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_MOEDA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_MOEDA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_MOEDA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_MOEDA AS CD_CODIGO, DS_MOEDA AS DS_NOME" _
                            & " FROM DBO.SEL_FINANCEIRO_MOEDAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_MOEDA"

                    vNomeObjeto = "DBO.SEL_FINANCEIRO_MOEDAS"

                ' The two payroll-import keys list configurations, and the grid's DS_NOME column
                ' shows DS_FILIAL. A configuration is therefore picked by that value rather than
                ' by a description of its own.
                Case "frm_Filial_Configuracoes_Importar_Folha_Pagamento",
                     "frm_Importar_Folha_Pagamento"

                    ' Code search runs on CD_CONFIGURACAO, but description search runs on
                    ' DS_FILIAL, the column shown as DS_NOME.
                    vCampos_Where = "(CD_CONFIGURACAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_CONFIGURACAO =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    ' Example: starts-with Cen gives "(CD_CONFIGURACAO > 0) AND
                                    ' (DS_FILIAL Like 'Cen%')".
                                    vCampos_Where = vCampos_Where & " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_CONFIGURACAO AS CD_CODIGO, DS_FILIAL AS DS_NOME" _
                            & " FROM DBO.SEL_CONFIGURACOES_IMPORTAR_FOLHA_PAGAMENTO" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_CONFIGURACAO"

                    vNomeObjeto = "DBO.SEL_CONFIGURACOES_IMPORTAR_FOLHA_PAGAMENTO"

                ' Usuarios
                Case "frm_Usuarios_Usuarios",
                     "frm_Agenda_Compromissos_Itens_Usuarios",
                     "frm_Computadores_Usuarios"


                    vCampos_Where = "(CD_CODUSUARIO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Example: code 8 gives "(CD_CODUSUARIO > 0) AND (CD_CODUSUARIO
                                ' =8)".
                                vCampos_Where = vCampos_Where & " AND (CD_CODUSUARIO =" & txt_Texto.Text & ")"

                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_USUARIO Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_USUARIO Like '%" & txt_Texto.Text & "%')"
                                End If

                            ' Users have a third search field: index 2 searches the login with the
                            ' same prefix/contains choice. The integer normalisation applies to
                            ' index 0 only, so login text is used as typed. The grid still shows
                            ' the user name, not the login.
                            Case 2
                                ' Example: a login search with starts-with jo gives
                                ' "(CD_CODUSUARIO > 0) AND (DS_LOGIN Like 'jo%')". Only index 0 is
                                ' parsed, so a login made only of digits is matched as text.
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_LOGIN Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_LOGIN Like '%" & txt_Texto.Text & "%')"
                                End If

                        End Select
                    End If

                    vQuery = "SELECT CD_CODUSUARIO AS CD_CODIGO, DS_USUARIO AS DS_NOME" &
                             " FROM DBO.SEL_USUARIOS" &
                             " WHERE (" & vCampos_Where & ")" &
                             " ORDER BY CD_CODUSUARIO"

                    vNomeObjeto = "DBO.SEL_USUARIOS"

                Case "frm_Tipo_Embalagem_Tipo_Embalagem",
                     "frm_Rel_Faturamento_Tipo_Embalagem",
                     "frm_Pedidos_Itens_Tipo_Embalagem",
                     "frm_Pedidos_Rapido_Tipo_Embalagem",
                     "frm_Pedidos_Balcao_Tipo_Embalagem",
                     "frm_Materiais_Tipo_Embalagem",
                     "frm_Orcamentos_Balcao_Tipo_Embalagem"


                    ' Example: contains Caixa gives "(CD_TIPO_EMBALAGEM > 0) AND
                    ' (DS_TIPO_EMBALAGEM Like '%Caixa%')".
                    vCampos_Where = "(CD_TIPO_EMBALAGEM > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_TIPO_EMBALAGEM =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_EMBALAGEM Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_TIPO_EMBALAGEM Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_TIPO_EMBALAGEM AS CD_CODIGO, DS_TIPO_EMBALAGEM AS DS_NOME" & _
                             " FROM DBO.SEL_TIPO_EMBALAGEM" & _
                             " WHERE (" & vCampos_Where & ")" & _
                             " ORDER BY CD_TIPO_EMBALAGEM"

                    vNomeObjeto = "DBO.SEL_TIPO_EMBALAGEM"

                ' Obras
                Case "frm_Obras",
                     "frm_Veiculos_Horas_Trabalhadas_Obras",
                     "frm_Custos_Desdobramentos_Obras",
                     "frm_Notas_Faturamento_Servicos_Obras",
                     "frm_Notas_Faturamento_Itens_Obras",
                     "frm_Outras_Notas_Itens_Obras",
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
                     "frm_Compras_Solicitacao_Obras"


                    ' Requisition, order, invoice, contract and report screens all share this
                    ' list. None of them gets a restriction, so each sees every positive-coded
                    ' work. Example: code 12 gives "(CD_OBRA > 0) AND (CD_OBRA =12)".
                    vCampos_Where = "(CD_OBRA > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                vCampos_Where = vCampos_Where & " AND (CD_OBRA =" & txt_Texto.Text & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    vCampos_Where = vCampos_Where & " AND (DS_OBRA Like '" & txt_Texto.Text & "%')"
                                Else
                                    vCampos_Where = vCampos_Where & " AND (DS_OBRA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    vQuery = "SELECT CD_OBRA AS CD_CODIGO, DS_OBRA AS DS_NOME" _
                            & " FROM DBO.TBL_OBRAS" _
                            & " WHERE (" & vCampos_Where & ")" _
                            & " ORDER BY CD_OBRA"
                    vNomeObjeto = "DBO.TBL_OBRAS"

            End Select

            ' An empty value means the caller key matched no Case. The method then returns before
            ' touching the status bar, loading indicator or grid, so the user sees no message at
            ' all.
            If vNomeObjeto = "" Then Exit Sub

            ' Set only after a Case has matched, so a key that matches nothing never shows this
            ' text.
            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."

            ' Lets the status label repaint before the synchronous query blocks the UI thread.
            Application.DoEvents()

            ' Loading_Fim and the "Pronto." status run only on the success path; any exception
            ' jumps straight to the Catch block.
            Loading_Inicia()

            ' Fills vDataSet with one table named by vNomeObjeto.
            Set_Data_Pesquisa(vQuery, vDataSet, vNomeObjeto, 0)

            ' The BindingSource points at the whole DataSet, and DataMember then picks the one
            ' table by name. DataSource has to be set first for DataMember to resolve against it.
            vBind_Dados.DataSource = vDataSet
            ' If vDataSet holds no table under vNomeObjeto, Tables returns Nothing and reading
            ' TableName throws, which the Catch block then reports.
            vBind_Dados.DataMember = vDataSet.Tables(vNomeObjeto).TableName
            ' The navigator and the grid share one BindingSource, so moving with the navigator
            ' moves the grid's current row and vice versa.
            Nav_Bar.BindingSource = vBind_Dados

            ' Binding replaces the rows of the previous search with the new result, even when the
            ' new result is empty. Because Alinha_Header turns AutoGenerateColumns off at load,
            ' only the designer columns are shown.
            dgv_Pesquisa.DataSource = vBind_Dados

            ' Focus moves to the grid only when there are rows to pick from; with no rows the user
            ' is told to adjust the criteria instead.
            If dgv_Pesquisa.RowCount = 0 Then
                ' The message box is modal, so execution waits here until the user closes it.
                ' Loading_Fim below runs only after that, so the loading indicator stays on while
                ' the message is open.
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                ' Focus goes to the grid so the arrow keys move through the results at once. The
                ' current row starts on the first result, which is the lowest code in every branch
                ' except shapes, which sort by description.
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()
            vCampos_Where = String.Empty
            vQuery = String.Empty
            st_Pesquisa.Text = "Pronto."

        Catch Ex As Exception
            ' Reports the message together with this method's name and the form name. Parse
            ' failures from the code normalisation above also end here.
            Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

#End Region

End Class
