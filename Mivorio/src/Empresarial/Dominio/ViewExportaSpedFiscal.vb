Namespace Mivorio.Empresarial.Dominio.Entidades

    ''' <summary>
    ''' A row of the SPED Fiscal C113 views (SEL_EXPORTA_SPED_FISCAL_C113,
    ''' SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_C113_COMPRAS): the note a launch refers to, as the
    ''' export's queries alias its columns. Codes that a view may leave NULL are nullable.
    ''' </summary>
    Public Class ViewExportaSpedFiscalC113
        Public Property CodigoNota As Integer?
        Public Property CodigoOperacao As Integer?
        Public Property CodigoEntidade As Integer?
        Public Property CodigoModelo As String
        Public Property NumeroSerieDanfe As String
        Public Property DataEmissao As Date?
        Public Property NumeroDocumento As String
        Public Property CodigoTipoDevolucao As Integer?
        Public Property CodigoNotaFaturamentoImportada As Integer?
        Public Property NumeroDocumentoFaturamento As String
        Public Property NumeroSerieFaturamento As String
        Public Property CodigoNotaEntradaImportada As Integer?
        Public Property DataEmissaoFaturamento As Date?
        Public Property DataEmissaoCompra As Date?
        Public Property NumeroSerieCompra As String
        Public Property NumeroSubSerieCompra As String
        Public Property NumeroDocumentoCompra As String
        Public Property CodigoModeloCompra As String
        Public Property CodigoModeloFaturamento As String
        Public Property CodigoFilialMivorio As Integer?
        Public Property CodigoChaveMivorioTributario As Integer?
        Public Property CodigoChaveMivorioTributarioFaturamento As Integer?
        Public Property CodigoChaveMivorioTributarioEntrada As Integer?
        Public Property CodigoLancamentoDevolucao As Integer?
        Public Property CodigoChaveMivorioTributarioDevolucao As Integer?
        Public Property CodigoStatus As Integer?
    End Class

    ''' <summary>A row of the SPED Fiscal C110 views (the note's supplementary information).</summary>
    Public Class ViewExportaSpedFiscalC110
        Public Property CodigoNota As Integer?
        Public Property CodigoStatus As Integer?
        Public Property DescricaoMensagem As String
        Public Property CodigoMensagem As Integer?
        Public Property CodigoSintegra As String
        Public Property CodigoFilialMivorio As Integer?
        Public Property CodigoChaveMivorioTributario As Integer?
        Public Property CodigoOperacao As Integer?
    End Class

    ''' <summary>A row of the SPED Fiscal 0450 views (the supplementary message of a note).</summary>
    Public Class ViewExportaSpedFiscalOutrasNotas0450
        Public Property CodigoFilial As Integer?
        Public Property CodigoEmpresa As Integer?
        Public Property DataEmissao As Date?
        Public Property CodigoMensagem As Integer?
        Public Property DescricaoMensagem As String
        Public Property CodigoSintegra As String
        Public Property CodigoFilialMivorio As Integer?
        Public Property CodigoChaveMivorioTributario As Integer?
        Public Property CodigoNota As Integer?
    End Class

End Namespace
