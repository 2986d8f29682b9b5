' Validates the product code typed into this item entry form when the field loses focus. It looks
' the material up among active materials visible to the current branch by material code, barcode
' or identification code. On a match it turns the field into the material code and fills the
' description, unit, reduction and IPI fields. It then builds the observation text from
' certificate, controlled-product, agrochemical and registry data, and recalculates taxes and the
' unit price through a chain of helpers. Non-numeric input opens the material search form and, if
' the field then holds a numeric code, runs the same tax and price chain without the observation
' steps. The header form frm_Outras_Notas supplies the entity, document type, branch, issue date,
' payment and operation values used throughout.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e.Cancel is set only when the lookup finds no material, which keeps focus in the field.
    ''' Every other failure path clears fields or shows an error but lets focus move on.
    ''' </summary>
    Private Sub txt_Produto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles txt_Produto.Validating

        Try

            ' An empty code only raises the error provider and zeroes the price. It does not
            ' cancel, so the user can still leave the field.
            If txt_Produto.Text = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Material é Obrigatório.")
                lbl_Produto.Text = ""
                lbl_Unidade.Text = ""
                txt_VlUnitario.Text = "0,00"
            Else
                ' When the text equals txt_DescCampo the handler returns before any query, so no
                ' field, price or observation text is touched.
                If txt_Produto.Text = txt_DescCampo Then Exit Sub

                ' IsNumeric decides the route. "7891234" goes straight to the database lookup,
                ' while "ABC" or "12a" goes to the search form in the Else branch.
                If IsNumeric(txt_Produto.Text) Then
                    '-----------------------------------------------------------------------------------------------------------
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Material."
                    ' DoEvents lets the status text repaint before the blocking query starts.
                    System.Windows.Forms.Application.DoEvents()

                    Dim rdoPesquisa As New Recordset
                    Dim Sql_Pesquisa As String

                    With rdoPesquisa
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes ADO report a real RecordCount, which the
                        ' checks at 58 and 87 depend on. A server-side forward-only cursor would
                        ' report -1.
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' The typed text is compared unquoted against CD_MATERIAL and quoted
                        ' against CD_CODBARRA and CD_IDENTIFICACAO. The branch filter accepts a
                        ' null CD_FILIAL_MATERIAL, an exact match, or a semicolon list containing
                        ' the branch. For branch 3 that means "3", "1;3;5", "1;3" or "3;5".
                        Sql_Pesquisa = "SELECT " &
                                       "CD_MATERIAL, " &
                                       "DS_MATERIAL, " &
                                       "DS_MATERIAL_NF, " &
                                       "CD_IDENTIFICACAO, " &
                                       "X_AGROTOXICO, " &
                                       "DS_ABREVIATURA, " &
                                       "VL_VENDA, " &
                                       "NR_PERCENTUAL_RED_ICMS, " &
                                       "AL_IPI, " &
                                       "NR_CERTIFICADO, " &
                                       "DS_UF_CERTIFICADO, " &
                                       "X_CONTROLADO, " &
                                       "DS_OBSNF, " &
                                       "ISNULL(X_EXIBIR_OBSERVACAO_RENASEM, 0) AS X_EXIBIR_OBSERVACAO_RENASEM, " &
                                       "X_CALCULA_METRO_QUADRADO, " &
                                       "X_CALCULA_METRO_CUBICO " &
                                       "FROM DBO.SEL_MATERIAIS " &
                                       "WHERE (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "') AND " &
                                       "(X_ATIVO = 1) AND " &
                                       "(CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & CStr(Codigo_Filial) & "' OR CD_FILIAL_MATERIAL LIKE '%;" & CStr(Codigo_Filial) & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & CStr(Codigo_Filial) & "' OR CD_FILIAL_MATERIAL LIKE '" & CStr(Codigo_Filial) & ";%')"
                        ' Abrir_RecordSet receives the current method name and this form's name
                        ' along with the recordset and SQL text.
                        Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rdoPesquisa, Sql_Pesquisa)
                        Sql_Pesquisa = ""

                        ' The fallback query runs only when X_Pesquisa_Cod_Identificacao_Vinculado
                        ' is on and the first query matched nothing.
                        If X_Pesquisa_Cod_Identificacao_Vinculado = True Then
                            If .RecordCount = 0 Then
                                ' The same Recordset object is reused, so it has to be closed
                                ' before it can be opened again. State 1 is adStateOpen.
                                If .State = 1 Then .Close()

                                ' This repeats the first query with the result of
                                ' Get_Materiais_Codigo_Identificacao spliced in after the
                                ' identification test and before the closing parenthesis. Whatever
                                ' it returns therefore joins the OR group and stays limited by the
                                ' active and branch filters.
                                Sql_Pesquisa = "SELECT " &
                                               "CD_MATERIAL, " &
                                               "DS_MATERIAL, " &
                                               "DS_MATERIAL_NF, " &
                                               "CD_IDENTIFICACAO, " &
                                               "X_AGROTOXICO, " &
                                               "DS_ABREVIATURA, " &
                                               "VL_VENDA, " &
                                               "NR_PERCENTUAL_RED_ICMS, " &
                                               "AL_IPI, " &
                                               "NR_CERTIFICADO, " &
                                               "DS_UF_CERTIFICADO, " &
                                               "X_CONTROLADO, " &
                                               "DS_OBSNF, " &
                                               "ISNULL(X_EXIBIR_OBSERVACAO_RENASEM, 0) AS X_EXIBIR_OBSERVACAO_RENASEM, " &
                                               "X_CALCULA_METRO_QUADRADO, " &
                                               "X_CALCULA_METRO_CUBICO " &
                                               "FROM DBO.SEL_MATERIAIS " &
                                               "WHERE (CD_MATERIAL = " & txt_Produto.Text & " OR CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") AND " &
                                               "(X_ATIVO = 1) AND " &
                                               "(CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & CStr(Codigo_Filial) & "' OR CD_FILIAL_MATERIAL LIKE '%;" & CStr(Codigo_Filial) & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & CStr(Codigo_Filial) & "' OR CD_FILIAL_MATERIAL LIKE '" & CStr(Codigo_Filial) & ";%')"
                                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rdoPesquisa, Sql_Pesquisa)
                                Sql_Pesquisa = ""
                            End If
                        End If

                        ' RecordCount here belongs to whichever query ran last, so a fallback hit
                        ' counts as found.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")
                            e.Cancel = True
                        Else
                            ' If several rows match, for example a code on one material and a
                            ' barcode on another, every field below comes from the first row the
                            ' query returns.
                            txt_VlDesconto.Text = "0,00"
                            txt_PrDesconto.Text = "0,00"
                            txt_PrReducao.Text = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                            txt_AliquotaIPI.Text = .Fields("AL_IPI").Value

                            ' The field is overwritten with CD_MATERIAL, so a barcode or
                            ' identification code typed by the user becomes the material code.
                            ' Later steps rely on this: CLng at 113, the SQL at 174 and the helper
                            ' calls all read txt_Produto.Text.
                            txt_Produto.Text = .Fields("CD_MATERIAL").Value

                            ' Get_Entidade_Especifica checks the material against the header
                            ' entity. On False the code and description are cleared and the
                            ' recordset is closed before leaving, without cancelling. Unit and
                            ' price are left as they were.
                            If Get_Entidade_Especifica(CStr(.Fields("CD_MATERIAL").Value), frm_Outras_Notas.txt_Entidade.Text) = False Then
                                txt_Produto.Text = ""
                                lbl_Produto.Text = ""
                                rdoPesquisa.Close()
                                rdoPesquisa = Nothing
                                Exit Sub
                            End If

                            ' With X_Nome_Venda_Produto on, the nota-fiscal description is shown
                            ' when present and DS_MATERIAL is used when it is DBNull.
                            If X_Nome_Venda_Produto = True Then
                                lbl_Produto.Text = If(IsDBNull(.Fields("DS_MATERIAL_NF").Value), .Fields("DS_MATERIAL").Value, .Fields("DS_MATERIAL_NF").Value).ToString
                            Else
                                lbl_Produto.Text = .Fields("DS_MATERIAL").Value
                            End If

                            lbl_Unidade.Text = .Fields("DS_ABREVIATURA").Value
                            ' This is the first price in the chain, based on document type,
                            ' material and branch. CLng throws on a non-numeric header field, and
                            ' the exception ends up in the Catch at the bottom.
                            txt_VlUnitario.Text = Get_Valor_Unitario_Tipo_Documento(CLng(frm_Outras_Notas.txt_TipoDoc.Text), CLng(txt_Produto.Text), CLng(frm_Outras_Notas.ed_Filial.Text))

                            ' Observation pieces are appended to the existing text, each followed
                            ' by a space, so text already in txt_OBS is kept in front.
                            If IsDBNull(.Fields("DS_OBSNF").Value) = False Then
                                If Trim(.Fields("DS_OBSNF").Value) <> "" Then
                                    txt_OBS.Text = txt_OBS.Text & .Fields("DS_OBSNF").Value & " "
                                End If
                            End If

                            ' The certificate number is appended together with its UF, in the form
                            ' "Certificado Nr. <number> <UF> ".
                            If IsDBNull(.Fields("NR_CERTIFICADO").Value) = False Then
                                If Trim(.Fields("NR_CERTIFICADO").Value) <> "" Then
                                    txt_OBS.Text = txt_OBS.Text & "Certificado Nr. " & .Fields("NR_CERTIFICADO").Value & " " & .Fields("DS_UF_CERTIFICADO").Value & " "
                                End If
                            End If

                            ' Controlled materials trigger two extra lookups: license data for the
                            ' header entity, and shipping and risk data for the material's
                            ' subgroup.
                            If .Fields("X_CONTROLADO").Value = True Then
                                '-----------------------------------------------------------------------------------------------------------
                                st_Status.Text = "Aguarde... Pesquisando Informações Polícia Federal - Produto Controlado."
                                System.Windows.Forms.Application.DoEvents()

                                Dim rdoPesquisa_PF As New Recordset
                                Dim Sql_PF As String

                                With rdoPesquisa_PF
                                    .ActiveConnection = ConexaoBd.CnBanco
                                    .CursorLocation = CursorLocationEnum.adUseClient

                                    ' License data is read by entity code taken from the header
                                    ' form, not by material.
                                    Sql_PF = "SELECT " &
                                             "NR_LICENCA_PF, " &
                                             "DT_LICENCA_PF, " &
                                             "DT_PROTOCOLO_PF " &
                                             "FROM DBO.TBL_ENTIDADES_DADOS_ADICIONAIS " &
                                             "WHERE CD_ENTIDADE = " & frm_Outras_Notas.txt_Entidade.Text
                                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rdoPesquisa_PF, Sql_PF)
                                    Sql_PF = ""

                                    ' Each license field is appended only when it is not DBNull.
                                    ' When the entity has no row, nothing is added.
                                    If .RecordCount > 0 Then
                                        If IsDBNull(.Fields("NR_LICENCA_PF").Value) = False Then
                                            txt_OBS.Text = txt_OBS.Text & "Licença PF. " & .Fields("NR_LICENCA_PF").Value & " "
                                        End If

                                        If IsDBNull(.Fields("DT_LICENCA_PF").Value) = False Then
                                            txt_OBS.Text = txt_OBS.Text & "Dt. Vencimento: " & .Fields("DT_LICENCA_PF").Value & " "
                                        End If

                                        If IsDBNull(.Fields("DT_PROTOCOLO_PF").Value) = False Then
                                            txt_OBS.Text = txt_OBS.Text & "Dt. Protocolo Renovação: " & .Fields("DT_PROTOCOLO_PF").Value & " "
                                        End If
                                    End If

                                    rdoPesquisa_PF.Close()
                                    rdoPesquisa_PF = Nothing
                                End With
                                '-----------------------------------------------------------------------------------------------------------

                                st_Status.Text = "Aguarde... Pesquisando Informações Sub-Grupo - Produto Controlado."
                                System.Windows.Forms.Application.DoEvents()

                                Dim XCD_SubGrupo As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name,
                                                                                "",
                                                                                "CD_SUBGRUPO",
                                                                                "TBL_MATERIAIS",
                                                                                "CD_MATERIAL = " & txt_Produto.Text,
                                                                                "",
                                                                                "",
                                                                                False)

                                Dim rdoPesquisa_Sub As New Recordset
                                Dim Sql_Sub As String

                                With rdoPesquisa_Sub
                                    .ActiveConnection = ConexaoBd.CnBanco
                                    .CursorLocation = CursorLocationEnum.adUseClient

                                    Sql_Sub = "SELECT " &
                                             "DS_GRUPO_EMBARQUE, " &
                                             "NR_CLASSE_RISCO, " &
                                             "NR_ONU " &
                                             "FROM DBO.TBL_MATERIAIS_SUBGRUPO " &
                                             "WHERE CD_SUBGRUPO = " & XCD_SubGrupo
                                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rdoPesquisa_Sub, Sql_Sub)
                                    Sql_Sub = ""

                                    ' Only non-null subgroup fields are appended, each with its
                                    ' own label.
                                    If .RecordCount > 0 Then
                                    If IsDBNull(.Fields("DS_GRUPO_EMBARQUE").Value) = False Then txt_OBS.Text = txt_OBS.Text & "Grupo Embarque. " & .Fields("DS_GRUPO_EMBARQUE").Value & " "
                                    If IsDBNull(.Fields("NR_CLASSE_RISCO").Value) = False Then txt_OBS.Text = txt_OBS.Text & "Classe Risco: " & .Fields("NR_CLASSE_RISCO").Value & " "
                                    If IsDBNull(.Fields("NR_ONU").Value) = False Then txt_OBS.Text = txt_OBS.Text & "ONU: " & .Fields("NR_ONU").Value & " "
                                    End If

                                    rdoPesquisa_Sub.Close()
                                    rdoPesquisa_Sub = Nothing
                                End With
                                '-----------------------------------------------------------------------------------------------------------
                            End If

                            ' The agrochemical query uses CD_MATERIAL from the outer recordset,
                            ' which is still open inside the outer With block.
                            If .Fields("X_AGROTOXICO").Value = True Then
                                '-----------------------------------------------------------------------------------------------------------
                                Dim rdoPesquisa_Agro As New Recordset
                                Dim Sql_Agro As String

                                With rdoPesquisa_Agro
                                    .ActiveConnection = ConexaoBd.CnBanco
                                    .CursorLocation = CursorLocationEnum.adUseClient

                                    ' One material yields at most the registration, ONU, risk and
                                    ' active-ingredient fields selected here.
                                    Sql_Agro = "SELECT " &
                                             "NR_REGISTRO_MIN_AGRICULTURA, " &
                                             "NR_NUMERO_ONU, " &
                                             "DS_SUBCLASSIFICACAO, " &
                                             "DS_PRINCIPIO_ATIVO, " &
                                             "NR_NUMERO_RISCO " &
                                             "FROM DBO.TBL_MATERIAIS_AGROTOXICOS " &
                                             "WHERE CD_MATERIAL = " & rdoPesquisa.Fields("CD_MATERIAL").Value
                                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rdoPesquisa_Agro, Sql_Agro)
                                    Sql_Agro = ""

                                    ' DS_MATERIAL_NF from the outer recordset is appended first,
                                    ' then ONU, risk, active ingredient and RMA. All of this
                                    ' happens only when an agrochemical row exists.
                                    If .RecordCount > 0 Then
                                        If IsDBNull(rdoPesquisa.Fields("DS_MATERIAL_NF").Value) = False Then txt_OBS.Text = txt_OBS.Text & rdoPesquisa.Fields("DS_MATERIAL_NF").Value & " "
                                        If IsDBNull(.Fields("NR_NUMERO_ONU").Value) = False Then txt_OBS.Text = txt_OBS.Text & "ONU: " & .Fields("NR_NUMERO_ONU").Value & " "
                                        If IsDBNull(.Fields("NR_NUMERO_RISCO").Value) = False Then txt_OBS.Text = txt_OBS.Text & "Classe Risco: " & .Fields("NR_NUMERO_RISCO").Value & " "
                                        If IsDBNull(.Fields("DS_PRINCIPIO_ATIVO").Value) = False Then txt_OBS.Text = txt_OBS.Text & "Principio Ativo: " & .Fields("DS_PRINCIPIO_ATIVO").Value & " "
                                        If IsDBNull(.Fields("NR_REGISTRO_MIN_AGRICULTURA").Value) = False Then txt_OBS.Text = txt_OBS.Text & "Nr. RMA: " & .Fields("NR_REGISTRO_MIN_AGRICULTURA").Value & " "
                                    End If

                                    rdoPesquisa_Agro.Close()
                                    rdoPesquisa_Agro = Nothing
                                End With
                                '-----------------------------------------------------------------------------------------------------------
                            End If

                            ' The Renasem text is added only when Ds_Renasem is not blank and the
                            ' material's flag is set. Unlike the other pieces, no trailing space
                            ' follows it.
                            If Trim(Ds_Renasem) <> "" Then
                                ' ISNULL in the query turns a missing flag into 0, so this
                                ' comparison never meets a DBNull.
                                If .Fields("X_EXIBIR_OBSERVACAO_RENASEM").Value = True Then txt_OBS.Text = txt_OBS.Text & "Registro Renasem: " & Ds_Renasem
                            End If

                            ' Busca_Natureza runs only while txt_CME is disabled.
                            If txt_CME.Enabled = False Then Busca_Natureza()

                            ' The tax and unit helpers run after the code is settled and before
                            ' the price chain, in this order: taxes, Funrural rate, ICMS
                            ' reduction, whole-unit flag, FCI number.
                            Get_Impostos(False)
                            Get_Aliquota_Funrural()
                            Get_Reducao_ICMS()
                            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)
                            Get_NroFCI()

                            ' Each price step overwrites txt_VlUnitario, so the last step that
                            ' applies wins. For example, a document-type price of 10,00 becomes a
                            ' table price of 9,50, then the average cost if
                            ' X_Preco_Venda_Custo_Medio is on, and then a promotion price on a
                            ' "SAÍDA" operation.
                            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, "", "", frm_Outras_Notas.txt_DtEmissao.Text)

                            ' When enabled, the average cost replaces the table price entirely
                            ' rather than adjusting it.
                            If X_Preco_Venda_Custo_Medio = True Then
                                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, CLng(frm_Outras_Notas.ed_Filial.Text))
                            End If

                            'VERIFICA SE O PRODUTO POSSUI PROMOÇÃO'==================================================================================================
                            If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Outras_Notas.txt_FrPagto.Text, frm_Outras_Notas.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)
                            'VERIFICA SE O PRODUTO POSSUI PROMOÇÃO'==================================================================================================

                            '-----------------------------------------------------------------------------------------------------------
                            If X_Cod_Identificacao_OBS = True Then
                                ' With X_Cod_Identificacao_OBS on, the identification code is
                                ' joined to the trimmed observation with " - ". If the observation
                                ' is blank, the code becomes the whole text.
                                If IsDBNull(.Fields("CD_IDENTIFICACAO").Value) = False Then
                                    If Trim(txt_OBS.Text) <> "" Then
                                        txt_OBS.Text = Trim(txt_OBS.Text) & " - " & .Fields("CD_IDENTIFICACAO").Value
                                    Else
                                        txt_OBS.Text = .Fields("CD_IDENTIFICACAO").Value
                                    End If
                                End If
                            End If
                            '-----------------------------------------------------------------------------------------------------------

                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")

                            ' Formata_Campos runs after every value is filled and the error
                            ' provider is cleared.
                            Call Formata_Campos()
                        End If

                        ' The main recordset is closed on the success path and on the not-found
                        ' path. The entity-check path closes it earlier, at 101.
                        rdoPesquisa.Close()
                        rdoPesquisa = Nothing
                    End With
                Else
                    If txt_Produto.Text <> "" Then
                        ' frm_Nome is set to this form's name before Centra_Pesquisa opens
                        ' frm_PesqMateriais.
                        frm_Nome = Me.Name
                        Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                        ' After the search the field is checked again. Text that is still
                        ' non-numeric clears the item fields and raises the error provider,
                        ' without cancelling.
                        If IsNumeric(txt_Produto.Text) = False Then
                            txt_Produto.Text = ""
                            lbl_Produto.Text = ""
                            lbl_Unidade.Text = ""
                            txt_VlUnitario.Text = "0,00"
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                        Else
                            ' In this branch Busca_Natureza and Get_Aliquota_Funrural run first
                            ' when txt_CME is disabled, and Get_Aliquota_Funrural runs again at
                            ' 303.
                            If txt_CME.Enabled = False Then
                                Busca_Natureza()
                                Get_Aliquota_Funrural()
                            End If

                            ' The same price chain as the numeric branch follows: document-type
                            ' price, table price, optional average cost, then promotion on
                            ' "SAÍDA". Description, unit and observation are not filled here.
                            txt_VlUnitario.Text = Get_Valor_Unitario_Tipo_Documento(CLng(frm_Outras_Notas.txt_TipoDoc.Text), CLng(txt_Produto.Text), CLng(frm_Outras_Notas.ed_Filial.Text))

                            Get_Impostos(False)
                            Get_Aliquota_Funrural()
                            Get_Reducao_ICMS()
                            X_Unidade_Inteira = Get_Unidade_Inteira(txt_Produto.Text)
                            Get_NroFCI()

                            txt_VlUnitario.Text = Get_Tabela_Preco_Filial(txt_Produto.Text, txt_VlUnitario.Text, "", "", frm_Outras_Notas.txt_DtEmissao.Text)

                            If X_Preco_Venda_Custo_Medio = True Then
                                txt_VlUnitario.Text = Busca_CustoMedio(txt_Produto.Text, CLng(frm_Outras_Notas.ed_Filial.Text))
                            End If

                            'VERIFICA SE O PRODUTO POSSUI PROMOÇÃO'==================================================================================================
                            If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then txt_VlUnitario.Text = Get_Produto_Promocao(Me, False, txt_Produto.Text, frm_Outras_Notas.txt_FrPagto.Text, frm_Outras_Notas.txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, True, Promocao)
                            'VERIFICA SE O PRODUTO POSSUI PROMOÇÃO'==================================================================================================

                            If Trim(lbl_CME.Text) = "" Then Call txt_CME_Validating(Me, e)
                        End If
                    Else
                        lbl_Produto.Text = ""
                        lbl_Unidade.Text = ""
                        txt_VlUnitario.Text = "0,00"
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Código do Produto é Obrigatório.")
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a CLng on a non-numeric header field or a failed query, is
            ' passed to Trata_Erros with the method name. e.Cancel stays unset, and fields filled
            ' before the failure keep their values.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
