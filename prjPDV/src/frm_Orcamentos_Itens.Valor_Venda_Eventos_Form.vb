' Handles the event side of the budget items form. Key shortcuts start new, save, edit, delete,
' cancel, table-info and exit actions, and most editing paths are blocked when the budget has a
' linked fiscal coupon or carries its printed-DAV flags. The Shown handler reads company, branch,
' user, budget and billing settings into form-level flags, binds the shared recordsets to CnBanco
' and loads the screen. FormClosed closes and releases those same recordsets. The repricing
' routine rewrites every item of the current budget from product sale prices and then refreshes
' the grid through Codigo_Pesquisado and Localizar. The budget key comes from ed_Orcamento.Text
' and is concatenated into each SQL condition.
Imports ADODB
Imports System.Reflection.MethodBase
Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    'TABELAS

    'VARIÁVEIS ARMAZENAM PARÂMETROS

    Private Sub Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto()

        ' Reprices every item of the current budget with the sale price from the product record,
        ' recomputes each line total and reloads the grid and totals. The guard clauses use Exit
        ' Try, so a rejected call ends without touching the database; any conversion failure falls
        ' into the Catch.
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            Application.DoEvents()

            ' With no rows in the detail grid there is nothing to reprice.
            If dgv_Detalhamento.RowCount <= 0 Then

                Exit Try

            End If

            ' A parent status of 2 is treated as invoiced and stops the update; CDbl throws on
            ' non-numeric status text, which lands in the Catch.
            If CDbl(frm_Orcamentos.ed_Status.Text) = 2 Then

                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.",
                       MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                       My.Application.Info.Title)

                Exit Try

            End If

            ' A zero or negative budget total is rejected before any write.
            If CDbl(ed_VlTotal.Text) <= 0 Then

                MsgBox("Documento sem Valor.",
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                       My.Application.Info.Title)

                Exit Try

            End If

            ' Gravar(0) runs before the updates; if it leaves errors on the shared ErrorProvider,
            ' focus moves to the faulty field and the method returns without repricing.
            Gravar(0)

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then

                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()

            Dim RsOrcamentoItens As New Recordset

            Dim Sel_Dados As String

            With RsOrcamentoItens

                .ActiveConnection = CnBanco
                ' A client-side cursor lets RecordCount report the real number of rows instead of
                ' -1, which the RecordCount > 0 test below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient

            End With

            ' Only the key columns are read, because the new price comes from the product lookup
            ' per material. CLng throws if the budget field is not numeric.
            Sel_Dados = "SELECT CD_ORCAMENTO, " &
                           "CD_ITEM, " &
                           "CD_MATERIAL " &
                           "FROM DBO.TBL_ORCAMENTOS_ITENS " &
                           "WHERE CD_ORCAMENTO = " & CLng(ed_Orcamento.Text)

            Abrir_RecordSet(GetCurrentMethod.Name, Me.Name, RsOrcamentoItens, Sel_Dados)

            Sel_Dados = String.Empty

            With RsOrcamentoItens

                If .RecordCount > 0 Then

                    Do Until .EOF

                        ' The looked-up price is turned into text under the current culture, where
                        ' 12,5 has a decimal comma; replacing it gives 12.5, the form a SQL
                        ' numeric literal needs. The WHERE clause matches budget, item and
                        ' material together.
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS " &
                                             "SET VL_UNITARIO = " & Replace(Busca_Valor_Venda_Cad_Produto(.Fields("CD_MATERIAL").Value), ",", ".") &
                                             " WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value &
                                             " AND CD_ITEM =" & .Fields("CD_ITEM").Value &
                                             " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)

                        ' Runs after the price update, so VL_TOTAL uses the value just written; a
                        ' price of 12.5 with NR_QUANTIDADE 4 gives 50.
                        CnBanco.Execute("UPDATE TBL_ORCAMENTOS_ITENS " &
                                           "SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE " &
                                           "WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value &
                                           " AND CD_ITEM =" & .Fields("CD_ITEM").Value &
                                           " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)

                        ' Called once per item, after both updates for that item, with the budget
                        ' number and the current item code.
                        Atualiza_Registro_D4(ed_Orcamento.Text, RsOrcamentoItens("CD_ITEM").Value, "ORCAMENTO_ITEM", True, 1)

                        .MoveNext()

                    Loop

                    ' Runs once after the loop over every item row of the budget, and only when
                    ' items existed, so it sees the final prices and totals.
                    GravarMD5(String.Format("CD_ORCAMENTO = {0}", CLng(ed_Orcamento.Text)), "TBL_ORCAMENTOS_ITENS")

                End If

                .Close()

            End With

            ' The recordset is closed above and then dropped; it is local and is never reused
            ' after this.
            RsOrcamentoItens = Nothing

            ' Reloads on the item shown in ed_Item; when that field holds no number, item 1 is
            ' used so Localizar still has a target.
            If IsNumeric(ed_Item.Text) Then

                Codigo_Pesquisado = CLng(ed_Item.Text)

            Else

                Codigo_Pesquisado = 1

            End If

            Localizar()

            ' Totals are reloaded last so they include the new line totals.
            Carrega_Totais_Itens()

        Catch Vbex As System.Exception

            ' Errors are reported with the running method's name taken by reflection and the form
            ' name.
            Trata_Erros(Vbex.Message & vbNewLine &
                         "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub frm_Orcamentos_Itens_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' Each shared recordset is closed only when open, because closing an ADO recordset
            ' that is already closed raises an error.
            If TbOrcamentoItens.State = ObjectStateEnum.adStateOpen Then TbOrcamentoItens.Close()

            TbOrcamentoItens = Nothing

            If TbOrcamento_Total.State = ObjectStateEnum.adStateOpen Then TbOrcamento_Total.Close()

            TbOrcamento_Total = Nothing

            If TbPermissoes.State = ObjectStateEnum.adStateOpen Then TbPermissoes.Close()

            TbPermissoes = Nothing

            ' The items log is written only when the parent form's code label holds a number.
            If IsNumeric(frm_Orcamentos.lbl_Cod.Text) Then

                MD5_Orcamento_Itens_LOG(frm_Orcamentos.lbl_Cod.Text)

            End If

            ' Runs after the recordsets are released and the log is written.
            Libera_Form(Me)

        Catch Vbex As System.Exception

            Trata_Erros(Vbex.Message & vbNewLine &
                         "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub frm_Orcamentos_Itens_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            Dim Strg_Vinculo As String

            Strg_Vinculo = ""

            ' Each branch fires only for its configured key code pressed without Shift.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then

                e.Handled = False

                ' A new item is refused once the budget's X_IMPRIMIU_DAV flag is set.
                If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                               Me.Name,
                                               "X_IMPRIMIU_DAV",
                                               "TBL_ORCAMENTOS",
                                                "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                    MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                    Exit Sub

                End If

                Novo(0)

                If txt_Produto.Enabled Then txt_Produto.Focus()

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then


                e.Handled = False

                ' Save first looks up a fiscal coupon number in TBL_PDV for this DAV; a numeric
                ' result means a coupon is linked, so the current item is reloaded through
                ' Localizar and nothing is saved.
                If IsNumeric(ed_Orcamento.Text) Then

                    Strg_Vinculo = Busca_Campo_Tabela(GetCurrentMethod.Name,
                                                      Me.Name,
                                                      "NR_CUPOM_FISCAL",
                                                      "TBL_PDV",
                                                      "CD_DAV = " & CLng(ed_Orcamento.Text))

                    If IsNumeric(Strg_Vinculo) Then

                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                               "Cupom Fiscal Nr.: " & Strg_Vinculo,
                               MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                               My.Application.Info.Title)

                        If IsNumeric(ed_Item.Text) Then

                            Codigo_Pesquisado = CLng(ed_Item.Text)

                            Localizar()

                        End If

                        Exit Try

                    End If

                End If

                ' After the coupon check, the printed-DAV flag also blocks the save; Gravar(0)
                ' runs only when both checks pass.
                If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                           Me.Name,
                                           "X_IMPRIMIU_DAV",
                                           "TBL_ORCAMENTOS",
                                           "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                    MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                    Exit Sub

                End If

                Gravar(0)

            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then

                e.Handled = False

                ' Edit checks in order: linked coupon, then X_IMPRIMIU_DAV, then
                ' X_IMPRIMIU_DAV_NAO_FISCAL. Any hit stops before Alterar. When the budget field
                ' is not numeric, none of these checks run and Alterar is called directly.
                If IsNumeric(ed_Orcamento.Text) Then

                    Strg_Vinculo = Busca_Campo_Tabela(GetCurrentMethod.Name,
                                                          "",
                                                          "NR_CUPOM_FISCAL",
                                                          "TBL_PDV",
                                                          "CD_DAV = " & CLng(ed_Orcamento.Text))

                    If IsNumeric(Strg_Vinculo) Then

                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                               "Cupom Fiscal Nr.: " & Strg_Vinculo,
                               MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                               My.Application.Info.Title)

                        If IsNumeric(ed_Item.Text) Then

                            Codigo_Pesquisado = CLng(ed_Item.Text)

                            Localizar()

                        End If

                        Exit Try

                    Else

                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()

                        If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                            MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.",
                               MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                               My.Application.Info.Title)

                            Exit Sub

                        End If

                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                        Application.DoEvents()

                        ' The non-fiscal printed flag only shows a notice, but it still ends the
                        ' handler before Alterar.
                        If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                                      Me.Name,
                                                      "X_IMPRIMIU_DAV_NAO_FISCAL",
                                                      "TBL_ORCAMENTOS",
                                                      "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                            MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!",
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                                   My.Application.Info.Title)

                            Exit Sub

                        End If

                    End If
                End If

                Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then

                e.Handled = False

                ' Delete runs the same printed-DAV and non-fiscal printed checks as edit before
                ' Excluir.
                If IsNumeric(Strg_Vinculo) Then

                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                           "Cupom Fiscal Nr.: " & Strg_Vinculo,
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                    If IsNumeric(ed_Item.Text) Then

                        Codigo_Pesquisado = CLng(ed_Item.Text)

                        Localizar()

                    End If

                    Exit Try

                Else

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()

                    If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                           Me.Name,
                                           "X_IMPRIMIU_DAV",
                                           "TBL_ORCAMENTOS",
                                           "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                        Exit Sub

                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()

                    If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "X_IMPRIMIU_DAV_NAO_FISCAL",
                                                  "TBL_ORCAMENTOS",
                                                  "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!",
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                                   My.Application.Info.Title)

                        Exit Sub

                    End If

                End If

                Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then

                e.Handled = False

                ' Cancel runs the same chain as delete. Focus moves to txt_Produto only when that
                ' box is enabled, and Cancelar runs afterwards.
                If IsNumeric(Strg_Vinculo) Then

                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                           "Cupom Fiscal Nr.: " & Strg_Vinculo,
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                    If IsNumeric(ed_Item.Text) Then

                        Codigo_Pesquisado = CLng(ed_Item.Text)

                        Localizar()

                    End If

                    Exit Try

                Else

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()

                    If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                           Me.Name,
                                           "X_IMPRIMIU_DAV",
                                           "TBL_ORCAMENTOS",
                                           "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.",
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                           My.Application.Info.Title)

                        Exit Sub

                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()

                    If CBool(Busca_Campo_Tabela(GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "X_IMPRIMIU_DAV_NAO_FISCAL",
                                                  "TBL_ORCAMENTOS",
                                                  "CD_ORCAMENTO = " & CLng(ed_Orcamento.Text))) Then

                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!",
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                                   My.Application.Info.Title)

                        Exit Sub

                    End If

                End If

                If txt_Produto.Enabled Then txt_Produto.Focus()

                Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then

                e.Handled = False

                ' Shows table details for the items table together with its SEL_ counterpart name.
                Informacao_Tabelas(Me, "TBL_ORCAMENTOS_ITENS", "SEL_ORCAMENTOS_ITENS")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then

                e.Handled = False

                ' Closing raises FormClosed, which releases the shared recordsets.
                Me.Close()

            End If

        Catch Vbex As System.Exception

            Trata_Erros(Vbex.Message & vbNewLine &
                        "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub


    Private Sub frm_Orcamentos_Itens_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Every key press that reaches the form is passed to Enter_Tab with its event args.
            Enter_Tab(Me, e)

        Catch Vbex As System.Exception

            Trata_Erros(Vbex.Message & vbNewLine &
                         "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub


    Private Sub frm_Orcamentos_Itens_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Startup order matters: permissions and layout first, then recordset binding and
        ' configuration loads, then Novo(0), header, totals and the payment index, and last the
        ' history tab and the initial locate.
        Try

            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, bar_Menu)

            Alinha_Header()

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            'TbOrcamentoItens
            With TbOrcamentoItens
                ' Binds the shared recordsets to CnBanco with client cursors; the close logic in
                ' FormClosed relies on these objects.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            'TbOrcamento_Total
            With TbOrcamento_Total

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

            End With

            Carrega_Configuracoes_Empresa()

            Carrega_Configuracoes_Filial()

            Carrega_Configuracoes_Usuario()

            ' The average-cost pricing flag is taken from the customer code in the parent budget
            ' form.
            X_Preco_Venda_Custo_Medio = Get_Vender_Preco_Custo_Medio_Entidade(frm_Orcamentos.txt_Cliente.Text)

            Dim Ds_Dados As New DataSet

            Ds_Dados = Get_Configuracoes_Padrao_Sistema()

            ' Each settings dataset is read only when it has a table with at least one row;
            ' otherwise the related flags keep their earlier values.
            If Ds_Dados.Tables.Count > 0 Then

                With Ds_Dados.Tables(0)

                    If .Rows.Count > 0 Then

                        X_Cod_Identificacao_OBS = CBool(.Rows(0).Item("X_IDENTIFICACAO_MATERIAL_OBS").ToString)

                        X_Pesquisa_Cod_Identificacao_Vinculado = CBool(.Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString)

                    End If

                End With

            End If

            Dim Ds_Dados_Orcamentos As New DataSet

            Ds_Dados_Orcamentos = Get_Configuracoes_Orcamentos()

            If Ds_Dados_Orcamentos.Tables.Count > 0 Then

                With Ds_Dados_Orcamentos.Tables(0)

                    If .Rows.Count > 0 Then

                        X_Sugerir_OBS_NF = CBool(.Rows(0).Item("X_SUGERIR_OBS_NF_PRODUTO").ToString)

                        X_Valida_Estoque = CBool(.Rows(0).Item("X_VALIDA_ESTOQUE").ToString)

                        X_Validar_Comissao_Tabela_Preco = CBool(.Rows(0).Item("X_VALIDAR_COMISSAO_TABELA_PRECO").ToString)

                        ' The last-sales count is kept as text and replaced with "0" further down
                        ' when it is not numeric.
                        Nr_Registro_Ultimas_Vendas = .Rows(0).Item("NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS").ToString

                        X_Utiliza_Custo_Digitado = CBool(.Rows(0).Item("X_UTILIZAR_VL_CUSTO_DIGITADO").ToString)

                    End If

                End With

            End If

            Dim Ds_Dados_Usuario As New DataSet

            Ds_Dados_Usuario = Get_Configuracoes_Usuario()

            If Ds_Dados_Usuario.Tables.Count > 0 Then

                With Ds_Dados_Usuario.Tables(0)

                    If .Rows.Count > 0 Then

                        X_Bloquear_Janela_Orcamento = CBool(.Rows(0).Item("X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE").ToString)

                    End If

                End With

            End If

            Dim Ds_Dados_Faturamento As New DataSet

            Ds_Dados_Faturamento = Get_Configuracoes_Faturamento()

            If Ds_Dados_Faturamento.Tables.Count > 0 Then

                With Ds_Dados_Faturamento.Tables(0)

                    If .Rows.Count > 0 Then

                        X_Permitir_Desconto_Condicao_Especial_Superior_Usuario = CBool(.Rows(0).Item("X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO").ToString)

                    End If

                End With

            End If

            ' A missing or non-numeric count becomes "0", so later numeric use of it does not
            ' fail.
            If Not IsNumeric(Nr_Registro_Ultimas_Vendas) Then Nr_Registro_Ultimas_Vendas = "0"

            ' The button that updates the selected item's cost is enabled only when typed cost
            ' values are allowed.
            If X_Utiliza_Custo_Digitado = True Then

                btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Enabled = True

            Else

                btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Enabled = False

            End If

            ' Novo(0) prepares an empty item before the header and totals are loaded.
            Novo(0)

            Carrega_Dados_Cabecalho()

            Carrega_Totais_Itens()

            ' Receives the form, the two payment-index fields and the payment method code from the
            ' parent form.
            Get_Indice_FrPagto(Me,
                               Pr_Indice_Forma_Pagamento,
                               Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                               frm_Orcamentos.txt_FrPagto.Text)

            'VERIFICA SE O HISTÓRICO DE MOVIMENTAÇÃO SERÁ EXIBIDO AO USUÁRIO.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Exibe Histórico Movimentação."
            Application.DoEvents()

            Dim X_Exibir_Historico_Movimentacao As Boolean

            ' The customer's X_EXIBIR_HISTORICO_MOVIMENTACAO flag decides whether the history tab
            ' is visible; CLng throws if ed_Cliente is not numeric.
            X_Exibir_Historico_Movimentacao = CBool(Busca_Campo_Tabela(GetCurrentMethod.Name, Me.Name, "X_EXIBIR_HISTORICO_MOVIMENTACAO", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(ed_Cliente.Text)))

            If X_Exibir_Historico_Movimentacao = True Then

                tab_Principal.Visible = True

            Else

                tab_Principal.Visible = False

            End If

            Me.WindowState = FormWindowState.Maximized

            ' When the form was opened with frm_Nome "CHAMOU_CADASTRO" and a positive
            ' Codigo_Pesquisado, that record is located and the invoiced adjustment below is
            ' skipped.
            Select Case frm_Nome

                Case "CHAMOU_CADASTRO"

                    If Codigo_Pesquisado > 0 Then

                        Localizar()

                        Exit Try

                    End If

            End Select

            ' For an invoiced budget (status 2), Codigo_Pesquisado is set to item 1 and located so
            ' that an item is displayed.
            If CDbl(frm_Orcamentos.ed_Status.Text) = 2 Then 'AJUSTA PARA EXIBIR O ITEM QUANDO FATURADO

                Codigo_Pesquisado = 1

                Localizar()

            End If

        Catch Vbex As System.Exception

            Trata_Erros(Vbex.Message & vbNewLine &
                        "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    Private Sub frm_Orcamentos_Itens_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim TabSchema As nMivorio.TabOrder.TabOrderManager.TabScheme
        ' The tab-order manager is created outside the Try, so a failure in its constructor is not
        ' reported through Trata_Erros.
        Dim MeTabOrderMgr As New nMivorio.TabOrder.TabOrderManager(Me)

        Try

            ' AcrossFirst sets the tab sequence for all of the form's controls when it loads.
            TabSchema = nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst
            MeTabOrderMgr.SetTabOrder(TabSchema)

        Catch Vbex As System.Exception

            Trata_Erros(Vbex.Message & vbNewLine &
                         "Natureza do Evento: " & GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub
End Class
