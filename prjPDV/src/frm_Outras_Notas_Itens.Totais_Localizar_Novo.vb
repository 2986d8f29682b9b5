' Loads one item of a note into this screen, shows the item's summed tax totals, normalises and
' formats every numeric field, and clears the screen for a new item. Localizar first copies the
' note header into the screen, because ed_Nota must be filled before any query reads it. It then
' reads the item, closes that recordset and calls Carrega_Totais_Itens, which sums the item's rows
' and ends with Carrega_Grid_Itens and Formata_Campos. Novo resets the screen and calls
' Formata_Campos without reloading totals. The note code comes from ed_Nota and the item code from
' ed_Item or Codigo_Pesquisado, and each method passes its own errors to Trata_Erros instead of
' raising them.
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    'Chamado 1473
    Private Sub Carrega_Totais_Itens()
        ' Loads the tax and value totals of the current item on the current note into the total
        ' fields, then reloads the grid and reformats every field.
        Try

            ' ed_Item is placed in the SQL without quotes, so this check keeps the WHERE clause a
            ' number comparison. A blank or non-numeric item code skips the query and the totals
            ' keep their current text.
            If IsNumeric(ed_Item.Text) Then

                st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
                ' DoEvents lets the status text repaint before the blocking query runs.
                Application.DoEvents()

                Dim SQL As String
                ' TbNotaEmitida_Total belongs to the form and is reused on every call rather than
                ' created here. That is why its open state has to be checked before it is opened
                ' again.
                With TbNotaEmitida_Total
                    ' An open ADODB recordset cannot be opened again, so the previous result is
                    ' closed first.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                    ' NR_QUANTIDADE counts the item's rows; every value column is summed over them,
                    ' so exactly one row comes back. No matching row returns zeros.
                    SQL = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, " _
                        & "ISNULL(SUM(VL_CUSTO_OPERACAO),0) AS VL_CUSTO_OPERACAO, ISNULL(SUM(VL_PIS),0) AS VL_PIS, ISNULL(SUM(VL_COFINS),0) AS VL_COFINS, ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, " _
                        & "ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI, ISNULL(SUM(VL_ICMS_SUBST),0) AS VL_ICMS_SUBST, ISNULL(SUM(VL_DESCONTO_ITEM),0) AS VL_DESCONTO " _
                        & "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " _
                        & "WHERE (CD_NOTA = " & CLng(ed_Nota.Text) & ") AND (CD_ITEM  = " & ed_Item.Text & ") "


                    ' A non-numeric ed_Nota makes CLng throw while the SQL is being built, before
                    ' this line runs, so the totals are not touched and the error goes to the
                    ' Catch.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida_Total, SQL)

                    ' Only the text is cleared here. The recordset stays open so the lines below
                    ' can read it.
                    SQL = String.Empty
                End With

                With TbNotaEmitida_Total

                    .Requery()
                    If .RecordCount > 0 Then

                        ' The single summed row is shown; an item without rows shows zeros.
                        ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                        ' Values are stored raw, for example 1234.5 as "1234.5". Formata_Campos at
                        ' the end of this method turns them into two-decimal text.
                        ed_TotalVlBase_ICMS.Text = .Fields("Vl_BASE_ICMS").Value
                        ed_TotalVlBase_ICMSSubst.Text = .Fields("Vl_BASE_ICMS_SUBST").Value
                        ed_TotalVl_ICMS.Text = .Fields("VL_ICMS").Value
                        ed_TotalVl_ICMSSubst.Text = .Fields("VL_ICMS_SUBST").Value
                        ed_TotalVl_IPI.Text = .Fields("Vl_IPI").Value
                        ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
                        ed_TotalVl_PIS.Text = .Fields("VL_PIS").Value
                        ed_TotalVl_Cofins.Text = .Fields("VL_COFINS").Value
                        ed_TotalVl_Custo_Operacao.Text = .Fields("VL_CUSTO_OPERACAO").Value
                    End If
                End With
            End If

            ' Runs even when the item code is not numeric, so the grid and formatting are
            ' refreshed without reloading the totals.
            Carrega_Grid_Itens()
            ' Formata_Campos ends by setting the status to "Pronto.", which replaces the "Aguarde"
            ' text above. This method sets no final status of its own.
            Formata_Campos()

        Catch ex As Exception

            ' The method name is appended so the error report shows where it came from.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Non-numeric fields are first reset to a default so that the CDbl and Format calls below
    ''' cannot throw. The module-level strings Nr_Fator_Conversao and Pr_Maximo_Desconto_Usuario are
    ''' reset the same way.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            ' During Carrega_Totais_Itens this replaces the "Atualizando Totais" message, and the
            ' final "Pronto." comes from this method.
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Each check below replaces only text that IsNumeric rejects, such as an empty box.
            ' Text that is already numeric, including separated text from an earlier pass, is kept
            ' and reformatted.
            If IsNumeric(txt_VlUnitario.Text) = False Then
                txt_VlUnitario.Text = 0
            End If

            If IsNumeric(ed_VlTotal.Text) = False Then
                ed_VlTotal.Text = 0
            End If
            ' The quantity defaults to 1, not 0, so quantity times price still yields the unit
            ' price.
            If IsNumeric(txt_NrQuantidade.Text) = False Then
                txt_NrQuantidade.Text = 1
            End If

            If IsNumeric(txt_AliquotaIPI.Text) = False Then
                txt_AliquotaIPI.Text = 0
            End If

            If IsNumeric(txt_PrReducao.Text) = False Then
                txt_PrReducao.Text = 0
            End If

            If IsNumeric(txt_PrReducaoST.Text) = False Then
                txt_PrReducaoST.Text = 0
            End If

            If IsNumeric(txt_VlAduaneiro.Text) = False Then
                txt_VlAduaneiro.Text = 0
            End If

            If IsNumeric(txt_IOF.Text) = False Then
                txt_IOF.Text = 0
            End If

            If IsNumeric(txt_Aliquota_ICMS.Text) = False Then
                txt_Aliquota_ICMS.Text = 0
            End If
            If IsNumeric(txt_AliquotaFunrural.Text) = False Then
                txt_AliquotaFunrural.Text = 0
            End If

            If IsNumeric(txt_VlDesconto.Text) = False Then
                txt_VlDesconto.Text = 0
            End If

            If IsNumeric(txt_PrDesconto.Text) = False Then
                txt_PrDesconto.Text = 0
            End If

            If IsNumeric(lbl_VlUnitario_Convertido.Text) = False Then
                lbl_VlUnitario_Convertido.Text = 0
            End If
            If IsNumeric(lbl_NrQuantidade_Convertida.Text) = False Then
                lbl_NrQuantidade_Convertida.Text = 0
            End If
            ' Nr_Fator_Conversao only gets its default here. It is not displayed or formatted by
            ' this method.
            If IsNumeric(Nr_Fator_Conversao) = False Then
                Nr_Fator_Conversao = 0
            End If
            If IsNumeric(lbl_VlCusto_Unitario_PreCalculo.Text) = False Then
                lbl_VlCusto_Unitario_PreCalculo.Text = 0
            End If
            If IsNumeric(txt_PrMargem_ST.Text) = False Then
                txt_PrMargem_ST.Text = 0
            End If
            If IsNumeric(txt_AliquotaICMS_ST.Text) = False Then
                txt_AliquotaICMS_ST.Text = 0
            End If
            If IsNumeric(Pr_Maximo_Desconto_Usuario) = False Then
                Pr_Maximo_Desconto_Usuario = 0
            End If

            ' The total fields are defaulted as well because this method also runs from Novo, and
            ' Novo does not run the totals query.
            If IsNumeric(ed_TotalQuantidade.Text) = False Then
                ed_TotalQuantidade.Text = 0
            End If

            If IsNumeric(ed_TotalVl_ICMS.Text) = False Then
                ed_TotalVl_ICMS.Text = 0
            End If
            If IsNumeric(ed_TotalVl_ICMSSubst.Text) = False Then
                ed_TotalVl_ICMSSubst.Text = 0
            End If

            If IsNumeric(ed_TotalVl_IPI.Text) = False Then
                ed_TotalVl_IPI.Text = 0
            End If
            If IsNumeric(ed_TotalVl_Produtos.Text) = False Then
                ed_TotalVl_Produtos.Text = 0
            End If
            If IsNumeric(ed_TotalVlBase_ICMS.Text) = False Then
                ed_TotalVlBase_ICMS.Text = 0
            End If

            If IsNumeric(ed_TotalVlBase_ICMSSubst.Text) = False Then
                ed_TotalVlBase_ICMSSubst.Text = 0
            End If

            If IsNumeric(ed_TotalVl_Cofins.Text) = False Then
                ed_TotalVl_Cofins.Text = 0
            End If

            If IsNumeric(ed_TotalVl_PIS.Text) = False Then
                ed_TotalVl_PIS.Text = 0
            End If

            ' Only 0 to 7 places are handled. Any other value leaves the quantity text as typed.
            ' With 3 places, 1234.5 shows as "1,234.500", using the current culture's separators.
            Select Case Numero_Casas_Decimais_Quantidade
                Case 0
                    ' "#0" has no group separator and rounds, so 1234.6 becomes "1235".
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#0")
                Case 1
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#0.0")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#0.0")
                Case 2
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,##0.00")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,##0.00")
                Case 3
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,###0.000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,###0.000")
                Case 4
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,####0.0000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,####0.0000")
                Case 5
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#####0.00000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#####0.00000")
                Case 6
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,######0.000000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,######0.000000")
                Case 7
                    txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#,#######0.0000000")
                    lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#,#######0.0000000")
            End Select

            ' Whole-unit items override the decimal formatting above, and "#0" rounds, so 2.6
            ' becomes "3".
            If X_Unidade_Inteira Then
                txt_NrQuantidade.Text = Format(CDbl(txt_NrQuantidade.Text), "#0")
                ' The selection is sent only while the quantity box has focus, so the keystrokes
                ' cannot reach another control.
                If Me.ActiveControl.Name = txt_NrQuantidade.Name Then
                    ' Shift+End selects from the caret to the end, so the next keystroke replaces
                    ' the rounded quantity.
                    SendKeys.Send("+{END}")
                End If
            End If

            ' SendKeys.Send only posts the keystrokes, which are handled after this method
            ' returns. This formatting of the converted quantity is therefore not affected by
            ' them.
            If X_Unidade_Inteira Then
                lbl_NrQuantidade_Convertida.Text = Format(CDbl(lbl_NrQuantidade_Convertida.Text), "#0")
            End If

            ' Same 0 to 7 rule as the quantity. The unit price, the converted price and the
            ' pre-calculated cost always share one precision.
            Select Case Numero_Casas_Decimais_Vl_Unitario
                Case 0
                    ' The converted price and the pre-calculated cost are formatted only through
                    ' this Select, so a precision outside 0 to 7 leaves them exactly as loaded.
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#0")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#0")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#0")
                Case 1
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#0.0")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#0.0")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,#0.0")
                Case 2
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,##0.00")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,##0.00")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,##0.00")
                Case 3
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,###0.000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,###0.000")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,###0.000")
                Case 4
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,####0.0000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,####0.0000")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,####0.0000")
                Case 5
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#####0.00000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#####0.00000")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,#####0.00000")
                Case 6
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,######0.000000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,######0.000000")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,######0.000000")
                Case 7
                    txt_VlUnitario.Text = Format(CDbl(txt_VlUnitario.Text), "#,#######0.0000000")
                    lbl_VlUnitario_Convertido.Text = Format(CDbl(lbl_VlUnitario_Convertido.Text), "#,#######0.0000000")
                    lbl_VlCusto_Unitario_PreCalculo.Text = Format(CDbl(lbl_VlCusto_Unitario_PreCalculo.Text), "#,#######0.0000000")
            End Select

            ' "Standard" gives thousands separators and two decimals, for example 1234.5 becomes
            ' "1,234.50".
            txt_PrMargem_ST.Text = Format(txt_PrMargem_ST.Text, "Standard")
            txt_AliquotaICMS_ST.Text = Format(txt_AliquotaICMS_ST.Text, "Standard")

            txt_AliquotaIPI.Text = Format(txt_AliquotaIPI.Text, "Standard")

            ' Reduction percentages keep three decimals, unlike the other rates.
            txt_PrReducao.Text = Format(CDbl(txt_PrReducao.Text), "#,###0.000")
            txt_PrReducaoST.Text = Format(CDbl(txt_PrReducaoST.Text), "#,###0.000")

            txt_VlAduaneiro.Text = Format(txt_VlAduaneiro.Text, "Standard")
            txt_IOF.Text = Format(txt_IOF.Text, "Standard")

            txt_Aliquota_ICMS.Text = Format(txt_Aliquota_ICMS.Text, "Standard")
            txt_AliquotaFunrural.Text = Format(txt_AliquotaFunrural.Text, "Standard")

            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")

            ' The row count is shown with two decimals, like the value totals.
            ed_TotalQuantidade.Text = Format(ed_TotalQuantidade.Text, "Standard")
            ed_TotalVl_ICMS.Text = Format(ed_TotalVl_ICMS.Text, "Standard")
            ed_TotalVl_ICMSSubst.Text = Format(ed_TotalVl_ICMSSubst.Text, "Standard")

            ed_TotalVl_IPI.Text = Format(ed_TotalVl_IPI.Text, "Standard")

            ed_TotalVl_Produtos.Text = Format(ed_TotalVl_Produtos.Text, "Standard")
            ed_TotalVlBase_ICMS.Text = Format(ed_TotalVlBase_ICMS.Text, "Standard")
            ed_TotalVlBase_ICMSSubst.Text = Format(ed_TotalVlBase_ICMSSubst.Text, "Standard")
            ed_TotalVl_PIS.Text = Format(ed_TotalVl_PIS.Text, "Standard")
            ed_TotalVl_Cofins.Text = Format(ed_TotalVl_Cofins.Text, "Standard")

            ' Finalidade codes 1 and 4 are the only ones where the total is recomputed, and only
            ' while X_Altera_Valor_Total_Item is False. It runs after the quantity and price
            ' fields were rounded, so it multiplies the displayed values: quantity "2.500" and
            ' price "10.00" give 25, shown as "25.00". A non-numeric finalidade text throws and
            ' lands in the Catch.
            If ((frm_Outras_Notas.txt_Finalidade_NFe.Text = 1) Or (frm_Outras_Notas.txt_Finalidade_NFe.Text = 4)) And (X_Altera_Valor_Total_Item = False) Then
                ' When X_Altera_Valor_Total_Item is True, the loaded or typed total is kept and is
                ' only reformatted below.
                ed_VlTotal.Text = CDbl(txt_NrQuantidade.Text) * CDbl(txt_VlUnitario.Text)
            End If

            ' The total always shows two decimals, whatever Numero_Casas_Decimais_Vl_Unitario is.
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            ' This is reached only on success. After an error the status keeps its "Aguarde..."
            ' text.
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Every field is formatted inside one Try, so an exception partway through leaves the
            ' fields after it unformatted.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads item Codigo_Pesquisado of the note in ed_Nota into the screen (the fields Gravar
    ''' writes, with their descriptions from SEL_NOTAS_EMITIDAS_ITENS), then the header and totals.
    ''' Zero means no item was chosen, and nothing changes.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' Codigo_Pesquisado is set outside this method. A value of 0 exits before the header,
            ' loading indicator or status are touched.
            If Codigo_Pesquisado = 0 Then Exit Sub

            ' Type_Cast and Carrega_Dados_Cabecalho run before the query because the SQL below
            ' reads ed_Nota, which Carrega_Dados_Cabecalho fills from the note form.
            Type_Cast(Me)
            Carrega_Dados_Cabecalho()

            ' This method reports on the main form's status bar, while Carrega_Totais_Itens and
            ' Formata_Campos write to this form's st_Status.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            ' Loading_Inicia is matched by Loading_Fim both on success and in the Catch, so the
            ' indicator is ended even when the lookup fails.
            Loading_Inicia()

            Dim Rst_Item As New ADODB.Recordset
            With Rst_Item
                .ActiveConnection = CnBanco
                ' A client-side cursor makes ADO report a real RecordCount. A server-side
                ' forward-only cursor returns -1, and the check below depends on the count.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Val does not throw on bad text: "12abc" gives 12 and "" gives 0. A note code
                ' that is not a number therefore queries note 0 and finds no row, instead of
                ' raising an error.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Item,
                                "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & CLng(Val(ed_Nota.Text)) & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")")
                ' Clearing the code right after the query means a later call without a new choice
                ' stops at the guard above. The code is cleared even when no row comes back.
                Codigo_Pesquisado = 0

                ' When the item is not found, the screen keeps whatever the reset left.
                ' Carrega_Totais_Itens still runs below for the current ed_Item.
                If .RecordCount > 0 Then
                    ' A NULL column is DBNull, which IsNumeric rejects. That field then keeps its
                    ' current text, and CStr is never given DBNull.
                    If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = CStr(.Fields("CD_ID").Value)
                    If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = CStr(.Fields("CD_ITEM").Value)
                    If IsNumeric(.Fields("CD_MATERIAL").Value) Then txt_Produto.Text = CStr(.Fields("CD_MATERIAL").Value)
                    If IsNumeric(.Fields("CD_CME").Value) Then txt_CME.Text = CStr(.Fields("CD_CME").Value)
                    If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = CStr(.Fields("CD_VENDEDOR").Value)
                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = CStr(.Fields("NR_QUANTIDADE").Value)
                    If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = CStr(.Fields("VL_UNITARIO").Value)
                    If IsNumeric(.Fields("NR_QUANTIDADE_CONVERTIDA").Value) Then lbl_NrQuantidade_Convertida.Text = CStr(.Fields("NR_QUANTIDADE_CONVERTIDA").Value)
                    If IsNumeric(.Fields("VL_UNITARIO_CONVERTIDO").Value) Then lbl_VlUnitario_Convertido.Text = CStr(.Fields("VL_UNITARIO_CONVERTIDO").Value)
                    If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = CStr(.Fields("VL_TOTAL").Value)
                    If IsNumeric(.Fields("AL_IPI").Value) Then txt_AliquotaIPI.Text = CStr(.Fields("AL_IPI").Value)
                    If IsNumeric(.Fields("PR_REDUCAO").Value) Then txt_PrReducao.Text = CStr(.Fields("PR_REDUCAO").Value)
                    If IsNumeric(.Fields("PR_REDUCAO_ST").Value) Then txt_PrReducaoST.Text = CStr(.Fields("PR_REDUCAO_ST").Value)
                    If IsNumeric(.Fields("VL_ADUANEIRO").Value) Then txt_VlAduaneiro.Text = CStr(.Fields("VL_ADUANEIRO").Value)
                    If IsNumeric(.Fields("VL_IOF").Value) Then txt_IOF.Text = CStr(.Fields("VL_IOF").Value)
                    If IsNumeric(.Fields("AL_ICMS").Value) Then txt_Aliquota_ICMS.Text = CStr(.Fields("AL_ICMS").Value)
                    If IsNumeric(.Fields("AL_ICMS_SUBST").Value) Then txt_AliquotaICMS_ST.Text = CStr(.Fields("AL_ICMS_SUBST").Value)
                    If IsNumeric(.Fields("AL_MARGEM_SUBST").Value) Then txt_PrMargem_ST.Text = CStr(.Fields("AL_MARGEM_SUBST").Value)
                    If IsNumeric(.Fields("AL_FUNRURAL").Value) Then txt_AliquotaFunrural.Text = CStr(.Fields("AL_FUNRURAL").Value)
                    If IsNumeric(.Fields("VL_DESCONTO_ITEM").Value) Then txt_VlDesconto.Text = CStr(.Fields("VL_DESCONTO_ITEM").Value)
                    If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = CStr(.Fields("PR_DESCONTO").Value)
                    If IsNumeric(.Fields("VL_CUSTO_UNITARIO_PRE_CALCULO").Value) Then lbl_VlCusto_Unitario_PreCalculo.Text = CStr(.Fields("VL_CUSTO_UNITARIO_PRE_CALCULO").Value)
                    If IsNumeric(.Fields("CD_UNIDADE_CONVERSAO").Value) Then txt_Unidade_Conversao.Text = CStr(.Fields("CD_UNIDADE_CONVERSAO").Value)
                    If IsNumeric(.Fields("CD_LOTE").Value) Then txt_Lote.Text = CStr(.Fields("CD_LOTE").Value)
                    If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then txt_Almoxarifado.Text = CStr(.Fields("CD_ALMOXARIFADO").Value)
                    If IsNumeric(.Fields("CD_OBRA").Value) Then txt_Obra.Text = CStr(.Fields("CD_OBRA").Value)
                    ' Text columns only need a NULL check, so an empty string from the database
                    ' still overwrites the field.
                    If Not IsDBNull(.Fields("DS_INFO_ADICIONAL_NFE").Value) Then txt_OBS.Text = CStr(.Fields("DS_INFO_ADICIONAL_NFE").Value)
                    If Not IsDBNull(.Fields("NR_FICHA_IMPORTACAO").Value) Then txt_NrFCI.Text = CStr(.Fields("NR_FICHA_IMPORTACAO").Value)
                    If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then lbl_Produto.Text = CStr(.Fields("DS_MATERIAL").Value)
                    If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then lbl_Unidade.Text = CStr(.Fields("DS_UNIDADE").Value)
                    If Not IsDBNull(.Fields("DS_CME").Value) Then lbl_CME.Text = CStr(.Fields("DS_CME").Value)
                    If Not IsDBNull(.Fields("DS_VENDEDOR").Value) Then lbl_Vendedor.Text = CStr(.Fields("DS_VENDEDOR").Value)
                    If Not IsDBNull(.Fields("DS_LOTE").Value) Then lbl_Lote.Text = CStr(.Fields("DS_LOTE").Value)
                    If Not IsDBNull(.Fields("DS_ALMOXARIFADO").Value) Then lbl_Almoxarifado.Text = CStr(.Fields("DS_ALMOXARIFADO").Value)
                    If Not IsDBNull(.Fields("DS_OBRA").Value) Then lbl_Obra.Text = CStr(.Fields("DS_OBRA").Value)
                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = CStr(.Fields("DS_LOGIN").Value)
                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = CStr(.Fields("DS_LOGINAT").Value)
                    ' Dates are shown with CStr, so they follow the current culture's short date
                    ' and time format.
                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = CStr(.Fields("DT_CADASTRO").Value)
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = CStr(.Fields("DT_ATUALIZACAO").Value)
                    ' Al_PIS and Al_COFINS are form-level strings rather than fields on screen,
                    ' and a NULL rate sets them to "0" instead of keeping the previous item's
                    ' rate.
                    If IsNumeric(.Fields("AL_PIS").Value) Then Al_PIS = CStr(.Fields("AL_PIS").Value) Else Al_PIS = "0"
                    If IsNumeric(.Fields("AL_COFINS").Value) Then Al_COFINS = CStr(.Fields("AL_COFINS").Value) Else Al_COFINS = "0"

                    ' A NULL reason becomes "", which hides both the box and its label. Any
                    ' non-empty reason shows both.
                    txt_Motivo_VlUnitario.Text = If(IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value), "", CStr(.Fields("DS_MOTIVO_VL_UNITARIO").Value))
                    txt_Motivo_VlUnitario.Visible = txt_Motivo_VlUnitario.Text <> ""
                    lab_Motivo_VlUnitario.Visible = txt_Motivo_VlUnitario.Visible
                End If
                ' Rst_Item is local and is closed here, before the totals reload opens its own
                ' recordset.
                .Close()
            End With

            ' Carrega_Totais_Itens reads the ed_Item just loaded. Its closing call to
            ' Formata_Campos also formats the raw values written above, for example quantity "2.5"
            ' with three places becomes "2.500".
            Carrega_Totais_Itens()
            ' Mode 4 is used after loading an item, while Novo uses mode 1. Both are handled by
            ' Controla_Botoes.
            Controla_Botoes(4)
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Loading_Fim is called again here because the Try exits before its own call when an
            ' error occurs.
            Loading_Fim()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the screen for a new item of the note. Comando 0 is the Novo key (asks to save an item
    ''' being edited first); 2 also closes the item recordset. Nothing happens on a cancelled note.
    ''' The seller and the work site carry over to the next item.
    ''' </summary>
    Private Sub Novo(Optional ByVal Comando As Byte = 0)
        Try
            ' The check compares text, so only a status of exactly "2" stops the reset.
            If frm_Outras_Notas.ed_Status.Text = "2" Then Exit Sub

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' Only Comando 0 asks about saving and checks btn_Novo. Other values skip straight to
            ' the reset, and only 2 also closes TbNotaEmitidaItens.
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                ' A disabled Editar button is read as an item being edited, and that is when the
                ' save prompt appears.
                If btn_Editar.Enabled = False Then
                    ' Answering No skips Gravar, and the reset below discards the values being
                    ' edited.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If
            If Comando = 2 AndAlso TbNotaEmitidaItens.State = ADODB.ObjectStateEnum.adStateOpen Then TbNotaEmitidaItens.Close()

            ' The seller and work site are captured before Type_Cast and the header reload, and
            ' are written back only after Controla_Botoes(1).
            Dim codVend As String = txt_Vendedor.Text
            Dim nomeVend As String = lbl_Vendedor.Text
            Dim codObra As String = txt_Obra.Text
            Dim nomeObra As String = lbl_Obra.Text

            Type_Cast(Me)
            Carrega_Dados_Cabecalho()
            ' The totals query is not run here, so Formata_Campos only defaults and reformats
            ' whatever the total fields already hold, with an empty quantity becoming 1.
            Formata_Campos()
            Controla_Botoes(1)

            txt_Vendedor.Text = codVend
            lbl_Vendedor.Text = nomeVend
            txt_Obra.Text = codObra
            lbl_Obra.Text = nomeObra
            txt_DescCampo = ""
            ' Success ends with "Pronto.". After an error the "Aguarde" text stays, because the
            ' Catch does not reset it.
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>Copies the note's header from frm_Outras_Notas into the item screen.</summary>
    Private Sub Carrega_Dados_Cabecalho()
        Try
            ' ed_Nota is the note code that both item queries read, so this copy has to happen
            ' before Localizar queries and before the totals load.
            ed_Nota.Text = frm_Outras_Notas.lbl_Cod.Text
            ed_Entidade.Text = frm_Outras_Notas.txt_Entidade.Text
            lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text
            ed_Documento.Text = frm_Outras_Notas.ed_Documento.Text
            ed_DtEmissao.Text = frm_Outras_Notas.txt_DtEmissao.Text
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>True when the note already carries freight, other costs, insurance or a discount to share out.</summary>
    Private Function Verifica_Frete() As Boolean
        Try
            ' OrElse stops at the first charge above zero. If Frete is "15", Desconto is never
            ' read. A blank or non-numeric box makes CDbl throw, and after the Catch the function
            ' returns the Boolean default of False.
            Verifica_Frete = CDbl(frm_Outras_Notas.txt_VlOutras.Text) > 0 OrElse CDbl(frm_Outras_Notas.txt_VlSeguro.Text) > 0 OrElse
                             CDbl(frm_Outras_Notas.txt_VlFrete_NF.Text) > 0 OrElse CDbl(frm_Outras_Notas.txt_VlDesconto.Text) > 0
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

End Class
