' Describes records of the tax bookkeeping side. LctoFisEntSpedC113 and LctoFisSaiSpedC113 are
' mirror images, one for an incoming and one for an outgoing fiscal entry, and each carries both
' the entry-note and output-note fields of a C113 reference. MensagemTributario is a code and text
' pair. CustosDesdobrados, in the database tables namespace, is the only class here mapped to a
' table through data annotations; the others carry no mapping attributes and none has behaviour.
Namespace Mivorio.Empresarial.Dominio.Entidades

    ''' <summary>A C113 reference of an incoming fiscal entry in the tax bookkeeping database (LCTOFISENTSPEDC113).</summary>
    Public Class LctoFisEntSpedC113
        Public Property CodigoEmpresa As Integer
        ''' <summary>
        ''' The entry's own key is a non-nullable Long, while the keys of the referenced entries
        ''' below are Long? and may be Nothing.
        ''' </summary>
        Public Property ChaveLancamentoFiscalEntrada As Long
        Public Property CodigoSequenciaEntradaSpedC113 As Integer
        Public Property CodigoEstabelecimento As Integer
        Public Property DataLancamentoFiscal As Date?
        Public Property Indoper As Integer
        ''' <summary>
        ''' Referenciada points at another incoming entry and Referencia at an outgoing one; the
        ''' Saida class swaps the two names.
        ''' </summary>
        Public Property ChaveLancamentoFiscalEntradaReferenciada As Long?
        Public Property ChaveLancamentoFiscalSaidaReferencia As Long?
        Public Property CodigoPessoaEntrada As String
        Public Property CodigoModeloEntrada As String
        Public Property NumeroNotaFiscalEntrada As String
        Public Property EspecieNotaFiscalEntrada As String
        Public Property SerieNotaFiscalEntrada As String
        Public Property SubSerieNotaFiscalEntrada As String
        ''' <summary>
        ''' Dates and accounting values of both notes are nullable, so a NULL column reads as
        ''' Nothing rather than Date.MinValue or 0.
        ''' </summary>
        Public Property DataLancamentoFiscalEntrada As Date?
        Public Property ValorContabilEntrada As Decimal?
        Public Property EmitenteNotaFiscalEntrada As String
        Public Property ChaveNotaFiscalEntrada As String
        Public Property CodigoPessoaSaida As String
        Public Property NumeroNotaFiscalSaida As String
        Public Property EspecieNotaFiscalSaida As String
        Public Property CodigoModeloSaida As String
        Public Property SerieNotaFiscalSaida As String
        Public Property SubSerieNotaFiscalSaida As String
        Public Property DataLancamentoFiscalSaida As Date?
        Public Property ValorContabilSaida As Decimal?
        Public Property EmitenteNotaFiscalSaida As String
        Public Property CodigoInformacaoComplementar As String
        Public Property ComplementoInformacaoComplementar As String
        Public Property ChaveNotaFiscalSaida As String
    End Class

    ''' <summary>A C113 reference of an outgoing fiscal entry in the tax bookkeeping database (LCTOFISSAISPEDC113).</summary>
    Public Class LctoFisSaiSpedC113
        Public Property CodigoEmpresa As Integer
        ''' <summary>
        ''' Same members as the incoming class with Entrada and Saida exchanged, but declared in a
        ''' different order, so copying between the two must pair members by name, not position.
        ''' </summary>
        Public Property ChaveLancamentoFiscalSaida As Long
        Public Property CodigoSequenciaSaidaSpedC113 As Integer
        Public Property CodigoEstabelecimento As Integer
        Public Property DataLancamentoFiscal As Date?
        Public Property Indoper As Integer
        Public Property ChaveLancamentoFiscalSaidaReferenciada As Long?
        Public Property ChaveLancamentoFiscalEntradaReferencia As Long?
        Public Property CodigoPessoaSaida As String
        Public Property CodigoModeloSaida As String
        Public Property NumeroNotaFiscalSaida As String
        Public Property EspecieNotaFiscalSaida As String
        Public Property SerieNotaFiscalSaida As String
        Public Property SubSerieNotaFiscalSaida As String
        Public Property DataLancamentoFiscalSaida As Date?
        Public Property ValorContabilSaida As Decimal?
        Public Property EmitenteNotaFiscalSaida As String
        Public Property ChaveNotaFiscalSaida As String
        Public Property CodigoPessoaEntrada As String
        Public Property NumeroNotaFiscalEntrada As String
        Public Property EspecieNotaFiscalEntrada As String
        Public Property SerieNotaFiscalEntrada As String
        Public Property CodigoModeloEntrada As String
        Public Property SubSerieNotaFiscalEntrada As String
        Public Property DataLancamentoFiscalEntrada As Date?
        Public Property ValorContabilEntrada As Decimal?
        Public Property CodigoInformacaoComplementar As String
        Public Property EmitenteNotaFiscalEntrada As String
        Public Property ComplementoInformacaoComplementar As String
        Public Property ChaveNotaFiscalEntrada As String
    End Class

    ''' <summary>A message of the fiscal notes (DBO.TBL_MENSAGENS) as the tax bookkeeping's register 0450 takes it.</summary>
    Public Class MensagemTributario
        ''' <summary>
        ''' A non-nullable Integer, so a code that is never set reads as 0.
        ''' </summary>
        Public Property codigoMensagem As Integer
        Public Property descricaoMensagem As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.BD.Tabelas

    ''' <summary>A cost-centre split of an entry (DBO.TBL_CUSTOS_DESDOBRADOS).</summary>
    <ComponentModel.DataAnnotations.Schema.Table("TBL_CUSTOS_DESDOBRADOS", Schema:="DBO")>
    Public Class CustosDesdobrados
        ''' <summary>
        ''' No property carries a Key attribute; CodigoOrigem is a plain Integer, while
        ''' OrigemDesdobramentoCusto lists what a split of this table belongs to, so comparing the
        ''' two needs a conversion.
        ''' </summary>
        <ComponentModel.DataAnnotations.Schema.Column("CD_LANCAMENTO")> Public Property CodigoLancamento As Long
        <ComponentModel.DataAnnotations.Schema.Column("CD_ORIGEM")> Public Property CodigoOrigem As Integer
        <ComponentModel.DataAnnotations.Schema.Column("CD_ITEM")> Public Property CodigoItem As Integer
        ''' <summary>
        ''' The only nullable column of the split: a row may have no cost centre.
        ''' </summary>
        <ComponentModel.DataAnnotations.Schema.Column("CD_CENTRO_CUSTO")> Public Property CodigoCentroCusto As Integer?
        ''' <summary>
        ''' NumeroPercentual reads PR_DESDOBRADO and ValorCusto reads VL_CUSTO; both are Decimal and
        ''' stay 0 when unset.
        ''' </summary>
        <ComponentModel.DataAnnotations.Schema.Column("PR_DESDOBRADO")> Public Property NumeroPercentual As Decimal
        <ComponentModel.DataAnnotations.Schema.Column("VL_CUSTO")> Public Property ValorCusto As Decimal
    End Class

End Namespace
