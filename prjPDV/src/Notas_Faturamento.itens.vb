' Handles entry of one invoice item on a form that works with the parent invoice form
' frm_Notas_Faturamento. Picking a product runs a fixed chain: authorization, tax grade, nature
' code, prices, promotion, commission, FCI and stock. Each step reads header fields from the
' parent (payment form, emission date, price table, currency, carrier/wallet, client) and writes
' into this form's fields. Validating the nature code, unit value or quantity reloads taxes or
' recomputes the discount value from the discount percentage and ed_VlTotal. The toolbar buttons
' turn into key presses, so the form's keyboard handling does the actual work.
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports System.ComponentModel
Imports System.Reflection
Partial Public Class frm_Notas_Faturamento_Itens
    Inherits Form

    ''' <summary>
    ''' Runs after the product search closes. The order matters because several steps write
    ''' txt_VlUnitario and each later write overwrites the earlier one: the branch price table, then
    ''' the header price table, then average cost, then the promotion. Later steps read what earlier
    ''' ones filled, such as the tax grade and X_Unidade_Inteira.
    ''' </summary>
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""
            Cod_Tabela_Preco_Validar = ""
            ' If the client may not buy this product, the handler stops here, before any tax or
            ' price field is touched.
            If Not Funcoes.Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) Then Exit Sub
            ' False lets the tax grade fill txt_CME with its outgoing nature code, since the user
            ' has not chosen one yet.
            Get_Impostos(False)
            Get_Venda_Ordem()
            Get_Reducao_ICMS_Tipo()
            Get_Condicao_Especial()
            ' The quantity KeyPress handler reads this flag to choose between an integer-only and
            ' a decimal key filter.
            X_Unidade_Inteira = Funcoes.Get_Unidade_Inteira(txt_Produto.Text)

            txt_VlUnitario.Text = Funcoes.Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text,
                                                                  frm_Notas_Faturamento.txt_FrPagto.Text,
                                                                  frm_Notas_Faturamento.txt_DtEmissao.Text)

            Get_Tabela_Preco()
            ' The header price table applies only when the parent form holds a numeric table code.
            ' It also receives currency, wallet and client, so it can replace the branch table
            ' price just set.
            If IsNumeric(frm_Notas_Faturamento.txt_Tabela_Preco.Text) Then
                txt_VlUnitario.Text = Funcoes.Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Notas_Faturamento.txt_Tabela_Preco.Text,
                                                                              frm_Notas_Faturamento.txt_FrPagto.Text,
                                                                              frm_Notas_Faturamento.txt_DtEmissao.Text,
                                                                              frm_Notas_Faturamento.txt_Moeda.Text,
                                                                              frm_Notas_Faturamento.txt_Carteira.Text,
                                                                              frm_Notas_Faturamento.txt_Cliente.Text)
            End If

            If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) Then
                ' Takes the most recent positive quote for the header currency: TOP 1 ordered by
                ' DT_COTACAO descending, filtered by VL_COTACAO > 0.
                txt_VlUnitario_Moeda.Text = Funcoes.Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Notas_Faturamento.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ")
            End If

            ' When selling at average cost is enabled, the branch's average cost replaces any
            ' table price set above.
            If X_Preco_Venda_Custo_Medio Then
                txt_VlUnitario.Text = Funcoes.Busca_CustoMedio(txt_Produto.Text, frm_Notas_Faturamento.ed_Filial.Text)
            End If

            '' promoções ====================================================	
            txt_VlUnitario.Text = Funcoes.Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao,
                                                               Pr_Maximo_Desconto_Promocao, True, Promocao)

            ' Commission is recomputed for the current seller each time a product is picked, so a
            ' previous product's rate does not carry over.
            txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)

            ' FCI lookup only for numeric product codes; the tax routine below treats non-numeric
            ' codes as services.
            If IsNumeric(txt_Produto.Text) Then Get_NroFCI()
            If X_Exibir_Dados_Estoque Then
                Dim Ds_Produto As New DataSet()
                Ds_Produto = Funcoes.Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")
                ' The stock label updates only when the lookup returns a table with at least one
                ' row. Otherwise it keeps its previous text. The value is shown with five decimals
                ' and group separators of the current culture.
                If Ds_Produto.Tables.Count > 0 Then
                    If Ds_Produto.Tables(0).Rows.Count > 0 Then
                        lbl_Estoque.Text = "Estoque Disponível: " & Format(CDbl(Ds_Produto.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "#,#####0.00000")
                    End If
                End If
            End If
            ' Método Verifica se o item/Carteira estã liberada para venda 
            Funcoes.Get_Carteira_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_Carteira.Text)
            ' Método verifica se a forma de pagamento está liberada para venda
            Funcoes.Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_FrPagto.Text)
        Catch ex As Exception
            ' Errors are reported and not rethrown. A failure midway leaves the fields filled by
            ' earlier steps as they are.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' X_Buscou_CME is True when the nature code was already chosen, either typed and validated or
    ''' picked in the search. The grade then must not overwrite txt_CME. Only the first row of the
    ''' tax grade is read.
    ''' </summary>
    Private Sub Get_Impostos(ByVal X_Buscou_CME As Boolean)
        Try

            'Se for serviço não busca os dados da grade
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub

            ' Zeroed before the lookup so a product without PIS/COFINS rates doesn't inherit the
            ' previous product's values.
            Al_PIS = 0
            Al_COFINS = 0
            Ds_Grade_Tributaria = Funcoes.Get_Grade_Tributaria(Me, "", ed_Cliente.Text, txt_Produto.Text, Ds_UF_Entidade, False, 0, 0)

            'Preenchimento do Campo DS_OBS-Grade Tributaria
            'Limpando da variavel
            Ds_OBS_Grade_Tributaria = ""
            ' With no grade table or no row, the code falls back to Busca_Natureza and
            ' Get_Aliquota_ICMS. Busca_Natureza runs only if the code was not chosen and txt_CME
            ' is disabled.
            If Ds_Grade_Tributaria.Tables.Count > 0 Then
                If Ds_Grade_Tributaria.Tables(0).Rows.Count > 0 Then
                    ' The grade's nature code is copied only when the caller has not fixed one and
                    ' the grade value is numeric; an empty grade code leaves txt_CME untouched.
                    If (Not X_Buscou_CME) AndAlso (IsNumeric(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString)) Then
                        txt_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                        lbl_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                    End If

                    ' Reduction, ST margin and ICMS rates are copied as raw text. Formatting
                    ' happens later when the value fields are validated.
                    txt_PrReducao.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                    txt_PrReducaoST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMSST").ToString
                    txt_PrMargem_ST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                    txt_Aliquota_ICMS.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS").ToString
                    txt_AliquotaICMS_ST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                    ' PIS and COFINS keep zero unless the grade rate is positive. An empty value
                    ' makes the Double conversion throw, which lands in the Catch and skips the
                    ' rest of this row.
                    If CType(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString, Double) > 0 Then Al_PIS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString
                    If CType(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString, Double) > 0 Then Al_COFINS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString

                    'Incluindo o capo DS_OBSERVACOES como observação na NF
                    If Not Trim(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString) = "" AndAlso Ds_OBS_Grade_Tributaria.ToString.IndexOf(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString) < 0 Then
                        'Se a variavel estiver em branco
                        If Trim(Ds_OBS_Grade_Tributaria) = "" Then
                            Ds_OBS_Grade_Tributaria = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString
                        Else
                            'Incluindo o valor de DS_OBSERVACOES e separando cada observação por virgulae um espaço " ,"
                            Ds_OBS_Grade_Tributaria = Ds_OBS_Grade_Tributaria & ", " & Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString
                        End If
                    End If

                    'Incluindo variavel criada no rtb_observacoes caso ela ainda não tenha sido adicoinada-
                    If Not frm_Notas_Faturamento.txt_OBS.Text.Contains(Ds_OBS_Grade_Tributaria) Then
                        'Se rtb_observacoes estiver em branco
                        If Trim(frm_Notas_Faturamento.txt_OBS.Text) = "" Then
                            ' Runs only when the parent's OBS text does not already contain the
                            ' grade note. A blank OBS is replaced, otherwise ", " is the
                            ' separator: OBS "A" plus note "B" gives "A, B". Picking the same
                            ' product again adds nothing. An empty note counts as already
                            ' contained, so it is never appended.
                            frm_Notas_Faturamento.txt_OBS.Text = Ds_OBS_Grade_Tributaria
                        Else
                            'Incluindo o valor de DS_OBSERVACOES e separando cada observação por virgulae um espaço " ,"
                            frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & ", " & Ds_OBS_Grade_Tributaria
                        End If
                    End If

                Else
                    ' Fallback when the grade has a table but no row; same rule as the no-table
                    ' branch below.
                    If (Not X_Buscou_CME) AndAlso (txt_CME.Enabled = False) Then Busca_Natureza()
                    Get_Aliquota_ICMS()
                End If
            Else
                If (Not X_Buscou_CME) AndAlso (txt_CME.Enabled = False) Then Busca_Natureza()
                Get_Aliquota_ICMS()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the field while it holds no numeric code opens the nature search at once.
    ''' </summary>
    Private Sub txt_CME_GotFocus(sender As Object, e As EventArgs) Handles txt_CME.GotFocus
        ComFocus(txt_CME, "Código da Natureza.")
        If Not IsNumeric(txt_CME.Text) Then Busca_Natureza()
    End Sub

    Private Sub txt_CME_LostFocus(sender As Object, e As EventArgs) Handles txt_CME.LostFocus
        SemFocus(txt_CME)
    End Sub

    ''' <summary>
    ''' The configured search key, Cd_Campo_Pesq, opens the same search as the button.
    ''' </summary>
    Private Sub txt_CME_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_CME.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_CME_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The typed character is replaced by what Numeros returns for its character code.
    ''' </summary>
    Private Sub txt_CME_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_CME.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Looks up the typed nature code in TBL_CME. The query depends on the user's access setup. On
    ''' success, taxes and the sale-order data are reloaded.
    ''' </summary>
    Private Sub txt_CME_Validating(sender As Object, e As CancelEventArgs) Handles txt_CME.Validating
        Try
            Dim Rst As ADODB.Recordset
            Dim Sql As String
            ' An empty code shows the error but does not set e.Cancel, so focus can still leave
            ' the field.
            If txt_CME.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Código da Natureza é Obrigatório.")
                lbl_CME.Text = ""
                Exit Sub
            End If
            ' Text equal to txt_DescCampo is left unchecked.
            If txt_CME.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_CME.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza de Estoque."
                Application.DoEvents()
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Query choice: with Codigo_Usuario 0, any code of transaction 2 in the
                    ' company passes. If natures are not access-controlled, the code must also be
                    ' active and flagged for invoicing. If they are controlled, the group access
                    ' table is used when Cod_Grupo_Usuario is numeric, otherwise the per-user
                    ' access table.
                    If Not Codigo_Usuario = 0 Then
                        If Usa_Controle_Natureza_Estoque = 0 Then
                            Sql = "SELECT DS_CME FROM DBO.TBL_CME WHERE CD_CME = " & txt_CME.Text & " AND (X_ATIVO  = 1) AND (CD_TRANSACAO = 2) AND (X_FATURAMENTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                        ElseIf IsNumeric(Cod_Grupo_Usuario) Then
                            Sql = "SELECT dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME, dbo.TBL_CME.DS_CME, dbo.TBL_CME.X_II FROM dbo.TBL_CME INNER JOIN dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE ON dbo.TBL_CME.CD_CME = dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME WHERE (dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_GRUPO = " & Cod_Grupo_Usuario & ") AND (dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME = " & txt_CME.Text & ") AND (dbo.TBL_CME.CD_TRANSACAO = 2) AND (X_FATURAMENTO = 1) AND (dbo.TBL_CME.CD_EMPRESA = " & Codigo_Empresa & ")"
                        Else
                            Sql = "SELECT dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME, dbo.TBL_CME.DS_CME, dbo.TBL_CME.X_II FROM dbo.TBL_CME INNER JOIN dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE ON dbo.TBL_CME.CD_CME = dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME WHERE (dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CODUSUARIO = " & Codigo_Usuario & ") AND (dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME = " & txt_CME.Text & ") AND (dbo.TBL_CME.CD_TRANSACAO = 2) AND (X_FATURAMENTO = 1) AND (dbo.TBL_CME.CD_EMPRESA = " & Codigo_Empresa & ")"
                        End If
                    Else
                        Sql = "SELECT DS_CME FROM DBO.TBL_CME WHERE (CD_CME = " & txt_CME.Text & ") AND (CD_TRANSACAO = 2) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                    End If
                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                    Sql = String.Empty
                    ' An unknown code sets e.Cancel, keeping focus in the field until it is
                    ' corrected.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Nenhuma Natureza com este Código.")
                        e.Cancel = True
                    Else
                        ' DS_CME is read while the recordset is still open. The later Close must
                        ' stay after this read.
                        lbl_CME.Text = !DS_CME.Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "")
                        ' True keeps the code just validated from being replaced by the grade's
                        ' default nature.
                        Get_Impostos(True)
                        Get_Venda_Ordem()
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                ' Non-numeric text flags the error but, unlike an unknown code, does not cancel
                ' validation.
                lbl_CME.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Código da Natureza é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' After the search, taxes reload with True so the chosen nature is kept, then the sale-order
    ''' data is refreshed.
    ''' </summary>
    Private Sub btn_CME_Click(sender As Object, e As EventArgs) Handles btn_CME.Click
        frm_Nome = Me.Name
        Centra_Pesquisa(frm_PesqCME, "frm_CME")
        Get_Impostos(True)
        Get_Venda_Ordem()
    End Sub

    ''' <summary>
    ''' Each toolbar button sends its configured key, wrapped in braces, through SendKeys. The
    ''' action runs through the same key handling as the keyboard shortcut. The keystroke goes to
    ''' whatever window has focus.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus receives the field's help text.
    ''' </summary>
    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.")
    End Sub

    ''' <summary>
    ''' The price table search opens only when a numeric product code is present.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try

            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_TabelaPreco_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Typing is blocked when there is no numeric product code. NumerosD also gets the field's
    ''' current text, so it can judge the character against what is already typed.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        If Not IsNumeric(txt_Produto.Text) Then e.Handled = True
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario)
    End Sub

    ''' <summary>
    ''' Recomputes the discount value from the percentage after the unit value changes. Example:
    ''' ed_VlTotal 200 and 5% give 200 × 0.05 = 10. A total of zero or less clears both discount
    ''' fields. Formata_Campos runs before and after so the text converts to Double and the result
    ''' is formatted.
    ''' </summary>
    Private Sub txt_VlUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            If txt_VlUnitario.Text = txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
            If CType(txt_PrDesconto.Text, Double) > 0 Then
                If CType(ed_VlTotal.Text, Double) > 0 Then
                    txt_VlDesconto.Text = CType(ed_VlTotal.Text, Double) * (CType(txt_PrDesconto.Text, Double) / 100)
                Else
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Text = 0
                End If
                Formata_Campos()
            End If
            ' The minimum sale value check runs after the discount has been recomputed.
            Get_Valor_Minimo_Venda()
            ' The labels are cleared because a typed value no longer comes from a price table.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus receives the field's help text.
    ''' </summary>
    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.")
    End Sub

    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade)
    End Sub

    Private Sub txt_NrQuantidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_NrQuantidade.KeyDown
    End Sub

    ''' <summary>
    ''' Integer units accept whole digits only through Numeros. Other units use the decimal filter
    ''' NumerosD.
    ''' </summary>
    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        If Not IsNumeric(txt_Produto.Text) Then e.Handled = True
        If X_Unidade_Inteira = False Then
            e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub

    ''' <summary>
    ''' Quantity changes also set the delivered quantity and may apply a quantity-based discount
    ''' before the discount value is recomputed from ed_VlTotal.
    ''' </summary>
    Private Sub txt_NrQuantidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try

            If txt_NrQuantidade.Text = txt_DescCampo Then Exit Sub
            Formata_Campos()
            ' The error is cleared only for a positive quantity. Zero or negative keeps any error
            ' already shown.
            If CType(txt_NrQuantidade.Text, Double) > 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            ' The delivered quantity starts equal to the ordered quantity.
            If IsNumeric(txt_NrQuantidade.Text) Then txt_NrQuantidade_Entregue.Text = txt_NrQuantidade.Text

            ' Get_Desconto_Quantidade receives the discount fields themselves, so it can fill them
            ' before the percentage check below.
            If X_Utiliza_Desconto_Quantidade = True Then
                Get_Desconto_Quantidade(txt_Produto.Text, txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_VlDesconto, txt_PrDesconto)
            End If

            ' Unlike the unit value check, a zero percentage here also zeroes the discount value.
            ' Example: total 150 and 10% give 15; 0% gives 0 and 0.
            If CType(txt_PrDesconto.Text, Double) > 0 Then
                If CType(ed_VlTotal.Text, Double) > 0 Then
                    txt_VlDesconto.Text = CType(ed_VlTotal.Text, Double) * (CType(txt_PrDesconto.Text, Double) / 100)
                Else
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Text = 0
                End If
            Else
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0
            End If
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
End Class
