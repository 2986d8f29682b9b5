' Holds one consumption record as plain properties: the produced and consumed material, quantity,
' loss, start and end dates, production order, substitute material, positive and negative
' corrections, owner, correction code, stock type and issue date. Each property only reads or
' writes its backing field, with no checks or derived values.
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial
Imports System.Xml.Serialization

Public Class IntegracaoBlocoKConsumo
    Private _Cod_Material_Produzir As String
    Private _Cod_Material_Consumo As String
    Private _Nr_Quantidade As Double
    Private _Pr_Perda As Double
    Private _Dt_Lacto As Date
    Private _Dt_Lacto_Fim As Date
    Private _Cod_Ordem_Producao As String
    Private _Cod_Material_Substituto As String
    ''' <summary>
    ''' The correction quantities are stored as Decimal, while the base quantity and the loss use
    ''' Double.
    ''' </summary>
    Private _NrQuantidadeCorrecaoPositiva As Decimal
    Private _NrQuantidadeCorrecaoNegativa As Decimal
    Private _CodigoProprietario As Integer
    Private _CodigoCorrecao As Integer
    Private _TipoEstoque As Integer
    Private _DataEmissao As Date

    Public Property DataEmissao() As Date
        Get
            Return _DataEmissao
        End Get
        Set(ByVal value As Date)
            _DataEmissao = value
        End Set
    End Property
    Public Property TipoEstoque() As Integer
        Get
            Return _TipoEstoque
        End Get
        Set(ByVal value As Integer)
            _TipoEstoque = value
        End Set
    End Property

    Public Property CodigoCorrecao As Integer
        Get
            Return _CodigoCorrecao
        End Get
        Set(ByVal Value As Integer)
            _CodigoCorrecao = Value
        End Set
    End Property

    Public Property QuantidadeCorrecaoNegativa As Decimal
        Get
            Return _NrQuantidadeCorrecaoNegativa
        End Get
        Set(ByVal Value As Decimal)
            _NrQuantidadeCorrecaoNegativa = Value
        End Set
    End Property

    Public Property QuantidadeCorrecaoPositiva As Decimal
        Get
            Return _NrQuantidadeCorrecaoPositiva
        End Get
        Set(ByVal Value As Decimal)
            _NrQuantidadeCorrecaoPositiva = Value
        End Set
    End Property
    Public Property CodigoProprietario As Integer
        Get
            Return _CodigoProprietario
        End Get
        Set(ByVal Value As Integer)
            _CodigoProprietario = Value
        End Set
    End Property
    Public Property Cod_Material_Produzir() As String
        Get
            Return _Cod_Material_Produzir
        End Get
        Set(ByVal value As String)
            _Cod_Material_Produzir = value
        End Set
    End Property
    Public Property Cod_Material_Consumo() As String
        Get
            Return _Cod_Material_Consumo
        End Get
        Set(ByVal value As String)
            _Cod_Material_Consumo = value
        End Set
    End Property
    ''' <summary>
    ''' This property is a String over a Double field. A set converts the text to Double using the
    ''' current culture, and a non-numeric value raises InvalidCastException. A get returns the
    ''' number formatted back as text.
    ''' </summary>
    Public Property Nr_Quantidade() As String
        Get
            Return _Nr_Quantidade
        End Get
        Set(ByVal value As String)
            _Nr_Quantidade = value
        End Set
    End Property
    ''' <summary>
    ''' This uses the same String-over-Double conversion as Nr_Quantidade, so "2,5" and "2.5" parse
    ''' differently depending on the current culture.
    ''' </summary>
    Public Property Pr_Perda() As String
        Get
            Return _Pr_Perda
        End Get
        Set(ByVal value As String)
            _Pr_Perda = value
        End Set
    End Property
    Public Property Dt_Lacto() As Date
        Get
            Return _Dt_Lacto
        End Get
        Set(ByVal value As Date)
            _Dt_Lacto = value
        End Set
    End Property
    Public Property Dt_Lacto_Fim() As Date
        Get
            Return _Dt_Lacto_Fim
        End Get
        Set(ByVal value As Date)
            _Dt_Lacto_Fim = value
        End Set
    End Property
    ''' <summary>
    ''' The value is exposed as Integer but stored as a String. It is converted to text on set and
    ''' parsed back to Integer on get.
    ''' </summary>
    Public Property Cod_Ordem_Producao() As Integer
        Get
            Return _Cod_Ordem_Producao
        End Get
        Set(ByVal value As Integer)
            _Cod_Ordem_Producao = value
        End Set
    End Property
    Public Property Cod_Material_Substituto() As String
        Get
            Return _Cod_Material_Substituto
        End Get
        Set(ByVal value As String)
            _Cod_Material_Substituto = value
        End Set
    End Property
End Class
