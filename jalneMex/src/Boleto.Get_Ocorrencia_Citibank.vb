' Turns a numeric Citibank boleto occurrence code into its Portuguese description, using the code
' directly as an index into a fixed table of 100 entries.
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Compartilhado

Partial Public Class Boleto


#Region "Boleto do citibank"

    Function Get_Ocorrencia_Citibank(Nr_Posicao As Long) As String
        Try

            ' The index of each entry is the occurrence code, so codes 0 to 99 are covered. For
            ' example, code 6 gives "Liquidação/pagamento" and code 90 gives "Movimentação CIP".
            ' Unused codes hold Nothing.
            Dim Ocorrencias() As String = {Nothing, Nothing, "Entrada Confirmada", "Transação Rejeitada", Nothing, Nothing, "Liquidação/pagamento", "Desconto Concedido", Nothing, Nothing,
                "Baixa", "Em ser (a vencer)", "Abatimento concedido", Nothing, "Vencimento alterado", "Pago em cartório", Nothing, "Liquidação após baixa / Liquidação de Título não registrado", "Devolução por Decurso de Prazo", "Confirmação recebimento da instrução de protesto",
                "Confirmação recebimento da instrução de sustação/cancelamento de protesto", "Confirmação de Pedido de Exclusão da Serasa", "Título enviado para negativação", "Título enviado a cartório", Nothing, Nothing, "Instrução Rejeitada", Nothing, Nothing, "Alegação do Sacado",
                Nothing, "Título negativado na Serasa", Nothing, Nothing, "Título retirado de cartório", Nothing, Nothing, Nothing, Nothing, Nothing,
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                Nothing, "Custa de distribuição", "Custa de sustação", "Custa de protesto", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                "Movimentação CIP", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}

            ' A code inside 0 to 99 with no description returns Nothing, not an empty string. A
            ' negative code, a code of 100 or more, or one too large for CInt throws and goes to
            ' the handler below.
            Return Ocorrencias(CInt(Nr_Posicao))

        Catch ex As Exception
            ' The exception message is joined with this method's name before it is passed on.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' Callers get an empty string only when the lookup fails.
            Return ""
        End Try
    End Function

#End Region

End Class
