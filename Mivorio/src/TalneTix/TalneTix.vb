' Entities of the older TalneTix library name that only its callers use.

Namespace TalneTix.Entities.Financeiro

    ''' <summary>A bank account with its agency, as the bank statement import reads it.</summary>
    Public Class ContaCorrente
        Inherits Global.Mivorio.Empresarial.Entities.Financeiro.ContaCorrente

        Public ReadOnly Property CodigoConta As Integer
            Get
                Return Codigo
            End Get
        End Property

        <System.ComponentModel.DataAnnotations.Schema.Column("NR_AGENCIA")> Public Property NumeroAgencia As String
        <System.ComponentModel.DataAnnotations.Schema.Column("NR_AGENCIA_DV")> Public Property NumeroAgenciaDV As String
    End Class

End Namespace

Namespace TalneTix.Dominio.Entidades

    ''' <summary>A line of an imported bank statement (TBL_FINANCEIRO_EXTRATO_BANCARIO).</summary>
    Public Class FinanceiroExtratoBancario
        Public Property cdEmpresa As Integer
        Public Property cdFilial As Integer
        Public Property cdContaCorrente As Integer
        Public Property nrDocumento As String
        Public Property nrIdentificador As String
        Public Property vlLancamento As Decimal
        Public Property dsNaturezaOperacao As String
        Public Property dsObs As String
        Public Property cdUsuario As Integer
        Public Property cdUsuarioat As Integer
        Public Property dtCadastro As Date
        Public Property dtAtualizacao As Date
        Public Property dsBancaria As String
        Public Property xLancamentoConciliado As Boolean
    End Class

End Namespace

Namespace TalneTix.Entities.Exportacoes.Prosoft.Enums

    ''' <summary>The origins of the accounting entries exported in the fixed layout; combined as flags.</summary>
    <Flags()>
    Public Enum OrigemLancamentoContabil
        Manual = 2
        Vendas = 8
        Compras = 32
        Bancario = 128
        SPEDFiscal = 512
        EntradasNFSe = 2048
        FluxoDeCaixa = 8192
        RecuperaCheques = 32768
        Viagens = 131072
        Folha = 524288
    End Enum

End Namespace
