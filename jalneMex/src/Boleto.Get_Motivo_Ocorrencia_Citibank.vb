' Adds to the partial Boleto class a lookup that turns an occurrence code and a two-character
' reason code from a bank collection return record into a Portuguese reason text. The occurrence
' code picks a group: rejected entry or change, settlement, write-off, notary write-off,
' settlement without entry, or negativation confirmation. The reason code then picks a text within
' that group by exact string match. Pairs with no text fall through to an index into an unfilled
' array. Exceptions are passed to Procedures.Trata_Erros and end with an empty string instead of
' propagating.
Imports Microsoft.VisualBasic.CallType
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Utilitarios
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Reflection
Imports Mivorio.Empresarial.Repositorio


Partial Public Class Boleto

    ''' <summary>
    ''' Cod_Ocorrencia is compared numerically, so "02" and "2" both select group 2. Comando must
    ''' equal the listed text, so "9" finds nothing where "09" does. The result is a description,
    ''' Nothing or "", depending on the path taken below.
    ''' </summary>
    Function Get_Motivo_Ocorrencia_Citibank(ByVal Cod_Ocorrencia As String, ByVal Comando As String) As String
        Try
            ' Holds 101 slots, indices 0 to 100, all left as Nothing except slot 0 on the
            ' non-numeric path. It is read only by the final Return, which makes it the fallback
            ' result.
            Dim Matriz(100) As String

            ' Guards the numeric Select, so a non-numeric code skips every group and goes straight
            ' to the fallback.
            If IsNumeric(Cod_Ocorrencia) Then

                ' Each Case compares the string code with an Integer, which converts the code to a
                ' number. A group whose inner Select finds no match ends without returning and
                ' drops to the fallback.
                Select Case Cod_Ocorrencia
                    Case 2 'MOVIMENTO PARA TÍTULO

                        ' Reasons for a rejected entry or change. Most texts cite the record
                        ' position (pos.) of the field at fault.
                        Select Case Comando
                            Case "09" : Return "Nosso Número duplicado"
                            Case "11" : Return "Forma de cadastro do título inválida"
                            Case "15" : Return "Característica da cobrança incompleta"
                            Case "16" : Return "Id. registro de dados diferente de 1 (pos.1)"
                            Case "18" : Return "Vencimento fora do prazo de operação"
                            Case "19" : Return "Rejeitado por processo de crédito"
                            Case "22" : Return "Número bancário inválido (pos.65)"
                            Case "23" : Return "Nosso Número já validado anteriormente"
                            Case "24" : Return "Código de carteira inválido (pos. 108)"
                            Case "25" : Return "Id. Ocorrência inválido (pos.109)"
                            Case "26" : Return "Seu número inválido (pos. 111)"
                            Case "27" : Return "Data de vencimento inválida (pos. 121)"
                            Case "28" : Return "Valor do título inválido (pos.127)"
                            Case "29" : Return "Banco cobrador inválido (pos.140)"
                            Case "30" : Return "Desconto a conceder não confere"
                            Case "31" : Return "Tipo de emissão inválida (pos.148)"
                            Case "32" : Return "Código de aceite diferente de N (pos. 150)"
                            Case "33" : Return "Data de emissão inválida (pos.151)"
                            Case "34" : Return "Cod. Instrução inválido (pos.157)"
                            Case "38" : Return "Prazo para instrução inválido (título à vencer)"
                            Case "39" : Return "Pedido de protesto não permitido para o título"
                            Case "41" : Return "Tipo ou n.º inscrição sacado inválida (pos.219)"
                            Case "43" : Return "Falta nome do sacado (pos.235)"
                            Case "44" : Return "Falta endereço do sacado (pos.275)"
                            Case "46" : Return "Cep inválido ou praça não coberta (pos.330)"
                            Case "47" : Return "Falta Cidade do sacado (pos.335)"
                            Case "48" : Return "Falta Sigla da UF do sacado (Pos.350)"
                            Case "49" : Return "Sigla UF incompatível com o CEP"
                            Case "50" : Return "Número de seq. de dados inválida (pos.395)"
                            Case "52" : Return "Id.de trailler diferente de 9"
                            Case "53" : Return "Erro de seqüência do trailler (pos.395)"
                            Case "56" : Return "Portfólio destino inexistente"
                            Case "57" : Return "Carteira incompatível (Pos.108)"
                            Case "58" : Return "Dias de instrução inválidos (pos.159)"
                            Case "62" : Return "Valor do desconto / IOF maior que o valor do título ou zerado"
                            Case "63" : Return "Data do desconto inválida na inclusão."
                            Case "68" : Return "Alteração inválida (título caucionado)."
                            Case "69" : Return "Data desconto inválida na alteração."
                            Case "71" : Return "Alteração para título não cadastrado."
                            Case "74" : Return "Alteração para título já baixado."
                            Case "75" : Return "Alteração para título já pago."
                            Case "76" : Return "Instrução para protesto de título já em cartório."
                            Case "78" : Return "Alteração de vencimento inválida."
                            Case "79" : Return "Alteração para desconto por antecipação inválida."
                            Case "80" : Return "Data de instrução de desconto inválida."
                            Case "81" : Return "Inclusão de título já cadastrado."
                            Case "82" : Return "mensagem não tratada – sacado não é eletrônico"
                            Case "83" : Return "mensagem não tratada – registro de mensagem sem registro detalhe de título"
                            Case "84" : Return "Conta informada inválida ou não implementada"
                            Case "86" : Return "Endereço do sacado na WEB inválido (pos 352/391) – campo obrigatório quando a posição 148/149 do arquivo remessa for igual a 08 ou 09."
                            Case "87" : Return "Título eletrônico"
                            Case "88" : Return "Título não eletrônico"
                            Case "89" : Return "Tipo de moeda inválida (pos.394)"
                            Case "90" : Return "Prorrogação não permitida."
                            Case "91" : Return "Data para pagto. sem juros inválida (pos.386)"
                            Case "92" : Return "Pedido sustação p/ título s/ instrução protesto"
                            Case "93" : Return "Alteração para título já protestado ou em cartório."
                            Case "94" : Return "Abatimento maior que o valor líquido. (pos.206)"
                            Case "95" : Return "Vencimento não informado na alteração ."
                            Case "96" : Return "Alteração com vencimento menor que o atual."
                            Case "97" : Return "Falta data de desconto em alteração desta data. Mantendo o vencimento original."
                            Case "98" : Return "Juros de títulos contra apresentação"
                            Case "99" : Return "Instrução de protesto não efetivada por falta de carta de provimento."
                            ' Letter-prefixed reasons cannot be read as numbers, so they are
                            ' matched as text like the rest.
                            Case "X1" : Return "Alteração para título com instrução de negativação."
                            Case "X2" : Return "Título sem instrução de negativação na Serasa"
                            Case "X3" : Return "Pedido de negativação na Serasa não aceito para o título"
                            Case "X4" : Return "Serviço de Negativação na Serasa não contratado ou condição não passível de aceitação"
                            Case "X5" : Return "Pedido de negativação agendado, sujeito a análise de existência de contrato/cumprimento de condição contratual, na data de efetivação"
                        End Select
                    ' Settlement reasons. Occurrence 17 below repeats the first four of these
                    ' texts.
                    Case 6 'LIQUIDAÇÃO

                        Select Case Comando
                            Case "01" : Return "Por saldo"
                            Case "02" : Return "Por conta"
                            Case "03" : Return "No próprio Banco"
                            Case "04" : Return "Compensação Eletrônica (CEL)"
                            Case "05" : Return "Compensação Convencional"
                            Case "07" : Return "Após feriado local"
                            Case "08" : Return "Liquidação Parcial Flex"
                        End Select
                    ' Write-off reasons. Reason "09" means something different here than under
                    ' occurrence 2, because each group has its own reason table.
                    Case 10 'BAIXA
                        Select Case Comando
                            Case "09" : Return "Comandada pelo Banco"
                            Case "10" : Return "Comandada Cliente/CNAB"
                            Case "11" : Return "Comandada Cliente On-line"
                            Case "12" : Return "Decurso de Prazo Cliente"
                            Case "13" : Return "Decurso de Prazo Banco"
                            Case "14" : Return "Protestado"
                            Case "15" : Return "Transferido de carteira"
                        End Select
                    Case 15 'BAIXA TÍTULOS DE CARTÓRIO
                        Select Case Comando
                            Case "08" : Return "Em cartório"
                        End Select
                    ' Settlement without a prior entry record. Only reasons 01–04 are listed, so
                    ' for example "05" falls to the fallback here although occurrence 6 describes
                    ' it.
                    Case 17 'TÍTULO LIQUIDADO SEM REGISTRO DE ENTRADA

                        Select Case Comando
                            Case "01" : Return "Por saldo"
                            Case "02" : Return "Por conta"
                            Case "03" : Return "No próprio Banco"
                            Case "04" : Return "Compensação Eletrônica (CEL)"
                        End Select
                    ' Occurrence 90 is the highest group and still inside Matriz's 0–100 range, so
                    ' an unmatched reason here returns Nothing rather than raising.
                    Case 90 'CONFIRMAÇÃO DE PEDIDO DE NEGATIVAÇÃO SERASA
                        Select Case Comando
                            Case "01" : Return "Sacado Aceitou o título"
                            Case "02" : Return "Recusado pelo Sacado"
                            Case "03" : Return "Decurso de Prazo CIP"
                        End Select

                End Select

            Else
                ' Sets slot 0 to "". The Return below indexes with the code itself, so a Nothing
                ' code converts to 0 and yields this "". Text such as "AB" cannot be converted to
                ' an index, throws, and ends in the Catch.
                Matriz(0) = ""
            End If

            ' Reached only when no inner Case returned, with the code converted to an Integer
            ' index. For example, occurrence "45" with any reason returns Matriz(45), which is
            ' Nothing and which VB string comparison treats as equal to "". A code such as "150"
            ' or "-1" lies outside the array, throws, and goes to the Catch.
            Return Matriz(Cod_Ocorrencia)
        Catch Ex As Exception
            ' The logged text is the exception message followed by a line naming this method
            ' through reflection; the second argument is passed as an empty string.
            Procedures.Trata_Erros(Ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' After the error is handed off, the function yields an empty string, so out-of-range
            ' and unconvertible codes end here.
            Return ""
        End Try
    End Function

End Class
