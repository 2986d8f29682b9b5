' Handles the discount-value field, the search-code field and several toolbar buttons of the quote
' form. Keys typed into the discount field are discarded while Verifica_Itens, a filled
' authorizing-user label or the header/item discount validator say so, and each key is then
' filtered through a numeric helper. On validation the discount is checked against the total and
' against the payment method's maximum from TBL_FINANCEIRO_FORMAS_PAGAMENTO, may require an
' authorization dialog, and is then turned into a percentage of the products value. The code field
' looks up a quote restricted to the current company and branch, and loads it through Localizar or
' resets the form through Novo(0). Both Validating handlers return early when the text still
' equals Variaveis.txt_DescCampo.
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress

        ' The result of Verifica_Itens seeds the Handled flag, so a True result discards the key
        ' before any other check runs.
        e.Handled = Verifica_Itens()

        ' Once the authorizing-user label holds any non-blank text, every key typed into the
        ' discount field is discarded.
        If Trim(lbl_UsuarioAutorizou_Credito.Text) <> "" Then e.Handled = True

        ' The validator is consulted only when neither earlier check rejected the key, and it is
        ' passed the items' discount total.
        If e.Handled = False Then e.Handled = Funcoes.Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)

        ' This runs even when Handled is already True; the key becomes whatever character code
        ' Funcoes.NumerosD returns for it, given the active control's current text.
        e.KeyChar = ChrW(Funcoes.NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))

    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlDesconto.LostFocus
        Procedures.SemFocus(txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        Try

            ' Text equal to the stored comparison value means nothing changed, so no recalculation
            ' or limit check is done.
            If txt_VlDesconto.Text = Variaveis.txt_DescCampo Then Exit Sub

            Formata_Campos()

            Funcoes.Zerar_Desconto_Cabecalho_Item(txt_VlDesconto.Text, Vl_Desconto_Itens, lbl_Cod.Text, 2)

            ' A payment method code is required before the limit can be read; the error provider
            ' marks txt_FrPagto and no percentage is computed.
            If txt_FrPagto.Text = "" Then

                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")

                lbl_FrPagto.Text = ""

                Exit Sub

            End If

            ' CDbl follows the current culture, and non-numeric text throws into the Catch. A
            ' discount above the total resets both value and percentage to 0 and returns focus to
            ' the field.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then

                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                txt_VlDesconto.Text = 0

                txt_PrDesconto.Text = 0

                txt_VlDesconto.Focus()

                Formata_Campos()

                Exit Sub

            End If

            Dim Cancelar_Alteracao As Boolean = False

            Dim Vl_Maximo_Desconto As String = ""

            Dim Cd_FrPagto As Long

            ' The table is queried only when the code parses as a Long. The number is formatted
            ' with the invariant culture, so no group separators reach the SQL. Otherwise the
            ' limit stays an empty string.
            If Long.TryParse(txt_FrPagto.Text.Trim(), Cd_FrPagto) Then

                Vl_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, _
                                                                "", _
                                                                "VL_MAXIMO_DESCONTO", _
                                                                "TBL_FINANCEIRO_FORMAS_PAGAMENTO", _
                                                                "CD_FORMA_PAGAMENTO = " & Cd_FrPagto.ToString(System.Globalization.CultureInfo.InvariantCulture), _
                                                                "", _
                                                                "", _
                                                                False)
            End If

            ' An empty or non-numeric lookup result becomes 0, which the next check treats as no
            ' limit configured.
            If Not IsNumeric(Vl_Maximo_Desconto) Then

                Vl_Maximo_Desconto = 0

            End If


            ' Example: with a limit of 50, a discount of 80 shows the message and opens the
            ' authorization form; with a limit of 0 the check is skipped.
            If Vl_Maximo_Desconto > 0 AndAlso CDbl(txt_VlDesconto.Text) > CDbl(Vl_Maximo_Desconto) Then

                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & _
                       "Valor Máximo de Desconto Configurado: " & Vl_Maximo_Desconto,
                       MsgBoxStyle.Exclamation, My.Application.Info.Title)

                ' Marks that an authorization was needed, so the payment-method percentage check
                ' at the end is skipped.
                Cancelar_Alteracao = True

                ' The caller name with the "_Desconto" suffix is recorded before the authorization
                ' form is shown.
                Variaveis.frm_Chamou = Me.Name & "_Desconto"

                Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                ' The flag is read after the authorization form, and False undoes the discount.
                If Variaveis.X_Autorizou_Credito = False Then

                    txt_PrDesconto.Text = 0

                    txt_VlDesconto.Text = 0

                    txt_VlDesconto.Focus()

                    Formata_Campos()

                    Exit Sub

                End If

            End If

            ' The strings are converted implicitly; for example, a discount of 15 on products
            ' worth 300 gives 5.
            txt_PrDesconto.Text = (txt_VlDesconto.Text / ed_VlProdutos.Text) * 100

            lbl_PrDesconto_Cascata.Text = ""

            ' The new percentage text becomes the stored comparison value.
            Variaveis.txt_DescCampo = txt_PrDesconto.Text

            Formata_Campos()

            If Cancelar_Alteracao = False Then

                Get_Verifica_Percentual_Desconto_FrPagto(False, True)

            End If

        Catch ex As Exception
            ' Any exception, including failed conversions, is reported with this method's name and
            ' the form name.
            Procedures.Trata_Erros(ex.Message & vbCrLf & _
                               "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Codigo_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Codigo.GotFocus
        Procedures.ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    Private Sub txt_Codigo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = ChrW(Funcoes.Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Codigo.LostFocus
        Procedures.SemFocus(txt_Codigo, 1)
    End Sub

    Private Sub txt_Codigo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try

            If txt_Codigo.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Non-numeric text skips the lookup, and the status is still set to "Pronto.".
            If IsNumeric(txt_Codigo.Text) Then

                Dim Rst_Ajuste As New ADODB.RecordsetClass

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                ' DoEvents lets the status text repaint before the query blocks the UI thread.
                System.Windows.Forms.Application.DoEvents()

                With Rst_Ajuste

                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount available after Open.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                End With

                ' The typed code is concatenated into the SQL; the IsNumeric guard above limits it
                ' to numeric text.
                Dim Ls_Condicao As String = "(CD_ORCAMENTO = " & txt_Codigo.Text & ") AND " & _
                                            "(CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND " & _
                                            "(CD_FILIAL = " & Variaveis.Codigo_Filial & ")"

                ' When the restriction flag is on and the user is a salesperson, quotes of other
                ' salespeople are filtered out and so report as not found.
                If Variaveis.X_Bloquear_Visualizar_Orcamentos_Outros_Vendedores AndAlso Variaveis.Codigo_Usuario_Vendedor > 0 Then

                    Ls_Condicao = Ls_Condicao & " AND (CD_VENDEDOR = " & Variaveis.Codigo_Usuario_Vendedor & ")"

                End If

                Dim Ls_Comando As String = "SELECT CD_ORCAMENTO " & _
                                           "FROM DBO.TBL_ORCAMENTOS " & _
                                           "WHERE (" & Ls_Condicao & ")"

                ' Open is retried while Get_DeadLock returns True; a False return leaves the loop.
                While True

                    Try

                        Rst_Ajuste.Open(Ls_Comando, System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit While

                    Catch ex As Exception
                        If Procedures.Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message & vbCrLf &
                                                  "Comando: " & Ls_Comando) = False Then Exit While
                    End Try

                End While

                Ls_Comando = String.Empty

                If Rst_Ajuste.RecordCount > 0 Then

                    ' The first matching code is stored in Codigo_Pesquisado before Localizar is
                    ' called.
                    Variaveis.Codigo_Pesquisado = Rst_Ajuste.Fields("CD_ORCAMENTO").Value

                    Localizar()

                Else

                    ' With no match, the field is cleared and Novo(0) resets the form.
                    MsgBox("Nenhum Registro Localizado!" & vbCrLf & "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    If txt_Codigo.Enabled Then txt_Codigo.Focus()

                    txt_Codigo.Text = ""

                    Novo(0)

                End If

                ' The recordset is closed on both the found and not-found paths.
                Rst_Ajuste.Close()

                Rst_Ajuste = Nothing

            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & _
                           "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As System.Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    ''' <summary>
    ''' Each button handler from here on only delegates to a form method that does the work.
    ''' </summary>
    Private Sub btn_Copiar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Copiar.Click

        Copiar_Registro()

    End Sub

    Private Sub btn_Nota_Click(sender As System.Object, e As System.EventArgs) Handles btn_Nota.Click

        Gera_Nota_Venda()

    End Sub

    Private Sub btn_GerarOrdemDeProducao_Click(sender As System.Object, e As System.EventArgs) Handles btn_GerarOrdemDeProducao.Click

        Gera_Ordem_Producao()

    End Sub

    Private Sub btn_Gerar_Pedido_Click(sender As System.Object, e As System.EventArgs) Handles btn_Gerar_Pedido.Click

        Gera_Pedido()

    End Sub

    Private Sub btn_Gerar_Ordem_Servico_Click(sender As System.Object, e As System.EventArgs) Handles btn_Gerar_Ordem_Servico.Click

        Gerar_Ordem_Servico()

    End Sub

End Class
