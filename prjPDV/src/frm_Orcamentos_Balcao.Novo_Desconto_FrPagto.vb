' Works on the quote identified by lbl_Cod, covering its stored product and service rows and the
' discount fields tied to the payment method in txt_FrPagto. Novo resets the form for a new
' record, first offering to save when btn_Editar is disabled, then reformatting fields, buttons,
' extra information, the current row and the item grid. Atualizar_Venda_Indice_FrPagto reprices
' each stored product and service row through ADO recordsets on the shared connection CnBanco and
' writes unit prices and totals back row by row. Get_Verifica_Percentual_Desconto_FrPagto reads
' the payment method's discount limits and may clear the discount, suggest one, or send it to
' frm_Autoriza_Credito. After that form closes, the shared X_Autorizou_Credito flag decides
' whether the discount is kept.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Reflection
Imports prj_PDV.Formularios
Imports Mivorio.Extensores

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Comando chooses the entry path. With 0 the method checks btn_Novo and may offer a save. With
    ''' 2 it closes the open TbCabecalho recordset. Any other value skips both steps and goes
    ''' straight to the reset sequence.
    ''' </summary>
    Private Sub Novo(Comando As Byte)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' DoEvents lets the status bar repaint before the reset runs, so the waiting message
            ' actually appears.
            Application.DoEvents()

            If Comando = 0 Then

                ' With Comando 0 and btn_Novo disabled the call does nothing, and the status text
                ' stays on the waiting message.
                If Not btn_Novo.Enabled Then
                    Return
                End If

                ' A disabled btn_Editar is the condition for offering Gravar(0) before the reset.
                ' If the user answers No, the form is reset without saving.
                If Not btn_Editar.Enabled = True Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Gravar(0)
                    End If
                End If

            End If

            If Comando = 2 Then
                ' A State of 1 means the recordset is open. Closing it here keeps the previous
                ' header from staying attached to the new record.
                If TbCabecalho.State = 1 Then TbCabecalho.Close()
            End If

            ' The reset runs in a fixed order: type cast, field formatting, item and main button
            ' states, then extra information with code -1.
            Type_Cast(Me)

            Formata_Campos()
            Controla_Botoes_Itens(1)

            Controla_Botoes(1)

            Set_Informacoes_Extras(Me, -1, New Opcoes_Informacoes_Extras(True))

            ' Linha_Atual returns to 0 before Carrega_Grid_Itens, so the reloaded grid starts from
            ' its first row.
            Linha_Atual = 0

            Carrega_Grid_Itens()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The error text carries the method name so the failing step can be identified.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reprices every product and service row stored for the current quote using the payment-method
    ''' index values Pr_Indice_Forma_Pagamento and Nr_Metodo_Calculo_Indice_Forma_Pagamento. The
    ''' results are written directly to the database.
    ''' </summary>
    Private Sub Atualizar_Venda_Indice_FrPagto(Codigo_Lancamento As String)

        ' Both recordsets are declared outside Try so the Catch block can cancel a pending edit
        ' and close them.
        Dim TbOrcamentoItens As New ADODB.Recordset
        Dim TbOrcamentoServicos As New ADODB.Recordset

        Try

            Dim SQL As String = String.Empty
            Dim Pr_Produto As String = String.Empty
            Dim Qt_Quantidade As String = String.Empty
            Dim VL_Desconto As String = String.Empty
            Dim PR_DESCONTO As String = String.Empty
            Dim VL_M2 As String = String.Empty
            ' Long.Parse turns lbl_Cod into plain digits before it is joined into the SQL, for
            ' example " 007" becomes "7". Text that is not an integer throws and goes to the Catch
            ' block.
            Dim Codigo_Orcamento As String = Long.Parse(lbl_Cod.Text, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)

            'PRODUTOS
            With TbOrcamentoItens
                .ActiveConnection = CnBanco
                ' CursorLocation 3 gives a client-side cursor, so RecordCount holds a real count
                ' that can be tested.
                .CursorLocation = 3

                If .State = 1 Then .Close()

                SQL = "SELECT * FROM dbo.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Codigo_Orcamento

                Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, TbOrcamentoItens, SQL)

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' Field values are held as strings, and the arithmetic below relies on
                        ' Visual Basic's implicit conversion back to numbers.
                        Qt_Quantidade = !NR_QUANTIDADE.Value
                        VL_Desconto = !VL_DESCONTO.Value
                        PR_DESCONTO = !PR_DESCONTO.Value
                        VL_M2 = !VL_M2.Value

                        ' Get_Valor_Venda_Carteira(2) returning 2 selects the VL_VENDA_DOIS
                        ' column; any other result uses VL_VENDA.
                        If Get_Valor_Venda_Carteira(2) = 2 Then
                            Pr_Produto = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, "", "VL_VENDA_DOIS", "SEL_MATERIAIS", "CD_MATERIAL = " & !CD_MATERIAL.Value, "", "", False)
                        Else
                            Pr_Produto = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, "", "VL_VENDA", "SEL_MATERIAIS", "CD_MATERIAL = " & !CD_MATERIAL.Value, "", "", False)
                        End If

                        ' The price is built in layers: first the base material price, then the
                        ' branch price table, then the header price table.
                        Pr_Produto = Get_Tabela_Preco_Filial(!CD_MATERIAL.Value, Pr_Produto, lbl_Tabela_Preco.Text,
                                                             txt_FrPagto.Text, txt_DtEmissao.Text)

                        ' For products the header price table applies only when txt_Tabela_Preco
                        ' is numeric. Services apply it unconditionally.
                        If IsNumeric(txt_Tabela_Preco.Text) Then
                            Pr_Produto = Get_Tabela_Preco_Cabecalho_Lcto(!CD_MATERIAL.Value, Pr_Produto, txt_Tabela_Preco.Text,
                                                                         txt_FrPagto.Text, txt_DtEmissao.Text, "", txt_Carteira.Text, "")
                        End If

                        ' The row is written from Pr_Produto, VL_Desconto and PR_DESCONTO as they
                        ' stand after this call.
                        Calcula_Venda_Indice_FrPagto(Me, Pr_Produto, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                                                     Qt_Quantidade, VL_Desconto, PR_DESCONTO)

                        !VL_UNITARIO.Value = CDbl(Pr_Produto)
                        !VL_UNITARIO_LIQUIDO.Value = CDbl(Pr_Produto)
                        !VL_DESCONTO.Value = CDbl(VL_Desconto)
                        !PR_DESCONTO.Value = CDbl(PR_DESCONTO)

                        ' When VL_M2 is positive the total is quantity × VL_M2 × price, for
                        ' example 2 × 1.5 × 10 = 30. Otherwise it is quantity × price, for example
                        ' 2 × 10 = 20.
                        If VL_M2 > 0 Then
                            !VL_TOTAL.Value = (Qt_Quantidade * VL_M2) * Pr_Produto
                        Else
                            !VL_TOTAL.Value = Qt_Quantidade * Pr_Produto
                        End If

                        ' Each row is updated before MoveNext, so every repriced row is committed
                        ' on its own.
                        .Update()
                        .MoveNext()

                    Loop

                End If

                .Close()

            End With
            TbOrcamentoItens = Nothing

            'SERVIÇOS
            With TbOrcamentoServicos
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                If .State = 1 Then .Close()

                SQL = "SELECT * FROM dbo.TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & Codigo_Orcamento

                Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, TbOrcamentoServicos, SQL)

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        Qt_Quantidade = !NR_QUANTIDADE.Value

                        ' Services always start from VL_VENDA in SEL_SERVICOS; the wallet check
                        ' used for products does not apply here.
                        Pr_Produto = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, "", "VL_VENDA", "SEL_SERVICOS", "CD_SERVICO = " & !CD_SERVICO.Value, "", "", False)

                        Pr_Produto = Get_Tabela_Preco_Filial(!CD_SERVICO.Value, Pr_Produto, lbl_Tabela_Preco.Text,
                                                             txt_FrPagto.Text, txt_DtEmissao.Text)

                        Pr_Produto = Get_Tabela_Preco_Cabecalho_Lcto(!CD_SERVICO.Value, Pr_Produto, txt_Tabela_Preco.Text,
                                                                     txt_FrPagto.Text, txt_DtEmissao.Text, "", txt_Carteira.Text, "")

                        Calcula_Venda_Indice_FrPagto(Me, Pr_Produto, Pr_Indice_Forma_Pagamento, Nr_Metodo_Calculo_Indice_Forma_Pagamento,
                                                         Qt_Quantidade, VL_Desconto, PR_DESCONTO)

                        !VL_UNITARIO.Value = CDbl(Pr_Produto)
                        !VL_TOTAL.Value = Qt_Quantidade * Pr_Produto

                        .Update()
                        .MoveNext()

                    Loop

                End If

                .Close()

            End With
            TbOrcamentoItens = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            If TbOrcamentoItens IsNot Nothing AndAlso TbOrcamentoItens.State = 1 Then
                ' A pending edit is cancelled before Close, because an unsaved row would otherwise
                ' block closing the recordset.
                If TbOrcamentoItens.EditMode <> 0 Then TbOrcamentoItens.CancelUpdate()
                TbOrcamentoItens.Close()
            End If
            If TbOrcamentoServicos IsNot Nothing AndAlso TbOrcamentoServicos.State = 1 Then
                If TbOrcamentoServicos.EditMode <> 0 Then TbOrcamentoServicos.CancelUpdate()
                TbOrcamentoServicos.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks the quote's discount against the payment method's rules. X_Verifica_Valor enables the
    ''' cap on the discount amount, and X_Verifica_Percentual enables the cap on the discount
    ''' percentage.
    ''' </summary>
    Private Sub Get_Verifica_Percentual_Desconto_FrPagto(Optional ByVal X_Verifica_Valor As Boolean = False, Optional ByVal X_Verifica_Percentual As Boolean = False)

        Try

            ' The method exits silently when there is no numeric quote code or the payment code is
            ' not an integer.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Dim Codigo_Forma_Pagamento As Long
            If Not Long.TryParse(txt_FrPagto.Text, NumberStyles.Integer, CultureInfo.InvariantCulture, Codigo_Forma_Pagamento) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Desconto Forma de Pagamento."
            Application.DoEvents()

            Dim TbFrPagto As New ADODB.Recordset
            Dim SQL As String = ""

            With TbFrPagto
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                If .State = 1 Then .Close()

                ' Only payment methods flagged X_SOMENTE_VENDA = 1 match. With no row, the
                ' discount fields are left unchanged.
                SQL = "SELECT VL_MAXIMO_DESCONTO, PR_MAXIMO_DESCONTO, PR_DESCONTO_SUGERIDO, VL_MINIMO_VENDA_PERMITIR_DESCONTO " _
                      & "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " _
                      & "WHERE CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento.ToString(CultureInfo.InvariantCulture) & " AND (X_SOMENTE_VENDA = 1)"

                Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, TbFrPagto, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then

                    ' The minimum sale value is enforced only when it is positive. For example,
                    ' with a minimum of 100, products of 60 and services of 30 total 90, so any
                    ' discount is cleared and the method returns.
                    If CDbl(!VL_MINIMO_VENDA_PERMITIR_DESCONTO.Value) > 0 Then

                        If (CDbl(txt_PrDesconto.Text) > 0 Or CDbl(txt_VlDesconto.Text) > 0) AndAlso
                            CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text) < CDbl(!VL_MINIMO_VENDA_PERMITIR_DESCONTO.Value) Then
                            MsgBox("DESCONTO NÃO PERMITIDO!" & vbNewLine &
                                   "VALOR DE VENDA INFERIOR AO MINIMO PERMITIDO!" & vbNewLine &
                                   "Total Produtos/Serviços: " & Format(CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text), "Standard") & vbNewLine &
                                   "Valor Mínimo de Venda: " & Format(CDbl(!VL_MINIMO_VENDA_PERMITIR_DESCONTO.Value), "Standard"),
                                   vbExclamation + vbOKOnly, My.Application.Info.Title)

                            txt_PrDesconto.Text = 0
                            txt_VlDesconto.Text = 0

                            Formata_Campos()

                            .Close()
                            frm_Principal.st_Status.Text = "Pronto."
                            Exit Sub
                        End If
                    End If

                    ' A positive suggested percentage overwrites whatever percentage was typed.
                    ' The amount is taken from products alone, for example 5% of 200 = 10, and
                    ' services are ignored.
                    If CDbl(!PR_DESCONTO_SUGERIDO.Value) > 0 Then

                        txt_PrDesconto.Text = !PR_DESCONTO_SUGERIDO.Value

                        If CDbl(txt_PrDesconto.Text) > 0 Then
                            txt_VlDesconto.Text = CDbl(ed_VlProdutos.Text) * (txt_PrDesconto.Text / 100)
                        Else
                            txt_VlDesconto.Text = 0
                        End If

                    End If

                    ' Once X_Autorizou_Credito is true, both cap checks are skipped, so an earlier
                    ' authorisation lets any later discount pass.
                    If Not X_Autorizou_Credito Then

                        If X_Verifica_Valor Then
                            ' A configured maximum of zero means there is no cap on the amount.
                            If CDbl(!VL_MAXIMO_DESCONTO.Value) > 0 Then
                                If CDbl(txt_VlDesconto.Text) > CDbl(!VL_MAXIMO_DESCONTO.Value) Then

                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                           "Valor Máximo de Desconto Configurado: " & !VL_MAXIMO_DESCONTO.Value, vbExclamation + vbOKOnly,
                                           My.Application.Info.Title)

                                    ' frm_Chamou is set to this form's name plus "_Desconto" just
                                    ' before the authorisation form opens.
                                    frm_Chamou = Me.Name & "_Desconto"

                                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                    ' If the flag is still false once the authorisation form
                                    ' closes, both discount fields are zeroed and an error is
                                    ' shown on the field. Otherwise any earlier error is cleared.
                                    If Not X_Autorizou_Credito Then
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                        txt_PrDesconto.Text = 0
                                        txt_VlDesconto.Text = 0
                                        txt_VlDesconto.Focus()
                                    Else
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
                                    End If

                                End If
                            End If
                        End If

                        If X_Verifica_Percentual Then

                            ' A maximum percentage of zero disables this check, just as a zero
                            ' maximum amount disables the one above.
                            If CDbl(!PR_MAXIMO_DESCONTO.Value) > 0 Then
                                If CDbl(txt_PrDesconto.Text) > CDbl(!PR_MAXIMO_DESCONTO.Value) Then

                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbNewLine &
                                           "Percentual Máximo de Desconto Configurado: " & !PR_MAXIMO_DESCONTO.Value, vbExclamation + vbOKOnly,
                                           My.Application.Info.Title)

                                    frm_Chamou = Me.Name & "_Desconto"

                                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                                    If Not X_Autorizou_Credito Then
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual.")
                                        txt_PrDesconto.Text = 0
                                        txt_VlDesconto.Text = 0
                                        txt_PrDesconto.Focus()
                                    Else
                                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                                    End If

                                End If
                            End If
                        End If

                    End If

                    ' Formata_Campos runs again so that any suggested or cleared discount appears
                    ' formatted.
                    Formata_Campos()

                End If

                .Close()

            End With
            TbFrPagto = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
