' Saves the counter quote header shown on this form into TBL_ORCAMENTOS through the ADODB
' recordset TbCabecalho. Gravar first runs a long chain of checks. Field problems are recorded on
' controls with Procedures.Provider_Erro and gathered at one later point, while the blocking,
' credit, promotion, salesman-discount and authorised-entity checks end the save at once. When no
' mark remains, it opens the header as an empty row set for a new quote, or as the row whose code
' is in lbl_Cod. It then copies the form fields into that row and calls Update. Afterwards it
' applies tax rules, handles a changed payment form, reloads the quote through Localizar and, when
' a credit authoriser was recorded, writes that authoriser with a separate UPDATE.
#Region "Imports"

Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Utilitarios

#End Region

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every Exit Sub before the With block leaves the database untouched, because nothing is
    ''' written until TbCabecalho is opened and Update is called. The Catch block covers both the
    ''' checks and the write.
    ''' </summary>
    Private Sub Gravar(Comando As Byte)
        Try
            ' The enabled state of the save button is the gate, so a call made while the button is
            ' disabled does nothing, not even a status message.
            If Not btn_Salvar.Enabled = True Then
                Exit Sub
            End If
            ' The authorisation is this save's alone: a save that stops, the next save or the next quote asks again.
            Cd_Usuario_Autorizou = ""

            ' The TAB is queued for the window's message loop and moves focus off the current
            ' control, so that control's leave handling can run. The DoEvents call below is one
            ' point where the queued key is processed.
            SendKeys.Send("{TAB}")

            Formata_Campos()

            ' The status text and DoEvents let the status bar repaint before the checks, some of
            ' which query the database.
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' These required-field checks only record a message on the control and do not stop the
            ' save. All marks are gathered at the Verifica_ErrorProvider check, so the user sees
            ' every missing field at once rather than one per attempt.
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
            End If

            If Not IsNumeric(txt_Vendedor.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If

            If Not IsNumeric(txt_Carteira.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

            If Not IsNumeric(txt_FrPagto.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

            If Not IsNumeric(ed_Status.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Código do Status é Obrigatório.")
            End If

            If Not IsDate(txt_DtEmissao.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "Data de Emissão é Obrigatório.")
            End If

            If Not IsDate(txt_DtEntrega.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "Data de Entrada é Obrigatório.")
            End If

            'Valida Percentual de Desconto
            If CDbl(txt_PrDesconto.Text) > 100 Then
                ' CDbl on the discount text throws for empty or non-numeric text, which ends in
                ' the Catch block. A value of exactly 100 passes, and 100.01 is marked.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto não pode ser Maior que 100%.")
            End If

            ' The two item authorisation checks run only when the detail grid has at least one
            ' row. A quote with no items skips them.
            If dgv_Detalhamento.RowCount > 0 Then
                Verificar_Itens_Autorizados_Fr_Pgto()
                Verificar_Itens_Autorizados_Carteira()
            End If

            ' The pairing of payment form and carteira is checked even when either code failed the
            ' numeric check above. A mismatch is shown on the payment form field, not on the
            ' carteira.
            If Not Funcoes.Get_Forma_Pagamento_Vinculada_Carteira(txt_Carteira.Text, txt_FrPagto.Text) Then
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento Não Vinculado à Carteira")
            End If

            If IsDate(txt_DtEmissao.Text) Then
                ' Unlike the marks, a refusal here ends the save immediately. The check is reached
                ' only when the emission date parses as a date.
                If Not Procedures.Verifica_Dias_Alterar_Dados(Me, txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            If IsDate(txt_DtEmissao.Text) And IsDate(txt_DtVencimento.Text) Then
                ' A due date one day before the emission date is marked, and the same day passes.
                ' When either date does not parse, the comparison is skipped.
                If CDate(txt_DtEmissao.Text) > CDate(txt_DtVencimento.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser Menor que a Data de Emissão.")
                End If
            End If

            ' Without this flag an empty due date is accepted and is later stored as NULL in
            ' DT_VENCIMENTO.
            If X_Validar_Vencimento Then
                If Not IsDate(txt_DtVencimento.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
                End If
            End If

            ' A limit of zero or less means no per-user limit is applied. For example, with a
            ' limit of 10 and a discount of 12, the user is asked. Answering No, or an
            ' authorisation that does not set X_Autorizou_Credito, leaves a mark. A granted
            ' authorisation clears the mark, but it does not set Cd_Usuario_Autorizou.
            If Pr_Maximo_Desconto_Usuario > 0 Then
                If CDbl(txt_PrDesconto.Text) > Pr_Maximo_Desconto_Usuario Then
                    If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbNewLine & vbNewLine &
                              "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        ' frm_Chamou is set before the authorisation form is shown, and its value
                        ' differs for each check that opens that form. X_Autorizou_Credito is read
                        ' only after the call returns.
                        frm_Chamou = Me.Name & "_Desconto_Maximo_Cabecalho"
                        Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                        Else
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                        End If
                    Else
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    End If
                End If
            End If

            ' With X_Obrigar_Situacao off, an empty situação is allowed and is later stored as
            ' NULL.
            If X_Obrigar_Situacao Then
                If Not IsNumeric(txt_Status_Situacao.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Código da Situação é Obrigatório.")
                End If
            End If

            ' The comparison runs only when the products total is positive. With products at 100
            ' and a discount of 150, the discount is marked. With products at 0, any discount
            ' passes this check.
            If CDbl(ed_VlProdutos.Text) > 0 Then
                If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlProdutos.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
                End If
            End If

            'Validar se quer gerar Cod / Nome do cliente na OBS da NF 
            If X_Gerar_Codigo_Nome_Obs_NF Then
                ' The search for "Cliente: <code> - " keeps repeated saves from adding the same
                ' text again. For client 25 the text looks for "Cliente: 25 - ". If the client
                ' code changes, a new entry is appended and the old one stays. The text box is
                ' changed even if the save later stops.
                If txt_OBS.Text.IndexOf("Cliente: " & txt_Cliente.Text & " - ") < 0 Then
                    If Trim(txt_OBS.Text) = "" Then
                        txt_OBS.Text = "Cliente: " & txt_Cliente.Text & " - " & lbl_Cliente_Fantasia.Text
                    Else
                        txt_OBS.Text = txt_OBS.Text & " Cliente: " & txt_Cliente.Text & " - " & lbl_Cliente_Fantasia.Text
                    End If
                End If
            End If

            ' Marks left on the item entry fields are cleared so that they cannot hold back the
            ' header save at the Verifica_ErrorProvider check.
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, ed_VlTotal, "")

            If X_Bloquear_Lcto_Dias_Venda_Vencido Then

                ' Bloq_Lcto starts False. The call returns one of three outcomes. True opens the
                ' authorisation form. False with Bloq_Lcto still False refuses the sale. False
                ' with Bloq_Lcto set to True lets the save go on.
                Dim Bloq_Lcto As Boolean = False

                If Procedures.Bloqueia_Ultima_Venda_Entidade(Me,
                                                             txt_Cliente.Text,
                                                             Nr_Dias_Verificar_Ultima_Venda,
                                                             Bloq_Lcto) Then

                    frm_Chamou = Me.Name & "_Compra_Vencida"

                    ' No Yes/No question comes first here. The authorisation form opens directly,
                    ' and a refusal ends the save at once instead of leaving a mark.
                    Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If Not X_Autorizou_Credito Then

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider,
                                                      txt_Cliente,
                                                      "Venda para o Cliente NÃO AUTORIZADA!.")
                        Exit Sub
                    Else

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider,
                                                      txt_Cliente,
                                                      "")
                    End If

                Else
                    If Not Bloq_Lcto Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider,
                                                      txt_Cliente,
                                                      "Venda para o Cliente NÃO AUTORIZADA!.")

                        Exit Sub
                    End If
                End If
            End If

            ' The limit check runs only when the situação code is numeric and that status row in
            ' TBL_STATUS_ORDEM_SERVICO has X_VALIDA_LIMITE_CREDITO true. The code is concatenated
            ' into the condition, which is why it must be numeric.
            If IsNumeric(txt_Status_Situacao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Valida Limite de Crédito."
                Application.DoEvents()
                If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_VALIDA_LIMITE_CREDITO", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text)) Then
                    If IsNumeric(txt_Cliente.Text) Then
                        ' The limit is tested against ed_VlTotalNF for the chosen payment form. A
                        ' failed test offers authorisation. Answering No, or being refused, ends
                        ' the save without a mark.
                        If Not Funcoes.Verifica_Limite_Credito(True, txt_FrPagto.Text, txt_Cliente.Text, ed_VlTotalNF.Text, "TBL_ORCAMENTOS") Then
                            If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                frm_Chamou = Me.Name
                                Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Not X_Autorizou_Credito Then
                                    Exit Sub
                                End If
                                ' This is the only place in the method that sets
                                ' Cd_Usuario_Autorizou. The value is written to the quote by the
                                ' UPDATE near the end, once the quote has a code.
                                Cd_Usuario_Autorizou = Cod_Usuario_Autorizou_Desconto
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            'Valida Cliente Bloqueado
            If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
                ' A False result from Get_Cliente_Bloqueado is the blocked case and marks the
                ' client. True clears any mark on txt_Cliente, including one set by the earlier
                ' client checks in this run.
                If Not Funcoes.Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Orçamento Bloqueado para esse Cliente nas Vendas a Prazo.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
                End If
            End If

            'Valida Desconto Promocao
            If Not Funcoes.Verifica_Desconto_Promocao(lbl_Cod.Text, 0, txt_VlDesconto) Then
                Exit Sub
            End If

            'Valida Percentual de Desconto do Vendedor
            If Not Funcoes.Verifica_Desconto_Vendedor(txt_FrPagto.Text, txt_Vendedor.Text, txt_PrDesconto, 0) Then
                ' When the salesman's discount is refused, both discount fields are reset to zero
                ' and reformatted before exiting, so the user sees the cleared values and must
                ' save again.
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                Call Formata_Campos()
                Exit Sub
            Else
                ' The entity check against TbCabecalho runs only for a quote that already has a
                ' code.
                If IsNumeric(lbl_Cod.Text) Then
                    Call Procedures.Verifica_Entidade_Lancamento(TbCabecalho,
                                                                 "CD_ENTIDADE",
                                                                 txt_Cliente,
                                                                 Me)
                End If
            End If

            If Not Funcoes.Get_Entidade_Autorizada(Me, txt_Cliente.Text, lbl_Pessoa_Compradora.Text) Then
                Exit Sub
            End If

            ' The type field is looked at only when it is not numeric. It is marked when the type
            ' is mandatory and cleared otherwise.
            If Not IsNumeric(txt_Tipo_Orcamento.Text) Then
                If X_Obrigatorio_Informar_Tipo_Orcamento Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "Código do Tipo Orçamento é Obrigatório.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
                End If
            End If

            'Obrigar Indicador Venda
            If X_Obrigar_Indicador_Venda Then
                If Not IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Código do Vendedor Indicador é Obrigatório.")
                Else
                    Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                End If
            End If

            'Verifica se os Campos estão Validados
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            If IsNumeric(lbl_Cod.Text) Then
                If dgv_Detalhamento.RowCount > 0 Then
                    ' For an existing quote with items, TbCabecalho still holds the stored payment
                    ' form at this point, because it is reopened only below. When the stored code
                    ' differs from the one on screen, item prices are recalculated and both
                    ' discounts are reset to zero.
                    If X_Atualizar_Valores_Tabela_Preco Then
                        If IsNumeric(TbCabecalho.Fields("CD_FORMA_PAGAMENTO").Value) Then
                            If TbCabecalho.Fields("CD_FORMA_PAGAMENTO").Value <> txt_FrPagto.Text Then
                                Call Funcoes.Atualizar_Valores_Tabela_Preco(Me.Name, True, "")
                                txt_VlDesconto.Text = 0
                                txt_PrDesconto.Text = 0
                            End If
                        End If
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()

            Call Procedures.Loading_Inicia()

            Dim SQLCab As String = ""

            ' State 0 is a closed recordset. A closed recordset is opened on the WHERE
            ' (CD_ORCAMENTO = 0) shape, which serves as the column set for AddNew.
            With TbCabecalho
                If .State = 0 Then
                    SQLCab = "SELECT CD_ORCAMENTO, " &
                                  "CD_TABELA_PRECO,  " &
                                  "DS_DESCONTO_CASCATA, " &
                                  "CD_EMPRESA, " &
                                  "CD_FILIAL, " &
                                  "CD_ORIGEM_DADOS, " &
                                  "CD_ENTIDADE_AUTORIZADA, " &
                                  "CD_USUARIO, " &
                                  "CD_USUARIOAT, " &
                                  "CD_TIPO_ORCAMENTO, " &
                                  "DS_ATENCAO, " &
                                  "DT_VENCIMENTO, " &
                                  "NR_TIPO_AUTORIZACAO_CREDITO, " &
                                  "NR_REGISTRO_BLOQUEADO_EDICAO, " &
                                  "CD_USUARIO_EDITANDO_REGISTRO, " &
                                  "CD_ORCAMENTO, " &
                                  "CD_VENDEDOR, " &
                                  "CD_CARTEIRA, " &
                                  "CD_FORMA_PAGAMENTO, " &
                                  "CD_STATUS, " &
                                  "CD_ENTIDADE, " &
                                  "CD_FRETE, " &
                                  "DS_OBS, " &
                                  "DS_IMPOSTOS, " &
                                  "DS_VALIDADE, " &
                                  "DT_ENTREGA, " &
                                  "DT_EMISSAO, " &
                                  "DT_CADASTRO, " &
                                  "DT_ATUALIZACAO, " &
                                  "DT_CADASTRO, " &
                                  "DT_ATUALIZACAO, " &
                                  "VL_FRETE, " &
                                  "VL_OUTRAS, " &
                                  "VL_DESCONTO, " &
                                  "PR_DESCONTO, " &
                                  "CD_TRANSPORTADOR, " &
                                  "CD_STATUS_SITUACAO, " &
                                  "CD_VENDEDOR_INDICADOR, " &
                                  "CD_OBRA, " &
                                  "X_IMPRIMIU_DAV, " &
                                  "NR_QUANTIDADE, " &
                                  "NR_PESO_LIQUIDO, " &
                                  "NR_PESO_BRUTO " &
                             "FROM DBO.TBL_ORCAMENTOS " &
                            "WHERE (CD_ORCAMENTO = 0)"
                    ' The dynamic cursor with pessimistic locking lets AddNew and Update write
                    ' through this same recordset.
                    .Open(SQLCab, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQLCab = String.Empty
                Else
                    ' An open ADODB recordset cannot be opened again, so it is closed first. It is
                    ' then reopened either on the empty shape for a new quote or on the quote's
                    ' own row.
                    .Close()
                    If Not IsNumeric(lbl_Cod.Text) Then
                        SQLCab = "SELECT CD_ORCAMENTO, " &
                                      "CD_TABELA_PRECO,  " &
                                      "DS_DESCONTO_CASCATA, " &
                                      "CD_EMPRESA, " &
                                      "CD_FILIAL, " &
                                      "CD_ORIGEM_DADOS, " &
                                      "CD_ENTIDADE_AUTORIZADA, " &
                                      "CD_USUARIO, " &
                                      "CD_USUARIOAT, " &
                                      "CD_TIPO_ORCAMENTO, " &
                                      "DS_ATENCAO, " &
                                      "DT_VENCIMENTO, " &
                                      "NR_TIPO_AUTORIZACAO_CREDITO, " &
                                      "NR_REGISTRO_BLOQUEADO_EDICAO, " &
                                      "CD_USUARIO_EDITANDO_REGISTRO, " &
                                      "CD_ORCAMENTO, " &
                                      "CD_VENDEDOR, " &
                                      "CD_CARTEIRA, " &
                                      "CD_FORMA_PAGAMENTO, " &
                                      "CD_STATUS, " &
                                      "CD_ENTIDADE, " &
                                      "CD_FRETE, " &
                                      "DS_OBS, " &
                                      "DS_IMPOSTOS, " &
                                      "DS_VALIDADE, " &
                                      "DT_ENTREGA, " &
                                      "DT_EMISSAO, " &
                                      "DT_CADASTRO, " &
                                      "DT_ATUALIZACAO, " &
                                      "DT_CADASTRO, " &
                                      "DT_ATUALIZACAO, " &
                                      "VL_FRETE, " &
                                      "VL_OUTRAS, " &
                                      "VL_DESCONTO, " &
                                      "PR_DESCONTO, " &
                                      "CD_TRANSPORTADOR, " &
                                      "CD_STATUS_SITUACAO, " &
                                      "CD_VENDEDOR_INDICADOR, " &
                                      "CD_OBRA, " &
                                      "X_IMPRIMIU_DAV, " &
                                      "NR_QUANTIDADE, " &
                                      "NR_PESO_LIQUIDO, " &
                                      "NR_PESO_BRUTO " &
                                 "FROM DBO.TBL_ORCAMENTOS " &
                                "WHERE (CD_ORCAMENTO = 0)"
                        .Open(SQLCab, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        SQLCab = String.Empty
                    Else
                        SQLCab = "SELECT CD_ORCAMENTO, " &
                                      "CD_TABELA_PRECO,  " &
                                      "DS_DESCONTO_CASCATA, " &
                                      "CD_EMPRESA, " &
                                      "CD_FILIAL, " &
                                      "CD_ORIGEM_DADOS, " &
                                      "CD_ENTIDADE_AUTORIZADA, " &
                                      "CD_USUARIO, " &
                                      "CD_USUARIOAT, " &
                                      "CD_TIPO_ORCAMENTO, " &
                                      "DS_ATENCAO, " &
                                      "DT_VENCIMENTO, " &
                                      "NR_TIPO_AUTORIZACAO_CREDITO, " &
                                      "NR_REGISTRO_BLOQUEADO_EDICAO, " &
                                      "CD_USUARIO_EDITANDO_REGISTRO, " &
                                      "CD_ORCAMENTO, " &
                                      "CD_VENDEDOR, " &
                                      "CD_CARTEIRA, " &
                                      "CD_FORMA_PAGAMENTO, " &
                                      "CD_STATUS, " &
                                      "CD_ENTIDADE, " &
                                      "CD_FRETE, " &
                                      "DS_OBS, " &
                                      "DS_IMPOSTOS, " &
                                      "DS_VALIDADE, " &
                                      "DT_ENTREGA, " &
                                      "DT_EMISSAO, " &
                                      "DT_CADASTRO, " &
                                      "DT_ATUALIZACAO, " &
                                      "DT_CADASTRO, " &
                                      "DT_ATUALIZACAO, " &
                                      "VL_FRETE, " &
                                      "VL_OUTRAS, " &
                                      "VL_DESCONTO, " &
                                      "PR_DESCONTO, " &
                                      "CD_TRANSPORTADOR, " &
                                      "CD_STATUS_SITUACAO, " &
                                      "CD_VENDEDOR_INDICADOR, " &
                                      "CD_OBRA, " &
                                      "X_IMPRIMIU_DAV, " &
                                      "NR_QUANTIDADE, " &
                                      "NR_PESO_LIQUIDO, " &
                                      "NR_PESO_BRUTO " &
                                 "FROM DBO.TBL_ORCAMENTOS " &
                                "WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
                        ' The existing quote's row is opened by its code. lbl_Cod.Text was checked
                        ' as numeric before it was concatenated into the WHERE clause.
                        .Open(SQLCab, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        SQLCab = String.Empty
                    End If
                End If
                ' Creator, company, branch and origin are set only when the row is added. On later
                ' saves they keep their first values, while CD_USUARIOAT records who saved last.
                ' CD_ORCAMENTO is never assigned here, and the code reads it back after Update.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Codigo_Filial
                    .Fields("CD_ORIGEM_DADOS").Value = 0
                End If
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_ENTIDADE").Value = txt_Cliente.Text
                .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
                .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_STATUS").Value = ed_Status.Text

                ' Optional fields become DBNull when blank or non-numeric, so empty text is never
                ' written as text or as a number.
                If Trim(txt_Atencao.Text) <> "" Then
                    .Fields("DS_ATENCAO").Value = txt_Atencao.Text
                Else
                    .Fields("DS_ATENCAO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Obra.Text) Then
                    .Fields("CD_OBRA").Value = txt_Obra.Text
                Else
                    .Fields("CD_OBRA").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Transportador.Text) Then
                    .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
                Else
                    .Fields("CD_TRANSPORTADOR").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Status_Situacao.Text) Then
                    .Fields("CD_STATUS_SITUACAO").Value = txt_Status_Situacao.Text
                Else
                    .Fields("CD_STATUS_SITUACAO").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                    .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
                Else
                    .Fields("CD_VENDEDOR_INDICADOR").Value = System.DBNull.Value
                End If

                If IsNumeric(txt_Tipo_Orcamento.Text) Then
                    .Fields("CD_TIPO_ORCAMENTO").Value = txt_Tipo_Orcamento.Text
                Else
                    .Fields("CD_TIPO_ORCAMENTO").Value = System.DBNull.Value
                End If

                If IsNumeric(lbl_Pessoa_Compradora.Text) Then
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = lbl_Pessoa_Compradora.Text
                Else
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = System.DBNull.Value
                End If

                If IsDate(txt_DtVencimento.Text) Then
                    .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
                Else
                    .Fields("DT_VENCIMENTO").Value = System.DBNull.Value
                End If

                ' CD_FRETE and the three description fields are written as text with no check.
                .Fields("CD_FRETE").Value = txt_Frete.Text
                .Fields("DS_OBS").Value = txt_OBS.Text
                .Fields("DS_IMPOSTOS").Value = txt_Impostos.Text
                .Fields("DS_VALIDADE").Value = txt_Validade.Text
                ' The money fields are converted with CDbl, which throws for empty text. The Catch
                ' block then cancels the pending AddNew or edit.
                .Fields("VL_FRETE").Value = CDbl(txt_VlFrete.Text)
                .Fields("VL_OUTRAS").Value = CDbl(txt_VlOutras.Text)
                .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
                ' The update time is taken from Busca_DataHora_Servidor, and DT_CADASTRO is not
                ' assigned in this method.
                .Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                If IsNumeric(txt_Tabela_Preco.Text) Then
                    .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
                Else
                    .Fields("CD_TABELA_PRECO").Value = System.DBNull.Value
                End If

                ' The cascade discount label is stored as its displayed text, and NULL when blank.
                If Trim(lbl_PrDesconto_Cascata.Text) <> "" Then
                    .Fields("DS_DESCONTO_CASCATA").Value = lbl_PrDesconto_Cascata.Text
                Else
                    .Fields("DS_DESCONTO_CASCATA").Value = System.DBNull.Value
                End If

                ' CDbl parses with the current culture and the field takes the number. For
                ' example, "12,5" is stored as 12.5.
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrVolumes.Text)
                .Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)
                .Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)

                ' Update writes the new or changed row. For a new quote, CD_ORCAMENTO can only be
                ' read from the recordset after this call.
                .Update()
            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Tax rules are applied using the code just read from the saved row, so they work for
            ' new quotes too.
            Call Funcoes.Verifica_Regra_Impostos(Me, TbCabecalho.Fields("CD_ORCAMENTO").Value, 5)

            ' The flag is reset after the index update so that the next save does not repeat it
            ' unless the payment form changes again.
            If X_Alterou_FrPgto Then
                Call Atualizar_Venda_Indice_FrPagto(lbl_Cod.Text)
                X_Alterou_FrPgto = False
            End If

            ' For a new quote, the code from the saved row is copied to lbl_Cod, Codigo_Pesquisado
            ' and txt_Codigo before Localizar reloads it. From then on lbl_Cod is numeric, so the
            ' next save edits this row instead of adding another.
            If Not IsNumeric(lbl_Cod.Text) Then
                lbl_Cod.Text = TbCabecalho.Fields("CD_ORCAMENTO").Value
                Codigo_Pesquisado = lbl_Cod.Text
                txt_Codigo.Text = lbl_Cod.Text
                Call Localizar()
            Else
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

            ' A quote saved with no items moves the buttons to a new state and puts focus on
            ' product entry, so items can be added next.
            If dgv_Detalhamento.RowCount <= 0 Then
                Call Controla_Botoes(3)

                If txt_Produto.Enabled Then
                    txt_Produto.Focus()
                End If

            End If

            ' This step must come after the reload above, because the WHERE clause needs lbl_Cod
            ' to hold the code, which a new quote gets only there. The authorisation time comes
            ' from the database's GETDATE, and GravarMD5 runs for the same row right after the
            ' UPDATE.
            If IsNumeric(Cd_Usuario_Autorizou) Then
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_USUARIO_AUTORIZOU = " & Cd_Usuario_Autorizou & ", DT_AUTORIZACAO = GETDATE() WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS", "")
                ' The quote is read again so that it names its authoriser.
                Codigo_Pesquisado = lbl_Cod.Text
                Call Localizar()
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' State 1 is an open recordset, and a non-zero EditMode means an AddNew or edit is
            ' still pending. CancelUpdate discards it so the recordset is not left mid-edit for
            ' the next save. The error message and this method's name are then passed to
            ' Trata_Erros.
            If TbCabecalho.State = 1 AndAlso TbCabecalho.EditMode <> 0 Then
                TbCabecalho.CancelUpdate()
            End If
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class
