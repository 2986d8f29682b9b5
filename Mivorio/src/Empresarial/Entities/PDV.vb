' Maps the point-of-sale tables: the sale header, its items, its split payments, the printers or
' terminals, their Z reductions and the cash top-up settings of each terminal. Items and payments
' point back to the sale through CD_PDV. The sale, the Z reductions and the top-up settings point
' to the terminal through CD_IMPRESSORA. Impressora and DadosConfiguracaoSuprimento both read
' terminal data keyed by CD_IMPRESSORA, one from a SEL_ source and one from the table itself, each
' with its own subset of columns.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.PDV

    ''' <summary>A sale of the point of sale (TBL_PDV): fiscal receipt, NFC-e or SAT.</summary>
    <Table("TBL_PDV", Schema:="DBO")>
    Public Class Pdv
        <Key><Column("CD_PDV")> Public Property Codigo As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("CD_FILIAL")> Public Property CodigoFilial As Integer
        ''' <summary>
        ''' The property name says entity while the column is CD_CLIENTE. Queries written against
        ''' the table must use the column name.
        ''' </summary>
        <Column("CD_CLIENTE")> Public Property CodigoEntidade As Integer
        <Column("CD_FORMA_PAGAMENTO")> Public Property CodigoFormaPagamento As Integer?
        <Column("CD_CARTEIRA")> Public Property CodigoCarteira As Integer?
        <Column("CD_VENDEDOR")> Public Property CodigoVendedor As Integer?
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("CD_IMPRESSORA")> Public Property CodigoImpressora As Integer?
        ''' <summary>
        ''' A plain Integer status, unlike Orcamento's enum; its codes are not defined in this
        ''' class.
        ''' </summary>
        <Column("CD_STATUS")> Public Property Status As Integer
        <Column("CD_SERIE_NF")> Public Property CodigoSerie As Integer?
        <Column("CD_FRETE")> Public Property CodigoFrete As Integer?
        <Column("CD_TRANSPORTADOR")> Public Property CodigoTransportador As Integer?
        <Column("CD_INDICADOR_PRESENCA")> Public Property CodigoIndicadorPresenca As Integer?
        <Column("NR_CUPOM_FISCAL")> Public Property NumeroCupomFiscal As Integer?
        ''' <summary>
        ''' Held as text, so the leading zeros of a CPF or CNPJ are kept. The flag on
        ''' X_INFORMOU_CPFCNPJ_CUPOM separately records whether it was given for the receipt.
        ''' </summary>
        <Column("NR_CPFCNPJ")> Public Property NumeroCpfCnpj As String
        <Column("NR_TIPO_NFE")> Public Property TipoNfe As Integer?
        <Column("NR_ITENS")> Public Property QuantidadeItens As Integer?
        <Column("X_INFORMOU_CPFCNPJ_CUPOM")> Public Property InformouCpfCnpjCupom As Boolean
        ''' <summary>
        ''' Valor maps VL_TOTAL_CUPOM, the receipt total. Discount, change and freight are kept in
        ''' their own columns beside it, and nothing in this class derives one from another.
        ''' </summary>
        <Column("VL_TOTAL_CUPOM")> Public Property Valor As Decimal
        <Column("VL_DESCONTO")> Public Property ValorDesconto As Decimal
        <Column("VL_TROCO")> Public Property ValorTroco As Decimal
        <Column("VL_FRETE")> Public Property ValorFrete As Decimal
        <Column("DT_LANCAMENTO")> Public Property DataLancamento As Date?
        ''' <summary>
        ''' The launch date and hour live in separate columns, each read as a Date?, so neither one
        ''' alone gives the full moment.
        ''' </summary>
        <Column("HR_LANCAMENTO")> Public Property HoraLancamento As Date?
        <Column("DT_CUPOM_FISCAL")> Public Property DataCupomFiscal As Date?
        <Column("HR_CUPOM_FISCAL")> Public Property HoraCupomFiscal As Date?
        ' A receipt is issued when it is printed: TBL_PDV keeps that date in DT_CUPOM_FISCAL alone.
        <NotMapped> Public Property DataEmissao As Date?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
    End Class

    ''' <summary>An item of a sale (TBL_PDV_ITENS).</summary>
    <Table("TBL_PDV_ITENS", Schema:="DBO")>
    Public Class PdvItens
        <Key><Column("CD_ID")> Public Property Codigo As Integer
        ''' <summary>
        ''' CD_PDV links the item to Pdv.Codigo. The same column is named CodigoLancamento here and
        ''' CodigoPdv in PdvFormasPagamentoMultiplas.
        ''' </summary>
        <Column("CD_PDV")> Public Property CodigoLancamento As Integer
        <Column("CD_ITEM")> Public Property CodigoItem As Integer
        <Column("CD_MATERIAL")> Public Property CodigoMaterial As Long
        ''' <summary>
        ''' Description, CME, nature and unit are stored as text on the item row itself rather than
        ''' looked up through CodigoMaterial.
        ''' </summary>
        <Column("DS_MATERIAL")> Public Property DescricaoMaterial As String
        <Column("CD_CME")> Public Property CodigoCme As Integer?
        <Column("DS_CME")> Public Property DescricaoCME As String
        <Column("DS_NATUREZA")> Public Property DescricaoNatureza As String
        <Column("DS_UNIDADE")> Public Property Unidade As String
        <Column("NR_QUANTIDADE")> Public Property Quantidade As Decimal
        <Column("VL_UNITARIO")> Public Property ValorUnitario As Decimal
        ''' <summary>
        ''' ValorTotal is read as stored; nothing here recomputes it from Quantidade times
        ''' ValorUnitario.
        ''' </summary>
        <Column("VL_TOTAL")> Public Property ValorTotal As Decimal
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
    End Class

    ''' <summary>One of the payments of a sale (TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS).</summary>
    <Table("TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", Schema:="DBO")>
    Public Class PdvFormasPagamentoMultiplas
        <Key><Column("CD_ID")> Public Property Codigo As Integer
        <Column("CD_PDV")> Public Property CodigoPdv As Integer
        ''' <summary>
        ''' Payment form and wallet are required here, although the same columns are nullable on
        ''' Pdv.
        ''' </summary>
        <Column("CD_FORMA_PAGAMENTO")> Public Property CodigoFormaPagamento As Integer
        <Column("CD_CARTEIRA")> Public Property CodigoCarteira As Integer
        <Column("CD_ENTIDADE")> Public Property CodigoEntidadePdvFormasPagamentoMultiplas As Integer?
        <Column("VL_PAGAMENTO")> Public Property ValorPagamento As Decimal
        ''' <summary>
        ''' Each payment row has its own change value besides Pdv.ValorTroco.
        ''' </summary>
        <Column("VL_TROCO")> Public Property ValorTroco As Decimal
        <Column("DS_BANDEIRA")> Public Property Bandeira As String
        <Column("NR_NSU")> Public Property Nsu As String
    End Class

    ''' <summary>A fiscal printer / NFC-e terminal, read from SEL_PDV_IMPRESSORAS (TBL_PDV_IMPRESSORAS with its model's name).</summary>
    <Table("SEL_PDV_IMPRESSORAS", Schema:="DBO")>
    Public Class Impressora
        ''' <summary>
        ''' Codigo is the value that Pdv.CodigoImpressora and ReducaoZ.CodigoImpressora refer to.
        ''' </summary>
        <Key><Column("CD_IMPRESSORA")> Public Property Codigo As Integer
        <Column("DS_MODELO")> Public Property Modelo As String
        <Column("NR_SERIE")> Public Property Serie As String
        <Column("CD_SERIE_NFCE")> Public Property SerieNFCE As Integer
        <Column("DS_TIPO_ECF")> Public Property Tipo As String
        <Column("X_SOLICITA_CPFCNPJ_PINPAD")> Public Property SolicitaCpfCnpjPinPad As Boolean
    End Class

    ''' <summary>A Z reduction of a fiscal printer (TBL_PDV_REDUCAO_Z).</summary>
    <Table("TBL_PDV_REDUCAO_Z", Schema:="DBO")>
    Public Class ReducaoZ
        <Key><Column("CD_LANCAMENTO")> Public Property Codigo As Integer
        <Column("CD_IMPRESSORA")> Public Property CodigoImpressora As Integer
        <Column("DT_REDUCAO_Z")> Public Property DataReducaoZ As Date?
        <Column("DT_MOVIMENTO")> Public Property DataMovimento As Date?
        <Column("NR_CONTADOR_REINICIO")> Public Property NumeroContadorReinicio As Integer?
        <Column("NR_DOCUMENTO_INICIAL")> Public Property NumeroDocumentoInicial As Integer?
        ''' <summary>
        ''' Transmission state is kept in three columns: the sent flag, a nullable status code and
        ''' the error text.
        ''' </summary>
        <Column("X_TRANSMITIDA")> Public Property Transmitida As Boolean
        <Column("CD_STATUS_TRANSMISSAO")> Public Property CodigoStatusTransmissao As Integer?
        ''' <summary>
        ''' The attribute string must match the database column exactly as spelled, whatever the
        ''' property is called.
        ''' </summary>
        <Column("DS_ERRO_TRANSMISSSAO")> Public Property DescricaoErroTransmissao As String
        <Column("CD_USUARIO")> Public Property CodigoUsuarioCadastrou As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
    End Class

    ''' <summary>The accounts a cash top-up (suprimento) of a terminal posts to (TBL_PDV_IMPRESSORAS): the money
    ''' comes from the account the till's withdrawals (sangria) go to.</summary>
    <Table("TBL_PDV_IMPRESSORAS", Schema:="DBO")>
    Public Class DadosConfiguracaoSuprimento
        ''' <summary>
        ''' This uses the same key column as the table behind Impressora's source, so both classes
        ''' describe one terminal row by the same code.
        ''' </summary>
        <Key><Column("CD_IMPRESSORA")> Public Property CodigoImpressora As Integer
        <Column("X_CONTABILIZA_SUPRIMENTO")> Public Property ContabilizaSuprimento As Boolean
        <Column("CD_CONTA_CORRENTE_SANGRIA")> Public Property CodigoContaCorrenteSuprimento As Integer?
        <Column("CD_CONTA_CONTABIL_SUPRIMENTO")> Public Property CodigoContaContabilSuprimento As Integer?
        <Column("CD_HISTORICO")> Public Property CodigoHistorico As Integer?
    End Class

End Namespace
