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

    ''' <summary>The bar code's digit: Boleto's Sicoob module 11 (0, 10 and 11 give 1).</summary>
    Public Function CalcularDAC(Valor As String) As Object Implements IBanco.CalcularDAC
        Return Regras.CN_DV(Valor, Me.NrBanco, True, 9)
    End Function

    ''' <summary>
    ''' The nosso número's digit: cooperative (4), client code (10) and nosso número (7) weighted
    ''' 3, 1, 9, 7 from the left; remainders 0 and 1 give 0, the others 11 minus the remainder.
    ''' The client code is the agreement's account.
    ''' </summary>
    Public Function CalcularDVNossoNumero(Valor As String) As Object Implements IBanco.CalcularDVNossoNumero
        Dim Sequencia As String = Agencia() & nMivorio.Tools.Utilidades.Preencher(Me.Boleto.ContaCorrente, 10, False, False) & nMivorio.Tools.Utilidades.Preencher(Valor, 7, False, False)
        Dim Pesos As Integer() = {3, 1, 9, 7}
        Dim Soma As Integer = 0
        For i As Integer = 0 To Sequencia.Length - 1
            Soma += CInt(Sequencia.Substring(i, 1)) * Pesos(i Mod 4)
        Next
        Dim Resto As Integer = Soma Mod 11
        Return If(Resto <= 1, 0, 11 - Resto).ToString()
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

    ''' <summary>
    ''' Boleto's Sicoob layout: carteira 9, cooperative (4), modalidade 01 and client code (7),
    ''' nosso número with its digit (8) and installment 001.
    ''' </summary>
    Public Function FormatarCodigoDeBarras() As String Implements IBanco.FormatarCodigoDeBarras
        Return Regras.Codigo_Barras_Sicoob_Novo(Me.NrBanco, "9", Me.Boleto.DataVencimento, Valor(), "9", Agencia(), "1", NossoNumero(), Contrato())
    End Function

    Public Function FormatarLinhaDigitavel() As String Implements IBanco.FormatarLinhaDigitavel
        Return Regras.Linha_Digitavel_Sicoob_Novo(Me.NrBanco, "9", Me.Boleto.DataVencimento, Valor(), "9", Agencia(), Me.Boleto.CodigoDeBarras, NossoNumero(), Contrato(), "1")
    End Function

    Private ReadOnly Regras As New jalneMex.Boleto

    Private Function Agencia() As String
        Return nMivorio.Tools.Utilidades.Preencher(Me.Boleto.NrAgencia, 4, False, False)
    End Function

    Private Function Valor() As String
        Return nMivorio.Tools.Utilidades.Preencher(Me.Boleto.ValorTitulo, 10, False, False)
    End Function

    ' Modalidade 01 and the client code.
    Private Function Contrato() As String
        Return "01" & nMivorio.Tools.Utilidades.Preencher(Me.Boleto.ContaCorrente, 7, False, False)
    End Function

    ' The nosso número, its digit and the first two digits of installment 001.
    Private Function NossoNumero() As String
        Return nMivorio.Tools.Utilidades.Preencher(Me.Boleto.NossoNumero, 7, False, False) & Me.Boleto.DvNossoNumero & "00"
    End Function

    Public Shared Function Inicializar() As IBanco
        Return New BancoSicoob
    End Function

    Public Function ObterMotivoOcorrencia(Valor As String) As String Implements IBanco.ObterMotivoOcorrencia

    End Function

    Public Function ObterOcorrencia(Valor As String) As String Implements IBanco.ObterOcorrencia

    End Function

    ''' <summary>The line reads the bar code's digit, so the bar code is stored first.</summary>
    Public Sub ProcessarBoleto() Implements IBanco.ProcessarBoleto
        Me.Boleto.DvNossoNumero = CStr(Me.CalcularDVNossoNumero(Me.Boleto.NossoNumero))
        Me.Boleto.CodigoDeBarras = Me.FormatarCodigoDeBarras
        Me.Boleto.LinhaDigitavel = Me.FormatarLinhaDigitavel
    End Sub

#End Region


End Class
End Namespace
