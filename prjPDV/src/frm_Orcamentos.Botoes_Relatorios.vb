' Drives the toolbar state and the save, report, edit, cancel and delete actions of the quote
' form. Controla_Botoes is the central switch: mode 1 prepares a blank quote with default values,
' mode 3 unlocks the loaded record for editing, and mode 4 locks the screen after saving and logs
' changed fields. Alterar runs a chain of guards before it calls Controla_Botoes(3), and Cancelar
' either reloads the saved quote or returns to mode 1. Relatorio and Relatorio_DAV share a
' save-first step, then set frm_Chamou and Ds_Formula_Relatorio before opening the report layout.
' Excluir removes child rows before the header row and finishes with Novo(2).
Imports System.ComponentModel
Imports ADODB
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando selects the mode: 1 for a new quote, 3 for editing and 4 after saving. Any other
    ''' value changes only the status bar text.
    ''' </summary>
    Private Sub Controla_Botoes(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Configurando Menu."
            Application.DoEvents()

            ' A user with none of the three permissions gets a read-only screen and no mode branch
            ' runs, whatever Comando was passed.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                Habilita_Campo(2, Me)
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Excluir.Enabled = False

            Else
                Select Case Comando
                    Case 1 'Normal

                        ' Only the include permission decides whether a new quote can be typed and
                        ' saved. Excluir is enabled so the unsaved entry can be dropped through
                        ' the "Cancelar Cadastro?" branch of Excluir.
                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Excluir.Enabled = True
                        Else
                            Habilita_Campo(2, Me)
                            btn_Salvar.Enabled = False
                            btn_Excluir.Enabled = False
                        End If

                        Configura_Campos(Me)
                        ' The second argument follows the mode: 0 here, 1 when editing and 2 after
                        ' saving.
                        Set_Registro_Bloqueado(True, 0, TbOrcamentos, Me)

                        ' Shrinking both snapshots to a single element makes the Length > 1 test
                        ' in mode 4 fail on the first save of a new quote, so no change log is
                        ' written for it.
                        ReDim Vetor_Dados_Atual(0)
                        ReDim Vetor_Dados_Anterior(0)

                        txt_Status_Situacao.Text = Cd_Situacao
                        lbl_Status_Situacao.Text = Ds_Situacao

                        btn_Novo.Enabled = False
                        btn_Editar.Enabled = False
                        btn_Cancelar.Enabled = True

                        ' Clears the item-discount value so one from a previously loaded quote
                        ' does not carry over.
                        Vl_Desconto_Itens = ""

                        ed_VlICMS.Text = 0
                        ed_VlIPI.Text = 0
                        ed_VlProdutos.Text = 0
                        ed_VlTotal.Text = 0
                        ed_NrItens.Text = 0
                        ed_VlICMS_Subst.Text = 0

                        ' A non-numeric default freight, such as an empty string, is replaced by
                        ' "0" before it is shown.
                        If IsNumeric(Vl_Frete) = True Then

                        Else

                            Vl_Frete = "0"

                        End If
                        txt_VlFrete_NF.Text = Vl_Frete

                        ' The default quote type is applied only when its code is numeric.
                        ' Otherwise the field keeps whatever it already holds.
                        If IsNumeric(Cod_Tipo_Orcamento_Padrao) = True Then
                            txt_Tipo_Orcamento.Text = Cod_Tipo_Orcamento_Padrao
                            lbl_Tipo_Orcamento.Text = Ds_Tipo_Orcamento_Padrao
                        End If

                        Get_Cotacao_Moeda()

                        frm_Principal.st_Status.Text = "Buscando dados da Filial."
                        ed_Filial.Text = Codigo_Filial

                        ' The Validating handler is called directly so that it fills the branch
                        ' fields. A fresh CancelEventArgs is passed so that any Cancel flag the
                        ' handler sets stays local.
                        Dim pArg As CancelEventArgs = New CancelEventArgs()
                        ed_Filial_Validating(Me, pArg)

                        frm_Principal.st_Status.Text = "Validando Status."
                        If IsNumeric(Cod_Status_Padrao) = True Then
                            ed_Status.Text = Cod_Status_Padrao
                            lbl_Status.Text = Ds_Status_Padrao
                        Else
                            ' Without a numeric default status, status 1 is used and its validator
                            ' fills the label instead of a preset description.
                            ed_Status.Text = 1
                            ed_Status_Validating(Me, pArg)
                        End If

                        If Trim(Ds_Impostos_Padrao) <> "" Then
                            txt_Impostos.Text = Ds_Impostos_Padrao
                        Else
                            txt_Impostos.Text = "A COMBINAR"
                        End If

                        If Trim(Ds_Validade_Padrao) <> "" Then
                            txt_Validade.Text = Ds_Validade_Padrao
                        Else
                            txt_Validade.Text = "30 DIAS"
                        End If

                        btn_Abrir_Ordem_Servico.Enabled = False

                        ' Emission and delivery dates both start from Busca_DataHora_Servidor(1),
                        ' so a new quote is due on the day it is issued.
                        txt_DtEmissao.Text = Busca_DataHora_Servidor(1)
                        txt_DtEntrega.Text = txt_DtEmissao.Text

                        ' The due date is the emission date plus a configured number of days. For
                        ' example, an emission on 10 March with 30 days gives 9 April.
                        If X_Validar_Vencimento = True Then
                            txt_DtVencimento.Text = CDate(txt_DtEmissao.Text).AddDays(Nr_Dias_Validar_Vencimento)
                        End If

                        ' The due date stays editable only when changing expired quotes is
                        ' allowed. The same rule is applied again in mode 3.
                        If X_Altera_Orcamento_Vencido = False Then
                            txt_DtVencimento.Enabled = False
                        Else
                            txt_DtVencimento.Enabled = True
                        End If

                        Dim pArg2 As CancelEventArgs = New CancelEventArgs()
                        Dim pArg3 As CancelEventArgs = New CancelEventArgs()
                        ' When the default payment form is numeric, its validator runs first. A
                        ' payment form with at least one row in the discounts table then switches
                        ' the quote to value-based discounts. Without a numeric default,
                        ' X_Usa_Desconto_Valor keeps its previous value.
                        If IsNumeric(Cd_FrPagamento) = True Then
                            txt_FrPagto.Text = Cd_FrPagamento
                            txt_FrPagto_Validating(Me.Name, pArg2)

                            If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " + txt_FrPagto.Text) > 0 Then
                                X_Usa_Desconto_Valor = True
                            Else
                                X_Usa_Desconto_Valor = False
                            End If
                        End If
                        If IsNumeric(Cd_Carteira) = True Then
                            txt_Carteira.Text = Cd_Carteira
                            txt_Carteira_Validating(Me.Name, pArg3)
                        End If

                        ' Formatting runs after all defaults are filled, so the values just
                        ' written are shown in the field formats.
                        Formata_Campos()

                        frm_Principal.ErrorProvider.Clear()

                    ' Editing mode. Without alter permission nothing in this branch runs and the
                    ' buttons stay as they were.
                    Case 3 'Editando

                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            ' A True result from the lock call ends the method with the buttons
                            ' unchanged, so the record is not opened for editing.
                            If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) = True Then

                                Exit Sub

                            End If
                            Habilita_Campo(1, Me)
                            btn_Salvar.Enabled = True
                            btn_Editar.Enabled = False
                            Configura_Campos(Me)
                            If TbPermissoes.Fields("X_EXCLUIR").Value = True Then
                                btn_Excluir.Enabled = True
                            Else
                                btn_Excluir.Enabled = False
                            End If
                            btn_Cancelar.Enabled = True

                            If X_Altera_Orcamento_Vencido = False Then
                                txt_DtVencimento.Enabled = False
                            Else
                                txt_DtVencimento.Enabled = True
                            End If

                            ' The discount type is worked out again for the payment form already
                            ' on screen, because it may differ from the default used in mode 1.
                            If IsNumeric(txt_FrPagto.Text) Then

                                If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " + txt_FrPagto.Text) > 0 Then
                                    X_Usa_Desconto_Valor = True
                                Else
                                    X_Usa_Desconto_Valor = False
                                End If

                            End If

                        End If

                    ' After a save the fields are locked, and New and Edit are enabled again
                    ' according to the user's permissions.
                    Case 4 'Depois de Salvar

                        Habilita_Campo(2, Me)
                        Set_Registro_Bloqueado(True, 2, TbOrcamentos, Me)

                        If TbPermissoes.Fields("X_INCLUIR").Value = True Then
                            btn_Novo.Enabled = True
                        Else
                            btn_Novo.Enabled = False
                        End If
                        btn_Salvar.Enabled = False
                        If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                            btn_Editar.Enabled = True
                        Else
                            btn_Editar.Enabled = False
                        End If
                        btn_Excluir.Enabled = False
                        ' Status 2 keeps Cancelar enabled and Finalizar disabled, and any other
                        ' status does the reverse. A non-numeric status text makes the comparison
                        ' throw, which ends in Trata_Erros.
                        If ed_Status.Text = 2 Then
                            btn_Cancelar.Enabled = True
                        Else
                            btn_Cancelar.Enabled = False
                        End If

                        If ed_Status.Text <> 2 Then
                            btn_Finalizar.Enabled = True
                        Else
                            btn_Finalizar.Enabled = False
                        End If

                        frm_Principal.ErrorProvider.Clear()

                        ' Any text in the DAV printed label disables Edit and Delete even for
                        ' users who have those permissions.
                        If Trim(lbl_Dav_Impresso_PDV.Text) <> "" Then

                            btn_Editar.Enabled = False
                            btn_Excluir.Enabled = False

                        End If

                        ' The screen is captured after the save. The comparison and log write
                        ' happen only when an earlier snapshot with more than one element exists.
                        Vetor_Dados_Atual = Carrega_Vetor_Dados_Tela(Me)

                        If Vetor_Dados_Anterior.Length > 1 Then

                            Grava_Vetor_Dados_Tela(Me, "TBL_ORCAMENTOS", lbl_Cod.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)

                        End If

                        ' The current snapshot becomes the baseline, so the next save in mode 4
                        ' logs only what changed since this one.
                        Vetor_Dados_Anterior = Vetor_Dados_Atual

                End Select

            End If

            frm_Principal.st_Status.Text = "Pronto."


        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the exchange rate for the selected currency on the emission date. It leaves the field
    ''' untouched unless the currency code is numeric and the emission text is a valid date.
    ''' </summary>
    Private Sub Get_Cotacao_Moeda()
        Try

            If Not IsNumeric(txt_Moeda.Text) Then
                Exit Sub
            End If

            If Not IsDate(txt_DtEmissao.Text) Then
                Exit Sub
            End If

            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Buscando Cotação da Moeda."
            Application.DoEvents()

            ' When the currency has any rate rows, the rate whose date matches the emission day is
            ' read, with both sides compared as yyyy-MM-dd text. A currency with no rate rows gets
            ' rate 1.
            If Busca_Count("TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & " ") > 0 Then
                txt_VlCotacao.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & " AND CONVERT(VARCHAR, DT_COTACAO, 23) = CONVERT(VARCHAR, '" & Format(CDate(txt_DtEmissao.Text), "yyyy-MM-dd") & "', 102)", "", "", False)
            Else
                txt_VlCotacao.Text = 1
            End If

            Formata_Campos()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando picks the layout: 0, 1, 2 and 4 choose the numbered models and 5 the romaneio. Any
    ''' other value, 3 included, opens nothing after the print settings form is shown.
    ''' </summary>
    Private Sub Relatorio(ByVal Comando As Integer)
        Try

            ' An unsaved quote is saved first with Gravar(0). If it still has no numeric code
            ' afterwards, no report is opened.
            If Not IsNumeric(lbl_Cod.Text) Then

                Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then

                    Exit Sub

                End If

            Else

                ' A saved quote whose Edit button is disabled, as in modes 1 and 3, prompts to
                ' save first. The prompt appears only for users with alter permission.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                    If btn_Editar.Enabled = False Then

                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then

                            Gravar(0)

                        End If

                    End If

                End If

            End If

            ' With X_PDV set, quote reports are blocked here, after the save step has already run.
            If X_PDV = True Then
                MsgBox("MÓDULO BLOQUEADO DE ACORDO COM A PERSONALIZAÇÃO!" & vbNewLine & vbNewLine & _
                       "UTILIZE O MÓDULO PAF-ECF PARA EMISSÃO DE ORÇAMENTOS!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' frm_Chamou and Ds_Formula_Relatorio are set before Centra_Relatorio. The formula
            ' limits the report to this quote; for example, code 125 gives
            ' {SEL_ORCAMENTOS.CD_ORCAMENTO} = 125.
            frm_Chamou = Me.Name
            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & lbl_Cod.Text

            Select Case Comando
                Case 0
                    Centra_Relatorio("rel_Orcamento.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas", False, 0)
                Case 1
                    Centra_Relatorio("rel_Orcamento_Mod2.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 2", False, 0)

                Case 2
                    Centra_Relatorio("rel_Orcamento_Mod3.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 3", False, 0)

                Case 4
                    Centra_Relatorio("rel_Orcamento_Mod4.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 4", False, 0)

                Case 5
                    Centra_Relatorio("rel_Orcamento_Romaneio.lay", "ROMANEIO - ORÇAMENTOS.", "Relatório Romaneio de Orçamento", False, 0)

            End Select

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the DAV for the current quote, using the same save-first step as Relatorio.
    ''' </summary>
    Private Sub Relatorio_DAV()
        Try

            If Not IsNumeric(lbl_Cod.Text) Then

                Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then

                    Exit Sub

                End If

            Else

                If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                    If btn_Editar.Enabled = False Then

                        If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then

                            Gravar(0)

                        End If

                    End If

                End If

            End If

            ' Under X_PDV, a DAV whose label shows it was printed or invoiced in PAF-ECF cannot be
            ' printed again. Other label texts pass this check.
            If X_PDV = True Then
                If lbl_Dav_Impresso_PDV.Text = "DAV IMPRESSO EM PAF-ECF" Or lbl_Dav_Impresso_PDV.Text = "DAV FATURADO EM PAF-ECF" Then
                    MsgBox("DAV já Impresso em PAF-ECF! Impossível Reimprimir.", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The "_DAV" suffix gives a caller name distinct from the one Relatorio sets, e.g.
            ' "frm_Orcamentos_DAV" instead of "frm_Orcamentos".
            frm_Chamou = Me.Name & "_DAV"
            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & lbl_Cod.Text

            Centra_Relatorio("rel_DAV.lay", "DAV.", "DAV - Documento Auxiliar de Venda", False, 0)

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each guard in turn and stops at the first one that fails; mode 3 is entered only when
    ''' every guard passes. A disabled Edit button makes the method do nothing.
    ''' </summary>
    Private Sub Alterar()
        Try
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            If Get_Lancamento_Vencido(txt_DtVencimento.Text, Me, True, False) = True Then
                Exit Sub
            End If

            ' The status is read from the database rather than from the screen, and status 6
            ' (merged) blocks any change.
            Dim cdStatus = retornarValorConsulta(Of Integer)($"SELECT CD_STATUS FROM TBL_ORCAMENTOS WHERE CD_ORCAMENTO = {lbl_Cod.Text}", 0, False)
            If cdStatus = 6 Then

                MsgBox("Orçamento Mesclado. IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation, My.Application.Info.Title)
                Exit Sub

            End If

            ' When a situation code is present, its X_PERMITE_ALTERAR_DADOS flag must allow
            ' editing. An empty or non-numeric code skips this check.
            If IsNumeric(txt_Status_Situacao.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Validação Situação Permite Editar Dados."
                Application.DoEvents()

                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITE_ALTERAR_DADOS", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False) = False Then

                    MsgBox("Situação do Lançamento não Permite Editar/Alterar Dados!", vbExclamation, My.Application.Info.Title)
                    Exit Sub

                End If

            End If

            ' Localizar runs before the status test below, so ed_Status is checked after the
            ' record is looked up again.
            Localizar()

            ' For status 2, five tables are searched for documents that reference this quote:
            ' orders, sales notes, production orders, service orders and PDV coupons. The first
            ' numeric match is reported with its number and stops the edit. PDV rows are matched
            ' through CD_DAV rather than CD_ORCAMENTO.
            If ed_Status.Text = 2 Then

                Dim Nr_Documento As String = ""

                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PEDIDO", "TBL_PEDIDOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(Nr_Documento) = True Then
                    MsgBox("Existe Pedido Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Pedido Nr.: " & Nr_Documento, vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(Nr_Documento) = True Then
                    MsgBox("Existe Nota de Venda Vinculada ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Lançamento de Venda Nr.: " & Nr_Documento, vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ENTRADA", "TBL_ORDEM_PRODUCAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(Nr_Documento) = True Then
                    MsgBox("Existe Ordem de Produção Vinculada ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Ordem de Produção Nr.: " & Nr_Documento, vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ORDEM", "TBL_ORDEM_SERVICO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(Nr_Documento) = True Then
                    MsgBox("Existe Ordem de Serviço Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Ordem de Serviço Nr.: " & Nr_Documento, vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(Nr_Documento) = True Then
                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & Nr_Documento, vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If

            ' The last guard limits editing by the number of days since the record's registration
            ' date.
            If Verifica_Dias_Alterar_Dados(Me, lbl_DtCadastro.Text) = False Then
                Exit Sub
            End If

            ' Focus moves to txt_Codigo only when mode 3 left it enabled.
            Controla_Botoes(3)
            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A saved quote is reloaded by setting Codigo_Pesquisado before Localizar, which discards the
    ''' edits on screen. An unsaved one is reset and returned to mode 1.
    ''' </summary>
    Private Sub Cancelar()
        Try

            If IsNumeric(lbl_Cod.Text) = True Then

                Codigo_Pesquisado = lbl_Cod.Text
                Localizar()


                ' The payment form object is rebuilt from the reloaded code. Empty or non-numeric
                ' text makes Convert.ToInt32 throw, which ends in Trata_Erros.
                FormaPagamento = New FormaDePagamento(Convert.ToInt32(txt_FrPagto.Text))

            Else
                Type_Cast(Me)
                Controla_Botoes(1)
            End If

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A disabled Delete button makes the method do nothing, so the permission and DAV rules from
    ''' Controla_Botoes also apply here.
    ''' </summary>
    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) = True Then
                ' vbDefaultButton2 makes No the default answer, so pressing Enter does not delete
                ' the quote.
                If MsgBox("Confirma Exclusão do Orçamento Número : " & lbl_Cod.Text & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Ordem de Produção Vinculada."
                Application.DoEvents()

                Dim Nr_Documento As String = ""

                ' A linked production order is the only link that blocks deletion here. Orders,
                ' notes and coupons are not checked, unlike in Alterar.
                Nr_Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ENTRADA", "TBL_ORDEM_PRODUCAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(Nr_Documento) = True Then

                    MsgBox("Existe Ordem de Produção Vinculado ao Orçamento Atual!" & vbNewLine & _
                           "Impossível Excluir." & vbNewLine & "Lançamento de Ordem de Produção Nr.: " & Nr_Documento, _
                           vbExclamation, My.Application.Info.Title)

                    Exit Sub

                End If

                Loading_Inicia()
                ' Item, service and installment rows are removed before the header row in
                ' TBL_ORCAMENTOS, so no child row is left pointing to a deleted quote.
                Deleta_RegTabela("TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO", lbl_Cod.Text)
                Deleta_RegTabela("TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO", lbl_Cod.Text)
                Deleta_RegTabela("TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO", lbl_Cod.Text)
                Deleta_Dados("TBL_ORCAMENTOS", "(CD_ORCAMENTO = " & lbl_Cod.Text & ")")
            Else
                ' An unsaved quote is only discarded after the user confirms, again with No as the
                ' default answer.
                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
            End If

            ' Both the delete path and the discard path end in Novo(2).
            Novo(2)
            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


End Class
