' Maps the entity, city and customer classification tables through data annotations. Two computed
' members are marked NotMapped and have no column. Entidade derives a digits-only CPF/CNPJ unless
' one was assigned explicitly, and Cidade turns its IBGE code text into a number.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.Entidades

    ''' <summary>A customer, supplier, carrier or branch entity (TBL_ENTIDADES).</summary>
    <Table("TBL_ENTIDADES", Schema:="DBO")>
    Public Class Entidade
        <Key><Column("CD_ENTIDADE")> Public Property Codigo As Integer
        <Column("DS_ENTIDADE")> Public Property Nome As String
        <Column("DS_FANTASIA")> Public Property NomeFantasia As String
        <Column("NR_CPFCNPJ")> Public Property NumeroCPFCNPJ As String
        <Column("NR_IE")> Public Property InscricaoEstadual As String
        <Column("DS_ENDERECO")> Public Property Endereco As String
        ''' <summary>
        ''' Integer?, so an address without a number reads as Nothing.
        ''' </summary>
        <Column("NR_NUMERO")> Public Property NumeroEndereco As Integer?
        <Column("DS_COMPLEMENTO")> Public Property DescricaoComplemento As String
        <Column("DS_BAIRRO")> Public Property Bairro As String
        <Column("NR_CEP")> Public Property Cep As String
        <Column("NR_DDD")> Public Property NumeroDDD As String
        <Column("NR_TELEFONE")> Public Property Telefone As String
        <Column("DS_EMAIL")> Public Property Email As String
        <Column("CD_CIDADE")> Public Property CodigoCidade As Integer?
        <Column("CD_CLASSIFICACAO")> Public Property CodigoClassificacao As Integer?
        <Column("CD_VENDEDOR")> Public Property CodigoVendedor As Integer?
        <Column("X_TRANSPORTADOR")> Public Property Transportador As Boolean
        <Column("X_ATIVO")> Public Property Ativo As Boolean

        ''' <summary>
        ''' Nothing here means no override, and the getter then derives the value from
        ''' NumeroCPFCNPJ.
        ''' </summary>
        Private _numeroCPFCNPJSemFormatacao As String

        ''' <summary>The CPF/CNPJ with its digits only (the one given, else the digits of NumeroCPFCNPJ).</summary>
        <NotMapped> Public Property NumeroCPFCNPJSemFormatacao As String
            Get
                ' A non-Nothing value set earlier wins and no longer follows later changes to
                ' NumeroCPFCNPJ; assigning Nothing restores the derivation.
                If _numeroCPFCNPJSemFormatacao IsNot Nothing Then Return _numeroCPFCNPJSemFormatacao
                ' Keeps only characters Char.IsDigit accepts: "123.456.789-09" gives
                ' "12345678909", and a Nothing NumeroCPFCNPJ gives a string with no characters.
                Return New String(If(NumeroCPFCNPJ, "").Where(Function(c) Char.IsDigit(c)).ToArray())
            End Get
            Set(value As String)
                _numeroCPFCNPJSemFormatacao = value
            End Set
        End Property
    End Class

    ''' <summary>A city (TBL_ENDERECO_CIDADES).</summary>
    <Table("TBL_ENDERECO_CIDADES", Schema:="DBO")>
    Public Class Cidade
        <Key><Column("CD_CIDADE")> Public Property Codigo As Integer
        <Column("DS_CIDADE")> Public Property Descricao As String
        <Column("DS_UF")> Public Property Uf As String
        <Column("CD_RAIS")> Public Property CodigoIbge As String

        ''' <summary>The city's IBGE (RAIS) code as a number.</summary>
        <NotMapped> Public ReadOnly Property CodigoRais As Double
            Get
                ' Val reads the leading number and skips spaces: "4106902" gives 4106902, "41 06"
                ' gives 4106, and text without leading digits, or Nothing, gives 0.
                Return Val(CodigoIbge)
            End Get
        End Property
    End Class

    ''' <summary>A customer classification (TBL_ENTIDADES_CLASSIFICACAO).</summary>
    <Table("TBL_ENTIDADES_CLASSIFICACAO", Schema:="DBO")>
    Public Class EntidadeClassificacao
        <Key><Column("CD_CLASSIFICACAO")> Public Property Codigo As Integer
        <Column("DS_CLASSIFICACAO")> Public Property Descricao As String
        <Column("X_CONTRIBUINTE")> Public Property Contribuinte As Boolean
        <Column("X_GERA_GRUPO_DESTINATARIO_NFCE")> Public Property GeraGrupoDestinatarioNfce As Boolean
    End Class

End Namespace
