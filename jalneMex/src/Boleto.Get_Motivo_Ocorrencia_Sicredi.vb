' Turns a two-character reason code from a Sicredi collection return into a Portuguese
' description. The one method builds a fixed table of known codes, scans it for the code it was
' given, and on each match picks the text through a chain of comparisons. When the accompanying
' occurrence code is 28, a second chain relabels some codes as fee descriptions. Unknown codes and
' any exception both give an empty string; the exception is first passed to Trata_Erros. The
' method uses only local variables, so calls can be made in any order and keep no state between
' them.
Imports nMivorio.Utils
Imports nMivorio.ServicosBancarios

Partial Public Class Boleto

#Region "Retornos"

#Region "Get_Motivo_Ocorrencia"

    ''' <summary>
    ''' Nr_Posicao is the reason code and must match a table entry exactly, including any trailing
    ''' space. Cod_Occurrence is read only to pick between the general meanings and the fee
    ''' meanings: the value 28 turns on the fee texts and any other value leaves only the general
    ''' texts. The result is built in Aux_Motivo and returned through the function name, so the last
    ''' assignment made during the scan is the one the caller gets.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Sicredi(ByVal Nr_Posicao As String,
                                                  ByVal Cod_Ocorrencia As Int64) As String

        ' Every step, including the table build and the scan, sits inside this block, so any
        ' exception ends in the Catch below and the caller gets an empty string rather than an
        ' exception.
        Try

            ' Declaring the array with 200 makes 201 slots, indexed 0 to 200. Only slots 1 to 152
            ' are filled below; slot 0 and slots 153 to 200 stay Nothing. The table is only the
            ' list of codes the loop will accept. The descriptions live in the If chains, so a
            ' code needs both a table entry and a matching If line to produce text.
            Dim Nr_Linha_Motivo(200) As String
            ' This stays empty unless a matching table entry also has a matching If line. That is
            ' why an unrecognised code, or a recognised fee code without occurrence 28, comes back
            ' empty.
            Dim Aux_Motivo As String = ""

            ' Numeric codes come first. The numbering has gaps, for example 06 and 11 to 13 are
            ' not listed, so those values find no entry and return an empty result.
            Nr_Linha_Motivo(1) = "01"
            Nr_Linha_Motivo(2) = "02"
            Nr_Linha_Motivo(3) = "03"
            Nr_Linha_Motivo(4) = "04"
            Nr_Linha_Motivo(5) = "05"
            Nr_Linha_Motivo(6) = "07"
            Nr_Linha_Motivo(7) = "08"
            Nr_Linha_Motivo(8) = "09"
            Nr_Linha_Motivo(9) = "10"
            Nr_Linha_Motivo(10) = "14"
            Nr_Linha_Motivo(11) = "15"
            Nr_Linha_Motivo(12) = "16"
            Nr_Linha_Motivo(13) = "17"
            Nr_Linha_Motivo(14) = "18"
            Nr_Linha_Motivo(15) = "20"
            Nr_Linha_Motivo(16) = "21"
            Nr_Linha_Motivo(17) = "22"
            Nr_Linha_Motivo(18) = "24"
            Nr_Linha_Motivo(19) = "29"
            Nr_Linha_Motivo(20) = "31"
            Nr_Linha_Motivo(21) = "33"
            Nr_Linha_Motivo(22) = "34"
            Nr_Linha_Motivo(23) = "36"
            Nr_Linha_Motivo(24) = "38"
            Nr_Linha_Motivo(25) = "39"
            Nr_Linha_Motivo(26) = "40"
            Nr_Linha_Motivo(27) = "41"
            Nr_Linha_Motivo(28) = "44"
            Nr_Linha_Motivo(29) = "45"
            Nr_Linha_Motivo(30) = "46"
            Nr_Linha_Motivo(31) = "47"
            Nr_Linha_Motivo(32) = "48"
            Nr_Linha_Motivo(33) = "49"
            Nr_Linha_Motivo(34) = "50"
            Nr_Linha_Motivo(35) = "60"
            Nr_Linha_Motivo(36) = "63"
            ' Single-letter codes are stored padded with a trailing space to fill the
            ' two-character field. A caller that trims the field and passes "A" finds no match and
            ' gets an empty result.
            Nr_Linha_Motivo(37) = "A "
            Nr_Linha_Motivo(38) = "D "
            ' Letter-plus-digit codes follow. Their position in the table has no effect on the
            ' result, because the loop checks every slot and each code maps to one general text.
            Nr_Linha_Motivo(39) = "A1"
            Nr_Linha_Motivo(40) = "A2"
            Nr_Linha_Motivo(41) = "A3"
            Nr_Linha_Motivo(42) = "A4"
            Nr_Linha_Motivo(43) = "A5"
            Nr_Linha_Motivo(44) = "A6"
            Nr_Linha_Motivo(45) = "A7"
            Nr_Linha_Motivo(46) = "A8"
            Nr_Linha_Motivo(47) = "B4"
            Nr_Linha_Motivo(48) = "B5"
            Nr_Linha_Motivo(49) = "B6"
            Nr_Linha_Motivo(50) = "B7"
            Nr_Linha_Motivo(51) = "B8"
            Nr_Linha_Motivo(52) = "B9"
            Nr_Linha_Motivo(53) = "C1"
            Nr_Linha_Motivo(54) = "C2"
            Nr_Linha_Motivo(55) = "C3"
            Nr_Linha_Motivo(56) = "C4"
            Nr_Linha_Motivo(57) = "C5"
            Nr_Linha_Motivo(58) = "C6"
            Nr_Linha_Motivo(59) = "C7"
            Nr_Linha_Motivo(60) = "C8"
            Nr_Linha_Motivo(61) = "C9"
            Nr_Linha_Motivo(62) = "D1"
            Nr_Linha_Motivo(63) = "D2"
            Nr_Linha_Motivo(64) = "D3"
            Nr_Linha_Motivo(65) = "D4"
            Nr_Linha_Motivo(66) = "D5"
            Nr_Linha_Motivo(67) = "D6"
            Nr_Linha_Motivo(68) = "D7"
            Nr_Linha_Motivo(69) = "D8"
            Nr_Linha_Motivo(70) = "D9"
            Nr_Linha_Motivo(71) = "E2"
            Nr_Linha_Motivo(72) = "E3"
            Nr_Linha_Motivo(73) = "E4"
            Nr_Linha_Motivo(74) = "E5"
            Nr_Linha_Motivo(75) = "E6"
            Nr_Linha_Motivo(76) = "E7"
            Nr_Linha_Motivo(77) = "E8"
            Nr_Linha_Motivo(78) = "E9"
            Nr_Linha_Motivo(79) = "F1"
            Nr_Linha_Motivo(80) = "F2"
            Nr_Linha_Motivo(81) = "F3"
            Nr_Linha_Motivo(82) = "F4"
            Nr_Linha_Motivo(83) = "F6"
            Nr_Linha_Motivo(84) = "F7"
            Nr_Linha_Motivo(85) = "F8"
            Nr_Linha_Motivo(86) = "F9"
            Nr_Linha_Motivo(87) = "G1"
            Nr_Linha_Motivo(88) = "G2"
            Nr_Linha_Motivo(89) = "G3"
            Nr_Linha_Motivo(90) = "G4"
            Nr_Linha_Motivo(91) = "G5"
            Nr_Linha_Motivo(92) = "G6"
            Nr_Linha_Motivo(93) = "G7"
            Nr_Linha_Motivo(94) = "G8"
            Nr_Linha_Motivo(95) = "G9"
            Nr_Linha_Motivo(96) = "H1"
            Nr_Linha_Motivo(97) = "H2"
            Nr_Linha_Motivo(98) = "H3"
            Nr_Linha_Motivo(99) = "H4"
            Nr_Linha_Motivo(100) = "H5"
            Nr_Linha_Motivo(101) = "H6"
            Nr_Linha_Motivo(102) = "H7"
            Nr_Linha_Motivo(103) = "H8"
            Nr_Linha_Motivo(104) = "H9"
            Nr_Linha_Motivo(105) = "I1"
            Nr_Linha_Motivo(106) = "I2"
            Nr_Linha_Motivo(107) = "I3"
            Nr_Linha_Motivo(108) = "I4"
            Nr_Linha_Motivo(109) = "I5"
            Nr_Linha_Motivo(110) = "I6"
            Nr_Linha_Motivo(111) = "I7"
            Nr_Linha_Motivo(112) = "I8"
            Nr_Linha_Motivo(113) = "I9"
            Nr_Linha_Motivo(114) = "J1"
            Nr_Linha_Motivo(115) = "J2"
            Nr_Linha_Motivo(116) = "J3"
            Nr_Linha_Motivo(117) = "J4"
            Nr_Linha_Motivo(118) = "J5"
            Nr_Linha_Motivo(119) = "J6"
            Nr_Linha_Motivo(120) = "J7"
            Nr_Linha_Motivo(121) = "J8"
            Nr_Linha_Motivo(122) = "J9"
            Nr_Linha_Motivo(123) = "K1"
            Nr_Linha_Motivo(124) = "K2"
            Nr_Linha_Motivo(125) = "K3"
            Nr_Linha_Motivo(126) = "K4"
            Nr_Linha_Motivo(127) = "K5"
            Nr_Linha_Motivo(128) = "K6"
            Nr_Linha_Motivo(129) = "K7"
            Nr_Linha_Motivo(130) = "K8"
            Nr_Linha_Motivo(131) = "K9"
            Nr_Linha_Motivo(132) = "L1"
            Nr_Linha_Motivo(133) = "L2"
            Nr_Linha_Motivo(134) = "L3"
            Nr_Linha_Motivo(135) = "L4"
            Nr_Linha_Motivo(136) = "L5"
            Nr_Linha_Motivo(137) = "X1"
            Nr_Linha_Motivo(138) = "X2"
            Nr_Linha_Motivo(139) = "X3"
            Nr_Linha_Motivo(140) = "X4"
            Nr_Linha_Motivo(141) = "X5"
            ' These three repeat codes that are already in slots 3, 4 and 7. So "03", "04" and
            ' "08" match twice during the scan, and each match runs the same assignments again.
            ' The result is the same text either way. With occurrence 28, the fee text wins on
            ' both passes.
            Nr_Linha_Motivo(142) = "03"
            Nr_Linha_Motivo(143) = "04"
            Nr_Linha_Motivo(144) = "08"
            ' From here on the codes have no line in the general chain, only in the fee block. For
            ' example, "A9" with occurrence 28 returns "Tarifa de manutenção de título vencido",
            ' but "A9" with occurrence 6 matches the table, sets nothing and returns an empty
            ' string.
            Nr_Linha_Motivo(145) = "A9"
            Nr_Linha_Motivo(146) = "B1"
            Nr_Linha_Motivo(147) = "B2"
            Nr_Linha_Motivo(148) = "B3"
            Nr_Linha_Motivo(149) = "F5"
            Nr_Linha_Motivo(150) = "E1"
            Nr_Linha_Motivo(151) = "S4"
            Nr_Linha_Motivo(152) = "S5"

            ' The loop runs over every slot from 1 to Length - 1, which is 200, and never stops
            ' early on a match. The duplicate entries in slots 142 to 144 are therefore visited as
            ' well. Slots past 152 hold Nothing and take part in the comparison below.
            For V_Cont = 1 To Nr_Linha_Motivo.Length - 1

                ' The whole two-character value is compared for equality. Only slots whose code
                ' equals Nr_Posicao go on to the description chain; all other slots leave
                ' Aux_Motivo untouched.
                If Nr_Linha_Motivo(V_Cont) = Nr_Posicao Then
                    ' These are separate If statements, not ElseIf, so every line is evaluated on
                    ' each match. Each code appears once in this general chain, so at most one of
                    ' these lines assigns a value for a given code.
                    If Nr_Linha_Motivo(V_Cont) = "01" Then Aux_Motivo = "Código do banco inválido"
                    If Nr_Linha_Motivo(V_Cont) = "02" Then Aux_Motivo = "Código do registro detalhe inválido"
                    If Nr_Linha_Motivo(V_Cont) = "03" Then Aux_Motivo = "Código da ocorrência inválido"
                    If Nr_Linha_Motivo(V_Cont) = "04" Then Aux_Motivo = "Código de ocorrência não permitida para a carteira"
                    If Nr_Linha_Motivo(V_Cont) = "05" Then Aux_Motivo = "Código de ocorrência não numérico"
                    If Nr_Linha_Motivo(V_Cont) = "07" Then Aux_Motivo = "Cooperativa/agência/conta/dígito inválidos"
                    If Nr_Linha_Motivo(V_Cont) = "08" Then Aux_Motivo = "Nosso número inválido"
                    If Nr_Linha_Motivo(V_Cont) = "09" Then Aux_Motivo = "Nosso número duplicado"
                    If Nr_Linha_Motivo(V_Cont) = "10" Then Aux_Motivo = "Carteira inválida"
                    If Nr_Linha_Motivo(V_Cont) = "14" Then Aux_Motivo = "Título protestado"
                    If Nr_Linha_Motivo(V_Cont) = "15" Then Aux_Motivo = "Cooperativa/carteira/agência/conta/nosso número inválidos"
                    If Nr_Linha_Motivo(V_Cont) = "16" Then Aux_Motivo = "Data de vencimento inválida"
                    If Nr_Linha_Motivo(V_Cont) = "17" Then Aux_Motivo = "Data de vencimento anterior à data de emissão"
                    If Nr_Linha_Motivo(V_Cont) = "18" Then Aux_Motivo = "Vencimento fora do prazo de operação"
                    If Nr_Linha_Motivo(V_Cont) = "20" Then Aux_Motivo = "Valor do título inválido"
                    If Nr_Linha_Motivo(V_Cont) = "21" Then Aux_Motivo = "Espécie do título inválida"
                    If Nr_Linha_Motivo(V_Cont) = "22" Then Aux_Motivo = "Espécie não permitida para a carteira"
                    If Nr_Linha_Motivo(V_Cont) = "24" Then Aux_Motivo = "Data de emissão inválida"
                    If Nr_Linha_Motivo(V_Cont) = "29" Then Aux_Motivo = "Valor do desconto maior/igual ao valor do título"
                    If Nr_Linha_Motivo(V_Cont) = "31" Then Aux_Motivo = "Concessão de desconto - existe desconto anterior"
                    If Nr_Linha_Motivo(V_Cont) = "33" Then Aux_Motivo = "Valor do abatimento inválido"
                    If Nr_Linha_Motivo(V_Cont) = "34" Then Aux_Motivo = "Valor do abatimento maior/igual ao valor do título"
                    If Nr_Linha_Motivo(V_Cont) = "36" Then Aux_Motivo = "Concessão de abatimento - existe abatimento anterior"
                    If Nr_Linha_Motivo(V_Cont) = "38" Then Aux_Motivo = "Prazo para protesto inválido"
                    If Nr_Linha_Motivo(V_Cont) = "39" Then Aux_Motivo = "Pedido para protesto não permitido para o título"
                    If Nr_Linha_Motivo(V_Cont) = "40" Then Aux_Motivo = "Título com ordem de protesto emitida"
                    If Nr_Linha_Motivo(V_Cont) = "41" Then Aux_Motivo = "Pedido cancelamento/sustação sem instrução de protesto"
                    If Nr_Linha_Motivo(V_Cont) = "44" Then Aux_Motivo = "Cooperativa de crédito/agência cedente não prevista"
                    If Nr_Linha_Motivo(V_Cont) = "45" Then Aux_Motivo = "Nome do sacado inválido"
                    If Nr_Linha_Motivo(V_Cont) = "46" Then Aux_Motivo = "Tipo/número de inscrição do sacado inválidos"
                    If Nr_Linha_Motivo(V_Cont) = "47" Then Aux_Motivo = "Endereço do sacado não informado"
                    If Nr_Linha_Motivo(V_Cont) = "48" Then Aux_Motivo = "CEP irregular"
                    If Nr_Linha_Motivo(V_Cont) = "49" Then Aux_Motivo = "Número de Inscrição do sacador/avalista inválido"
                    If Nr_Linha_Motivo(V_Cont) = "50" Then Aux_Motivo = "Sacador/avalista não informado"
                    If Nr_Linha_Motivo(V_Cont) = "60" Then Aux_Motivo = "Movimento para título não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "63" Then Aux_Motivo = "Entrada para título já cadastrado"
                    'Seguem Nova Códigos conforme e-mail de 26/06/2008
                    If Nr_Linha_Motivo(V_Cont) = "A " Then Aux_Motivo = "Aceito"
                    ' The two padded single-letter codes carry a plain accepted or discarded
                    ' verdict instead of a rejection reason. They still go through the same lookup
                    ' as every other entry.
                    If Nr_Linha_Motivo(V_Cont) = "D " Then Aux_Motivo = "Desprezado"
                    If Nr_Linha_Motivo(V_Cont) = "A1" Then Aux_Motivo = "Praça do sacado não cadastrada"
                    If Nr_Linha_Motivo(V_Cont) = "A2" Then Aux_Motivo = "Tipo de cobrança do título divergente com a praça do sacado."
                    If Nr_Linha_Motivo(V_Cont) = "A3" Then Aux_Motivo = "Cooperativa/agência depositária divergente: atualiza o cadastro de praças da Coop./agência cedente"
                    If Nr_Linha_Motivo(V_Cont) = "A4" Then Aux_Motivo = "Cedente não cadastrado ou possui CGC/CIC inválido"
                    If Nr_Linha_Motivo(V_Cont) = "A5" Then Aux_Motivo = "Sacado não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "A6" Then Aux_Motivo = "Data da instrução/ocorrência inválida"
                    If Nr_Linha_Motivo(V_Cont) = "A7" Then Aux_Motivo = "Ocorrência não pode ser comandada"
                    ' A8, H5, H6 and H8 describe settlements received outside the SICREDI network.
                    ' The X1 to X5 lines further down describe the matching regularisation
                    ' entries.
                    If Nr_Linha_Motivo(V_Cont) = "A8" Then Aux_Motivo = "Recebimento da liquidação fora da rede SICREDI - via compensação eletrônica"
                    If Nr_Linha_Motivo(V_Cont) = "B4" Then Aux_Motivo = "Tipo de moeda inválido"
                    If Nr_Linha_Motivo(V_Cont) = "B5" Then Aux_Motivo = "Tipo de desconto/juros inválido"
                    If Nr_Linha_Motivo(V_Cont) = "B6" Then Aux_Motivo = "Mensagem padrão não cadastrada"
                    If Nr_Linha_Motivo(V_Cont) = "B7" Then Aux_Motivo = "Seu número inválido"
                    If Nr_Linha_Motivo(V_Cont) = "B8" Then Aux_Motivo = "Percentual de multa inválido"
                    If Nr_Linha_Motivo(V_Cont) = "B9" Then Aux_Motivo = "Valor ou percentual de juros inválido"
                    If Nr_Linha_Motivo(V_Cont) = "C1" Then Aux_Motivo = "Data limite para concessão de desconto inválida"
                    If Nr_Linha_Motivo(V_Cont) = "C2" Then Aux_Motivo = "Aceite do título inválido"
                    ' The text for C3 refers to instruction 31. It is returned exactly as written
                    ' and is not looked up against any instruction code.
                    If Nr_Linha_Motivo(V_Cont) = "C3" Then Aux_Motivo = "Campo alterado na instrução 31 – alteração de outros dados inválido"
                    If Nr_Linha_Motivo(V_Cont) = "C4" Then Aux_Motivo = "Título ainda não foi confirmado pela centralizadora"
                    If Nr_Linha_Motivo(V_Cont) = "C5" Then Aux_Motivo = "Título rejeitado pela centralizadora"
                    If Nr_Linha_Motivo(V_Cont) = "C6" Then Aux_Motivo = "Título já liquidado"
                    If Nr_Linha_Motivo(V_Cont) = "C7" Then Aux_Motivo = "Título já baixado"
                    If Nr_Linha_Motivo(V_Cont) = "C8" Then Aux_Motivo = "Existe mesma instrução pendente de confirmação para este título"
                    If Nr_Linha_Motivo(V_Cont) = "C9" Then Aux_Motivo = "Instrução prévia de concessão de abatimento não existe ou não confirmada"
                    If Nr_Linha_Motivo(V_Cont) = "D1" Then Aux_Motivo = "Título dentro do prazo de vencimento (em dia)"
                    If Nr_Linha_Motivo(V_Cont) = "D2" Then Aux_Motivo = "Espécie de documento não permite protesto de título"
                    If Nr_Linha_Motivo(V_Cont) = "D3" Then Aux_Motivo = "Título possui instrução de baixa pendente de confirmação"
                    If Nr_Linha_Motivo(V_Cont) = "D4" Then Aux_Motivo = "Quantidade de mensagens padrão excede o limite permitido"
                    If Nr_Linha_Motivo(V_Cont) = "D5" Then Aux_Motivo = "Quantidade inválida no pedido de bloquetos pré-impressos da cobrança sem registro"
                    If Nr_Linha_Motivo(V_Cont) = "D6" Then Aux_Motivo = "Tipo de impressão inválida para cobrança sem registro"
                    If Nr_Linha_Motivo(V_Cont) = "D7" Then Aux_Motivo = "Cidade ou Estado do sacado não informado"
                    If Nr_Linha_Motivo(V_Cont) = "D8" Then Aux_Motivo = "Seqüência para composição do nosso número do ano atual esgotada"
                    If Nr_Linha_Motivo(V_Cont) = "D9" Then Aux_Motivo = "Registro mensagem para título não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "E2" Then Aux_Motivo = "Registro complementar ao cadastro do título da cobrança com e sem registro não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "E3" Then Aux_Motivo = "Tipo de postagem inválido, diferente de S, N e branco"
                    If Nr_Linha_Motivo(V_Cont) = "E4" Then Aux_Motivo = "Pedido de bloquetos pré-impressos"
                    If Nr_Linha_Motivo(V_Cont) = "E5" Then Aux_Motivo = "Confirmação/rejeição para pedidos de bloquetos não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "E6" Then Aux_Motivo = "Sacador/avalista não cadastrado"
                    If Nr_Linha_Motivo(V_Cont) = "E7" Then Aux_Motivo = "Informação para atualização do valor do título para protesto inválido"
                    If Nr_Linha_Motivo(V_Cont) = "E8" Then Aux_Motivo = "Tipo de impressão inválido, diferente de A, B e branco"
                    If Nr_Linha_Motivo(V_Cont) = "E9" Then Aux_Motivo = "Código do sacado do título divergente com o código da cooperativa de crédito"
                    If Nr_Linha_Motivo(V_Cont) = "F1" Then Aux_Motivo = "Liquidado no sistema do cliente"
                    If Nr_Linha_Motivo(V_Cont) = "F2" Then Aux_Motivo = "Baixado no sistema do cliente"
                    If Nr_Linha_Motivo(V_Cont) = "F3" Then Aux_Motivo = "Instrução inválida, este título está caucionado"
                    If Nr_Linha_Motivo(V_Cont) = "F4" Then Aux_Motivo = "Instrução fixa com caracteres inválidos"
                    If Nr_Linha_Motivo(V_Cont) = "F6" Then Aux_Motivo = "Nosso número / número da parcela fora de seqüência – total de parcelas inválido"
                    If Nr_Linha_Motivo(V_Cont) = "F7" Then Aux_Motivo = "Falta de comprovante de prestação de serviço"
                    If Nr_Linha_Motivo(V_Cont) = "F8" Then Aux_Motivo = "Nome do cedente incompleto / incorreto."
                    If Nr_Linha_Motivo(V_Cont) = "F9" Then Aux_Motivo = "CNPJ / CPF incompatível com o nome do sacado / sacador avalista"
                    If Nr_Linha_Motivo(V_Cont) = "G1" Then Aux_Motivo = "CNPJ / CPF do sacador Incompatível com a espécie"
                    If Nr_Linha_Motivo(V_Cont) = "G2" Then Aux_Motivo = "Título aceito: sem a assinatura do sacado"
                    If Nr_Linha_Motivo(V_Cont) = "G3" Then Aux_Motivo = "Título aceito: rasurado ou rasgado"
                    If Nr_Linha_Motivo(V_Cont) = "G4" Then Aux_Motivo = "Título aceito: falta título (cooperativa/ag. cedente deverá enviá-lo)"
                    If Nr_Linha_Motivo(V_Cont) = "G5" Then Aux_Motivo = "Praça de pagamento incompatível com o endereço"
                    If Nr_Linha_Motivo(V_Cont) = "G6" Then Aux_Motivo = "Título aceito: sem endosso ou cedente irregular"
                    If Nr_Linha_Motivo(V_Cont) = "G7" Then Aux_Motivo = "Título aceito: valor por extenso diferente do valor numérico"
                    If Nr_Linha_Motivo(V_Cont) = "G8" Then Aux_Motivo = "Saldo maior que o valor do título"
                    If Nr_Linha_Motivo(V_Cont) = "G9" Then Aux_Motivo = "Tipo de endosso inválido"
                    If Nr_Linha_Motivo(V_Cont) = "H1" Then Aux_Motivo = "Nome do sacador incompleto / Incorreto"
                    If Nr_Linha_Motivo(V_Cont) = "H2" Then Aux_Motivo = "Sustação judicial"
                    If Nr_Linha_Motivo(V_Cont) = "H3" Then Aux_Motivo = "Sacado não encontrado"
                    If Nr_Linha_Motivo(V_Cont) = "H4" Then Aux_Motivo = "Alteração de carteira"
                    ' The wording of H5, H6 and H8 differs only in the part after the dash, so
                    ' callers that compare on the returned text must match the full string, not a
                    ' prefix.
                    If Nr_Linha_Motivo(V_Cont) = "H5" Then Aux_Motivo = "Recebimento de liquidação fora da rede SICREDI – VLB Inferior – Via Compensação"
                    If Nr_Linha_Motivo(V_Cont) = "H6" Then Aux_Motivo = "Recebimento de liquidação fora da rede SICREDI – VLB Superior – Via Compensação"
                    If Nr_Linha_Motivo(V_Cont) = "H7" Then Aux_Motivo = "Espécie de documento necessita cedente ou avalista PJ"
                    If Nr_Linha_Motivo(V_Cont) = "H8" Then Aux_Motivo = "Recebimento de liquidação fora da rede SICREDI – Contingência Via Compe"
                    If Nr_Linha_Motivo(V_Cont) = "H9" Then Aux_Motivo = "Dados do título não conferem com disquete"
                    If Nr_Linha_Motivo(V_Cont) = "I1" Then Aux_Motivo = "Sacado e sacador avalista são a mesma pessoa"
                    If Nr_Linha_Motivo(V_Cont) = "I2" Then Aux_Motivo = "Aguardar um dia útil após o vencimento para protestar"
                    If Nr_Linha_Motivo(V_Cont) = "I3" Then Aux_Motivo = "Data do vencimento rasurada"
                    If Nr_Linha_Motivo(V_Cont) = "I4" Then Aux_Motivo = "Vencimento – extenso não confere com número"
                    If Nr_Linha_Motivo(V_Cont) = "I5" Then Aux_Motivo = "Falta data de vencimento no título"
                    If Nr_Linha_Motivo(V_Cont) = "I6" Then Aux_Motivo = "DM/DMI sem comprovante autenticado ou declaração"
                    If Nr_Linha_Motivo(V_Cont) = "I7" Then Aux_Motivo = "Comprovante ilegível para conferência e microfilmagem"
                    If Nr_Linha_Motivo(V_Cont) = "I8" Then Aux_Motivo = "Nome solicitado não confere com emitente ou sacado"
                    If Nr_Linha_Motivo(V_Cont) = "I9" Then Aux_Motivo = "Confirmar se são 2 emitentes. Se sim, indicar os dados dos 2"
                    If Nr_Linha_Motivo(V_Cont) = "J1" Then Aux_Motivo = "Endereço do sacado igual ao do sacador ou do portador"
                    If Nr_Linha_Motivo(V_Cont) = "J2" Then Aux_Motivo = "Endereço do apresentante incompleto ou não informado"
                    If Nr_Linha_Motivo(V_Cont) = "J3" Then Aux_Motivo = "Rua/número inexistente no endereço"
                    If Nr_Linha_Motivo(V_Cont) = "J4" Then Aux_Motivo = "Falta endosso do favorecido para o apresentante"
                    If Nr_Linha_Motivo(V_Cont) = "J5" Then Aux_Motivo = "Data da emissão rasurada"
                    If Nr_Linha_Motivo(V_Cont) = "J6" Then Aux_Motivo = "Falta assinatura do sacador no título"
                    If Nr_Linha_Motivo(V_Cont) = "J7" Then Aux_Motivo = "Nome do apresentante não informado/incompleto/incorreto"
                    If Nr_Linha_Motivo(V_Cont) = "J8" Then Aux_Motivo = "Erro de preenchimento do titulo"
                    If Nr_Linha_Motivo(V_Cont) = "J9" Then Aux_Motivo = "Titulo com direito de regresso vencido"
                    If Nr_Linha_Motivo(V_Cont) = "K1" Then Aux_Motivo = "Titulo apresentado em duplicidade"
                    If Nr_Linha_Motivo(V_Cont) = "K2" Then Aux_Motivo = "Titulo já protestado"
                    If Nr_Linha_Motivo(V_Cont) = "K3" Then Aux_Motivo = "Letra de cambio vencida – falta aceite do sacado"
                    If Nr_Linha_Motivo(V_Cont) = "K4" Then Aux_Motivo = "Falta declaração de saldo assinada no título"
                    If Nr_Linha_Motivo(V_Cont) = "K5" Then Aux_Motivo = "Contrato de cambio – Falta conta gráfica"
                    If Nr_Linha_Motivo(V_Cont) = "K6" Then Aux_Motivo = "Ausência do documento físico"
                    If Nr_Linha_Motivo(V_Cont) = "K7" Then Aux_Motivo = "Sacado falecido"
                    If Nr_Linha_Motivo(V_Cont) = "K8" Then Aux_Motivo = "Sacado apresentou quitação do título"
                    If Nr_Linha_Motivo(V_Cont) = "K9" Then Aux_Motivo = "Título de outra jurisdição territorial"
                    If Nr_Linha_Motivo(V_Cont) = "L1" Then Aux_Motivo = "Título com emissão anterior a concordata do sacado"
                    If Nr_Linha_Motivo(V_Cont) = "L2" Then Aux_Motivo = "Sacado consta na lista de falência"
                    If Nr_Linha_Motivo(V_Cont) = "L3" Then Aux_Motivo = "Apresentante não aceita publicação de edital"
                    If Nr_Linha_Motivo(V_Cont) = "L4" Then Aux_Motivo = "Dados do Sacado em Branco ou inválido"
                    If Nr_Linha_Motivo(V_Cont) = "L5" Then Aux_Motivo = "Código do Sacado na agência cedente está duplicado"
                    ' These are the last general meanings. Any code past this point without a fee
                    ' line below yields nothing, whatever the occurrence code.
                    If Nr_Linha_Motivo(V_Cont) = "X1" Then Aux_Motivo = "Regularização centralizadora – Rede SICREDI"
                    If Nr_Linha_Motivo(V_Cont) = "X2" Then Aux_Motivo = "Regularização centralizadora – Compensação"
                    If Nr_Linha_Motivo(V_Cont) = "X3" Then Aux_Motivo = "Regularização centralizadora – Banco correspondente"
                    If Nr_Linha_Motivo(V_Cont) = "X4" Then Aux_Motivo = "Regularização centralizadora - VLB Inferior - via compensação"
                    If Nr_Linha_Motivo(V_Cont) = "X5" Then Aux_Motivo = "Regularização centralizadora - VLB Superior - via compensação"

                    ' 28=Se motivo de Baixa eu trato os códigos de tarifa
                    If Cod_Ocorrencia = 28 Then
                        ' This block runs after the general chain in the same pass, so with
                        ' occurrence 28 its text overwrites any general one. For example, "03"
                        ' with occurrence 28 first becomes "Código da ocorrência inválido" and
                        ' then "Tarifa de sustação". With occurrence 2, "03" keeps the general
                        ' text. Only the eleven codes listed here have a fee meaning.
                        If Nr_Linha_Motivo(V_Cont) = "03" Then Aux_Motivo = "Tarifa de sustação"
                        If Nr_Linha_Motivo(V_Cont) = "04" Then Aux_Motivo = "Tarifa de protesto"
                        If Nr_Linha_Motivo(V_Cont) = "08" Then Aux_Motivo = "Tarifa de custas de protesto"
                        If Nr_Linha_Motivo(V_Cont) = "A9" Then Aux_Motivo = "Tarifa de manutenção de título vencido"
                        If Nr_Linha_Motivo(V_Cont) = "B1" Then Aux_Motivo = "Tarifa de baixa da carteira"
                        If Nr_Linha_Motivo(V_Cont) = "B2" Then Aux_Motivo = "Tarifa de rateio dos custos de impressão completa de bloquetos"
                        If Nr_Linha_Motivo(V_Cont) = "B3" Then Aux_Motivo = "Tarifa de registro de entrada do título"
                        If Nr_Linha_Motivo(V_Cont) = "F5" Then Aux_Motivo = "Tarifa de entrada na rede SICREDI"
                        If Nr_Linha_Motivo(V_Cont) = "E1" Then Aux_Motivo = "Tarifa de rateio impressão completa posta não"
                        If Nr_Linha_Motivo(V_Cont) = "S4" Then Aux_Motivo = "Tarifa de Inclusão Negativação"
                        If Nr_Linha_Motivo(V_Cont) = "S5" Then Aux_Motivo = "Tarifa de Exclusão Negativação"
                    End If

                End If

            Next

            ' The accumulated text is copied to the function result only after the whole scan. For
            ' a duplicated code, this is the value left by its last match.
            Get_Motivo_Ocorrencia_Sicredi = Aux_Motivo

        Catch ex As Exception
            ' The exception's message goes to Trata_Erros together with the name of the current
            ' method, which GetCurrentMethod supplies at run time. The second argument is passed
            ' as an empty string.
            Call Trata_Erros(ex.Message & vbNewLine _
                             & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            ' The error path returns the same empty value as an unknown code, so a caller cannot
            ' tell a failure from a code that has no description.
            Get_Motivo_Ocorrencia_Sicredi = ""

        End Try

    End Function
#End Region

#End Region

End Class
