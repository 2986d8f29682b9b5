' Event handlers for the service-items screen of an estimate, driven mostly by function keys.
' Shown gives the shared ADO recordsets their connection and client cursor, loads permissions,
' header data and totals, then opens a blank item or loads one through Localizar. KeyDown sends
' each shortcut to Novo, Gravar, Alterar, Excluir or Cancelar, but first checks TBL_PDV and
' TBL_ORCAMENTOS for a linked fiscal coupon or a printed DAV. FormClosing may offer to save, and
' FormClosed releases the recordsets, so Shown must run before any key action or close.
' Codigo_Pesquisado and the frm_Orcamentos fields are state shared with the parent estimate form.
Imports ADODB

Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

#Region "Form"
    ''' <summary>
    ''' Each recordset is closed only when its State is 1 (adStateOpen), because closing a recordset
    ''' that is not open raises an error. Setting the references to Nothing means this form instance
    ''' cannot use them again after closing.
    ''' </summary>
    Private Sub frm_Orcamentos_Servicos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If TbOrcamentoServicos.State = 1 Then TbOrcamentoServicos.Close()
            TbOrcamentoServicos = Nothing
            If TbOrcamento_Total.State = 1 Then TbOrcamento_Total.Close()
            TbOrcamento_Total = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            ' Runs only when the parent estimate form shows a numeric code, so a blank or unsaved
            ' estimate header writes no log entry.
            If IsNumeric(frm_Orcamentos.lbl_Cod.Text) Then MD5_Orcamento_Itens_LOG(frm_Orcamentos.lbl_Cod.Text, "")

            Libera_Form(Me)
        Catch ex As Exception
            ' The reflected method name is added to the message, so the error report shows which
            ' event failed.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each branch accepts its key only when Shift is not held, then returns with Exit Sub, so one
    ''' key press runs at most one action. Save, edit, delete and cancel share the same guard chain:
    ''' a linked fiscal coupon, then the ECF print flag, then the non-fiscal print flag.
    ''' </summary>
    Private Sub frm_Orcamentos_Servicos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Dim Codigo As String = ""
            If e.KeyCode = Cd_Novo And e.Shift = False Then
                e.Handled = False
                ' New is blocked only by the ECF print flag. A linked coupon or a non-fiscal print
                ' does not stop a new blank item.
                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                    MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
                Novo(0)
                If txt_Servico.Enabled = True Then
                    txt_Servico.Focus()
                End If
                Exit Sub
            End If

            If e.KeyCode = Cd_Salvar And e.Shift = False Then
                e.Handled = False
                ' The coupon and print checks run only when lbl_ID is numeric, that is, when an
                ' existing item is loaded on screen.
                If IsNumeric(lbl_ID.Text) Then
                    ' Val reads the leading digits of the estimate field, so "12a" becomes CD_DAV
                    ' = 12 and a blank field becomes CD_DAV = 0. A numeric NR_CUPOM_FISCAL
                    ' returned here means the estimate already went to a fiscal sale.
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Val(ed_Orcamento.Text), "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo,
                               MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_ID.Text) Then
                            ' Codigo_Pesquisado is the input Localizar reads, so setting it to the
                            ' current ID reloads the item from the database instead of saving.
                            Codigo_Pesquisado = CLng(lbl_ID.Text)
                            Localizar()
                        End If
                        Exit Sub
                    End If

                    ' The status text is set and DoEvents is called so the label repaints before
                    ' the query blocks the UI thread.
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    ' A non-fiscal print also blocks the save, although its message does not say
                    ' "Impossível Alterar".
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                ' The ECF check is repeated outside the IsNumeric block so a new item (lbl_ID not
                ' numeric) still cannot be saved into a DAV that was already printed.
                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                    MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
                Gravar(0)
                Exit Sub
            End If

            ' AndAlso gives the same result as And here, since both operands are plain Booleans.
            ' Unlike save, edit has no ECF check when no item is loaded.
            If e.KeyCode = Cd_Editar AndAlso e.Shift = False Then
                e.Handled = False
                If IsNumeric(lbl_ID.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Val(ed_Orcamento.Text), "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo,
                               MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_ID.Text) Then
                            Codigo_Pesquisado = CLng(lbl_ID.Text)
                            Localizar()
                        End If
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                Alterar()
                Exit Sub
            End If

            ' Delete uses the same guards as edit. Its messages still say "Alterar".
            If e.KeyCode = Cd_Excluir And e.Shift = False Then
                e.Handled = False
                If IsNumeric(lbl_ID.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Val(ed_Orcamento.Text), "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo,
                               MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_ID.Text) Then
                            Codigo_Pesquisado = CLng(lbl_ID.Text)
                            Localizar()
                        End If
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                Excluir()
                Exit Sub
            End If

            ' Cancel is guarded the same way, and focus moves to txt_Servico before Cancelar runs.
            If e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                If IsNumeric(lbl_ID.Text) Then
                    Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Val(ed_Orcamento.Text), "", "", False)
                    If IsNumeric(Codigo) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Codigo,
                               MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_ID.Text) Then
                            Codigo_Pesquisado = CLng(lbl_ID.Text)
                            Localizar()
                        End If
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                    frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                    Application.DoEvents()
                    If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                        MsgBox("DAV Já Impresso Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If
                If txt_Servico.Enabled = True Then
                    txt_Servico.Focus()
                End If
                Cancelar()
                Exit Sub
            End If


            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Passes the table name and the SEL_ view name for this screen. No print or coupon
                ' guard applies.
                Informacao_Tabelas(Me, "TBL_ORCAMENTOS_SERVICOS", "SEL_ORCAMENTOS_SERVICOS")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                ' Closing here goes through FormClosing, so the unsaved-record prompt still
                ' appears.
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Servicos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to the shared Enter_Tab helper.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Servicos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            ' Permissions are loaded first, because FormClosing later reads X_Alterar from
            ' TbPermissoes.
            Get_Permissao_Usuario(TbPermissoes, Me)
            Dicas_BarraMenu(Me, bar_Menu)
            Alinha_Header()
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Carrega_Configuracoes_Filial()
            Cria_TxtFoco(Me)

            Dim Ds_Configuracao_Usuario As New DataSet
            ' X_Bloquear_Janela_Orcamento changes only when the user-configuration query returns
            ' at least one table with a row. Otherwise it keeps its earlier value.
            Ds_Configuracao_Usuario = Get_Configuracoes_Usuario()

            If Ds_Configuracao_Usuario.Tables.Count > 0 Then
                If Ds_Configuracao_Usuario.Tables(0).Rows.Count > 0 Then
                    X_Bloquear_Janela_Orcamento = Ds_Configuracao_Usuario.Tables(0).Rows(0)("X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE").ToString
                End If
            End If

            ' Both recordsets get the shared connection and a client-side cursor before Novo and
            ' the load routines below use them.
            TbOrcamentoServicos.ActiveConnection = CnBanco
            TbOrcamentoServicos.CursorLocation = CursorLocationEnum.adUseClient

            TbOrcamento_Total.ActiveConnection = CnBanco
            TbOrcamento_Total.CursorLocation = CursorLocationEnum.adUseClient

            Novo(0)
            Carrega_Dados_Cabecalho()
            Carrega_Totais_Itens()

            ' Uses the parent form's payment-method text, so the index reflects the estimate
            ' header and not this screen.
            Get_Indice_FrPagto(Me, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                           frm_Orcamentos.txt_FrPagto.Text)

            Me.WindowState = FormWindowState.Maximized
            ' When opened from a cadastro with a positive Codigo_Pesquisado, the item loads and
            ' the handler returns early, which skips the status and print-lock steps below.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                        Exit Sub
                    End If
            End Select

            ' ed_Status.Text is compared with numbers, so VB converts the text; non-numeric text
            ' throws and ends in the Catch block. For status 2 or 4, item 1 is loaded.
            If frm_Orcamentos.ed_Status.Text = 2 Or frm_Orcamentos.ed_Status.Text = 4 Then
                Codigo_Pesquisado = 1
                Localizar()
            End If

            ' A DAV printed by ECF disables the main panel. Keyboard actions still go through the
            ' KeyDown guards.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Val(ed_Orcamento.Text), "", "", False) Then
                pnl_Principal.Enabled = False
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Servicos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tab order is computed from control positions with the AcrossFirst scheme, replacing the
        ' designer's order.
        Dim tabOrderMgr As New nMivorio.TabOrder.TabOrderManager(Me)
        Dim schemes As nMivorio.TabOrder.TabOrderManager.TabScheme
        Try
            schemes = nMivorio.TabOrder.TabOrderManager.TabScheme.AcrossFirst
            tabOrderMgr.SetTabOrder(schemes)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The save prompt appears only for users with X_Alterar set, and only when btn_Editar is
    ''' disabled, which this screen treats as an edit in progress.
    ''' </summary>
    Private Sub frm_Orcamentos_Servicos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If btn_Editar.Enabled = False Then
                    ' DefaultButton3 makes Cancel the default, so pressing Enter keeps the form
                    ' open.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?",
                                       CType(MsgBoxStyle.DefaultButton3 + MsgBoxStyle.YesNoCancel +
                                   MsgBoxStyle.Question, MsgBoxStyle), My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            ' After Gravar, the ErrorProvider check below still runs, so
                            ' validation errors raised while saving can keep the form open.
                            Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            ' On "No", errors are cleared first so the check below lets the close
                            ' go on. The form is disposed explicitly only when the MDI parent is
                            ' closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                MyBase.Dispose()
                            End If
                    End Select
                End If
                ' e.Cancel takes whatever Verifica_ErrorProvider returns. This runs for every user
                ' with X_Alterar, even when no edit is pending.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Eventos"
    Private Sub txt_Servico_GotFocus(sender As Object, e As EventArgs) Handles txt_Servico.GotFocus
        ' Shows the field's hint text when it gains focus. SemFocus below is its counterpart on
        ' leaving.
        ComFocus(txt_Servico, "Código do Serviço.", 0)
    End Sub

    Private Sub txt_Servico_LostFocus(sender As Object, e As EventArgs) Handles txt_Servico.LostFocus
        SemFocus(txt_Servico, 1)
    End Sub

    Private Sub txt_Servico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Servico.KeyPress
        ' Each typed character is replaced by the character whose code Numeros returns for it,
        ' filtering what the service-code box accepts.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
#End Region

End Class
