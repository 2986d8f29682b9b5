' Handles the keyboard shortcuts and the open, load and close events of the form that lists the
' products of a service order (DAV-OS). KeyDown maps the configured key codes to New, Save, Edit,
' Delete, Cancel, table info and Exit. Save, Edit, Delete and Cancel pass a three-step guard
' first: a fiscal coupon linked in TBL_PDV, then the X_IMPRIMIU_DAV flag, then the
' X_IMPRIMIU_DAV_NAO_FISCAL flag in TBL_ORDEM_SERVICO. Load sets the tab order before Shown runs.
' Shown binds the ADO recordsets, loads settings and moves the shared frm_Chamou into
' frm_Chamou_Item, which decides the caller-specific setup. FormClosing may save, discard or
' cancel the close.
Imports nMivorio.TabOrder
Imports prj_PDV.Procedures
Imports prj_PDV.ConexaoBd
Imports prj_PDV.Funcoes
Imports prj_PDV.Variaveis

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each branch fires only when the key matches its configured code and Shift is not held. Any
    ''' other key falls through untouched, so the KeyPress handler and the controls still see it.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Produtos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Dim RetornoSql As String = ""
            ' New is refused only when ed_Ordem holds a number and that order is flagged as
            ' printed by ECF. With an empty or non-numeric order field, Novo runs unconditionally.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False
                ' AndAlso ensures the query runs only after IsNumeric passes, so a non-numeric
                ' order text is never concatenated into the CD_ORDEM filter.
                If IsNumeric(ed_Ordem.Text) AndAlso Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                    MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Else
                    Novo(0)
                    ' Focus is attempted only when the product field is enabled after Novo has
                    ' reset the form.
                    If txt_Produto.Enabled = True Then
                        txt_Produto.Focus()
                    End If
                End If
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                ' The guard runs only for a numeric order. With no order number, all three checks
                ' are skipped and Gravar(0) is reached directly.
                If IsNumeric(ed_Ordem.Text) Then
                    RetornoSql = busca_campo_tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Ordem.Text, "", "", False)
                    ' A numeric return means a TBL_PDV row references this order. For example,
                    ' "1234" is shown as the coupon number and the save is aborted.
                    If IsNumeric(RetornoSql) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & RetornoSql, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        ' Codigo_Pesquisado is assigned first because Localizar takes no argument
                        ' and this shared value carries the order to look up.
                        If IsNumeric(ed_Ordem.Text) Then
                            Codigo_Pesquisado = ed_Ordem.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        ' DoEvents lets the status bar repaint with the waiting message before the
                        ' blocking lookup runs.
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        Application.DoEvents()
                        If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            Application.DoEvents()
                            ' The non-fiscal print flag is checked only after the ECF flag came
                            ' back not True. Either flag alone blocks the change.
                            If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' Reached only when ed_Ordem is not numeric or all three guard checks passed,
                ' because every failing check exits the Sub first.
                Gravar(0)
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                ' Edit repeats the same three-step guard as Save: linked coupon, ECF flag, then
                ' non-fiscal flag. Alterar is reached only when none applies.
                If IsNumeric(ed_Ordem.Text) Then
                    RetornoSql = busca_campo_tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Ordem.Text, "", "", False)
                    If IsNumeric(RetornoSql) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & RetornoSql, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(ed_Ordem.Text) Then
                            Codigo_Pesquisado = ed_Ordem.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        Application.DoEvents()
                        If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            Application.DoEvents()
                            If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False
                ' Delete uses the identical guard and messages, so an order with a coupon or
                ' either print flag can never reach Excluir from this key.
                If IsNumeric(ed_Ordem.Text) Then
                    RetornoSql = busca_campo_tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Ordem.Text, "", "", False)
                    If IsNumeric(RetornoSql) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & RetornoSql, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(ed_Ordem.Text) Then
                            Codigo_Pesquisado = ed_Ordem.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        Application.DoEvents()
                        If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            Application.DoEvents()
                            If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                ' Cancel is guarded the same way. A blocked order is reloaded through Localizar
                ' instead of being cancelled.
                If IsNumeric(ed_Ordem.Text) Then
                    RetornoSql = busca_campo_tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Ordem.Text, "", "", False)
                    If IsNumeric(RetornoSql) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & RetornoSql, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(ed_Ordem.Text) Then
                            Codigo_Pesquisado = ed_Ordem.Text
                            Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        Application.DoEvents()
                        If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            Exit Sub
                        Else
                            frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                            Application.DoEvents()
                            If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Ordem.Text, "", "", False) = True Then
                                MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' Focus moves to the product field before Cancelar runs, and only when that field
                ' is enabled.
                If txt_Produto.Enabled = True Then
                    txt_Produto.Focus()
                End If
                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                ' Shows information about the items table, passing both the table name and the
                ' SEL_ORDEM_SERVICO_ITENS name.
                Informacao_Tabelas(Me, "TBL_ORDEM_SERVICO_ITENS", "SEL_ORDEM_SERVICO_ITENS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Close raises FormClosing, which may still prompt to save or keep the form open.
                Me.Close()
            End If
        Catch Ex As Exception
            ' Every failure in the shortcut handling is routed to Trata_Erros with the handler
            ' name appended, so no exception escapes the key event.
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Ordem_Servico_Produtos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Each key press on the form goes through Enter_Tab, which receives the form and the
            ' event args.
            Call Enter_Tab(Me, e)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Order matters here. The recordsets receive CnBanco and a client-side cursor before Novo,
    ''' Carrega_Totais_Itens and Localizar are called further down.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Produtos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Alinha_Header()
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)
            Me.TbOrdem_ServicoItens.ActiveConnection = CnBanco
            Me.TbOrdem_ServicoItens.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Me.TbOrdem_Servico_Total.ActiveConnection = CnBanco
            Me.TbOrdem_Servico_Total.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Call Carrega_Configuracoes_Filial()
            Call Carrega_Configuracoes_Usuario()
            ' frm_Chamou is read once, copied to frm_Chamou_Item and then cleared. Every later
            ' decision in this form uses the copy, and a later read of frm_Chamou no longer sees
            ' this caller.
            If frm_Chamou = "frm_Ordem_Servico" Then
                ' The cost-price selling option comes from the client typed on the calling full
                ' service-order form.
                X_Preco_Venda_Custo_Medio = Get_Vender_Preco_Custo_Medio_Entidade(frm_Ordem_Servico.txt_Cliente.Text)
            ElseIf frm_Chamou = "frm_Ordem_Servico_Simplificado" Then
            End If
            frm_Chamou_Item = frm_Chamou
            frm_Chamou = String.Empty
            Call Novo(0)
            ' Each settings block assigns its variables only when the first returned table has at
            ' least one row. Otherwise the variables keep their earlier values.
            Dim rs_Configuracao_Faturamento As New DataSet
            rs_Configuracao_Faturamento = Get_Configuracoes_Faturamento()
            If rs_Configuracao_Faturamento.Tables.Count > 0 Then
                If rs_Configuracao_Faturamento.Tables(0).Rows.Count > 0 Then
                    X_Permitir_Desconto_Condicao_Especial_Superior_Usuario = rs_Configuracao_Faturamento.Tables(0).Rows(0)("X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO").ToString
                End If
            End If
            Dim rs As New DataSet
            rs = Get_Configuracoes_Programa(Me)
            If rs.Tables.Count > 0 Then
                If rs.Tables(0).Rows.Count > 0 Then
                    X_Usa_Dados_Adicionais = rs.Tables(0).Rows(0)("X_UTILIZA_DADOS_ADICIONAIS").ToString
                    Ds_Regra_OS = rs.Tables(0).Rows(0)("DS_REGRA_OBS").ToString
                End If
            End If
            ' Without the additional-data setting, the detail button for additional information is
            ' disabled for this session of the form.
            If X_Usa_Dados_Adicionais = False Then
                btn_Detalhamento_Informacao_Adicional.Enabled = False
            End If
            Dim rs_Padrao As New DataSet
            rs_Padrao = Get_Configuracoes_Padrao_Sistema()
            If rs_Padrao.Tables.Count > 0 Then
                If rs_Padrao.Tables(0).Rows.Count > 0 Then
                    X_Cod_Identificacao_OBS = rs_Padrao.Tables(0).Rows(0)("X_IDENTIFICACAO_MATERIAL_OBS").ToString
                    X_Pesquisa_Cod_Identificacao_Vinculado = rs_Padrao.Tables(0).Rows(0)("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If
            Dim rs_OS As New DataSet
            ' X_Valida_Estoque is read from the OS settings for the full form and forced to False
            ' for an unknown caller. The simplified caller leaves it unchanged.
            Select Case frm_Chamou_Item
                Case "frm_Ordem_Servico_Simplificado"
                Case "frm_Ordem_Servico"
                    rs_OS = Get_Configuracoes_OS()
                    If rs_OS.Tables.Count > 0 Then
                        If rs_OS.Tables(0).Rows.Count > 0 Then
                            X_Valida_Estoque = rs_OS.Tables(0).Rows(0)("X_VALIDA_ESTOQUE").ToString
                        End If
                    End If
                Case Else
                    X_Valida_Estoque = False
            End Select
            ' The OS settings are queried again regardless of the caller, so the agenda note flag
            ' is loaded for every caller.
            rs_OS = Get_Configuracoes_OS()
            If rs_OS.Tables.Count > 0 Then
                If rs_OS.Tables(0).Rows.Count > 0 Then
                    X_Gerar_Anotacao_Agenda_Compromisso_Individual_Produto_Data_Entrega = rs_OS.Tables(0).Rows(0)("X_GERAR_ANOTACAO_AGENDA_COMPROMISSO_INDIVIDUAL_PRODUTO_DATA_ENTREGA").ToString
                End If
            End If
            ' Header data and item totals are loaded after Novo and after all settings are read.
            Carrega_Dados_Cabecalho()
            Call Carrega_Totais_Itens()
            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                ' When the calling form's status field reads 2, Codigo_Pesquisado is set to 1 and
                ' Localizar runs.
                If frm_Ordem_Servico.ed_Status.Text = 2 Then
                    Codigo_Pesquisado = 1
                    Localizar()
                End If
                ' The commission is looked up only when the seller field holds a number. The
                ' filter also requires the entity to be flagged as a seller.
                If IsNumeric(frm_Ordem_Servico.txt_Vendedor.Text) Then
                    Pr_Comissao_Vendedor = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_COMISSAO", "TBL_ENTIDADES", "CD_ENTIDADE = " & frm_Ordem_Servico.txt_Vendedor.Text & " AND X_VENDEDOR = 1", "", "", False)
                End If
                ' The commission is copied into txt_PrComissao only when the value compares
                ' greater than "0,00". Otherwise the field keeps what Novo left.
                If Pr_Comissao_Vendedor > "0,00" Then
                    Me.txt_PrComissao.Text = Pr_Comissao_Vendedor
                End If
            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If
            WindowState = FormWindowState.Maximized
            ' When the form was opened from a registration screen with a positive
            ' Codigo_Pesquisado, that record is loaded after the form is maximized.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                    End If
            End Select
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Ordem_Servico_Produtos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs before Shown, so the across-first tab order is already in place when Shown sets
        ' focus.
        Dim tom As New TabOrderManager(Me)
        Try
            tom.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Ordem_Servico_Produtos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The unsaved-record prompt is shown only to users whose permission row allows
            ' changes. A disabled btn_Editar is taken as meaning a record is open for editing.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        ' Yes saves and then lets the close continue, subject to the
                        ' error-provider check below.
                        Case MsgBoxResult.Yes
                            Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            ' On No, the form is disposed explicitly only when the MDI parent
                            ' itself is closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                        Case MsgBoxResult.Cancel
                            ' Cancel keeps the form open and exits before the error-provider check
                            ' can overwrite e.Cancel.
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If
                ' After Yes or No, any error still registered on the shared ErrorProvider can keep
                ' the form open. When permission is missing, the close is never blocked here.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Produto_GotFocus(sender As Object, e As EventArgs) Handles txt_Produto.GotFocus
        ' The entering and leaving helpers receive the field, a hint text and a numeric argument
        ' that differs between focus gained and focus lost.
        Call ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub
    Private Sub txt_Produto_LostFocus(sender As Object, e As EventArgs) Handles txt_Produto.LostFocus
        Call SemFocus(txt_Produto, 1)
    End Sub
    Private Sub txt_Produto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Each typed character is replaced by the result of Letras before the text box accepts it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Produto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            ' The search key opens the product lookup by reusing the button's click handler with
            ' this key event's sender and args.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Produto_Click(sender, e)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
