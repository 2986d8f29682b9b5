' Handles the service-item fields of the order form: the closing prompt, lookup and validation of
' the service code, the unit price, quantity and total boxes, the toolbar buttons and the items
' grid. A code typed in txt_Servico is checked against active service materials for the current
' branch and against the order entity's authorized services. It is then priced in stages, each
' stage taking the price left by the one before. When frm_Chamou_Item is "frm_Ordem_Servico",
' pricing also reads the payment, date, currency and price table boxes of the open
' frm_Ordem_Servico form. Validation errors are marked on frm_Principal's ErrorProvider, and
' toolbar buttons replay the matching shortcut key, so they run the same checks as the keyboard.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before FormClosed, so TbPermissoes is still open when its X_Alterar field is read here.
    ''' Users without edit permission close with no prompt and no error check.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Servicos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' A disabled Edit button is read as the sign of an unsaved record, as the prompt
                ' text says.
                If Not btn_Editar.Enabled = True Then
                    ' The style flags add up as OkCancel (1) plus AbortRetryIgnore (2) = 3, which
                    ' is the YesNoCancel value, so the box shows Yes, No and Cancel. Question (32)
                    ' adds the icon and DefaultButton3 (512) preselects Cancel. The Case labels
                    ' match these three results.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            ' After saving, whether the form closes still depends on the error
                            ' check below.
                            Gravar(0)
                        Case MsgBoxResult.No
                            ' Clearing the main form's error marks drops those left by the
                            ' discarded record before the check below runs.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                ' The form is disposed here only when the MDI parent itself is
                                ' closing.
                                Me.Dispose()
                            End If
                    End Select
                End If
                ' Runs for every outcome except Cancel, and also when Edit is enabled. The close
                ' is cancelled whenever Verifica_ErrorProvider returns True.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Servico_GotFocus(sender As Object, e As EventArgs) Handles txt_Servico.GotFocus
        ComFocus(txt_Servico, "Código do Produto.", 0)
    End Sub

    Private Sub txt_Servico_LostFocus(sender As Object, e As EventArgs) Handles txt_Servico.LostFocus
        SemFocus(txt_Servico, 1)
    End Sub

    Private Sub txt_Servico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Servico.KeyPress
        ' Each typed character is passed through Letras and replaced by what it returns.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Produto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Servico.KeyDown
        Try
            'Trata se foi digitado P no Produto.
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search shortcut opens the same service search as the button.
                btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empty text, or text equal to txt_DescCampo, exits early and skips the total recalculation at
    ''' the end; every other path recalculates the total. Only a code that is not found or not
    ''' authorized sets e.Cancel, which keeps focus in the box.
    ''' </summary>
    Private Sub txt_Servico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Servico.Validating
        Try
            ' An empty code only marks the error and clears the description. e.Cancel stays False,
            ' so focus can still leave the box.
            If txt_Servico.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Serviço é Obrigatório.")
                lbl_Servico.Text = ""
                Exit Sub
            Else
                ' The price table labels are cleared for every non-empty entry, so an earlier
                ' service's table is never left on screen.
                lbl_Tabela_Preco.Text = ""
                lbl_Tabela_Preco_Nome.Text = ""
                If txt_Servico.Text = txt_DescCampo Then
                    Exit Sub
                End If
                If IsNumeric(txt_Servico.Text) Then
                    Dim rst As Recordset
                    Dim tSQL As String
                    Dim rst_Servico As Recordset

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviço."
                    Application.DoEvents()

                    rst = New Recordset
                    rst_Servico = rst
                    With rst_Servico
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With
                    ' Besides requiring an active service material with this code, the branch
                    ' filter accepts a null CD_FILIAL_MATERIAL or a semicolon list that holds
                    ' Codigo_Filial as a whole entry. With Codigo_Filial "2": "2" matches by
                    ' equality, "1;2;3" by '%;2;%', "1;2" by '%;2' and "2;5" by '2;%', while
                    ' "12;5" and "1;12" match none of them.
                    tSQL = "SELECT DS_MATERIAL AS DS_SERVICO, DS_ABREVIATURA, NR_PERCENTUAL_COMISSAO, VL_VENDA " & _
                           "FROM DBO.SEL_MATERIAIS " & _
                           "WHERE X_SERVICO = 1 AND " & _
                                 "CD_MATERIAL = " & txt_Servico.Text & " AND " & _
                                 "(X_ATIVO = 1) AND " & _
                                 "(CD_FILIAL_MATERIAL IS NULL OR " & _
                                 "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " & _
                                 "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " & _
                                 "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, tSQL)
                    ' The Finally closes the recordset on every exit from this block, including
                    ' the Exit Sub for an unauthorized service and any error raised while reading
                    ' fields.
                    Try

                    tSQL = ""
                    ' With the client cursor set above, RecordCount gives the real row count, so 0
                    ' means no active service with this code exists for the branch.
                    If rst_Servico.RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else

                        ' Verifica se Serviço Esta Autorizado para Entidade Emissora da Ordem de Serviço
                        If IsNumeric(ed_Fornecedor.Text) Then
                            'Verifica se existe Verificação de Serviços Autorizados p/ Entidade
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Serviços Autorizados Entidade."
                            Application.DoEvents()
                            ' The authorization check runs only when the entity has at least one
                            ' authorized-service row. An entity with none accepts any service.
                            If Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_ENTIDADE = " & ed_Fornecedor.Text) > 0 Then
                                'Faz verificação
                                frm_Principal.st_Status.Text = "Aguarde... Verificando se Serviço esta Autorizado para Entidade."
                                Application.DoEvents()
                                If Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_SERVICO = " & txt_Servico.Text & " AND CD_ENTIDADE = " & ed_Fornecedor.Text) <= 0 Then
                                    Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Serviço não Autorizado para Entidade Atual!" & vbNewLine & "Verifique os Serviços Autorizados do Cliente!")
                                    e.Cancel = True
                                    ' This exit also skips CalcularTotal, while the Finally still
                                    ' closes the recordset.
                                    Exit Sub
                                End If
                            End If
                        End If

                        lbl_Servico.Text = rst_Servico.Fields("DS_SERVICO").Value
                        lbl_Unidade.Text = rst_Servico.Fields("DS_ABREVIATURA").Value
                        ' VL_VENDA is only the starting price; the steps below may replace it.
                        txt_VlUnitario.Text = rst_Servico.Fields("VL_VENDA").Value
                        ' A zero percentage leaves txt_PrComissao as it is, for example holding
                        ' the seller's rate set when the form was shown. A null percentage raises
                        ' in CDbl, and the outer Catch reports it after the Finally has closed the
                        ' recordset.
                        If CDbl(rst_Servico.Fields("NR_PERCENTUAL_COMISSAO").Value) > 0 Then
                            txt_PrComissao.Text = rst_Servico.Fields("NR_PERCENTUAL_COMISSAO").Value
                        End If

                        If frm_Chamou_Item = "frm_Ordem_Servico" Then
                            ' Receives the current price and lbl_Tabela_Preco.Text, which was
                            ' cleared above. Its result becomes the new price.
                            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Servico.Text, _
                                                                          txt_VlUnitario.Text, _
                                                                          lbl_Tabela_Preco.Text, _
                                                                          frm_Ordem_Servico.txt_FrPagto.Text, _
                                                                          frm_Ordem_Servico.txt_DtEmissao.Text)
                        End If

                        ' Captura Tabela de Preço
                        Get_Tabela_Preco()

                        ' When the header's price table is numeric, that table sets the price
                        ' last, after the branch price and Get_Tabela_Preco.
                        If frm_Chamou_Item = "frm_Ordem_Servico" Then
                            If IsNumeric(frm_Ordem_Servico.txt_Tabela_Preco.Text) Then
                                txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Servico.Text, _
                                                                                      txt_VlUnitario.Text, _
                                                                                      frm_Ordem_Servico.txt_Tabela_Preco.Text, _
                                                                                      frm_Ordem_Servico.txt_FrPagto.Text, _
                                                                                      frm_Ordem_Servico.txt_DtEmissao.Text, _
                                                                                      frm_Ordem_Servico.txt_Moeda.Text, _
                                                                                      frm_Ordem_Servico.txt_Carteira.Text, _
                                                                                      frm_Ordem_Servico.txt_Cliente.Text)
                            End If

                            If IsNumeric(frm_Ordem_Servico.txt_Moeda.Text) Then
                                ' TOP 1 with ORDER BY DT_COTACAO DESC picks the newest positive
                                ' quotation of the header currency. If two positive quotations
                                ' exist, the one with the later DT_COTACAO is used.
                                txt_Vl_Unitario_Moeda.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                                 Me.Name, _
                                                                                 "VL_COTACAO", _
                                                                                 "TBL_FINANCEIRO_MOEDAS_COTACAO", _
                                                                                 "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Ordem_Servico.txt_Moeda.Text, _
                                                                                 "TOP 1 VL_COTACAO", _
                                                                                 " ORDER BY DT_COTACAO DESC ", _
                                                                                 False)
                            End If
                        End If

                        ' Passing an empty message clears the error mark on the service box.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "")
                    End If

                    Finally
                    rst_Servico.Close()
                    rst = Nothing
                    rst_Servico = Nothing
                    End Try
                Else
                    'Provera pesquisa caso não Haja digitação de Valores numéricos.
                    If txt_Servico.Text <> "" Then
                        ' ***********************************************************************************
                        ' CHAMA TELA DE PESQUISA - SERVIÇOS.
                        ' ***********************************************************************************
                        frm_Nome = Me.Name
                        ' Non-numeric text opens the service search instead of being rejected.
                        ' Whatever the search leaves in txt_Servico decides the next branch.
                        Centra_Pesquisa(frm_PesqServicos, "frm_Servicos")
                        ' **************************************************************************
                        'Verifica se Foi Pesquisado Algum Registro.
                        'Se Não Foi Repassado Valores, Default os Mesmo.
                        If Not IsNumeric(txt_Servico.Text) Then
                            ' No numeric code came back from the search, so the fields are reset
                            ' and the price becomes "0,00".
                            txt_Servico.Text = ""
                            lbl_Servico.Text = ""
                            lbl_Unidade.Text = ""
                            txt_VlUnitario.Text = "0,00"
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Serviço é Obrigatório.")
                        Else
                            ' Captura Tabela de Preço
                            Get_Tabela_Preco()

                            ' Unlike the typed-code path, this branch applies Get_Tabela_Preco and
                            ' the header price table but not the branch price.
                            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                                If IsNumeric(frm_Ordem_Servico.txt_Tabela_Preco.Text) Then
                                    txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Servico.Text, _
                                                                                          txt_VlUnitario.Text, _
                                                                                          frm_Ordem_Servico.txt_Tabela_Preco.Text, _
                                                                                          frm_Ordem_Servico.txt_FrPagto.Text, _
                                                                                          frm_Ordem_Servico.txt_DtEmissao.Text, _
                                                                                          frm_Ordem_Servico.txt_Moeda.Text, _
                                                                                          frm_Ordem_Servico.txt_Carteira.Text, _
                                                                                          frm_Ordem_Servico.txt_Cliente.Text)
                                End If

                                If IsNumeric(frm_Ordem_Servico.txt_Moeda.Text) Then
                                    txt_Vl_Unitario_Moeda.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                                    Me.Name, _
                                                                                    "VL_COTACAO", _
                                                                                    "TBL_FINANCEIRO_MOEDAS_COTACAO", _
                                                                                    "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Ordem_Servico.txt_Moeda.Text, _
                                                                                    "TOP 1 VL_COTACAO", _
                                                                                    " ORDER BY DT_COTACAO DESC ", _
                                                                                    False)
                                End If
                            End If

                            Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "")
                        End If
                    Else
                        lbl_Servico.Text = ""
                        lbl_Unidade.Text = ""
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Serviço é Obrigatório.")
                    End If
                End If
            End If
            ' Calcula Valor
            CalcularTotal()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub CalcularTotal()
        ' VB converts both texts to Double. When the comma is the culture's decimal separator,
        ' unit "12,50" and quantity "2" give 25, formatted with group separators and two decimals.
        ' An empty or non-numeric box raises, and since this method has no Catch, the caller's
        ' Catch reports it.
        ed_VlTotal.Text = Format(txt_VlUnitario.Text * txt_NrQuantidade.Text, "Standard")
    End Sub

    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Servico.Click
        Try
            ' ******************************************************************
            ' CHAMA TELA DE PESQUISA - SERVIÇOS.
            ' ******************************************************************
            frm_Nome = Me.Name
            ' After the search, pricing runs in a different order from the typed-code path:
            ' Get_Tabela_Preco first, then the branch price, with no header price table and no
            ' currency quote.
            Centra_Pesquisa(frm_PesqServicos, "frm_Servicos")
            ' ********************************************************************
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

            ' Captura Tabela de Preço
            Get_Tabela_Preco()

            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Servico.Text, _
                                                              txt_VlUnitario.Text, _
                                                              lbl_Tabela_Preco.Text, _
                                                              frm_Ordem_Servico.txt_FrPagto.Text, _
                                                              frm_Ordem_Servico.txt_DtEmissao.Text)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    '   Eventos de Botões da ToolStrip
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' Braces make SendKeys send a named key, so each toolbar button goes through the
            ' form's KeyDown handling, and its checks, exactly as the shortcut key would.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' ========================================================================
    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub

    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        ' NumerosD receives the character code and the focused control's text, here this box's own
        ' text. The code it returns replaces the typed character.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try
            ' The price search opens only once a numeric service code is in place.
            If IsNumeric(txt_Servico.Text) Then
                'Trata se foi digitado P no Produto.
                If e.KeyCode = Cd_Campo_Pesq Then
                    btn_TabelaPreco_Click(sender, e)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario, 1)
    End Sub

    Private Sub txt_VlUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            If txt_VlUnitario.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
            ' The text is compared as a number, so the error mark is cleared only for a positive
            ' price. A zero price keeps any existing mark, and empty text raises into the Catch.
            If txt_VlUnitario.Text > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            End If
            ' Get_Valor_Minimo_Venda(True) runs for every price, whether positive or not.
            Get_Valor_Minimo_Venda(True)
            ' A hand-typed price no longer comes from a table, so the table labels are cleared.
            ' The total is not recalculated here but on the next quantity or service validation.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub

    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, 1)
    End Sub

    Private Sub txt_NrQuantidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            If txt_NrQuantidade.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
            ' Uses the same positive check as the unit price. Unlike that handler, this one
            ' recalculates the total after formatting.
            If txt_NrQuantidade.Text > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If
            ' Calcula Valor
            CalcularTotal()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_GotFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.GotFocus
        Try
            ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlTotal_LostFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.LostFocus
        Try
            SemFocus(ed_VlTotal, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlTotal_Validating(sender As Object, e As CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            If ed_VlTotal.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If
            ' Only formats the value; a typed total changes neither the unit price nor the
            ' quantity.
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                ' The scroll position is read first, even on an empty grid, where the method then
                ' exits.
                iTopRow = .FirstDisplayedScrollingRowIndex
                If Not dgv_Detalhamento.RowCount > 0 Then Exit Sub

                ' The clicked row's CD_ITEM becomes Codigo_Pesquisado for Localizar. Linha_Atual
                ' and iTopRow are the fields Carrega_Grid_Itens reads to restore selection and
                ' scroll after a reload.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                Localizar()
                ' Scroll and selection are set again after Localizar, so the clicked row stays in
                ' view. A CurrentRow of Nothing, or a row index past the end of the reloaded grid,
                ' raises into the Catch.
                .FirstDisplayedScrollingRowIndex = iTopRow
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
