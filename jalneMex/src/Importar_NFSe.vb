''' <summary>
''' Groups the types for an imported service invoice: an exception wrapper and an nNFe record
''' holding the invoice XML plus identification, service, provider and taker sections.
''' </summary>
Public Class Importar_NFSe

    Public Class Excessao
        Inherits System.Exception
        Dim _minhaException As Exception

        Sub New(mensagem As String, ex As Exception)
            ' Passes the cause to the base class, so it is also available as InnerException.
            MyBase.New(mensagem, ex)
            _minhaException = ex
        End Sub
        Public Function getMinhaException() As System.Exception
            Return _minhaException
        End Function
    End Class

    Public Class nNFe

        Private _cNumeroLote As String

        Public Property xmlNFe As XDocument

        ''' <summary>
        ''' The initializers create the four sections along with the record, so a new nNFe starts
        ''' with none of them set to Nothing.
        ''' </summary>
        Public Property Identificacao As New nIdentificacao
        Public Property Servico As New nServico
        Public Property Prestador As New nPrestador
        Public Property Tomador As New nTomador

        Public Sub New()

            MyBase.New()

        End Sub

    End Class
    Public Class nIdentificacao

        Sub New()

        End Sub

    End Class
    Public Class nServico

        Sub New()

        End Sub

    End Class
    Public Class nPrestador

        Sub New()

        End Sub

    End Class
    Public Class nTomador

        Sub New()

        End Sub

    End Class

End Class
