' When the flag for prorating promotional product discounts is set, spreads the quote's total
' discount evenly across its item rows and then calls Procedures.GravarMD5 for the items table and
' its log table. The items table's update trigger is disabled only around the UPDATE. The Catch
' also tries to re-enable it.
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the quote code from txt_Codigo and the total discount from txt_VlDesconto. It does
    ''' nothing when the flag is False.
    ''' </summary>
    Private Sub RatearDescontoItens()

        '--------------------------------------------------------------------------------------------
        ' VERIFICA SE GRAVA DESCONTO RATEADO
        '--------------------------------------------------------------------------------------------
        If (Variaveis.X_Ratear_Desconto_Produto_Promocao = True) Then

            Dim repositorioBase As New Mivorio.Empresarial.Repositorio.RepositorioBase

            Try

                ' CLng throws on an empty or non-numeric code, so the Catch runs and rethrows.
                Dim codigoOrcamento As Long = CLng(txt_Codigo.Text)

                '----------------------------------------------------------------------
                ' Obtém quantidade de itens da venda
                '----------------------------------------------------------------------
                Dim num_items As Integer = repositorioBase.BuscarPorQuery(Of Integer)(String.Format("SELECT COUNT(*) FROM TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = {0}", codigoOrcamento))

                '----------------------------------------------------------------------
                ' Desabilita Trigger para evitar MD5
                '----------------------------------------------------------------------
                repositorioBase.ExecutarComando("ALTER TABLE DBO.TBL_ORCAMENTOS_ITENS DISABLE TRIGGER TRG_TBL_ORCAMENTOS_ITENS_REGATUALIZAR")

                '----------------------------------------------------------------------
                ' Rateia desconto nos itens do orçamento
                '----------------------------------------------------------------------
                If num_items > 0 Then
                    ' Every item gets the same unrounded share: a discount of 10 over 4 items
                    ' writes 2.5 to each row. Replace changes a comma decimal separator to a dot
                    ' so SQL parses the number. With zero items the division is skipped.
                    repositorioBase.ExecutarComando(String.Format("UPDATE TBL_ORCAMENTOS_ITENS SET VL_DESCONTO_RATEADO = {0} WHERE CD_ORCAMENTO = {1}", Replace(txt_VlDesconto.Text / num_items, ",", "."), codigoOrcamento))
                End If

                '----------------------------------------------------------------------
                ' Habilita Trigger novamente para MD5 funcionar
                '----------------------------------------------------------------------
                repositorioBase.ExecutarComando("ALTER TABLE DBO.TBL_ORCAMENTOS_ITENS ENABLE  TRIGGER TRG_TBL_ORCAMENTOS_ITENS_REGATUALIZAR")

                '----------------------------------------------------------------------
                ' Grava MD5
                '----------------------------------------------------------------------
                Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", codigoOrcamento), "TBL_ORCAMENTOS_ITENS", "")
                ' Runs after the trigger is enabled again, with the same quote filter as the items
                ' table.
                Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", codigoOrcamento), "TBL_ORCAMENTOS_ITENS_LOG", "")

            Catch ex As Exception
                ' A failure here is swallowed so it cannot replace the exception being rethrown.
                Try
                    repositorioBase.ExecutarComando("ALTER TABLE DBO.TBL_ORCAMENTOS_ITENS ENABLE  TRIGGER TRG_TBL_ORCAMENTOS_ITENS_REGATUALIZAR")
                Catch
                End Try
                ' Callers get the original exception.
                Throw
            End Try

        End If

    End Sub

End Class
