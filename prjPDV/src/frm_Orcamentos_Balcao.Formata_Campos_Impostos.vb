' Cleans up the form's numeric fields, computes the item total, reports whether the quote has any
' product value, and loads service tax rates. Formata_Campos puts 0 into any non-numeric field
' text, or 1 for quantity. It rounds quantity and unit price to the configured number of decimals
' and reformats the other amounts, then fills ed_VlTotal by area or by unit. Verifica_Itens reads
' only ed_VlProdutos, so its answer reflects whatever that field holds at the moment.
' Get_Aliquota_Impostos fills Aliquota_INSS, Aliquota_IRRF and Aliquota_CSLL from two database
' queries plus a per-service override.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports ADODB
Imports MRG.Controls.UI
Imports prj_PDV.Variaveis
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Normalizes every numeric field, then recalculates ed_VlTotal. It works in place on the
    ''' control texts, so calling it again on already formatted values gives the same result.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            ' DoEvents lets the status bar repaint with the waiting message before the formatting
            ' work runs on the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Each check below writes 0 into a field whose text IsNumeric rejects, such as blank
            ' or letters. This keeps the later CDbl and Format calls from throwing. Fields that
            ' already hold numbers stay untouched until the formatting pass.
            If Not IsNumeric(Me.lbl_NrAltura.Text) Then
                Me.lbl_NrAltura.Text = 0
            End If

            If Not IsNumeric(Me.lbl_NrLargura.Text) Then
                Me.lbl_NrLargura.Text = 0
            End If

            If Not IsNumeric(Me.lbl_NrMetro_Quadrado.Text) Then
                Me.lbl_NrMetro_Quadrado.Text = 0
            End If

            If Not IsNumeric(Me.lbl_NrMetro_Quadrado_Calculado.Text) Then
                Me.lbl_NrMetro_Quadrado_Calculado.Text = 0
            End If

            ' The same guard covers form-level values as well as control texts.
            If Not IsNumeric(Me.Nr_Metro_Quadrado_Minimo_Produto) Then
                Me.Nr_Metro_Quadrado_Minimo_Produto = 0
            End If

            If Not IsNumeric(Me.txt_VlFrete.Text) Then
                Me.txt_VlFrete.Text = 0
            End If

            If Not IsNumeric(Me.txt_VlCusto.Text) Then
                Me.txt_VlCusto.Text = 0
            End If

            If Not IsNumeric(Me.txt_PrComissao.Text) Then
                Me.txt_PrComissao.Text = 0
            End If

            If Not IsNumeric(Me.ed_NrItens.Text) Then
                Me.ed_NrItens.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlTotalNF.Text) Then
                Me.ed_VlTotalNF.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlProdutos.Text) Then
                Me.ed_VlProdutos.Text = 0
            End If

            If Not IsNumeric(Me.ed_AcrescimoTotalItens.Text) Then
                Me.ed_AcrescimoTotalItens.Text = 0
            End If
            If Not IsNumeric(Me.ed_VlTotalNF.Text) Then
                Me.ed_VlTotalNF.Text = 0
            End If

            If Not IsNumeric(Me.txt_VlOutras.Text) Then
                Me.txt_VlOutras.Text = 0
            End If

            If Not IsNumeric(Me.txt_VlDesconto.Text) Then
                Me.txt_VlDesconto.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlTotal_Media_Lucro.Text) Then
                Me.ed_VlTotal_Media_Lucro.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlTotal_Media_Margem.Text) Then
                Me.ed_VlTotal_Media_Margem.Text = 0
            End If

            If Not IsNumeric(Me.ed_PrTotal_Media_Margem.Text) Then
                Me.ed_PrTotal_Media_Margem.Text = 0
            End If

            ' Quantity defaults to 1 rather than 0, both here and in the zero check that follows,
            ' so the totals below never multiply by a zero quantity.
            If Not IsNumeric(Me.txt_NrQuantidade.Text) Then
                Me.txt_NrQuantidade.Text = 1
            End If

            ' CDbl here cannot meet non-numeric text, because the check above has already replaced
            ' it.
            If CDbl(Me.txt_NrQuantidade.Text) = 0 Then
                Me.txt_NrQuantidade.Text = 1
            End If

            If Not IsNumeric(Me.txt_VlUnitario.Text) Then
                Me.txt_VlUnitario.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlIPI.Text) Then
                Me.ed_VlIPI.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlServicos.Text) Then
                Me.ed_VlServicos.Text = 0
            End If

            If Not IsNumeric(Me.txt_PrDesconto.Text) Then
                Me.txt_PrDesconto.Text = 0
            End If

            If Not IsNumeric(Me.Pr_Maximo_Desconto_Usuario) Then
                Me.Pr_Maximo_Desconto_Usuario = 0
            End If

            If Not IsNumeric(Me.txt_PrDesconto_Item.Text) Then
                Me.txt_PrDesconto_Item.Text = 0
            End If

            If Not IsNumeric(Me.txt_VlDesconto_Item.Text) Then
                Me.txt_VlDesconto_Item.Text = 0
            End If

            If Not IsNumeric(Me.txtPercentualAcrescimo.Text) Then
                Me.txtPercentualAcrescimo.Text = 0
            End If

            If Not IsNumeric(Me.txtValorAcrescimo.Text) Then
                Me.txtValorAcrescimo.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlTotal_Desconto.Text) Then
                Me.ed_VlTotal_Desconto.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlICMS_Subst.Text) Then
                Me.ed_VlICMS_Subst.Text = 0
            End If

            If Not IsNumeric(Me.ed_VlTotal_Qtde.Text) Then
                Me.ed_VlTotal_Qtde.Text = 0
            End If

            If Not IsNumeric(Me.Vl_Unitario_Condicao_Especial) Then
                Me.Vl_Unitario_Condicao_Especial = 0
            End If

            If Not IsNumeric(Me.txt_NrPeso_Bruto.Text) Then
                Me.txt_NrPeso_Bruto.Text = 0
            End If

            If Not IsNumeric(Me.txt_NrPeso_Liquido.Text) Then
                Me.txt_NrPeso_Liquido.Text = 0
            End If

            If Not IsNumeric(Me.txt_NrVolumes.Text) Then
                Me.txt_NrVolumes.Text = 0
            End If

            ' Numero_Casas_Decimais_Quantidade sets how many decimals the quantity shows, from 0
            ' to 7. Any other value leaves the text as it is. With 3 places, 1234.5 becomes
            ' 1,234.500; the separators follow the current culture.
            Select Case Me.Numero_Casas_Decimais_Quantidade
                Case 0
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#0")
                Case 1
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,#0.0")
                Case 2
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,##0.00")
                Case 3
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,###0.000")
                Case 4
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,####0.0000")
                Case 5
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,#####0.00000")
                Case 6
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,######0.000000")
                Case 7
                    Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,#######0.0000000")
            End Select

            ' For products sold only in whole units, the quantity is reformatted with no decimals,
            ' which rounds it (2.6 shows as 3). This overrides the decimal setting just applied.
            If Me.X_Unidade_Inteira Then
                Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#0")
                ' When the user is in the quantity box, Shift+End is sent so the text from the
                ' caret to the end is selected after the rewrite.
                If Me.ActiveControl.Name = Me.txt_NrQuantidade.Name Then
                    SendKeys.Send("+{END}")
                End If
            End If

            ' Unit price follows the same 0-to-7 decimal scheme, driven by its own setting.
            Select Case Me.Numero_Casas_Decimais_Vl_Unitario
                Case 0
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#0")
                Case 1
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,#0.0")
                Case 2
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,##0.00")
                Case 3
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,###0.000")
                Case 4
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,####0.0000")
                Case 5
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,#####0.00000")
                Case 6
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,######0.000000")
                Case 7
                    Me.txt_VlUnitario.Text = Format(CDbl(Me.txt_VlUnitario.Text), "#,#######0.0000000")
            End Select

            ' The remaining money and percentage fields use the "Standard" named format, which
            ' gives thousands separators and two decimals.
            Me.ed_VlTotal_Qtde.Text = Format(Me.ed_VlTotal_Qtde.Text, "Standard")
            Me.ed_VlTotal_Media_Lucro.Text = Format(Me.ed_VlTotal_Media_Lucro.Text, "Standard")
            Me.ed_VlTotal_Media_Margem.Text = Format(Me.ed_VlTotal_Media_Margem.Text, "Standard")
            Me.ed_PrTotal_Media_Margem.Text = Format(Me.ed_PrTotal_Media_Margem.Text, "Standard")
            Me.ed_VlICMS_Subst.Text = Format(Me.ed_VlICMS_Subst.Text, "Standard")
            Me.ed_VlTotal_Desconto.Text = Format(Me.ed_VlTotal_Desconto.Text, "Standard")
            Me.txt_VlDesconto.Text = Format(Me.txt_VlDesconto.Text, "Standard")
            Me.txt_VlDesconto_Item.Text = Format(CDbl(Me.txt_VlDesconto_Item.Text), "Standard")
            Me.txt_PrDesconto_Item.Text = Format(CDbl(Me.txt_PrDesconto_Item.Text), "Standard")
            Me.txtValorAcrescimo.Text = Format(CDbl(Me.txtValorAcrescimo.Text), "Standard")
            Me.txtPercentualAcrescimo.Text = Format(CDbl(Me.txtPercentualAcrescimo.Text), "Standard")
            Me.ed_VlProdutos.Text = Format(Me.ed_VlProdutos.Text, "Standard")
            Me.ed_AcrescimoTotalItens.Text = Format(Me.ed_AcrescimoTotalItens.Text, "Standard")
            Me.txt_VlFrete.Text = Format(Me.txt_VlFrete.Text, "Standard")
            ' Cost keeps five decimals, unlike the two-decimal money fields around it.
            Me.txt_VlCusto.Text = Format(CDbl(Me.txt_VlCusto.Text), "#,#####0.00000")
            Me.txt_VlOutras.Text = Format(Me.txt_VlOutras.Text, "Standard")
            Me.txt_PrComissao.Text = Format(Me.txt_PrComissao.Text, "Standard")
            Me.txt_PrDesconto.Text = Format(Me.txt_PrDesconto.Text, "Standard")
            Me.ed_VlTotalNF.Text = Format(Me.ed_VlTotalNF.Text, "Standard")
            Me.ed_VlIPI.Text = Format(Me.ed_VlIPI.Text, "Standard")
            Me.ed_VlServicos.Text = Format(Me.ed_VlServicos.Text, "Standard")
            ' Weights keep three decimals.
            Me.txt_NrPeso_Bruto.Text = Format(CDbl(Me.txt_NrPeso_Bruto.Text), "#,###0.000")
            Me.txt_NrPeso_Liquido.Text = Format(CDbl(Me.txt_NrPeso_Liquido.Text), "#,###0.000")
            Me.txt_NrVolumes.Text = Format(CDbl(Me.txt_NrVolumes.Text), "Standard")

            ' A positive area label switches to area-based pricing; otherwise the total is
            ' quantity times unit price. The local strings start from the label values and may be
            ' raised to the product minimums below.
            If CDbl(Me.lbl_NrMetro_Quadrado.Text) > 0 Then

                Dim Nr_Altura_Produto_Venda As String = Me.lbl_NrAltura.Text
                Dim Nr_Largura_Produto_Venda As String = Me.lbl_NrLargura.Text
                Dim Nr_Metro_Quadrado_Produto_Venda As String = Me.lbl_NrMetro_Quadrado.Text

                ' A minimum of 0 means no minimum height. When the minimum is positive and the
                ' entered height is smaller, the minimum is used instead, so 0.4 against a 0.5
                ' minimum prices as 0.5.
                If CDbl(Me.Nr_Altura_Minima_Produto) > 0 Then
                    If CDbl(Me.lbl_NrAltura.Text) < CDbl(Me.Nr_Altura_Minima_Produto) Then
                        Nr_Altura_Produto_Venda = Me.Nr_Altura_Minima_Produto
                    End If
                End If

                ' Same rule for width against Nr_Largura_Minima_Produto.
                If CDbl(Me.Nr_Largura_Minima_Produto) > 0 Then
                    If CDbl(Me.lbl_NrLargura.Text) < CDbl(Me.Nr_Largura_Minima_Produto) Then
                        Nr_Largura_Produto_Venda = Me.Nr_Largura_Minima_Produto
                    End If
                End If

                ' Area of one piece is height times width after the minimums, for example 1.5 × 2
                ' = 3.
                Nr_Metro_Quadrado_Produto_Venda = CDbl(Nr_Altura_Produto_Venda) * CDbl(Nr_Largura_Produto_Venda)
                Dim Nr_Metro_Quadrado_Unitario As String = Format(CDbl(Nr_Largura_Produto_Venda) * CDbl(Nr_Altura_Produto_Venda), "#,####0.0000")
                Me.lbl_NrMetro_Quadrado_Calculado.Text = CDbl(Nr_Metro_Quadrado_Unitario) * CDbl(Me.txt_NrQuantidade.Text)

                ' If one piece's area is below the product's minimum area, the minimum is billed
                ' and also shown in the area label. For example, 0.8 against a minimum of 1 bills
                ' 1 per piece.
                If CDbl(Nr_Metro_Quadrado_Produto_Venda) < CDbl(Me.Nr_Metro_Quadrado_Minimo_Produto) Then
                    Me.lbl_NrMetro_Quadrado.Text = Me.Nr_Metro_Quadrado_Minimo_Produto
                    Nr_Metro_Quadrado_Produto_Venda = Me.Nr_Metro_Quadrado_Minimo_Produto
                End If

                ' Total is quantity times billed area times unit price. With quantity 2, area 3
                ' and price 10, that gives 60.
                Me.ed_VlTotal.Text = CDbl(Me.txt_NrQuantidade.Text) * CDbl(Nr_Metro_Quadrado_Produto_Venda) * CDbl(Me.txt_VlUnitario.Text)
                ' The quantity times the area gives the area billed across the whole
                ' quantity. In the example, 2 * 3 = 6.
                Me.lbl_NrMetro_Quadrado_Calculado.Text = CDbl(Me.txt_NrQuantidade.Text) * CDbl(Nr_Metro_Quadrado_Produto_Venda)

                ' Only in the area branch, a positive discount percentage recalculates the
                ' discount value from the new total: 10% of 60 gives 6.00. The per-unit branch
                ' leaves txt_VlDesconto as it was.
                If CDbl(Me.txt_PrDesconto.Text) > 0 Then
                    Me.txt_VlDesconto.Text = CDbl(Me.ed_VlTotal.Text) * (CDbl(Me.txt_PrDesconto.Text) / 100)
                    Me.txt_VlDesconto.Text = Format(Me.txt_VlDesconto.Text, "Standard")
                End If

            Else
                ' Without an area the total is simply quantity times unit price, for example 2 ×
                ' 10 = 20.
                Me.ed_VlTotal.Text = CDbl(Me.txt_NrQuantidade.Text) * CDbl(Me.txt_VlUnitario.Text)
            End If

            ' Both branches store the total as a raw number, so it is given its two-decimal
            ' display form here.
            Me.ed_VlTotal.Text = Format(Me.ed_VlTotal.Text, "Standard")
            Me.ed_VlTotalNF.Text = Format(Me.ed_VlTotalNF.Text, "Standard")

            ' Reached only when no step threw. On an exception the status bar keeps the waiting
            ' text, and Trata_Erros receives the message plus this method's name.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when ed_VlProdutos is zero or negative, meaning the quote carries no product
    ''' value, and False otherwise. If the text cannot be converted, Trata_Erros gets the error and
    ''' the function returns its default, False.
    ''' </summary>
    Private Function Verifica_Itens() As Boolean

        Try

            If CDbl(Me.ed_VlProdutos.Text) <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Loads the INSS, IRRF and CSLL rates for a CME code and a service code. The CME row's flags
    ''' decide which taxes apply at all. The company's TBL_IMPOSTOS row gives the base rates, and
    ''' the service configuration can replace the INSS and IRRF rates.
    ''' </summary>
    Private Sub Get_Aliquota_Impostos(Cd_CME As String, Cd_Servico As String)
        Dim X_Inss As Boolean = False
        Dim X_Irrf As Boolean = False
        Dim X_Csll As Boolean = False
        Dim Sql As String = ""
        Dim Rs As Recordset

        Try

            ' INSS and IRRF are cleared first, so a failure partway leaves them at 0.
            ' Aliquota_CSLL is not cleared here and keeps its earlier value until a branch below
            ' sets it.
            Aliquota_INSS = 0
            Aliquota_IRRF = 0

            Rs = New ADODB.Recordset
            With Rs
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count; a server-side
                ' forward-only cursor reports -1, which the checks below would treat as no rows.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Val turns Cd_CME into a number, giving 0 for text that does not start with
                ' digits. Str writes it back, so only a numeric literal reaches the SQL. Str adds
                ' a leading space to non-negative numbers, which SQL ignores.
                Sql = "SELECT X_CSLL, X_INSS, X_IRRF FROM DBO.TBL_CME WHERE CD_CME = " & Str(Val(Cd_CME))
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rs, Sql)
                Sql = String.Empty

                ' With no matching CME row none of the three taxes apply. When rows exist, only
                ' the first row's flags are read.
                If .RecordCount > 0 Then
                    X_Inss = .Fields("X_INSS").Value
                    X_Csll = .Fields("X_CSLL").Value
                    X_Irrf = .Fields("X_IRRF").Value
                Else
                    X_Inss = False
                    X_Irrf = False
                    X_Csll = False
                End If

                .Close()
            End With
            ' The recordset is released here so the second query starts from a fresh object.
            Rs = Nothing

            Rs = New ADODB.Recordset
            With Rs
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT PR_INSS_SERVICO, PR_IRRF_SERVICO, PR_CSSL_SERVICO FROM DBO.TBL_IMPOSTOS WHERE CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rs, Sql)
                Sql = String.Empty

                ' If the company has no TBL_IMPOSTOS row, all three rates end at 0 whatever the
                ' CME flags say.
                If .RecordCount > 0 Then

                    Dim ds As DataSet = New DataSet()
                    ' The service configuration is read once and shared by the INSS and IRRF
                    ' overrides below.
                    ds = Funcoes.Get_Configuracoes_Materiais_Servicos(Cd_Servico)

                    ' Not binds more loosely than =, so this branch runs when X_Inss is False.
                    If Not X_Inss = True Then
                        Aliquota_INSS = 0
                    Else
                        Aliquota_INSS = .Fields("PR_INSS_SERVICO").Value

                        ' PR_INSS from the service replaces the company rate only when a first row
                        ' exists and its value is numeric and above zero. A company rate of 11
                        ' with a service value of 3.5 gives 3.5; a service value of 0 or blank
                        ' keeps 11.
                        If ds.Tables.Count > 0 Then
                            If (ds.Tables(0).Rows.Count > 0) Then
                                If IsNumeric(ds.Tables(0).Rows(0)("PR_INSS").ToString()) AndAlso CDbl(ds.Tables(0).Rows(0)("PR_INSS").ToString()) > 0 Then
                                    Aliquota_INSS = ds.Tables(0).Rows(0)("PR_INSS").ToString()
                                End If
                            End If
                        End If

                    End If

                    If Not X_Irrf = True Then
                        Aliquota_IRRF = 0
                    Else
                        ' IRRF follows the same rule: the company PR_IRRF_SERVICO rate is replaced
                        ' by the service's PR_IRRF when that is numeric and positive.
                        Aliquota_IRRF = .Fields("PR_IRRF_SERVICO").Value

                        If ds.Tables.Count > 0 Then
                            If (ds.Tables(0).Rows.Count > 0) Then
                                If IsNumeric(ds.Tables(0).Rows(0)("PR_IRRF").ToString()) AndAlso CDbl(ds.Tables(0).Rows(0)("PR_IRRF").ToString()) > 0 Then
                                    Aliquota_IRRF = ds.Tables(0).Rows(0)("PR_IRRF").ToString()
                                End If
                            End If
                        End If

                    End If

                    If Not X_Csll = True Then
                        Aliquota_CSLL = 0
                    Else
                        ' CSLL has no per-service override; the company rate is used whenever the
                        ' CME flag is set.
                        Aliquota_CSLL = .Fields("PR_CSSL_SERVICO").Value
                    End If

                Else
                    Aliquota_CSLL = 0
                    Aliquota_INSS = 0
                    Aliquota_IRRF = 0
                End If

                .Close()
            End With
            Rs = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' On the normal path Rs is already Nothing after each close, so this only closes a
            ' recordset left open by an exception.
            If Rs IsNot Nothing AndAlso Rs.State <> ObjectStateEnum.adStateClosed Then
                Rs.Close()
            End If
        End Try

    End Sub

#End Region

End Class
