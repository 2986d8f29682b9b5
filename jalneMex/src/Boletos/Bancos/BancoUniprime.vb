' Produces Uniprime boleto data: Inicializar is the only way to get an instance, and its
' constructor fixes bank 084 and creates the CobrancaBancaria the methods read from.
' ProcessarBoleto stores the nosso número's digit, then the bar code, then the typed line, which
' is derived from the stored bar code. The digit is delegated to the BluCredi cooperative's rule,
' while the bar code and line come from jalneMex.Boleto.
Namespace Boletos.Bancos
Public Class BancoUniprime
    Implements IBanco
    Implements System.ComponentModel.INotifyPropertyChanged


    Public Property DvBanco As String = "" Implements IBanco.DvBanco
    Public Property NomeBanco As String = "" Implements IBanco.NomeBanco
    Public Property NrAssociado As String = "" Implements IBanco.NrAssociado
    Public Property NrBanco As String = "" Implements IBanco.NrBanco
    Public Property NrBancoCorrespondente As String = "" Implements IBanco.NrBancoCorrespondente
    Public Property NrCooperativa As String = "" Implements IBanco.NrCooperativa
    Public Property Boleto As jalneMex.Boletos.Bancos.[Interface].ICobrancaBancaria Implements IBanco.Boleto

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region "Construtores"

    Private Sub New()
        Me.NrBanco = "084"
        Me.DvBanco = "8"
        Me.NomeBanco = "UNIPRIME"

        Me.Boleto = New CobrancaBancaria
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>The bar code's digit: Boleto's Uniprime module 11 (0, 10 and 11 give 1).</summary>
    Public Function CalcularDAC(Valor As String) As Object Implements IBanco.CalcularDAC
        Return jalneMex.Boleto.Modulo_9_Uniprime(Valor)
    End Function

    ''' <summary>
    ''' The nosso número's digit over carteira 09 and the nosso número (11): the same module 11 rule
    ''' as BluCredi's slip, whose "P" the Uniprime bar code and line count as 1.
    ''' </summary>
    Public Function CalcularDVNossoNumero(Valor As String) As Object Implements IBanco.CalcularDVNossoNumero
        ' A new BluCredi instance is created on each call; the value passed is 09 followed by the
        ' 11-digit nosso número, 13 digits in all.
        Return Cooperativa.BluCredi.Inicializar().CalcularDVNossoNumero(Carteira & NossoNumero(Valor))
    End Function

    Public Function CalcularMod10(Valor As String) As String Implements IBanco.CalcularMod10
        Return nMivorio.Tools.Utilidades.Mod10(Valor)
    End Function

    Public Function CalcularMod11(Valor As String) As String Implements IBanco.CalcularMod11
        Return nMivorio.Tools.Utilidades.Mod11(Valor)
    End Function

    ''' <summary>Boleto's Uniprime layout; the free field is agency (4), carteira 09, nosso número (11), account (7) and 0.</summary>
    Public Function FormatarCodigoDeBarras() As String Implements IBanco.FormatarCodigoDeBarras
        ' The free field is 4 + 2 + 11 + 7 + 1 = 25 digits and carries the nosso número without
        ' its digit, so the bar code does not depend on DvNossoNumero.
        Dim CampoLivre As String = nMivorio.Tools.Utilidades.Preencher(Me.Boleto.NrAgencia, 4, False, False) & Carteira & NossoNumero(Me.Boleto.NossoNumero) &
                                   nMivorio.Tools.Utilidades.Preencher(Me.Boleto.ContaCorrente, 7, False, False) & "0"
        Return Regras.Codigo_Barras_Uniprime(Me.NrBanco, "9", Me.Boleto.DataVencimento, Valor(), CampoLivre)
    End Function

    Public Function FormatarLinhaDigitavel() As String Implements IBanco.FormatarLinhaDigitavel
        ' Reads Boleto.CodigoDeBarras, so the result of FormatarCodigoDeBarras must be stored
        ' first; the account is passed here without padding.
        Return Regras.Linha_Digitavel_Uniprime(Me.NrBanco, "9", Me.Boleto.DataVencimento, Valor(), Me.Boleto.CodigoDeBarras, Me.Boleto.ContaCorrente)
    End Function

    ''' <summary>
    ''' Carteira 09 is shared by the digit calculation and the free field, so both always use the
    ''' same value.
    ''' </summary>
    Private Const Carteira As String = "09"
    Private ReadOnly Regras As New jalneMex.Boleto

    ''' <summary>
    ''' Methods that have a parameter named Valor see the parameter rather than this function, so
    ''' only the parameterless methods call it.
    ''' </summary>
    Private Function Valor() As String
        Return nMivorio.Tools.Utilidades.Preencher(Me.Boleto.ValorTitulo, 10, False, False)
    End Function

    ''' <summary>
    ''' Shared and taking its input explicitly, so the digit calculation pads the value it is given
    ''' while the bar code pads the stored nosso número.
    ''' </summary>
    Private Shared Function NossoNumero(Valor As String) As String
        Return nMivorio.Tools.Utilidades.Preencher(Valor, 11, False, False)
    End Function

    Public Shared Function Inicializar() As IBanco
        Return New BancoUniprime
    End Function

    Public Function ObterMotivoOcorrencia(Valor As String) As String Implements IBanco.ObterMotivoOcorrencia

    End Function

    Public Function ObterOcorrencia(Valor As String) As String Implements IBanco.ObterOcorrencia

    End Function

    ''' <summary>The line reads the stored bar code, so the bar code is stored first.</summary>
    Public Sub ProcessarBoleto() Implements IBanco.ProcessarBoleto
        Me.Boleto.DvNossoNumero = CStr(Me.CalcularDVNossoNumero(Me.Boleto.NossoNumero))
        Me.Boleto.CodigoDeBarras = Me.FormatarCodigoDeBarras
        Me.Boleto.LinhaDigitavel = Me.FormatarLinhaDigitavel
    End Sub

#End Region

End Class
End Namespace
