' Fills the price and discount fields of an order item from database lookups, and checks the
' resulting net unit price against a minimum. Get_Condicao_Especial first settles on a
' payment-form code for the entity, then searches special conditions by material, then by
' subgroup, then entity-wide. Get_Tabela_Preco finds the entity's price table and reads the item
' price for the order's payment form or carteira, falling back to a row without them. Both methods
' build SQL by concatenating field text, so Codigo_Sql turns codes into integer literals or NULL.
' Get_Valor_Minimo_Venda validates the values these lookups leave behind, and the close handler
' releases the form's recordsets.
Imports ADODB
Imports System.Windows.Forms


Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies an entity's special condition to the item. VL_VENDA replaces the unit price only
    ''' when it is positive. The discount percent, the discount value and the label are always
    ''' overwritten by the first matching row. Exceptions are passed to Trata_Erros.
    ''' </summary>
    Private Sub Get_Condicao_Especial()
        Try

            ' Both codes are concatenated unquoted into SQL, so non-numeric input ends the lookup
            ' before any query runs.
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            If Not IsNumeric(ed_Fornecedor.Text) Then Exit Sub

            Dim Sit_Forma_Pagto As String = ""

            ' The payment form is read only when the caller is frm_Ordem_Servico. Otherwise it
            ' stays empty, Codigo_Sql turns it into NULL, and under standard SQL null comparison
            ' the fallback query at 34 matches no row.
            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                Sit_Forma_Pagto = frm_Ordem_Servico.txt_FrPagto.Text
            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If

            Dim Txt_Forma_Pagto_Geral As String = ""

            st_Status.Text = "Aguarde... Pesquisando Condições Especiais - Fr. Pagto Geral."
            Application.DoEvents()

            ' A condition flagged X_GERAL_CONDICAO_ESPECIAL = 1 takes precedence over the order's
            ' payment form. Any non-numeric result is treated as "none found".
            Txt_Forma_Pagto_Geral = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                               "CD_ENTIDADE = " & ed_Fornecedor.Text & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)

            If Not IsNumeric(Txt_Forma_Pagto_Geral) Then
                st_Status.Text = "Aguarde... Pesquisando se Cliente Possui Condições Especiais."
                Application.DoEvents()

                ' This fallback only confirms that the entity has a condition for the order's own
                ' payment form, so the code it returns is that same form.
                Txt_Forma_Pagto_Geral = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS",
                                                                   "(CD_ENTIDADE = " & ed_Fornecedor.Text & ") AND " &
                                                                   "(CD_FORMA_PAGAMENTO = " & Codigo_Sql(Sit_Forma_Pagto) & ")", "", "", False)
            End If

            ' If no payment form was resolved, the fields are left as they were and the status
            ' text is not reset to "Pronto.".
            If Not IsNumeric(Txt_Forma_Pagto_Geral) Then Exit Sub

            st_Status.Text = "Aguarde... Condições Especiais Produto."
            Application.DoEvents()

            Dim TbPrecos_Especiais As ADODB.Recordset
            Dim StrSql As String

            TbPrecos_Especiais = New ADODB.Recordset
            With TbPrecos_Especiais
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                StrSql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                         " WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ")" &
                         " AND (CD_FORMA_PAGAMENTO = " & Txt_Forma_Pagto_Geral & ")" &
                         " AND (CD_MATERIAL = " & txt_Produto.Text & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPrecos_Especiais, StrSql)
                StrSql = String.Empty
                ' Lookups run from most to least specific: exact material, then the material's
                ' subgroup, then rows where both subgroup and material are null. Only the first
                ' row of the first non-empty result is used.
                If .RecordCount > 0 Then
                    If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                    txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                    ' The discount value covers the whole line. For example, a unit price of 50,
                    ' quantity 2 and PR_DESCONTO 10 give 50 * 2 * 10 / 100 = 10.
                    txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                    lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value

                Else
                    st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
                    Application.DoEvents()

                    Dim CD_SubGrupo As String = ""

                    ' A missing or non-numeric subgroup becomes NULL through Codigo_Sql, so the
                    ' subgroup query finds nothing and the search falls through to the entity-wide
                    ' rows.
                    CD_SubGrupo = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS",
                                                           "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                    ' This always holds inside this Else branch. The recordset is closed because
                    ' the same object is reopened for each query.
                    If .RecordCount = 0 Then
                        If .State = 1 Then .Close()
                        StrSql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                                 " WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ")" &
                                 " AND (CD_FORMA_PAGAMENTO = " & Txt_Forma_Pagto_Geral & ")" &
                                 " AND (CD_SUBGRUPO = " & Codigo_Sql(CD_SubGrupo) & ")"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPrecos_Especiais, StrSql)
                        StrSql = String.Empty
                        If .RecordCount > 0 Then
                            If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                            txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                            txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                            lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value

                        Else
                            If .State = 1 Then .Close()
                            StrSql = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS" &
                                     " WHERE (CD_ENTIDADE = " & ed_Fornecedor.Text & ")" &
                                     " AND (CD_FORMA_PAGAMENTO = " & Txt_Forma_Pagto_Geral & ")" &
                                     "  AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPrecos_Especiais, StrSql)
                            If .RecordCount > 0 Then
                                If CDbl(.Fields("VL_VENDA").Value) > 0 Then txt_VlUnitario.Text = .Fields("VL_VENDA").Value
                                txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                                txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * CDbl(.Fields("PR_DESCONTO").Value) / 100
                                lbl_Desconto_especial.Text = .Fields("PR_DESCONTO").Value
                            End If
                        End If
                    End If
                End If

                ' Closes whichever of the up to three queries was opened last.
                .Close()
            End With
            TbPrecos_Especiais = Nothing

            Call Formata_Campos()

            st_Status.Text = "Pronto."

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the unit price, discount and commission from the entity's price table. The table is
    ''' taken from TBL_ENTIDADES, or from the branch/company view when the entity has none. Fields
    ''' change only when a matching item row has a positive VL_UNITARIO.
    ''' </summary>
    Private Sub Get_Tabela_Preco()
        Try

            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            If Not IsNumeric(ed_Fornecedor.Text) Then Exit Sub

            Dim Sit_Forma_Pagto As String = ""
            Dim Sit_Carteira As String = ""

            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                Sit_Carteira = frm_Ordem_Servico.txt_Carteira.Text
                Sit_Forma_Pagto = frm_Ordem_Servico.txt_FrPagto.Text
            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If

            ' Becomes an extra AND clause when the entity has a currency. It is appended only to
            ' the payment-form/carteira query, not to the fallback at 189.
            Dim Sit_Moeda As String = String.Empty

            st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Cliente."
            Application.DoEvents()

            Dim TbPesquisa As ADODB.Recordset
            Dim StrSql As String
            Dim Cod_Tabela_Preco As Long

            TbPesquisa = New ADODB.Recordset
            With TbPesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                StrSql = "SELECT CD_TABELA_PRECO, CD_MOEDA FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & ed_Fornecedor.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPesquisa, StrSql)
                StrSql = String.Empty
                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("CD_MOEDA").Value) Then
                        Sit_Moeda = " AND (CD_MOEDA = " & .Fields("CD_MOEDA").Value & ") "
                    End If
                    ' When the entity row has no numeric table code, the same recordset is
                    ' reopened on the branch/company view. The check at 159 then reads whichever
                    ' result is open. If the entity row is missing, 159 sees no records and
                    ' nothing changes.
                    If Not IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then
                        .Close()
                        StrSql = "SELECT CD_TABELA_PRECO FROM DBO.SEL_ENTIDADES_TABELA_PRECOS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_ENTIDADE = " & ed_Fornecedor.Text
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPesquisa, StrSql)
                        StrSql = String.Empty
                    End If
                End If

                If .RecordCount > 0 AndAlso IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then
                    Cod_Tabela_Preco = .Fields("CD_TABELA_PRECO").Value

                    st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Forma Pagamento."
                    Application.DoEvents()

                    .Close()
                    ' A row matches on either the payment form or the carteira. When neither was
                    ' read (caller not frm_Ordem_Servico), both compare with NULL. Only the first
                    ' returned row is used.
                    StrSql = "SELECT CD_MOEDA, VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                             "WHERE CD_TABELA_PRECO = " & Cod_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text &
                             " AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Sit_Forma_Pagto) & " OR CD_CARTEIRA = " & Codigo_Sql(Sit_Carteira) & ")" & Sit_Moeda
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPesquisa, StrSql)
                    StrSql = String.Empty
                    If .RecordCount > 0 Then
                        ' The table code is written to the label and to Cod_Tabela_Preco_Validar
                        ' only when a usable price is found, so they keep their old values
                        ' otherwise.
                        If CDbl(.Fields("VL_UNITARIO").Value) > 0 Then
                            lbl_Tabela_Preco.Text = Cod_Tabela_Preco
                            Cod_Tabela_Preco_Validar = Cod_Tabela_Preco

                            txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                            txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value


                            If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                            ' The discount value is recalculated only for a positive percent.
                            ' Otherwise txt_VlDesconto keeps its previous content. Example: 120 *
                            ' 3 * (5 / 100) = 18.
                            If CDbl(txt_PrDesconto.Text) > 0 Then txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                        End If
                    Else
                        st_Status.Text = "Aguarde... Pesquisando Tabela de Preço do Produto."
                        Application.DoEvents()

                        .Close()
                        ' Fallback: a generic item row with no payment form and no carteira, and
                        ' without the currency filter.
                        StrSql = "SELECT CD_MOEDA, VL_UNITARIO, PR_COMISSAO, VL_MINIMO, PR_DESCONTO FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                                "WHERE CD_TABELA_PRECO = " & Cod_Tabela_Preco & " AND CD_MATERIAL = " & txt_Produto.Text &
                                " AND CD_FORMA_PAGAMENTO IS NULL AND CD_CARTEIRA IS NULL"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPesquisa, StrSql)
                        StrSql = String.Empty
                        If .RecordCount > 0 Then
                            If CDbl(.Fields("VL_UNITARIO").Value) > 0 Then
                                lbl_Tabela_Preco.Text = Cod_Tabela_Preco
                                Cod_Tabela_Preco_Validar = Cod_Tabela_Preco

                                txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                                ' The currency conversion call is made only on this fallback path
                                ' and only for frm_Ordem_Servico. It receives the row's currency,
                                ' the order's issue date and the unit price text.
                                If frm_Chamou_Item = "frm_Ordem_Servico" Then
                                    If IsNumeric(.Fields("CD_MOEDA").Value) Then
                                        Funcoes.Get_Cotacao_Moeda_Tabela_Preco(.Fields("CD_MOEDA").Value, frm_Ordem_Servico.txt_DtEmissao.Text, txt_VlUnitario.Text)
                                    End If
                                ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then

                                End If

                                txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value

                                If CDbl(.Fields("PR_COMISSAO").Value) > 0 Then txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                                If CDbl(txt_PrDesconto.Text) > 0 Then txt_VlDesconto.Text = CDbl(txt_VlUnitario.Text) * CDbl(txt_NrQuantidade.Text) * (CDbl(txt_PrDesconto.Text) / 100)
                            End If
                        End If
                    End If
                End If

                .Close()
            End With
            TbPesquisa = Nothing

            st_Status.Text = "Pronto."

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a code typed as text into a SQL integer literal. The text is trimmed and parsed as
    ''' Long, then written with invariant culture. Anything unparsable, including empty text,
    ''' becomes NULL, so only digits or NULL reach the query text. Examples: " 42 " gives "42", "-7"
    ''' gives "-7", and "4a" gives "NULL".
    ''' </summary>
    Private Function Codigo_Sql(ByVal Texto As String) As String
        Dim Codigo As Long
        If Long.TryParse(Trim(Texto), Codigo) Then Return Codigo.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Return "NULL"
    End Function

    ''' <summary>
    ''' Returns True when there is no numeric product or the net price meets the minimum. Otherwise
    ''' it opens the authorization form and returns True only if credit was authorized and a reason
    ''' is filled in. On an exception the Catch sets nothing, so the function returns False.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda(Optional X_Credito As Boolean = True) As Boolean
        Try
            Call Formata_Campos()

            If Not IsNumeric(txt_Produto.Text) Then Return True

            ' The net unit price is unit price minus total discount divided by quantity. For
            ' example, 100 - 30 / 3 = 90, because the division binds before the subtraction. The
            ' carteira and payment form are passed only when the caller is frm_Ordem_Servico.
            If Not Verifica_Valor_Minimo(CLng(txt_Produto.Text), CDbl(txt_VlUnitario.Text) - CDbl(txt_VlDesconto.Text) / CDbl(txt_NrQuantidade.Text), lbl_Tabela_Preco.Text, If(frm_Chamou_Item = "frm_Ordem_Servico", frm_Ordem_Servico.txt_Carteira.Text, ""), If(frm_Chamou_Item = "frm_Ordem_Servico", frm_Ordem_Servico.txt_FrPagto.Text, ""), False, "0") Then

                ' Records the caller name before the authorization form is opened, and
                ' X_Autorizou_Credito is read after the call returns.
                frm_Chamou = Me.Name & "_Valor_Minimo_Venda"
                Call prj_PDV.Centra_Pesquisa_Sem_Maximizar(prj_PDV.frm_Autoriza_Credito)

                If X_Autorizou_Credito = False Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                End If
                ' The reason field stays visible whether or not credit was authorized, because a
                ' reason is required in both cases.
                txt_Motivo_VlUnitario.Visible = True
                lab_Motivo_VlUnitario.Visible = True

                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If
                If txt_Motivo_VlUnitario.Visible Then txt_Motivo_VlUnitario.Focus()
                ' Both conditions must hold to skip the False return. The jump reaches the shared
                ' reset and returns True.
                If X_Autorizou_Credito = True And Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                    GoTo X_Entrou
                End If
                ' The reason field remains visible and focused so the user can complete it.
                Get_Valor_Minimo_Venda = False
                Exit Function
            Else
                ' A price at or above the minimum clears and hides the reason field and removes
                ' both error marks.
                txt_Motivo_VlUnitario.Text = ""
                txt_Motivo_VlUnitario.Visible = False
                lab_Motivo_VlUnitario.Visible = False

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If
X_Entrou:
            ' The authorization flag is cleared after it is consumed, so a later check starts
            ' unauthorized.
            X_Autorizou_Credito = False

            Get_Valor_Minimo_Venda = True
        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Releases the form's recordsets and then hands the form to Libera_Form.
    ''' </summary>
    Private Sub frm_Ordem_Servico_Produtos_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' State 1 is ADO's open state. Close is called only on open recordsets because ADO
            ' raises an error when closing one that is already closed.
            If TbOrdem_ServicoItens.State = 1 Then TbOrdem_ServicoItens.Close()
            TbOrdem_ServicoItens = Nothing

            If TbOrdem_Servico_Total.State = 1 Then TbOrdem_Servico_Total.Close()
            TbOrdem_Servico_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Call prj_PDV.Libera_Form(Me)

        Catch Ex As System.Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
