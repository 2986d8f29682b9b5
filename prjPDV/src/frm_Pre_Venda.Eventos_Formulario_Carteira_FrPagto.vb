' Runs the pre-sale form's events. The toolbar buttons turn clicks into keystrokes for the form's
' keyboard handling. Load and Shown check the branch's pre-sale setup, read user, pre-sale and
' system settings into shared fields, and fill the default client, wallet and payment method. The
' wallet and payment-method boxes are checked against the database and need a numeric client code
' first, so the client must be filled before them. Closing asks whether to save and stays open
' while the error provider still marks a box.
Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    Private Sub btn_Cancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            ' The button does nothing itself: it sends the key mapped to Cd_Cancelar as a SendKeys
            ' brace sequence such as "{F9}", so a click and a key press go through the same key
            ' handling. The other toolbar buttons work the same way.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            ' Every handler here ends like this: the exception message and the current method's
            ' name go to Trata_Erros with the form's name, so no exception leaves the event
            ' handler.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Leaving also goes through the key path, so whatever that key triggers applies to a
            ' click as well.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pre_Venda_Shown(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' The status text is set and DoEvents lets the status bar repaint before the blocking
            ' count query runs.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Configurações Orçamentos."
            Application.DoEvents()

            ' The filter is built by joining strings, e.g. "CD_EMPRESA = 1 AND CD_FILIAL = 2". A
            ' count of zero means this branch has no pre-sale setup, so the form is disposed
            ' instead of being used.
            If Busca_Count("TBL_CONFIGURACOES_PDV_PRE_VENDA", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial) <= 0 Then
                MsgBox("Configuração de Pré Venda não Configurado para a Filial Atual!" & vbNewLine & "Verifique as Configurações [Menu / Faturamento / Pré Venda / Configurações].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.Dispose()
                Exit Sub
            End If

            ' When the form was opened from a registration screen with a searched code, that
            ' record is loaded, and the focus step below is skipped.
            If frm_Nome = "CHAMOU_CADASTRO" AndAlso Codigo_Pesquisado > 0 Then
                Call Localizar()
                Exit Sub
            End If

            ' Focus is only set when the client box is enabled, because a disabled control can't
            ' take focus.
            If txt_Cliente.Enabled = True Then
                txt_Cliente.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pre_Venda_Load(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Permissions are loaded into TbPermissoes first. FormClosing and the item-detail
            ' button later read X_Alterar from it.
            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, bar_Menu)
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Both shared recordsets use the open connection with client-side cursors. With ADO,
            ' this gives them a usable RecordCount.
            TbNFEntrada.ActiveConnection = CnBanco
            TbNFEntrada.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            TbNFEntrada_Total.ActiveConnection = CnBanco
            TbNFEntrada_Total.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim dsUsuarios As New DataSet
            dsUsuarios = Get_Configuracoes_Usuario()

            ' A value is read only when a table and at least one row come back. Otherwise the
            ' field keeps its earlier value. Only the first row is used.
            If dsUsuarios.Tables.Count > 0 Then
                If dsUsuarios.Tables(0).Rows.Count > 0 Then
                    X_Exibir_Pendecia_Financeira = dsUsuarios.Tables(0).Rows(0)("X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO").ToString
                End If
            End If

            Dim dsConfPreVenda As New DataSet
            dsConfPreVenda = Get_Configuracoes_PreVenda()

            If dsConfPreVenda.Tables.Count > 0 Then
                If dsConfPreVenda.Tables(0).Rows.Count > 0 Then
                    ' ToString turns a database null into an empty string. IsNumeric("") is False,
                    ' so an empty default is simply skipped further down.
                    Cd_FrPagamento_Padrao = dsConfPreVenda.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO_PADRAO").ToString
                    Ds_FrPagamento_Padrao = dsConfPreVenda.Tables(0).Rows(0)("DS_FORMA_PAGAMENTO_PADRAO").ToString
                    Cd_Carteira_Padrao = dsConfPreVenda.Tables(0).Rows(0)("CD_CARTEIRA_PADRAO").ToString
                    Cd_Cliente_Padrao = dsConfPreVenda.Tables(0).Rows(0)("CD_CLIENTE_PADRAO").ToString
                End If
            End If

            Dim ds_Confi_Sistema As New DataSet
            ds_Confi_Sistema = Get_Configuracoes_Padrao_Sistema()

            If ds_Confi_Sistema.Tables.Count > 0 Then
                If ds_Confi_Sistema.Tables(0).Rows.Count > 0 Then
                    X_Pesquisa_Cod_Identificacao_Vinculado = ds_Confi_Sistema.Tables(0).Rows(0)("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If

            ' The defaults are filled in after Novo(0), so they land in the state it prepares.
            Call Novo(0)

            ' Fresh argument objects let the Validating handlers be called directly. Their Cancel
            ' result is not checked, so a bad default only shows the error marker and does not
            ' stop loading.
            Dim e_cliente As New System.ComponentModel.CancelEventArgs
            Dim e_Carteira As New System.ComponentModel.CancelEventArgs
            Dim e_FrPagto As New System.ComponentModel.CancelEventArgs

            ' The client goes first because the wallet and payment checks refuse to look anything
            ' up without a numeric client. For example, with client "15" and wallet "3", the
            ' client is already set when the wallet check runs.
            If IsNumeric(Cd_Cliente_Padrao) = True Then
                txt_Cliente.Text = Cd_Cliente_Padrao
                Call txt_Cliente_Validating(Me, e_cliente)
            End If

            If IsNumeric(Cd_Carteira_Padrao) = True Then
                txt_Carteira.Text = Cd_Carteira_Padrao
                Call txt_Carteira_Validating(Me, e_Carteira)
            End If

            If IsNumeric(Cd_FrPagamento_Padrao) = True Then
                txt_FrPagto.Text = Cd_FrPagamento_Padrao
                ' The configured description is shown first. The validation replaces it from the
                ' database on success. If the code is not found, the label keeps this text next to
                ' the error marker.
                lbl_FrPagto.Text = Ds_FrPagamento_Padrao
                Call txt_FrPagto_Validating(Me, e_FrPagto)
            End If

            ' Either caller flag, together with a positive Codigo_Pesquisado, makes Load open that
            ' record at once.
            If (frm_Chamou = "CHAMOU_CADASTRO") Or (frm_Chamou = "CHAMOU_CADASTRO_RAPIDO") Then
                If Codigo_Pesquisado > 0 Then
                    Localizar()
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.GotFocus
        ' Entering and leaving the box go through the shared ComFocus and SemFocus helpers, which
        ' get the hint text shown while editing.
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        ' The typed character's code goes through Numeros, and the key is replaced by what it
        ' returns. The box only accepts what Numeros lets through.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            Select Case e.KeyCode
                ' The Cd_Campo_Pesq key opens the same lookup as clicking the wallet button.
                Case Is = Cd_Campo_Pesq
                    btn_Carteira_Click(sender, e)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            ' Without a numeric client, the wallet is cleared and the error goes on the client
            ' box. Cancel is not set, so focus can still move on.
            If IsNumeric(txt_Cliente.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_Carteira.Text = ""
                Exit Sub
            End If

            ' An empty box gets an error and a cleared label but is not cancelled, so the user can
            ' leave it.
            If txt_Carteira.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""
                Exit Sub
            End If

            ' Text equal to txt_DescCampo is left as it is and not looked up.
            If txt_Carteira.Text = txt_DescCampo Then
                Exit Sub
            End If


            If IsNumeric(txt_Carteira.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                Dim Tb_Carteira As New ADODB.Recordset
                Dim SQL_Carteira As String
                With Tb_Carteira
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Only wallets flagged as sales-only and active match. The code is joined
                    ' straight into the SQL, which the IsNumeric check above limits to numeric
                    ' text.
                    SQL_Carteira = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Carteira, SQL_Carteira)
                    SQL_Carteira = String.Empty
                    ' No row marks the box and cancels validation, so focus stays in the box until
                    ' a valid code is typed.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                        ' The error is cleared first. Then the label is replaced by whatever
                        ' Get_Carteira_Autorizada returns for this box, the database description
                        ' and the client.
                        lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)
                    End If
                    ' The recordset is closed and released on every path that reached the query.
                    .Close()
                End With
                Tb_Carteira = Nothing
            Else
                ' Text that is not numeric clears the label and shows an error without cancelling.
                lbl_Carteira.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.GotFocus
        ComFocus(txt_FrPagto, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FrPagto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FrPagto.LostFocus
        SemFocus(txt_FrPagto, 1)
    End Sub

    Private Sub txt_FrPagto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FrPagto.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FrPagto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_FrPagto.Validating
        Try
            ' This follows the same guards as the wallet check: no numeric client clears the box,
            ' and empty or non-numeric text errors without cancelling.
            If IsNumeric(txt_Cliente.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                txt_FrPagto.Text = ""
                Exit Sub
            End If

            If txt_FrPagto.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            End If

            If txt_FrPagto.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_FrPagto.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()

                Dim Tb_FrPagto As New ADODB.Recordset
                Dim SQL_FrPagto As String
                With Tb_FrPagto
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Only payment methods flagged as sales-only and active match the typed code.
                    SQL_FrPagto = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_FrPagto, SQL_FrPagto)
                    SQL_FrPagto = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                        ' An unknown code keeps focus in the box.
                        e.Cancel = True
                    Else
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                        ' The final label text is what Get_Forma_Pagamento_Autorizada returns for
                        ' this box, the description and the client.
                        lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)

                        If IsNumeric(txt_FrPagto.Text) = True Then
                            ' Once a method is accepted, X_Usa_Desconto_Valor records whether any
                            ' discount rows exist for its code. In both cases the discount resets
                            ' to "0,00" (comma as decimal mark), so an earlier discount never
                            ' carries over to a new method.
                            If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text) > 0 Then
                                X_Usa_Desconto_Valor = True
                                txt_VlDesconto.Text = "0,00"
                            Else
                                X_Usa_Desconto_Valor = False
                                txt_VlDesconto.Text = "0,00"
                            End If
                        End If
                    End If
                    .Close()
                End With
                Tb_FrPagto = Nothing
            Else
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Carteira_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            ' The lookup opens only when there is a numeric client, because the authorised wallet
            ' depends on it.
            If IsNumeric(txt_Cliente.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            ' frm_Nome tells the shared lookup form which caller it serves. After Centra_Pesquisa
            ' returns, the label is worked out again from whatever the box now holds.
            frm_Nome = Me.Name & "_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Carteira")
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_FrPagto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_FrPagto.Click
        Try
            If IsNumeric(txt_Cliente.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            frm_Nome = Me.Name & "_FrPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)

            ' The lookup may have put a new code in the box, so the discount flag and amount are
            ' reset here too. If the box is not numeric, for example still empty, the flag keeps
            ' its old value.
            If IsNumeric(txt_FrPagto.Text) = True Then
                If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text) > 0 Then
                    X_Usa_Desconto_Valor = True
                    txt_VlDesconto.Text = "0,00"
                Else
                    X_Usa_Desconto_Valor = False
                    txt_VlDesconto.Text = "0,00"
                End If
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Pre_Venda_FormClosing(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                       Handles Me.FormClosing
        Try
            ' Only users with alter permission are asked. A disabled edit button is taken as an
            ' unsaved record. Cancel stops the close, Yes saves with Gravar(0), and No clears the
            ' error markers and disposes the form when the MDI parent is closing.
            If TbPermissoes!X_Alterar = True Then
                If btn_Editar.Enabled = False Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", _
                                       MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton3 Or MsgBoxStyle.Question, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()

                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                    End Select
                End If
                ' For permitted users the close is cancelled while Verifica_ErrorProvider reports
                ' a marked box. So a Yes whose save leaves errors keeps the form open.
                e.Cancel = (Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' disabled ones too, whose Validating would refill or refuse them): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function

    Private Sub txt_FrPagto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_FrPagto.KeyDown
        Try
            Select Case e.KeyCode
                ' The lookup key opens the payment lookup, just like the button does.
                Case Is = Cd_Campo_Pesq
                    btn_FrPagto_Click(sender, e)
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Itens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Detalhamento_Itens.Click
        Try
            ' A True result from Set_Registro_Bloqueado stops here without saving or opening the
            ' items.
            If Set_Registro_Bloqueado(True, 1, TbNFEntrada, Me) = True Then Exit Sub

            ' A record without a numeric code is saved first. If it still has no code after
            ' Gravar(0), the save did not produce one, so the items form is not opened.
            If IsNumeric(lbl_Cod.Text) = False Then
                Call Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Else
                ' An existing record being edited by a permitted user gets an optional save before
                ' its items are shown.
                If TbPermissoes!X_ALTERAR = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' After the items form, the current code goes into Codigo_Pesquisado so that Localizar
            ' reloads this same record.
            Call Centra_Detalhamento(frm_Pre_Venda_Itens, 0)

            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtEmissao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.GotFocus
        ' The date box passes 0 to ComFocus but 1 to SemFocus, unlike the code boxes.
        ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtEmissao.LostFocus
        SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtEmissao.Validating
        Try
            ' An empty date gets an error but is not cancelled.
            If txt_DtEmissao.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
                Exit Sub
            Else
                ' Otherwise Format_Data checks the text, and its result is read as a Boolean.
                ' False keeps focus in the box.
                If Trim(txt_DtEmissao.Text) <> "" AndAlso Not CBool(Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.GotFocus
        ' The notes box takes a focus hint with the same flag 0 as the date box.
        ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub

End Class
