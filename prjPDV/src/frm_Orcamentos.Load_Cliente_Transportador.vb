' Prepares the quote form when it opens, then handles the client, transporter and wallet fields.
' Load points the two quote recordsets at the shared connection and copies the first row of four
' configuration datasets into form-wide flags. It then starts a blank quote with Novo(0). Gravar
' and the client Validating handler below read those flags, so Load has to run first. Each field
' has a GotFocus/LostFocus pair, a KeyPress filter, a KeyDown that opens the lookup on the search
' key, and a Validating handler. Validating queries the database, fills the labels, and sets or
' clears the field's mark on frm_Principal.ErrorProvider. Verifica_ErrorProvider in Gravar checks
' those marks before it writes anything.
Imports System.ComponentModel
Imports prj_PDV.Variaveis
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports prj_PDV.Mensagens
Imports prj_PDV.ConexaoBd
Imports prj_PDV.OrcamentoConfiguracao
Imports nMivorio.TabOrder


Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception in the steps below goes to Trata_Erros and skips everything after it,
    ''' including Novo(0). The form still opens, without the later configuration values applied.
    ''' </summary>
    Private Sub frm_Orcamentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim _TabOrderManager As TabOrderManager
        Dim _TabScheme As TabOrderManager.TabScheme

        ' The manager is created before the Try, so a failure in its constructor is not caught by
        ' this handler's Catch.
        _TabOrderManager = New TabOrderManager(Me)

        Try
            _TabScheme = TabOrderManager.TabScheme.ColumnsFirst
            _TabOrderManager.SetTabOrder(_TabScheme)

            Get_Permissao_Usuario(TbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)
            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Gravar reopens TbOrcamentos with .Open and passes no connection argument, so it
            ' depends on the ActiveConnection set here. The client-side cursor is also set once
            ' here for both recordsets.
            With TbOrcamentos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With TbOrcamentos_Total
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ConfiguracoesDoOrcamento = New OrcamentoConfiguracao(Codigo_Empresa, Codigo_Filial)

            Dim Dt_Configuracoes_Orcamento As New DataSet
            Dt_Configuracoes_Orcamento = Get_Configuracoes_Orcamentos()

            ' Both checks guard an empty result. With no table or no row, no exception is raised
            ' and every variable below keeps whatever value it already had.
            If Dt_Configuracoes_Orcamento.Tables.Count > 0 Then
                If Dt_Configuracoes_Orcamento.Tables(0).Rows.Count > 0 Then
                    ' Each value is read as text from row 0. It is converted to the target
                    ' variable's own type only on assignment.
                    Cod_Status_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_STATUS_PADRAO").ToString
                    Ds_Status_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("DS_STATUS_PADRAO").ToString
                    Cd_Situacao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_STATUS_SITUACAO").ToString
                    Ds_Situacao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("DS_STATUS_SITUACAO").ToString
                    X_Obrigar_Situacao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBRIGAR_INFORMAR_SITUACAO").ToString
                    X_OBS_Carteira_NF = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBS_CARTEIRA_NF").ToString
                    X_OBS_FrPagto_NF = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBS_FORMA_PAGAMENTO_NF").ToString
                    X_OBS_Vendedor_NF = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBS_VENDEDOR_NF").ToString
                    Ds_Validade_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("DS_VALIDADE_PADRAO").ToString
                    Ds_Impostos_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("DS_IMPOSTOS_PADRAO").ToString
                    X_Gravar_Item_Orcamento_Pesquisa = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_GRAVAR_ITENS_PESQUISA").ToString
                    Nr_Relatorio_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("NR_RELATORIO_PADRAO").ToString
                    X_Atualizar_Valores_Tabela_Preco = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_ATUALIZAR_VALORES_TABELA_PRECO_ALTERAR_FR_PAGTO").ToString
                    X_Finalizar_Orcamento_Gerar_Pedido = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_FINALIZAR_ORCAMENTO_GERAR_PEDIDO").ToString
                    X_Validar_Vencimento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_VALIDAR_VENCIMENTO").ToString
                    Nr_Dias_Validar_Vencimento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("NR_DIAS_PADRAO_VENCIMENTO").ToString
                    X_Atualizar_Orcamento_Vencido = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_ATUALIZAR_VALORES_FATURAR_ORCAMENTO_VENCIDO").ToString
                    X_Validar_Vendas_APrazo_Orcamento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_VALIDAR_VENDAS_APRAZO").ToString
                    X_Exportar_Obs_Item_Orcamento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_EXPORTAR_OBS_ITEM").ToString
                    X_Gerar_Codigo_Nome_Obs_NF = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF").ToString
                    X_Status_Situacao_Faturamento_Limite_Orcamento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_STATUS_SITUACAO_FATURAMENTO_LIMITE_CREDITO_DISPONIVEL").ToString
                    X_Faturamento_Rapido = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_FATURAMENTO_RAPIDO").ToString
                    X_Regra_OBS_Gerar_NF = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_ATUALIZA_REGRA_OBS_GERAR_NF").ToString
                    Cd_FrPagamento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString
                    Cd_Carteira = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString
                    X_Valida_Estoque_Gerar_Pedido = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_VALIDAR_ESTOQUE_GERAR_PEDIDO").ToString
                    Vl_Frete = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("VL_FRETE").ToString
                    X_Obrigatorio_Informar_Tipo_Orcamento = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBRIGATORIO_INFORMAR_TIPO_ORCAMENTO").ToString
                    X_Obrigar_Indicador_Venda = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_OBRIGAR_INDICADOR_VENDA").ToString


                    ' The default quote type is taken only when its code is numeric. Its freight
                    ' can then replace the VL_FRETE read above. For example, VL_FRETE 10 and
                    ' Vl_FRETE_TIPO_ORCAMENTO 15 leave Vl_Frete as "15", while a type freight of 0
                    ' or empty keeps "10".
                    If IsNumeric(Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_TIPO_ORCAMENTO_PADRAO").ToString) Then
                        Cod_Tipo_Orcamento_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_TIPO_ORCAMENTO_PADRAO").ToString
                        Ds_Tipo_Orcamento_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("DS_TIPO_ORCAMENTO_PADRAO").ToString

                        ' AndAlso keeps the comparison with 0 from running on text that is not
                        ' numeric, such as an empty value from a null column.
                        If IsNumeric(Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString) AndAlso Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString > 0 Then
                            Vl_Frete = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("Vl_FRETE_TIPO_ORCAMENTO").ToString
                        End If

                    End If

                    ' These two are read outside the quote-type block, so they are set whether or
                    ' not a default type exists.
                    Cod_Frete_Padrao = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("CD_FRETE").ToString
                    X_Exibir_Adiantamento_Cliente = Dt_Configuracoes_Orcamento.Tables(0).Rows(0).Item("X_EXIBIR_ADIANTAMENTO_CLIENTE").ToString

                End If
            End If

            Dim Dt_Configuracoes_Usuario As New DataSet
            Dt_Configuracoes_Usuario = Get_Configuracoes_Usuario()

            If Dt_Configuracoes_Usuario.Tables.Count > 0 Then
                If Dt_Configuracoes_Usuario.Tables(0).Rows.Count > 0 Then
                    ' The text is converted to Boolean for the comparison. This handler only ever
                    ' disables the invoice button; it never enables it.
                    If Dt_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_BLOQUEAR_GERAR_NF_AUTOMATICA").ToString = True Then
                        btn_Nota.Enabled = False
                    End If
                    ' X_Exibir_Pendecia_Financeira_Orcamentos is the flag that both Gravar and
                    ' txt_Cliente_Validating test before calling Get_Pendencias_Cliente.
                    X_Exibir_Pendecia_Financeira = Dt_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO").ToString
                    X_Bloquear_Janela_Orcamento = Dt_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE").ToString
                    X_Copiar = Dt_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_COPIAR_ORCAMENTO").ToString
                    X_Exibir_Pendecia_Financeira_Orcamentos = Dt_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_EXIBIR_PENDENCIAS_FINANCEIRAS_ORCAMENTOS").ToString
                End If
            End If

            Dim Dt_Configuracoes_Faturamento As New DataSet
            Dt_Configuracoes_Faturamento = Get_Configuracoes_Faturamento()

            If Dt_Configuracoes_Faturamento.Tables.Count > 0 Then
                If Dt_Configuracoes_Faturamento.Tables(0).Rows.Count > 0 Then
                    Ds_Especie_NFE = Dt_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_ESPECIE").ToString
                    Ds_Marca_NFE = Dt_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_MARCA").ToString
                    X_Deduzir_Desconto_Financeiro = Dt_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_DEDUZIR_PR_DESCONTO_FINANCEIRO").ToString
                    ' Nr_Dias_Verificar_Ultima_Venda is the day count passed both to the last-sale
                    ' warning in client validation and to Bloqueia_Ultima_Venda_Entidade in
                    ' Gravar.
                    Nr_Dias_Verificar_Ultima_Venda = Dt_Configuracoes_Faturamento.Tables(0).Rows(0).Item("NR_DIAS_AVISO_ULTIMA_VENDA").ToString
                End If
            End If

            Dim Dt_ConfiguracoesPadrao_Sistema As New DataSet
            Dt_ConfiguracoesPadrao_Sistema = Get_Configuracoes_Padrao_Sistema()

            If Dt_ConfiguracoesPadrao_Sistema.Tables.Count > 0 Then
                If Dt_ConfiguracoesPadrao_Sistema.Tables(0).Rows.Count > 0 Then
                    X_Pesquisa_Cod_Identificacao_Vinculado = Dt_ConfiguracoesPadrao_Sistema.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                    ' This flag chooses between the two last-sale checks. When it is set, Gravar
                    ' can refuse the sale. When it is clear, client validation calls
                    ' Verifica_Ultima_Venda_Entidade instead.
                    X_Bloquear_Lcto_Dias_Venda_Vencido = Dt_ConfiguracoesPadrao_Sistema.Tables(0).Rows(0).Item("X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO").ToString
                End If
            End If

            X_Alterou_Valores = False

            ' The copy button is only disabled here. When X_Copiar is true, the button keeps
            ' whatever state it already had.
            If X_Copiar = False Then
                btn_Copiar.Enabled = False
            End If

            lbl_PrDesconto_Cascata.Text = ""

            frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            Application.DoEvents()

            ' Only the UF texts "ES" and "PB" hide the DAV print button. Any other text, including
            ' an empty one, shows it.
            Select Case frm_Principal.st_UF.Text
                Case "ES", "PB"
                    btn_Imprimir_DAV.Visible = False
                Case Else
                    btn_Imprimir_DAV.Visible = True
            End Select
            ' Runs last, so the blank quote starts with every configuration value above already
            ' loaded.
            Novo(0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(),
                        Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every field in this form repeats this GotFocus/LostFocus pair, passing its own hint text to
    ''' ComFocus and the same second argument to SemFocus.
    ''' </summary>
    Private Sub txt_Cliente_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente.GotFocus
        ComFocus(txt_Cliente, "Código do Cliente.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente.LostFocus
        SemFocus(txt_Cliente, 1)
    End Sub

    ''' <summary>
    ''' The client field filters keys through Letras, not Numeros like the transporter and wallet
    ''' fields. Validating accepts non-numeric text and sends it to the entity search.
    ''' </summary>
    Private Sub txt_Cliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cliente.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cliente_KeyDown(ByVal sender As Object,
                                    ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txt_Cliente.KeyDown
        Try
            ' The KeyEventArgs is passed on as the click's EventArgs. btn_Cliente_Click does not
            ' read it.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Cliente_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cliente_Validating(sender As Object, e As CancelEventArgs) Handles txt_Cliente.Validating
        Try
            ' When the text equals txt_DescCampo, validation is skipped entirely and any earlier
            ' error mark on the field is left as it was.
            If txt_Cliente.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Cliente.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cliente."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String = ""

                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The typed number matches either the entity code or the unformatted CPF/CNPJ,
                    ' limited to active clients. The string returned by Get_Filtro_Entidade_Filial
                    ' is appended to the filter as it is.
                    Dim union As String = "(X_CLIENTE = 1) AND (X_ATIVO = 1) AND " & _
                                 "(CD_ENTIDADE = " & txt_Cliente.Text & " OR " & _
                                 "NR_CPFCNPJ_SEM_FORMATO = '" & txt_Cliente.Text & "')" & Get_Filtro_Entidade_Filial(Me)
                    ' When Codigo_Usuario_Vendedor is positive, the condition from
                    ' Verifica_Vendedores_Entidade is appended as well.
                    If Codigo_Usuario_Vendedor > 0 Then
                        union = union & Verifica_Vendedores_Entidade()
                    End If

                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, DS_OBS, " & _
                          "DS_CIDADE, DS_UF, ISNULL(NR_IE,'') AS NR_IE, NR_CPFCNPJ " & _
                          "FROM DBO.SEL_CLIENTES WHERE " & union

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, Sql)
                    Sql = String.Empty

                    Try
                    ' No match marks the field and sets e.Cancel, which holds focus in the client
                    ' field until it is corrected or emptied.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' The field is overwritten with CD_ENTIDADE, so a CPF/CNPJ typed in is
                        ' replaced by the client code. For example, typing client 15's unformatted
                        ' CPF leaves "15" in the field.
                        txt_Cliente.Text = .Fields("CD_ENTIDADE").Value

                        txt_Cliente_Digitado.Text = .Fields("DS_ENTIDADE").Value

                        lbl_Cliente_Nome.Text = .Fields("DS_ENTIDADE").Value
                        ' Gravar appends this trade name to the observations when
                        ' X_Gerar_Codigo_Nome_Obs_NF is set. ToString turns a null into empty
                        ' text.
                        lbl_Cliente_Fantasia.Text = .Fields("DS_FANTASIA").Value.ToString
                        lbl_Cliente.Text = .Fields("DS_ENTIDADE").Value & "  CNPJ: " & _
                                           .Fields("NR_CPFCNPJ").Value & "  INSC. ESTADUAL: " & _
                                           .Fields("NR_IE").Value & "  -  " & _
                                           .Fields("DS_CIDADE").Value & "/" & _
                                           .Fields("DS_UF").Value
                        txt_Atencao.Text = .Fields("DS_ENTIDADE").Value

                        ' Clearing the message removes the mark, so a client that once failed no
                        ' longer stops the save.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")

                        ' Only the warning runs here. With the flag set, the last-sale check is
                        ' left to Gravar, where it can block the save.
                        If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)

                        Get_Dados_Padrao_Cliente()

                        If X_Exibir_Pendecia_Financeira_Orcamentos Then
                            Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & _
                            " AND VL_SALDO > 0", True, True)
                        End If

                        If X_Exibir_Adiantamento_Cliente Then
                            Verifica_Valor_Adiantamento(txt_Cliente.Text)
                        End If
                    End If

                    Finally
                    ' Closed in Finally, so the recordset is released even when one of the calls
                    ' above throws. The outer Catch still reports the error.
                    .Close()
                    End Try
                    rs = Nothing
                End With

            ElseIf txt_Cliente.Text <> "" Then
                ' Non-numeric, non-empty text opens the entity search. The code right after reads
                ' txt_Cliente again, so the chosen client arrives through that field.
                Variaveis.frm_Nome = Me.Name & "_Cliente"
                Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

                ' If the search leaves no numeric code, both client fields are cleared and marked.
                ' e.Cancel is not set here, so focus can still leave the field.
                If IsNumeric(txt_Cliente.Text) = False Then
                    txt_Cliente.Text = ""
                    txt_Cliente_Digitado.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                    Exit Sub
                Else
                    ' The search path runs the same warning, default data and receivables steps as
                    ' the lookup path, but does not fill the client labels itself.
                    If Not X_Bloquear_Lcto_Dias_Venda_Vencido Then Verifica_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda)

                    Get_Dados_Padrao_Cliente()

                    If X_Exibir_Pendecia_Financeira_Orcamentos Then
                        Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & _
                        " AND VL_SALDO > 0", True, True)
                    End If

                End If

                If X_Exibir_Adiantamento_Cliente Then
                    Verifica_Valor_Adiantamento(txt_Cliente.Text)
                End If

            Else
                ' An empty field clears the typed name and the mark. Gravar then marks the empty
                ' txt_Cliente_Digitado as required.
                txt_Cliente_Digitado.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cliente_Click(sender As Object, e As EventArgs) Handles btn_Cliente.Click
        Try
            Variaveis.frm_Nome = Me.Name & "_Cliente"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
            ' Unlike Validating, the click path loads only the client's default data. It skips the
            ' last-sale, receivables and advance checks.
            If IsNumeric(txt_Cliente.Text) Then
                Get_Dados_Padrao_Cliente()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_GotFocus(sender As Object, e As EventArgs) Handles txt_Transportador.GotFocus
        ComFocus(txt_Transportador, "Código do Transportador.", 1)
    End Sub

    Private Sub txt_Transportador_LostFocus(sender As Object, e As EventArgs) Handles txt_Transportador.LostFocus
        SemFocus(txt_Transportador, 1)
    End Sub

    Private Sub txt_Transportador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Transportador.KeyPress
        ' Numeros takes and returns a character code. Its result, converted back to Char, replaces
        ' the key that was typed.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transportador_Validating(sender As Object, e As CancelEventArgs) Handles txt_Transportador.Validating
        Try
            ' Same skip rule as the client field: text equal to txt_DescCampo leaves the field and
            ' its mark untouched.
            If txt_Transportador.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Transportador.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador."
                Application.DoEvents()

                Dim rs As New ADODB.Recordset
                Dim Sql As String

                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The code must belong to an entity flagged as a transporter and pass the same
                    ' branch filter used for clients.
                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE " & _
                          "FROM DBO.TBL_ENTIDADES " & _
                          "WHERE CD_ENTIDADE = " & txt_Transportador.Text & " AND X_Transportador = 1" & Get_Filtro_Entidade_Filial(Me)

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs, Sql)
                    Sql = String.Empty

                    ' No match cancels validation and marks the field, but lbl_Transportador keeps
                    ' the previous transporter's name.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "Nenhum Transportador com este Código")
                        e.Cancel = True
                    Else
                        lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    End If

                    .Close()
                    rs = Nothing
                End With
            Else
                ' Any non-numeric text, including empty, clears the label and the mark. Gravar
                ' then writes DBNull to CD_TRANSPORTADOR.
                lbl_Transportador.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transportador_Click(sender As Object, e As EventArgs) Handles btn_Transportador.Click
        Try
            ' The "_Transportador" suffix on frm_Nome and the "frm_Transportador" argument set
            ' this search apart from the client search, which uses "_Cliente" and "frm_Clientes".
            Variaveis.frm_Nome = Me.Name & "_Transportador"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_GotFocus(sender As Object, e As EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(sender As Object, e As EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Carteira.KeyPress
        ' The wallet field accepts only what Numeros lets through, matching the IsNumeric check
        ' Gravar applies to txt_Carteira.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    Private Sub txt_Carteira_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            ' The same search key used on the client field opens the wallet lookup through its
            ' button handler.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Carteira_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), Me.Name, Nothing)
        End Try
    End Sub


End Class
