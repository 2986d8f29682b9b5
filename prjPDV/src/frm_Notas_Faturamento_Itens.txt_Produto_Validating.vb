' Validates the product code typed on the invoice item form and fills the item from the material
' record. A numeric entry is looked up by material code, barcode or identification code, with an
' optional retry through linked identification codes. The product is then checked against
' customer, Federal Police and authorization rules before prices, taxes, commission and
' observation text are loaded. A non-numeric entry opens the material search instead, and a
' numeric code left in the box afterwards goes through the same pricing chain without reading the
' material record. Both paths end by recomputing the discount, unless an earlier check has already
' returned from the handler.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In this handler only an unknown code sets e.Cancel directly, which keeps focus in the box.
    ''' Every other refusal shows an ErrorProvider message and returns without cancelling, so focus
    ''' can still leave.
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating

        Try
            ' A blank code shows the required-field message and clears the description, but leaves
            ' the price, unit and other fields as they are.
            If txt_Produto.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Material é Obrigatório.")
                lbl_Produto.Text = ""
            Else
                ' The lookup runs only when the text differs from txt_DescCampo. When they match,
                ' nothing is reloaded and the discount at the end is not recomputed.
                If txt_Produto.Text <> txt_DescCampo Then

                    ' The price table shown for the previous product is cleared before any lookup,
                    ' so it ends up empty even when the new code is not found.
                    lbl_Tabela_Preco.Text = ""
                    lbl_Tabela_Preco_Nome.Text = ""
                    Cod_Tabela_Preco_Validar = ""

                    ' Numeric text goes straight to the database lookup. Anything else goes to the
                    ' material search further down.
                    If IsNumeric(txt_Produto.Text) Then

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Material."
                        Application.DoEvents()

                        Dim Rst_Produto As New ADODB.Recordset
                        Dim StrSql As String

                        With Rst_Produto

                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient

                            ' The same text is compared with the material code as a number and
                            ' with the barcode and identification code as quoted text, so any of
                            ' them finds the item. Services, item type '07' and inactive items are
                            ' excluded. The branch filter accepts a null CD_FILIAL_MATERIAL, an
                            ' exact match, or text in which the branch code sits next to a
                            ' semicolon.
                            StrSql = "SELECT CD_MATERIAL, " & _
                                     "DS_MATERIAL, " & _
                                     "DS_MATERIAL_NF, " & _
                                     "X_LEMBRETE_VENDA_OBS, " & _
                                     "CD_IDENTIFICACAO, " & _
                                     "CD_GRADE_TRIBUTARIA, " & _
                                     "CD_GRADE_TRIBUTARIA_SUBGRUPO, " & _
                                     "X_AGROTOXICO, " & _
                                     "DS_ABREVIATURA, " & _
                                     "AL_IPI, " & _
                                     "VL_VENDA, " & _
                                     "NR_PERCENTUAL_RED_ICMS, " & _
                                     "NR_PERCENTUAL_COMISSAO, " & _
                                     "NR_CERTIFICADO, " & _
                                     "DS_UF_CERTIFICADO, " & _
                                     "X_CONTROLADO, " & _
                                     "DS_OBS, " & _
                                     "DS_OBSNF, " & _
                                     "ISNULL(X_EXIBIR_OBSERVACAO_RENASEM, 0) AS X_EXIBIR_OBSERVACAO_RENASEM, " & _
                                     "X_CALCULA_METRO_CUBICO, " & _
                                     "X_CALCULA_METRO_QUADRADO, " & _
                                     "VL_VENDA_DOIS " & _
                                     "FROM DBO.SEL_MATERIAIS " & _
                                     "WHERE (X_SERVICO = 0) " & _
                                     "AND (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "') " & _
                                     "AND (CD_TIPO_ITEM <> '07') " & _
                                     "AND (X_ATIVO = 1) " & _
                                     "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "%' OR CD_FILIAL_MATERIAL LIKE '%" & Codigo_Filial & ";%')"

                            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Produto, StrSql)

                            StrSql = String.Empty

                            ' With linked identification search enabled, an empty first result is
                            ' retried with extra OR terms from Get_Materiais_Codigo_Identificacao
                            ' placed inside the same parenthesised group. A non-empty first result
                            ' is never retried.
                            If X_Pesquisa_Cod_Identificacao_Vinculado Then

                                If .RecordCount = 0 Then

                                    ' The recordset has to be closed before Abrir_RecordSet
                                    ' reopens it with the second query.
                                    If .State = 1 Then .Close()

                                    StrSql = "SELECT CD_MATERIAL, " & _
                                             "DS_MATERIAL, " & _
                                             "DS_MATERIAL_NF, " & _
                                             "X_LEMBRETE_VENDA_OBS, " & _
                                             "CD_IDENTIFICACAO, " & _
                                             "CD_GRADE_TRIBUTARIA, " & _
                                             "CD_GRADE_TRIBUTARIA_SUBGRUPO, " & _
                                             "X_AGROTOXICO, " & _
                                             "DS_ABREVIATURA, " & _
                                             "AL_IPI, " & _
                                             "VL_VENDA, " & _
                                             "NR_PERCENTUAL_RED_ICMS, " & _
                                             "NR_PERCENTUAL_COMISSAO, " & _
                                             "NR_CERTIFICADO, " & _
                                             "DS_UF_CERTIFICADO, " & _
                                             "X_CONTROLADO, " & _
                                             "DS_OBS, " & _
                                             "DS_OBSNF, " & _
                                             "ISNULL(X_EXIBIR_OBSERVACAO_RENASEM, 0) AS X_EXIBIR_OBSERVACAO_RENASEM, " & _
                                             "X_CALCULA_METRO_CUBICO, " & _
                                             "X_CALCULA_METRO_QUADRADO, " & _
                                             "VL_VENDA_DOIS " & _
                                             "FROM DBO.SEL_MATERIAIS " & _
                                             "WHERE (X_SERVICO = 0) " & _
                                             "AND (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") " & _
                                             "AND (CD_TIPO_ITEM <> '07') " & _
                                             "AND (X_ATIVO = 1) " & _
                                             "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "%' OR CD_FILIAL_MATERIAL LIKE '%" & Codigo_Filial & ";%')"

                                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Produto, StrSql)

                                    StrSql = String.Empty

                                End If

                            End If

                            ' The count comes from whichever query ran last, the plain one or the
                            ' retry.
                            If .RecordCount = 0 Then

                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                                ' Cancelling keeps focus in the product box until a code that
                                ' exists is entered.
                                e.Cancel = True

                            Else

                                ' The Finally closes the product recordset on every exit from this
                                ' block, including the Exit Sub returns below. It works through
                                ' the With object, which Visual Basic captured when the With block
                                ' began, so it still works after Rst_Produto is set to Nothing,
                                ' and the State check avoids a second Close.
                                Try

                                ' Authorization is checked with the text as typed, before that
                                ' text is replaced by the material code further down. A refusal
                                ' returns before any field is loaded.
                                If Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then Exit Sub

                                'Carrega Observação da Nota Fiscal
                                If Rst_Produto!X_LEMBRETE_VENDA_OBS.Value = True Then
                                    ' When the reminder flag is set, the material's DS_OBS note is
                                    ' shown once per lookup. A null note shows nothing.
                                    If IsDBNull(Rst_Produto!DS_OBS.Value) = False Then
                                        MsgBox(Rst_Produto!DS_OBS.Value, MsgBoxStyle.Information, My.Application.Info.Title)
                                    End If
                                End If

                                ' Discounts are reset for the new product. The block at the end
                                ' derives the value from the percentage, which stays zero here
                                ' unless Get_Desconto_Quantidade sets one.
                                txt_VlDesconto.Text = "0,00"
                                txt_PrDesconto.Text = "0,00"

                                ' A False result from Get_Entidade_Especifica clears the code and
                                ' description and returns, so no later field is filled and the
                                ' discount block is skipped.
                                If Get_Entidade_Especifica(Rst_Produto!CD_MATERIAL.Value, frm_Notas_Faturamento.txt_Cliente.Text) = False Then
                                    txt_Produto.Text = ""
                                    lbl_Produto.Text = ""
                                    Rst_Produto.Close()
                                    Rst_Produto = Nothing
                                    Exit Sub
                                Else

                                    If X_Nome_Venda_Produto = True Then
                                        lbl_Produto.Text = Rst_Produto!DS_MATERIAL_NF.Value
                                    Else
                                        lbl_Produto.Text = Rst_Produto!DS_MATERIAL.Value
                                    End If

                                    lbl_Unidade.Text = Rst_Produto!DS_ABREVIATURA.Value

                                    txt_AliquotaIPI.Text = Rst_Produto!AL_IPI.Value
                                    txt_PrReducao.Text = Rst_Produto!NR_PERCENTUAL_RED_ICMS.Value

                                    ' A zero or negative commission on the material keeps whatever
                                    ' percentage the box already holds.
                                    ' Get_Comissao_Vendedor_Produto_Servico later receives that
                                    ' value.
                                    If Rst_Produto!NR_PERCENTUAL_COMISSAO.Value > 0 Then
                                        txt_PrComissao.Text = Rst_Produto!NR_PERCENTUAL_COMISSAO.Value
                                    End If

                                    ' When Get_Valor_Venda_Carteira(8) returns 2, the second sale
                                    ' price is the starting price. Otherwise VL_VENDA is used. The
                                    ' pricing chain below starts from this value.
                                    If Get_Valor_Venda_Carteira(8) = 2 Then
                                        txt_VlUnitario.Text = Rst_Produto!VL_VENDA_DOIS.Value
                                    Else
                                        txt_VlUnitario.Text = Rst_Produto!VL_VENDA.Value
                                    End If

                                    ' The box is overwritten with the material code, so a barcode
                                    ' or identification entry ends up as the code. Every later
                                    ' call and query that uses txt_Produto.Text depends on this,
                                    ' for example the CD_SUBGRUPO lookup that concatenates it as a
                                    ' number.
                                    txt_Produto.Text = Rst_Produto!CD_MATERIAL.Value

                                    ' Observation text is appended with a trailing space and is
                                    ' never cleared in this handler, so choosing another product
                                    ' adds to what txt_OBS already holds.
                                    If IsDBNull(Rst_Produto!DS_OBSNF.Value) = False Then
                                        If Trim(Rst_Produto!DS_OBSNF.Value) <> "" Then
                                            txt_OBS.Text = txt_OBS.Text & Rst_Produto!DS_OBSNF.Value & " "
                                        End If
                                    End If

                                    If IsDBNull(Rst_Produto!NR_CERTIFICADO.Value) = False Then
                                        If Trim(Rst_Produto!NR_CERTIFICADO.Value) <> "" Then
                                            txt_OBS.Text = txt_OBS.Text & "Certificado Nr. " & Rst_Produto!NR_CERTIFICADO.Value & " " & Rst_Produto!DS_UF_CERTIFICADO.Value & " "
                                        End If
                                    End If

                                    ' Controlled products need the customer's licence data. The
                                    ' licence number and dates are appended to the observation
                                    ' before any rule is checked, so a refused product still
                                    ' leaves them in txt_OBS.
                                    If Rst_Produto!X_CONTROLADO.Value = True Then

                                        ' This status text goes to the form's own st_Status, while
                                        ' the earlier lookup message uses the main form's status
                                        ' bar.
                                        st_Status.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."

                                        Application.DoEvents()

                                        Dim Rst_Dados_Cliente As New ADODB.Recordset

                                        With Rst_Dados_Cliente

                                            .ActiveConnection = CnBanco
                                            .CursorLocation = CursorLocationEnum.adUseClient

                                            ' The customer code comes from the invoice header form
                                            ' and is concatenated as a number.
                                            StrSql = "SELECT NR_LICENCA_PF, DT_LICENCA_PF, DT_LIBERA_VENDA_PF, DT_PROTOCOLO_PF FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS WHERE CD_ENTIDADE = " & frm_Notas_Faturamento.txt_Cliente.Text

                                            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Dados_Cliente, StrSql)

                                            StrSql = String.Empty

                                            If .RecordCount > 0 Then

                                                If IsDBNull(!NR_LICENCA_PF.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Licença PF. " & Rst_Dados_Cliente!NR_LICENCA_PF.Value & " "
                                                End If

                                                If IsDBNull(!DT_LICENCA_PF.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Dt. Vencimento: " & Rst_Dados_Cliente!DT_LICENCA_PF.Value & " "
                                                End If

                                                If IsDBNull(!DT_PROTOCOLO_PF.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Dt. Protocolo Renovação: " & Rst_Dados_Cliente!DT_PROTOCOLO_PF.Value & " "
                                                End If

                                                ' A licence that expired before the emission date is
                                                ' still accepted while the emission date is on or
                                                ' before DT_LIBERA_VENDA_PF, and in that case the
                                                ' error is cleared. For example, emission on the
                                                ' 10th with a licence to the 5th and a release to
                                                ' the 15th passes, while a release to the 8th
                                                ' returns with the error shown. Without a release
                                                ' date the product is refused.
                                                If IsDBNull(!DT_LICENCA_PF.Value) = False Then

                                                    If CDate(frm_Notas_Faturamento.txt_DtEmissao.Text) > CDate(!DT_LICENCA_PF.Value) Then

                                                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Emissão da Nota Fiscal é Maior que a Data de Licença da Polícia Federal.")

                                                        If IsDBNull(!DT_LIBERA_VENDA_PF.Value) = False Then
                                                            If CDate(frm_Notas_Faturamento.txt_DtEmissao.Text) <= CDate(!DT_LIBERA_VENDA_PF.Value) Then
                                                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                                                            Else
                                                                Rst_Dados_Cliente.Close()
                                                                Rst_Dados_Cliente = Nothing
                                                                Rst_Produto.Close()
                                                                Rst_Produto = Nothing
                                                                Exit Sub
                                                            End If
                                                        Else
                                                            Rst_Dados_Cliente.Close()
                                                            Rst_Dados_Cliente = Nothing
                                                            Rst_Produto.Close()
                                                            Rst_Produto = Nothing
                                                            Exit Sub
                                                        End If
                                                    End If
                                                Else
                                                    ' A missing licence date refuses the product only
                                                    ' when X_Valida_Licenca_Policia_Federal is set.
                                                    ' Otherwise processing continues.
                                                    If X_Valida_Licenca_Policia_Federal = True Then
                                                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Licença da Polícia Federal Inválida - Verifique Cadastro do Cliente.")

                                                        Rst_Dados_Cliente.Close()
                                                        Rst_Dados_Cliente = Nothing
                                                        Rst_Produto.Close()
                                                        Rst_Produto = Nothing
                                                        Exit Sub
                                                    End If

                                                End If
                                            Else
                                                ' A customer with no record behaves the same way:
                                                ' the product is refused only when
                                                ' X_Valida_Licenca_Policia_Federal is set.
                                                If X_Valida_Licenca_Policia_Federal = True Then
                                                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Data de Licença da Polícia Federal não Localizada - Verifique Cadastro do Cliente.")
                                                    Rst_Dados_Cliente.Close()
                                                    Rst_Dados_Cliente = Nothing
                                                    Rst_Produto.Close()
                                                    Rst_Produto = Nothing
                                                    Exit Sub
                                                End If

                                            End If


                                            ' After the licence checks pass, the product must also
                                            ' be authorized for this customer through
                                            ' Verifica_Produto_Autorizados_PF.
                                            If Verifica_Produto_Autorizados_PF(ed_Cliente.Text, txt_Produto.Text) = False Then

                                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Produto não Autorizado Polícia Federal - Verifique Cadastro do Cliente.")
                                                Rst_Dados_Cliente.Close()
                                                Rst_Dados_Cliente = Nothing
                                                Rst_Produto.Close()
                                                Rst_Produto = Nothing
                                                Exit Sub

                                            End If

                                            Rst_Dados_Cliente.Close()
                                            Rst_Dados_Cliente = Nothing

                                            st_Status.Text = "Aguarde... Pesquisando Informações Sub-Grupo - Produto Controlado."


                                            Application.DoEvents()

                                            Dim W_Sub_Grupo As String

                                            ' The subgroup code is read from TBL_MATERIAIS and
                                            ' concatenated as a number into the next query. A
                                            ' blank result skips that query.
                                            W_Sub_Grupo = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                                            Dim Rst_Produto_Sub_Grupo As New ADODB.Recordset

                                            With Rst_Produto_Sub_Grupo

                                                .ActiveConnection = CnBanco
                                                .CursorLocation = CursorLocationEnum.adUseClient

                                                If Trim(W_Sub_Grupo) <> "" Then

                                                StrSql = "SELECT DS_GRUPO_EMBARQUE, NR_CLASSE_RISCO, NR_ONU FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & W_Sub_Grupo


                                                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Produto_Sub_Grupo, StrSql)

                                                StrSql = String.Empty

                                                If .RecordCount > 0 Then

                                                If IsDBNull(!DS_GRUPO_EMBARQUE.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Grupo Embarque. " & Rst_Produto_Sub_Grupo!DS_GRUPO_EMBARQUE.Value & " "
                                                End If

                                                If IsDBNull(!NR_CLASSE_RISCO.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Classe Risco: " & Rst_Produto_Sub_Grupo!NR_CLASSE_RISCO.Value & " "
                                                End If

                                                If IsDBNull(!NR_ONU.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "ONU: " & Rst_Produto_Sub_Grupo!NR_ONU.Value & " "
                                                End If

                                                End If

                                                End If


                                            End With

                                            ' The subgroup recordset is opened only when a
                                            ' subgroup exists, so State is tested before closing.
                                            If Rst_Produto_Sub_Grupo.State = 1 Then Rst_Produto_Sub_Grupo.Close()
                                            Rst_Produto_Sub_Grupo = Nothing


                                            ' Limite_Venda_Mes runs only for controlled products,
                                            ' with the customer, the code, the current quantity
                                            ' box and the emission date. Its result is not read
                                            ' here.
                                            Call Limite_Venda_Mes(frm_Notas_Faturamento.txt_Cliente.Text, txt_Produto.Text, txt_NrQuantidade.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, 1)


                                        End With

                                    End If


                                    ' Agrochemical registry data is appended only when the
                                    ' material's X_AGROTOXICO flag is set and a registry row
                                    ' exists.
                                    If Rst_Produto!X_AGROTOXICO.Value = True Then

                                        Dim Rst_Produto_Agrotoxico As New ADODB.Recordset

                                        With Rst_Produto_Agrotoxico

                                            .ActiveConnection = CnBanco
                                            .CursorLocation = CursorLocationEnum.adUseClient

                                            StrSql = "SELECT NR_REGISTRO_MIN_AGRICULTURA, NR_NUMERO_ONU, DS_SUBCLASSIFICACAO, DS_PRINCIPIO_ATIVO, NR_NUMERO_RISCO FROM DBO.TBL_MATERIAIS_AGROTOXICOS WHERE CD_MATERIAL = " & Rst_Produto!CD_MATERIAL.Value

                                            Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Produto_Agrotoxico, StrSql)

                                            StrSql = String.Empty

                                            If .RecordCount > 0 Then

                                                ' The first appended piece is the product's invoice
                                                ' description from the material record, not a field
                                                ' of TBL_MATERIAIS_AGROTOXICOS.
                                                If IsDBNull(Rst_Produto!DS_MATERIAL_NF.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & Rst_Produto!DS_MATERIAL_NF.Value & " "
                                                End If

                                                If IsDBNull(!NR_NUMERO_ONU.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "ONU: " & !NR_NUMERO_ONU.Value & " "
                                                End If

                                                If IsDBNull(!NR_NUMERO_RISCO.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Classe Risco: " & !NR_NUMERO_RISCO.Value & " "
                                                End If

                                                If IsDBNull(!DS_PRINCIPIO_ATIVO.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Principio Ativo: " & !DS_PRINCIPIO_ATIVO.Value & " "
                                                End If

                                                If IsDBNull(!NR_REGISTRO_MIN_AGRICULTURA.Value) = False Then
                                                    txt_OBS.Text = txt_OBS.Text & "Nr. RMA: " & !NR_REGISTRO_MIN_AGRICULTURA.Value & " "
                                                End If

                                            End If

                                            .Close()

                                        End With

                                        Rst_Produto_Agrotoxico = Nothing

                                    End If

                                    ' The Renasem registration is appended only when Ds_Renasem is
                                    ' non-blank and the material allows it. The query's ISNULL
                                    ' turns a null flag into 0, so the comparison never sees
                                    ' DBNull. Unlike the other pieces, it adds no trailing space.
                                    If Trim(Ds_Renasem) <> "" Then

                                        If Rst_Produto!X_EXIBIR_OBSERVACAO_RENASEM.Value = True Then

                                            txt_OBS.Text = txt_OBS.Text & "Registro Renasem: " & Ds_Renasem

                                        End If

                                    End If

                                    ' Tax, sale-order and ICMS reduction settings load only after
                                    ' the box holds the material code.
                                    Call Get_Impostos(False)
                                    Call Get_Venda_Ordem()
                                    Call Get_Reducao_ICMS_Tipo()

                                    Get_NroFCI()

                                    X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                                    ' The unit price passes through a chain in which each step
                                    ' that takes txt_VlUnitario.Text returns the next price. The
                                    ' order is branch price table, Get_Tabela_Preco, the header
                                    ' price table when one is set, special conditions, average
                                    ' cost, and promotion last. Moving these calls changes which
                                    ' price wins.
                                    txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text)

                                    'Se tiver tabela de preço, carrega valor
                                    Call Get_Tabela_Preco()

                                    ' The header price table applies only when its code is
                                    ' numeric. Otherwise the branch price stands.
                                    If IsNumeric(frm_Notas_Faturamento.txt_Tabela_Preco.Text) Then

                                        txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Notas_Faturamento.txt_Tabela_Preco.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, frm_Notas_Faturamento.txt_Moeda.Text, frm_Notas_Faturamento.txt_Carteira.Text, frm_Notas_Faturamento.txt_Cliente.Text)

                                    End If

                                    Call Get_Condicao_Especial()


                                    If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) Then
                                        ' The currency box gets the most recent non-zero quote for
                                        ' the header currency, chosen by TOP 1 ordered by
                                        ' DT_COTACAO descending. It is read only when the header
                                        ' currency code is numeric.
                                        txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Notas_Faturamento.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)
                                    End If

                                    ' With X_Preco_Venda_Custo_Medio on, average cost replaces
                                    ' every price computed above. Only the promotion step still
                                    ' runs after it.
                                    If X_Preco_Venda_Custo_Medio = True Then

                                        txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Notas_Faturamento.ed_Filial.Text)


                                    End If

                                    ' The promotion step runs last, so its returned value becomes
                                    ' the final unit price.
                                    txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, txt_VlUnitario,
                                                                   X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                                    txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)

                                    ' With X_Cod_Identificacao_OBS on, the identification code is
                                    ' appended after " - " when the observation already has text,
                                    ' or becomes the whole observation when it is blank.
                                    If IsDBNull(Rst_Produto!CD_IDENTIFICACAO.Value) = False Then

                                        If X_Cod_Identificacao_OBS = True Then

                                            If Trim(txt_OBS.Text) <> "" Then
                                                txt_OBS.Text = Trim(txt_OBS.Text) & " - " & Rst_Produto!CD_IDENTIFICACAO.Value
                                            Else
                                                txt_OBS.Text = Rst_Produto!CD_IDENTIFICACAO.Value
                                            End If

                                        End If

                                    End If

                                    ' Reaching this point clears any error left on the box,
                                    ' including the one from the licence release-date path.
                                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                                    Call Formata_Campos()


                                    ' Only the first row of the first table is shown, with five
                                    ' decimal places. An empty result leaves the previous stock
                                    ' label unchanged.
                                    If X_Exibir_Dados_Estoque Then
                                        Dim ds_Produtos_Estoque As DataSet = New DataSet
                                        ds_Produtos_Estoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                                        If ds_Produtos_Estoque.Tables.Count > 0 Then
                                            If ds_Produtos_Estoque.Tables(0).Rows.Count > 0 Then
                                                lbl_Estoque.Text = "Estoque Disponível: " & Format(CDbl(ds_Produtos_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "#,#####0.00000")
                                            End If
                                        End If
                                    End If

                                    ' Carteira and payment-method authorizations for the material
                                    ' are checked last, after all fields are loaded.
                                    Get_Carteira_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_Carteira.Text)

                                    Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_FrPagto.Text)

                                End If

                                Finally
                                    If .State = 1 Then .Close()
                                End Try

                            End If

                            ' The recordset is also closed here when no row was found, since the
                            ' inner Try runs only for the found case.
                            If .State = 1 Then .Close()

                        End With

                        Rst_Produto = Nothing

                    Else

                        ' The outer checks already exclude blank text, so this branch handles
                        ' every non-numeric entry by opening the material search.
                        If txt_Produto.Text <> "" Then

                            ' frm_Nome is set to this form before Centra_Pesquisa opens the
                            ' search. The text is then tested again, so a numeric value in the box
                            ' afterwards is treated as a chosen code.
                            frm_Nome = Me.Name

                            Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                            ' If the box still holds non-numeric text, the item fields are cleared
                            ' and the price is reset to "0,00".
                            If IsNumeric(txt_Produto.Text) = False Then
                                txt_Produto.Text = ""
                                lbl_Produto.Text = ""
                                lbl_Unidade.Text = ""
                                txt_VlUnitario.Text = "0,00"

                                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")

                            Else

                                ' This path does not read SEL_MATERIAIS, so the description, unit,
                                ' IPI and observations are not loaded. Only authorization and the
                                ' same pricing chain run, with Get_Unidade_Inteira called before
                                ' Get_NroFCI.
                                If Get_Produto_Autorizado(ed_Cliente.Text, txt_Produto.Text, txt_Produto, Me) = False Then Exit Sub

                                Call Get_Impostos(False)

                                Call Get_Venda_Ordem()

                                Call Get_Reducao_ICMS_Tipo()

                                X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)

                                Get_NroFCI()

                                txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, lbl_Tabela_Preco.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text)

                                Call Get_Tabela_Preco()


                                If IsNumeric(frm_Notas_Faturamento.txt_Tabela_Preco.Text) Then
                                    txt_VlUnitario.Text = Get_Tabela_Preco_Cabecalho_Lcto(txt_Produto.Text, txt_VlUnitario.Text, frm_Notas_Faturamento.txt_Tabela_Preco.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, frm_Notas_Faturamento.txt_Moeda.Text, frm_Notas_Faturamento.txt_Carteira.Text, frm_Notas_Faturamento.txt_Cliente.Text)

                                End If

                                Call Get_Condicao_Especial()

                                If IsNumeric(frm_Notas_Faturamento.txt_Moeda.Text) Then
                                    txt_VlUnitario_Moeda.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "VL_COTACAO > 0 AND CD_MOEDA = " & frm_Notas_Faturamento.txt_Moeda.Text, "TOP 1 VL_COTACAO", " ORDER BY DT_COTACAO DESC ", False)
                                End If

                                If X_Preco_Venda_Custo_Medio = True Then
                                    txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, frm_Notas_Faturamento.ed_Filial.Text)
                                End If


                                txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Notas_Faturamento.txt_FrPagto.Text, frm_Notas_Faturamento.txt_DtEmissao.Text, txt_VlUnitario,
                                                                           X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)

                                ' When no operation type is shown, txt_CME_Validating runs with
                                ' this handler's own event arguments, so a cancel it sets also
                                ' cancels the product validation.
                                If Trim(lbl_CME.Text) = "" Then
                                    Call txt_CME_Validating(Me, e)
                                End If

                                txt_PrComissao.Text = Get_Comissao_Vendedor_Produto_Servico(txt_Vendedor.Text, txt_PrComissao.Text, False)

                                If X_Exibir_Dados_Estoque Then
                                    Dim ds_Produtos_Estoque As DataSet = New DataSet
                                    ds_Produtos_Estoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")

                                    If ds_Produtos_Estoque.Tables.Count > 0 Then
                                        If ds_Produtos_Estoque.Tables(0).Rows.Count > 0 Then
                                            lbl_Estoque.Text = "Estoque Disponível: " & Format(CDbl(ds_Produtos_Estoque.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "#,#####0.00000")
                                        End If
                                    End If
                                End If

                                Call Get_Carteira_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_Carteira.Text)

                                Call Get_Forma_Pagamento_Autorizada_Material(txt_Produto, frm_Notas_Faturamento.txt_FrPagto.Text)


                            End If

                        Else

                            lbl_Produto.Text = ""
                            lbl_Unidade.Text = ""
                            txt_VlUnitario.Text = "0,00"
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")

                        End If

                    End If

                    ' When quantity discounts are enabled, they may fill the discount boxes before
                    ' the value is derived from the percentage.
                    If X_Utiliza_Desconto_Quantidade Then

                        Call Get_Desconto_Quantidade(txt_Produto.Text, txt_NrQuantidade.Text, txt_VlUnitario.Text, txt_VlDesconto, txt_PrDesconto)

                    End If


                    ' The boxes are compared with numbers through Visual Basic's text conversion,
                    ' and non-numeric text throws into the Catch. The discount value is the total
                    ' times the percentage, so a total of 200 at 5 percent gives 10. A zero total
                    ' or a zero percentage sets both boxes to 0.
                    If txt_PrDesconto.Text > 0 Then

                        If ed_VlTotal.Text > 0 Then
                            txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)
                        Else
                            txt_VlDesconto.Text = 0
                            txt_PrDesconto.Text = 0
                        End If

                    Else
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Text = 0
                    End If

                    ' Formatting runs again because the discount boxes were just written as raw
                    ' numbers.
                    Call Formata_Campos()

                End If
            End If
        Catch ex As Exception
            ' Any exception from this handler or the helpers it calls goes to Trata_Erros with the
            ' method name, and e.Cancel keeps whatever value it had.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


End Class
