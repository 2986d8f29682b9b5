Imports System.Runtime.CompilerServices

''' <summary>
''' Text helpers the module's files call as methods of String.
''' </summary>
Public Module Extensoes

    ''' <summary>
    ''' Writes the characters of the text, in order, into the '#' places of the mask and keeps the
    ''' mask's other characters: "12345" with "##.###" gives "12.345". The result ends where the
    ''' text runs out.
    ''' </summary>
    <Extension()>
    Public Function SetMascara(ByVal Texto As String, ByVal Mascara As String) As String
        Dim Resultado As New System.Text.StringBuilder
        Dim Posicao As Integer = 0
        For Each Caractere As Char In Mascara
            If Posicao >= Texto.Length Then Exit For
            If Caractere = "#"c Then
                Resultado.Append(Texto(Posicao))
                Posicao += 1
            Else
                Resultado.Append(Caractere)
            End If
        Next
        Return Resultado.ToString()
    End Function

End Module
