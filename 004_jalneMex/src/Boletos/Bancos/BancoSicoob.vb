Namespace Boletos.Bancos
''' <summary>
''' Describes the Sicoob cooperative bank, number 756 with check digit 8. Instances come only from
''' Inicializar, since the constructor is private.
''' </summary>
Public Class BancoSicoob
    Implements IBanco
    Implements System.ComponentModel.INotifyPropertyChanged


    Public Property DvBanco As String = "" Implements IBanco.DvBanco
    Public Property NomeBanco As String = "" Implements IBanco.NomeBanco
    ''' <summary>
    ''' The constructor leaves NrAssociado, NrBancoCorrespondente and NrCooperativa empty, so
    ''' callers must set them.
    ''' </summary>
    Public Property NrAssociado As String = "" Implements IBanco.NrAssociado
    Public Property NrBanco As String = "" Implements IBanco.NrBanco
    Public Property NrBancoCorrespondente As String = "" Implements IBanco.NrBancoCorrespondente
    Public Property NrCooperativa As String = "" Implements IBanco.NrCooperativa
    Public Property Boleto As jalneMex.Boletos.Bancos.[Interface].ICobrancaBancaria Implements IBanco.Boleto

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Construtores"

    Private Sub New()
        Me.NrBanco = "756"
        Me.DvBanco = "8"
        Me.NomeBanco = "SICOOB"

        ' Each instance starts with its own new CobrancaBancaria.
        Me.Boleto = New CobrancaBancaria
    End Sub

#End Region

#Region "Métodos"

    Public Function CalcularDAC(Valor As String) As Object Implements IBanco.CalcularDAC

    End Function

    Public Function CalcularDVNossoNumero(Valor As String) As Object Implements IBanco.CalcularDVNossoNumero

    End Function

    ''' <summary>
    ''' Mod10 and Mod11 delegate to the shared utilities, the same ones BancoUniprime uses.
    ''' </summary>
    Public Function CalcularMod10(Valor As String) As String Implements IBanco.CalcularMod10
        Return nMivorio.Tools.Utilidades.Mod10(Valor)
    End Function

    Public Function CalcularMod11(Valor As String) As String Implements IBanco.CalcularMod11
        Return nMivorio.Tools.Utilidades.Mod11(Valor)
    End Function

    Public Function FormatarCodigoDeBarras() As String Implements IBanco.FormatarCodigoDeBarras

    End Function

    Public Function FormatarLinhaDigitavel() As String Implements IBanco.FormatarLinhaDigitavel

    End Function

    Public Shared Function Inicializar() As IBanco
        Return New BancoSicoob
    End Function

    Public Function ObterMotivoOcorrencia(Valor As String) As String Implements IBanco.ObterMotivoOcorrencia

    End Function

    Public Function ObterOcorrencia(Valor As String) As String Implements IBanco.ObterOcorrencia

    End Function

    Public Sub ProcessarBoleto() Implements IBanco.ProcessarBoleto

    End Sub

#End Region


End Class
End Namespace
