' Translates the numeric codes found in two banks' collection return files into readable
' Portuguese descriptions, as part of the Boleto partial class. For Cecred, the occurrence command
' chooses which table of motive texts is built, and the position picks one entry from that table.
' For Itau, the position indexes a single fixed table of occurrence texts. Both functions rebuild
' a local 101-slot array on every call, share no state with each other and need no particular call
' order. Positions without text give Nothing, and any exception, such as a position outside 0 to
' 100, goes to Trata_Erros and makes the function return an empty string.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports nMivorio.ServicosBancarios.Cobranca
Imports nMivorio.Utils
Imports Mivorio.Empresarial.Negocios.Uteis
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresaria.DBO

Partial Public Class Boleto

#Region "Cecred"

    ''' <summary>
    ''' Returns the motive text for one motive code of a Cecred return-file occurrence. Comando
    ''' selects the set of motives that applies to that occurrence, and Nr_Posicao is the motive
    ''' code, used directly as the array index. For example, Comando "06" with Nr_Posicao 2 returns
    ''' "02-liquidação parcial". Each returned text already begins with its own two-digit code, so
    ''' callers can show it without adding the code.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Cecred(Nr_Posicao As Long, Comando As String) As String
        Try

            ' Declares indices 0 to 100, so any motive code from 0 to 100 can be looked up. Slots
            ' that no case fills stay Nothing and come back as Nothing, not as an empty string.
            Dim Vetor(100) As String

            ' A non-numeric command, such as a blank or lettered value, skips every table below
            ' and goes to the Else branch.
            If IsNumeric(Comando) Then
                ' Converts to Double and back into the String parameter, which drops leading zeros
                ' and surrounding spaces, so "06", " 6" and "6" all reach the same case.
                Comando = CDbl(Comando)

                ' Compares the command numerically against the case values. A numeric command that
                ' is not listed, such as 4 or 12, fills nothing, so every position then returns
                ' Nothing.
                Select Case Comando
                    ' The liquidation commands share one table. Positions 0, 6, 8 and 10 upward
                    ' have no text here and return Nothing.
                    Case 5, 6, 7, 8, 15
                        Vetor(1) = "01-liquidação normal"
                        Vetor(2) = "02-liquidação parcial"
                        Vetor(3) = "03-liquidação por saldo"
                        Vetor(4) = "04-liquidação com cheque a compensar"
                        Vetor(5) = "05-liquidação de título sem registro (carteira 7 tipo 4)"
                        Vetor(7) = "07-liquidação na apresentação"
                        Vetor(9) = "09-liquidação em cartório"

                    ' Command 2 fills only positions 0, 11, 16, 17 and 18.
                    Case 2
                        Vetor(0) = "00-por meio magnético"
                        Vetor(11) = "11-por via convencional"
                        Vetor(16) = "16-por alteração do código do cedente"
                        Vetor(17) = "17-por alteração da variação"
                        Vetor(18) = "18-por alteração da carteira"

                    ' Commands 9, 10 and 20 share this table. Positions 46 and 47 carry the same
                    ' description after their different code prefixes, so only the leading code
                    ' tells them apart.
                    Case 9, 10, 20
                        Vetor(0) = "00-solicitada pelo cliente"
                        Vetor(15) = "15-protestado"
                        Vetor(18) = "18-por alteração da carteira"
                        Vetor(19) = "19-débito automático"
                        Vetor(31) = "31-liquidado anteriormente"
                        Vetor(32) = "32-habilitado em processo"
                        Vetor(33) = "33-incobrável por nosso intermédio"
                        Vetor(34) = "34-transferido para créditos em liquidação"
                        Vetor(46) = "46-por alteração da variação"
                        Vetor(47) = "47-por alteração da variação"
                        Vetor(51) = "51-acerto"
                        Vetor(90) = "90-baixa automática"

                    ' Command 3 builds the largest table. It fills 1 to 65, 67, 69 to 72, 80 to 84
                    ' and 99. For example, position 66 or 90 returns Nothing, while 99 returns the
                    ' catch-all "Outros motivos".
                    Case 3
                        Vetor(1) = "01-identificação inválida"
                        Vetor(2) = "02-variação da carteira inválida"
                        Vetor(3) = "03-valor dos juros por um dia inválido"
                        Vetor(4) = "04-valor do desconto inválido"
                        Vetor(5) = "05-espécie de título inválida para carteira/variação"
                        Vetor(6) = "06-espécie de valor invariável inválido"
                        Vetor(7) = "07-prefixo da agência usuária inválido"
                        Vetor(8) = "08-valor do título/apólice inválido"
                        Vetor(9) = "09-data de vencimento inválida"
                        Vetor(10) = "10-fora do prazo/só admissível na carteira"
                        Vetor(11) = "11-inexistência de margem para desconto"
                        Vetor(12) = "12-o banco não tem agência na praça do sacado"
                        Vetor(13) = "13-razões cadastrais"
                        Vetor(14) = "14-sacado interligado com o sacador (só admissível em cobrança simples- cart. 11 e 17)"
                        Vetor(15) = "15-Titulo sacado contra órgão do Poder Público (só admissível na carteira 11 e sem ordem de protesto)"
                        Vetor(16) = "16-Titulo preenchido de forma irregular"
                        Vetor(17) = "17-Titulo rasurado"
                        Vetor(18) = "18-Endereco do sacado não localizado ou incompleto"
                        Vetor(19) = "19-Codigo do cedente inválido"
                        Vetor(20) = "20-Nome/endereço do cliente não informado (ECT)"
                        Vetor(21) = "21-Carteira inválida"
                        Vetor(22) = "22-Quantidade de valor variável inválida"
                        Vetor(23) = "23-Faixa nosso-numero excedida"
                        Vetor(24) = "24-Valor do abatimento inválido"
                        Vetor(25) = "25-Novo numero do titulo dado pelo cedente inválido"
                        Vetor(26) = "26-Valor do IOF de seguro inválido"
                        Vetor(27) = "27-Nome do sacado/cedente inválido"
                        Vetor(28) = "28-Data do novo vencimento inválida"
                        Vetor(29) = "29-Endereco não informado"
                        Vetor(30) = "30-Registro de título já liquidado (carteira 17-tipo 4)"
                        Vetor(31) = "31-Numero do borderô inválido"
                        Vetor(32) = "32-Nome da pessoa autorizada inválido"
                        Vetor(33) = "33-Nosso número já existente"
                        Vetor(34) = "34-Numero da prestação do contrato inválido"
                        Vetor(35) = "35-percentual de desconto inválido"
                        Vetor(36) = "36-Dias para fichamento de protesto inválido"
                        Vetor(37) = "37-Data de emissão do título inválida"
                        Vetor(38) = "38-Data do vencimento anterior à data da emissão do título"
                        Vetor(39) = "39-Comando de alteração indevido para a carteira"
                        Vetor(40) = "40-Tipo de moeda inválido"
                        Vetor(41) = "41-Abatimento não permitido"
                        Vetor(42) = "42-CEP/UF inválido/não compatíveis (ECT)"
                        Vetor(43) = "43-Código de unidade variável incompatível com a data de emissão do título"
                        Vetor(44) = "44-Dados para debito ao sacado inválidos"
                        Vetor(45) = "45-Carteira/variacao encerrada"
                        Vetor(46) = "46-Convenio encerrado"
                        Vetor(47) = "47-Titulo tem valor diverso do informado"
                        Vetor(48) = "48-Motivo de baixa invalido para a carteira"
                        Vetor(49) = "49-Abatimento a cancelar não consta do título"
                        Vetor(50) = "50-Comando incompatível com a carteira"
                        Vetor(51) = "51-Codigo do convenente invalido"
                        Vetor(52) = "52-Abatimento igual ou maior que o valor do titulo"
                        Vetor(53) = "53-Titulo já se encontra na situação pretendida"
                        Vetor(54) = "54-Titulo fora do prazo admitido para a conta 1"
                        Vetor(55) = "55-Novo vencimento fora dos limites da carteira"
                        Vetor(56) = "56-Titulo não pertence ao convenente"
                        Vetor(57) = "57-Variacao incompatível com a carteira"
                        Vetor(58) = "58-Impossivel a transferencia para a carteira indicada"
                        Vetor(59) = "59-Titulo vencido em transferência para a carteira 51"
                        Vetor(60) = "60-Titulo com prazo superior a 179 dias em transferencia para carteira 51"
                        Vetor(61) = "61-Titulo já foi fichado para protesto"
                        Vetor(62) = "62-Alteracao da situação de debito inválida para o código de responsabilidade"
                        Vetor(63) = "63-DV do nosso número inválido"
                        Vetor(64) = "64-Titulo não passível de débito/baixa - situação anormal"
                        Vetor(65) = "65-Titulo com ordem de não protestar - não pode ser encaminhado a cartório"
                        Vetor(67) = "67-Titulo/carne rejeitado"
                        Vetor(69) = "69-Valor/Percentual de Juros Inválido"
                        Vetor(70) = "70-Título já se encontra isento de juros"
                        Vetor(71) = "71-Código de Juros Inválido"
                        Vetor(72) = "72-Instrução de Protesto Recusada - Cartório/Cidade do Sacado não Protesta Títulos"
                        Vetor(80) = "80-Nosso numero inválido"
                        Vetor(81) = "81-Data para concessão do desconto inválida"
                        Vetor(82) = "82-CEP do sacado inválido"
                        Vetor(83) = "83-Carteira/variacao não localizada no cedente"
                        Vetor(84) = "84-Titulo não localizado na existência"
                        Vetor(99) = "99-Outros motivos"

                    ' Command 72 fills only positions 0 and 52, so every other position returns
                    ' Nothing for this command.
                    Case 72
                        Vetor(0) = "00-transferência de título de cobrança simples para descontada ou vice-versa"
                        Vetor(52) = "52-reembolso de título vendor ou descontado, quando ocorrerem reembolsos de títulos por falta de liquidação. Não há migração de carteira descontada para simples."


                End Select

            Else
                ' For a non-numeric command only slot 0 is set. Nr_Posicao 0 then yields an empty
                ' string, and any other in-range position still yields Nothing.
                Vetor(0) = ""
            End If

            ' Indexes with the Long position. A value below 0 or above 100 throws here and is
            ' handled by the Catch below instead of reaching the caller.
            Get_Motivo_Ocorrencia_Cecred = Vetor(Nr_Posicao)

        Catch e As Exception
            ' Sends the exception message, together with this method's name taken by reflection,
            ' to Trata_Erros with an empty second argument.
            Call Trata_Erros(e.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' After an error the function returns an empty string. Callers therefore get "" for
            ' out-of-range positions but Nothing for in-range positions that have no text.
            Get_Motivo_Ocorrencia_Cecred = ""
        End Try
    End Function

#End Region

#Region "Itau"
    ''' <summary>
    ''' Returns the Itau occurrence description for the occurrence code Nr_Posicao, with no command
    ''' or second key. For example, 6 returns "Liquidação normal" and 9 returns "Baixa simples".
    ''' Unlike the Cecred texts, these descriptions do not start with their code.
    ''' </summary>
    Public Function Get_Ocorrencia_Itau(Nr_Posicao As Long) As String

        Try


            ' Uses the same 0 to 100 range as the Cecred lookup. The table is rebuilt on every
            ' call and is not kept in any field.
            Dim Vetor(100) As String

            ' Positions 0, 1, 22, 31, 49, 50, 58, 65 to 68, 70 and 74 to 100 are never assigned
            ' and return Nothing.
            Vetor(2) = "Entrada confirmada"
            Vetor(3) = "Entrada rejeitada (NOTA 20 - Tabela 1)"
            Vetor(4) = "Alteração de dados - Nova entrada"
            Vetor(5) = "Alteração de dados – Baixa"
            Vetor(6) = "Liquidação normal"
            Vetor(7) = "LIQUIDAÇÃO PARCIAL – COBRANÇA INTELIGENTE (B2B)"
            Vetor(8) = "Liquidação em cartório"
            Vetor(9) = "Baixa simples"
            Vetor(10) = "Baixa por ter sido liquidado"
            Vetor(11) = "Em ser (Só no retorno mensal)"
            Vetor(12) = "Abatimento concedido "
            Vetor(13) = "Abatimento cancelado"
            Vetor(14) = "Vencimento alterado "
            ' Texts that cite a NOTA 20 table are returned exactly as written. This function does
            ' no further lookup into those tables; the motive detail comes from elsewhere.
            Vetor(15) = "Baixas rejeitadas (NOTA 20 - Tabela 4)"
            Vetor(16) = "Instruções rejeitadas (NOTA 20 - Tabela 3)"
            Vetor(17) = "Alteração de dados rejeitados (NOTA 20 - Tabela 2)"
            Vetor(18) = "Cobrança contratual - Abatimento e Baixa bloqueados (NOTA 20 - Tabela 5)"
            Vetor(19) = "Confirma recebimento de instrução de protesto "
            Vetor(20) = "Confirma recebimento de instrução de Sustação de Protesto /TARIFA"
            Vetor(21) = "Confirma recebimento de instrução de não protestar"
            Vetor(23) = "TÍTULO enviado a cartório/TARIFA"
            Vetor(24) = "INSTRUÇÃO DE protesto REJEITADA / sustada / pendente (NOTA 20 - tabela 7)"
            Vetor(25) = "Alegações do sacado (NOTA 20 - tabela 6)"
            Vetor(26) = "Tarifa de aviso de cobrança"
            Vetor(27) = "Tarifa de extrato posição (B40X)"
            Vetor(28) = "Tarifa de relação das liquidações"
            Vetor(29) = "Tarifa de Manutenção de Títulos vencidos"
            Vetor(30) = "Débito mensal de tarifas (para entradas e baixas)"
            Vetor(32) = "Baixa por ter sido protestado"
            Vetor(33) = "Custas de protesto"
            Vetor(34) = "Custas de sustação"
            Vetor(35) = "Custas de Cartório Distribuidor"
            Vetor(36) = "Custas de Edital"
            Vetor(37) = "Tarifa de emissão de bloqueto/tarifa de envio de duplicata"
            Vetor(38) = "Tarifa de instrução"
            Vetor(39) = "Tarifa de ocorrências"
            Vetor(40) = "tarifa mensal de emissão de bloqueto/tarifa mensal de envio de duplicata"
            Vetor(41) = "DÉBITO MENSAL DE TARIFAS – EXTRATO DE POSIÇÃO (B4EP/B4OX)"
            Vetor(42) = "DÉBITO MENSAL DE TARIFAS – OUTRAS INSTRUÇÕES"
            Vetor(43) = "DÉBITO MENSAL DE TARIFAS – MANUTENÇÃO DE TÍTULOS VENCIDOS"
            Vetor(44) = "DÉBITO MENSAL DE TARIFAS – OUTRAS OCORRÊNCIAS"
            Vetor(45) = "DÉBITO MENSAL DE TARIFAS – PROTESTO"
            Vetor(46) = "DÉBITO MENSAL DE TARIFAS – SUSTAÇÃO DE PROTESTO"
            Vetor(47) = "baixa com transferência para desconto"
            Vetor(48) = "CUSTAS DE SUSTAÇÃO JUDICIAL"
            Vetor(51) = "TARIFA MENSAL REF A ENTRADAS BANCOS CORRESPONDENTES NA CARTEIRA"
            Vetor(52) = "TARIFA MENSAL BAIXAS NA CARTEIRA"
            Vetor(53) = "TARIFA MENSAL BAIXAS EM BANCOS CORRESPONDENTES NA CARTEIRA"
            Vetor(54) = "TARIFA MENSAL DE LIQUIDAÇÕES NA CARTEIRA"
            Vetor(55) = "TARIFA MENSAL DE LIQUIDAÇÕES EM BANCOS CORRESPONDENTES NA CARTEIRA"
            Vetor(56) = "custas de irregularidade"
            Vetor(57) = "instrução cancelada (NOTA 20 – TABELA 8)"
            Vetor(59) = "BAIXA POR CRÉDITO EM C/C ATRAVÉS DO SISPAG"
            Vetor(60) = "ENTRADA REJEITADA CARNÊ (NOTA 20 – TABELA 1)"
            Vetor(61) = "TARIFA EMISSÃO AVISO DE MOVIMENTAÇÃO DE TÍTULOS (2154)"
            Vetor(62) = "DÉBITO MENSAL DE TARIFA - AVISO DE MOVIMENTAÇÃO DE TÍTULOS (2154)"
            Vetor(63) = "TÍTULO SUSTADO JUDICIALMENTE"
            Vetor(64) = "ENTRADA CONFIRMADA COM RATEIO DE CRÉDITO"
            Vetor(69) = "cheque devolvido"
            Vetor(71) = "ENTRADA REGISTRADA, AGUARDANDO AVALIAÇÃO"
            Vetor(72) = "BAIXA POR CRÉDITO EM C/C ATRAVÉS DO SISPAG sem  título correspondente"
            Vetor(73) = "CONFIRMAÇÃO DE ENTRADA NA COBRANÇA SIMPLES – ENTRADA NÃO ACEITA NA COBRANÇA CONTRATUAL"


            ' A code below 0 or above 100 throws on this access and ends in the Catch, so the
            ' caller gets an empty string instead of an exception.
            Get_Ocorrencia_Itau = Vetor(Nr_Posicao)


        Catch e As Exception
            ' Reports errors the same way as the Cecred lookup: the exception message plus the
            ' method name, passed to Trata_Erros.
            Trata_Erros(e.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' Returns an empty string on any failure, which differs from the Nothing returned for
            ' an unassigned slot.
            Get_Ocorrencia_Itau = ""
        End Try

    End Function

#End Region

End Class
