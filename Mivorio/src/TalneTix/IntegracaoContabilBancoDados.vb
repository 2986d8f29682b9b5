Namespace TalneTix.Negocios.Arquivos

    ''' <summary>
    ''' The values of the local invoices that the integration with the tax system sends: those of
    ''' the other invoices (TBL_NOTAS_EMITIDAS and its items, by the note's code CD_NOTA, which the
    ''' exports' views give as CD_LANCAMENTO) and the freight of the sales invoice items, read from
    ''' the program's database.
    ''' </summary>
    Public Class IntegracaoContabilBancoDadosServico

        Private ReadOnly _contexto As Global.Mivorio.Empresarial.BD.BancoContexto

        Public Sub New(ByVal contexto As Global.Mivorio.Empresarial.BD.BancoContexto)
            _contexto = contexto
        End Sub

        Private Function Valor(ByVal sql As String, ByVal ParamArray parametros() As Object) As Decimal
            Return _contexto.RepositorioBase.BuscarPorQuery(Of Decimal)(sql, parametros)
        End Function

        Private Function ValorItemOutrasNotas(ByVal coluna As String, ByVal codigoLancamento As Integer, ByVal codigoItem As Integer) As Decimal
            Return Valor("SELECT ISNULL(" & coluna & ", 0) FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ? AND CD_ITEM = ?", codigoLancamento, codigoItem)
        End Function

        Public Function CalcularValorDescontoItemOutrasNotas(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer) As Decimal
            Return ValorItemOutrasNotas("VL_DESCONTO", codigoLancamento, codigoItem)
        End Function

        Public Function CalcularValorDespesaItemOutrasNotas(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer) As Decimal
            Return ValorItemOutrasNotas("VL_OUTRAS", codigoLancamento, codigoItem)
        End Function

        Public Function CalcularValorFreteItemOutrasNotas(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer) As Decimal
            Return ValorItemOutrasNotas("VL_FRETE", codigoLancamento, codigoItem)
        End Function

        Public Function CalcularValorSeguroItemOutrasNotas(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer) As Decimal
            Return ValorItemOutrasNotas("VL_SEGURO", codigoLancamento, codigoItem)
        End Function

        ''' <summary>The discount on the whole other invoice.</summary>
        Public Function CalcularValorDescontoCabecalhoOutrasNotas(ByVal codigoLancamento As Integer) As Decimal
            Return Valor("SELECT ISNULL(VL_DESCONTO, 0) FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", codigoLancamento)
        End Function

        ''' <summary>The total of the other invoice, its accounting value.</summary>
        Public Function CalcularValorContabilCabecalhoOutrasNotasVenda(ByVal codigoLancamento As Integer, ByVal codigoEmpresa As Integer) As Decimal
            Return Valor("SELECT ISNULL(VL_TOTAL, 0) FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ? AND CD_EMPRESA = ?", codigoLancamento, codigoEmpresa)
        End Function

        Public Function CalcularBaseCalculoIpiOutrasNotasVenda(ByVal codigoLancamento As Integer) As Decimal
            Return Valor("SELECT ISNULL(SUM(VL_BASE_IPI), 0) FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", codigoLancamento)
        End Function

        Public Function CalcularIpiOutrasNotasVenda(ByVal codigoLancamento As Integer) As Decimal
            Return Valor("SELECT ISNULL(SUM(VL_IPI), 0) FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", codigoLancamento)
        End Function

        ''' <summary>The freight of one item of a sales invoice; service items carry none.</summary>
        Public Function CalcularValorFreteDetalhamentoItemNotaVenda(ByVal codigoLancamento As Integer, ByVal codigoId As Integer, ByVal servico As Boolean) As Decimal
            If servico Then Return 0
            Return Valor("SELECT ISNULL(VL_FRETE, 0) FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ? AND CD_ID = ?", codigoLancamento, codigoId)
        End Function

        ''' <summary>
        ''' Whether the other invoice goes to the tax system: it must have items marked for the
        ''' accounting (X_CONTABILIDADE), the ones the integration sends.
        ''' </summary>
        Public Function ValidarIntegracaoOutrasNotas(ByVal codigoLancamento As Integer) As Boolean
            Return _contexto.RepositorioBase.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_ITENS WHERE X_CONTABILIDADE = 1 AND CD_LANCAMENTO = ?", codigoLancamento) > 0
        End Function

    End Class

End Namespace
