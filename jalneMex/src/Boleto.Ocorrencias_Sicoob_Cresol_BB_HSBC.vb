' Turns numeric occurrence codes, and for two functions reason codes, into descriptive text. Each
' function builds a fresh local String array on every call, fills only the slots whose index
' equals a known code, and returns the slot at the requested position. In-range positions with no
' assigned text give Nothing. A position outside the array's bounds raises an exception, which
' each function catches, reports through Trata_Erros with the current method's name, and converts
' to an empty string. The functions share no state and need no call order.
' Get_Motivo_Ocorrencia_BB and Get_Ocorrencia_HSBC take a second argument that selects which set
' of slots gets filled before the lookup.
Partial Public Class Boleto

#Region "SICOOB"
    ''' <summary>
    ''' Uses Nr_Posicao directly as the array index, so code 6 reads slot 6 and returns "06
    ''' LIQUIDAÇÃO NORMAL". The text keeps the two-digit code as a prefix, so callers that display
    ''' it need not add the code themselves.
    ''' </summary>
    Public Function Get_Ocorrencia_Sicoob(ByVal Nr_Posicao As Long) As String

        ' Bounds 0 to 99 make every code from 0 through 99 a valid index. Slots left unassigned,
        ' such as 0, 1, 7, 8, 16 to 18 and 26 to 99, keep the String default of Nothing, and that
        ' Nothing is what the caller receives.
        Dim vOcorrencias(0 To 99) As String

        ' The table is rebuilt from scratch on each call, so no result depends on an earlier call
        ' and concurrent calls do not interact.
        Try
            vOcorrencias(2) = "02 CONFIRMAÇÃO ENTRADA TÍTULO"
            vOcorrencias(3) = "03 COMANDO RECUSADO"
            vOcorrencias(4) = "04 TRANSFERÊNCIA DE CARTEIRA ENTRADA"
            vOcorrencias(5) = "05 LIQUIDAÇÃO SEM REGISTRO"
            vOcorrencias(6) = "06 LIQUIDAÇÃO NORMAL"
            vOcorrencias(9) = "09 BAIXA DE TÍTULO"
            vOcorrencias(10) = "10 BAIXA SOLICITADA"
            vOcorrencias(11) = "11 TÍTULO SEM SER"
            vOcorrencias(12) = "12 ABATIMENTO CONCEDIDO"
            vOcorrencias(13) = "13 ABATIMENTO CANCELADO"
            vOcorrencias(14) = "14 ALTERAÇÃO DE VENCIMENTO"
            vOcorrencias(15) = "15 LIQUIDAÇÃO DE CARTÓRIO"
            vOcorrencias(19) = "19 CONFIRMAÇÃO INSTRUÇÃO DE PROTESTO"
            vOcorrencias(20) = "20 DÉBITO EM CONTA"
            vOcorrencias(21) = "21 ALTERAÇÃO DE NOME DO SACADO"
            vOcorrencias(22) = "22 ALTERAÇÃO DE ENDEREÇO SACADO"
            vOcorrencias(23) = "23 ENCAMINHADO A PROTESTO"
            vOcorrencias(24) = "24 SUSTAR PROTESTO"
            vOcorrencias(25) = "25 DISPENSAR JUROS"

            ' Example: position 7 returns Nothing because no text was assigned, while position 100
            ' or -1 raises an out-of-range exception and ends in the Catch below with "". Callers
            ' therefore see two different empty outcomes.
            Get_Ocorrencia_Sicoob = vOcorrencias(Nr_Posicao)

        Catch ex As Exception
            ' The message passed on is the exception text, a new line, and the method name
            ' obtained through reflection, so the report identifies which lookup failed. The
            ' second argument is always an empty string.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Sicoob = ""
        End Try

    End Function

#End Region

#Region "CRESOL"
    ''' <summary>
    ''' Uses the same index-equals-code scheme as Get_Ocorrencia_Sicoob, but the labels use the "NN
    ''' - text" form. Codes run from 2 to 54 plus 73, so gaps such as 10, 16, 18, 21, 22, 31, 32 and
    ''' 55 to 72 return Nothing.
    ''' </summary>
    Public Function Get_Ocorrencia_Cresol(ByVal Nr_Posicao As Long) As String

        ' The upper bound of 99 keeps code 73 in range. Any code written into the table must stay
        ' at or below 99, or the assignment itself throws and every lookup falls into the Catch.
        Dim vOcorrencias(0 To 99) As String

        Try
            vOcorrencias(2) = "02 - Entrada confirmada"
            vOcorrencias(3) = "03 - Entrada Rejeitada"
            vOcorrencias(4) = "04 - Transferência de Carteira/Entrada (NÃO TRATADO PELO BANCO)"
            vOcorrencias(5) = "05 - Transferência de Carteira/Baixa (NÃO TRATADO PELO BANCO)"
            vOcorrencias(6) = "06 - Liquidação "
            vOcorrencias(7) = "07 - Confirmação do Recebimento da Instrução de Desconto(NÃO TRATADO PELO BANCO)"
            vOcorrencias(8) = "08 - Confirmação do Recebimento do Cancelamento do Desconto (NÃO TRATADO PELO BANCO)"
            vOcorrencias(9) = "09 - Baixa"
            vOcorrencias(11) = "11 - Títulos em Carteira(Em Ser) (NÃO TRATADO PELO BANCO)"
            vOcorrencias(12) = "12 - Confirmação Recebimento Instrução de Abatimento"
            vOcorrencias(13) = "13 - Confirmação Recebimento Instrução deCancelamento Abatimento"
            vOcorrencias(14) = "14 - Confirmação Recebimento Instrução Alteração de Vencimento"
            vOcorrencias(15) = "15 - Franco de Pagamento (NÃO TRATADO PELO BANCO)"
            vOcorrencias(17) = "17 - Liquidação Após Baixa ou Liquidação Título Não Registrado b/ c"
            vOcorrencias(19) = "19 - Confirmação Recebimento Instrução de Protesto"
            vOcorrencias(20) = "20 - Confirmação Recebimento Instrução de Sustação de Protesto"
            vOcorrencias(23) = "23 - Remessa a Cartório (Aponte em Cartório)"
            vOcorrencias(24) = "24 - Retirada de Cartório e Manutenção em Carteira"
            vOcorrencias(25) = "25 - Protestado e Baixado (Baixa por Ter Sido Protestado)"
            vOcorrencias(26) = "26 - Instrução Rejeitada (utilizar serviço Negativação)"
            vOcorrencias(27) = "27 - Confirmação do Pedido de Alteração de Outros Dados"
            vOcorrencias(28) = "28 - Débito de Tarifas / Custas"
            vOcorrencias(29) = "29 - Ocorrências do Pagador (Não Tratar DDA)"
            vOcorrencias(30) = "30 - Alteração de Dados Rejeitada"
            vOcorrencias(33) = "33 - Confirmação da Alteração dos Dados do Rateio de Crédito"
            vOcorrencias(34) = "34 - Confirmação do Cancelamento dos Dados do Rateio de Crédito"
            vOcorrencias(35) = "35 - Confirmação do Desagendamento do Débito Automático"
            vOcorrencias(36) = "36 - Confirmação de envio de e-mail / SMS(Não Tratar)"
            vOcorrencias(37) = "37 - Envio de e-mail / SMS rejeitado(Não tratar)"
            vOcorrencias(38) = "38 - Confirmação de alteração do Prazo Limite de Recebimento(a data deve ser informada no campo 28.3.p)(NÃO TRATADO PELO BANCO)"
            vOcorrencias(39) = "39 - Confirmação de Dispensa de Prazo Limite de Recebimento(NÃO TRATADO PELO BANCO)"
            vOcorrencias(40) = "40 - Confirmação da alteração do número do título dado pelo beneficiario"
            vOcorrencias(41) = "41 - Confirmação da alteração do número controle do Participante"
            vOcorrencias(42) = "42 - Confirmação da alteração dos dados do Pagador"
            vOcorrencias(43) = "43 - Confirmação da alteração dos dados do  Sacador / Avalista"
            vOcorrencias(44) = "44 - Título pago com cheque devolvido"
            vOcorrencias(45) = "45 - Título pago com cheque compensado"
            vOcorrencias(46) = "46 - Instrução para cancelar protesto confirmada(NÃO TRATADO PELO BANCO)"
            vOcorrencias(47) = "47 - Instrução para protesto para fins falimentares confirmada"
            vOcorrencias(48) = "48 - Confirmação de instrução de transferência de carteira/ modalidade de cobrança(NÃO TRATADOPELO BANCO)"
            vOcorrencias(49) = "49 - Alteração de contrato de cobrança(NÃO TRATADO PELO BANCO)"
            vOcorrencias(50) = "50 - Título pago com cheque pendente de liquidação"
            vOcorrencias(51) = "51 - Título DDA reconhecido pelo pagador(NÃO TRATADO PELO BANCO)"
            vOcorrencias(52) = "52 - Título DDA não reconhecido pelo pagador (NÃO TRATADO PELO BANCO)"
            vOcorrencias(53) = "53 - Título DDA recusado pela CIP(NÃO TRATADOPELO BANCO)"
            vOcorrencias(54) = "54 - Confirmação da Instrução de Baixa de Título Negativado sem Protesto"
            vOcorrencias(73) = "73 - Confirmação recebimento pedido de negativação"

            ' Example: position 73 returns "73 - Confirmação recebimento pedido de negativação",
            ' position 60 returns Nothing, and position 120 raises an exception that the Catch
            ' turns into "".
            Get_Ocorrencia_Cresol = vOcorrencias(Nr_Posicao)

        Catch ex As Exception
            ' Same failure path as the other lookups: the out-of-range text goes to Trata_Erros,
            ' and the result is "" rather than Nothing.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Cresol = ""
        End Try

    End Function
#End Region

#Region "SICOOB 240"

    ''' <summary>
    ''' Returns the label without a numeric prefix. Unlike the other functions, the table is an
    ''' array literal, so the code is each element's position in that literal rather than an
    ''' explicit index assignment.
    ''' </summary>
    Public Function GetOcorrenciaSicoob240(posicao As Long) As String
        ' This one-element array is replaced wholesale by the literal below, so its declared
        ' bounds have no effect on which codes are valid.
        Dim cod_ocorrencia(0 To 0) As String

        ' Stays empty throughout and is what the final Return yields after a failure.
        Dim strOcorrencia As String = ""

        Try

            ' Each Nothing in the literal holds a gap so that later labels keep their codes. For
            ' example, index 2 is "Entrada Confirmada", 10 is Nothing, and 55 is "Confirmação de
            ' Pedido de Dispensa de Multa". Inserting or removing one element shifts every later
            ' code by one. The literal's length sets the highest code that can be read.
            cod_ocorrencia = New String() {Nothing, Nothing, "Entrada Confirmada", "Entrada Rejeitada", "Transferência de Carteira/Entrada", "Transferência de Carteira/Baixa", "Liquidação", "Confirmação do Recebimento da Instrução de Desconto",
                      "Confirmação do Recebimento do Cancelamento do Desconto", "Baixa", Nothing, "Títulos em Carteira (Em Ser)", "Confirmação Recebimento Instrução de Abatimento",
                      "Confirmação Recebimento Instrução de Cancelamento Abatimento", "Confirmação Recebimento Instrução Alteração de Vencimento", "Franco de Pagamento", Nothing, "Liquidação Após Baixa ou Liquidação Título Não Registrado", Nothing, "Confirmação Recebimento Instrução de Protesto",
                      "Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto", Nothing, Nothing, "Remessa a Cartório (Aponte em Cartório)", "Retirada de Cartório e Manutenção em Carteira",
                      "Protestado e Baixado (Baixa por Ter Sido Protestado)", "Instrução Rejeitada", "Confirmação do Pedido de Alteração de Outros Dados", "Débito de Tarifas/Custas", "Ocorrências do Pagador",
                      "Alteração de Dados Rejeitada", Nothing, Nothing, "Confirmação da Alteração dos Dados do Rateio de Crédito", "Confirmação do Cancelamento dos Dados do Rateio de Crédito",
                      "Confirmação do Desagendamento do Débito Automático", "Confirmação de envio de e-mail/SMS", "Envio de e-mail/SMS rejeitado", "Confirmação de alteração do Prazo Limite de Recebimento (a data deve ser",
                      "Confirmação de Dispensa de Prazo Limite de Recebimento", "Confirmação da alteração do número do título dado pelo Beneficiário", "Confirmação da alteração do número controle do Participante",
                      "Confirmação da alteração dos dados do Pagador", "Confirmação da alteração dos dados do Pagadorr/Avalista", "Título pago com cheque devolvido", "Título pago com cheque compensado",
                      "Instrução para cancelar protesto confirmada", "Instrução para protesto para fins falimentares confirmada", "Confirmação de instrução de transferência de carteira/modalidade de cobrança",
                      "Alteração de contrato de cobrança", "Título pago com cheque pendente de liquidação", "Título DDA reconhecido pelo Pagador", "Título DDA não reconhecido pelo Pagador", "Título DDA recusado pela CIP", "Confirmação da Instrução de Baixa de Título Negativado sem Protesto",
                      "Confirmação de Pedido de Dispensa de Multa", "Confirmação do Pedido de Cobrança de Multa", "Confirmação do Pedido de Alteração de Cobrança de Juros", "Confirmação do Pedido de Alteração do Valor/Data de Desconto",
                      "Confirmação do Pedido de Alteração do Beneficiário do Título", "Confirmação do Pedido de Dispensa de Juros de Mora", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "Confirmação da instrução de negativação", Nothing, Nothing, Nothing, Nothing, "Confirmação de Desistência de Protesto", "Confirmação de cancelamento do Protesto", Nothing, Nothing, Nothing, Nothing}

            ' Every path that does not throw leaves the function here. A gap position returns
            ' Nothing, just as unassigned slots do in the other lookups.
            Return cod_ocorrencia(posicao)

        Catch ex As Exception
            ' On this path the function-name assignment is followed by the Return after End Try.
            ' That Return supplies the value, which is strOcorrencia and still "", so the caller
            ' gets an empty string either way.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            GetOcorrenciaSicoob240 = ""
        End Try

        ' Reached only after the Catch has run, because the Try block ends in a Return on every
        ' path that does not throw.
        Return strOcorrencia
    End Function

    ''' <summary>
    ''' Has the same (position, command) signature as Get_Motivo_Ocorrencia_BB and reads slot
    ''' Nr_Posicao of a local table with bounds 0 to 100.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Sicoob(ByVal Nr_Posicao As Long, ByVal Comando As String) As String

        Dim vOcorrencias(0 To 100) As String

        Try
            ' Any position from 0 to 100 reads an element directly. Any other position throws and
            ' goes to the Catch, which yields "".
            Get_Motivo_Ocorrencia_Sicoob = vOcorrencias(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Motivo_Ocorrencia_Sicoob = ""
        End Try

    End Function

    ''' <summary>
    ''' Returns unprefixed labels for codes 2 through 30 only, mostly worded as in
    ''' Get_Ocorrencia_BB_240. Codes 33 and above are within the 0 to 99 bounds but unassigned, so
    ''' they return Nothing here even where Get_Ocorrencia_BB_240 has text.
    ''' </summary>
    Public Function Get_Ocorrencia_Sicoob_Correspondente_BB_240(ByVal Nr_Posicao As Long) As String

        Dim vOcorrencias(0 To 99) As String

        Try
            vOcorrencias(2) = "Entrada Confirmada"
            vOcorrencias(3) = "Entrada Rejeitada"
            vOcorrencias(4) = "Transferência de Carteira/Entrada"
            vOcorrencias(5) = "Transferência de Carteira/Baixa"
            vOcorrencias(6) = "Liquidação"
            vOcorrencias(7) = "Confirmação do Recebimento da Instrução de Desconto"
            vOcorrencias(8) = "Confirmação do Recebimento do Cancelamento do Desconto"
            vOcorrencias(9) = "Baixa"
            vOcorrencias(11) = "Títulos em Carteira /Em Ser)"
            vOcorrencias(12) = "Confirmação Recebimento Instrução de Abatimento"
            vOcorrencias(13) = "Confirmação Recebimento Instrução de Cancelamento Abatimento"
            vOcorrencias(14) = "Confirmação Recebimento Instrução Alteração de Vencimento"
            vOcorrencias(15) = "Franco de Pagamento"
            ' Code 17 here reads only "Liquidação Após Baixa", shorter than the code-17 text in
            ' Get_Ocorrencia_BB_240 and GetOcorrenciaSicoob240.
            vOcorrencias(17) = "Liquidação Após Baixa"
            vOcorrencias(19) = "Confirmação Recebimento Instrução de Protesto"
            vOcorrencias(20) = "Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto"
            vOcorrencias(23) = "Remessa a Cartório /Aponte em Cartório"
            vOcorrencias(24) = "Retirada de Cartório e Manutenção em Carteira"
            vOcorrencias(25) = "Protestado e Baixado (Baixa por Ter Sido Protestado)"
            vOcorrencias(26) = "Instrução Rejeitada"
            vOcorrencias(27) = "Confirmação do Pedido de Alteração de Outros Dados"
            vOcorrencias(28) = "Débito de Tarifas/Custas"
            vOcorrencias(29) = "Ocorrências do Pagador"
            vOcorrencias(30) = "Alteração de Dados Rejeitada"

            ' Example: position 30 returns "Alteração de Dados Rejeitada", position 33 returns
            ' Nothing, and position 100 ends in the Catch with "".
            Get_Ocorrencia_Sicoob_Correspondente_BB_240 = vOcorrencias(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Sicoob_Correspondente_BB_240 = ""
        End Try

    End Function

#End Region

#Region "BB"
    ''' <summary>
    ''' Fills unprefixed labels for codes 2 to 54, leaving 10, 16, 18, 21, 22, 31 and 32 as Nothing.
    ''' Slots 55 to 99 are also Nothing.
    ''' </summary>
    Public Function Get_Ocorrencia_BB_240(ByVal Nr_Posicao As Long) As String

        ' DESCRICAO: RETORNAR A OCORRENCIA RETORNO DO BB 01 240 
        ' ENTRADA  : posicao do array CODIGO DA OCORRENCIA DO ARQUIVO RETORNO


        Dim Cod_Ocorrencia(0 To 99) As String

        Try
            ' Indices are assigned explicitly, so adding a new code means adding one line with its
            ' own index, and no other entry moves.
            Cod_Ocorrencia(2) = "Entrada Confirmada"
            Cod_Ocorrencia(3) = "Entrada Rejeitada"
            Cod_Ocorrencia(4) = "Transferência de Carteira/Entrada"
            Cod_Ocorrencia(5) = "Transferência de Carteira/Baixa"
            Cod_Ocorrencia(6) = "Liquidação"
            Cod_Ocorrencia(7) = "Confirmação do Recebimento da Instrução de Desconto"
            Cod_Ocorrencia(8) = "Confirmação do Recebimento do Cancelamento do Desconto"
            Cod_Ocorrencia(9) = "Baixa"
            Cod_Ocorrencia(11) = "Títulos em Carteira (Em Ser)"
            Cod_Ocorrencia(12) = "Confirmação Recebimento Instrução de Abatimento"
            Cod_Ocorrencia(13) = "Confirmação Recebimento Instrução de Cancelamento Abatimento"
            Cod_Ocorrencia(14) = "Confirmação Recebimento Instrução Alteração de Vencimento"
            Cod_Ocorrencia(15) = "Franco de Pagamento"
            Cod_Ocorrencia(17) = "Liquidação Após Baixa ou Liquidação Título Não Registrado"
            Cod_Ocorrencia(19) = "Confirmação Recebimento Instrução de Protesto"
            Cod_Ocorrencia(20) = "Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto"
            Cod_Ocorrencia(23) = "Remessa a Cartório (Aponte em Cartório)"
            Cod_Ocorrencia(24) = "Retirada de Cartório e Manutenção em Carteira"
            Cod_Ocorrencia(25) = "Protestado e Baixado (Baixa por Ter Sido Protestado)"
            Cod_Ocorrencia(26) = "Instrução Rejeitada"
            Cod_Ocorrencia(27) = "Confirmação do Pedido de Alteração de Outros Dados"
            Cod_Ocorrencia(28) = "Débito de Tarifas/Custas"
            Cod_Ocorrencia(29) = "Ocorrências do Sacado"
            Cod_Ocorrencia(30) = "Alteração de Dados Rejeitada"
            Cod_Ocorrencia(33) = "Confirmação da Alteração dos Dados do Rateio de Crédito"
            Cod_Ocorrencia(34) = "Confirmação do Cancelamento dos Dados do Rateio de Crédito"
            Cod_Ocorrencia(35) = "Confirmação do Desagendamento do Débito Automático"
            Cod_Ocorrencia(36) = "Confirmação de envio de e-mail/SMS"
            Cod_Ocorrencia(37) = "Envio de e-mail/SMS rejeitado"
            Cod_Ocorrencia(38) = "Confirmação de alteração do Prazo Limite de Recebimento (a data deve ser informada no campo 28.3.p)"
            Cod_Ocorrencia(39) = "Confirmação de Dispensa de Prazo Limite de Recebimento"
            Cod_Ocorrencia(40) = "Confirmação da alteração do número do título dado pelo cedente"
            Cod_Ocorrencia(41) = "Confirmação da alteração do número controle do Participante"
            Cod_Ocorrencia(42) = "Confirmação da alteração dos dados do Sacado"
            Cod_Ocorrencia(43) = "Confirmação da alteração dos dados do Sacador/Avalista"
            Cod_Ocorrencia(44) = "Título pago com cheque devolvido"
            Cod_Ocorrencia(45) = "Título pago com cheque compensado"
            Cod_Ocorrencia(46) = "Instrução para cancelar protesto confirmada"
            Cod_Ocorrencia(47) = "Instrução para protesto para fins falimentares confirmada"
            Cod_Ocorrencia(48) = "Confirmação de instrução de transferência de carteira/modalidade de cobrança"
            Cod_Ocorrencia(49) = "Alteração de contrato de cobrança"
            Cod_Ocorrencia(50) = "Título pago com cheque pendente de liquidação"
            Cod_Ocorrencia(51) = "Título DDA reconhecido pelo sacado"
            Cod_Ocorrencia(52) = "Título DDA não reconhecido pelo sacado"
            Cod_Ocorrencia(53) = "Título DDA recusado pela CIP"
            Cod_Ocorrencia(54) = "Confirmação da Instrução de Baixa de Título Negativado sem Protesto"

            ' Example: position 44 returns "Título pago com cheque devolvido" and position 55
            ' returns Nothing. A position outside 0 to 99 throws and is turned into "" below.
            Get_Ocorrencia_BB_240 = Cod_Ocorrencia(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_BB_240 = ""
        End Try

    End Function

    ''' <summary>
    ''' Labels here use the "NN-text" form, and the table's bounds of 0 to 100 make 100 a valid,
    ''' unassigned position. Assigned codes go up to 98, with wide gaps such as 47 to 71 and 73 to
    ''' 95 that return Nothing.
    ''' </summary>
    Public Function Get_Ocorrencia_BB(ByVal Nr_Posicao As Long) As String

        Dim Cod_Ocorrencia(0 To 100) As String

        Try
            Cod_Ocorrencia(2) = "02-Confirmacao de Entrada de Título"
            Cod_Ocorrencia(3) = "03-Comando recusado /ver posicao 087/088/"
            Cod_Ocorrencia(5) = "05-Liquidado sem registro (carteira 17-tipo4)"
            Cod_Ocorrencia(6) = "06-Liquidacao Normal"
            Cod_Ocorrencia(7) = "07-Liquidacao por Conta"
            Cod_Ocorrencia(8) = "08-Liquidacao por Saldo"
            Cod_Ocorrencia(9) = "09-Baixa de Titulo"
            Cod_Ocorrencia(10) = "10-Baixa Solicitada"
            Cod_Ocorrencia(11) = "11-Titulos em Ser /constara somente do arquivo de existência de cobranca, fornecido mediante solicitação do cliente"
            Cod_Ocorrencia(12) = "12-Abatimento Concedido"
            Cod_Ocorrencia(13) = "13-Abatimento Cancelado"
            Cod_Ocorrencia(14) = "14-Alteracao de Vencimento do título"
            Cod_Ocorrencia(15) = "15-Liquidacao em Cartorio"
            Cod_Ocorrencia(16) = "16-Confirmação de altyeração de juros de mora"
            Cod_Ocorrencia(19) = "19-Confirmacao de recebimento de instruções para protesto"
            Cod_Ocorrencia(20) = "20-Debito em Conta"
            Cod_Ocorrencia(21) = "21-Alteracao do Nome do Sacado"
            Cod_Ocorrencia(22) = "22-Alteracao do Endereco do Sacado"
            Cod_Ocorrencia(23) = "23-Indicacao de encaminhamento a cartório"
            Cod_Ocorrencia(24) = "24-Sustar Protesto"
            Cod_Ocorrencia(25) = "25-Dispensar Juros de mora"
            Cod_Ocorrencia(28) = "28-Manutencao de titulo vencido"
            Cod_Ocorrencia(31) = "31-Conceder desconto"
            Cod_Ocorrencia(32) = "32-Nao conceder desconto"
            Cod_Ocorrencia(33) = "33-Retificar desconto"
            Cod_Ocorrencia(34) = "34-Alterar data para desconto"
            Cod_Ocorrencia(35) = "35-Cobrar Multa"
            Cod_Ocorrencia(36) = "36-Dispensar Multa"
            Cod_Ocorrencia(37) = "37-Dispensar Indexador"
            Cod_Ocorrencia(38) = "38-Dispensar prazo limite para recebimento"
            Cod_Ocorrencia(39) = "39-Alterar prazo limite para recebimento"
            Cod_Ocorrencia(44) = "44-Título pago com cheque devolvido"
            Cod_Ocorrencia(46) = "46-Título pago com cheque, aguardando compensação"
            ' The only assigned code between 47 and 95, so a lookup of 72 succeeds while its
            ' neighbours 71 and 73 return Nothing.
            Cod_Ocorrencia(72) = "72-Alteracao de tipo de cobranca/específico para títulos das carteiras 11 e 17"
            Cod_Ocorrencia(96) = "96-Despesas de Protesto"
            Cod_Ocorrencia(97) = "97-Despesas de Sustacao de Protesto"
            Cod_Ocorrencia(98) = "98-Debito de Custas Antecipadas"

            ' Example: position 96 returns "96-Despesas de Protesto", position 100 returns
            ' Nothing, and position 101 throws and becomes "".
            Get_Ocorrencia_BB = Cod_Ocorrencia(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_BB = ""
        End Try

    End Function

    ''' <summary>
    ''' Comando chooses which group of reason texts is loaded, and Nr_Posicao then picks a reason
    ''' within that group. The same reason number means different things under different commands.
    ''' Reason 1 under command 6 is "01-liquidação normal", but under command 3 it is
    ''' "01-identificação inválida".
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_BB(ByVal Nr_Posicao As Long, ByVal Comando As String) As String

        Dim Cod_Ocorrencia(0 To 100) As String

        Try

            ' A non-numeric Comando, such as an empty string or letters, bypasses every group.
            ' Only the Else branch below runs in that case.
            If IsNumeric(Comando) Then
                ' Normalises the command through a Double, so "06" and " 6" both become "6".
                ' IsNumeric and CDbl follow the current culture. The Case values are Integers
                ' compared against this String, and VB compares them numerically. A fractional
                ' command such as "6.5" matches no Case.
                Comando = CStr(CDbl(Comando))

                ' A numeric command with no matching Case, for example 4 or 11, leaves the whole
                ' table unassigned. Every position from 0 to 100 then returns Nothing.
                Select Case Comando
                    ' Trace: Comando "06" becomes "6" and matches this Case. Nr_Posicao 2 then
                    ' returns "02-liquidação parcial", while Nr_Posicao 6 returns Nothing because
                    ' reason 6 is not assigned in this group.
                    Case 5, 6, 7, 8, 15
                        Cod_Ocorrencia(1) = "01-liquidação normal"
                        Cod_Ocorrencia(2) = "02-liquidação parcial"
                        Cod_Ocorrencia(3) = "03-liquidação por saldo"
                        Cod_Ocorrencia(4) = "04-liquidação com cheque a compensar"
                        Cod_Ocorrencia(5) = "05-liquidação de título sem registro (carteira 7 tipo 4)"
                        Cod_Ocorrencia(7) = "07-liquidação na apresentação"
                        Cod_Ocorrencia(9) = "09-liquidação em cartório"

                    ' This group uses slot 0 for a real reason text, so position 0 is meaningful
                    ' here, unlike in the liquidation group.
                    Case 2
                        Cod_Ocorrencia(0) = "00-por meio magnético"
                        Cod_Ocorrencia(11) = "11-por via convencional"
                        Cod_Ocorrencia(16) = "16-por alteração do código do cedente"
                        Cod_Ocorrencia(17) = "17-por alteração da variação"
                        Cod_Ocorrencia(18) = "18-por alteração da carteira"

                    ' Commands 9, 10 and 20 share one reason set. Reasons 46 and 47 carry
                    ' identical text, so a caller cannot tell them apart from the returned string
                    ' alone.
                    Case 9, 10, 20
                        Cod_Ocorrencia(0) = "00-solicitada pelo cliente"
                        Cod_Ocorrencia(15) = "15-protestado"
                        Cod_Ocorrencia(18) = "18-por alteração da carteira"
                        Cod_Ocorrencia(19) = "19-débito automático"
                        Cod_Ocorrencia(31) = "31-liquidado anteriormente"
                        Cod_Ocorrencia(32) = "32-habilitado em processo"
                        Cod_Ocorrencia(33) = "33-incobrável por nosso intermédio"
                        Cod_Ocorrencia(34) = "34-transferido para créditos em liquidação"
                        Cod_Ocorrencia(46) = "46-por alteração da variação"
                        Cod_Ocorrencia(47) = "47-por alteração da variação"
                        Cod_Ocorrencia(51) = "51-acerto"
                        Cod_Ocorrencia(90) = "90-baixa automática"

                    ' The largest group, holding rejection reasons from 1 to 99. Gaps at 66, 68,
                    ' 73 to 79 and 85 to 98 return Nothing, and 99 is the catch-all reason text.
                    Case 3
                        Cod_Ocorrencia(1) = "01-identificação inválida"
                        Cod_Ocorrencia(2) = "02-variação da carteira inválida"
                        Cod_Ocorrencia(3) = "03-valor dos juros por um dia inválido"
                        Cod_Ocorrencia(4) = "04-valor do desconto inválido"
                        Cod_Ocorrencia(5) = "05-espécie de título inválida para carteira/variação"
                        Cod_Ocorrencia(6) = "06-espécie de valor invariável inválido"
                        Cod_Ocorrencia(7) = "07-prefixo da agência usuária inválido"
                        Cod_Ocorrencia(8) = "08-valor do título/apólice inválido"
                        Cod_Ocorrencia(9) = "09-data de vencimento inválida"
                        Cod_Ocorrencia(10) = "10-fora do prazo/só admissível na carteira"
                        Cod_Ocorrencia(11) = "11-inexistência de margem para desconto"
                        Cod_Ocorrencia(12) = "12-o banco não tem agência na praça do sacado"
                        Cod_Ocorrencia(13) = "13-razões cadastrais"
                        Cod_Ocorrencia(14) = "14-sacado interligado com o sacador (só admissível em cobrança simples- cart. 11 e 17)"
                        Cod_Ocorrencia(15) = "15-Titulo sacado contra órgão do Poder Público (só admissível na carteira 11 e sem ordem de protesto)"
                        Cod_Ocorrencia(16) = "16-Titulo preenchido de forma irregular"
                        Cod_Ocorrencia(17) = "17-Titulo rasurado"
                        Cod_Ocorrencia(18) = "18-Endereco do sacado não localizado ou incompleto"
                        Cod_Ocorrencia(19) = "19-Codigo do cedente inválido"
                        Cod_Ocorrencia(20) = "20-Nome/endereço do cliente não informado (ECT)"
                        Cod_Ocorrencia(21) = "21-Carteira inválida"
                        Cod_Ocorrencia(22) = "22-Quantidade de valor variável inválida"
                        Cod_Ocorrencia(23) = "23-Faixa nosso-numero excedida"
                        Cod_Ocorrencia(24) = "24-Valor do abatimento inválido"
                        Cod_Ocorrencia(25) = "25-Novo numero do titulo dado pelo cedente inválido"
                        Cod_Ocorrencia(26) = "26-Valor do IOF de seguro inválido"
                        Cod_Ocorrencia(27) = "27-Nome do sacado/cedente inválido"
                        Cod_Ocorrencia(28) = "28-Data do novo vencimento inválida"
                        Cod_Ocorrencia(29) = "29-Endereco não informado"
                        Cod_Ocorrencia(30) = "30-Registro de título já liquidado (carteira 17-tipo 4)"
                        Cod_Ocorrencia(31) = "31-Numero do borderô inválido"
                        Cod_Ocorrencia(32) = "32-Nome da pessoa autorizada inválido"
                        Cod_Ocorrencia(33) = "33-Nosso número já existente"
                        Cod_Ocorrencia(34) = "34-Numero da prestação do contrato inválido"
                        Cod_Ocorrencia(35) = "35-percentual de desconto inválido"
                        Cod_Ocorrencia(36) = "36-Dias para fichamento de protesto inválido"
                        Cod_Ocorrencia(37) = "37-Data de emissão do título inválida"
                        Cod_Ocorrencia(38) = "38-Data do vencimento anterior à data da emissão do título"
                        Cod_Ocorrencia(39) = "39-Comando de alteração indevido para a carteira"
                        Cod_Ocorrencia(40) = "40-Tipo de moeda inválido"
                        Cod_Ocorrencia(41) = "41-Abatimento não permitido"
                        Cod_Ocorrencia(42) = "42-CEP/UF inválido/não compatíveis (ECT)"
                        Cod_Ocorrencia(43) = "43-Código de unidade variável incompatível com a data de emissão do título"
                        Cod_Ocorrencia(44) = "44-Dados para debito ao sacado inválidos"
                        Cod_Ocorrencia(45) = "45-Carteira/variacao encerrada"
                        Cod_Ocorrencia(46) = "46-Convenio encerrado"
                        Cod_Ocorrencia(47) = "47-Titulo tem valor diverso do informado"
                        Cod_Ocorrencia(48) = "48-Motivo de baixa invalido para a carteira"
                        Cod_Ocorrencia(49) = "49-Abatimento a cancelar não consta do título"
                        Cod_Ocorrencia(50) = "50-Comando incompatível com a carteira"
                        Cod_Ocorrencia(51) = "51-Codigo do convenente invalido"
                        Cod_Ocorrencia(52) = "52-Abatimento igual ou maior que o valor do titulo"
                        Cod_Ocorrencia(53) = "53-Titulo já se encontra na situação pretendida"
                        Cod_Ocorrencia(54) = "54-Titulo fora do prazo admitido para a conta 1"
                        Cod_Ocorrencia(55) = "55-Novo vencimento fora dos limites da carteira"
                        Cod_Ocorrencia(56) = "56-Titulo não pertence ao convenente"
                        Cod_Ocorrencia(57) = "57-Variacao incompatível com a carteira"
                        Cod_Ocorrencia(58) = "58-Impossivel a transferencia para a carteira indicada"
                        Cod_Ocorrencia(59) = "59-Titulo vencido em transferência para a carteira 51"
                        Cod_Ocorrencia(60) = "60-Titulo com prazo superior a 179 dias em transferencia para carteira 51"
                        Cod_Ocorrencia(61) = "61-Titulo já foi fichado para protesto"
                        Cod_Ocorrencia(62) = "62-Alteracao da situação de debito inválida para o código de responsabilidade"
                        Cod_Ocorrencia(63) = "63-DV do nosso número inválido"
                        Cod_Ocorrencia(64) = "64-Titulo não passível de débito/baixa - situação anormal"
                        Cod_Ocorrencia(65) = "65-Titulo com ordem de não protestar - não pode ser encaminhado a cartório"
                        Cod_Ocorrencia(67) = "67-Titulo/carne rejeitado"
                        Cod_Ocorrencia(69) = "69-Valor/Percentual de Juros Inválido"
                        Cod_Ocorrencia(70) = "70-Título já se encontra isento de juros"
                        Cod_Ocorrencia(71) = "71-Código de Juros Inválido"
                        Cod_Ocorrencia(72) = "72-Instrução de Protesto Recusada - Cartório/Cidade do Sacado não Protesta Títulos"
                        Cod_Ocorrencia(80) = "80-Nosso numero inválido"
                        Cod_Ocorrencia(81) = "81-Data para concessão do desconto inválida"
                        Cod_Ocorrencia(82) = "82-CEP do sacado inválido"
                        Cod_Ocorrencia(83) = "83-Carteira/variacao não localizada no cedente"
                        Cod_Ocorrencia(84) = "84-Titulo não localizado na existência"
                        Cod_Ocorrencia(99) = "99-Outros motivos"

                    ' Only reasons 0 and 52 are defined for this command. Any other in-range
                    ' position returns Nothing.
                    Case 72
                        Cod_Ocorrencia(0) = "00-transferência de título de cobrança simples para descontada ou vice-versa"
                        Cod_Ocorrencia(52) = "52-reembolso de título vendor ou descontado, quando ocorrerem reembolsos de títulos por falta de liquidação. Não há migração de carteira descontada para simples."

                End Select
            Else
                ' Only slot 0 is set, and to an empty string. For a non-numeric command, position
                ' 0 therefore gives "" while every other in-range position gives Nothing.
                Cod_Ocorrencia(0) = ""
            End If

            ' The lookup runs after the Select, so the bounds check applies to every branch. A
            ' position outside 0 to 100 ends in the Catch with "".
            Get_Motivo_Ocorrencia_BB = Cod_Ocorrencia(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Motivo_Ocorrencia_BB = ""
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Nr_Tipo_Documento selects between two tables. Type 1 gets the full occurrence list, and
    ''' every other value gets the three-entry list in Case Else. Nr_Posicao is then used as the
    ''' index into the chosen table.
    ''' </summary>
    Public Function Get_Ocorrencia_HSBC(ByVal Nr_Posicao As Long, ByVal Nr_Tipo_Documento As Long) As String

        Dim Cod_Ocorrencia(0 To 100) As String

        Try

            ' Example: type 1 with position 6 returns "06-Liquidação normal em dinheiro", while
            ' type 7 with position 6 returns "06-Retorno da Liquidação". Type 7 with position 2
            ' returns Nothing.
            Select Case Nr_Tipo_Documento
                Case 1

                    Cod_Ocorrencia(2) = "02-Entrada confirmada"
                    Cod_Ocorrencia(3) = "03-Entrada rejeitada ou Instrução rejeitada (Para esta ocorrência, será informado o código da rejeição nas posições 302 a 303 do registro Detalhe, do arquivo Retorno)."
                    Cod_Ocorrencia(6) = "06-Liquidação normal em dinheiro"
                    Cod_Ocorrencia(7) = "07-Liquidação por conta em dinheiro"
                    Cod_Ocorrencia(9) = "09-Baixa automática"
                    Cod_Ocorrencia(10) = "10-Baixado conforme instruções"
                    Cod_Ocorrencia(11) = "11-Títulos em ser (Conciliação Mensal)"
                    Cod_Ocorrencia(12) = "12-Abatimento concedido"
                    Cod_Ocorrencia(13) = "13-Abatimento cancelado"
                    Cod_Ocorrencia(14) = "14-Vencimento prorrogado"
                    Cod_Ocorrencia(15) = "15-Liquidação em cartório em dinheiro"
                    Cod_Ocorrencia(16) = "16-Liquidação - baixado/devolvido em data anterior dinheiro"
                    Cod_Ocorrencia(17) = "17-Entregue em cartório em .../... protocolo ..........."
                    Cod_Ocorrencia(18) = "18-Instrução automática de protesto"
                    Cod_Ocorrencia(21) = "21-Instrução de alteração de mora"
                    Cod_Ocorrencia(22) = "22-Instrução de protesto processada/re-emitida"
                    Cod_Ocorrencia(23) = "23-Cancelamento de protesto processado"
                    Cod_Ocorrencia(27) = "27-Número do cedente ou controle do participante alterado."
                    Cod_Ocorrencia(31) = "31-Liquidação normal em cheque/compensação/banco correspondente"
                    Cod_Ocorrencia(32) = "32-Liquidação em cartório em cheque"
                    Cod_Ocorrencia(33) = "33-Liquidação por conta em cheque"
                    Cod_Ocorrencia(36) = "36-Liquidação - baixado/devolvido em data anterior em cheque"
                    Cod_Ocorrencia(37) = "37-Baixa de título protestado"
                    Cod_Ocorrencia(38) = "38-Liquidação de título não registrado - em dinheiro (Cobrança Expressa ou Cobrança Diretiva)"
                    Cod_Ocorrencia(39) = "39-Liquidação de título não registrado - em cheque (Cobrança Expressa ou Cobrança Diretiva)"
                    Cod_Ocorrencia(49) = "49-Vencimento alterado para .../.../..."
                    Cod_Ocorrencia(69) = "69-Despesas/custas de cartório(complemento posições 176 a 188)"
                    Cod_Ocorrencia(70) = "70-Ressarcimento sobre títulos."
                    Cod_Ocorrencia(71) = "71-Ocorrência/Instrução não permitida para título em garantia de operação."
                    Cod_Ocorrencia(72) = "72-Concessão de Desconto Aceito."
                    Cod_Ocorrencia(73) = "73-Cancelamento Condição de Desconto Fixo Aceito"
                    Cod_Ocorrencia(74) = "74-Cancelamento de Desconto Diário Aceito."

                ' Case Else is chosen for every type other than 1, including 0 and any unexpected
                ' value. The three short labels therefore replace the full list whenever the type
                ' is not exactly 1.
                Case Else
                    'Registro Detalhe da Movimentação de Prestações
                    'Somente para Tipo de Documento "07" (Simples de Prestação)
                    Cod_Ocorrencia(6) = "06-Retorno da Liquidação"
                    Cod_Ocorrencia(7) = "07-Emissão Confirmada"
                    Cod_Ocorrencia(8) = "08-Parcela Rejeitada"

            End Select

            ' Bounds are 0 to 100 in both branches, so a position outside that range always ends
            ' in the Catch with "", regardless of document type.
            Get_Ocorrencia_HSBC = Cod_Ocorrencia(Nr_Posicao)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' The empty string marks failure here. In-range codes with no text still return
            ' Nothing, so callers that need to tell the two outcomes apart must test for both.
            Get_Ocorrencia_HSBC = ""
        End Try

    End Function

End Class
