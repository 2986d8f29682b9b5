' Turns the codes found in bank return files into readable Portuguese descriptions. There is one
' function per bank and per kind of code: either the occurrence itself or the reason given for it.
' Each function builds a new local table on every call and looks up the requested code in it. Four
' tables are indexed by the numeric code, while Get_Motivo_Ocorrencia_Sofisa scans a list of
' two-character codes. No state is shared, so the functions can be called in any order. A runtime
' error such as an index outside a table is passed to Trata_Erros and yields an empty string.
Imports jalneMex.Procedures
Imports nMivorio.Utils.Textos
Imports nMivorio.Utils.Arquivos

Partial Public Class Boleto

    '****************************************************************************************
    '* Rotina retorna a descrição da Ocorrência
    '****************************************************************************************
    Public Function Get_Motivo_Ocorrencia_Banrisul(ByVal Nr_Posicao As String) As String

        ' Indexed directly by the numeric code. Slots that get no description keep the default
        ' value Nothing, which VB string comparisons treat as equal to "".
        Dim Ocorrencia() As String

        ' Any runtime error below jumps to Trata_Erro instead of reaching the caller. For example,
        ' "-1" passes IsNumeric but then fails as an array index, and the caller gets "".
        On Error GoTo Trata_Erro

        ' Bounds 0 to 100 give 101 slots. Codes above 100 are not covered and raise an index error
        ' that the handler turns into "".
        ReDim Ocorrencia(100)

        ' Text that is not numeric, including an empty string, skips the table and returns ""
        ' without calling Trata_Erros.
        If IsNumeric(Nr_Posicao) Then

            ' Converting through Double and back to text drops leading zeros and surrounding
            ' spaces, so " 08" becomes "8" before it is used as an index.
            Nr_Posicao = CStr(CDbl(Nr_Posicao))

            ' Only the codes assigned below have text. An in-range code with no entry, such as 3
            ' or 6, returns Nothing rather than a message, and indexes 0 and 87 to 100 are empty
            ' as well.
            Ocorrencia(01) = "Código do Banco inválido"
            Ocorrencia(02) = "Agência/Conta/Número de Controle – Inválido Cobrança Partilhada"
            Ocorrencia(04) = "Código do movimento não permitido para a carteira"
            Ocorrencia(05) = "Código do movimento inválido"
            Ocorrencia(08) = "Nosso Número inválido"
            Ocorrencia(09) = "Nosso número duplicado"
            Ocorrencia(10) = "Carteira inválida"
            Ocorrencia(15) = "Características da cobrança incompatíveis - se a carteira e a moeda forem válidas e não existir"
            Ocorrencia(16) = "Data de vencimento inválida:"
            Ocorrencia(17) = "Data de vencimento anterior a data de emissão"
            Ocorrencia(18) = "Vencimento fora do prazo de operação"
            Ocorrencia(20) = "Valor do título inválido (não numérico)"
            Ocorrencia(21) = "Espécie do título inválida (arquivo de registro)"
            Ocorrencia(23) = "Aceite inválido - verifica conteúdo válido"
            Ocorrencia(24) = "Data de emissão inválida - verifica se a data é numérica e se está no formato válido"
            Ocorrencia(25) = "Data de emissão posterior a data de processamento"
            Ocorrencia(26) = "Código de juros de mora inválido"
            Ocorrencia(27) = "Valor/taxa de juros de mora inválido"
            Ocorrencia(28) = "Código do desconto inválido"
            Ocorrencia(29) = "Valor do desconto maior ou igual ao valor do título"
            Ocorrencia(30) = "Desconto a conceder não confere:"
            Ocorrencia(32) = "Valor do IOF inválido"
            Ocorrencia(33) = "Valor do abatimento inválido"
            Ocorrencia(34) = "Valor do abatimento maior ou igual ao valor do título"
            Ocorrencia(37) = "Código para protesto inválido - rejeita o título se o campo for diferente de branco, 0, 1 ou 3"
            Ocorrencia(38) = "Prazo para protesto inválido - se o código for '1' verifica se o campo é numérico"
            Ocorrencia(39) = "Pedido de protesto não permitido para o título - não permite protesto para as carteiras R, S, N e X"
            Ocorrencia(40) = "Título com ordem de protesto emitida (para retorno de alteração)"
            Ocorrencia(41) = "Pedido de cancelamento/sustação de protesto inválido"
            Ocorrencia(42) = "Código para baixa/devolução ou instrução inválido - verifica se o código é branco, 0, 1 ou 2"
            Ocorrencia(43) = "Prazo para baixa/devolução inválido - se o código é '1' verifica se o campo prazo é numérico"
            Ocorrencia(44) = "Código da moeda inválido"
            Ocorrencia(45) = "Nome do sacado inválido ou alteração do sacado não permitida"
            Ocorrencia(46) = "Tipo/número de inscrição do sacado inválido"
            Ocorrencia(47) = "Endereço não informado ou alteração de endereço não permitida"
            Ocorrencia(48) = "CEP inválido ou alteração de CEP não permitida"
            Ocorrencia(49) = "CEP sem praça de cobrança ou alteração de cidade não permitida"
            Ocorrencia(50) = "CEP referente a um Banco Correspondente"
            Ocorrencia(52) = "Unidade de Federação inválida ou alteração de UF não permitida"
            Ocorrencia(53) = "Tipo/Número de inscrição do Sacador/Avalista inválido"
            Ocorrencia(54) = "Sacador/Avalista não informado - para espécie AD o nome do Sacador é obrigatório"
            Ocorrencia(57) = "Código da multa inválido"
            Ocorrencia(58) = "Data da multa inválida"
            Ocorrencia(59) = "Valor/percentual da multa inválido"
            Ocorrencia(60) = "Movimento para título não cadastrado - alteração ou devolução"
            Ocorrencia(62) = "Tipo de impressão inválido - Segmento 3S"
            Ocorrencia(63) = "Entrada para título já cadastrado"
            Ocorrencia(79) = "Data de juros de mora inválido - valida data ou prazo na instrução de juros"
            Ocorrencia(80) = "Data do desconto inválida - valida data ou prazo da instrução de desconto"
            Ocorrencia(86) = "Seu número inválido (para retorno de alteração)."



            ' The normalized text is converted to Integer and used as the index. With "09", the
            ' result is the text stored at index 9.
            Get_Motivo_Ocorrencia_Banrisul = Ocorrencia(CInt(Nr_Posicao))
        Else
            ' Returned without calling Trata_Erros, so callers cannot tell a non-numeric input
            ' from a code with no text.
            Get_Motivo_Ocorrencia_Banrisul = ""
        End If

        Exit Function
Trata_Erro:
        ' The message joins the runtime error description with the name of the running method,
        ' read by reflection, so the report shows which lookup failed. The second argument is
        ' always passed empty.
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        ' After a reported error the caller gets "", the same value as for non-numeric input.
        Get_Motivo_Ocorrencia_Banrisul = ""
    End Function

    ''' <summary>
    ''' Each text starts with the code itself, e.g. "02..Entrada Confirmada", so a caller can show
    ''' code and meaning together. No IsNumeric test is made because the parameter is already a
    ''' Long.
    ''' </summary>
    Public Function Get_Ocorrencia_Bradesco(ByVal Nr_Posicao As Long) As String

        Dim Ocorrencia() As String

        ' Errors such as a code above 100, a negative code, or a Long too large for CInt are sent
        ' to the handler below.
        On Error GoTo Trata_Erro

        ' Indexes 0 to 100 are allowed. Codes 1, 4, 5, 7, 8 and the other gaps stay Nothing and
        ' come back as Nothing, not as "".
        ReDim Ocorrencia(100)

        ' Several texts refer to record positions 319 to 328, where the return record carries
        ' reason codes. This function only reports the position and does not read or decode those
        ' codes.
        Ocorrencia(2) = "02..Entrada Confirmada (verificar motivo na posição 319 a 328 )"
        Ocorrencia(3) = "03..Entrada Rejeitada ( verificar motivo na posição 319 a 328)"
        Ocorrencia(6) = "06..Liquidação normal (sem motivo)"
        Ocorrencia(9) = "09..Baixado Automat. via Arquivo (verificar motivo posição 319 a 328)"
        Ocorrencia(10) = "10..Baixado conforme instruções da Agência(verificar motivo pos.319 a 328)"
        Ocorrencia(11) = "11..Em Ser - Arquivo de Títulos pendentes (sem motivo)"
        Ocorrencia(12) = "12..Abatimento Concedido (sem motivo)"
        Ocorrencia(13) = "13..Abatimento Cancelado (sem motivo)"
        Ocorrencia(14) = "14..Vencimento Alterado (sem motivo)"
        Ocorrencia(15) = "15..Liquidação em Cartório (sem motivo)"
        Ocorrencia(16) = "16..Título Pago em Cheque – Vinculado"
        Ocorrencia(17) = "17..Liquidação após baixa ou Título não registrado (sem motivo)"
        Ocorrencia(18) = "18..Acerto de Depositária (sem motivo)"
        Ocorrencia(19) = "19..Confirmação Receb. Inst. de Protesto (verificar motivo pos.295 a 295)"
        Ocorrencia(20) = "20..Confirmação Recebimento Instrução Sustação de Protesto (sem motivo)"
        Ocorrencia(21) = "21..Acerto do Controle do Participante (sem motivo)"
        Ocorrencia(22) = "22..Título Com Pagamento Cancelado"
        Ocorrencia(23) = "23..Entrada do Título em Cartório (sem motivo)"
        Ocorrencia(24) = "24..Entrada rejeitada por CEP Irregular (verificar motivo pos.319 a 328)"
        Ocorrencia(27) = "27..Baixa Rejeitada (verificar motivo posição 319 a 328)"
        Ocorrencia(28) = "28..Débito de tarifas/custas (verificar motivo na posição 319 a 328)"
        Ocorrencia(29) = "29..Ocorrências do Sacado (NOVO)"
        Ocorrencia(30) = "30..Alteração de Outros Dados Rejeitados (verificar motivo pos.319 a 328)"
        Ocorrencia(32) = "32..Instrução Rejeitada (verificar motivo posição 319 a 328)"
        Ocorrencia(33) = "33..Confirmação Pedido Alteração Outros Dados (sem motivo)"
        Ocorrencia(34) = "34..Retirado de Cartório e Manutenção Carteira (sem motivo)"
        Ocorrencia(35) = "35..Desagendamento do débito automático (verificar motivos pos. 319 a 328)"
        ' Entries 40 and 55 use a single space after the code instead of the ".." separator used
        ' by the other entries. Code that splits the text on ".." would not find the separator in
        ' these two.
        Ocorrencia(40) = "40 Estorno de pagamento (Novo)"
        Ocorrencia(55) = "55 Sustado judicial (Novo)"
        Ocorrencia(68) = "68..Acerto dos dados do rateio de Crédito (verificar motivo posição de status do registro tipo 3)"
        Ocorrencia(69) = "69..Cancelamento dos dados do rateio (verificar motivo posição de status do registro tipo 3)"

        ' CInt raises an overflow error for a Long outside the Integer range. That error and an
        ' index above 100 both reach Trata_Erro and return "".
        Get_Ocorrencia_Bradesco = Ocorrencia(CInt(Nr_Posicao))

        Exit Function
Trata_Erro:
        ' Same reporting as in the other lookups: the error description plus the method name, with
        ' an empty second argument.
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Get_Ocorrencia_Bradesco = ""
    End Function

    ''' <summary>
    ''' Reason-code table for the same bank as Get_Ocorrencia_Bradesco, built the same way. Unlike
    ''' the occurrence tables, index 0 holds a message, so code 0 does not return Nothing here.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Bradesco(ByVal Nr_Posicao As Long) As String

        Dim Ocorrencia() As String

        On Error GoTo Trata_Erro

        ' Indexes above 90 are never filled, so codes 91 to 100 return Nothing. Codes above 100 go
        ' to the error handler.
        ReDim Ocorrencia(100)

        ' Code 0 is the only entry that reports success. Every other entry describes a rejection
        ' or a debit status.
        Ocorrencia(0) = "00..Ocorrência aceita"
        Ocorrencia(1) = "01..Código do Banco inválido"
        Ocorrencia(4) = "04..Código do movimento não permitido para a carteira (Novo)"
        Ocorrencia(15) = "15..Características da cobrança incompatíveis (Novo)"""
        Ocorrencia(17) = "17..Data de vencimento anterior a data de emissão"
        Ocorrencia(21) = "21..Espécie do Título inválido"
        Ocorrencia(24) = "24..Data da emissão inválida"
        Ocorrencia(27) = "27..Valor/taxa de juros mora inválido (Novo)"
        Ocorrencia(38) = "38..Prazo para protesto inválido"
        Ocorrencia(39) = "39..Pedido para protesto não permitido para título"
        Ocorrencia(43) = "43..Prazo para baixa e devolução inválido"
        Ocorrencia(45) = "45..Nome do Sacado inválido"
        Ocorrencia(46) = "46..Tipo/num. de inscrição do Sacado inválidos"
        Ocorrencia(47) = "47..Endereço do Sacado não informado"
        Ocorrencia(48) = "48..CEP Inválido"
        Ocorrencia(50) = "50..CEP referente a Banco correspondente"
        Ocorrencia(53) = "53..Nº de inscrição do Sacador/avalista inválidos (CPF/CNPJ)"
        Ocorrencia(54) = "54..Sacador/avalista não informado"
        Ocorrencia(67) = "67..Débito automático agendado"
        Ocorrencia(68) = "68..Débito não agendado - erro nos dados de remessa"
        Ocorrencia(69) = "69..Débito não agendado - Sacado não consta no cadastro de autorizante"
        Ocorrencia(70) = "70..Débito não agendado - Cedente não autorizado pelo Sacado"
        Ocorrencia(71) = "71..Débito não agendado - Cedente não participa da modalidade de déb.automático"
        Ocorrencia(72) = "72..Débito não agendado - Código de moeda diferente de R$"
        Ocorrencia(73) = "73..Débito não agendado - Data de vencimento inválida/vencida"
        Ocorrencia(75) = "75..Débito não agendado - Tipo do número de inscrição do sacado debitado inválido"
        Ocorrencia(76) = "76..Sacado Eletrônico DDA (NOVO)- Esse motivo somente será disponibilizado no arquivo retorno para as empresas cadastradas nessa condição."
        Ocorrencia(86) = "86..Seu número do documento inválido"
        Ocorrencia(89) = "89..Email Sacado não enviado – título com débito automático (Novo)"
        Ocorrencia(90) = "90..Email sacado não enviado – título de cobrança sem registro (Novo)"

        ' A Long is narrowed to Integer before indexing, so very large values fail in CInt rather
        ' than in the array access. Both failures end in the handler.
        Get_Motivo_Ocorrencia_Bradesco = Ocorrencia(CInt(Nr_Posicao))

        Exit Function
Trata_Erro:
        ' Errors are reported through Trata_Erros with this method's name, and the caller receives
        ' "".
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Get_Motivo_Ocorrencia_Bradesco = ""
    End Function

    ''' <summary>
    ''' Occurrence lookup built like the Bradesco one, but the texts carry no leading code.
    ''' </summary>
    Public Function Get_Ocorrencia_Sofisa(ByVal Nr_Posicao As Long) As String

        Dim Ocorrencia() As String

        On Error GoTo Trata_Erro

        ' The highest code used here is 99, which still fits within the 0 to 100 bounds.
        ReDim Ocorrencia(100)

        Ocorrencia(2) = "Entrada Confirmada"
        ' The "(*)" prefix is part of the returned text for codes 3, 15 and 16, so any screen or
        ' report showing the result shows it too.
        Ocorrencia(3) = "(*) Entrada Rejeitada"
        Ocorrencia(5) = "Campo Livre Alterado"
        Ocorrencia(6) = "Liquidação Normal"
        Ocorrencia(8) = "Liquidação em Cartório"
        Ocorrencia(9) = "Baixa Automática"
        Ocorrencia(10) = "Baixa por ter sido liquidado"
        Ocorrencia(12) = "Confirma Abatimento"
        Ocorrencia(13) = "Abatimento Cancelado"
        Ocorrencia(14) = "Vencimento Alterado"
        Ocorrencia(15) = "(*) Baixa Rejeitada"
        Ocorrencia(16) = "(*) Instrução Rejeitada"
        Ocorrencia(19) = "Confirma Recebimento de Ordem de Protesto"
        Ocorrencia(20) = "Confirma Recebimento de Ordem de Sustação"
        Ocorrencia(22) = "Seu número alterado"
        Ocorrencia(23) = "Título enviado para cartório"
        Ocorrencia(24) = "Confirma recebimento de ordem de não protestar"
        Ocorrencia(28) = "Débito de Tarifas/Custas – Correspondentes"
        Ocorrencia(40) = "Tarifa de Entrada (debitada na Liquidação)"
        Ocorrencia(43) = "Baixado por ter sido protestado"
        ' Codes 96 to 99 are far from the rest, and the slots between 44 and 95 stay Nothing.
        Ocorrencia(96) = "Tarifa Sobre Instruções – Mês anterior"
        Ocorrencia(97) = "Tarifa Sobre Baixas – Mês Anterior"
        Ocorrencia(98) = "Tarifa Sobre Entradas – Mês Anterior"
        Ocorrencia(99) = "Tarifa Sobre Instruções de Protesto/Sustação – Mês Anterior"

        ' A code between 0 and 100 with no entry returns Nothing. A code outside that range goes
        ' to the handler and returns "".
        Get_Ocorrencia_Sofisa = Ocorrencia(CInt(Nr_Posicao))

        Exit Function
Trata_Erro:
        ' The handler matches the other lookups: it reports the error with the method name and
        ' returns "".
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Get_Ocorrencia_Sofisa = ""
    End Function

    Public Function Get_Motivo_Ocorrencia_Sofisa(ByVal Nr_Posicao As String, ByVal Cod_Ocorrencia As Long) As String


        ' Reason codes may contain letters, e.g. "AA" or "G1", so they cannot serve as array
        ' indexes. They are stored as text at indexes 1 to 81 and found by comparison.
        Dim Motivo_Rejeicao() As String
        Dim Descricao_Rejeicao As String
        ' Loop counter over the code list. Index 0 is never checked because the loop starts at 1.
        Dim cons As Integer

        On Error GoTo Trata_Erro

        ' Bounds 0 to 200 give 201 slots, but only 1 to 81 are filled. The loop still visits all
        ' 200 slots from index 1.
        ReDim Motivo_Rejeicao(200)

        ' Starts empty, so an unknown code, or a code that never matches, returns "".
        Descricao_Rejeicao = ""

        ' Each code appears once. A new reason code needs both a slot here (up to index 200) and a
        ' matching line in the If chain inside the loop; otherwise it returns "".
        Motivo_Rejeicao(01) = "03"
        Motivo_Rejeicao(02) = "04"
        Motivo_Rejeicao(03) = "05"
        Motivo_Rejeicao(04) = "06"
        Motivo_Rejeicao(05) = "08"
        Motivo_Rejeicao(06) = "10"
        Motivo_Rejeicao(07) = "14"
        Motivo_Rejeicao(08) = "19"
        Motivo_Rejeicao(09) = "20"
        Motivo_Rejeicao(10) = "21"
        Motivo_Rejeicao(11) = "22"
        Motivo_Rejeicao(12) = "25"
        Motivo_Rejeicao(13) = "26"
        Motivo_Rejeicao(14) = "27"
        Motivo_Rejeicao(15) = "28"
        Motivo_Rejeicao(16) = "29"
        Motivo_Rejeicao(17) = "30"
        Motivo_Rejeicao(18) = "36"
        Motivo_Rejeicao(19) = "37"
        Motivo_Rejeicao(20) = "38"
        Motivo_Rejeicao(21) = "39"
        Motivo_Rejeicao(22) = "42"
        Motivo_Rejeicao(23) = "43"
        Motivo_Rejeicao(24) = "44"
        Motivo_Rejeicao(25) = "46"
        Motivo_Rejeicao(26) = "51"
        Motivo_Rejeicao(27) = "52"
        Motivo_Rejeicao(28) = "53"
        Motivo_Rejeicao(29) = "54"
        Motivo_Rejeicao(30) = "55"
        Motivo_Rejeicao(31) = "56"
        Motivo_Rejeicao(32) = "57"
        Motivo_Rejeicao(33) = "58"
        Motivo_Rejeicao(34) = "60"
        Motivo_Rejeicao(35) = "87"
        Motivo_Rejeicao(36) = "AA"
        Motivo_Rejeicao(37) = "AB"
        Motivo_Rejeicao(38) = "AE"
        Motivo_Rejeicao(39) = "AI"
        Motivo_Rejeicao(40) = "AJ"
        Motivo_Rejeicao(41) = "AL"
        Motivo_Rejeicao(42) = "AU"
        Motivo_Rejeicao(43) = "AV"
        Motivo_Rejeicao(44) = "AX"
        Motivo_Rejeicao(45) = "BC"
        Motivo_Rejeicao(46) = "BD"
        Motivo_Rejeicao(47) = "BE"
        Motivo_Rejeicao(48) = "BF"
        Motivo_Rejeicao(49) = "BG"
        Motivo_Rejeicao(50) = "BH"
        Motivo_Rejeicao(51) = "CC"
        Motivo_Rejeicao(52) = "CD"
        Motivo_Rejeicao(53) = "CE"
        Motivo_Rejeicao(54) = "CF"
        Motivo_Rejeicao(55) = "CG"
        Motivo_Rejeicao(56) = "CH"
        Motivo_Rejeicao(57) = "CJ"
        Motivo_Rejeicao(58) = "CK"
        Motivo_Rejeicao(59) = "CS"
        Motivo_Rejeicao(60) = "DA"
        Motivo_Rejeicao(61) = "DB"
        Motivo_Rejeicao(62) = "DC"
        Motivo_Rejeicao(63) = "DD"
        Motivo_Rejeicao(64) = "DE"
        Motivo_Rejeicao(65) = "DG"
        Motivo_Rejeicao(66) = "DH"
        Motivo_Rejeicao(67) = "DI"
        Motivo_Rejeicao(68) = "DJ"
        Motivo_Rejeicao(69) = "DM"
        Motivo_Rejeicao(70) = "DN"
        Motivo_Rejeicao(71) = "DP"
        Motivo_Rejeicao(72) = "DT"
        Motivo_Rejeicao(73) = "EB"
        Motivo_Rejeicao(74) = "G1"
        Motivo_Rejeicao(75) = "G2"
        Motivo_Rejeicao(76) = "G3"
        Motivo_Rejeicao(77) = "G4"
        Motivo_Rejeicao(78) = "HA"
        Motivo_Rejeicao(79) = "HB"
        Motivo_Rejeicao(80) = "HC"
        Motivo_Rejeicao(81) = "HD"

        ' The input is compared as text exactly as given, so "8" does not match "08" and callers
        ' must pass the two-character form. There is no early exit, but since the codes are unique
        ' at most one slot can match. An empty input equals the Nothing slots 82 to 200, yet none
        ' of the inner tests match Nothing, so the result is still "".
        For cons = 1 To Motivo_Rejeicao.Length - 1
            If Motivo_Rejeicao(cons) = Nr_Posicao Then
                ' After a slot matches, the same code is tested against each literal below to pick
                ' its text. With "AE", only the line for "AE" fires and the description becomes
                ' "Título não possui abatimento".
                If Motivo_Rejeicao(cons) = "03" Then Descricao_Rejeicao = "CEP inválido – Não temos cobrador – Cobrador não Localizado"
                If Motivo_Rejeicao(cons) = "04" Then Descricao_Rejeicao = "Sigla do Estado inválida"
                If Motivo_Rejeicao(cons) = "05" Then Descricao_Rejeicao = "Data de Vencimento inválida ou fora do prazo mínimo"
                If Motivo_Rejeicao(cons) = "06" Then Descricao_Rejeicao = "Código do Banco inválido"
                If Motivo_Rejeicao(cons) = "08" Then Descricao_Rejeicao = "Nome do sacado não informado"
                If Motivo_Rejeicao(cons) = "10" Then Descricao_Rejeicao = "Logradouro não informado"
                If Motivo_Rejeicao(cons) = "14" Then Descricao_Rejeicao = "Registro em duplicidade"
                If Motivo_Rejeicao(cons) = "19" Then Descricao_Rejeicao = "Data de desconto inválida ou maior que a data de vencimento"
                If Motivo_Rejeicao(cons) = "20" Then Descricao_Rejeicao = "Valor de IOF não numérico"
                If Motivo_Rejeicao(cons) = "21" Then Descricao_Rejeicao = "Movimento para título não cadastrado no sistema"
                If Motivo_Rejeicao(cons) = "22" Then Descricao_Rejeicao = "Valor de desconto + abatimento maior que o valor do título"
                If Motivo_Rejeicao(cons) = "25" Then Descricao_Rejeicao = "CNPJ ou CPF do sacado inválido (aceito com restrições)"
                If Motivo_Rejeicao(cons) = "26" Then Descricao_Rejeicao = "Espécie de documento inválida"
                If Motivo_Rejeicao(cons) = "27" Then Descricao_Rejeicao = "Data de emissão do título inválida"
                If Motivo_Rejeicao(cons) = "28" Then Descricao_Rejeicao = "Seu número não informado"
                If Motivo_Rejeicao(cons) = "29" Then Descricao_Rejeicao = "CEP é igual a espaço ou zeros; ou não numérico"
                If Motivo_Rejeicao(cons) = "30" Then Descricao_Rejeicao = "Valor do título não numérico ou inválido"
                If Motivo_Rejeicao(cons) = "36" Then Descricao_Rejeicao = "Valor de permanência (mora) não numérico"
                If Motivo_Rejeicao(cons) = "37" Then Descricao_Rejeicao = "Valor de permanência inconsistente, pois, dentro de um mês, será maior que o valor do título"
                If Motivo_Rejeicao(cons) = "38" Then Descricao_Rejeicao = "Valor de desconto/abatimento não numérico ou inválido"
                If Motivo_Rejeicao(cons) = "39" Then Descricao_Rejeicao = "Valor de abatimento não numérico"
                If Motivo_Rejeicao(cons) = "42" Then Descricao_Rejeicao = "Título já existente em nossos registros. Nosso número não aceito"
                If Motivo_Rejeicao(cons) = "43" Then Descricao_Rejeicao = "Título enviado em duplicidade nesse movimento"
                If Motivo_Rejeicao(cons) = "44" Then Descricao_Rejeicao = "Título zerado ou em branco; ou não numérico na remessa"
                If Motivo_Rejeicao(cons) = "46" Then Descricao_Rejeicao = "Título enviado fora da faixa de Nosso Número, estipulada para o cliente."
                If Motivo_Rejeicao(cons) = "51" Then Descricao_Rejeicao = "Tipo/Número de Inscrição Sacador/Avalista Inválido"
                If Motivo_Rejeicao(cons) = "52" Then Descricao_Rejeicao = "Sacador/Avalista não informado"
                If Motivo_Rejeicao(cons) = "53" Then Descricao_Rejeicao = "Prazo de vencimento do título excede ao da contratação"
                If Motivo_Rejeicao(cons) = "54" Then Descricao_Rejeicao = "Banco informado não é nosso correspondente 140-142"
                If Motivo_Rejeicao(cons) = "55" Then Descricao_Rejeicao = "Banco correspondente informado não cobra este CEP ou não possui faixas de CEP cadastradas"
                If Motivo_Rejeicao(cons) = "56" Then Descricao_Rejeicao = "Nosso número no correspondente não foi informado"
                If Motivo_Rejeicao(cons) = "57" Then Descricao_Rejeicao = "Remessa contendo duas instruções incompatíveis – não protestar e dias de protesto ou prazo para protesto inválido."
                If Motivo_Rejeicao(cons) = "58" Then Descricao_Rejeicao = "Entradas Rejeitadas – Reprovado no Represamento para Análise"
                If Motivo_Rejeicao(cons) = "60" Then Descricao_Rejeicao = "CNPJ/CPF do sacado inválido – título recusado"
                If Motivo_Rejeicao(cons) = "87" Then Descricao_Rejeicao = "Excede Prazo máximo entre emissão e vencimento"
                If Motivo_Rejeicao(cons) = "AA" Then Descricao_Rejeicao = "Serviço de cobrança inválido"
                If Motivo_Rejeicao(cons) = "AB" Then Descricao_Rejeicao = "Serviço de 0 ou 5 e banco cobrador <> zeros"
                If Motivo_Rejeicao(cons) = "AE" Then Descricao_Rejeicao = "Título não possui abatimento"
                If Motivo_Rejeicao(cons) = "AI" Then Descricao_Rejeicao = "Nossa carteira inválida"
                If Motivo_Rejeicao(cons) = "AJ" Then Descricao_Rejeicao = "Modalidade com bancos correspondentes inválida"
                If Motivo_Rejeicao(cons) = "AL" Then Descricao_Rejeicao = "Sacado impedido de entrar nesta cobrança"
                If Motivo_Rejeicao(cons) = "AU" Then Descricao_Rejeicao = "Data da ocorrência inválida"
                If Motivo_Rejeicao(cons) = "AV" Then Descricao_Rejeicao = "Valor da tarifa de cobrança inválida"
                If Motivo_Rejeicao(cons) = "AX" Then Descricao_Rejeicao = "Título em pagamento parcial"
                If Motivo_Rejeicao(cons) = "BC" Then Descricao_Rejeicao = "Análise gerencial-sacado inválido p/operação crédito"
                If Motivo_Rejeicao(cons) = "BD" Then Descricao_Rejeicao = "Análise gerencial-sacado inadimplente"
                If Motivo_Rejeicao(cons) = "BE" Then Descricao_Rejeicao = "Análise gerencial-sacado difere do exigido"
                If Motivo_Rejeicao(cons) = "BF" Then Descricao_Rejeicao = "Análise gerencial-vencto excede vencto da operação de crédito"
                If Motivo_Rejeicao(cons) = "BG" Then Descricao_Rejeicao = "Análise gerencial-sacado com baixa liquidez"
                If Motivo_Rejeicao(cons) = "BH" Then Descricao_Rejeicao = "Análise gerencial-sacado excede concentração"
                If Motivo_Rejeicao(cons) = "CC" Then Descricao_Rejeicao = "Valor de iof incompatível com a espécie documento"
                If Motivo_Rejeicao(cons) = "CD" Then Descricao_Rejeicao = "Efetivação de protesto sem agenda válida"
                If Motivo_Rejeicao(cons) = "CE" Then Descricao_Rejeicao = "Título não aceito - pessoa física"
                If Motivo_Rejeicao(cons) = "CF" Then Descricao_Rejeicao = "Excede prazo máximo da entrada ao vencimento"
                If Motivo_Rejeicao(cons) = "CG" Then Descricao_Rejeicao = "Título não aceito – por análise gerencial"
                If Motivo_Rejeicao(cons) = "CH" Then Descricao_Rejeicao = "Título em espera – em análise pelo banco"
                If Motivo_Rejeicao(cons) = "CJ" Then Descricao_Rejeicao = "Análise gerencial-vencto do titulo abaixo przcurto"
                If Motivo_Rejeicao(cons) = "CK" Then Descricao_Rejeicao = "Análise gerencial-vencto do titulo abaixo przlongo"
                If Motivo_Rejeicao(cons) = "CS" Then Descricao_Rejeicao = "Título rejeitado pela checagem de duplicatas"
                If Motivo_Rejeicao(cons) = "DA" Then Descricao_Rejeicao = "Análise gerencial – Entrada de Título Descontado com limite cancelado"
                If Motivo_Rejeicao(cons) = "DB" Then Descricao_Rejeicao = "Análise gerencial – Entrada de Título Descontado com limite vencido"
                If Motivo_Rejeicao(cons) = "DC" Then Descricao_Rejeicao = "Análise gerencial - cedente com limite cancelado"
                If Motivo_Rejeicao(cons) = "DD" Then Descricao_Rejeicao = "Análise gerencial – cedente é sacado e teve seu limite cancelado"
                If Motivo_Rejeicao(cons) = "DE" Then Descricao_Rejeicao = "Análise gerencial - apontamento no Serasa"
                If Motivo_Rejeicao(cons) = "DG" Then Descricao_Rejeicao = "Endereço sacador/avalista não informado"
                If Motivo_Rejeicao(cons) = "DH" Then Descricao_Rejeicao = "Cep do sacador/avalista não informado"
                If Motivo_Rejeicao(cons) = "DI" Then Descricao_Rejeicao = "Cidade do sacador/avalista não informado"
                If Motivo_Rejeicao(cons) = "DJ" Then Descricao_Rejeicao = "Estado do sacador/avalista inválido ou n informado"
                If Motivo_Rejeicao(cons) = "DM" Then Descricao_Rejeicao = "Cliente sem Código de Flash cadastrado no cobrador"
                If Motivo_Rejeicao(cons) = "DN" Then Descricao_Rejeicao = "Título Descontado com Prazo ZERO – Recusado"
                If Motivo_Rejeicao(cons) = "DP" Then Descricao_Rejeicao = "Data de Referência menor que a Data de Emissão do Título"
                If Motivo_Rejeicao(cons) = "DT" Then Descricao_Rejeicao = "Nosso Número do Correspondente não deve ser informado"
                ' The text names another bank even though it appears in this table. It is returned
                ' exactly as written.
                If Motivo_Rejeicao(cons) = "EB" Then Descricao_Rejeicao = "HSBC não aceita endereço de sacado com mais de 38 caracteres"
                If Motivo_Rejeicao(cons) = "G1" Then Descricao_Rejeicao = "Endereço do sacador incompleto ( lei 12.039)"
                If Motivo_Rejeicao(cons) = "G2" Then Descricao_Rejeicao = "Sacador impedido de movimentar"
                If Motivo_Rejeicao(cons) = "G3" Then Descricao_Rejeicao = "Concentração de cep não permitida"
                If Motivo_Rejeicao(cons) = "G4" Then Descricao_Rejeicao = "Valor do título não permitido"
                If Motivo_Rejeicao(cons) = "HA" Then Descricao_Rejeicao = "Serviço e Modalidade Incompatíveis"
                If Motivo_Rejeicao(cons) = "HB" Then Descricao_Rejeicao = "Inconsistências entre Registros Título e Sacador"
                If Motivo_Rejeicao(cons) = "HC" Then Descricao_Rejeicao = "Ocorrência não disponível"
                If Motivo_Rejeicao(cons) = "HD" Then Descricao_Rejeicao = "Título com Aceite"
            End If
        Next

        ' Holds the text of the single matching code, or "" when no slot matched.
        Get_Motivo_Ocorrencia_Sofisa = Descricao_Rejeicao

        Exit Function
Trata_Erro:
        ' Errors are reported with this method's name. The caller receives "", the same value as
        ' for an unknown code, so the two cases look alike.
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Get_Motivo_Ocorrencia_Sofisa = ""
    End Function

    '****************************************************************************************
    '* Rotina retorna a descrição da Ocorrência
    '****************************************************************************************
    Public Function Get_Ocorrencia_Sicredi(ByVal Nr_Posicao As Long) As String

        ' Indexed by the numeric code like the other occurrence tables. The texts are plain
        ' descriptions without the leading code.
        Dim Ocorrencia() As String

        On Error GoTo Trata_Erro

        ' Bounds 0 to 100. No code above 34 has text, so codes 35 to 100 return Nothing.
        ReDim Ocorrencia(100)

        ' Unlisted codes in range, such as 1, 4 or 5, also return Nothing instead of "".
        Ocorrencia(02) = "Entrada confirmada"
        Ocorrencia(03) = "Entrada rejeitada"
        Ocorrencia(06) = "Liquidação normal"
        Ocorrencia(09) = "Baixado automaticamente via arquivo"
        Ocorrencia(10) = "Baixado conforme instruções da cooperativa de crédito"
        Ocorrencia(12) = "Abatimento concedido"
        Ocorrencia(13) = "Abatimento Cancelado"
        Ocorrencia(14) = "Vencimento alterado"
        Ocorrencia(15) = "Liquidação em cartório"
        Ocorrencia(17) = "Liquidação após baixa"
        Ocorrencia(19) = "Confirmação de recebimento de instrução de protesto"
        Ocorrencia(20) = "Confirmação de recebimento de instrução de sustação de protesto"
        Ocorrencia(23) = "Entrada de título em cartório"
        Ocorrencia(24) = "Entrada rejeitada por CEP irregular"
        Ocorrencia(27) = "Baixa rejeitada"
        Ocorrencia(28) = "Tarifa"
        Ocorrencia(30) = "Alteração rejeitada"
        Ocorrencia(32) = "Instrução rejeitada"
        Ocorrencia(33) = "Confirmação de pedido de alteração de outros dados"
        Ocorrencia(34) = "Retirado de cartório e manutenção em carteira"

        ' A Long outside the Integer range fails in CInt, and an Integer above 100 or below 0
        ' fails as an index. Both errors reach Trata_Erro.
        Get_Ocorrencia_Sicredi = Ocorrencia(CInt(Nr_Posicao))

        Exit Function
Trata_Erro:
        ' Same reporting as the other lookups: the error description plus the method name, with ""
        ' returned.
        Trata_Erros(Err.Description & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Get_Ocorrencia_Sicredi = ""
    End Function

End Class
