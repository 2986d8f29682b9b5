' Handles the service line of a quote: a typed service code is looked up in the database, checked
' against the client's authorized services, and used to fill the description, unit and price. The
' price is then passed through the branch price table, the quote header's price table, the
' currency rate, the ISS rate and the payment-form index. The value, quantity and discount fields
' share the ComFocus, SemFocus and NumerosD entry helpers, and discounts are checked against the
' line total and the payment form's configured maximum, with an authorization form as the way past
' that limit. State is shared through frm_Orcamentos fields (client, payment form, issue date,
' currency, price table) and through variables such as X_Bloquear_Janela_Orcamento and
' X_Autorizou_Credito, and Formata_Campos is called after most changes.
Imports System.ComponentModel
Imports ADODB
Imports System.Reflection

Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Leaves at once when the text equals txt_DescCampo, so nothing is cleared or looked up in
    ''' that case.
    ''' </summary>
    Private Sub txt_Servico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Servico.Validating
        Try
            If txt_Servico.Text = txt_DescCampo Then Exit Sub

            ' The table labels are cleared before the lookup, so the branch price lookup further
            ' down always receives an empty lbl_Tabela_Preco.Text.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

            ' Non-numeric text takes the Else branch, which shows an error but never sets
            ' e.Cancel, so focus can still leave the field.
            If IsNumeric(txt_Servico.Text) Then

                ' DoEvents lets the status bar repaint before the blocking database calls that
                ' follow.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviço."
                Application.DoEvents()

                Dim Rst_Servico As New ADODB.Recordset
                With Rst_Servico
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' zero-row test below depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Sql_Servico As String
                ' Only active service rows for the code are returned, and the branch filter
                ' accepts a null branch, an exact match, or the branch inside a semicolon list at
                ' its start, middle or end; for branch 3, "3", "1;3;5", "1;3" and "3;5" match but
                ' "13;5" does not. Codigo_Sql turns a bad code into NULL, and "= NULL" matches no
                ' row.
                Sql_Servico = "SELECT CD_MATERIAL, DS_MATERIAL AS DS_SERVICO, DS_ABREVIATURA, VL_VENDA, X_CALCULA_METRO_QUADRADO, X_CALCULA_METRO_CUBICO, " &
                    "NR_LARGURA_MINIMA, NR_ALTURA_MINIMA, NR_METRO_QUADRADO_MINIMO " &
                    "FROM DBO.SEL_MATERIAIS WHERE X_SERVICO = 1 AND CD_MATERIAL = " & Codigo_Sql(txt_Servico.Text) & " AND (X_ATIVO = 1) " &
                    "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' " &
                    "OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Name, Rst_Servico, Sql_Servico)
                Sql_Servico = ""

                Try

                ' No matching row keeps focus in the field through e.Cancel.
                If Rst_Servico.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Nenhum Serviço com este Código.")
                    e.Cancel = True
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Serviços Autorizados Entidade."
                    Application.DoEvents()

                    ' A client with no rows in the authorization table may use any service; once
                    ' it has at least one row, the service must be among them, so a client with
                    ' rows for services 10 and 20 is refused service 30.
                    Dim X_Total = Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_ENTIDADE = " & Codigo_Sql(frm_Orcamentos.txt_Cliente.Text))
                    If X_Total > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Serviço esta Autorizado para Entidade."
                        Application.DoEvents()

                        X_Total = Busca_Count("TBL_ENTIDADES_SERVICOS_AUTORIZADOS", "CD_SERVICO = " & Codigo_Sql(txt_Servico.Text) & " AND CD_ENTIDADE = " & Codigo_Sql(frm_Orcamentos.txt_Cliente.Text))
                        If X_Total <= 0 Then
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Serviço não Autorizado para Entidade Atual!" & vbNewLine &
                                          "Verifique os Serviços Autorizados do Cliente!")
                            e.Cancel = True
                            ' Exiting here still runs the Finally block, so the recordset is
                            ' closed.
                            Exit Sub
                        End If
                    End If

                    ' VL_VENDA is only the starting price; each later price call receives the
                    ' current value of txt_VlUnitario and its result replaces it, so the order of
                    ' these calls decides the final price.
                    lbl_Servico.Text = Rst_Servico.Fields("DS_SERVICO").Value
                    lbl_Unidade.Text = Rst_Servico.Fields("DS_ABREVIATURA").Value
                    txt_VlUnitario.Text = Rst_Servico.Fields("VL_VENDA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "")

                    txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Servico.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text)
                    Get_Tabela_Preco()

                    ' The quote header's price table is applied only when the quote has a numeric
                    ' table code, and it overrides the branch table result.
                    If IsNumeric(frm_Orcamentos.txt_Tabela_Preco.Text) Then
                        txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Servico.Text, txt_VlUnitario.Text, frm_Orcamentos.txt_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text, frm_Orcamentos.txt_Moeda.Text, frm_Orcamentos.txt_Carteira.Text, frm_Orcamentos.txt_Cliente.Text)
                    End If

                    If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                        ' Fills the currency field with the rate stored for the quote's currency
                        ' on its issue date, compared as yyyy-MM-dd text; an issue date CDate
                        ' cannot read raises an error that the outer Catch reports.
                        txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & Codigo_Sql(frm_Orcamentos.txt_Moeda.Text) &
                    " AND CONVERT(VARCHAR, DT_COTACAO, 23) = CONVERT(VARCHAR, '" & Format(CDate(frm_Orcamentos.txt_DtEmissao.Text), "yyyy-MM-dd") & "', 102)", "", "", False)
                    End If

                    Get_Aliquota_ISS(txt_AliquotaISS, txt_Servico.Text, frm_Orcamentos.txt_Cliente.Text)
                    ' Runs after the final unit price is set, so the payment-form index is applied
                    ' to that price.
                    Calcula_Venda_Indice_FrPagto(Me, txt_VlUnitario.Text, Pr_Indice_Forma_Pagamento, "0", "0", "0", "0")

                    ' The minimum dimensions are copied into shared variables because the
                    ' recordset is closed in the Finally block below.
                    Nr_Largura_Minima_Produto = Rst_Servico.Fields("NR_LARGURA_MINIMA").Value
                    Nr_Altura_Minima_Produto = Rst_Servico.Fields("NR_ALTURA_MINIMA").Value
                    Nr_Metro_Quadrado_Minimo_Produto = Rst_Servico.Fields("NR_METRO_QUADRADO_MINIMO").Value

                    Call Formata_Campos()
                End If

                Finally
                    ' State 1 is adStateOpen; closing only an open recordset avoids an ADO error
                    ' when the open failed.
                    If Rst_Servico.State = 1 Then Rst_Servico.Close()
                    Rst_Servico = Nothing
                End Try
            Else
                lbl_Servico.Text = ""
                lbl_Unidade.Text = ""
                txt_VlUnitario.Text = "0,00"
                Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Produto é Obrigatório.")
            End If

        Catch ex As Exception
            ' Errors are reported with the event name, and e.Cancel stays unset, so focus is not
            ' held.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same price chain as validation after the search form closes, but without the
    ''' authorization check or the header price table, and with Get_Tabela_Preco called before the
    ''' branch lookup instead of after it.
    ''' </summary>
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            ' frm_Nome is set to this form's name before the search form is shown.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqServicos, "frm_Servicos")

            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

            Get_Tabela_Preco()
            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Servico.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Orcamentos.txt_FrPagto.Text, frm_Orcamentos.txt_DtEmissao.Text)

            Get_Aliquota_ISS(txt_AliquotaISS, txt_Servico.Text, frm_Orcamentos.txt_Cliente.Text)
            Calcula_Venda_Indice_FrPagto(Me, txt_VlUnitario.Text, Pr_Indice_Forma_Pagamento, "0", "0", "0", "0")

            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & Codigo_Sql(frm_Orcamentos.txt_Moeda.Text) &
                " AND CONVERT(VARCHAR, DT_COTACAO, 23) = CONVERT(VARCHAR, '" & Format(CDate(frm_Orcamentos.txt_DtEmissao.Text), "yyyy-MM-dd") & "', 102)", "", "", False)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' The toolbar buttons map their action code to a key name through
            ' Busca_Descricao_Tecla and send it wrapped in braces, the SendKeys syntax for named
            ' keys, so a click follows the same path as the keyboard shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlUnitario_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.GotFocus
        ComFocus(txt_VlUnitario_Moeda, "Valor Unitário em Moeda.", 0)
    End Sub

    Private Sub txt_VlUnitario_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario_Moeda.KeyPress
        ' NumerosD receives the typed character code and the text of the focused control and
        ' returns the character that replaces the keystroke.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.LostFocus
        SemFocus(txt_VlUnitario_Moeda, 1)
    End Sub

    Private Sub txt_VlUnitario_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario_Moeda.Validating
        Try
            If txt_VlUnitario_Moeda.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_VlUnitario_Moeda.Text) Then
                ' Converts the value typed in the currency to the local unit price; 10 at a rate
                ' of 5,25 gives 52,5. Non-numeric text leaves the unit price as it was but still
                ' reformats the fields.
                txt_VlUnitario.Text = CDbl(txt_VlUnitario_Moeda.Text) * CDbl(Vl_Ultima_Cotacao)
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario_Moeda, "")
            End If

            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub

    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try
            If Not IsNumeric(txt_Servico.Text) Then Exit Sub

            ' The search key opens the price table button only after a numeric service code has
            ' been entered.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_TabelaPreco_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario, 1)
    End Sub

    Private Sub txt_VlUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            If txt_VlUnitario.Text = txt_DescCampo Then Exit Sub

            ' Formata_Campos runs before the CDbl test, and a value CDbl cannot read raises an
            ' error that the Catch reports.
            Call Formata_Campos()

            ' A zero or negative price does not clear the error already shown on the field.
            If CDbl(txt_VlUnitario.Text) > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
            End If

            ' The table labels are cleared whenever the price field is validated, so they do not
            ' stay beside a price typed by hand.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub

    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, 1)
    End Sub

    Private Sub txt_NrQuantidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            If txt_NrQuantidade.Text = txt_DescCampo Then Exit Sub

            ' As with the price, only a positive quantity clears the field's error, and text CDbl
            ' cannot read goes to the Catch.
            If CDbl(txt_NrQuantidade.Text) > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If

            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' Once a credit authorization is recorded on the quote, Handled blocks the keystroke even
        ' though KeyChar is still rewritten below.
        If Trim(frm_Orcamentos.lbl_UsuarioAutorizou_Credito.Text) <> "" Then
            e.Handled = True
        End If

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        SemFocus(txt_VlDesconto, 1)
    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating
        If txt_VlDesconto.Text = txt_DescCampo Then Exit Sub

        Call Formata_Campos()

        ' A discount larger than the line total is set back to zero, together with the percent,
        ' and focus returns to the discount field.
        If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
            MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            txt_VlDesconto.Text = 0
            txt_PrDesconto.Text = 0
            txt_VlDesconto.Focus()
            Call Formata_Campos()
            Exit Sub
        End If

        ' The payment-form limit is checked only while X_Bloquear_Janela_Orcamento is False.
        If X_Bloquear_Janela_Orcamento = False Then
            Dim X_Qtd_Vl_Max_Desconto As String = ""
            X_Qtd_Vl_Max_Desconto = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Sql(frm_Orcamentos.txt_FrPagto.Text), "", "", False)
            ' A missing or non-numeric limit becomes 0, which the next test treats as no limit.
            If Not IsNumeric(X_Qtd_Vl_Max_Desconto) Then
                X_Qtd_Vl_Max_Desconto = 0
            End If

            If CDbl(X_Qtd_Vl_Max_Desconto) > 0 Then
                If CDbl(txt_VlDesconto.Text) > CDbl(X_Qtd_Vl_Max_Desconto) Then
                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                       "Valor Máximo de Desconto Configurado: " & X_Qtd_Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    frm_Chamou = Me.Name
                    ' X_Autorizou_Credito is read as soon as the authorization form returns;
                    ' without it the discount and percent are set back to zero and focus moves to
                    ' the percent field.
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If Not X_Autorizou_Credito = True Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus()
                        Call Formata_Campos()
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The percent is derived from the value: 15 off a total of 300 gives 5. A zero total gives
        ' 0 instead of dividing by zero.
        If CDbl(ed_VlTotal.Text) <> 0 Then
            txt_PrDesconto.Text = ((CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotal.Text)) * 100)
        Else
            txt_PrDesconto.Text = 0
        End If
        Call Formata_Campos()
    End Sub

    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.GotFocus
        ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

    ''' <summary>
    ''' The percent checks run only when Enter is pressed in this field, not on Validating, so
    ''' leaving by Tab or mouse skips them, and the discount value is not recalculated here.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_PrDesconto.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Formata_Campos()

            ' Any percent above 100 is set back to zero, together with the discount value.
            If CDbl(txt_PrDesconto.Text) > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()
                Call Formata_Campos()
                Exit Sub
            End If

            If X_Bloquear_Janela_Orcamento = False Then
                Dim X_Qtd_Vl_Max_Desconto As String = ""
                ' Compares against PR_MAXIMO_DESCONTO, the percent limit of the payment form,
                ' where the value handler uses VL_MAXIMO_DESCONTO.
                X_Qtd_Vl_Max_Desconto = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Sql(frm_Orcamentos.txt_FrPagto.Text), "", "", False)
                If Not IsNumeric(X_Qtd_Vl_Max_Desconto) Then
                    X_Qtd_Vl_Max_Desconto = 0
                End If

                If CDbl(X_Qtd_Vl_Max_Desconto) > 0 Then
                    If CDbl(txt_PrDesconto.Text) > CDbl(X_Qtd_Vl_Max_Desconto) Then
                        MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                       "Percentual Máximo de Desconto Configurado: " & X_Qtd_Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        frm_Chamou = Me.Name
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        ' Without authorization both discount fields go back to zero; this is the
                        ' last step, so no Exit Sub is needed.
                        If Not X_Autorizou_Credito = True Then
                            txt_PrDesconto.Text = 0
                            txt_VlDesconto.Text = 0
                            txt_PrDesconto.Focus()
                            Call Formata_Campos()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        If Trim(frm_Orcamentos.lbl_UsuarioAutorizou_Credito.Text) <> "" Then
            e.Handled = True
        End If

        ' Any keystroke in the percent field clears lbl_PrDesconto_Cascata, even one that Handled
        ' blocks.
        lbl_PrDesconto_Cascata.Text = ""
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.LostFocus
        SemFocus(txt_PrDesconto, 1)
    End Sub

    ''' <summary>
    ''' Returns the trimmed text as a plain integer for SQL, or the literal NULL when Long.TryParse
    ''' fails; " 0042 " gives "42", "-5" gives "-5", while "12a", an empty string and numbers beyond
    ''' the Long range give "NULL". The invariant culture keeps the output to plain digits and a
    ''' minus sign.
    ''' </summary>
    Private Function Codigo_Sql(ByVal Texto As String) As String
        Dim Codigo As Long
        If Long.TryParse(Trim(Texto), Codigo) Then
            Return Codigo.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

End Class
