' Item entry form for invoice lines. Formata_Campos puts every numeric field into a parseable
' state, formats quantities and unit prices to configured decimal counts, and recomputes the line
' totals from the formatted text. Get_Reducao_ICMS_Tipo fills the ICMS reduction percentage from
' the product type and the destination state. Get_Vendedor_Cliente copies the salesperson linked
' to the invoice's client, filtered by branch access, and then runs the vendor field's validation.
' All three read controls on the parent invoice form or on this one, show progress in st_Status
' and send any exception to Trata_Erros with the method name.
Partial Public Class frm_Notas_Faturamento_Itens
    Inherits Form

    ''' <summary>
    ''' Works in two passes: first every numeric field is reset to a default when its text is not
    ''' numeric, then the fields are formatted and totals recomputed. The order matters because the
    ''' second pass calls CDbl on the same text, which would throw on non-numeric input had the
    ''' reset not run first.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            ' DoEvents lets the status label repaint before the work begins, since the routine
            ' runs on the UI thread.
            Application.DoEvents()
            '***********************************************************************************************************************************
            'VERIFICA SE OS CAMPOS NUMÉRICOS ESTÃO COMPATÍVEIS COM O FORMULÁRIO
            '***********************************************************************************************************************************
            If Not IsNumeric(txt_VlUnitario_Moeda.Text) Then
                ' The integer default is turned into the text "0" on assignment; most fields
                ' default to zero.
                txt_VlUnitario_Moeda.Text = 0
            End If
            If Not IsNumeric(ed_VlTotal_Moeda.Text) Then
                ed_VlTotal_Moeda.Text = 0
            End If
            If Not IsNumeric(txt_VlUnitario.Text) Then
                txt_VlUnitario.Text = 0
            End If
            If Not IsNumeric(ed_VlTotal.Text) Then
                ed_VlTotal.Text = 0
            End If
            If Not IsNumeric(txt_NrQuantidade.Text) Then
                ' Quantity defaults to 1, not 0, so an empty quantity still yields a line total
                ' equal to the unit price further down.
                txt_NrQuantidade.Text = 1
            End If
            If Not IsNumeric(txt_NrQuantidade_Entregue.Text) Then
                txt_NrQuantidade_Entregue.Text = 0
            End If
            If Not IsNumeric(txt_AliquotaIPI.Text) Then
                txt_AliquotaIPI.Text = 0
            End If
            If Not IsNumeric(txt_PrReducao.Text) Then
                txt_PrReducao.Text = 0
            End If
            If Not IsNumeric(txt_PrReducaoST.Text) Then
                txt_PrReducaoST.Text = 0
            End If
            If Not IsNumeric(txt_PrComissao.Text) Then
                txt_PrComissao.Text = 0
            End If
            If Not IsNumeric(txt_Aliquota_ICMS.Text) Then
                txt_Aliquota_ICMS.Text = 0
            End If
            If Not IsNumeric(txt_VlDesconto.Text) Then
                txt_VlDesconto.Text = 0
            End If
            If Not IsNumeric(txt_PrDesconto.Text) Then
                txt_PrDesconto.Text = 0
            End If
            If Not IsNumeric(txt_PrMargem_ST.Text) Then
                txt_PrMargem_ST.Text = 0
            End If
            If Not IsNumeric(txt_AliquotaICMS_ST.Text) Then
                txt_AliquotaICMS_ST.Text = 0
            End If
            If Not IsNumeric(lbl_VlUnitario_Convertido.Text) Then
                lbl_VlUnitario_Convertido.Text = 0
            End If
            If Not IsNumeric(lbl_NrQuantidade_Convertida.Text) Then
                lbl_NrQuantidade_Convertida.Text = 0
            End If
            ' Unlike the neighbouring checks, this one tests a variable rather than a control's
            ' text, so a non-numeric discount limit becomes 0.
            If Not IsNumeric(Pr_Maximo_Desconto_Usuario) Then
                Pr_Maximo_Desconto_Usuario = 0
            End If
            If Not IsNumeric(ed_TotalQuantidade.Text) Then
                ed_TotalQuantidade.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_ICMS.Text) Then
                ed_TotalVl_ICMS.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_ICMSSubst.Text) Then
                ed_TotalVl_ICMSSubst.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_IPI.Text) Then
                ed_TotalVl_IPI.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_Produtos.Text) Then
                ed_TotalVl_Produtos.Text = 0
            End If
            If Not IsNumeric(ed_TotalVlBase_ICMS.Text) Then
                ed_TotalVlBase_ICMS.Text = 0
            End If
            If Not IsNumeric(ed_TotalVlBase_ICMSSubst.Text) Then
                ed_TotalVlBase_ICMSSubst.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_Cofins.Text) Then
                ed_TotalVl_Cofins.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_PIS.Text) Then
                ed_TotalVl_PIS.Text = 0
            End If
            If Not IsNumeric(ed_VlTotal_Liquido.Text) Then
                ed_VlTotal_Liquido.Text = 0
            End If
            If Not IsNumeric(ed_TotalVl_Desconto.Text) Then
                ed_TotalVl_Desconto.Text = 0
            End If
            '***********************************************************************************************************************************
            'FORMATA CAMPOS NUMÉRICOS
            Select Case Numero_Casas_Decimais_Quantidade
                ' Numero_Casas_Decimais_Quantidade picks a pattern with that many decimal places
                ' for the three quantity fields. A value outside 0 to 7 matches no case and leaves
                ' them as typed. With 2, a quantity of 1234.5 becomes "1,234.50" under a culture
                ' with comma grouping and point decimals.
                Case 0
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#0")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#0")
                Case 1
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,#0.0")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#0.0")
                Case 2
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,##0.00")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,##0.00")
                Case 3
                    ' The extra # placeholders before the 0 add no digits. For 3 decimals, 1234.5
                    ' becomes "1,234.500" under the same culture.
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,###0.000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,###0.000")
                Case 4
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,####0.0000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,####0.0000")
                Case 5
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,#####0.00000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#####0.00000")
                Case 6
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,######0.000000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,######0.000000")
                Case 7
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")
                    txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "#,#######0.0000000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#######0.0000000")
            End Select
            ' For whole-unit products this overrides the decimal formatting above and rounds the
            ' quantity to an integer, e.g. 2.4 becomes "2".
            If X_Unidade_Inteira Then
                txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                ' Replacing Text while the quantity box has focus moves the caret. Shift+End then
                ' selects from the caret to the end of the text.
                If Me.ActiveControl.Name = txt_NrQuantidade.Name Then
                    SendKeys.Send("+{END}")
                End If
            End If
            If X_Unidade_Inteira Then
                ' Delivered quantity and converted quantity get the same whole-number treatment as
                ' the main quantity.
                txt_NrQuantidade_Entregue.Text = Format(CDbl(txt_NrQuantidade_Entregue.Text), "0")
            End If
            If X_Unidade_Inteira Then
                lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "0")
            End If
            ' Unit prices follow the same 0 to 7 decimal scheme as quantities, driven by their own
            ' setting. The local-currency price, the foreign-currency price and the converted
            ' price are kept alike.
            Select Case Numero_Casas_Decimais_Vl_Unitario
                Case 0
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#0")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#0")
                Case 1
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#0.0")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#0.0")
                Case 2
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,##0.00")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,##0.00")
                Case 3
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,###0.000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,###0.000")
                Case 4
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,####0.0000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,####0.0000")
                Case 5
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#####0.00000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#####0.00000")
                Case 6
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,######0.000000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,######0.000000")
                Case 7
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000")
                    txt_VlUnitario_Moeda.Text = Format(CDbl(txt_VlUnitario_Moeda.Text), "#,#######0.0000000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#######0.0000000")
            End Select
            ' "Standard" is the named format with group separators and two decimals.
            txt_AliquotaIPI.Text = Format(txt_AliquotaIPI.Text, "Standard")
            ' Both reduction percentages keep four decimals, while the other rates and totals
            ' below get two.
            txt_PrReducao.Text = Format(CDbl(txt_PrReducao.Text), "#,####0.0000")
            txt_PrReducaoST.Text = Format(CDbl(txt_PrReducaoST.Text), "#,####0.0000")
            txt_PrMargem_ST.Text = Format(txt_PrMargem_ST.Text, "Standard")
            txt_AliquotaICMS_ST.Text = Format(txt_AliquotaICMS_ST.Text, "Standard")
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_ICMS.Text = Format(ed_TotalVl_ICMS.Text, "Standard")
            ed_TotalVl_ICMSSubst.Text = Format(ed_TotalVl_ICMSSubst.Text, "Standard")
            ed_TotalVl_IPI.Text = Format(ed_TotalVl_IPI.Text, "Standard")
            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")
            ed_TotalVlBase_ICMS.Text = Format(ed_TotalVlBase_ICMS.Text, "Standard")
            ed_TotalVlBase_ICMSSubst.Text = Format(ed_TotalVlBase_ICMSSubst.Text, "Standard")
            txt_PrComissao.Text = Format(txt_PrComissao.Text, "Standard")
            ' Points are turned into commas before formatting, so under a culture with comma
            ' decimals a rate typed as "17.5" is read as 17.5 and shown as "17,50".
            txt_Aliquota_ICMS.Text = Format(txt_Aliquota_ICMS.Text.Replace(".", ","), "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")
            ed_TotalVl_PIS.Text = Format(ed_TotalVl_PIS.Text, "Standard")
            ed_TotalVl_Cofins.Text = Format(ed_TotalVl_Cofins.Text, "Standard")
            ed_VlTotal_Liquido.Text = Format(ed_VlTotal_Liquido.Text, "Standard")
            ed_TotalVl_Desconto.Text = Format(ed_TotalVl_Desconto.Text, "Standard")
            ' The line total is recomputed from the already formatted quantity and unit price, so
            ' it reflects their rounding. For example, quantity 3 and unit 2.50 give 7.5, shown as
            ' "7.50" by the next line.
            ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")
            ' The foreign-currency total uses the same quantity times the foreign-currency unit
            ' price.
            ed_VlTotal_Moeda.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario_Moeda.Text)
            ed_VlTotal_Moeda.Text = Format(ed_VlTotal_Moeda.Text, "Standard")
            ' "Pronto." is reached only when every step succeeds. After an exception the status
            ' keeps the last "Aguarde..." text, and any fields after the failing one stay
            ' unformatted.
            st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The handler receives the exception message, the method name and the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless the product code is numeric. It finds the product's type, then the state
    ''' the operation is bound to, and copies the reduction percentage only when a row exists for
    ''' that type and state. With no such row, txt_PrReducao keeps its current value; it is not
    ''' reset to zero.
    ''' </summary>
    Private Sub Get_Reducao_ICMS_Tipo()
        Try
            ' The numeric check also allows the product code to be placed unquoted in the filter
            ' text below.
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            st_Status.Text = "Aguarde... Buscando Tipo do Produto."
            Application.DoEvents()
            Dim Cd_Tipo_Produto As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_TIPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)
            st_Status.Text = "Aguarde... Buscando UF do Cliente."
            Application.DoEvents()
            Dim Ds_UF As String = ""
            ' Index 1 of the parent form's destination combo takes the branch's own state. Every
            ' other index, including -1 when nothing is selected, reads the client's state through
            ' the view, keyed by the invoice code in lbl_Cod.
            Select Case frm_Notas_Faturamento.cmb_Nr_Destino_Operacao.SelectedIndex
                Case 1
                    Ds_UF = Ds_UF_Filial
                Case Else
                    Ds_UF = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_UF", "SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO", "CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text, "", "", False)
            End Select
            ' When the type lookup returns anything non-numeric, no reduction is searched and the
            ' field stays as it was.
            If IsNumeric(Cd_Tipo_Produto) Then
                st_Status.Text = "Aguarde... Verificando se Configuração de Redução de ICMS."
                Application.DoEvents()
                ' Count first, then fetch, so the field is written only when a matching row
                ' exists. Apostrophes in the state are doubled, so the value stays inside its SQL
                ' literal.
                If Funcoes.Busca_Count("TBL_MATERIAIS_TIPOS_ALIQUOTAS_REDUCAO", "CD_TIPO = " & Cd_Tipo_Produto & " AND DS_UF = '" & Replace(Ds_UF, "'", "''") & "'") > 0 Then
                    st_Status.Text = "Aguarde... Buscando Redução de Icms."
                    Application.DoEvents()
                    ' The value is stored as returned by the lookup. Formata_Campos is what brings
                    ' it to four decimals.
                    txt_PrReducao.Text = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_RED_ICMS", "TBL_MATERIAIS_TIPOS_ALIQUOTAS_REDUCAO", "CD_TIPO = " & Cd_Tipo_Produto & " AND DS_UF = '" & Replace(Ds_UF, "'", "''") & "'", "", "", False)
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Joins TBL_ENTIDADES to itself: the client row, found by code, links through CD_VENDEDOR to
    ''' the vendor row that supplies the name. The vendor is accepted when its DS_FILIAIS_ACESSO is
    ''' null, equals Codigo_Filial, or holds it in a semicolon list. For a list "01;03" and branch
    ''' "03", the wrapped text ";01;03;" matches "%;03;%", while a branch "3" does not. Val reads
    ''' the client text only up to its first non-numeric character, e.g. "12a" gives 12, and gives 0
    ''' when there are no leading digits.
    ''' </summary>
    Private Sub Get_Vendedor_Cliente()
        Try
            Dim Rst As New ADODB.Recordset
            Dim StrSQL As String
            With Rst
                .ActiveConnection = CnBanco
                ' A client-side cursor makes ADO report the real RecordCount; a server-side cursor
                ' can report -1, which would fail the test below.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                StrSQL = "SELECT DBO.TBL_ENTIDADES.CD_ENTIDADE, DBO.TBL_ENTIDADES.CD_VENDEDOR, TBL_ENTIDADES_1.DS_ENTIDADE " & _
                                "FROM DBO.TBL_ENTIDADES INNER JOIN DBO.TBL_ENTIDADES AS TBL_ENTIDADES_1 ON DBO.TBL_ENTIDADES.CD_VENDEDOR = TBL_ENTIDADES_1.CD_ENTIDADE " & _
                                "WHERE (DBO.TBL_ENTIDADES.CD_ENTIDADE = " & Val(frm_Notas_Faturamento.txt_Cliente.Text) & ") AND " & _
                                "(TBL_ENTIDADES_1.DS_FILIAIS_ACESSO IS NULL OR " & _
                                "TBL_ENTIDADES_1.DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR " & _
                                "';' + TBL_ENTIDADES_1.DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')"
                Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, StrSQL)
                StrSQL = String.Empty
                Try
                    ' When several rows match, only the current first row is used.
                    If .RecordCount > 0 Then
                        txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        ' The vendor box's Validating handler is called directly with fresh
                        ' arguments, so its checks run as if the user had left the field. Its
                        ' Cancel flag is not read here.
                        Dim Cancela As New System.ComponentModel.CancelEventArgs
                        Call txt_Vendedor_Validating(Me, Cancela)
                    End If
                Finally
                    ' The recordset is closed on every path. An exception then goes to the
                    ' handler.
                    .Close()
                End Try
            End With
            ' Drops the reference to the closed recordset.
            Rst = Nothing
        Catch ex As Exception
            ' Errors from opening the recordset or reading its fields arrive here after the inner
            ' Finally has closed it.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
