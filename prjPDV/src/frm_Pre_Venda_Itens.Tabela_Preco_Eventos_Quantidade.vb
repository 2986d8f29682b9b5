' Handles the item-entry side of the pre-sale form: it looks up the customer's price table, checks
' the minimum sale price, handles events for the quantity and total fields, reopens a grid item on
' double-click, and loads user and branch settings. Each database step uses an ADODB client-side
' recordset that is opened through Abrir_RecordSet, read, and then closed. SQL text is built by
' concatenation, and every typed value passes through Valor_Numerico_Sql first. Get_Tabela_Preco
' fills the unit price and discount fields. Get_Valor_Minimo_Venda and the quantity validation
' then read those fields to check the minimum price and recompute the discount.
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio.PDV

Partial Public Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by Carrega_Configuracoes_Filial only when the column holds a number; the default of zero
    ''' leaves the grid's quantity format unchanged.
    ''' </summary>
    Private Numero_Casas_Decimais_Quantidade As Integer

    ''' <summary>
    ''' Resolves the customer's price table and loads the unit price and discount for the current
    ''' product into the form's fields, writing nothing when no row with a positive price is found.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Try

            ' A non-numeric product code ends the lookup early and leaves every price field as it
            ' was.
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub

            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            ' DoEvents lets the status text repaint before the blocking queries run.
            Application.DoEvents()

            Dim dt_Consulta As New ADODB.Recordset, strSQL As String
            With dt_Consulta
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT CD_TABELA_PRECO FROM DBO.TBL_ENTIDADES " &
                         "WHERE CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Pre_Venda.txt_Cliente.Text)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                strSQL = ""

                ' The branch/company view is tried only when the customer row exists but its own
                ' table code is not numeric (for example NULL); if the customer row is missing,
                ' there is no fallback.
                If .RecordCount > 0 Then
                    If Not IsNumeric(.Fields.Item("CD_TABELA_PRECO").Value) Then
                        .Close()

                        strSQL = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS " &
                                 "WHERE CD_FILIAL = " & Codigo_Filial & " " &
                                 "AND CD_EMPRESA = " & Codigo_Empresa & " " &
                                 "AND CD_ENTIDADE = " & Valor_Numerico_Sql(frm_Pre_Venda.txt_Cliente.Text)
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                        strSQL = ""
                    End If
                End If

                ' This check reads whichever recordset was opened last: the customer row or the
                ' branch view.
                If .RecordCount > 0 Then
                    If IsNumeric(.Fields.Item("CD_TABELA_PRECO").Value) Then
                        Dim cod_tabela_preco As Long = CLng(.Fields.Item("CD_TABELA_PRECO").Value)

                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                        Application.DoEvents()

                        .Close()

                        ' Matches a row tied to either the payment form or the portfolio; a blank
                        ' field becomes NULL, and a comparison with NULL matches no row under
                        ' standard SQL null rules.
                        strSQL = "SELECT VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                                 "WHERE CD_TABELA_PRECO = " & cod_tabela_preco & " " &
                                 "AND CD_MATERIAL = " & Valor_Numerico_Sql(txt_Produto.Text) & " " &
                                 "AND (CD_FORMA_PAGAMENTO = " & Valor_Numerico_Sql(frm_Pre_Venda.txt_FrPagto.Text) & " " &
                                 "OR CD_CARTEIRA = " & Valor_Numerico_Sql(frm_Pre_Venda.txt_Carteira.Text) & ")"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                        strSQL = ""
                        If .RecordCount > 0 Then
                            ' A specific row with a zero price writes nothing and does not fall
                            ' through to the generic query, because that query runs only when no
                            ' row was returned.
                            If CDbl(.Fields.Item("VL_UNITARIO").Value) > 0 Then
                                lbl_Tabela_Preco.Text = cod_tabela_preco
                                Cod_Tabela_Preco_Validar = cod_tabela_preco

                                txt_VlUnitario.Text = .Fields.Item("VL_UNITARIO").Value
                                txt_PrDesconto.Text = .Fields.Item("PR_DESCONTO").Value
                                If CDbl(txt_PrDesconto.Text) > 0 Then
                                    ' Discount equals price times quantity times percent; for
                                    ' example, 10 × 3 × (5 / 100) = 1.5.
                                    txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                                End If
                            End If
                        Else
                            ' Fallback to the product's generic price: only rows with neither a
                            ' payment form nor a portfolio qualify.
                            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                            Application.DoEvents()

                            .Close()
                            strSQL = "SELECT VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                                     "WHERE CD_TABELA_PRECO = " & cod_tabela_preco & " " &
                                     "AND CD_MATERIAL = " & Valor_Numerico_Sql(txt_Produto.Text) & " " &
                                     "AND CD_FORMA_PAGAMENTO IS NULL " &
                                     "AND CD_CARTEIRA IS NULL"
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                            strSQL = ""
                            If .RecordCount > 0 Then
                                If CDbl(.Fields.Item("VL_UNITARIO").Value) > 0 Then
                                    lbl_Tabela_Preco.Text = cod_tabela_preco
                                    Cod_Tabela_Preco_Validar = cod_tabela_preco
                                    txt_VlUnitario.Text = .Fields.Item("VL_UNITARIO").Value
                                    txt_PrDesconto.Text = .Fields.Item("PR_DESCONTO").Value
                                    If CDbl(txt_PrDesconto.Text) > 0 Then
                                        txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Closes the last recordset opened, whichever branch was taken.
                .Close()
            End With
            dt_Consulta = Nothing

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' An exception skips the "Pronto." status, so the waiting message stays on screen.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False when the net price is below the minimum and either the credit authorization or
    ''' the reason text is missing. Returns True when the product code is not numeric or the price
    ''' is acceptable. An exception also ends with False, the function's default value.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda() As Boolean
        Try
            Formata_Campos()

            If IsNumeric(txt_Produto.Text) Then
                ' Because division binds tighter than subtraction, the value checked is the unit
                ' price minus the per-unit discount: 10 − 1.5 / 3 = 9.5.
                If Not Verifica_Valor_Minimo(txt_Produto.Text, CStr(CDbl(txt_VlUnitario.Text) - CDbl(txt_VlDesconto.Text) / CDbl(txt_NrQuantidade.Text)),
                                             lbl_Tabela_Preco.Text, frm_Pre_Venda.txt_Carteira.Text, frm_Pre_Venda.txt_FrPagto.Text, False, 0) Then
                    ' frm_Chamou is set before frm_Autoriza_Credito opens, and X_Autorizou_Credito
                    ' is read afterwards as that form's outcome.
                    frm_Chamou = Me.Name & "_Valor_Minimo_Venda"
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If Not X_Autorizou_Credito Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    End If

                    ' The reason field is shown whether or not authorization was granted, since a
                    ' reason is required in both cases.
                    txt_Motivo_VlUnitario.Visible = True
                    lab_Motivo_VlUnitario.Visible = True
                    If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                    End If
                    If txt_Motivo_VlUnitario.Visible Then txt_Motivo_VlUnitario.Focus()

                    ' Both conditions must hold to pass: an authorization and a non-blank reason.
                    If X_Autorizou_Credito = False Or Trim(txt_Motivo_VlUnitario.Text) = "" Then
                        Return False
                    End If
                Else
                    ' When the price is acceptable, any earlier reason and its error marks are
                    ' cleared.
                    txt_Motivo_VlUnitario.Text = ""
                    txt_Motivo_VlUnitario.Visible = False
                    lab_Motivo_VlUnitario.Visible = False

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If
                ' The flag is reset after each check so that a later check cannot reuse this
                ' authorization.
                X_Autorizou_Credito = False
            End If

            Return True
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function
    Private Sub txt_NrQuantidade_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub
    ''' <summary>
    ''' Keystrokes are marked handled when no product is chosen, but the character is still run
    ''' through the filters below.
    ''' </summary>
    Private Sub txt_NrQuantidade_KeyPress(sender As Object,
                                          e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        If Not IsNumeric(txt_Produto.Text) Then
            e.Handled = True
        End If

        ' X_Unidade_Inteira selects the whole-number filter; otherwise NumerosD also receives the
        ' current text of the active control.
        If X_Unidade_Inteira = False Then
            e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub
    Private Sub txt_NrQuantidade_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, 1)
    End Sub
    ''' <summary>
    ''' Returns True only when a product and lbl_ID are filled, the state shown is SC, the branch
    ''' has at least one printer according to PdvRepositorio, and the product code already appears
    ''' in the grid.
    ''' </summary>
    Private Function VerificarExistenciaItem()
        If String.IsNullOrEmpty(txt_Produto.Text) OrElse
            String.IsNullOrEmpty(lbl_ID.Text) OrElse
            (frm_Principal.st_UF.Text <> "SC") OrElse
            (frm_Principal.st_UF.Text = "SC" AndAlso
             New PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia()).BuscarQuantidadeImpressoras(Codigo_Filial) <= 0) Then Return False

        For x As Integer = 0 To dgv_Detalhamento.RowCount - 1
            ' Compares the grid cell value with the typed product code; the first match ends the
            ' scan.
            If dgv_Detalhamento.Rows(x).Cells("CD_PRODUTO").Value = txt_Produto.Text Then Return True
        Next
        Return False
    End Function
    Private Sub txt_NrQuantidade_Validating(sender As Object,
                                            e As System.ComponentModel.CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            ' Text equal to txt_DescCampo is treated as the placeholder, so no validation runs.
            If txt_NrQuantidade.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()
            ' For an item already in the grid under those conditions, the quantity is put back to
            ' itemQuantidadeOriginal after the warning.
            If (VerificarExistenciaItem()) Then
                Dim mensagem = New System.Text.StringBuilder
                mensagem.AppendLine("CONFORME LEGISLAÇÃO DO PAF-ECF, REQUISITO V:")
                mensagem.AppendLine("Não é permitido realizar a alteração da quantidade do item.")

                Call MsgBox(mensagem.ToString(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                txt_NrQuantidade.Text = itemQuantidadeOriginal
                Call Formata_Campos()
            End If
            ' e.Cancel is never set, so focus always leaves the field; a positive quantity only
            ' clears the error mark.
            If CDbl(txt_NrQuantidade.Text) > 0 Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If
            ' The discount is recomputed from the total instead of from price × quantity: a total
            ' of 30 at 5% gives 1.5. A total of zero or less clears both the value and the
            ' percentage.
            If CDbl(txt_PrDesconto.Text) > 0 Then
                If CDbl(ed_VlTotal.Text) > 0 Then
                    txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                Else
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Text = 0
                End If
                Call Formata_Campos()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlTotal_GotFocus(sender As System.Object, e As System.EventArgs) Handles ed_VlTotal.GotFocus
        ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
    End Sub
    ''' <summary>
    ''' The total field always uses the decimal filter, whatever the unit type.
    ''' </summary>
    Private Sub txt_VlTotal_KeyPress(sender As Object,
                                     e As System.Windows.Forms.KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlTotal_LostFocus(sender As System.Object, e As System.EventArgs) Handles ed_VlTotal.LostFocus
        SemFocus(ed_VlTotal, 1)
    End Sub
    Private Sub txt_VlTotal_Validating(sender As Object,
                                       e As System.ComponentModel.CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            ' Skips formatting while the field still shows the placeholder text.
            If ed_VlTotal.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Reopens the double-clicked item through Localizar, then restores the scroll position and
    ''' selection so the grid does not jump.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object,
                                             e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                ' The top visible row is read before the empty-grid check, because it is needed to
                ' restore the view after Localizar.
                iTopRow = .FirstDisplayedScrollingRowIndex
                If dgv_Detalhamento.RowCount <= 0 Then
                    Exit Sub
                End If

                ' Localizar reads Codigo_Pesquisado; Linha_Atual is kept so the same row can be
                ' selected again afterwards.
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells.Item("CD_ITEM").Value
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index

                Localizar()

                .FirstDisplayedScrollingRowIndex = iTopRow
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the current user's permission to change the price and the user's maximum discount
    ''' percentage into shared variables.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."
            Application.DoEvents()

            Dim dt_Consulta As New ADODB.Recordset, strSQL As String
            With dt_Consulta
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT X_ALTERA_VALOR_PRE_VENDA, PR_MAXIMO_DESCONTO_SAIDAS FROM DBO.TBL_USUARIOS " &
                         "WHERE CD_CODUSUARIO = " & Codigo_Usuario
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                strSQL = ""

                ' The first row is read without checking RecordCount, so a missing user raises an
                ' error that is passed to Trata_Erros, and the settings keep their previous
                ' values.
                X_Altera_Valor_Pre_Venda = CBool(.Fields.Item("X_ALTERA_VALOR_PRE_VENDA").Value)
                Pr_Maximo_Desconto_Usuario = .Fields.Item("PR_MAXIMO_DESCONTO_SAIDAS").Value

                .Close()
            End With
            dt_Consulta = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the branch's decimal places for quantity and unit price and applies them to the grid's
    ''' column formats.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações da Filial."
            Application.DoEvents()

            Dim dt_Consulta As New ADODB.Recordset, strSQL As String
            With dt_Consulta
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                strSQL = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO FROM DBO.TBL_EMPRESAS_FILIAIS " &
                         "WHERE CD_FILIAL = " & Codigo_Filial & " " &
                         "AND CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, dt_Consulta, strSQL)
                strSQL = ""

                ' A non-numeric value, such as NULL, keeps the earlier setting.
                If IsNumeric(.Fields.Item("NR_CASAS_DECIMAIS_QUANTIDADES").Value) Then
                    Numero_Casas_Decimais_Quantidade = CInt(.Fields.Item("NR_CASAS_DECIMAIS_QUANTIDADES").Value)
                End If
                If IsNumeric(.Fields.Item("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) Then
                    Numero_Casas_Decimais_Vl_Unitario = CInt(.Fields.Item("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value)
                End If

                ' For example, 3 decimal places gives the format "n3": a number with group
                ' separators and three decimals.
                If Numero_Casas_Decimais_Quantidade > 0 Then
                    dgv_Detalhamento.Columns.Item("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
                End If
                If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                    dgv_Detalhamento.Columns.Item("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
                End If

                .Close()
            End With
            dt_Consulta = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Turns typed text into a SQL numeric literal. IsNumeric and CDec read the current culture,
    ''' but the output always uses a dot, so "1,5" under a comma-decimal culture becomes 1.5.
    ''' Non-numeric or empty text becomes the keyword NULL.
    ''' </summary>
    Private Function Valor_Numerico_Sql(valor As String) As String
        If IsNumeric(valor) Then Return CDec(valor).ToString(Globalization.CultureInfo.InvariantCulture)
        Return "NULL"
    End Function
End Class
