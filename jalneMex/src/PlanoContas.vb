''' <summary>
''' Chooses which account code applies, from several stored codes. CodigoConta returns the
''' tributario code if it is positive, else the vinculada code if positive, else the empresarial
''' code. The Funcionario and Cliente getters return their own stored value only when the tributario
''' code is positive, and otherwise fall back the same way. For example, tributario 0, vinculada 45,
''' empresarial 10 and cliente 7 make both CodigoConta and CodigoContaTributarioCliente return 45.
''' The Integer properties sit over Long fields, and PossuiContaVinculada is True only for a
''' positive vinculada code.
''' </summary>
Public Class PlanoContas
    Public ReadOnly Property CodigoConta() As Long
        Get
            If _codigoContaTributario > 0 Then
                Return _codigoContaTributario
            ElseIf _codigoContaVinculada > 0 Then
                Return _codigoContaVinculada
            Else
                Return _codigoContaEmpresarial
            End If
        End Get
    End Property

    Public Property CodigoContaTributarioFuncionario() As Long
        Get
            If _codigoContaTributario > 0 Then
                Return _codigoContaTributarioFuncionario
            ElseIf _codigoContaVinculada > 0 Then
                Return _codigoContaVinculada
            Else
                Return _codigoContaEmpresarial
            End If
        End Get
        Set(ByVal value As Long)
            _codigoContaTributarioFuncionario = value
        End Set
    End Property

    Public Property CodigoContaTributarioCliente() As Long
        Get
            If _codigoContaTributario > 0 Then
                Return _codigoContaTributarioCliente
            ElseIf _codigoContaVinculada > 0 Then
                Return _codigoContaVinculada
            Else
                Return _codigoContaEmpresarial
            End If
        End Get
        Set(ByVal value As Long)
            _codigoContaTributarioCliente = value
        End Set
    End Property

    Public Property CodigoContaEmpresarial() As Integer
        Get
            Return _codigoContaEmpresarial
        End Get
        Set(ByVal value As Integer)
            _codigoContaEmpresarial = value
        End Set
    End Property

    Public Property CodigoContaTributario() As Integer
        Get
            Return _codigoContaTributario
        End Get
        Set(ByVal value As Integer)
            _codigoContaTributario = value
        End Set
    End Property

    Public Property CodigoContaVinculada() As Integer
        Get
            Return _codigoContaVinculada
        End Get
        Set(ByVal value As Integer)
            _codigoContaVinculada = value
        End Set
    End Property

    Private _codigoContaEmpresarial As Long = 0
    Private _codigoContaTributario As Long = 0
    Private _codigoContaTributarioCliente As Long = 0
    Private _codigoContaTributarioFuncionario As Long = 0
    Private _codigoContaVinculada As Long = 0

    Public Function PossuiContaVinculada() As Boolean
        Return _codigoContaVinculada > 0
    End Function

End Class
