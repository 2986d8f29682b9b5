' Maps a bank number, and for bank 756 a cooperative number, to the IBanco implementation that
' builds boletos. It also defines CobrancaBancaria, the data holder those implementations read and
' fill. Both numbers pass through ValidarDados, which turns Nothing, non-numeric or blank input
' into an empty string. A bad bank number is therefore rejected, and a bad or missing cooperative
' number selects the default 756 implementation. Only bank codes 756 and 084 yield an object;
' every other code is refused with an exception naming the formatted number.
Option Explicit On
Option Infer Off
Option Strict On
Imports jalneMex.Boletos.Bancos.Interface
Imports nMivorio.Tools

Namespace Boletos
	Public Class BoletoFactory

		''' <summary>
		''' Returns "" for Nothing, non-numeric or blank input, and also if Preencher throws.
		''' Otherwise it returns the value passed through Preencher with width 3, which must match
		''' the three-character Case labels in ObterBanco.
		''' </summary>
		Private Shared Function ValidarDados(Objeto As Object) As String
			Dim Resultado As String = ""

			Try

				If Not IsNothing(Objeto) AndAlso IsNumeric(Objeto) AndAlso Not String.IsNullOrEmpty(Objeto.ToString()) AndAlso Not String.IsNullOrWhiteSpace(Objeto.ToString()) Then

					Resultado = Utilidades.Preencher(Objeto, 3, False, False)

				End If

				Return Resultado

			Catch ex As Exception
				Return Resultado
			End Try
		End Function

		''' <summary>
		''' Each branch either assigns Banco or throws, so a normal return carries whatever
		''' Inicializar produced. Under 756 the cooperative decides: "023" gives BluCredi, and
		''' anything else, including an omitted NrCooperativa, gives BancoSicoob.
		''' </summary>
		Public Shared Function ObterBanco(NrBanco As Object, Optional NrCooperativa As Object = Nothing) As IBanco

			Dim NrBancoFormatado As String = ValidarDados(NrBanco)
			Dim NrCooperativaFormatado As String = ValidarDados(NrCooperativa)

			Dim Banco As IBanco = Nothing

			Try
				Select Case NrBancoFormatado
					Case "001" 'BANCO DO BRASIL S.A
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")

					Case "004"
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")

					Case "237"
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")

					Case "341"
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")

					Case "756"

						Select Case NrCooperativaFormatado
							Case "023" ' COOP. DE CRÉDITO LTDA - BLUCREDI
								Banco = Bancos.Cooperativa.BluCredi.Inicializar

							Case Else
								Banco = Bancos.BancoSicoob.Inicializar
						End Select

					Case "070"
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")

					Case "084"
						Banco = Bancos.BancoUniprime.Inicializar

					Case Else
						Throw New System.ArgumentException("O Banco " & NrBancoFormatado & " não está disponível para utilização.")
				End Select
			Catch ex As Exception
				Dim st As New Diagnostics.StackTrace(CBool(True))
				Dim st2 As New Diagnostics.StackTrace
				' Rethrows as a plain Exception with the same message and the original's inner
				' exception. Callers therefore cannot catch ArgumentException by type, and the
				' original stack trace is not carried.
				Throw New System.Exception(ex.Message, ex.InnerException)
			End Try

			Return Banco
		End Function


	End Class

	''' <summary>
	''' Data holder passed between the caller and an IBanco: the caller fills the charge fields, and
	''' BluCredi.ProcessarBoleto fills DvNossoNumero, CodigoDeBarras and LinhaDigitavel.
	''' </summary>
	Public Class CobrancaBancaria : Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria

		Private _CodigoDeBarras As String = ""

		Public Property CodigoDeBarras As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.CodigoDeBarras
			Get
				Return Me._CodigoDeBarras
			End Get
			Set
				Me._CodigoDeBarras = Value
			End Set
		End Property

		Private _ContaCorrente As String = ""
		Public Property ContaCorrente As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.ContaCorrente
			Get
				Return Me._ContaCorrente
			End Get
			Set
				Me._ContaCorrente = Value
			End Set
		End Property

		''' <summary>
		''' Kept as a string; BluCredi converts it with CType to Date, so it must parse under the
		''' current culture.
		''' </summary>
		Private _DataVencimento As String = ""

		Public Property DataVencimento As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.DataVencimento
			Get
				Return Me._DataVencimento
			End Get
			Set
				Me._DataVencimento = Value
			End Set
		End Property

		Private _DvAgencia As String = ""
		Public Property DvAgencia As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.DvAgencia
			Get
				Return Me._DvAgencia
			End Get
			Set
				Me._DvAgencia = Value
			End Set
		End Property

		Private _DvContaCorrente As String = ""
		Public Property DvContaCorrente As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.DvContaCorrente
			Get
				Return Me._DvContaCorrente
			End Get
			Set
				Me._DvContaCorrente = Value
			End Set
		End Property

		Private _DvNossoNumero As String = ""
		Public Property DvNossoNumero As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.DvNossoNumero
			Get
				Return Me._DvNossoNumero
			End Get
			Set
				Me._DvNossoNumero = Value
			End Set
		End Property

		Private _LinhaDigitavel As String = ""
		Public Property LinhaDigitavel As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.LinhaDigitavel
			Get
				Return Me._LinhaDigitavel
			End Get
			Set
				Me._LinhaDigitavel = Value
			End Set
		End Property

		''' <summary>
		''' Stays Nothing until the caller sets it. With Nothing, BluCredi's nosso número check
		''' fails on .Length and ends in its generic modulus-11 exception.
		''' </summary>
		Private _NossoNumero As String
		Public Property NossoNumero As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.NossoNumero
			Get
				Return Me._NossoNumero
			End Get
			Set
				Me._NossoNumero = Value
			End Set
		End Property


		Private _NrAgencia As String
		Public Property NrAgencia As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.NrAgencia
			Get
				Return Me._NrAgencia
			End Get
			Set
				Me._NrAgencia = Value
			End Set
		End Property

		Private _NrConvenio As String = ""
		Public Property NrConvenio As String Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.NrConvenio
			Get
				Return Me._NrConvenio
			End Get
			Set
				Me._NrConvenio = Value
			End Set
		End Property


		''' <summary>
		''' BluCredi passes this to Preencher for a 10-character barcode field.
		''' </summary>
		Private _ValorTitulo As Decimal = 0D
		Public Property ValorTitulo As Decimal Implements jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria.ValorTitulo
			Get
				Return Me._ValorTitulo
			End Get
			Set
				Me._ValorTitulo = Value
			End Set
		End Property


		''' <summary>
		''' Resets the string fields to empty and the value to zero, repeating the field
		''' initialisers; NossoNumero and NrAgencia are not touched and keep Nothing.
		''' </summary>
		Public Sub New()
			Me.CodigoDeBarras = ""
			Me.ContaCorrente = ""
			Me.DataVencimento = ""
			Me.DvAgencia = ""
			Me.DvContaCorrente = ""
			Me.DvNossoNumero = ""
			Me.LinhaDigitavel = ""
			Me.NrConvenio = ""
			Me.ValorTitulo = 0D
		End Sub
	End Class
End Namespace
