' Resets the form for a new record and recomputes the note total. Novo may first save pending
' changes or close TbNotaEmitida, then passes the form to Type_Cast, calls Formata_Campos and sets
' the buttons with Controla_Botoes(1). Formata_Campos turns every non-numeric amount box into zero
' and formats it. It then rebuilds ed_VlTotalNF from those boxes, the form-level flags and the
' form-level totals. Both methods show progress in frm_Principal's status bar and pass any
' exception to Trata_Erros.
Imports prj_PDV.Procedures
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando picks the steps before the reset: 0 is a user request that respects btn_Novo and may
    ''' offer to save, 2 closes TbNotaEmitida, and any other value goes straight to the reset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' DoEvents lets the status bar repaint before the work starts.
            Application.DoEvents()

            If Comando = 0 Then
                If btn_Novo.Enabled = False Then
                    Exit Sub
                End If

                ' When btn_Editar is disabled the user is asked whether to save. Yes runs
                ' Gravar(0) before the reset, and No resets without saving.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then

                        Gravar(0)

                    End If
                End If
            End If

            If Comando = 2 Then
                ' Close is called only when State is 1.
                If TbNotaEmitida.State = 1 Then
                    TbNotaEmitida.Close()
                End If
            End If

            Type_Cast(Me)

            ' Formata_Campos runs after Type_Cast, so the zeroing and the total see the form as
            ' Type_Cast leaves it.
            Formata_Campos()

            Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The message carries the name of the failing method, so the error handler can tell
            ' Novo failures from Formata_Campos failures.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Each box whose text is not numeric, including an empty one, is set to 0 so that the
            ' CDbl calls below cannot throw. ed_NrItens is zeroed here but never reformatted.
            If Not IsNumeric(Pr_Cota_Capital) Then
                Pr_Cota_Capital = 0
            End If

            If Not IsNumeric(txt_QtdeVolumes.Text) Then
                txt_QtdeVolumes.Text = 0
            End If

            If Not IsNumeric(txt_NrPeso_Bruto.Text) Then
                txt_NrPeso_Bruto.Text = 0
            End If

            If Not IsNumeric(txt_NrPeso_Liquido.Text) Then
                txt_NrPeso_Liquido.Text = 0
            End If

            If Not IsNumeric(txt_VlFrete_Conhecimento.Text) Then
                txt_VlFrete_Conhecimento.Text = 0
            End If

            If Not IsNumeric(txt_VlFrete_FOB.Text) Then
                txt_VlFrete_FOB.Text = 0
            End If

            If Not IsNumeric(ed_NrPeso_Destino.Text) Then
                ed_NrPeso_Destino.Text = 0
            End If

            If Not IsNumeric(txt_VlFrete_NF.Text) Then
                txt_VlFrete_NF.Text = 0
            End If

            If Not IsNumeric(txt_VlOutras.Text) Then
                txt_VlOutras.Text = 0
            End If

            If Not IsNumeric(txt_VlDesconto.Text) Then
                txt_VlDesconto.Text = 0
            End If

            If Not IsNumeric(txt_VlSeguro.Text) Then
                txt_VlSeguro.Text = 0
            End If

            If Not IsNumeric(txt_VlAdicionalUnitario.Text) Then
                txt_VlAdicionalUnitario.Text = 0
            End If

            If Not IsNumeric(ed_NrItens.Text) Then
                ed_NrItens.Text = 0
            End If

            If Not IsNumeric(ed_VlBase_ICMS.Text) Then
                ed_VlBase_ICMS.Text = 0
            End If

            If Not IsNumeric(ed_VlBase_ICMS_Subst.Text) Then
                ed_VlBase_ICMS_Subst.Text = 0
            End If

            If Not IsNumeric(ed_VlFunrural.Text) Then
                ed_VlFunrural.Text = 0
            End If

            If Not IsNumeric(ed_VlRoyaltie.Text) Then
                ed_VlRoyaltie.Text = 0
            End If

            If Not IsNumeric(ed_VlICMS.Text) Then
                ed_VlICMS.Text = 0
            End If

            If Not IsNumeric(ed_VlICMS_Subst.Text) Then
                ed_VlICMS_Subst.Text = 0
            End If

            If Not IsNumeric(ed_VlIPI.Text) Then
                ed_VlIPI.Text = 0
            End If

            If Not IsNumeric(ed_VlProdutos.Text) Then
                ed_VlProdutos.Text = 0
            End If

            If Not IsNumeric(ed_VlTotalNF.Text) Then
                ed_VlTotalNF.Text = 0
            End If

            If Not IsNumeric(ed_VlTotal_Descontos.Text) Then
                ed_VlTotal_Descontos.Text = 0
            End If

            ' Quantity and weights get three decimals with grouping. The money boxes below use
            ' "Standard", which gives grouping and two decimals, so 1234.5 shows as 1,234.50 under
            ' a US culture.
            txt_QtdeVolumes.Text = Format(CDbl(txt_QtdeVolumes.Text), "#,###0.000")
            txt_NrPeso_Bruto.Text = Format(CDbl(txt_NrPeso_Bruto.Text), "#,###0.000")
            txt_NrPeso_Liquido.Text = Format(CDbl(txt_NrPeso_Liquido.Text), "#,###0.000")
            txt_VlFrete_Conhecimento.Text = Format(txt_VlFrete_Conhecimento.Text, "Standard")
            ed_NrPeso_Destino.Text = Format(ed_NrPeso_Destino.Text, "Standard")
            txt_VlFrete_NF.Text = Format(txt_VlFrete_NF.Text, "Standard")
            txt_VlOutras.Text = Format(txt_VlOutras.Text, "Standard")
            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_VlSeguro.Text = Format(txt_VlSeguro.Text, "Standard")
            txt_VlFrete_FOB.Text = Format(txt_VlFrete_FOB.Text, "Standard")
            txt_VlAdicionalUnitario.Text = Format(txt_VlAdicionalUnitario.Text, "Standard")
            ed_VlBase_ICMS.Text = Format(ed_VlBase_ICMS.Text, "Standard")
            ed_VlBase_ICMS_Subst.Text = Format(ed_VlBase_ICMS_Subst.Text, "Standard")
            ed_VlFunrural.Text = Format(ed_VlFunrural.Text, "Standard")
            ed_VlRoyaltie.Text = Format(ed_VlRoyaltie.Text, "Standard")
            ed_VlICMS.Text = Format(ed_VlICMS.Text, "Standard")
            ed_VlICMS_Subst.Text = Format(ed_VlICMS_Subst.Text, "Standard")
            ed_VlIPI.Text = Format(ed_VlIPI.Text, "Standard")
            ed_VlProdutos.Text = Format(ed_VlProdutos.Text, "Standard")
            ed_VlTotal_Descontos.Text = Format(ed_VlTotal_Descontos.Text, "Standard")

            ' Outside import notes, freight and other charges count toward the total. Import notes
            ' leave both out.
            If X_Nota_Importacao = False Then
                ed_VlTotalNF.Text = CDbl(ed_VlProdutos.Text) + CDbl(ed_VlIPI.Text) + CDbl(ed_VlICMS_Subst.Text) + CDbl(txt_VlFrete_NF.Text) + _
                                    CDbl(txt_VlOutras.Text) + CDbl(txt_VlSeguro.Text) - CDbl(ed_VlTotal_Descontos.Text) - CDbl(ed_VlFunrural.Text) - CDbl(ed_VlRoyaltie.Text)
            Else
                ed_VlTotalNF.Text = CDbl(ed_VlProdutos.Text) + CDbl(ed_VlIPI.Text) + CDbl(ed_VlICMS_Subst.Text) + CDbl(txt_VlSeguro.Text) - CDbl(ed_VlTotal_Descontos.Text) - _
                                                            CDbl(ed_VlFunrural.Text) - CDbl(ed_VlRoyaltie.Text)
            End If

            ' This block sets the total again. Take products 1000, IPI 100, ST 50, freight 20,
            ' other 10, insurance 5, discounts 30, Funrural 15 and royalties 0: a non-import note
            ' gives 1140. An import note drops "other" here and gives 1130. With X_Credito_IPI
            ' true the total starts from 0.
            If X_Credito_IPI = False Then
                If X_Nota_Importacao = False Then
                    ed_VlTotalNF.Text = CDbl(ed_VlProdutos.Text) + CDbl(ed_VlIPI.Text) + CDbl(ed_VlICMS_Subst.Text) + CDbl(txt_VlFrete_NF.Text) + _
                                        CDbl(txt_VlOutras.Text) + CDbl(txt_VlSeguro.Text) - CDbl(ed_VlTotal_Descontos.Text) - CDbl(ed_VlFunrural.Text) - CDbl(ed_VlRoyaltie.Text)
                Else
                    ed_VlTotalNF.Text = CDbl(ed_VlProdutos.Text) + CDbl(ed_VlIPI.Text) + CDbl(ed_VlICMS_Subst.Text) + CDbl(txt_VlFrete_NF.Text) + _
                                        CDbl(txt_VlSeguro.Text) - CDbl(ed_VlTotal_Descontos.Text) - CDbl(ed_VlFunrural.Text) - CDbl(ed_VlRoyaltie.Text)
                End If
            Else
                ed_VlTotalNF.Text = 0
            End If

            ' With a positive Pr_Cota_Capital, Funrural is added back, which cancels its
            ' subtraction above. In the example, 1140 becomes 1155. Because And is not
            ' short-circuited, both CDbl conversions always run.
            If CDbl(Pr_Cota_Capital) > 0 And CDbl(ed_VlFunrural.Text) > 0 Then
                ed_VlTotalNF.Text = CDbl(ed_VlTotalNF.Text) + CDbl(ed_VlFunrural.Text)
            End If

            ' The form-level ICMS, II, PIS, COFINS and other-additions totals are added in every
            ' case. Only when Cod_Tipo_Empresa is 10 and lbl_Operacao is not "SAÍDA" is ST
            ' subtracted once more, so 1140 with zero additions becomes 1090.
            If Cod_Tipo_Empresa <> 10 Then
                ed_VlTotalNF.Text = CDbl(ed_VlTotalNF.Text) + CDbl(Vl_ICMS_Total_NF) + CDbl(Vl_II_Total_NF) + CDbl(Vl_Pis_Total_NF) + CDbl(Vl_Cofins_Total_NF) + _
                                    CDbl(Vl_Outras_Adicoes)
            Else
                If lbl_Operacao.Text = "SAÍDA" Then
                    ed_VlTotalNF.Text = CDbl(ed_VlTotalNF.Text) + CDbl(Vl_ICMS_Total_NF) + CDbl(Vl_II_Total_NF) + CDbl(Vl_Pis_Total_NF) + CDbl(Vl_Cofins_Total_NF) + _
                                        CDbl(Vl_Outras_Adicoes)
                Else
                    ed_VlTotalNF.Text = CDbl(ed_VlTotalNF.Text) + CDbl(Vl_ICMS_Total_NF) + CDbl(Vl_II_Total_NF) + CDbl(Vl_Pis_Total_NF) + CDbl(Vl_Cofins_Total_NF) + _
                                        CDbl(Vl_Outras_Adicoes) - CDbl(ed_VlICMS_Subst.Text)
                End If
            End If

            ' The sums above leave a raw Double in the text. This reformats it to the same
            ' two-decimal style as the other money boxes.
            ed_VlTotalNF.Text = Format(ed_VlTotalNF.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
