Namespace Mivorio.Empresarial.Utilitarios.Enums.Faturamento

    ''' <summary>The status of a sale or quote (CD_STATUS): 2 finished, 4 cancelled.</summary>
    Public Enum EStatusLancamento
        Aberto = 1
        Finalizado = 2
        Baixado = 3
        Cancelado = 4
        PAGAMENTODADO = 5
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Negocios.ValidationManager

    ''' <summary>What Habilita_Campo does with a form's fields: 1 opens them, 2 locks them.</summary>
    Public Enum TpStatus
        Habilita = 1
        Desabilita = 2
    End Enum

    ''' <summary>The part of the server's date/time Busca_DataHora_Servidor returns (1 the date only).</summary>
    Public Enum TpBusca
        Resumida = 1
        Hora = 2
        HoraCompleta = 3
        DataHora = 4
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Bibliotecas.Enumeradores.Padrao

    ''' <summary>How a screen's fields are left: Incluir opens them (1), Leitura locks them (2).</summary>
    Public Enum ModoCampos
        Incluir = 1
        Leitura = 2
    End Enum

End Namespace

Namespace Mivorio.Empresaria.DBO

    ''' <summary>Constants the screens compare values with.</summary>
    Public NotInheritable Class TiposDadosVariaveis
        Public Const c_Zero As Integer = 0

        Private Sub New()
        End Sub
    End Class

End Namespace

Namespace Mivorio.Empresarial.Utilitarios

    Public Module UtilitarioData

        ''' <summary>The date in the universal yyyyMMdd form every SQL server reads the same way.</summary>
        Public Function FormatarDataUniversal(ByVal data As String) As String
            Return CDate(data).ToString("yyyyMMdd")
        End Function

    End Module

End Namespace
