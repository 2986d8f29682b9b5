Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.BD

Namespace Mivorio.Empresarial.Negocios.ReformaTributaria

    ''' <summary>The IBS/CBS of the tax reform on the documents of the sale screens.</summary>
    Public Class ReformaTributariaServico

        Private Shared ReadOnly ColunasTotais As String() = {
            "VL_BASE_CBS", "VL_CBS", "VL_DIFERIMENTO_CBS",
            "VL_BASE_IBS_ESTADUAL", "VL_IBS_ESTADUAL", "VL_DIFERIMENTO_IBS_ESTADUAL",
            "VL_BASE_IBS_MUNICIPAL", "VL_IBS_MUNICIPAL", "VL_DIFERIMENTO_IBS_MUNICIPAL"}

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb, ByVal contexto As BancoContexto)
            _repositorio = repositorio
        End Sub

        ''' <summary>
        ''' Writes on the document's header (tabela: TBL_PDV keyed by CD_PDV, the others by
        ''' CD_LANCAMENTO) the IBS/CBS bases, values and deferrals summed over its items (tabela_ITENS).
        ''' </summary>
        Public Sub CalcularTotaisCabecalho(ByVal tabela As String, ByVal codigo As Integer, ByVal codigoEntidadeFilial As Integer)
            Dim chave = If(String.Equals(tabela, "TBL_PDV", StringComparison.OrdinalIgnoreCase), "CD_PDV", "CD_LANCAMENTO")
            Dim totais = ColunasTotais.Select(Function(c) String.Format("{0} = COALESCE((SELECT SUM(I.{0}) FROM DBO.{1}_ITENS I WHERE I.{2} = ?), 0)", c, tabela, chave))
            _repositorio.ExecutarComando(String.Format("UPDATE DBO.{0} SET {1} WHERE {2} = ?", tabela, String.Join(", ", totais), chave),
                                         Enumerable.Repeat(CObj(codigo), ColunasTotais.Length + 1).ToArray())
        End Sub

    End Class

End Namespace
