' Holds the row shapes of two data exports: MovimentacaoDow carries one sold item with its
' document, customer, seller and values, and EstoqueDow carries one product's stock quantity. Both
' begin with the exporting company's cnpj and razaoSocial. The classes have no behaviour and no
' mapping attributes.
Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor.ExportacaoDados

    ''' <summary>A sold item of the Dow movement export, as the export's queries name its columns.</summary>
    Public Class MovimentacaoDow
        Public Property cnpj As String
        Public Property razaoSocial As String
        Public Property tipoOperacao As String
        Public Property numeroDocumento As String
        Public Property serieDocumento As String
        ''' <summary>
        ''' dataEmissao and the Decimal members are value types, so a member never filled keeps
        ''' Date.MinValue or 0 rather than Nothing, unlike the String members.
        ''' </summary>
        Public Property dataEmissao As Date
        Public Property naturezaOperacao As String
        Public Property descricaoCFOP As String
        Public Property formaPagamento As String
        Public Property nomeVendedor As String
        Public Property cpfcnpjVendedor As String
        Public Property cpfcnpjCliente As String
        Public Property razaoSocialCliente As String
        Public Property ieCliente As String
        Public Property tipoCliente As String
        Public Property telefoneCliente As String
        Public Property emailCliente As String
        Public Property enderecoCliente As String
        Public Property numeroEnderecoCliente As String
        Public Property complementoEnderecoCliente As String
        Public Property bairroCliente As String
        Public Property cepCliente As String
        Public Property codigoMunicipioCliente As String
        Public Property municipioCliente As String
        Public Property ufCliente As String
        Public Property codigoProduto As String
        Public Property descricaoProduto As String
        Public Property unidadeMedida As String
        Public Property quantidadeFaturada As Decimal
        Public Property valorUnitario As Decimal
        Public Property valorDesconto As Decimal
        Public Property valorTotal As Decimal
    End Class

    ''' <summary>A product's stock of the Dow stock export.</summary>
    Public Class EstoqueDow
        Public Property cnpj As String
        Public Property razaoSocial As String
        Public Property codigoProduto As String
        Public Property descricaoProduto As String
        Public Property descricaoUnidadeMedida As String
        ''' <summary>
        ''' A Decimal, so fractional quantities such as 2.5 are kept.
        ''' </summary>
        Public Property quantidadeEstoque As Decimal
    End Class

End Namespace
