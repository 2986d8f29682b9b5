Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Servico

    ''' <summary>The average-cost ledger rows (DBO.TBL_MATERIAIS_KARDEX_CUSTO) of a PDV sale, origin 44.</summary>
    Public NotInheritable Class CustoMedioVenda

        Private Const OrigemPdv As Integer = 44

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Removes the sale's average-cost rows when the sale is cancelled or deleted. formulario
        ''' names the screen that asks, for the error message.
        ''' </summary>
        Public Shared Sub ExcluirCustoMedio(ByVal codigoPdv As Integer, ByVal formulario As String)
            Try
                RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_ORIGEM = ? AND CD_LANCAMENTO = ?", OrigemPdv, codigoPdv)
            Catch ex As Exception
                Throw New Exception(String.Format("{0}: {1}", formulario, ex.Message), ex)
            End Try
        End Sub

    End Class

End Namespace
