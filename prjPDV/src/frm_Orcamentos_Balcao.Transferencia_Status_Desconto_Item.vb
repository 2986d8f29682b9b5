' Handles the counter budget form's transfer-request buttons, the status advance and rollback,
' item discount entry and the unit-price refresh buttons, all as partial members of
' frm_Orcamentos_Balcao. The status buttons set Codigo_Pesquisado and call Localizar before
' checking the record. They then save it with Gravar(0) and reload it again when the status
' routine returns True. The discount value and percent boxes keep each other in step: a change in
' one recalculates the other from ed_VlTotal and is checked against the payment method's
' configured maximum. Nr_Indicador_Desconto records which box the user typed in. Codigo_Filtro
' turns text from the form into a numeric literal before it is joined into SQL filters.
Imports System.ComponentModel
Imports System.Windows.Forms.Application
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the transfer origin branch in two steps: it reads the company and branch of the budget
    ''' in lbl_Cod, then looks up CD_FILIAL_ORIGEM_TRANSFERENCIA in the budget settings for that
    ''' pair. It returns an empty string when the budget row is missing or when an error is passed
    ''' to Trata_Erros.
    ''' </summary>
    Private Function Buscar_Filial_Origem_Transferência() As String
        Dim xFilial_Origem As String = String.Empty

        Try
            Dim tb1 As New Recordset

            Dim cParam As String = String.Empty

            With tb1
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor lets RecordCount report the real row count; ADO can report
                ' -1 for server-side cursors.
                .CursorLocation = CursorLocationEnum.adUseClient
                ' State 1 is adStateOpen; closing first lets the recordset be reopened with the
                ' new query.
                If .State = 1 Then .Close()

                ' A non-numeric label turns into "CD_ORCAMENTO = NULL", which matches no row, so
                ' RecordCount is 0 and the empty result is returned.
                cParam = "SELECT CD_EMPRESA, CD_FILIAL FROM dbo.TBL_ORCAMENTOS WHERE CD_ORCAMENTO = " + Codigo_Filtro(lbl_Cod.Text)
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, tb1, cParam)
                cParam = String.Empty

                If .RecordCount > 0 Then
                    ' The filter joins the two field values taken from the recordset. For example,
                    ' company 1 and branch 3 give "CD_EMPRESA = 1 AND CD_FILIAL = 3".
                    xFilial_Origem =
                        Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_FILIAL_ORIGEM_TRANSFERENCIA", "TBL_CONFIGURACOES_ORCAMENTOS",
                            "CD_EMPRESA = " & tb1.Fields("CD_EMPRESA").Value & " AND CD_FILIAL = " & tb1.Fields("CD_FILIAL").Value, "", "", False)
                End If
                ' Closed inside the With block, so the recordset is released whether or not a row
                ' was found.
                If .State = 1 Then .Close()
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

        Return xFilial_Origem
    End Function
    ''' <summary>
    ''' Prepares text for use as a numeric SQL literal. "123" gives "123", and " 45 " gives "45"
    ''' because Long.TryParse accepts surrounding spaces. An empty string, "1.5" or "12a" give NULL.
    ''' Invariant culture keeps the digits free of culture-specific formatting.
    ''' </summary>
    Private Function Codigo_Filtro(ByVal Valor As String) As String
        Dim xCodigo As Long
        If Long.TryParse(Valor, xCodigo) Then
            Return xCodigo.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function
    ''' <summary>
    ''' The three transfer-request buttons differ only in the two flags passed to
    ''' Gerar_Solicitacao_Transferencia: (False, False) here, (True, False) for the Sem_Estoque
    ''' button and (True, True) for the Diferenca_Estoque button.
    ''' </summary>
    Private Sub btn_Solicitacao_Transferencia_Produtos_Sem_Estoque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Solicitacao_Transferencia_Produtos_Estoque.Click
        Call Gerar_Solicitacao_Transferencia(False, False)
    End Sub
    Private Sub btn_Solicitacao_Transferencia_Produtos_Sem_Estoque_Click_1(sender As Object, e As EventArgs) Handles btn_Solicitacao_Transferencia_Produtos_Sem_Estoque.Click
        Call Gerar_Solicitacao_Transferencia(True, False)
    End Sub
    Private Sub btn_Solicitacao_Transferencia_Produtos_Diferenca_Estoque_Click(sender As Object, e As EventArgs) Handles btn_Solicitacao_Transferencia_Produtos_Diferenca_Estoque.Click
        Call Gerar_Solicitacao_Transferencia(True, True)
    End Sub
    Private Sub btn_Atualiza_Status_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Atualiza_Status.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ' Save enabled while Edit is disabled is treated as a record being edited, and the
            ' user is offered a save before the status change. Declining still continues with the
            ' reload below.
            If btn_Salvar.Enabled Then
                If Not btn_Editar.Enabled Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            ' The checks below run on what Localizar loads for this budget code, not on the values
            ' on screen before the call.
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()
            ' The situation and client codes must both be numeric because they are passed through
            ' CLng further down.
            If Not IsNumeric(txt_Status_Situacao.Text) Then Exit Sub
            If Not IsNumeric(txt_Cliente.Text) Then Exit Sub
            ' An ed_Status of 2 is reported as finalized and 4 as cancelled; either one blocks the
            ' change.
            If CDbl(ed_Status.Text) = 2 Then
                Call MsgBox("ORÇAMENTO ATUAL ESTÁ FINALIZADO!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            ElseIf CDbl(ed_Status.Text) = 4 Then
                Call MsgBox("ORÇAMENTO ATUAL ESTÁ CANCELADO!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Situação de Finalização."
            ' DoEvents lets the status bar repaint before the lookup blocks the UI thread.
            DoEvents()

            Dim Status_Finalizadora As String
            ' The finalizing situation is the CD_STATUS with X_FINALIZACAO = 1. If the budget is
            ' already in it, the situation cannot move further.
            Status_Finalizadora =
                           Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_STATUS", "TBL_STATUS_ORDEM_SERVICO",
                                                      "X_FINALIZACAO = 1", "", "", False)
            If txt_Status_Situacao.Text = Status_Finalizadora Then
                Call MsgBox("Orçamento já Finalizado! Impossível Atualizar Situação.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' A user code of 0 skips the permission check. Any other user needs a row in
            ' TBL_USUARIOS_STATUS_SITUACOES for the current situation, and an empty lookup result
            ' is treated as no permission.
            If Not Codigo_Usuario = 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão de Situação do Usuário."
                DoEvents()
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_STATUS", "TBL_USUARIOS_STATUS_SITUACOES",
                                      "CD_CODUSUARIO = " + CStr(Codigo_Usuario) +
                                      " AND CD_STATUS = " + Codigo_Filtro(txt_Status_Situacao.Text),
                                      "", "", False) = "" Then
                    Call MsgBox("Usuário sem Permissão para Atualizar o Situação Atual!.", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' The record is saved here without asking, once every check has passed and before the
            ' status routine runs.
            Call Gravar(0)

            ' The client's name is looked up and passed along with the budget and situation codes.
            ' The form is reloaded only when Atualiza_Situacao_Orcamento returns True.
            If Atualiza_Situacao_Orcamento(Me, CLng(lbl_Cod.Text), CLng(txt_Status_Situacao.Text),
                                           Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_ENTIDADE", "TBL_ENTIDADES",
                                                              "CD_ENTIDADE = " + Codigo_Filtro(txt_Cliente.Text), "", "", False),
                                           Me.Name) Then
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Call Localizar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Rolls the situation back with the same guards as btn_Atualiza_Status but without offering a
    ''' save first. It still calls Gravar(0) before Voltar_Situacao_Orcamento and reloads when that
    ''' returns True.
    ''' </summary>
    Private Sub btn_Voltar_Status_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Voltar_Status.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()

            If Not IsNumeric(txt_Status_Situacao.Text) Then Exit Sub
            If Not IsNumeric(txt_Cliente.Text) Then Exit Sub
            If CDbl(ed_Status.Text) = 2 Then
                Call MsgBox("ORÇAMENTO ATUAL ESTÁ FINALIZADO!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            ElseIf CDbl(ed_Status.Text) = 4 Then
                Call MsgBox("ORÇAMENTO ATUAL ESTÁ CANCELADO!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Status de Finalização."
            DoEvents()

            Dim Status_Finalizadora As String
            Status_Finalizadora =
                           Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_STATUS", "TBL_STATUS_ORDEM_SERVICO",
                                                      "X_FINALIZACAO = 1", "", "", False)
            ' Rollback is also refused from the finalizing situation, so a finalized budget cannot
            ' be reopened from this button.
            If txt_Status_Situacao.Text = Status_Finalizadora Then
                Call MsgBox("Orçamento já Finalizado! Impossível Atualizar Situação.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Not Codigo_Usuario = 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão de Situações do Usuário."
                DoEvents()
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_STATUS", "TBL_USUARIOS_STATUS_SITUACOES",
                                      "CD_CODUSUARIO = " + CStr(Codigo_Usuario) +
                                      " AND CD_STATUS = " + Codigo_Filtro(txt_Status_Situacao.Text),
                                      "", "", False) = "" Then
                    Call MsgBox("Usuário sem Permissão para Atualizar a Situação Atual!.", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            Call Gravar(0)

            If Voltar_Situacao_Orcamento(CLng(lbl_Cod.Text), CLng(txt_Status_Situacao.Text),
                                         Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_ENTIDADE", "TBL_ENTIDADES",
                                                            "CD_ENTIDADE = " + Codigo_Filtro(txt_Cliente.Text), "", "", False),
                                         Me.Name) Then
                Codigo_Pesquisado = CLng(lbl_Cod.Text)
                Call Localizar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlDesconto_Item_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_VlDesconto_Item.GotFocus
        Call ComFocus(txt_VlDesconto_Item, "Valor do Desconto.", 0)
    End Sub
    Private Sub txt_VlDesconto_Item_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_VlDesconto_Item.LostFocus
        Call SemFocus(txt_VlDesconto_Item, 1)
    End Sub
    ''' <summary>
    ''' Shared by the item discount value box and both surcharge boxes. NumerosD receives the key
    ''' code and the text of the focused control, and returns the character that is kept.
    ''' </summary>
    Private Sub txt_VlDesconto_Item_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_VlDesconto_Item.KeyPress, txtPercentualAcrescimo.KeyPress, txtValorAcrescimo.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    ''' <summary>
    ''' Runs only when the text differs from txt_DescCampo and a numeric payment method is set;
    ''' otherwise the typed value is left as it is.
    ''' </summary>
    Private Sub txt_VlDesconto_Item_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_VlDesconto_Item.Validating
        If txt_VlDesconto_Item.Text <> txt_DescCampo Then
            If IsNumeric(txt_FrPagto.Text) Then
                Call Formata_Campos()

                ' Promotional products cannot take a discount, so both boxes are zeroed and the
                ' checks below run on zero.
                If X_Produto_Promocao = True Then
                    txt_PrDesconto_Item.Text = 0
                    txt_VlDesconto_Item.Text = 0
                    Call Formata_Campos()
                End If

                ' The value may not exceed the item total in ed_VlTotal. For example, 250 against
                ' a 200 total resets both boxes and puts focus back on the value box.
                If CDbl(txt_VlDesconto_Item.Text) > CDbl(ed_VlTotal.Text) Then
                    MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                    txt_VlDesconto_Item.Text = 0
                    txt_PrDesconto_Item.Text = 0
                    txt_VlDesconto_Item.Focus()
                    Call Formata_Campos()
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Máximo Desconto Forma de Pagamento."
                DoEvents()

                Dim xVlMaxDesc As String = ""
                xVlMaxDesc = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                "CD_FORMA_PAGAMENTO = " + Codigo_Filtro(txt_FrPagto.Text), "", "", False)
                ' A missing or non-numeric maximum becomes 0, and a maximum of 0 means no limit is
                ' enforced.
                If Not IsNumeric(xVlMaxDesc) Then
                    xVlMaxDesc = 0
                End If

                If CDbl(xVlMaxDesc) > 0 Then
                    ' Above the maximum, for example 60 against 50, frm_Autoriza_Credito is shown
                    ' with frm_Chamou set to this form. The discount is kept when
                    ' X_Autorizou_Credito is True afterwards and reset to zero otherwise.
                    If CDbl(txt_VlDesconto_Item.Text) > CDbl(xVlMaxDesc) Then
                        Call MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Valor Máximo de Desconto Configurado: " & xVlMaxDesc, vbExclamation, My.Application.Info.Title)
                        frm_Chamou = Me.Name
                        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            txt_PrDesconto_Item.Text = 0
                            txt_VlDesconto_Item.Text = 0
                            txt_PrDesconto_Item.Focus()
                            Call Formata_Campos()
                            Exit Sub
                        End If
                    End If
                End If

                ' This is checked before the percent is recalculated below. A value typed while
                ' the percent was still zero sets Nr_Indicador_Desconto to 1, marking the value
                ' box as the source.
                If CDbl(txt_VlDesconto_Item.Text) > 0 And CDbl(txt_PrDesconto_Item.Text) <= 0 Then
                    Nr_Indicador_Desconto = 1
                End If

                ' The percent follows from value and total: 15 off a 200 total gives 7.50.
                txt_PrDesconto_Item.Text = Format((CDbl(txt_VlDesconto_Item.Text) / CDbl(ed_VlTotal.Text)) * 100,
                                                  "Standard")
                ' Setting the cascade label to 0 makes it non-blank, so a later Enter in the
                ' percent box does not recalculate the value from the percent.
                lbl_PrDesconto_Cascata_Item.Text = 0
                Call Formata_Campos()
            End If
        End If
    End Sub
    Private Sub txt_PrDesconto_Item_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Item.GotFocus
        Call ComFocus(txt_PrDesconto_Item, "Percentual de Desconto.", 0)
    End Sub
    Private Sub txt_PrDesconto_Item_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Item.LostFocus
        Call SemFocus(txt_PrDesconto_Item, 1)
    End Sub
    ''' <summary>
    ''' Enter in the percent box repeats the percent checks. If no further detail fields are open,
    ''' it then asks to save the item through Gravar_Itens(0).
    ''' </summary>
    Private Sub txt_PrDesconto_Item_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_PrDesconto_Item.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Call Formata_Campos()

                If X_Produto_Promocao = True Then
                    txt_PrDesconto_Item.Text = 0
                    txt_VlDesconto_Item.Text = 0
                    Call Formata_Campos()
                End If

                ' The percent is capped at 100.
                If CDbl(txt_PrDesconto_Item.Text) > 100 Then
                    MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                    txt_PrDesconto_Item.Text = 0
                    txt_VlDesconto_Item.Text = 0
                    txt_PrDesconto_Item.Focus()
                    Call Formata_Campos()
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Máximo Desconto Forma de Pagamento."
                DoEvents()

                Dim xVlMaxPercen As String = ""
                ' Uses the same maximum rule as the value box but with PR_MAXIMO_DESCONTO. A
                ' missing or zero maximum means no limit, and a higher percent needs
                ' authorization.
                xVlMaxPercen = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                    "CD_FORMA_PAGAMENTO = " + Codigo_Filtro(txt_FrPagto.Text), "", "", False)
                If Not IsNumeric(xVlMaxPercen) Then
                    xVlMaxPercen = 0
                End If

                If CDbl(xVlMaxPercen) > 0 Then
                    If CDbl(txt_PrDesconto_Item.Text) > CDbl(xVlMaxPercen) Then
                        Call MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Percentual Máximo de Desconto Configurado: " & xVlMaxPercen, vbExclamation, My.Application.Info.Title)
                        frm_Chamou = Me.Name
                        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            txt_PrDesconto_Item.Text = 0
                            txt_VlDesconto_Item.Text = 0
                            txt_PrDesconto_Item.Focus()
                            Call Formata_Campos()
                            Exit Sub
                        End If
                    End If
                End If

                ' A percent typed while the value is zero sets Nr_Indicador_Desconto to 0, marking
                ' the percent box as the source.
                If CDbl(txt_VlDesconto_Item.Text) <= 0 And CDbl(txt_PrDesconto_Item.Text) > 0 Then
                    Nr_Indicador_Desconto = 0
                End If

                ' The value is recalculated only when the percent changed and the cascade label is
                ' blank. For example, 10 percent of 200 gives 20.00.
                If txt_PrDesconto_Item.Text <> txt_DescCampo AndAlso Trim(lbl_PrDesconto_Cascata_Item.Text) = "" Then
                    txt_VlDesconto_Item.Text = Format(CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto_Item.Text) / 100),
                                                       "Standard")
                End If
                Call Formata_Campos()

                ' While any of these detail fields is open, the save prompt is not shown.
                If txt_Tipo_Embalagem.Enabled Then Exit Sub
                If txt_Motivo_VlUnitario.Visible Then Exit Sub
                If txt_VlCusto.Visible Then Exit Sub
                If txt_PrComissao.Visible And txt_PrComissao.Enabled Then Exit Sub

                If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo,
                               My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                ' A numeric NR_CUPOM_FISCAL for this budget in TBL_PDV means a fiscal coupon is
                ' linked to it. In that case the form is reloaded and the item is not saved.
                If IsNumeric(lbl_Cod.Text) Then
                    Dim NumCupomVinc As String = ""
                    NumCupomVinc = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "NR_CUPOM_FISCAL", "TBL_PDV",
                                                      "CD_DAV = " + Codigo_Filtro(lbl_Cod.Text), "", "", False)

                    If IsNumeric(NumCupomVinc) Then
                        Call MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf &
                                    "Cupom Fiscal Nr.: " & NumCupomVinc, vbExclamation, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            Codigo_Pesquisado = CLng(lbl_Cod.Text)
                            Call Localizar()
                        End If
                        Exit Sub
                    Else
                        ' Either ECF document check returning True also stops the save.
                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                    End If
                End If

                Call Gravar_Itens(0)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Every key clears the cascade label, so a typed percent counts as a plain percent. '+' opens
    ''' frm_Pedidos_Desconto_Cascata with frm_Chamou set to this form's name plus "_Itens".
    ''' </summary>
    Private Sub txt_PrDesconto_Item_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto_Item.KeyPress
        lbl_PrDesconto_Cascata_Item.Text = ""
        If e.KeyChar = "+" Then
            frm_Chamou = Me.Name + "_Itens"
            Call Centra_Pesquisa_Sem_Maximizar(frm_Pedidos_Desconto_Cascata)
        End If
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    ''' <summary>
    ''' Unlike the Enter path, this recalculates the value from the percent without looking at the
    ''' cascade label. For promotional products it simply zeros both boxes and skips the 100 percent
    ''' check.
    ''' </summary>
    Private Sub txt_PrDesconto_Item_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrDesconto_Item.Validating
        Try
            If txt_PrDesconto_Item.Text = txt_DescCampo Then Exit Sub

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto_Item, "")
            Call Formata_Campos()

            If X_Produto_Promocao = True Then
                txt_PrDesconto_Item.Text = 0
                txt_VlDesconto_Item.Text = 0
                Call Formata_Campos()
            Else
                If CDbl(txt_PrDesconto_Item.Text) > 100 Then
                    MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                    txt_PrDesconto_Item.Text = 0
                    txt_VlDesconto_Item.Text = 0
                    txt_PrDesconto_Item.Focus()
                    Call Formata_Campos()
                    Exit Sub
                End If

                If CDbl(txt_VlDesconto_Item.Text) <= 0 And CDbl(txt_PrDesconto_Item.Text) > 0 Then
                    Nr_Indicador_Desconto = 0
                End If

                txt_VlDesconto_Item.Text = Format(CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto_Item.Text) / 100),
                                                  "Standard")
                Call Formata_Campos()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Click
        ' Each detail button stops if Set_Registro_Bloqueado returns True or if either ECF
        ' document check returns True; only then does the price update run.
        If Set_Registro_Bloqueado(True, 1, TbCabecalho, Me) Then Exit Sub

        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub

        Call Atualizar_Valor_Unitario_Com_Base_Custo_Medio()
    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Click
        If Set_Registro_Bloqueado(True, 1, TbCabecalho, Me) Then Exit Sub

        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub

        ' The same guards apply here, and the sales-price update receives the flags True and
        ' False.
        Call Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(True, False)
    End Sub
End Class
