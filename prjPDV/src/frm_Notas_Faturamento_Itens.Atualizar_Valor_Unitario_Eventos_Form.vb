' Handles the events of the billing note items form and two routines that reprice every item of
' the open document. Each repricing routine first checks the document's status and total and calls
' Gravar. It then reads the document's items through an ADO recordset, rewrites each item's unit
' price and total with SQL, and runs the tax procedure per item and the total and volume
' procedures per document. Finally it reloads the screen with Localizar and Carrega_Totais_Itens.
' The form's Shown handler binds the shared recordsets to CnBanco and loads settings, and
' FormClosed closes and releases them.
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports prj_PDV.ConexaoBd

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reprices every item of the current document with the value Busca_Valor_Venda_Cad_Produto
    ''' returns for its material. Unlike the second routine, it asks for no confirmation and shows
    ''' no closing message.
    ''' </summary>
    Private Sub Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            Application.DoEvents()
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
            ' The text is converted implicitly for the numeric comparison. A status of 2 or 99
            ' stops the routine before any row is read or written.
            If frm_Notas_Faturamento.ed_Status.Text = 2 Or frm_Notas_Faturamento.ed_Status.Text = 99 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If
            ' A total of zero or less stops here. A text that cannot convert to a number raises an
            ' exception, which the Catch sends to Trata_Erros.
            If ed_VlTotal.Text <= 0 Then
                MsgBox("Documento sem Valor.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Items are read back from the database, not from the grid, so pending edits are saved
            ' first. If Gravar leaves any error flagged on the ErrorProvider, focus moves to that
            ' control and nothing is repriced.
            Gravar()
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()

            ' A client-side cursor lets ADO report the real RecordCount that the loop guard below
            ' relies on.
            Dim Tb As New ADODB.Recordset
            With Tb
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' A non-numeric document number throws here, before any SQL runs.
            Dim Lancamento As Long = Long.Parse(ed_Lancamento.Text)
            Dim SSQL As String = "SELECT CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_CME " & _
                                 "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                 "WHERE CD_LANCAMENTO = " & Lancamento
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Tb, SSQL)

            SSQL = ""
            If Tb.RecordCount > 0 Then
                With Tb
                    Do While Not .EOF
                        ' The order of the three statements per item matters. The unit price is
                        ' written first, and VL_TOTAL is then computed in the database from that
                        ' new value, so the tax procedure sees both. The comma-to-dot Replace
                        ' gives SQL a dot decimal separator. For example, 12,5 becomes 12.5, and
                        ' with NR_QUANTIDADE 4 the item's VL_TOTAL becomes 50.
                        CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_UNITARIO = " & Replace(Funcoes.Busca_Valor_Venda_Cad_Produto(.Fields("CD_MATERIAL").Value), ",", ".") & " WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                        CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                        CnBanco.Execute(" SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO " & Lancamento & " , " & .Fields("CD_ITEM").Value & ", " & .Fields("CD_CME").Value & ", " & .Fields("CD_MATERIAL").Value)
                        .MoveNext()
                    Loop
                    ' Called once, after the loop, and only when the query returned at least one
                    ' item.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Lancamento), "TBL_NOTAS_FATURAMENTO_ITENS")
                End With
            End If
            ' Runs whether or not any row was found, so the recordset is closed on both paths.
            Tb.Close()
            Tb = Nothing

            ' The document-level procedures run after every item has been updated, and they run
            ' even when the document had no items.
            CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & Lancamento)
            CnBanco.Execute("SP_CALCULA_VOLUMES_NOTAS_FATURAMENTO " & Lancamento & " , " & Codigo_Empresa)

            ' Localizar repositions on the item that was being viewed. When the item box holds no
            ' number, it falls back to item 1.
            If IsNumeric(ed_Item.Text) Then
                Codigo_Pesquisado = ed_Item.Text
            Else
                Codigo_Pesquisado = 1
            End If
            Localizar()
            Carrega_Totais_Itens()
        Catch ex As Exception
            ' Any exception lands here, including conversion errors. UPDATE statements that
            ' already ran before the exception are not undone by this routine.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the routine above, with three differences. The price comes from VL_VENDA_DOIS,
    ''' read through SEL_NOTAS_FATURAMENTO_ITENS_PESQUISA. The user must confirm, and items without
    ''' a positive VL_VENDA_DOIS are left as they are.
    ''' </summary>
    Private Sub Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_VendaDois_Cad_Produto()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            Application.DoEvents()
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
            If frm_Notas_Faturamento.ed_Status.Text = 2 Or frm_Notas_Faturamento.ed_Status.Text = 99 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If
            If ed_VlTotal.Text <= 0 Then
                MsgBox("Documento sem Valor.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' vbDefaultButton2 makes No the default answer, so pressing Enter cancels before
            ' anything is saved.
            If (MsgBox("Confirma Atualizar Valor Unitário?", vbQuestion + vbDefaultButton2 + vbYesNo, My.Application.Info.Title)) = vbNo Then Exit Sub
            Gravar()
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            Application.DoEvents()

            Dim Tb As New ADODB.Recordset
            With Tb
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Lancamento As Long = Long.Parse(ed_Lancamento.Text)
            Dim SSQL As String = "SELECT CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_CME, VL_VENDA_DOIS " & _
                                 "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS_PESQUISA " & _
                                 "WHERE CD_LANCAMENTO = " & Lancamento
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Tb, SSQL)

            SSQL = ""
            If Tb.RecordCount > 0 Then
                With Tb
                    Do While Not .EOF
                        ' A null VL_VENDA_DOIS is treated like zero, so that item keeps its price.
                        If Not IsDBNull(.Fields("VL_VENDA_DOIS").Value) AndAlso CDbl(.Fields("VL_VENDA_DOIS").Value) > 0 Then
                            ' CDbl then CStr formats the number with the current culture, which
                            ' may use a comma. The Replace turns it into the dot SQL expects.
                            CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_UNITARIO = " & Replace(CStr(CDbl(.Fields("VL_VENDA_DOIS").Value)), ",", ".") & " WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                            CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & .Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                            ' Taxes are recalculated only for items whose price was changed in
                            ' this pass.
                            CnBanco.Execute(" SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO " & Lancamento & " , " & .Fields("CD_ITEM").Value & ", " & .Fields("CD_CME").Value & ", " & .Fields("CD_MATERIAL").Value)
                        End If
                        .MoveNext()
                    Loop
                    ' Runs whenever the query returned rows, even if every item was skipped
                    ' because VL_VENDA_DOIS was null or not positive.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Lancamento), "TBL_NOTAS_FATURAMENTO_ITENS")
                End With
            End If
            Tb.Close()
            Tb = Nothing

            CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & Lancamento)
            CnBanco.Execute("SP_CALCULA_VOLUMES_NOTAS_FATURAMENTO " & Lancamento & " , " & Codigo_Empresa)

            ' Shown only on the success path. An exception before this point goes to the Catch
            ' instead.
            MsgBox("DADOS DOS PRODUTOS ATUALIZADOS DE ACORDO COM VALORES ATUAIS DE VENDA!", vbInformation, My.Application.Info.Title)

            If IsNumeric(ed_Item.Text) Then
                Codigo_Pesquisado = ed_Item.Text
            Else
                Codigo_Pesquisado = 1
            End If
            Localizar()
            Carrega_Totais_Itens()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' ADO State 1 means open, so only open recordsets are closed. Each reference is cleared either
    ''' way, and Libera_Form runs last.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Itens_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbNotaFaturamentoItens.State = 1 Then TbNotaFaturamentoItens.Close()
            TbNotaFaturamentoItens = Nothing
            If TbNotaFaturamento_Total.State = 1 Then TbNotaFaturamento_Total.Close()
            TbNotaFaturamento_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            Libera_Form(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Each shortcut is compared against a Cd_ key code and fires only without Shift. Setting
    ''' Handled to False lets the key continue on to the focused control.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Itens_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                Novo()
                If txt_Produto.Enabled Then txt_Produto.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                Gravar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then
                e.Handled = False
                Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then
                e.Handled = False
                Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                ' On cancel, focus moves to the product box before Cancelar runs. On new, it moves
                ' after Novo runs.
                If txt_Produto.Enabled Then txt_Produto.Focus()
                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Passes the table name and the SEL_ view name for this form's data.
                Informacao_Tabelas(Me, "TBL_NOTAS_FATURAMENTO_ITENS", "SEL_NOTAS_FATURAMENTO_ITENS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub frm_Notas_Faturamento_Itens_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' The order of setup steps matters. Both shared recordsets are bound to CnBanco with client
    ''' cursors before Novo, Carrega_Dados_Cabecalho or Localizar can use them.
    ''' </summary>
    Private Sub frm_Notas_Faturamento_Itens_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Get_Permissao_Usuario(TbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)
            Alinha_Header()
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)
            With TbNotaFaturamentoItens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With TbNotaFaturamento_Total
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            st_Status.Text = "Aguarde... Buscando UF Entidade."
            Application.DoEvents()
            ' The client's UF is read from SEL_CLIENTES using the client code on the parent form.
            ' An empty or non-numeric code throws, and the rest of the setup is skipped.
            Ds_UF_Entidade = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_UF", "SEL_CLIENTES", "CD_ENTIDADE = " & Long.Parse(frm_Notas_Faturamento.txt_Cliente.Text))
            Carrega_Configuracoes_Filial()
            Carrega_Configuracoes_Empresa()
            Carrega_Configuracoes_Usuario()
            X_Preco_Venda_Custo_Medio = Get_Vender_Preco_Custo_Medio_Entidade(frm_Notas_Faturamento.txt_Cliente.Text)

            Dim DsConfiguracoesPadraoSistema As New DataSet
            DsConfiguracoesPadraoSistema = Get_Configuracoes_Padrao_Sistema()
            ' The X_ settings are assigned only when the dataset has a table with at least one
            ' row. Otherwise they keep whatever value they held before.
            If DsConfiguracoesPadraoSistema.Tables.Count > 0 Then
                If DsConfiguracoesPadraoSistema.Tables(0).Rows.Count > 0 Then
                    X_Cod_Identificacao_OBS = DsConfiguracoesPadraoSistema.Tables(0).Rows(0).Item("X_IDENTIFICACAO_MATERIAL_OBS").ToString
                    X_Pesquisa_Cod_Identificacao_Vinculado = DsConfiguracoesPadraoSistema.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If

            Dim DsConfiguracoesFaturamento As New DataSet
            DsConfiguracoesFaturamento = Get_Configuracoes_Faturamento()
            If DsConfiguracoesFaturamento.Tables.Count > 0 Then
                If DsConfiguracoesFaturamento.Tables(0).Rows.Count > 0 Then
                    X_Exibir_Dados_Estoque = DsConfiguracoesFaturamento.Tables(0).Rows(0).Item("X_EXIBIR_DADOS_ESTOQUE_ITEM_NF").ToString
                    X_Gerar_Observacao_Regra_Automatico = DsConfiguracoesFaturamento.Tables(0).Rows(0).Item("X_GERAR_OBSERVACAO_REGRA_AUTOMATICO").ToString
                    X_Permitir_Desconto_Condicao_Especial_Superior_Usuario = DsConfiguracoesFaturamento.Tables(0).Rows(0).Item("X_PERMITIR_DESCONTO_CONDICAO_ESPECIAL_SUPERIOR_USUARIO").ToString
                End If
            End If

            Novo()
            Carrega_Dados_Cabecalho()
            ' When the parent form's destination index is 1, the filial's UF replaces the client's
            ' UF. This happens after the header and configuration loads have run.
            Dim ENTRADA_SAIDA As Integer = 1
            If frm_Notas_Faturamento.cmb_Nr_Destino_Operacao.SelectedIndex = ENTRADA_SAIDA Then
                Ds_UF_Entidade = Ds_UF_Filial
            End If
            Carrega_Totais_Itens()

            WindowState = FormWindowState.Maximized
            ' When the form is opened from a register with a positive code, it jumps to that item
            ' and skips the status lock below.
            If frm_Nome = "CHAMOU_CADASTRO" AndAlso Codigo_Pesquisado > 0 Then
                Localizar()
                Exit Sub
            End If
            ' For statuses 2, 99 and 4, the three update buttons are disabled and item 1 is shown.
            If frm_Notas_Faturamento.ed_Status.Text = 2 Or frm_Notas_Faturamento.ed_Status.Text = 99 Or frm_Notas_Faturamento.ed_Status.Text = 4 Then
                btn_Atualizar_Natureza_Estoque.Enabled = False
                btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Enabled = False
                btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Enabled = False
                Codigo_Pesquisado = 1
                Localizar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    Private Sub frm_Notas_Faturamento_Itens_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tab order is computed at Load, before Shown fills the controls.
        Dim tabOrderMgr As New nMivorio.TabOrder.TabOrderManager(Me)
        Dim mode As nMivorio.TabOrder.TabOrderManager.TabScheme
        'Set the tab schme to automatic...
        Try
            mode = nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst
            tabOrderMgr.SetTabOrder(mode)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub frm_Notas_Faturamento_Itens_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The save prompt and the error check run only for users whose permission row has
            ' X_Alterar set.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' A disabled edit button is taken as the unsaved-editing state. Cancel is the
                ' default answer, and choosing it keeps the form open.
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text + " não salvo." + vbCr + "Salvar Registro?", vbQuestion + vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)
                        Case vbCancel
                            e.Cancel = True
                            Exit Sub
                        Case vbYes
                            Gravar()
                        Case vbNo
                            ' Choosing No clears flagged errors so the check below lets the form
                            ' close. The form is disposed explicitly only when the MDI parent is
                            ' closing.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Dispose()
                    End Select
                End If
                ' The check also runs when no prompt was shown, so errors left from Yes → Gravar
                ' keep the form open.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) 'Ao retornar TRUE não fecha.
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' disabled ones too, whose Validating would refill or refuse them): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Passes the hint text for the product box to ComFocus. LostFocus hands the same box to
    ''' SemFocus.
    ''' </summary>
    Private Sub txt_Produto_GotFocus(sender As Object, e As EventArgs) Handles txt_Produto.GotFocus
        ComFocus(txt_Produto, "Código do Produto.")
    End Sub
    Private Sub txt_Produto_LostFocus(sender As Object, e As EventArgs) Handles txt_Produto.LostFocus
        SemFocus(txt_Produto)
    End Sub

End Class
