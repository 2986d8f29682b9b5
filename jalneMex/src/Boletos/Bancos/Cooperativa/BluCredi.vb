' Builds the boleto data for the cooperative configured in the private constructor: a check digit
' for the nosso número, the barcode string and the formatted linha digitável. All three are
' written back into the CobrancaBancaria held in Boleto. Outside code gets instances only through
' the shared Inicializar, which BoletoFactory.ObterBanco calls for bank 756 with cooperative 023.
' ProcessarBoleto runs the steps in a fixed order, because FormatarLinhaDigitavel slices the
' barcode string that FormatarCodigoDeBarras has just stored. Two modulus-11 variants live here:
' CalcularDVNossoNumero weights digits 2 to 7, while CalcularMod11 weights them 2 to 9 and also
' serves as the barcode DAC.
Option Explicit On
Option Infer Off
Imports jalneMex.Boletos.Bancos.Interface
Imports nMivorio.Tools

Namespace Boletos.Bancos.Cooperativa

	Public Class BluCredi : Implements IBanco

		#Region "Atributos"
		Private _Associado As String = ""
#End Region

#Region "Propriedades"

		Public Property NrAssociado As String Implements IBanco.NrAssociado
			Get
				Return Me._Associado
			End Get
			Set
				Me._Associado = Value
			End Set
		End Property


		Private _Cooperativa As String = ""

		Public Property NrCooperativa As String Implements IBanco.NrCooperativa
			Get
				Return Me._Cooperativa
			End Get
			Set
				Me._Cooperativa = Value
			End Set
		End Property


		Private _DvBanco As String = ""

		Public Property DvBanco As String Implements IBanco.DvBanco
			Get
				Return Me._DvBanco
			End Get
			Set
				Me._DvBanco = Value
			End Set
		End Property


		Private _NomeBanco As String = ""

		Public Property NomeBanco As String Implements IBanco.NomeBanco
			Get
				Return Me._NomeBanco
			End Get
			Set
				Me._NomeBanco = Value
			End Set
		End Property


		Private _NrBanco As String = ""

		Public Property NrBanco As String Implements IBanco.NrBanco
			Get
				Return Me._NrBanco
			End Get
			Set
				Me._NrBanco = Value
			End Set
		End Property


		Private _NrBancoCorrespondente As String = ""

		Public Property NrBancoCorrespondente As String Implements IBanco.NrBancoCorrespondente
			Get
				Return Me._NrBancoCorrespondente
			End Get
			Set
				Me._NrBancoCorrespondente = Value
			End Set
		End Property


		''' <summary>
		''' Shared working state: the formatting methods read the charge fields from it, and
		''' ProcessarBoleto writes the computed digit, barcode and line back into it.
		''' </summary>
		Private _Boleto As jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria

		Public Property Boleto As jalneMex.Boletos.Bancos.Interface.ICobrancaBancaria Implements IBanco.Boleto
			Get
				Return Me._Boleto
			End Get
			Set
				Me._Boleto = Value
			End Set
		End Property


		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Construtores"
		''' <summary>
		''' Private, so callers must go through Inicializar. NrBancoCorrespondente feeds the barcode
		''' prefix and NomeBanco the error messages, and each instance gets its own empty
		''' CobrancaBancaria.
		''' </summary>
		Private Sub New()
			Me.NrBanco = "756"
			Me.DvBanco = "8"
			Me.NomeBanco = "BLUCREDI"
			Me.NrBancoCorrespondente = "237"
			Me.Boleto = New CobrancaBancaria
		End Sub
#End Region

#Region "Funções"

		''' <summary>
		''' Barcode general check digit using the weights 2 to 9 rule of CalcularMod11, so
		''' FormatarCodigoDeBarras and FormatarLinhaDigitavel produce the same digit for the same
		''' characters.
		''' </summary>
		Private Function CalcularDAC(Valor As String) As Object Implements IBanco.CalcularDAC
			Return Me.CalcularMod11(Valor)
		End Function

		''' <summary>
		''' Accepts either a complete 13-character base, used as is, or a number of at most 11
		''' characters, which is passed through CompletarCadeiaAEsquerda with '0' and 11 and then
		''' prefixed with "09".
		''' </summary>
		Public Function CalcularDVNossoNumero(NrNossoNumero As String) As Object Implements IBanco.CalcularDVNossoNumero
			Dim Digito As String = ""
			Dim Resultado As Integer = 0
			Dim Peso As Integer = 2
			Dim Multiplicador As Integer = 7

			Dim Base As String = String.Empty

			Dim Mult As Long = 0

			Dim Resto As Integer = 0
			Dim DV As Integer = 0
			Try
				If NrNossoNumero.Length = 13 Then
					Base = NrNossoNumero
				Else

					' Reached only when the length is not 13, so a 12-character input and anything
					' longer than 13 are rejected here.
					If NrNossoNumero.Length > 11 Then
						' This is caught below, shown in a message box and then thrown again to
						' the caller.
						Throw New System.ArgumentException(String.Format("O Nosso Número ultrapassou o tamanho do campo informado pelo Manual do Banco." & vbNewLine &
														   "Tamanho Máximo: {0}" & vbNewLine &
														   "Tamanho do Atual: {1}",
														   "11", NrNossoNumero.Length,
														   "Nosso Número"))

					End If

					Base = "09" & Utilidades.CompletarCadeiaAEsquerda(NrNossoNumero, "0"c, 11)


				End If

				For Loop1 As Integer = (Base.Length - 1) To 0 Step -1
					' A non-digit character makes Integer.Parse throw; that lands in the general
					' Catch and becomes the generic modulus-11 message.
					Dim VL As Long = Integer.Parse(Base(Loop1).ToString())
					Mult = 0
					Mult = VL * Peso
					Resultado = CInt(Resultado + Mult)

					' Weights run 2, 3, ..., 7 from the rightmost digit and then wrap back to 2.
					If Peso = Multiplicador Then
						Peso = 2
					Else
						Peso += 1
					End If
				Next

				' Example: base "0900000000001" sums 1×2 at the right plus 9×7 for the second
				' character, giving 65; 65 mod 11 = 10, so DV = 1.
				Resto = Resultado Mod 11

				If Resto = 0 Then
					Digito = "0"
				Else
					DV = 11 - Resto

					' A remainder of 1 leads here, since 11 - 1 = 10, and yields the letter P
					' instead of a digit.
					If DV = 10 Then
						Digito = "P"
					Else
						' Implicit Integer-to-String conversion, allowed because this file does
						' not turn Option Strict on.
						Digito = DV
					End If
				End If
			Catch AEx As ArgumentException
				' Argument errors are shown in a message box and then rethrown unchanged. Every
				' other failure, including a Nothing input failing on .Length, is replaced by a
				' new Exception that keeps only the bank name.
				MsgBox(AEx.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
				Throw
			Catch ex As Exception
				Throw New Exception("Erro ao Calcular o Módulo de 11 da Cooperativa " & Me.NomeBanco)
			End Try
			Return Digito
		End Function

		Public Function CalcularMod10(Valor As String) As String Implements IBanco.CalcularMod10
			Return Utilidades.Mod10(Valor)

		End Function


		''' <summary>
		''' Weights 2 to 9 from the rightmost digit. DV = 11 - (sum mod 11) lies between 1 and 11,
		''' and the values 1, 10 and 11 all become "1". Example: "123" gives 3×2 + 2×3 + 1×4 = 16;
		''' 16 mod 11 = 5, so the digit is 6.
		''' </summary>
		Public Function CalcularMod11(Valor As String) As String Implements IBanco.CalcularMod11
			Dim Digito As String = ""
			Dim Resultado As Integer = 0
			Dim Peso As Integer = 2
			Dim Multiplicador As Integer = 9

			Try
				For loop1 As Integer = (Valor.Length() - 1) To 0 Step -1
					Resultado += Integer.Parse(Valor(loop1).ToString()) * Peso
					If Peso = Multiplicador Then
						Peso = 2
					Else
						Peso += 1
					End If
				Next

				Dim DV As Integer = (11 - (Resultado Mod 11))
				If DV = 0 Or DV = 1 Or DV > 9 Then
					Digito = "1"
				Else
					Digito = DV.ToString()
				End If

			Catch ex As Exception
				Throw New Exception("Erro ao Calcular o Módulo de 11 da Cooperativa " & Me.NomeBanco)
			End Try

			Return Digito
		End Function


		''' <summary>
		''' Assembles a four-character prefix (NrBancoCorrespondente plus "9"), then the DAC, then
		''' the due-date factor, value, agency, modality "09", nosso número, account and a trailing
		''' "0". The DAC is computed over the prefix plus the fields, then inserted after the
		''' prefix, so it sits at position 5, where FormatarLinhaDigitavel expects it.
		''' </summary>
		Public Function FormatarCodigoDeBarras() As String Implements IBanco.FormatarCodigoDeBarras
			Dim Codigo As String = ""
			Dim Dac As String = ""
			Dim CodigoDeBarras As String = ""

			' These conversions run before the Try, so an empty or unparsable DataVencimento
			' surfaces as the conversion's own exception, not as the wrapped barcode message.
			Dim Vencimento As String = Utilidades.FatorVencimento(CType(Me.Boleto.DataVencimento, Date)).ToString
			Dim Valor As String = Utilidades.Preencher(Me.Boleto.ValorTitulo, 10, False, False)
			Dim Agencia As String = Utilidades.Preencher(Me.Boleto.NrAgencia, 4, False, False)
			Dim Modalidade As String = "09"
			' Val keeps only the leading numeric part. Format pads to 11 digits but does not cut
			' longer numbers, which would push every later field out of position.
			Dim NossoNumero As String = Format(Val(Me.Boleto.NossoNumero), "00000000000")
			Dim ContaCorrente As String = Utilidades.Preencher(Me.Boleto.ContaCorrente, 7, False, False)

			Dim CodigoBarras As String = ""

			Try
				Codigo = CStr(Me.NrBancoCorrespondente) & "9"
				CodigoDeBarras = Vencimento
				CodigoDeBarras &= Valor
				CodigoDeBarras &= Agencia
				CodigoDeBarras &= Modalidade
				CodigoDeBarras &= NossoNumero
				CodigoDeBarras &= ContaCorrente
				CodigoDeBarras &= "0"


				CodigoBarras = Codigo & CodigoDeBarras

				Dac = CalcularDAC(CodigoBarras)
			Catch ex As Exception
				' Only failures of the concatenation and DAC step are wrapped here, and the
				' original exception is dropped.
				Throw New Exception("Erro ao formatar o Código de Barras.")
			End Try

			Return Codigo & Dac & CodigoDeBarras
		End Function


		''' <summary>
		''' Needs Boleto.CodigoDeBarras to hold at least 44 characters. Field one is characters 1-4
		''' and 20-24 plus a Mod10 digit (10 characters). Fields two and three are characters 25-34
		''' and 35-44, each plus a Mod10 digit (11 each). Then come the recomputed DAC and
		''' characters 6-19 (14), for 47 in all, matching the 47 '#' positions of the mask.
		''' </summary>
		Public Function FormatarLinhaDigitavel() As String Implements IBanco.FormatarLinhaDigitavel
			Dim LinhaDigitavel As String = ""
			Dim Temp As String = ""
			Dim Dac As String = ""
			Dim DacGlobal As String = ""
			Dim Campo3 As String = ""
			Dim Campo4 As String = ""
			Dim Campo5 As String = ""
			Dim Campo6 As String = ""
			Dim Dv As Integer = 0
			Dim Agencia As String = ""

			Try
				' Substring takes zero-based starts, so each 1-based position is written as N - 1;
				' this takes characters 6-19.
				Campo6 =CStr(Me.Boleto.CodigoDeBarras).Substring(6 - 1, 14).ToString()
				Dv = Convert.ToInt32(CStr(Me.Boleto.CodigoDeBarras).Substring(5 - 1, 1))

				Temp = Me.Boleto.CodigoDeBarras.Substring(1 - 1, 3) & Me.Boleto.CodigoDeBarras.Substring(4 - 1, 1) & Me.Boleto.CodigoDeBarras.Substring(20 - 1, 5)
				Dac = Me.CalcularMod10(Temp)
				Temp.Substring(1 - 1, 5)
				Campo3 = Temp.Substring(1 - 1, 5) & Temp.Substring(6 - 1, 4) & Dac.ToString().Trim()

				Temp = Me.Boleto.CodigoDeBarras.Substring(25 - 1, 10)
				Dac = Me.CalcularMod10(Temp)
				Campo4 = Temp.Substring(1 - 1, 5) & Temp.Substring(6 - 1, 5) & Dac.ToString().Trim()

				Temp = Me.Boleto.CodigoDeBarras.Substring(35 - 1, 10)
				Dac = Me.CalcularMod10(Temp)
				Campo5 = Temp.Substring(1 - 1, 5) & Temp.Substring(6 - 1, 5) & Dac.ToString().Trim()

				' The barcode is rebuilt without its fifth character and passed through
				' CalcularDAC again, rather than read from position 5.
				DacGlobal = Me.CalcularDAC(Me.Boleto.CodigoDeBarras.Substring(1 - 1, 4) & Me.Boleto.CodigoDeBarras.Substring(6 - 1, 39))
				LinhaDigitavel = Convert.ToString(Convert.ToString(Convert.ToString(Convert.ToString(Campo3) & Campo4) & Campo5) & DacGlobal) & Campo6

				LinhaDigitavel = LinhaDigitavel.SetMascara("#####.##### #####.###### #####.###### # ##############")
			Catch ex As Exception
				' Any slicing error from a short or empty barcode is replaced by this message.
				Throw New Exception("Erro ao formatar o Código de Barras. ")
			End Try

			Return LinhaDigitavel
		End Function

#End Region
		Public Shared Function Inicializar() As IBanco
			Return New BluCredi
		End Function

		''' <summary>
		''' Both occurrence lookups in this class return an empty string for every input.
		''' </summary>
		Public Function ObterMotivoOcorrencia(Valor As String) As String Implements IBanco.ObterMotivoOcorrencia
			Return ""
		End Function

		Public Function ObterOcorrencia(Valor As String) As String Implements IBanco.ObterOcorrencia
			Return ""
		End Function

		''' <summary>
		''' Order matters: the nosso número check runs first and can stop processing with a message
		''' box, and the linha digitável is cut from the barcode stored just before it.
		''' </summary>
		Public Sub ProcessarBoleto() Implements IBanco.ProcessarBoleto
			Me.Boleto.DvNossoNumero = Me.CalcularDVNossoNumero(Me.Boleto.NossoNumero)
			Me.Boleto.CodigoDeBarras = Me.FormatarCodigoDeBarras
			Me.Boleto.LinhaDigitavel = Me.FormatarLinhaDigitavel
		End Sub

	End Class

End Namespace
