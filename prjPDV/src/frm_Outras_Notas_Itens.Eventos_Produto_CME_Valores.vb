' Handles the events of the item-entry part of frm_Outras_Notas_Itens, which reads its header data
' from frm_Outras_Notas. Choosing a product fills the unit price through a chain of lookups, each
' overwriting txt_VlUnitario, then fills the tax fields from the tax grid or from fallback
' lookups. The nature code in txt_CME is checked against TBL_CME, limited by the operation
' direction and by the access list of the user or the user's group. Toolbar buttons turn clicks
' into key presses, and the numeric fields filter each keystroke and reformat on Validating. The
' handlers share form-level state such as Ds_Grade_Tributaria, Al_PIS, Al_COFINS and
' X_Unidade_Inteira.
Imports System.ComponentModel
Imports ADODB
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Bibliotecas.LcMod1
Imports Mivorio.Empresarial.Negocios.Notas_Itens
Imports Mivorio.Empresarial_Arquivos
Imports Mivorio.Empresarial.BD.ConexaoBd

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after the product search and builds the unit price in steps, each replacing
    ''' txt_VlUnitario. The steps are the document-type price, then the branch price table (which
    ''' receives the current value as its second argument), then the average cost when
    ''' X_Preco_Venda_Custo_Medio is set, then the promotion price for SAÍDA only. frm_Nome is set
    ''' before the search call so that call is made while it holds this form's name.
    ''' </summary>
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            txt_VlUnitario.Text = Get_Valor_Unitario_Tipo_Documento(frm_Outras_Notas.txt_TipoDoc.Text, txt_Produto.Text, frm_Outras_Notas.ed_Filial.Text)

            ' The user cannot type a nature code into a disabled txt_CME, so it is looked up
            ' automatically here before the taxes are read. In this branch Get_Aliquota_Funrural
            ' runs twice, here and again below.
            If txt_CME.Enabled = False Then
                Busca_Natureza()
                Get_Aliquota_Funrural()
            End If

            ' False lets the tax grid overwrite txt_CME, since no nature code has been chosen by
            ' hand on this path.
            Get_Impostos(False)
            Get_Aliquota_Funrural()
            Get_Reducao_ICMS()

            ' The result decides which keystroke filter txt_NrQuantidade_KeyPress applies: whole
            ' numbers only or decimals.
            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, "", "", frm_Outras_Notas.txt_DtEmissao.Text)
            If X_Preco_Venda_Custo_Medio Then
                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Outras_Notas.ed_Filial.Text)
            End If

            'Chamada para data de verificação se é promoção ou não.
            If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then
                ' Only outgoing operations check for a promotion. The call receives the price box
                ' itself and the promotion variables, and its result becomes the final unit price.
                txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Outras_Notas.txt_FrPagto.Text, frm_Outras_Notas.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)
            End If

            ' The FCI number is fetched only when the product field holds a numeric code.
            If IsNumeric(txt_Produto.Text) Then
                Get_NroFCI()
            End If
        Catch ex As Exception
            ' Every handler reports errors in the same way, adding the failing method's name to
            ' the message.
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the ICMS, ICMS-ST, reduction, margin, PIS and COFINS values from the first row of
    ''' Ds_Grade_Tributaria. When that dataset has no table or no row, it falls back to
    ''' Busca_Natureza and Get_Aliquota_ICMS. X_Buscou_CME is True when the caller has already
    ''' settled the nature code (Validating or the CME search), so the grid must not replace
    ''' txt_CME. A non-numeric product code leaves every field and rate untouched.
    ''' </summary>
    Private Sub Get_Impostos(X_Buscou_CME As Boolean)
        Try
            If Not IsNumeric(txt_Produto.Text) Then
                Exit Sub
            End If

            ' The rates are reset first so a product whose grid row has zero or no PIS/COFINS does
            ' not keep the previous product's rates.
            Al_PIS = "0"
            Al_COFINS = "0"

            ' The grid is reloaded only when X_Usa_Grade_Tributaria is set. The only difference
            ' between the two calls is the Boolean passed: True for ENTRADA, False otherwise.
            If X_Usa_Grade_Tributaria Then
                If frm_Outras_Notas.lbl_Operacao.Text = "ENTRADA" Then
                    Ds_Grade_Tributaria = Get_Grade_Tributaria(Me, "", ed_Entidade.Text, txt_Produto.Text, Ds_UF_Entidade, True, frm_Outras_Notas.txt_TipoDoc.Text, 0)
                Else
                    Ds_Grade_Tributaria = Get_Grade_Tributaria(Me, "", ed_Entidade.Text, txt_Produto.Text, Ds_UF_Entidade, False, frm_Outras_Notas.txt_TipoDoc.Text, 0)
                End If
            End If

            ' Only row 0 is read. A dataset with a table but no rows takes the same fallback as
            ' one with no table.
            If Ds_Grade_Tributaria.Tables.Count > 0 Then
                If Ds_Grade_Tributaria.Tables(0).Rows.Count > 0 Then
                    If Not X_Buscou_CME Then
                        If frm_Outras_Notas.lbl_Operacao.Text = "ENTRADA" Then
                            ' The nature code is copied only when the grid's column holds a
                            ' number, so an empty CD_CME_ENTRADA or CD_CME_SAIDA keeps whatever
                            ' txt_CME already shows. The description label follows the code from
                            ' the same row.
                            If IsNumeric(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_ENTRADA").ToString) Then
                                txt_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_ENTRADA").ToString
                                lbl_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_CME_ENTRADA").ToString
                            End If
                        Else
                            If IsNumeric(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                txt_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                lbl_CME.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                            End If
                        End If
                    End If
                    txt_PrReducaoST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMSST").ToString
                    txt_PrReducao.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                    txt_PrMargem_ST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                    txt_Aliquota_ICMS.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS").ToString
                    txt_AliquotaICMS_ST.Text = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                    ' PIS and COFINS are copied only when greater than zero. A grid value of 0
                    ' leaves the "0" set above. For example, AL_PIS 1.65 is copied and 0 is not.
                    If CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString()) > 0 Then Al_PIS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString
                    If CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString()) > 0 Then Al_COFINS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString
                Else
                    ' Without a grid row, the nature is searched only when the field is disabled
                    ' and no code was already chosen, matching the rule in btn_Produto_Click.
                    If Not X_Buscou_CME AndAlso txt_CME.Enabled = False Then
                        Busca_Natureza()
                    End If
                    Get_Aliquota_ICMS()
                End If
            Else
                If Not X_Buscou_CME AndAlso txt_CME.Enabled = False Then
                    Busca_Natureza()
                End If
                Get_Aliquota_ICMS()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Entering the field with a non-numeric value triggers the nature lookup at once, so the user
    ''' starts from a filled code.
    ''' </summary>
    Private Sub txt_CME_GotFocus(sender As Object, e As EventArgs) Handles txt_CME.GotFocus
        ComFocus(txt_CME, "Código da Natureza.", 0)
        If Not IsNumeric(txt_CME.Text) Then
            Busca_Natureza()
        End If
    End Sub
    Private Sub txt_CME_LostFocus(sender As Object, e As EventArgs) Handles txt_CME.LostFocus
        SemFocus(txt_CME, 1)
    End Sub
    Private Sub txt_CME_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_CME.KeyDown
        Try
            ' The configured search key Cd_Campo_Pesq acts exactly like clicking the CME search
            ' button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_CME_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_CME_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_CME.KeyPress
        ' Numeros receives the key's character code, and whatever code it returns replaces the
        ' typed character.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' An empty code shows the required-field error and clears the label but does not set e.Cancel,
    ''' so focus may still leave. A value equal to Txt_DescCampo is skipped without any check. Only
    ''' a numeric code that matches no row cancels the move of focus.
    ''' </summary>
    Private Sub txt_CME_Validating(sender As Object, e As CancelEventArgs) Handles txt_CME.Validating
        Try
            If txt_CME.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Código da Natureza é Obrigatório.")
                lbl_CME.Text = ""
                Exit Sub
            End If
            If txt_CME.Text = Txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_CME.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza de Estoque."
                ' DoEvents lets the status text repaint before the database call blocks the UI
                ' thread.
                Application.DoEvents()

                Dim Q As New Recordset
                Dim X_Transacao As String = ""
                Dim X_Sql As String = ""

                ' Transaction 1 is used for ENTRADA and 2 for any other operation, so a nature
                ' code of the wrong direction finds no row.
                If frm_Outras_Notas.lbl_Operacao.Text = "ENTRADA" Then
                    X_Sql = X_Sql & "(TBL_CME.CD_TRANSACAO = 1)"
                Else
                    X_Sql = X_Sql & "(TBL_CME.CD_TRANSACAO = 2)"
                End If

                With Q
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO report an accurate RecordCount, which the
                    ' zero-row test below depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Codigo_Usuario is used as a Boolean, so any non-zero user code takes this
                    ' branch. When Usa_Controle_Natureza_Estoque is 0, the plain TBL_CME query is
                    ' used. Otherwise the code is joined to the group's access table when
                    ' Cod_Grupo_Usuario is numeric, or to the user's own access table when it is
                    ' not.
                    If Codigo_Usuario Then
                        If Usa_Controle_Natureza_Estoque = 0 Then
                            X_Transacao = "SELECT DS_CME, X_II FROM DBO.TBL_CME WHERE CD_CME = " & txt_CME.Text & " AND (X_ATIVO  = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ") AND " & X_Sql
                        Else
                            If IsNumeric(Cod_Grupo_Usuario) Then
                                X_Transacao = "SELECT dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME, dbo.TBL_CME.DS_CME, dbo.TBL_CME.X_II " &
                                              "FROM dbo.TBL_CME INNER JOIN dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE ON dbo.TBL_CME.CD_CME = dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME " &
                                              "WHERE (dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_GRUPO = " & Cod_Grupo_Usuario & ") " &
                                              " AND (dbo.TBL_CME.X_ATIVO  = 1) AND (dbo.TBL_CME.CD_EMPRESA = " & Codigo_Empresa & ") AND (dbo.TBL_USUARIOS_GRUPO_ACESSOS_NATUREZA_ESTOQUE.CD_CME = " & txt_CME.Text & ") AND " & X_Sql
                            Else
                                X_Transacao = "SELECT dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME, dbo.TBL_CME.DS_CME, dbo.TBL_CME.X_II " &
                                              "FROM dbo.TBL_CME INNER JOIN dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE ON dbo.TBL_CME.CD_CME = dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME " &
                                              "WHERE (dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CODUSUARIO = " & Codigo_Usuario & ")  AND (dbo.TBL_CME.X_ATIVO  = 1) AND (dbo.TBL_CME.CD_EMPRESA = " & Codigo_Empresa & ") AND (dbo.TBL_USUARIOS_ACESSOS_NATUREZA_ESTOQUE.CD_CME = " & txt_CME.Text & ") AND " & X_Sql
                            End If
                        End If
                    Else
                        ' With a zero user code, no access table applies and the same plain query
                        ' as the uncontrolled case is built.
                        X_Transacao = "SELECT DS_CME, X_II FROM DBO.TBL_CME WHERE CD_CME = " & txt_CME.Text & " AND (X_ATIVO  = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ") AND " & X_Sql
                    End If

                    ' X_Transacao is the only query this method runs. The method name and form
                    ' name are passed to the opener along with the recordset.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Q, X_Transacao)

                    X_Transacao = String.Empty
                    ' Zero rows means the code is missing, inactive, of another company or
                    ' direction, or not allowed for this user or group. e.Cancel keeps focus in
                    ' the field.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_CME.Text = .Fields("DS_CME").Value

                        'Habilitação dos campos para entrada e valor de IOF e Valor Aduaneiro.
                        If .Fields("X_II").Value = True Then
                            lab_VlAduaneiro.Enabled = True
                            txt_VlAduaneiro.Enabled = True
                            lab_VlIOF.Enabled = True
                            txt_IOF.Enabled = True
                        Else
                            lab_VlAduaneiro.Enabled = False
                            txt_VlAduaneiro.Enabled = False
                            lab_VlIOF.Enabled = False
                            txt_IOF.Enabled = False
                        End If

                        Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "")
                        ' True keeps the validated code from being replaced by the grid's CD_CME
                        ' value while the tax fields refresh.
                        Get_Impostos(True)
                        Get_Aliquota_Funrural()
                    End If
                    .Close()
                    Q = Nothing
                End With
            Else
                lbl_CME.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_CME, "Código da Natureza é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' After the nature search, taxes are reloaded with True so the chosen code stays in place.
    ''' </summary>
    Private Sub btn_CME_Click(sender As Object, e As EventArgs) Handles btn_CME.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqCME, "frm_CME")
            Get_Impostos(True)
            Get_Aliquota_Funrural()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' Each toolbar button sends its action's key name, wrapped in braces as SendKeys
            ' requires for named keys, so a click follows the same path as the keyboard shortcut.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.GotFocus
        ComFocus(txt_VlUnitario, "Valor Unitário.", 0)
    End Sub
    Private Sub txt_VlUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario.KeyPress
        ' NumerosD also receives the text of the control that has focus, so the decision can
        ' depend on what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario, 1)
    End Sub
    Private Sub txt_VlUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            ' The Txt_DescCampo comparison skips formatting when the field holds that value
            ' instead of a number.
            If txt_VlUnitario.Text = Txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.", 0)
    End Sub
    Private Sub txt_NrQuantidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_NrQuantidade.KeyDown
    End Sub
    ''' <summary>
    ''' Without a numeric product code, e.Handled discards the key, but the character is still
    ''' passed through the filter below. Integer units accept digits only, and other units accept
    ''' decimals.
    ''' </summary>
    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        If Not IsNumeric(txt_Produto.Text) Then
            e.Handled = True
        End If
        If Not X_Unidade_Inteira Then
            e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub
    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, 1)
    End Sub
    Private Sub txt_NrQuantidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            If txt_NrQuantidade.Text = Txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()
            ' The Text values are compared and multiplied as numbers through implicit conversion.
            If txt_NrQuantidade.Text > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")
            End If

            ' The discount amount is recomputed from the percentage. For example, total 200 with 5
            ' percent gives 200 * (5 / 100) = 10. A total of zero or less resets both discount
            ' fields to 0. Formata_Campos runs again to format the new values, and then the unit
            ' conversion runs.
            If txt_PrDesconto.Text > 0 Then
                If ed_VlTotal.Text > 0 Then
                    txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)
                Else
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Text = 0
                End If
                Formata_Campos()
            End If
            Conversao_Unidade()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlTotal_GotFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.GotFocus
        ComFocus(ed_VlTotal, "Valor Total do Produtos.", 0)
    End Sub
    Private Sub txt_VlTotal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_VlTotal_LostFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.LostFocus
        SemFocus(ed_VlTotal, 1)
    End Sub
    Private Sub txt_VlTotal_Validating(sender As Object, e As CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            If ed_VlTotal.Text = Txt_DescCampo Then
                Exit Sub
            End If
            ' When X_Altera_Valor_Total_Item is set, the typed total is kept rather than
            ' recalculated. Only a non-numeric entry becomes 0, and the value is shown in
            ' "Standard" format (two decimals with group separators).
            If Not X_Altera_Valor_Total_Item Then
                Formata_Campos()
            Else
                If Not IsNumeric(ed_VlTotal.Text) Then
                    ed_VlTotal.Text = 0
                End If
                ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_AliquotaIPI_GotFocus(sender As Object, e As EventArgs) Handles txt_AliquotaIPI.GotFocus
        ComFocus(txt_AliquotaIPI, "Aliquota de IPI.", 0)
    End Sub
    Private Sub txt_AliquotaIPI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_AliquotaIPI.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_AliquotaIPI_LostFocus(sender As Object, e As EventArgs) Handles txt_AliquotaIPI.LostFocus
        SemFocus(txt_AliquotaIPI, 1)
    End Sub
    ''' <summary>
    ''' Reformats the fields on leaving the IPI rate, unless it holds the Txt_DescCampo value.
    ''' </summary>
    Private Sub txt_AliquotaIPI_Validating(sender As Object, e As CancelEventArgs) Handles txt_AliquotaIPI.Validating
        Try
            If txt_AliquotaIPI.Text = Txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_AliquotaFunrural_GotFocus(sender As Object, e As EventArgs) Handles txt_AliquotaFunrural.GotFocus
        ComFocus(txt_AliquotaFunrural, "Aliquota de Funrural.", 0)
    End Sub
    Private Sub txt_AliquotaFunrural_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_AliquotaFunrural.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub
    Private Sub txt_AliquotaFunrural_LostFocus(sender As Object, e As EventArgs) Handles txt_AliquotaFunrural.LostFocus
        SemFocus(txt_AliquotaFunrural, 1)
    End Sub
    ''' <summary>
    ''' Reformats the fields on leaving the Funrural rate, unless it holds the Txt_DescCampo value.
    ''' </summary>
    Private Sub txt_AliquotaFunrural_Validating(sender As Object, e As CancelEventArgs) Handles txt_AliquotaFunrural.Validating
        Try
            If txt_AliquotaFunrural.Text = Txt_DescCampo Then
                Exit Sub
            End If
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.NewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_PrReducao_GotFocus(sender As Object, e As EventArgs) Handles txt_PrReducao.GotFocus
        ' Shows the hint for the ICMS base reduction percentage, which Get_Impostos also fills
        ' from the tax grid.
        ComFocus(txt_PrReducao, "Percentual de Redução da Base de Calculo do ICMS.", 0)
    End Sub
End Class
