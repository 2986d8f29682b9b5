' Runs the pre-sale items form: its lifecycle, keyboard commands, closing checks and item
' renumbering. Shown loads permissions, billing and system flags and the header and totals, binds
' the form's recordsets to the shared connection, then starts a new entry or locates an existing
' one. KeyDown maps the configured function keys to Novo, Gravar, Alterar, Excluir, Cancelar and
' Localizar, after refusing changes when the pre-sale has status 4 or a linked fiscal coupon.
' FormClosing enforces the wallet's minimum order value and the unsaved-changes prompt, and
' FormClosed then closes the recordsets. Every concatenated query takes the pre-sale number
' through Codigo_Sql.
Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parses the trimmed text as a whole integer in the current culture and writes it back in
    ''' invariant form, so only digits and an optional sign reach the SQL text. Nothing, empty text,
    ''' decimals or letters yield the literal NULL. For example " 42 " gives "42", while "abc" gives
    ''' "NULL", and "CD_PRE_VENDA = NULL" matches no row.
    ''' </summary>
    Private Function Codigo_Sql(ByVal Valor As String) As String
        Dim X_Codigo As Long
        If Valor IsNot Nothing AndAlso Long.TryParse(Valor.Trim(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.CurrentCulture, X_Codigo) Then
            Return X_Codigo.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    Private Sub Atualiza_Item()
        Dim TbItem As New ADODB.Recordset
        Try

            Dim Sql As String

            With TbItem
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Ordering by CD_ITEM keeps the items' current relative order when they are
                ' renumbered below.
                Sql = "SELECT * FROM DBO.TBL_PDV_PRE_VENDA_ITENS WHERE (CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text) & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbItem, Sql)
            End With
            Sql = ""

            ' Renumbers the pre-sale's items to 1, 2, 3 and so on, in order: items 2, 5 and 9
            ' become 1, 2 and 3. Each UPDATE matches the old number read from the client-side
            ' recordset. Because rows go in ascending order, each new number is no larger than the
            ' old one, so with distinct item numbers an update never hits a row already
            ' renumbered.
            If TbItem.RecordCount > 0 Then
                Dim X_CD As Integer
                X_CD = 1
                TbItem.MoveFirst()
                While TbItem.EOF = False
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA_ITENS SET CD_ITEM = " & X_CD & " WHERE (CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text) & ") AND (CD_ITEM = " & Codigo_Sql(Convert.ToString(TbItem.Fields("CD_ITEM").Value)) & ")")
                    X_CD += 1
                    TbItem.MoveNext()
                End While
            End If

            TbItem.Close()
            TbItem = Nothing

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' State 1 is an open recordset, so the recordset is closed only when the error left it
            ' open.
            If TbItem IsNot Nothing AndAlso TbItem.State = 1 Then TbItem.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Sets header alignment by position for the first six columns, so the grid must have at least
    ''' six columns; otherwise the index error goes to Trata_Erros.
    ''' </summary>
    Private Sub Alinha_Header()

        Try
            With Me.dgv_Detalhamento
                .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                .Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                ' With AutoGenerateColumns off, the designer's columns stay as they are when a
                ' data source is bound.
                .AutoGenerateColumns = False
            End With
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Releases the three form-level recordsets. The State 1 check calls Close only on a recordset
    ''' that is open, so one that was never opened is skipped. Libera_Form runs last.
    ''' </summary>
    Private Sub frm_Pre_Venda_Itens_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            If TbPre_VendaItens.State = 1 Then
                TbPre_VendaItens.Close()
            End If
            TbPre_VendaItens = Nothing

            If TbPre_Venda_Total.State = 1 Then
                TbPre_Venda_Total.Close()
            End If
            TbPre_Venda_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Call Libera_Form(Me)
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pre_Venda_Itens_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Dim X_Nr_Cupom As String = ""

            ' Each branch reacts only when Shift is not held and exits once handled, so one key
            ' press runs at most one action.
            If e.KeyCode = Variaveis.Cd_Novo And e.Shift = 0& Then
                e.Handled = False

                ' Status 4 blocks new items. The same check guards editing below.
                If retornarValorConsulta(Of Integer)(String.Format("SELECT CD_STATUS FROM TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = {0}", Codigo_Sql(ed_Pedido.Text)), 0, False) = 4 Then
                    MsgBox("Pré venda cancelada, não é possível inserir/editar itens", MsgBoxStyle.Information, "Atenção")
                    Exit Sub
                End If

                Call Novo(0)
                If txt_Produto.Enabled = True Then
                    txt_Produto.Focus()
                End If
                Exit Sub
            End If

            If e.KeyCode = Variaveis.Cd_Salvar And e.Shift = 0& Then
                e.Handled = False
                ' When the pre-sale number is numeric, any numeric NR_CUPOM_FISCAL found in
                ' TBL_PDV for it means a fiscal coupon is linked. Saving is then refused, and the
                ' record is reloaded through Localizar with Codigo_Pesquisado set to the current
                ' number.
                If IsNumeric(ed_Pedido.Text) = True Then
                    X_Nr_Cupom = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text), "", "", False)
                    If IsNumeric(X_Nr_Cupom) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Nr_Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) = True Then
                            Codigo_Pesquisado = ed_Pedido.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                Call Gravar(0)
                Exit Sub
            End If

            ' Editing applies both guards: cancelled status first, then the fiscal coupon check.
            If e.KeyCode = Variaveis.Cd_Editar And e.Shift = 0& Then
                e.Handled = False

                If retornarValorConsulta(Of Integer)(String.Format("SELECT CD_STATUS FROM TBL_PDV_PRE_VENDA WHERE CD_PRE_VENDA = {0}", Codigo_Sql(ed_Pedido.Text)), 0, False) = 4 Then
                    MsgBox("Pré venda cancelada, não é possível inserir/editar itens", MsgBoxStyle.Information, "Atenção")
                    Exit Sub
                End If

                If IsNumeric(ed_Pedido.Text) = True Then
                    X_Nr_Cupom = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text), "", "", False)
                    If IsNumeric(X_Nr_Cupom) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Nr_Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) = True Then
                            Codigo_Pesquisado = ed_Pedido.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                Call Alterar()
                Exit Sub
            End If

            ' Deletion is refused under the same fiscal coupon rule as saving and editing.
            If e.KeyCode = Variaveis.Cd_Excluir And e.Shift = 0& Then
                e.Handled = False
                If IsNumeric(ed_Pedido.Text) = True Then
                    X_Nr_Cupom = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text), "", "", False)
                    If IsNumeric(X_Nr_Cupom) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Nr_Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) = True Then
                            Codigo_Pesquisado = ed_Pedido.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                Call Excluir()
                Exit Sub
            End If

            ' Cancelling is also guarded by the fiscal coupon check, and the product field gets
            ' focus before Cancelar runs.
            If e.KeyCode = Variaveis.Cd_Cancelar And e.Shift = 0& Then
                e.Handled = False
                If IsNumeric(ed_Pedido.Text) = True Then
                    X_Nr_Cupom = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Codigo_Sql(ed_Pedido.Text), "", "", False)
                    If IsNumeric(X_Nr_Cupom) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Nr_Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) = True Then
                            Codigo_Pesquisado = ed_Pedido.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                If txt_Produto.Enabled = True Then
                    txt_Produto.Focus()
                End If

                Call Cancelar()
                Exit Sub
            End If

            If e.KeyCode = Variaveis.Cd_InfoTab And e.Shift = 0& Then
                e.Handled = False
                ' Shows table information for the items table and the companion name passed with
                ' it.
                Call Informacao_Tabelas(Me, "TBL_PDV_PRE_VENDA_ITENS", "SEL_PDV_PRE_VENDA_ITENS")
                Exit Sub
            End If

            If e.KeyCode = Variaveis.Cd_Sair And e.Shift = 0& Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pre_Venda_Itens_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form goes to Enter_Tab.
            Call Enter_Tab(Me, e)
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Pre_Venda_Itens_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Permissions are loaded into TbPermissoes first, because FormClosing later reads its
            ' X_Alterar field.
            Call Get_Permissao_Usuario(TbPermissoes, Me)
            Call Dicas_BarraMenu(Me, bar_Menu)
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Cria_TxtFoco(Me)

            ' Both recordsets get the shared connection and a client-side cursor before Novo or
            ' Localizar can use them.
            With TbPre_VendaItens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With TbPre_Venda_Total
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Call Carrega_Configuracoes_Filial()
            Call Carrega_Configuracoes_Usuario()

            ' Reads the client from frm_Pre_Venda, so the parent pre-sale form must already hold
            ' its data.
            X_Preco_Venda_Custo_Medio = Get_Vender_Preco_Custo_Medio_Entidade(frm_Pre_Venda.txt_Cliente.Text)

            Dim topc_Faturamento As New DataSet
            topc_Faturamento = Get_Configuracoes_Faturamento()

            ' The stock-validation flag is set only when the configuration query returns a row;
            ' otherwise it keeps its earlier value. The same holds for the linked-code search flag
            ' below.
            If topc_Faturamento.Tables.Count > 0 Then
                If topc_Faturamento.Tables(0).Rows.Count > 0 Then
                    X_Valida_Estoque = topc_Faturamento.Tables(0).Rows(0).Item("X_VALIDA_ESTOQUE").ToString
                End If
            End If

            Dim topc_PadraoSistema As New DataSet
            topc_PadraoSistema = Get_Configuracoes_Padrao_Sistema()

            If topc_PadraoSistema.Tables.Count > 0 Then
                If topc_PadraoSistema.Tables(0).Rows.Count > 0 Then
                    X_Pesquisa_Cod_Identificacao_Vinculado = topc_PadraoSistema.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If

            Call Novo(0)

            ' When the cadastro opened this form with a positive Codigo_Pesquisado, Localizar
            ' loads that record and the handler returns early. It then skips header alignment,
            ' header and totals loading, and maximizing.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select

            Call Alinha_Header()
            Call Carrega_Dados_Cabecalho()
            Call Carrega_Totais_Itens()

            ' The status text is compared with 2 by implicit conversion. When it matches,
            ' Codigo_Pesquisado is set to 1 and Localizar runs.
            If frm_Pre_Venda.ed_Status.Text = 2 Then
                Codigo_Pesquisado = 1
                Call Localizar()
            End If

            Me.WindowState = FormWindowState.Maximized
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Left empty, since initialization happens in the Shown handler once the form is visible.
    ''' </summary>
    Private Sub frm_Pre_Venda_Itens_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frm_Pre_Venda_Itens_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The minimum-value check runs only when the grid has rows. It reads VL_MINIMO_PEDIDOS
            ' for the wallet chosen on frm_Pre_Venda and applies it when that value is above zero.
            ' For example, with a minimum of 50 and a product total of 42,30, the message appears
            ' and the close is cancelled.
            If Me.dgv_Detalhamento.RowCount > 0 Then

                Dim X_Valor_Minimo_Venda As String
                X_Valor_Minimo_Venda = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_MINIMO_PEDIDOS", "TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & Codigo_Sql(frm_Pre_Venda.txt_Carteira.Text), "", "", False)
                If X_Valor_Minimo_Venda > 0 Then
                    If CDbl(Me.ed_TotalVl_Produtos.Text) < CDbl(X_Valor_Minimo_Venda) Then
                        MsgBox("Valor Total da Pré-Venda é Inferior ao Mínimo Configurado para a Carteira Atual." & vbNewLine & "Verifique o Total da Pré-Venda!", MsgBoxStyle.Critical, My.Application.Info.Title)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' Only users with the X_Alterar permission get the prompt. A disabled edit button is
            ' taken to mean that a record is open for editing and not yet saved.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If Me.btn_Editar.Enabled = False Then
                    ' Cancel keeps the form open, Yes saves with Gravar, and No clears the error
                    ' marks. When No is chosen and the MDI parent is closing, the form is also
                    ' disposed.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Dispose()
                    End Select
                End If
                ' The close is cancelled whenever Verifica_ErrorProvider reports true, including
                ' after Gravar. A failed save that leaves error marks therefore keeps the form
                ' open.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Produto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.GotFocus
        ' Shows the product-code hint while the field has focus, and SemFocus restores the field
        ' when focus leaves.
        Call ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub

    Private Sub txt_Produto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.LostFocus
        Call SemFocus(txt_Produto, 1)
    End Sub

    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Each typed character is replaced by the result of Letras before it reaches the field.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Produto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            ' The configured search key opens the product search exactly as the button does.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Produto_Click(sender, e)
            End If
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
