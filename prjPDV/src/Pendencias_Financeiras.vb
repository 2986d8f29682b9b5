' Carries one pending financial entry plus free-text Filtro, Tabela, Campo and
' Dias_Liberar_Credito values. The entry itself is an entity, a document, an installment number, a
' due date, an amount, an origin and an X_Grupo flag. Each of the three filling constructors sets
' a different subset and leaves the rest at Nothing, 0 or False. Only the CodEntidade setter does
' more than store its value.
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.VisualBasic.Strings

Public Class Pendencias_Financeiras

    Private _CodEntidade As String
    Private _Entidade As String
    Private _Documento As String
    Private _Parcela As Integer
    Private _Vencimento As Date
    Private _Valor As Decimal
    Private _Filtro As String
    Private _Tabela As String
    Private _Dias_Liberar_Credito As String
    Private _Campo As String
    Private _Origem As String
    Private _X_Grupo As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Overload resolution tells this constructor from the next by its second parameter: an Integer
    ''' installment here, a String document there. This one sets Origem but no entity.
    ''' </summary>
    Public Sub New(_pDocumento As String, _pParcela As Integer, _pVencimento As Date, _pValor As Decimal, _pOrigem As String, _pX_Grupo As Boolean)
        _Documento = _pDocumento
        _Parcela = _pParcela
        _Vencimento = _pVencimento
        _Valor = _pValor
        _Origem = _pOrigem
        _X_Grupo = _pX_Grupo
    End Sub
    ''' <summary>
    ''' Sets the entity name but leaves CodEntidade and Origem as Nothing.
    ''' </summary>
    Public Sub New(_pEntidade As String, _pDocumento As String, _pParcela As Integer, _pVencimento As Date, _pValor As Decimal, _pX_Grupo As Boolean)
        _Entidade = _pEntidade
        _Documento = _pDocumento
        _Parcela = _pParcela
        _Vencimento = _pVencimento
        _Valor = _pValor
        _X_Grupo = _pX_Grupo
    End Sub
    ''' <summary>
    ''' Assigns _CodEntidade directly, so a non-numeric code passed here is kept, unlike through the
    ''' property setter.
    ''' </summary>
    Public Sub New(_pCodEntidade As String, _pEntidade As String, _pDocumento As String, _pParcela As Integer, _pVencimento As Date, _pValor As Decimal, _pOrigem As String, _pX_Grupo As Boolean)
        _CodEntidade = _pCodEntidade
        _Entidade = _pEntidade
        _Documento = _pDocumento
        _Parcela = _pParcela
        _Vencimento = _pVencimento
        _Valor = _pValor
        _Origem = _pOrigem
        _X_Grupo = _pX_Grupo
    End Sub
    Public Property Entidade As String
        Get
            Return _Entidade
        End Get
        Set(value As String)
            _Entidade = value
        End Set
    End Property
    Public Property CodEntidade As String
        Get
            Return _CodEntidade
        End Get
        Set(value As String)
            ' A numeric string such as "12" is kept as given. Anything else, including Nothing or
            ' "", becomes "0", the Integer 0 converted to text because the field is a String.
            If IsNumeric(value) Then
                _CodEntidade = value
            Else
                _CodEntidade = 0
            End If
        End Set
    End Property
    Public Property Documento As String
        Get
            Return _Documento
        End Get
        Set(value As String)
            _Documento = value
        End Set
    End Property
    Public Property Parcela As Integer
        Get
            Return _Parcela
        End Get
        Set(value As Integer)
            _Parcela = value
        End Set
    End Property
    Public Property Vencimento As Date
        Get
            Return _Vencimento
        End Get
        Set(value As Date)
            _Vencimento = value
        End Set
    End Property
    Public Property Valor As Decimal
        Get
            Return _Valor
        End Get
        Set(value As Decimal)
            _Valor = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text with no numeric check, unlike CodEntidade.
    ''' </summary>
    Public Property Dias_Liberar_Credito As String
        Get
            Return _Dias_Liberar_Credito
        End Get
        Set(value As String)
            _Dias_Liberar_Credito = value
        End Set
    End Property
    Public Property Campo As String
        Get
            Return _Campo
        End Get
        Set(value As String)
            _Campo = value
        End Set
    End Property
    Public Property Origem As String
        Get
            Return _Origem
        End Get
        Set(value As String)
            _Origem = value
        End Set
    End Property
    Public Property Filtro As String
        Get
            Return _Filtro
        End Get
        Set(value As String)
            _Filtro = value
        End Set
    End Property
    Public Property Tabela As String
        Get
            Return _Tabela
        End Get
        Set(value As String)
            _Tabela = value
        End Set
    End Property
    ''' <summary>
    ''' Left False by the parameterless constructor; every other constructor sets it.
    ''' </summary>
    Public Property X_Grupo As Boolean
        Get
            Return _X_Grupo
        End Get
        Set(value As Boolean)
            _X_Grupo = value
        End Set
    End Property
End Class
