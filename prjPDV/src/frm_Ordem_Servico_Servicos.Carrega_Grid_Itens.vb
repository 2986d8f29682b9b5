' Loads, renumbers and formats the service items of the order whose number is in ed_Pedido, and
' turns form keys into order commands. ed_Pedido.Text feeds RetornarSqlPesquisaServicos, whose
' SELECT over SEL_ORDEM_SERVICO_SERVICOS Carrega_Grid_Itens fills through OleDb into
' dgv_Detalhamento, restoring the selection from Linha_Atual and iTopRow. Atualiza_Item renumbers
' CD_ITEM in TBL_ORDEM_SERVICO_SERVICOS through the shared ADODB connection CnBanco and then calls
' GravarMD5. The Shown handler must run Alinha_Header before any grid load, and it prepares the
' form-level recordsets that FormClosed later closes. KeyDown blocks save, edit, delete and cancel
' when the order already has a fiscal coupon or a printed DAV.
Imports System.Data.OleDb
Imports System.Text
Imports ADODB

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the item grid from the database on each call, then restores the earlier selection
    ''' and scroll position and colours cancelled rows.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            ' A new DataSet and BindingSource are made on each call, so the grid always binds to
            ' freshly read data and never to rows left from an earlier load.
            Dim Ds_Pesquisa As New DataSet,
                bs_GridItens As New BindingSource

            st_Status.Text = "Aguarde... Pesquisando Itens."

            ' Lets the status text repaint before the blocking Fill below holds the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Call Loading_Inicia()

            ' The adapter gets only the connection string, so it uses its own OleDb connection,
            ' separate from the ADODB CnBanco. Fill opens and closes that connection itself.
            Dim Da_Itens As New OleDbDataAdapter(RetornarSqlPesquisaServicos, CnBanco.ConnectionString)

            Da_Itens.Fill(Ds_Pesquisa, "SEL_ORDEM_SERVICO_SERVICOS")
            bs_GridItens.DataSource = Ds_Pesquisa
            ' DataMember must name the same table name that Fill used above, or the grid binds to
            ' nothing.
            bs_GridItens.DataMember = Ds_Pesquisa.Tables("SEL_ORDEM_SERVICO_SERVICOS").TableName

            dgv_Detalhamento.DataSource = bs_GridItens

            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."

            ElseIf dgv_Detalhamento.RowCount > 0 Then
                dgv_Detalhamento.ClearSelection()

                ' Linha_Atual must be a valid row index here. A value at or beyond RowCount makes
                ' Rows.Item throw, and the Catch reports it.
                If Linha_Atual >= 0 Then
                    dgv_Detalhamento.Rows.Item(0).Selected = False
                    dgv_Detalhamento.Rows.Item(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows.Item(Linha_Atual).Cells(0).Selected = True
                    ' iTopRow puts the scroll position back, so the reselected row appears where
                    ' it was before the reload. It must also be a valid row index.
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                End If
            End If

            If dgv_Detalhamento.RowCount > 0 Then
                For intCont As Integer = 0 To dgv_Detalhamento.RowCount - 1
                    ' "Cancelado" is the alias computed in RetornarSqlPesquisaServicos. For
                    ' example, X_CANCELADO = 1 gives "Sim" and the row turns IndianRed, while 0 or
                    ' NULL gives "Não" and the row stays White. The grid must define a column with
                    ' this name, because Alinha_Header turns off column generation.
                    If dgv_Detalhamento.Rows(intCont).Cells("Cancelado").Value = "Sim" Then
                        dgv_Detalhamento.Rows(intCont).DefaultCellStyle.BackColor = Color.IndianRed
                    Else
                        ' Every row gets an explicit colour, so a row's look depends only on its
                        ' current Cancelado value.
                        dgv_Detalhamento.Rows(intCont).DefaultCellStyle.BackColor = Color.White
                    End If
                Next
            End If

            Call Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors go to Trata_Erros together with the method name, so the loading status is not
            ' reset to "Pronto." on failure.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid query for one order, sorted by item number so the grid order matches
    ''' CD_ITEM.
    ''' </summary>
    Private Function RetornarSqlPesquisaServicos() As String
        Dim Sql_Monta As New StringBuilder

        Sql_Monta.AppendLine("SELECT *, ")
        ' IIF falls to the 'Não' branch for any value but 1, NULL included, because a NULL
        ' comparison is not true.
        Sql_Monta.AppendLine("       IIF(X_CANCELADO = 1, 'Sim', 'Não') AS Cancelado ")
        Sql_Monta.AppendLine("FROM   DBO.SEL_ORDEM_SERVICO_SERVICOS ")
        ' CLng turns the order text into a whole number before it enters the SQL. For example,
        ' "0042" becomes "WHERE CD_ORDEM = 42". Non-numeric text makes CLng throw, and the
        ' caller's Catch handles it.
        Sql_Monta.AppendLine(String.Format("WHERE  CD_ORDEM = {0} ", CLng(ed_Pedido.Text)))
        Sql_Monta.AppendLine("ORDER  BY CD_ITEM ")

        Return Sql_Monta.ToString
    End Function

    ''' <summary>
    ''' Renumbers the order's items as 1, 2, 3… in their current CD_ITEM order. For example, items
    ''' 1, 3, 4 become 1, 2, 3.
    ''' </summary>
    Private Sub Atualiza_Item()
        Dim TbItens As New ADODB.Recordset, Sql_Item As String
        Try
            With TbItens
                .ActiveConnection = CnBanco
                ' A client-side cursor keeps a static copy of the rows, so RecordCount is exact
                ' and the loop still sees the old CD_ITEM values while the UPDATEs below change
                ' the table.
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql_Item = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE (CD_ORDEM = " & CStr(CLng(ed_Pedido.Text)) & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbItens, Sql_Item)

                Sql_Item = String.Empty

                ' An order with no items skips the loop but still reaches Close and GravarMD5.
                If .RecordCount > 0 Then
                    Dim intCont As Integer = 1

                    .MoveFirst()
                    Do While Not .EOF

                        ' Each UPDATE finds its row by the old number from the snapshot. Rows are
                        ' visited in ascending order and items start at 1 or higher, so the new
                        ' number never exceeds the old one, and no UPDATE lands on a row that has
                        ' not been visited yet.
                        CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO_SERVICOS SET CD_ITEM = " & CStr(intCont) & " WHERE (CD_ORDEM = " & CStr(CLng(ed_Pedido.Text)) & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")

                        intCont = intCont + 1

                        .MoveNext()
                    Loop
                End If

                .Close()

                TbItens = Nothing

                ' Runs only after all UPDATEs, so it covers the final numbering of every row of
                ' this order.
                Call GravarMD5(String.Format("CD_ORDEM = {0}", CLng(ed_Pedido.Text)), "TBL_ORDEM_SERVICO_SERVICOS", "")
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            ' State 1 is the ADO open state. The recordset is closed only if Abrir_RecordSet
            ' managed to open it before the error.
            If TbItens IsNot Nothing AndAlso TbItens.State = 1 Then
                TbItens.Close()
            End If
            TbItens = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sets header alignment for the listed columns: codes centred, descriptions left, quantities
    ''' and values right. Each named column must already exist in the grid, or Columns() yields
    ''' Nothing and the access throws.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_SERVICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("CD_TECNICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("DS_TECNICO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Detalhamento.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_UNITARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Detalhamento.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Turning off auto-generation keeps the SELECT * binding in Carrega_Grid_Itens from
            ' adding a column for every returned field. Shown calls this method before any grid
            ' load so the flag is already set.
            dgv_Detalhamento.AutoGenerateColumns = False

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the three form-level ADODB recordsets only when they are open, then drops their
    ''' references before Libera_Form runs.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Servicos_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbOrdem_ServicoItens.State = 1 Then
                TbOrdem_ServicoItens.Close()
            End If
            TbOrdem_ServicoItens = Nothing

            If TbOrdem_Servico_Total.State = 1 Then
                TbOrdem_Servico_Total.Close()
            End If
            TbOrdem_Servico_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every branch acts only without Shift, since e.Shift = 0 means False. e.Handled stays False,
    ''' so the key keeps its normal processing.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Servicos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Dim Nr_Cupom_Fiscal As String = ""

            ' AndAlso stops the lookup when ed_Pedido is not numeric, so a new item can start on a
            ' blank order. Here only the fiscal print flag is checked.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) AndAlso Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & CStr(CLng(ed_Pedido.Text)), "", "", False) Then
                    MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                Else
                    Call Novo(0)
                    If txt_Servico.Enabled = True Then
                        txt_Servico.Focus()
                    End If
                End If

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    ' Save, edit, delete and cancel all run the same three checks in this order: a
                    ' linked coupon in TBL_PDV, the fiscal print flag, then the non-fiscal print
                    ' flag. The first one that matches stops the command. A non-numeric order
                    ' number skips all three and goes straight to the action.
                    Nr_Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    ' A numeric result means a coupon row points to this order. An empty or
                    ' non-numeric result counts as no coupon.
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine & _
                               "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        ' When a coupon exists, the order is reloaded through Localizar with
                        ' Codigo_Pesquisado, so the form shows the stored data instead of the
                        ' pending edit.
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = CLng(ed_Pedido.Text)
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        ' The status is written on the main form, and DoEvents lets it repaint
                        ' before the database lookup blocks.
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Gravar(0)

            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    Nr_Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine & _
                               "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = CLng(ed_Pedido.Text)
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    Nr_Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine & _
                               "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = CLng(ed_Pedido.Text)
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False

                ' Focus moves before the checks, so it moves even when the cancel is then blocked.
                If txt_Servico.Enabled = True Then
                    txt_Servico.Focus()
                End If

                If IsNumeric(ed_Pedido.Text) Then
                    Nr_Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Nr_Cupom_Fiscal) Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine & _
                               "Cupom Fiscal Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = CLng(ed_Pedido.Text)
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                        System.Windows.Forms.Application.DoEvents()
                        If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) Then
                            MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Exit Sub
                        End If
                    End If
                End If

                Call Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False

                ' Passes both the base table and the view that feed this grid.
                Call Informacao_Tabelas(Me, "TBL_ORDEM_SERVICO_SERVICOS", "SEL_ORDEM_SERVICO_SERVICOS")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False

                ' Closing the form raises FormClosed, which releases the recordsets.
                Me.Close()

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Ordem_Servico_Servicos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form goes to Enter_Tab with this form and the event
            ' arguments.
            Call Enter_Tab(Me, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form the first time it is shown. The order of steps matters: permissions, menu,
    ''' grid headers, images and settings come first, then the recordset connections, then the new
    ''' item, configuration, header and totals, and last the caller-specific loading.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Servicos_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Call Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)

            ' Must run before Novo, Localizar or any grid load, so AutoGenerateColumns is already
            ' False when data is bound.
            Call Alinha_Header()

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            ' Both recordsets get the shared connection and a client cursor here, before any call
            ' below runs.
            With TbOrdem_ServicoItens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With TbOrdem_Servico_Total
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Call Carrega_Configuracoes_Filial()

            ' The caller name is read once and then cleared from the shared Variaveis, so no form
            ' opened later sees a stale value.
            frm_Chamou_Item = Variaveis.frm_Chamou
            Variaveis.frm_Chamou = String.Empty

            Call Novo(0)

            ' Only the first row of the first table is read. If the configuration comes back
            ' empty, X_Usa_Dados_Adicionais and Ds_Regra_OS keep their earlier values.
            Dim Reader_Config As DataSet = Get_Configuracoes_Programa(Me)
            If Reader_Config.Tables.Count > 0 Then
                If Reader_Config.Tables(0).Rows.Count > 0 Then
                    X_Usa_Dados_Adicionais = CBool(Reader_Config.Tables(0).Rows(0).Item("X_UTILIZA_DADOS_ADICIONAIS").ToString)
                    Ds_Regra_OS = Reader_Config.Tables(0).Rows(0).Item("DS_REGRA_OBS").ToString
                End If
            End If

            ' With additional data turned off, its button is disabled. Nothing here enables it
            ' again when the setting is on.
            If X_Usa_Dados_Adicionais = False Then
                btn_Detalhamento_Informacao_Adicional.Enabled = False
            End If

            Call Carrega_Dados_Cabecalho()

            Call Carrega_Totais_Itens()

            ' Only a call from frm_Ordem_Servico reads that form's vehicle, status and seller
            ' fields. The simplified caller adds no extra steps.
            If frm_Chamou_Item = "frm_Ordem_Servico" Then ' Veio da tela de Ordem de Serviço

                If IsNumeric(frm_Ordem_Servico.txt_Veiculo.Text) Then
                    Nr_Tipo_Horimetro = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_TIPO_HORIMETRO", "TBL_ENTIDADES_VEICULOS", "CD_VEICULO = " & frm_Ordem_Servico.txt_Veiculo.Text, "", "", False)
                End If

                ' A status of 2 marks an order being created. In that case Localizar runs with
                ' Codigo_Pesquisado = 1.
                If frm_Ordem_Servico.ed_Status.Text = 2 Then ' Inclusão
                    Codigo_Pesquisado = 1
                    Call Localizar()
                End If

                If IsNumeric(frm_Ordem_Servico.txt_Vendedor.Text) Then
                    ' The commission is looked up only for an entity flagged X_VENDEDOR = 1, and
                    ' only when the seller field is numeric.
                    Pr_Comissao_Vendedor = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "PR_COMISSAO_SERV", "TBL_ENTIDADES", "CD_ENTIDADE = " & frm_Ordem_Servico.txt_Vendedor.Text & " AND X_VENDEDOR = 1", "", "", False)
                End If

                If Pr_Comissao_Vendedor > "0,00" Then
                    txt_PrComissao.Text = Pr_Comissao_Vendedor
                End If

            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then ' Veio da tela simplificada de Ordem de Serviço

            End If

            ' The window is maximised after all loading, so the grid and controls take their final
            ' size once the data is in place.
            WindowState = FormWindowState.Maximized

            Select Case frm_Nome
                ' Reopens the last record only when a positive Codigo_Pesquisado was set before
                ' this form opened.
                Case "CHAMOU_CADASTRO" ' veio do cadastro - abre o último cadastro inserido ou alterado

                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                    End If

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Ordem_Servico_Servicos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The tab order manager is bound to this form. SetTabOrder runs on Load, before Shown, and
        ' uses the ColumnsFirst scheme.
        Dim oTabOrderManager As New nMivorio.TabOrder.TabOrderManager(Me)
        Try
            oTabOrderManager.SetTabOrder(nMivorio.TabOrder.TabOrderManager.TabScheme.ColumnsFirst)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
