' Loads, shows and guards the equipment items of one service order, keyed by the order number
' typed in ed_Pedido. On Load the form configures the shared recordsets against CnBanco, reads the
' user's permissions into TbPermissoes, starts a new record and may locate one. On Shown it aligns
' the grid headers, loads the header data and calls Carrega_Totais_Itens, which refreshes the
' totals recordset, rebinds the grid and formats the quantity fields. Configured function keys
' drive the commands in KeyDown, and the toolbar buttons send those same keys so both paths run
' the same checks. Save, edit, delete and cancel are refused when a fiscal coupon or a printed
' flag is tied to the order, and FormClosed closes every recordset the form holds.
Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

#Region "Rotinas"
    ''' <summary>
    ''' Opens the totals recordset only once, when its Source is still empty, and requeries it on
    ''' every call. Because Requery reruns the SQL already stored in the recordset, the order code
    ''' captured on that first open is the one used by later calls. After that it rebuilds the grid
    ''' and reformats the fields, in that order, so the final status text comes from Formata_Campos.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()
        Try
            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Call Application.DoEvents()

            If TbOrdem_Servico_Total.Source = "" Then
                Dim StrSQL As String

                With TbOrdem_Servico_Total
                    ' A State of 1 is the ADO open state, so the recordset is closed before being
                    ' reopened with the new SQL.
                    If .State = 1 Then .Close()
                    StrSQL = "SELECT  CD_ITEM FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS " &
                             "WHERE (CD_ORDEM = " & Codigo_Ordem() & ")"
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name,
                                         Me.Name, TbOrdem_Servico_Total, StrSQL)
                    StrSQL = ""
                End With
            End If
            TbOrdem_Servico_Total.Requery()

            Call Carrega_Grid_Itens()

            Call Formata_Campos()
        Catch ex As Exception
            ' Errors are reported through Trata_Erros together with the failing method's name and
            ' are not rethrown, so the caller carries on.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces non-numeric text with 0 before formatting, so the Format and CDbl calls never see
    ''' text they cannot convert.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Call Application.DoEvents()

            If Not IsNumeric(txt_Quilometragem.Text) Then
                txt_Quilometragem.Text = 0
            End If
            ' "Standard" formats with thousands separators and two decimals in the current
            ' culture; for example 1234.5 becomes 1,234.50 under en-US.
            txt_Quilometragem.Text = Format(txt_Quilometragem.Text, "Standard")

            If Not IsNumeric(txt_Peso.Text) Then
                txt_Peso.Text = 0
            End If
            ' Forces three decimals for the weight; for example "2" becomes 2.000 and "1,5" under
            ' a comma-decimal culture becomes 1,500.
            txt_Peso.Text = FormatNumber(CDbl(txt_Peso.Text), 3)

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the item grid from scratch on each call, using a new DataSet and BindingSource
    ''' filled with every item of the order sorted by CD_ITEM.
    ''' </summary>
    Private Sub Carrega_Grid_Itens()
        Try
            Dim SdaTabela As OleDb.OleDbDataAdapter
            Dim StrSQL As String
            Dim DsGrid As New DataSet
            Dim BdGrid As New BindingSource

            ' The "?" is an OleDb positional placeholder, filled by the single parameter added
            ' below; OleDb binds by position, not by the parameter's name.
            StrSQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS " &
                     "WHERE (CD_ORDEM = ?) " &
                     "ORDER BY CD_ITEM"

            st_Status.Text = "Aguarde... Pesquisando Itens."
            Call Application.DoEvents()

            Call Loading_Inicia()

            ' When given a connection string, the adapter manages its own connection, and Fill
            ' opens and closes it, so CnBanco's ADO connection stays untouched.
            SdaTabela = New OleDb.OleDbDataAdapter(StrSQL, CnBanco.ConnectionString)
            SdaTabela.SelectCommand.Parameters.AddWithValue("CD_ORDEM", ed_Pedido.Text)
            SdaTabela.Fill(DsGrid, "TBL_ORDEM_SERVICO_EQUIPAMENTOS")
            BdGrid.DataSource = DsGrid
            BdGrid.DataMember = DsGrid.Tables("TBL_ORDEM_SERVICO_EQUIPAMENTOS").TableName
            dgv_Detalhamento.DataSource = BdGrid

            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                ' Restores the previous row selection and scroll position after rebinding.
                ' Linha_Atual and iTopRow must both be valid indexes in the reloaded rows,
                ' otherwise the exception goes to the Catch below.
                If Linha_Atual >= 0 Then
                    ' Binding selects the first row by default, so it is cleared before the
                    ' remembered row is selected.
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                    dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
                    dgv_Detalhamento.FirstDisplayedScrollingRowIndex = iTopRow
                End If
            End If

            Call Loading_Fim()

            StrSQL = ""

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers the order's items as 1, 2, 3... in their current CD_ITEM order; for example items
    ''' 2, 5 and 9 become 1, 2 and 3. Each UPDATE finds its row by the old CD_ITEM value read from
    ''' the recordset.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try
            Dim Tb As New ADODB.Recordset
            Dim StrSQL As String

            With Tb
                .ActiveConnection = CnBanco
                ' A client-side cursor keeps a local copy of the rows, so RecordCount is filled in
                ' and the loop is not affected by the UPDATEs run through CnBanco.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                StrSQL = "SELECT * FROM DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS WHERE (CD_ORDEM = " & Codigo_Ordem() & ") ORDER BY CD_ITEM"
                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name,
                                     Me.Name, Tb, StrSQL)
                StrSQL = ""

                ' The inner Finally closes the recordset even when an UPDATE throws; the error
                ' then reaches the outer Catch.
                Try
                If .RecordCount > 0 Then
                    Dim Cont As Int32 = 1

                    .MoveFirst()
                    While Not .EOF
                        CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS SET CD_ITEM = " & Cont & " WHERE (CD_ORDEM = " & Codigo_Ordem() & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        Cont += 1

                        .MoveNext()
                    End While
                End If
                Finally
                    If .State = 1 Then .Close()
                End Try
            End With
            Tb = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Parses with the invariant culture and NumberStyles.Integer, which allows surrounding spaces
    ''' and a leading sign; for example " 42 " gives 42. Empty or non-numeric text throws
    ''' FormatException, and values beyond Long throw OverflowException.
    ''' </summary>
    Private Function Codigo_Ordem() As Long
        Return Long.Parse(ed_Pedido.Text.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Both column names must exist in the grid's columns, because the name indexer returns Nothing
    ''' for an unknown name and the style access then throws. Shown calls this before
    ''' Carrega_Totais_Itens binds the grid, so turning off AutoGenerateColumns stops that binding
    ''' from adding columns.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns("CD_EQUIPAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#Region "Formulario"
    ''' <summary>
    ''' Closes each recordset the form holds when it is open, drops the references, and only then
    ''' releases the form through Libera_Form.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbOrdem_ServicoItens.State = 1 Then TbOrdem_ServicoItens.Close()
            TbOrdem_ServicoItens = Nothing
            If TbOrdem_Servico_Total.State = 1 Then TbOrdem_Servico_Total.Close()
            TbOrdem_Servico_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call Libera_Form(Me)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Every branch requires Shift to be up, and after its action it exits, so only the first
    ''' matching key acts. Save, edit, delete and cancel share a guard that runs only when ed_Pedido
    ''' is numeric; for a record with no number yet, the action runs without checks.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Dim Cupom As String = ""

            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False

                Call Novo(0)

                If txt_Equipamento.Enabled = True Then txt_Equipamento.Focus()
                Exit Sub
            End If
            If e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False

                ' First guard: a numeric NR_CUPOM_FISCAL in TBL_PDV for this order blocks the
                ' change, and the form then reloads the order by setting Codigo_Pesquisado and
                ' calling Localizar.
                If IsNumeric(ed_Pedido.Text) Then
                    Cupom = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Cupom) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                               "Cupom Fiscal Nr.: " & Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = ed_Pedido.Text

                            Call Localizar()
                        End If
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    ' Second and third guards: either printed flag on TBL_ORDEM_SERVICO being True
                    ' blocks the change, without reloading the order.
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                ' Reached only when every guard passed or ed_Pedido was not numeric.
                Call Gravar(0)

                Exit Sub
            End If
            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False

                Call Relatorio()

                Exit Sub
            End If
            ' Same three guards as save, applied before Alterar.
            If e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    Cupom = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Cupom) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                               "Cupom Fiscal Nr.: " & Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = ed_Pedido.Text

                            Call Localizar()
                        End If
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                Call Alterar()

                Exit Sub
            End If
            ' Same three guards, applied before Excluir; the messages still read as a change being
            ' refused.
            If e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    Cupom = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Cupom) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                               "Cupom Fiscal Nr.: " & Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = ed_Pedido.Text

                            Call Localizar()
                        End If
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                Call Excluir()

                Exit Sub
            End If
            ' Same three guards; the focus moves to txt_Equipamento before Cancelar runs.
            If e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False

                If IsNumeric(ed_Pedido.Text) Then
                    Cupom = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                    If IsNumeric(Cupom) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                               "Cupom Fiscal Nr.: " & Cupom, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(ed_Pedido.Text) Then
                            Codigo_Pesquisado = ed_Pedido.Text

                            Call Localizar()
                        End If
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                    Call Application.DoEvents()
                    If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & ed_Pedido.Text, "", "", False) = True Then
                        MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                If txt_Equipamento.Enabled = True Then txt_Equipamento.Focus()

                Call Cancelar()

                Exit Sub
            End If
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False

                ' Passes both the table name and the SEL name to the table-information routine.
                Call Informacao_Tabelas(Me, "TBL_ORDEM_SERVICO_EQUIPAMENTOS", "SEL_ORDEM_SERVICO_EQUIPAMENTOS")

                Exit Sub
            End If
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False

                ' Closing raises FormClosing, which may prompt the user to save or cancel the
                ' close, and then FormClosed.
                Call Close()

                Exit Sub
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Every key press on the form goes through Enter_Tab.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' When the form is opened with frm_Nome set to "CHAMOU_CADASTRO" and Codigo_Pesquisado greater
    ''' than zero, only Localizar runs. In that case header alignment, header loading, totals and
    ''' maximizing are all skipped.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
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

            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The tab-order manager is created outside the Try, so a failure in its constructor is not
    ''' handled here. The remaining steps run in order, and permissions are loaded into TbPermissoes
    ''' here because FormClosing reads them.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oTabMgr As New nMivorio.TabOrder.TabOrderManager(Me)

        Try
            Call oTabMgr.SetTabOrder(nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst)

            Call Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            ' Both recordsets get their connection and client cursor here, before anything opens
            ' them; Carrega_Totais_Itens depends on this setup when it first opens
            ' TbOrdem_Servico_Total.
            With TbOrdem_ServicoItens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With TbOrdem_Servico_Total
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Call Carrega_Configuracoes_Filial()

            Call Carrega_Dados_Cabecalho()

            Call Novo(0)

            ' Compares the other form's status text with 2 through implicit conversion; when it
            ' matches, Codigo_Pesquisado is set to 1 and that record is located right after Novo.
            If frm_Ordem_Servico.ed_Status.Text = 2 Then
                Codigo_Pesquisado = 1
                Call Localizar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The save prompt is shown only to users whose permission row has X_Alterar True, and a
    ''' disabled btn_Editar is taken as a pending edit. Yes saves, No clears the error provider (and
    ''' disposes the form when the MDI parent is closing), and Cancel keeps the form open.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Equipamentos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Text & " não salvo." & vbCr & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then MyBase.Dispose()
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If

                ' Overwrites e.Cancel with the error-provider check, so after Yes or No the form
                ' can still stay open while errors are pending.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Sends the key configured for Cd_Novo, wrapped in braces in SendKeys syntax (for example a
    ''' description F2 becomes "{F2}"), so the click follows the same KeyDown path as the shortcut.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Going through the Cd_Editar keystroke makes the coupon and printed-flag guards in KeyDown
    ''' apply to this button as well.
    ''' </summary>
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
End Class
