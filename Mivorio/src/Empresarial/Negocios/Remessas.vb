Namespace Mivorio.Empresarial.Negocios.Exportacoes.Remessas

    ''' <summary>Check digits of the bank slips (FEBRABAN rules).</summary>
    Friend Module DigitosVerificadores

        ''' <summary>
        ''' Modulo 10: digits weighted 2, 1, 2… from the right, products above 9 reduced by 9; the
        ''' digit completes the sum to a multiple of 10.
        ''' </summary>
        Friend Function Modulo10(ByVal campo As String) As String
            Dim soma = 0
            Dim peso = 2
            For i As Integer = campo.Length - 1 To 0 Step -1
                Dim parcial = (AscW(campo(i)) - AscW("0"c)) * peso
                soma += If(parcial > 9, parcial - 9, parcial)
                peso = If(peso = 2, 1, 2)
            Next
            Return ((10 - soma Mod 10) Mod 10).ToString()
        End Function

        ''' <summary>
        ''' Modulo 11: digits weighted from the right by the cycle 2…9 (2…7 when pesos is 7); the
        ''' digit is 11 minus the remainder, 0 when that gives 10 or 11.
        ''' </summary>
        Friend Function Modulo11(ByVal campo As String, Optional ByVal pesos As Integer = 9) As String
            Dim soma = 0
            Dim peso = 2
            For i As Integer = campo.Length - 1 To 0 Step -1
                soma += (AscW(campo(i)) - AscW("0"c)) * peso
                peso = If(peso >= If(pesos = 7, 7, 9), 2, peso + 1)
            Next
            Dim digito = 11 - soma Mod 11
            Return If(digito >= 10, 0, digito).ToString()
        End Function

    End Module

    ''' <summary>The Banco Inter collection slips and remittances.</summary>
    Public NotInheritable Class GeracaoRemessaInterServico

        Private Sub New()
        End Sub

        ''' <summary>The modulo 10 digit of field 2 of the typeable line.</summary>
        Public Shared Function GerarDVModulo2(ByVal campo As String) As String
            Return Modulo10(campo)
        End Function

        ''' <summary>The modulo 11 digit of the "nosso número" (weights 2…9, or 2…7 when pesos is 7).</summary>
        Public Shared Function GerarDVModulo11(ByVal campo As String, ByVal pesos As Integer) As String
            Return Modulo11(campo, pesos)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Exportacoes.Remessas.Uniprime

    ''' <summary>The Uniprime collection slips and remittances.</summary>
    Public NotInheritable Class GeracaoRemessaUniprimeServico

        Private Sub New()
        End Sub

        ''' <summary>The modulo 11 digit of the "nosso número" (weights 2…7).</summary>
        Public Shared Function GerarDv(ByVal campo As String) As String
            Return Modulo11(campo, 7)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Exportacoes.Remessas.JPMORGAN

    ''' <summary>The JPMorgan collection slips and remittances.</summary>
    Public NotInheritable Class GeracaoRemessaJPMorganServico

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Modulo 10 check digit of a field of the typeable line: digits weighted 2, 1, 2… from the
        ''' right, products above 9 reduced by 9; the digit completes the sum to a multiple of 10.
        ''' </summary>
        Public Shared Function GerarDVModulo10(ByVal campo As String) As String
            Return Modulo10(campo)
        End Function

        ''' <summary>The modulo 11 digit of the "nosso número" (weights 2…9).</summary>
        Public Shared Function GerarDVModulo11(ByVal campo As String) As String
            Return Modulo11(campo)
        End Function

    End Class

End Namespace
