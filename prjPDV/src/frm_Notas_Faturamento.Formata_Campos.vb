' Normalizes the invoice form's numeric fields so later code can read them as numbers. The method
' first shows a waiting message in the main form's status bar. It then replaces any text that
' IsNumeric rejects with 0, covering text boxes and two discount variables, and finally reformats
' each box with a fixed numeric pattern. Any exception goes to Trata_Erros instead of propagating.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub Formata_Campos()

        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            ' DoEvents lets the status bar repaint with the waiting message before the rest of the
            ' method runs on the UI thread.
            Application.DoEvents()

            ' IsNumeric returns False for an empty box, so a blank quantity becomes "0". The
            ' Integer 0 is implicitly converted to the text "0". Every check must run before the
            ' formatting block, because CDbl there throws on text such as "abc".
            If IsNumeric(txt_QtdeVolumes.Text) = False Then
                txt_QtdeVolumes.Text = 0
            End If

            If IsNumeric(txt_NrPeso_Bruto.Text) = False Then
                txt_NrPeso_Bruto.Text = 0
            End If

            If IsNumeric(txt_NrPeso_Liquido.Text) = False Then
                txt_NrPeso_Liquido.Text = 0
            End If

            If IsNumeric(ed_NrPeso_Destino.Text) = False Then
                ed_NrPeso_Destino.Text = 0
            End If

            If IsNumeric(txt_VlCotacao.Text) = False Then
                txt_VlCotacao.Text = 0
            End If

            If IsNumeric(txt_PrDesconto_Financeiro.Text) = False Then
                txt_PrDesconto_Financeiro.Text = 0
            End If

            If IsNumeric(txt_VlFrete_NF.Text) = False Then
                txt_VlFrete_NF.Text = 0
            End If

            If IsNumeric(txt_VlOutras.Text) = False Then
                txt_VlOutras.Text = 0
            End If

            If IsNumeric(txt_VlDesconto.Text) = False Then
                txt_VlDesconto.Text = 0
            End If

            If IsNumeric(txt_VlSeguro.Text) = False Then
                txt_VlSeguro.Text = 0
            End If

            If IsNumeric(txt_VlFrete_FOB.Text) = False Then
                txt_VlFrete_FOB.Text = 0
            End If

            ' These two are variables rather than controls. They get the same zero default, but
            ' the formatting block below never touches them.
            If IsNumeric(Pr_Maximo_Desconto_Usuario) = False Then
                Pr_Maximo_Desconto_Usuario = 0
            End If

            If IsNumeric(Pr_Desconto) = False Then
                Pr_Desconto = 0
            End If

            ' The item count is only cleaned here, never reformatted, so it keeps whatever numeric
            ' text it had.
            If IsNumeric(ed_NrItens.Text) = False Then
                ed_NrItens.Text = 0
            End If

            If IsNumeric(ed_VlBase_ICMS.Text) = False Then
                ed_VlBase_ICMS.Text = 0
            End If

            If IsNumeric(ed_VlBase_ICMS_Subst.Text) = False Then
                ed_VlBase_ICMS_Subst.Text = 0
            End If

            If IsNumeric(ed_VlFunrural.Text) = False Then
                ed_VlFunrural.Text = 0
            End If

            If IsNumeric(ed_VlICMS.Text) = False Then
                ed_VlICMS.Text = 0
            End If

            If IsNumeric(ed_VlICMS_Subst.Text) = False Then
                ed_VlICMS_Subst.Text = 0
            End If

            If IsNumeric(ed_VlIPI.Text) = False Then
                ed_VlIPI.Text = 0
            End If

            If IsNumeric(ed_VlProdutos.Text) = False Then
                ed_VlProdutos.Text = 0
            End If

            If IsNumeric(ed_VlServicos.Text) = False Then
                ed_VlServicos.Text = 0
            End If

            If IsNumeric(ed_VlRetencoes.Text) = False Then
                ed_VlRetencoes.Text = 0
            End If

            If IsNumeric(ed_VlRetencoes_Produtos.Text) = False Then
                ed_VlRetencoes_Produtos.Text = 0
            End If

            If IsNumeric(ed_VlTotalNF.Text) = False Then
                ed_VlTotalNF.Text = 0
            End If

            If IsNumeric(ed_VlTotal_Descontos.Text) = False Then
                ed_VlTotal_Descontos.Text = 0
            End If

            If IsNumeric(ed_VlAproxTributos.Text) = False Then
                ed_VlAproxTributos.Text = 0
            End If

            If IsNumeric(ed_VlTotal_Materiais_Contrato.Text) = False Then
                ed_VlTotal_Materiais_Contrato.Text = 0
            End If

            ' The exchange rate keeps four decimals and quantity and weights keep three, with
            ' digits grouped. For example, 1234.5 becomes "1,234.5000" for the rate or "1,234.500"
            ' for a weight, with separators following the current culture. The result still passes
            ' IsNumeric, so calling the method again is harmless.
            txt_VlCotacao.Text = Format(CDbl(txt_VlCotacao.Text), "#,####0.0000")
            txt_QtdeVolumes.Text = Format(CDbl(txt_QtdeVolumes.Text), "#,###0.000")
            txt_NrPeso_Bruto.Text = Format(CDbl(txt_NrPeso_Bruto.Text), "#,###0.000")
            txt_NrPeso_Liquido.Text = Format(CDbl(txt_NrPeso_Liquido.Text), "#,###0.000")
            ' The remaining fields use the named Standard format: thousands grouping and two
            ' decimals. Unlike the lines above, the text is passed straight to Format without
            ' CDbl.
            ed_NrPeso_Destino.Text = Format(ed_NrPeso_Destino.Text, "Standard")
            txt_VlFrete_NF.Text = Format(txt_VlFrete_NF.Text, "Standard")
            txt_VlOutras.Text = Format(txt_VlOutras.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_VlSeguro.Text = Format(txt_VlSeguro.Text, "Standard")
            txt_PrDesconto_Financeiro.Text = Format(txt_PrDesconto_Financeiro.Text, "Standard")
            ed_VlBase_ICMS.Text = Format(ed_VlBase_ICMS.Text, "Standard")
            ed_VlBase_ICMS_Subst.Text = Format(ed_VlBase_ICMS_Subst.Text, "Standard")
            ed_VlFunrural.Text = Format(ed_VlFunrural.Text, "Standard")
            ed_VlICMS.Text = Format(ed_VlICMS.Text, "Standard")
            ed_VlICMS_Subst.Text = Format(ed_VlICMS_Subst.Text, "Standard")
            ed_VlIPI.Text = Format(ed_VlIPI.Text, "Standard")
            ed_VlProdutos.Text = Format(ed_VlProdutos.Text, "Standard")
            ed_VlServicos.Text = Format(ed_VlServicos.Text, "Standard")
            ed_VlRetencoes.Text = Format(ed_VlRetencoes.Text, "Standard")
            ed_VlRetencoes_Produtos.Text = Format(ed_VlRetencoes_Produtos.Text, "Standard")
            txt_VlFrete_FOB.Text = Format(txt_VlFrete_FOB.Text, "Standard")
            ed_VlTotalNF.Text = Format(ed_VlTotalNF.Text, "Standard")
            ed_VlTotal_Descontos.Text = Format(ed_VlTotal_Descontos.Text, "Standard")
            ed_VlAproxTributos.Text = Format(ed_VlAproxTributos.Text, "Standard")
            ed_VlTotal_Materiais_Contrato.Text = Format(ed_VlTotal_Materiais_Contrato.Text, "Standard")

            ' This is reached only when every step succeeds. After an exception the status bar
            ' keeps showing the waiting message.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The handler receives the exception message, a CR/LF pair, and the current method
            ' name read through reflection, which is "Formata_Campos" here, along with this form's
            ' name.
            Call Trata_Erros(ex.Message + Chr(13) + Chr(10) + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub


End Class
