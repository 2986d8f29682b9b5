' Event handlers for this form's header fields (freight, issue, delivery and due dates, notes,
' seller and payment method) and for its closing. Each box follows the same pattern:
' Procedures.ComFocus and SemFocus on focus changes, a Funcoes filter on KeyPress, and a
' Validating handler that reports through frm_Principal.ErrorProvider and, for seller and payment,
' looks the code up over ADODB, retrying while Procedures.Get_DeadLock asks for it. Validating
' handlers compare the box text with the shared Variaveis.txt_DescCampo and skip the check when
' they match, so clearing that value forces a full check. Several paths save at once through
' Gravar(0), and Literal_Numerico is how every typed number reaches the SQL text. Closing checks
' the carteira minimum, offers to save and consults the ErrorProvider, while the ValidateChildren
' override stops a close from firing the Validating handlers.
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns box text into a SQL numeric literal; text that is empty or not numeric becomes NULL,
    ''' so a filter such as "CD_DAV = NULL" selects no row under standard SQL comparison and the raw
    ''' text never reaches the SQL.
    ''' </summary>
    Private Function Literal_Numerico(ByVal Texto As String) As String
        If Not IsNumeric(Texto) Then Return "NULL"
        ' IsNumeric and CDec read the text with the current culture, and the invariant output
        ' always uses a dot, so under a comma-decimal culture "12,5" becomes "12.5".
        Return CDec(Texto).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function


#Region "Frete"
    Private Sub txt_VlFrete_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_VlFrete.GotFocus
        Call Procedures.ComFocus(txt_VlFrete, "Valor do Frete da Nota Fiscal.", 0)
    End Sub

    Private Sub txt_VlFrete_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txt_VlFrete.KeyPress
        ' Verifica_Itens sets Handled first; the key code is then replaced by what NumerosD
        ' returns for the key and the focused box's current text.
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlFrete_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_VlFrete.LostFocus
        Call Procedures.SemFocus(txt_VlFrete, 1)
    End Sub

    Private Sub txt_VlFrete_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txt_VlFrete.Validating

        Try

            ' Text equal to the shared txt_DescCampo counts as unchanged, so Formata_Campos runs
            ' only after a real change.
            If txt_VlFrete.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try

    End Sub

    Private Sub txt_VlFrete_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txt_VlFrete.TextChanged
        ' TextChanged also fires when code assigns Text, so loading or reformatting the freight
        ' raises this flag as well.
        X_Alterou_Valores = True
    End Sub

#End Region

#Region "Data"

#Region "Data Emissão"

    Private Sub txt_DtEmissao_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_DtEmissao.GotFocus
        Call Procedures.ComFocus(txt_DtEmissao, "Data de Emissão.", 0)
    End Sub

    Private Sub txt_DtEmissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txt_DtEmissao.LostFocus
        Procedures.SemFocus(txt_DtEmissao, 1)
    End Sub

    Private Sub txt_DtEmissao_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txt_DtEmissao.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEmissao_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txt_DtEmissao.Validating
        Try

            ' An empty date only shows the ErrorProvider message without cancelling, so focus may
            ' still leave; the close path later reads the same ErrorProvider through
            ' Verifica_ErrorProvider.
            If txt_DtEmissao.Text = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
                Exit Sub
            End If

            ' Text made only of spaces passes the test above and fails this one, so it gets
            ' neither the error nor Format_Data.
            If Trim(txt_DtEmissao.Text) <> "" Then
                ' Format_Data gets the box as well as its text, and a False result cancels so
                ' focus stays on the bad date.
                If Not CBool(Funcoes.Format_Data(txt_DtEmissao, txt_DtEmissao.Text)) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Data Entrega"

    Private Sub txt_DtEntrega_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_DtEntrega.GotFocus
        Call Procedures.ComFocus(txt_DtEntrega, "Data de Entrega.", 0)
    End Sub

    Private Sub txt_DtEntrega_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_DtEntrega.LostFocus
        Call Procedures.SemFocus(txt_DtEntrega, 1)
    End Sub

    Private Sub txt_DtEntrega_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txt_DtEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtEntrega_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txt_DtEntrega.Validating
        Try

            ' Same rules as the issue date: empty only flags the ErrorProvider, and a failed
            ' Format_Data keeps focus here.
            If txt_DtEntrega.Text = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "A Data de Entrega é Obrigatório.")
                Exit Sub
            End If

            If Trim(txt_DtEntrega.Text) <> "" Then
                If Not CBool(Funcoes.Format_Data(txt_DtEntrega, txt_DtEntrega.Text)) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Data Vencimento"

    Private Sub ed_DtVencimento_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_DtVencimento.GotFocus
        Call Procedures.ComFocus(txt_DtVencimento, "Data de Vencimento.", 0)
    End Sub

    Private Sub ed_DtVencimento_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_DtVencimento.LostFocus
        Call Procedures.SemFocus(txt_DtVencimento, 1)
    End Sub

    Private Sub ed_DtVencimento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txt_DtVencimento.KeyPress
        ' The due-date box shares the digit filter used by the other date boxes.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

#End Region

#End Region

#Region "Observações"

    Private Sub txt_OBS_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_OBS.GotFocus
        Call Procedures.ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub

    Private Sub txt_OBS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txt_OBS.KeyDown
        Try

            ' Only a bare Ctrl modifier is let through untouched; Ctrl+Shift or Alt combinations
            ' still reach the Enter test.
            If e.Modifiers = Keys.Control Then Exit Sub

            If e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress also stops KeyPress, so Enter saves instead of adding a line
                ' break to the notes.
                e.SuppressKeyPress = True

                ' A non-numeric record code means the record has never been saved, so it is saved
                ' straight away with no prompt or fiscal checks.
                If Not IsNumeric(lbl_Cod.Text) Then
                    Call Gravar(0)
                    If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
                Else
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        ' A disabled Edit button is the same unsaved state FormClosing tests
                        ' before it offers to save.
                        If Not btn_Editar.Enabled Then
                            ' DefaultButton2 makes No the default, so a stray Enter does not save.
                            If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                If IsNumeric(lbl_Cod.Text) Then
                                    Dim NR_CUPOM_FISCAL As String = ""
                                    ' Looks up the fiscal receipt number linked to this record in
                                    ' TBL_PDV; any numeric result blocks the save.
                                    NR_CUPOM_FISCAL = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name(), "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Literal_Numerico(lbl_Cod.Text), "", "", False)
                                    If IsNumeric(NR_CUPOM_FISCAL) Then
                                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & NR_CUPOM_FISCAL, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                        If IsNumeric(lbl_Cod.Text) Then
                                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                                            ' Reloads the stored record through Localizar with the
                                            ' current code, replacing the unsaved edits on screen.
                                            Call Localizar()
                                        End If
                                        Exit Sub
                                    Else
                                        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
                                        ' DoEvents repaints the status bar before the two document
                                        ' checks, which may take time.
                                        Application.DoEvents()
                                        ' Either check returning True ends the handler without
                                        ' saving.
                                        If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
                                        If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub
                                    End If

                                End If
                                Call Gravar(0)
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_OBS.LostFocus
        Call Procedures.SemFocus(txt_OBS, 1)
    End Sub

#End Region

#Region "Vendedor"

    Private Sub txt_Vendedor_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_Vendedor.GotFocus
        Call Procedures.ComFocus(txt_Vendedor, "Código do Vendedor.", 0)
    End Sub

    Private Sub txt_Vendedor_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txt_Vendedor.LostFocus
        Call Procedures.SemFocus(txt_Vendedor, 1)
    End Sub

    Private Sub txt_Vendedor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles txt_Vendedor.KeyPress

        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txt_Vendedor.KeyDown
        Try

            ' The configured search key opens the same lookup as the button, passing the
            ' KeyEventArgs as plain EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Vendedor_Click(sender, e)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txt_Vendedor.Validating

        Try

            ' For a record not yet saved, clearing txt_DescCampo stops the unchanged test below
            ' from skipping, so the seller is always looked up.
            If Not IsNumeric(lbl_Cod.Text) Then Variaveis.txt_DescCampo = ""

            ' An empty code clears the name and flags the error but does not cancel, so focus may
            ' leave the box.
            If txt_Vendedor.Text = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""
                Exit Sub
            End If


            If txt_Vendedor.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' A non-numeric code is flagged without cancelling and skips the lookup entirely.
            If Not IsNumeric(txt_Vendedor.Text) Then
                lbl_Vendedor.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            Else
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()
                Dim TbDados As New RecordsetClass
                Dim ConsultaSQL As String = ""
                With TbDados
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount an actual count; a server-side
                    ' forward-only cursor would report -1 and break the zero test below.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The seller must be flagged X_VENDEDOR and visible to the current branch.
                    ' That means DS_FILIAIS_ACESSO is NULL, equals the branch code, or holds it in
                    ' a semicolon list; branch 3 with list "1;3" matches through ";1;3;" LIKE "%;3;%".
                    ConsultaSQL = "SELECT DS_ENTIDADE" &
                                  " FROM DBO.TBL_ENTIDADES" &
                                  " WHERE CD_ENTIDADE = " & Literal_Numerico(txt_Vendedor.Text) & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Variaveis.Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Variaveis.Codigo_Filial & ";%')" & Funcoes.Get_Filtro_Entidade_Filial(Me)


                    ' The open is retried while Get_DeadLock returns True; a False result ends the
                    ' loop with no further retry.
                    While True
                        Try
                            .Open(ConsultaSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit While
                        Catch ex As Exception
                            If Not (Procedures.Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, ex.Message & vbNewLine & "Comando: " & ConsultaSQL)) Then Exit While
                        End Try
                    End While

                    ConsultaSQL = String.Empty

                    If .RecordCount = 0 Then
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Registro com este Código.")
                        ' Cancel keeps focus on an unknown or unauthorised seller code.
                        e.Cancel = True
                    Else
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                        ' A valid seller is saved at once, so changing the seller on a stored
                        ' record writes it without a prompt.
                        Call Gravar(0)
                    End If
                    .Close()
                End With
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btn_Vendedor.Click
        Try

            ' The shared frm_Nome gets a per-field suffix before the search opens (_Vendedor here,
            ' _FrPagto for payment), naming the box the search serves.
            Variaveis.frm_Nome = Name & "_Vendedor"
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Procedures.Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Forma de Pagamento"

    Private Sub txt_FrPagto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txt_FrPagto.KeyDown
        Try
            ' Same search-key shortcut as the seller box.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_FrPagto_Click(sender, e)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    Private Sub txt_FrPagto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles txt_FrPagto.Validating
        Try

            If txt_FrPagto.Text = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            End If

            ' Unlike the seller box, this check does not depend on whether the record is saved;
            ' btn_FrPagto_Click clears txt_DescCampo to force the lookup.
            If txt_FrPagto.Text = Variaveis.txt_DescCampo Then Exit Sub

            If Not IsNumeric(txt_FrPagto.Text) Then
                lbl_FrPagto.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
            Application.DoEvents()

            Dim TbDados As New ADODB.RecordsetClass
            Dim ConsultaSQL As String = ""
            With TbDados
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Only payment methods flagged for sales and active are accepted; the view also
                ' supplies the PDV carteira tied to the method.
                ConsultaSQL = "SELECT DS_FORMA_PAGAMENTO, CD_CARTEIRA_PDV, DS_CARTEIRA_PDV" &
                                " FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO" &
                                " WHERE CD_FORMA_PAGAMENTO = " & Literal_Numerico(txt_FrPagto.Text) & " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"

                While True
                    Try
                        .Open(ConsultaSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch ex As Exception
                        If Not (Procedures.Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, ex.Message & vbNewLine & "Comando: " & ConsultaSQL)) Then Exit While
                    End Try
                End While

                ConsultaSQL = String.Empty

                If .RecordCount = 0 Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                    e.Cancel = True
                Else
                    lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value

                    ' With carteira validation on, the method's carteira replaces the current one
                    ' and is checked through its own Validating handler; that handler's Cancel
                    ' result is ignored here.
                    If X_Validar_Carteira_Forma_Pagamento Then
                        If IsNumeric(.Fields("CD_CARTEIRA_PDV").Value) Then
                            txt_Carteira.Text = .Fields("CD_CARTEIRA_PDV").Value
                        End If

                        If Not IsDBNull(.Fields("DS_CARTEIRA_PDV").Value) Then
                            lbl_Carteira.Text = .Fields("DS_CARTEIRA_PDV").Value
                            Dim ex As New System.ComponentModel.CancelEventArgs
                            Call txt_Carteira_Validating(sender, ex)
                        End If
                    End If

                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")

                    ' With a numeric client, the label is replaced by
                    ' Get_Forma_Pagamento_Autorizada's result for this method and client.
                    If IsNumeric(txt_Cliente.Text) Then
                        lbl_FrPagto.Text = Funcoes.Get_Forma_Pagamento_Autorizada(Me.txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
                    End If

                    Call Get_Verifica_Percentual_Desconto_FrPagto(False, False)
                    ' Reloads Pr_Indice_Forma_Pagamento and
                    ' Nr_Metodo_Calculo_Indice_Forma_Pagamento for the method now in the box.
                    Procedures.Get_Indice_FrPagto(Me, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento, txt_FrPagto.Text)

                    If X_Exibir_Pendecia_Financeira_Orcamentos Then
                        If IsNumeric(txt_Cliente.Text) Then
                            ' Pending receivables are shown only for a numeric client with a
                            ' balance above zero.
                            Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & Literal_Numerico(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True)
                        End If
                    End If

                    ' The discount is reset to zero before the method's own discount rules are
                    ' applied.
                    If IsNumeric(txt_FrPagto.Text) Then
                        'VERIFICA SE A FORMA DE PAGAMENTO SELECIONADO USA UM PERCENTUAL DE DESCONTO DELE
                        txt_VlDesconto.Text = "0,00"

                        ' Any row in TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS for this method
                        ' sets X_Usa_Desconto_Valor; both branches then make the same call, and
                        ' only the flag differs.
                        If Funcoes.Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & Literal_Numerico(txt_FrPagto.Text)) > 0 Then
                            X_Usa_Desconto_Valor = True
                            Call Usar_Desconto_Vinculado_Forma_Pagamento()
                        Else
                            X_Usa_Desconto_Valor = False
                            Call Usar_Desconto_Vinculado_Forma_Pagamento()
                        End If
                    End If
                End If
                .Close()
            End With

            ' This runs after the With block even when the lookup failed, so the flag is
            ' recomputed on every full pass.
            X_Alterou_FrPgto = False

            ' For example, on saved record 1520 with X_Atualizar_Valores_Tabela_Preco on, a change
            ' from method 3 to 5 (txt_DescCampo "3") sets the flag; an unsaved record never sets
            ' it.
            If IsNumeric(lbl_Cod.Text) And txt_FrPagto.Text <> Variaveis.txt_DescCampo And X_Atualizar_Valores_Tabela_Preco Then
                X_Alterou_FrPgto = True
            End If

            ' Items already in the grid are checked against the newly chosen method.
            If dgv_Detalhamento.RowCount > 0 Then
                Call Verificar_Itens_Autorizados_Fr_Pgto()
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    Private Sub btn_FrPagto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_FrPagto.Click
        Try

            ' The payment search needs a numeric client code; otherwise the error goes on the
            ' client box and nothing opens.
            If Not IsNumeric(txt_Cliente.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                Exit Sub
            End If

            Variaveis.frm_Nome = Name & "_FrPagto"
            Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")

            ' The code after the search reads txt_FrPagto as it stands once Centra_Pesquisa
            ' returns.
            lbl_FrPagto.Text = Funcoes.Get_Forma_Pagamento_Autorizada(Me.txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)


            ' Clearing txt_DescCampo makes the Validating call below run the full lookup even when
            ' the code did not change.
            If IsNumeric(txt_FrPagto.Text) Then
                Variaveis.txt_DescCampo = ""
                Dim ex As New System.ComponentModel.CancelEventArgs
                Call txt_FrPagto_Validating(Me, ex)
            End If

            ' The index is loaded again here, which also covers a box left non-numeric, where
            ' Validating was not called.
            Call Procedures.Get_Indice_FrPagto(Me, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento, txt_FrPagto.Text)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Fechamento"

    Private Sub frm_Orcamentos_Balcao_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing
        Try

            ' The minimum-value check applies only when the grid has items, so an empty record can
            ' always close.
            If dgv_Detalhamento.RowCount > 0 Then

                ' A non-numeric carteira box makes the filter CD_CARTEIRA = NULL, so no carteira
                ' row is selected.
                Dim VL_MINIMO_ORCAMENTOS As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name(), "", "VL_MINIMO_ORCAMENTOS", "TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & Literal_Numerico(txt_Carteira.Text), "", "", False)
                ' A minimum that is not numeric means none is configured. If the products total is
                ' not numeric, CDbl raises. The Catch reports it, the save
                ' prompt below is skipped and the close is not cancelled.
                If IsNumeric(VL_MINIMO_ORCAMENTOS) AndAlso CDbl(VL_MINIMO_ORCAMENTOS) > 0 Then
                    ' For example, products totalling 42.30 against a minimum of 50.00 cancel the
                    ' close before any save prompt.
                    If CDbl(ed_VlProdutos.Text) < CDbl(VL_MINIMO_ORCAMENTOS) Then
                        MsgBox("Valor Total do Orçamento é Inferior ao Mínimo Configurado para a Carteira Atual." & vbCrLf & "Verifique o Total do Orçamento!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' Without the alter permission, no save prompt and no ErrorProvider check are made,
            ' and the close goes ahead.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                If Not btn_Editar.Enabled Then
                    ' DefaultButton3 makes Cancel the default answer, so Enter keeps the form
                    ' open.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Yes
                            Call Gravar(0)
                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()
                            ' On No, the form is disposed at once only when the MDI parent is
                            ' closing; other close reasons go on with the normal close.
                            If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If

                ' This assignment runs for every user with the permission, after Yes or No alike,
                ' and replaces any earlier Cancel value with the result of the ErrorProvider
                ' check.
                e.Cancel = Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name(), Name, Nothing)
        End Try
    End Sub

    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' disabled ones too, whose Validating would refill or refuse them): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        ' Only the parameterless overload is replaced; a call to
        ' ValidateChildren(ValidationConstraints) still reaches the base validation.
        Return True
    End Function

#End Region

End Class
