' Translates numeric status and rejection codes into Portuguese descriptions, and computes modulo
' 10 and modulo 11 check digits for numeric strings. Each lookup method builds a fresh array on
' every call, fills the slots whose index equals a code, and returns the slot the caller asks for.
' A code that is in range but has no description gives Nothing, and a code outside the array gives
' an exception. The Catch blocks in the lookups and in most check-digit routines pass the
' exception message and the method name to Trata_Erros, then return "" or "0". Nothing is shared
' between calls, and the methods need no particular calling order.
Imports ADODB
Imports System
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Imports NFe = nMivorio_NFe

Imports System.Security.Cryptography


Partial Public Class Boleto

    ''' <summary>
    ''' Returns the description for a reason code, taken from one of two tables chosen by
    ''' Nr_Tipo_Documento, with the code given as text.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_HSBC(ByVal Nr_Posicao As String, ByVal Nr_Tipo_Documento As Long) As String
        Try

            ' Text that is not numeric becomes "0", which reads slot 0. Neither table fills slot
            ' 0, so such input returns Nothing rather than "".
            If Not IsNumeric(Nr_Posicao) Then
                Nr_Posicao = 0
            End If

            ' The array has slots 0 to 200. A numeric code above 200, or a negative one, raises
            ' IndexOutOfRangeException, and the Catch turns that into "".
            Dim Ds_Motivo_Ocorrencia(200) As String

            ' Only the value 1 selects the first table. Every other value, including 0, selects
            ' the second.
            Select Case Nr_Tipo_Documento
                Case 1
                    ' This table fills every code from 1 to 99, and each text starts with its own
                    ' two-digit code and a dash. Codes 100 to 200 exist in the array but stay
                    ' empty and return Nothing.
                    Ds_Motivo_Ocorrencia(1) = "01-Valor do desconto não informado/inválido."
                    Ds_Motivo_Ocorrencia(2) = "02-Inexistência de agência do HSBC na praça do sacado."
                    Ds_Motivo_Ocorrencia(3) = "03-CEP do sacado incorreto ou inválido."
                    Ds_Motivo_Ocorrencia(4) = "04-Cadastro do cedente não aceita banco correspondente."
                    Ds_Motivo_Ocorrencia(5) = "05-Tipo de moeda inválido."
                    Ds_Motivo_Ocorrencia(6) = "06-Prazo de protesto indefinido (não informado)/inválido ou prazo de protesto inferior ao tempo decorrido da data de vencimento em relação ao envio da instrução de alteração de prazo."
                    Ds_Motivo_Ocorrencia(7) = "07-Data do vencimento inválida."
                    Ds_Motivo_Ocorrencia(8) = "08-Nosso número(número bancário) utilizado não possui vinculação com a conta cobrança."
                    Ds_Motivo_Ocorrencia(9) = "09-Taxa mensal de mora acima do permitido (170%)."
                    Ds_Motivo_Ocorrencia(10) = "10-Taxa de multa acima do permitido (10% ao mês)."
                    Ds_Motivo_Ocorrencia(11) = "11-Data limite de desconto inválida."
                    Ds_Motivo_Ocorrencia(12) = "12-CEP Inválido/Inexistência de Ag HSBC."
                    Ds_Motivo_Ocorrencia(13) = "13-Taxa de multa inválida."
                    Ds_Motivo_Ocorrencia(14) = "14-Valor diário da multa não informado."
                    Ds_Motivo_Ocorrencia(15) = "15-Quantidade de dias após vencimento para incidência da multa não informada."
                    Ds_Motivo_Ocorrencia(16) = "16-Outras irregularidades."
                    Ds_Motivo_Ocorrencia(17) = "17-Data de início da multa inválida."
                    Ds_Motivo_Ocorrencia(18) = "18-Nosso número (número bancário) já existente para outro título."
                    Ds_Motivo_Ocorrencia(19) = "19-Valor do título inválido."
                    Ds_Motivo_Ocorrencia(20) = "20-Ausência CEP/Endereço/CNPJ ou Sacador Avalista."
                    Ds_Motivo_Ocorrencia(21) = "21-Título sem borderô."
                    Ds_Motivo_Ocorrencia(22) = "22-Número da conta do cedente não cadastrado."
                    Ds_Motivo_Ocorrencia(23) = "23-Instrução não permitida para título em garantia de operação."
                    Ds_Motivo_Ocorrencia(24) = "24-Condição de desconto não permitida para titulo em garantia de Operação."
                    Ds_Motivo_Ocorrencia(25) = "25-Utilizada mais de uma instrução de multa."
                    Ds_Motivo_Ocorrencia(26) = "26-Ausência do endereço do sacado."
                    Ds_Motivo_Ocorrencia(27) = "27-CEP inválido.do sacado."
                    Ds_Motivo_Ocorrencia(28) = "28-Ausência do CPF/CNPJ do sacado em título com instrução de protesto."
                    Ds_Motivo_Ocorrencia(29) = "29-Agência cedente informada inválida."
                    Ds_Motivo_Ocorrencia(30) = "30-Número da conta do cedente inválido."
                    Ds_Motivo_Ocorrencia(31) = "31-Contrato garantia não cadastrado/inválido."
                    Ds_Motivo_Ocorrencia(32) = "32-Tipo de carteira inválido."
                    Ds_Motivo_Ocorrencia(33) = "33-Conta corrente do cedente não compatível com o órgão do contratante."
                    Ds_Motivo_Ocorrencia(34) = "34-Faixa de aplicação não cadastrada/inválida."
                    Ds_Motivo_Ocorrencia(35) = "35-Nosso número (número bancário) inválido."
                    Ds_Motivo_Ocorrencia(36) = "36-Data de emissão do título inválida."
                    Ds_Motivo_Ocorrencia(37) = "37-Valor do título acima de R$ 5.000.000,00 (Cinco milhões de reais)."
                    Ds_Motivo_Ocorrencia(38) = "38-Data de desconto menor que data da emissão."
                    Ds_Motivo_Ocorrencia(39) = "39-Espécie inválida."
                    Ds_Motivo_Ocorrencia(40) = "40-Ausência no nome do sacador avalista."
                    Ds_Motivo_Ocorrencia(41) = "41-Data de início de multa menor que data de emissão."
                    Ds_Motivo_Ocorrencia(42) = "42-Quantidade de moeda variável inválida."
                    Ds_Motivo_Ocorrencia(43) = "43-Controle do participante inválido."
                    Ds_Motivo_Ocorrencia(44) = "44-Nosso número (número bancário) duplicado no mesmo movimento."
                    Ds_Motivo_Ocorrencia(45) = "45- Título não aceito para compor a carteira de garantias"
                    Ds_Motivo_Ocorrencia(46) = "46-Registro Borderô Emissão Expressa."
                    Ds_Motivo_Ocorrencia(47) = "47-Registro Borderô Emissão Banco Com Comprovante de entrega."
                    Ds_Motivo_Ocorrencia(48) = "48-Registro Borderô Emissão Banco Sem Comprovante de Entrega."
                    Ds_Motivo_Ocorrencia(49) = "49-Registro Meios Magnéticos Emissão Expressa."
                    Ds_Motivo_Ocorrencia(50) = "50-Título liquidado em..../..../... .(Vide data nas posições 111 a 116)."
                    Ds_Motivo_Ocorrencia(51) = "51-Data de emissão da ocorrência inválida"
                    Ds_Motivo_Ocorrencia(52) = "52-Nosso número (número bancário) duplicado."
                    Ds_Motivo_Ocorrencia(53) = "53-Código de ocorrência comandada inválido."
                    Ds_Motivo_Ocorrencia(54) = "54-Valor do desconto concedido inválido. (Vide valor nas posições 228 a 240)."
                    Ds_Motivo_Ocorrencia(55) = "55-Data de prorrogação de vencimento não informada."
                    Ds_Motivo_Ocorrencia(56) = "56-Outras irregularidades."
                    Ds_Motivo_Ocorrencia(57) = "57-Ocorrência não permitida para título em garantia de operações."
                    Ds_Motivo_Ocorrencia(58) = "58-Nosso número (número bancário) comandado na instrução/ocorrência não possui vinculação com a conta cobrança."
                    Ds_Motivo_Ocorrencia(59) = "59-Nosso número (número bancário) comandado na baixa não possui vinculação com a conta cobrança."
                    Ds_Motivo_Ocorrencia(60) = "60-Valor do desconto igual ou maior que o valor do título."
                    Ds_Motivo_Ocorrencia(61) = "61-Titulo com valor em moeda variável não permite condição de desconto."
                    Ds_Motivo_Ocorrencia(62) = "62-Data do desconto informada não coincide com o registro do título."
                    Ds_Motivo_Ocorrencia(63) = "63-Titulo não possui condição de desconto diário."
                    Ds_Motivo_Ocorrencia(64) = "64-Título baixado em...../...../.....(Vide data nas posições 111 a 116)"
                    Ds_Motivo_Ocorrencia(65) = "65-Título devolvido em...../...../.....(Vide data nas posições 111 a 116)"
                    Ds_Motivo_Ocorrencia(66) = "66-Valor do título não confere com o registrado."
                    Ds_Motivo_Ocorrencia(67) = "67-Nosso número (número bancário) não informado."
                    Ds_Motivo_Ocorrencia(68) = "68-Nosso número (número bancário) inválido."
                    Ds_Motivo_Ocorrencia(69) = "69-Concessão de abatimento não é permitida para moeda diferente de Real."
                    Ds_Motivo_Ocorrencia(70) = "70-Valor do abatimento concedido inválido. (Valor do abatimento zerado, maior ou igual ao valor do título)."
                    Ds_Motivo_Ocorrencia(71) = "71-Cancelamento comandado sobre título sem abatimento."
                    Ds_Motivo_Ocorrencia(72) = "72-Concessão de desconto não é permitida para moeda diferente de real."
                    Ds_Motivo_Ocorrencia(73) = "73-Valor do desconto não informado."
                    Ds_Motivo_Ocorrencia(74) = "74-Cancelamento comandado sobre título sem desconto."
                    Ds_Motivo_Ocorrencia(75) = "75-Data de vencimento alterado inválida. (Vide data nas posições 111 a 116)."
                    Ds_Motivo_Ocorrencia(76) = "76-Data de prorrogação de vencimento inválida."
                    Ds_Motivo_Ocorrencia(77) = "77-Data da instrução inválida."
                    Ds_Motivo_Ocorrencia(78) = "78-Protesto comandado em duplicidade no mesmo dia."
                    Ds_Motivo_Ocorrencia(79) = "79-Título não possui instrução de protesto ou está com entrada já confirmada em cartório."
                    Ds_Motivo_Ocorrencia(80) = "80-Título não possui condição de desconto."
                    Ds_Motivo_Ocorrencia(81) = "81-Título não possui instrução de abatimento."
                    Ds_Motivo_Ocorrencia(82) = "82-Valor de juros inválido."
                    Ds_Motivo_Ocorrencia(83) = "83-Nosso número (número bancário) inexistente."
                    Ds_Motivo_Ocorrencia(84) = "84-Baixa/liquidação por órgão não autorizado."
                    Ds_Motivo_Ocorrencia(85) = "85-Instrução de protesto recusada/inválida."
                    Ds_Motivo_Ocorrencia(86) = "86-Instrução não permitida para banco correspondente."
                    Ds_Motivo_Ocorrencia(87) = "87-Valor da instrução inválido."
                    Ds_Motivo_Ocorrencia(88) = "88-Instrução inválida para tipo de carteira."
                    Ds_Motivo_Ocorrencia(89) = "89-Valor do desconto informado não coincide com o registro do título."
                    Ds_Motivo_Ocorrencia(90) = "90-Registro Meios Magnéticos Emissão Banco Com Comprovante de Entrega."
                    Ds_Motivo_Ocorrencia(91) = "91-Registro Meios Magnéticos Emissão Banco Sem Comprovante de Entrega."
                    Ds_Motivo_Ocorrencia(92) = "92-Liquidação Auto Atendimento."
                    Ds_Motivo_Ocorrencia(93) = "93-Liquidação Boca de Caixa."
                    Ds_Motivo_Ocorrencia(94) = "94-Liquidação Interbancária."
                    Ds_Motivo_Ocorrencia(95) = "95-Instruções de Protesto Automática."
                    Ds_Motivo_Ocorrencia(96) = "96-Instrução de Protesto Manual."
                    Ds_Motivo_Ocorrencia(97) = "97-Outras Instruções Automáticas."
                    Ds_Motivo_Ocorrencia(98) = "98-Outras Instruções Manuais."
                    Ds_Motivo_Ocorrencia(99) = "99-Bancos Correspondentes."

                Case Else

                    ' This table has no code prefix and is sparse. Gaps such as 14, 20, 21, 41, 52
                    ' to 57 and 101 to 111 return Nothing, and 151 is the highest filled slot.
                    Ds_Motivo_Ocorrencia(1) = "Registro fora da seqüência."
                    Ds_Motivo_Ocorrencia(2) = "Registro duplicado"
                    Ds_Motivo_Ocorrencia(3) = "Tipo de registro inválido"
                    Ds_Motivo_Ocorrencia(4) = "Registro não pertence a esta planilha"
                    Ds_Motivo_Ocorrencia(5) = "BDU do cedente não numérico"
                    Ds_Motivo_Ocorrencia(6) = "BDU do cedente não informado"
                    Ds_Motivo_Ocorrencia(7) = "BDU do cedente inexistente"
                    Ds_Motivo_Ocorrencia(8) = "Código cedente não informado"
                    Ds_Motivo_Ocorrencia(9) = "Código cedente não numérico"
                    Ds_Motivo_Ocorrencia(10) = "Código cedente zerado"
                    Ds_Motivo_Ocorrencia(11) = "Código cedente inexistente"
                    Ds_Motivo_Ocorrencia(12) = "Código formulário não informado"
                    Ds_Motivo_Ocorrencia(13) = "Código formulário inexistente"
                    Ds_Motivo_Ocorrencia(15) = "Form. Laser c/ cód. Barras – Informar cód. Cedente"
                    Ds_Motivo_Ocorrencia(16) = "Informar a data de vencimento da parcela única e/ou data do primeiro vencimento."
                    Ds_Motivo_Ocorrencia(17) = "Informar o valor da parcela única e/ou valor das parcelas."
                    Ds_Motivo_Ocorrencia(18) = "Form. Laser com cód. Barras – Informar tipo da moeda"
                    Ds_Motivo_Ocorrencia(19) = "Form. Laser com cód. Barras – Informar cód. Documento."
                    Ds_Motivo_Ocorrencia(22) = "Periodicidade de vencimento inválida"
                    Ds_Motivo_Ocorrencia(23) = "Tipo de montagem inválido"
                    Ds_Motivo_Ocorrencia(24) = "Tipo de montagem não informado"
                    Ds_Motivo_Ocorrencia(25) = "Quantidade de carnês inválida"
                    Ds_Motivo_Ocorrencia(26) = "Quantidade de carnês não informada"
                    Ds_Motivo_Ocorrencia(27) = "Número parcela De inválido"
                    Ds_Motivo_Ocorrencia(28) = "Número parcela De não informado"
                    Ds_Motivo_Ocorrencia(29) = "Número parcela Até inválido"
                    Ds_Motivo_Ocorrencia(30) = "Número de parcela Até não informado"
                    Ds_Motivo_Ocorrencia(31) = "Quantidade parcelas inválida"
                    Ds_Motivo_Ocorrencia(32) = "Quantidade parcelas não informada"
                    Ds_Motivo_Ocorrencia(33) = "Parcela De maior que parcela Até"
                    Ds_Motivo_Ocorrencia(34) = "Data primeiro vencimento inválida"
                    Ds_Motivo_Ocorrencia(35) = "Data primeiro vencimento anterior a data de hoje"
                    Ds_Motivo_Ocorrencia(36) = "Data primeiro vencimento já informada no Capa"
                    Ds_Motivo_Ocorrencia(37) = "Data vencimento parcela única inválida"
                    Ds_Motivo_Ocorrencia(38) = "Data vencimento parcela única anterior a data de hoje"
                    Ds_Motivo_Ocorrencia(39) = "Data vencimento parcela única já informado no Capa"
                    Ds_Motivo_Ocorrencia(40) = "Tipo de moeda inválido"
                    Ds_Motivo_Ocorrencia(42) = "Valor da parcela inválido"
                    Ds_Motivo_Ocorrencia(43) = "Valor da parcela não informado"
                    Ds_Motivo_Ocorrencia(44) = "Valor da parcela já informado no Capa"
                    Ds_Motivo_Ocorrencia(45) = "Valor total das parcelas inválido"
                    Ds_Motivo_Ocorrencia(46) = "Valor total das parcelas não informado"
                    Ds_Motivo_Ocorrencia(47) = "Valor da parcela única inválido"
                    Ds_Motivo_Ocorrencia(48) = "Valor da parcela única não informado"
                    Ds_Motivo_Ocorrencia(49) = "Valor da parcela única já informado no Capa"
                    Ds_Motivo_Ocorrencia(50) = "Valor total da parcela única inválido"
                    Ds_Motivo_Ocorrencia(51) = "Valor total da parcela única não informado"
                    Ds_Motivo_Ocorrencia(58) = "Código do documento inválido"
                    Ds_Motivo_Ocorrencia(59) = "Código do documento não numérico"
                    Ds_Motivo_Ocorrencia(60) = "Código do documento não informado"
                    Ds_Motivo_Ocorrencia(70) = "BDU do cedente zerado"
                    Ds_Motivo_Ocorrencia(73) = "BDU do cedente já está encerrado"
                    Ds_Motivo_Ocorrencia(75) = "Cedente está cancelado"
                    Ds_Motivo_Ocorrencia(76) = "Código do formulário cancelado ou zerado"
                    Ds_Motivo_Ocorrencia(80) = "Tipo de moeda deve ser igual em todos os detalhes do lote"
                    Ds_Motivo_Ocorrencia(81) = "Se o tipo de moeda foi informado, é obrigatório informar o Valor Parc.e o Total Valor da Parc."
                    Ds_Motivo_Ocorrencia(82) = "Se um dos valores foi informado, é obrigatório informar o tipo de moeda."
                    Ds_Motivo_Ocorrencia(83) = "O campo Qt. Parc. Não pode ser superior ao resultado do cálculo (Parc. Até – Parc. De) + 1."
                    Ds_Motivo_Ocorrencia(84) = "A quantidade de parcelas não pode ser superior a 60"
                    Ds_Motivo_Ocorrencia(85) = "O preenchimento da Qt Parc. é obrigatório e tem que ser maior que zero."
                    Ds_Motivo_Ocorrencia(87) = "A quantidade total de parcelas a emitir (Qt. Parc. X Qt. Carnês) ultrapassou 60.000."
                    Ds_Motivo_Ocorrencia(89) = "Código material disponível somente para emissão empresa"
                    Ds_Motivo_Ocorrencia(90) = "Tipo de moeda inválido"
                    Ds_Motivo_Ocorrencia(91) = "Uso de parcela única indevido para quantidade parcela 1"
                    Ds_Motivo_Ocorrencia(96) = "Para bloqueto auto-envelopado, obrigatório informar o nome do sacado"
                    Ds_Motivo_Ocorrencia(97) = "Para bloqueto auto-envelopado, obrigatório informar a rua do sacado"
                    Ds_Motivo_Ocorrencia(98) = "Para bloqueto auto-envelopado, obrigatório informar o número da residência do sacado."
                    Ds_Motivo_Ocorrencia(99) = "Para bloqueto auto envelopado obrigatório informar a cidade do sacado."
                    Ds_Motivo_Ocorrencia(100) = "Para bloqueto auto-envelopado obrigatório informar o Estado do sacado"
                    Ds_Motivo_Ocorrencia(112) = "CEP do sacado inválido"
                    Ds_Motivo_Ocorrencia(114) = "Arquivo recusado por duplicidade"
                    Ds_Motivo_Ocorrencia(115) = "Arquivo vazio"
                    Ds_Motivo_Ocorrencia(116) = "Arquivo sem registros anexos"
                    Ds_Motivo_Ocorrencia(117) = "Seqüência de registros inválida"
                    Ds_Motivo_Ocorrencia(118) = "Código de registro diferente de zero"
                    Ds_Motivo_Ocorrencia(119) = "Código de remessa diferente de um (1)"
                    Ds_Motivo_Ocorrencia(120) = "Literal remessa diferente de (Remessa)"
                    Ds_Motivo_Ocorrencia(121) = "Código de serviço diferente de um (1)"
                    Ds_Motivo_Ocorrencia(122) = "Literal Cobrança diferente de (Cobrança)"
                    Ds_Motivo_Ocorrencia(123) = "Data de gravação não numérica"
                    Ds_Motivo_Ocorrencia(124) = "Densidade de gravação diferente de 1600 e 6250"
                    Ds_Motivo_Ocorrencia(125) = "Literal densidade diferente de (BPI)"
                    Ds_Motivo_Ocorrencia(126) = "Hora de gravação não numérica"
                    Ds_Motivo_Ocorrencia(127) = "Número seqüencial não numérico"
                    Ds_Motivo_Ocorrencia(128) = "Número seqüência fora de seqüência"
                    Ds_Motivo_Ocorrencia(129) = "Código do banco diferente de 399"
                    Ds_Motivo_Ocorrencia(130) = "Lote de serviços diferente de zeros"
                    Ds_Motivo_Ocorrencia(131) = "Lote de serviço Header fora da seqüência"
                    Ds_Motivo_Ocorrencia(132) = "Código Layout diferente de 020"
                    Ds_Motivo_Ocorrencia(133) = "Tipo de registro Header inválido"
                    Ds_Motivo_Ocorrencia(134) = "Tipo de operação diferente de R"
                    Ds_Motivo_Ocorrencia(135) = "Tipo de serviço diferente de 02"
                    Ds_Motivo_Ocorrencia(136) = "Forma de lançamento diferente de 00 (zeros)"
                    Ds_Motivo_Ocorrencia(137) = "Versão de lote diferente de 010 (dez)"
                    Ds_Motivo_Ocorrencia(138) = "Número de remessa não numérico"
                    Ds_Motivo_Ocorrencia(139) = "Tipo de montagem só pode ser 0 (zero) ou 1 (um)"
                    Ds_Motivo_Ocorrencia(140) = "Quantidade Lotes diferente do informado no arquivo"
                    Ds_Motivo_Ocorrencia(141) = "Quantidade de registro trailer Arq. Diferente do informado"
                    Ds_Motivo_Ocorrencia(142) = "Arquivo sem o registro Header"
                    Ds_Motivo_Ocorrencia(143) = "Arquivo sem o registro Trailer"
                    Ds_Motivo_Ocorrencia(144) = "Arquivo sem o registro Header e Trailer"
                    Ds_Motivo_Ocorrencia(145) = "Formulário incompatível com código de postagem"
                    Ds_Motivo_Ocorrencia(151) = "Cedente sem cadastro de postagem no HSBC"

            End Select

            ' The string index is converted implicitly to an integer, so "07" and "7" both read
            ' slot 7. In the first table that gives "07-Data do vencimento inválida.".
            Get_Motivo_Ocorrencia_HSBC = Ds_Motivo_Ocorrencia(Nr_Posicao)


        Catch ex As Exception
            ' Reached mainly for an out-of-range index. The caller gets "" after Trata_Erros is
            ' called with the message and this method's name.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Motivo_Ocorrencia_HSBC = ""
        End Try

    End Function

    ''' <summary>
    ''' Looks up the description of a numeric occurrence code in a sparse table of 101 slots. The
    ''' code is taken as a Long, so no IsNumeric check is needed here.
    ''' </summary>
    Function Get_Ocorrencia_Mercantil(ByVal Nr_Posicao As Long) As String
        Try

            ' Slots run from 0 to 100. Only the codes assigned below have text.
            Dim Ds_Ocorrencias(100) As String

            Ds_Ocorrencias(2) = "Entrada confirmada"
            Ds_Ocorrencias(3) = "Entrada rejeitada"
            Ds_Ocorrencias(4) = "Transferência de contrato"
            Ds_Ocorrencias(6) = "Liquidado"

            Ds_Ocorrencias(9) = "Baixa Automática"
            Ds_Ocorrencias(10) = "Baixa pedido do cedente"

            Ds_Ocorrencias(12) = "Abatimento/Desconto concedido"
            Ds_Ocorrencias(13) = "Abatimento/Desconto cancelado"
            Ds_Ocorrencias(14) = "Alteração de vencimento"

            Ds_Ocorrencias(15) = "Liquidado em cartório"
            Ds_Ocorrencias(16) = "Liquidado com cheque a compensar"

            Ds_Ocorrencias(19) = "Alteração de instrução protesto"


            Ds_Ocorrencias(22) = "Alteração de seu número"

            Ds_Ocorrencias(23) = "Liquidado por débito em conta"
            Ds_Ocorrencias(24) = "Liquidado pelo Banco Correspondente"

            Ds_Ocorrencias(31) = "Baixa franco de pagamento"

            Ds_Ocorrencias(55) = "Instrução codificada"
            Ds_Ocorrencias(56) = "Sustar protesto e manter em carteira"

            Ds_Ocorrencias(65) = "Emissão de Segunda via de aviso"
            Ds_Ocorrencias(67) = "Não conceder juros fora do prazo"

            Ds_Ocorrencias(83) = "Cobrança automática de tarifas"
            Ds_Ocorrencias(84) = "Protestar sem mais consultas"
            Ds_Ocorrencias(85) = "Baixa de título protestado"


            ' For example, 6 returns "Liquidado" and 5 returns Nothing because that slot is empty.
            ' A value of 101 or a negative value throws, and the Catch returns "".
            Get_Ocorrencia_Mercantil = Ds_Ocorrencias(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Ocorrencia_Mercantil = ""
        End Try
    End Function

    ''' <summary>
    ''' Looks up a reason description from a code passed as text. Unlike the first lookup, the table
    ''' is filled only after the text passes IsNumeric.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Mercantil(ByVal Nr_Posicao As String) As String
        Try

            Dim Ds_Motivo_Ocorrencia(100) As String

            ' Codes 1 to 26, 40 to 51, 58 and 59 are filled. A numeric "0" reads the empty slot 0
            ' and returns Nothing.
            If IsNumeric(Nr_Posicao) Then

                Ds_Motivo_Ocorrencia(1) = "Código cliente inválido"
                Ds_Motivo_Ocorrencia(2) = "Nosso número inválido ou Faixa inválida"
                Ds_Motivo_Ocorrencia(3) = "CNPJ/CPF do cedente inválido"
                Ds_Motivo_Ocorrencia(4) = "Quantidade de moeda inválido"
                Ds_Motivo_Ocorrencia(5) = "Código da operação inválido ou diverge do contrato"
                Ds_Motivo_Ocorrencia(6) = "Código do movimento inválido"
                Ds_Motivo_Ocorrencia(7) = "Data vencimento inválido"
                Ds_Motivo_Ocorrencia(8) = "Valor do título inválido"
                Ds_Motivo_Ocorrencia(9) = "Código de espécie inválido"
                Ds_Motivo_Ocorrencia(10) = "Data de emissão inválida ou Maior que movimento"
                Ds_Motivo_Ocorrencia(11) = "Instrução inválida"
                Ds_Motivo_Ocorrencia(12) = "Juros de mora inválido"
                Ds_Motivo_Ocorrencia(13) = "Desconto até inválido, maior vencimento ou menor emissão"
                Ds_Motivo_Ocorrencia(14) = "Valor desconto inválido ou maior que valor do título"
                Ds_Motivo_Ocorrencia(15) = "Valor IOF inválido ou maior que valor do título"
                Ds_Motivo_Ocorrencia(16) = "Valor do abatimento inválido ou maior que valor do título"
                Ds_Motivo_Ocorrencia(17) = "Nome do sacado inválido"
                Ds_Motivo_Ocorrencia(18) = "Endereço do sacado inválido"
                Ds_Motivo_Ocorrencia(19) = "CEP não contido na tabela"
                Ds_Motivo_Ocorrencia(20) = "Código da moeda inválido"
                Ds_Motivo_Ocorrencia(21) = "Seu número inválido"
                Ds_Motivo_Ocorrencia(22) = "Já existe no cadastro de título"
                Ds_Motivo_Ocorrencia(23) = "Título já baixado"
                Ds_Motivo_Ocorrencia(24) = "Código moeda inválido para data emissão"
                Ds_Motivo_Ocorrencia(25) = "Instrução não acatada pela agência"
                Ds_Motivo_Ocorrencia(26) = "Rejeitado pelo Gerente"
                Ds_Motivo_Ocorrencia(40) = "Agência/Contrato/CNPJ inválido"
                Ds_Motivo_Ocorrencia(41) = "Tipo de formulário do contrato inválido"
                Ds_Motivo_Ocorrencia(42) = "Carteira inválida"
                Ds_Motivo_Ocorrencia(43) = "Registro do sacado inválido"
                Ds_Motivo_Ocorrencia(44) = "Número parcela carnê inválido"
                Ds_Motivo_Ocorrencia(45) = "Intervalo carnê inválido"
                Ds_Motivo_Ocorrencia(46) = "Erro CPF/CNPJ inválido do sacado (carnê)"
                Ds_Motivo_Ocorrencia(47) = "Erro Qtde. alunos informados"
                Ds_Motivo_Ocorrencia(48) = "Nome do sócio deve ser informado"
                Ds_Motivo_Ocorrencia(49) = "Número do sócio não pode ser zeros"
                Ds_Motivo_Ocorrencia(50) = "Cep do Sócio não numérico"
                Ds_Motivo_Ocorrencia(51) = "Número do documento inválido"
                Ds_Motivo_Ocorrencia(58) = "Data da Multa inválida"
                Ds_Motivo_Ocorrencia(59) = "Valor / Percentual da multa inválido"

            Else
                ' Non-numeric input skips the table entirely and returns the literal "0". So the
                ' caller can tell bad text, which gives "0", from an unknown numeric code, which
                ' gives Nothing.
                Nr_Posicao = 0
                Ds_Motivo_Ocorrencia(0) = "0"
            End If


            ' Numeric codes above 100 raise IndexOutOfRangeException, and the Catch turns that
            ' into "". Codes between 27 and 39, 52 to 57 and 60 to 100 have no entry and return
            ' Nothing.
            Get_Motivo_Ocorrencia_Mercantil = Ds_Motivo_Ocorrencia(Nr_Posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Get_Motivo_Ocorrencia_Mercantil = ""
        End Try
    End Function

    ''' <summary>
    ''' Looks up the description of a numeric occurrence code in a sparse table of 51 slots.
    ''' </summary>
    Function GetOcorrenciaUnicred(ByVal posicao As Long) As String
        Try

            ' Slots run from 0 to 50. Filled codes are 2, 3, 6, 9, 12 to 14, 19, 20, 26, 27, 30,
            ' 41 and 42, and every other slot returns Nothing.
            Dim Ds_Ocorrencias(50) As String

            Ds_Ocorrencias(2) = "Entrada Confirmada"
            Ds_Ocorrencias(3) = "Entrada Rejeitada"
            Ds_Ocorrencias(6) = "Liquidação"
            Ds_Ocorrencias(9) = "Baixa"

            Ds_Ocorrencias(12) = "Confirmação Recebimento Instrução de Abatimento"
            Ds_Ocorrencias(13) = "Confirmação Recebimento Instrução de Cancelamento Abatimento"
            Ds_Ocorrencias(14) = "Confirmação Recebimento Instrução Alteração de Vencimento"

            Ds_Ocorrencias(19) = "Confirmação Recebimento Instrução de Protesto"
            Ds_Ocorrencias(20) = "Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto"

            Ds_Ocorrencias(26) = "Instrução Rejeitada"

            Ds_Ocorrencias(27) = "Confirmação do Pedido de Alteração de Outros Dados"

            Ds_Ocorrencias(30) = "Alteração de Dados Rejeitada"


            Ds_Ocorrencias(41) = "Confirmação da alteração do número controle do Participante"
            Ds_Ocorrencias(42) = "Confirmação da alteração dos dados do Sacado"

            ' A code above 50 or below 0 throws IndexOutOfRangeException, and the Catch returns
            ' "".
            GetOcorrenciaUnicred = Ds_Ocorrencias(posicao)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            GetOcorrenciaUnicred = ""
        End Try
    End Function

    ''' <summary>
    ''' Computes a single modulo 10 check digit. Digits are weighted 2 and 1 alternately from the
    ''' right, two-digit products are reduced to their digit sum, and the result is the distance
    ''' from the total up to the next multiple of ten.
    ''' </summary>
    Function DV_Mod10(ByVal Valor As String) As String
        Try
            Dim Multiplicador As Byte
            Dim Total As Integer
            Dim Parcial10 As Integer
            Dim Contador As Integer

            'modulo 10
            Multiplicador = 2
            ' The walk runs from the last character to the first, so the rightmost digit always
            ' gets weight 2 whatever the string length. For example, "261533" is weighted
            ' 2,1,2,1,2,1 starting from its final 3.
            For Contador = Len(Valor) To 1 Step -1
                ' CDbl of a non-digit character such as a letter or a space throws, and the Catch
                ' then returns "0". An empty string skips the loop and yields "0" as well.
                Parcial10 = CDbl(Mid(Valor, Contador, 1)) * Multiplicador
                ' Subtracting 9 equals adding the two digits of the product. For example, 7*2 = 14
                ' becomes 5, which is 1 + 4.
                If Parcial10 > 9 Then Parcial10 = Parcial10 - 9
                Total = Total + Parcial10
                If Multiplicador = 1 Then
                    Multiplicador = 2
                Else
                    Multiplicador = 1
                End If
            Next

            ' Total1 is a Byte. A total from 251 to 255 rounds up past 255, and a total above 255
            ' cannot be stored at all. Under VB's default overflow checking either case raises
            ' OverflowException, so the Catch returns "0".
            Dim Total1 As Byte

            Total1 = Total

            ' Rounds Total1 up to the next multiple of ten, and leaves a total that already ends
            ' in 0 unchanged. For "261533" the total is 6+3+1+1+3+2 = 16, which rounds to 20.
            If Total Mod 10 > 0 Then Total1 = Total1 + (10 - Total Mod 10)

            ' The difference is always between 0 and 9, and the Integer result is converted to a
            ' String on return. In the "261533" example it is 20 - 16 = 4, and "123" gives a total
            ' of 10 and a digit of 0.
            DV_Mod10 = Total1 - Total

            'fim módulo 10

        Catch ex As Exception
            ' Non-digit input and Byte overflow both end here with "0". That value cannot be told
            ' apart from a genuine check digit of 0.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            DV_Mod10 = 0
        End Try

    End Function

    ''' <summary>
    ''' Computes the same weighted 2-1 modulo 10 digit as DV_Mod10, except that "P" counts as 1 and
    ''' the rounding to the next ten is done by digit tests.
    ''' </summary>
    Function DV_Mod10_Uniprime(ByVal Valor As String) As String
        Try

            Dim Multiplicador As Byte
            Dim Total As Integer
            Dim Parcial10 As Integer
            Dim Contador As Integer

            'modulo 10
            Multiplicador = 2
            ' Only uppercase "P" is replaced. Any other letter, including lowercase "p", makes
            ' CDbl throw, and the method returns "0".
            Valor = Valor.Replace("P", "1")
            For Contador = Len(Valor) To 1 Step -1
                Parcial10 = CDbl(Mid(Valor, Contador, 1)) * Multiplicador
                ' Splitting the product into its tens and units digits gives the same value as
                ' subtracting 9. For example, 8*2 = 16 becomes 1 + 6 = 7.
                If Parcial10 >= 10 Then
                    Parcial10 = Convert.ToInt32(Parcial10.ToString.Substring(0, 1)) + Convert.ToInt32(Parcial10.ToString.Substring(1, 1))
                End If
                Total = Total + Parcial10
                If Multiplicador = 1 Then
                    Multiplicador = 2
                Else
                    Multiplicador = 1
                End If
            Next

            ' SubD10 is a Byte. A total of 250 or more rounds to 260 or higher, which raises
            ' OverflowException under default checking, so the method returns "0".
            Dim SubD10 As Byte

            ' SubD10 equals the total only for a two-digit total ending in 0. A single-digit total,
            ' including 0, and any three-digit total all round up to the next ten. So a total of 0
            ' or 120 leaves a difference of 10, which the Mod 10 below turns into 0.
            If Len(Total.ToString) = 2 Then
                If Total.ToString.Substring(1, 1) = 0 Then
                    SubD10 = Total
                Else
                    ' For a total of 16, Truncate(1.6) + 1 = 2 gives 20, and the final digit is
                    ' (20 - 16) Mod 10 = 4.
                    SubD10 = (Math.Truncate(Total / 10) + 1) * 10
                End If
            Else
                SubD10 = (Math.Truncate(Total / 10) + 1) * 10
            End If
            DV_Mod10_Uniprime = (SubD10 - Total) Mod 10

            'fim módulo 10

        Catch ex As Exception
            ' Any failure, whether a non-digit character or the Byte overflow, returns "0" after
            ' Trata_Erros runs.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            DV_Mod10_Uniprime = 0
        End Try

    End Function

    ''' <summary>
    ''' Computes a modulo 11 value with weights taken from the left, starting at 4 and falling to 2,
    ''' then wrapping to 9. The result is 11 minus the remainder and can be 1 to 11.
    ''' </summary>
    Function DV_Mod11(ByVal Valor As String) As String

        Try
            Dim Multiplicador As Byte
            Dim Total As Integer
            Dim Contador As Integer

            'modulo11
            Multiplicador = 4
            ' Across the string the weights run 4,3,2,9,8,7,6,5,4,3,2,9 and so on. The wrap
            ' happens whenever the weight would drop below 2, so the Byte never reaches 0.
            For Contador = 1 To Len(Valor)
                Total = Total + (CDbl(Mid(Valor, Contador, 1)) * Multiplicador)
                Multiplicador = Multiplicador - 1
                If Multiplicador < 2 Then Multiplicador = 9
            Next

            ' For example, "1234" gives 1*4 + 2*3 + 3*2 + 4*9 = 52 and 52 Mod 11 = 8, so the
            ' result is "3". The code does not map a remainder of 0 or 1 to another digit, so
            ' those return "11" and "10".
            DV_Mod11 = CByte(11 - (Total Mod 11))

        Catch ex As Exception
            ' A non-digit character makes CDbl throw, and the method returns "0".
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            DV_Mod11 = 0
        End Try
    End Function

    ''' <summary>
    ''' Shared version of the DV_Mod10 calculation. It uses the same right-to-left 2-1 weighting,
    ''' the same subtract-9 rule and the same Byte rounding, so it gives the same digits for the
    ''' same input.
    ''' </summary>
    Public Shared Function Modulo_10(ByVal Valor As String) As String


        Try
            Dim Multiplicador As Byte
            Dim Total As Integer
            Dim Parcial10 As Integer
            Dim Contador As Integer

            'modulo 10
            Multiplicador = 2
            For Contador = Len(Valor) To 1 Step -1
                Parcial10 = CDbl(Mid(Valor, Contador, 1)) * Multiplicador
                If Parcial10 > 9 Then Parcial10 = Parcial10 - 9
                Total = Total + Parcial10
                If Multiplicador = 1 Then
                    Multiplicador = 2
                Else
                    Multiplicador = 1
                End If
            Next

            ' As in DV_Mod10, a total above 250 overflows this Byte, and the Catch returns "0".
            Dim Total1 As Byte

            Total1 = Total

            If Total Mod 10 > 0 Then Total1 = Total1 + (10 - Total Mod 10)

            Modulo_10 = Total1 - Total

            'fim módulo 10

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Modulo_10 = 0
        End Try


    End Function

    ''' <summary>
    ''' Computes a modulo 11 digit with weights 2 to 9 cycling from the rightmost digit. A result of
    ''' 10 or 11 becomes 0.
    ''' </summary>
    Public Shared Function CalcularDigitoVerificadorNossoNumeroUnicredi(ByVal nossoNumero As String) As String

        Dim pesos As Integer() = {2, 3, 4, 5, 6, 7, 8, 9}

        Dim total As Integer = 0
        Dim peso As Integer = 0

        ' This method has no Try block. A non-digit character makes Convert.ToInt32 throw straight
        ' to the caller, and a Nothing argument fails on .Length.
        For i As Integer = nossoNumero.Length - 1 To 0 Step -1
            total = total + (Convert.ToInt32(nossoNumero(i).ToString()) * pesos(peso))
            ' The weight index cycles 0 to 7 and back to 0, so the ninth digit from the right uses
            ' weight 2 again.
            peso = If((peso < 7), (peso + 1), 0)
        Next

        ' For example, "123" gives 3*2 + 2*3 + 1*4 = 16 and 16 Mod 11 = 5, so the result is 6. An
        ' empty string gives a total of 0 and a result of 11, which then becomes 0.
        Dim resultado As Integer = 11 - (total Mod 11)

        ' Only remainders of 0 and 1, which give 11 and 10, fall into this branch. The Integer is
        ' returned as its String form.
        Return If((resultado > 9), 0, resultado)

    End Function

    ''' <summary>
    ''' Computes a modulo 11 value from one of three weight cycles, chosen by Nr_Pesos, applied from
    ''' the rightmost digit. The result is (total*10) Mod 11 as text.
    ''' </summary>
    Public Shared Function Modulo_11(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String

        Try
            Dim pesos9 As Integer() = {2, 3, 4, 5, 6, 7, 8, 9}
            Dim pesos7 As Integer() = {2, 3, 4, 5, 6, 7}
            Dim pesos4 As Integer() = {3, 7, 9, 1}

            ' Calling ToString on a String returns the same text. A Nothing argument throws here,
            ' and the Catch returns "0".
            Dim numero As String = intNumero.ToString()
            Dim total As Integer = 0
            Dim peso As Integer = 0

            For i As Integer = numero.Length - 1 To 0 Step -1
                ' Only the values 9, 7 and 4 add anything to the total. Any other Nr_Pesos leaves
                ' the total at 0, so the result is "0" for every input.
                If Nr_Pesos = 9 Then
                    ' "peso Mod Length" makes each weight list repeat, so inputs of any length are
                    ' accepted. For example, with list 4 the weights run 3,7,9,1,3,7 and so on
                    ' from the right.
                    total = total + (Convert.ToInt32(numero(i).ToString()) * pesos9(peso Mod pesos9.Length))
                End If
                If Nr_Pesos = 7 Then
                    total = total + (Convert.ToInt32(numero(i).ToString()) * pesos7(peso Mod pesos7.Length))
                End If
                If Nr_Pesos = 4 Then
                    total = total + (Convert.ToInt32(numero(i).ToString()) * pesos4(peso Mod pesos4.Length))
                End If

                peso = peso + 1
            Next

            ' Multiplying by 10 modulo 11 equals (11 - total Mod 11) Mod 11, so this gives 0 to 10
            ' without special cases. For example, with list 7 "123" totals 3*2+2*3+1*4 = 16, and
            ' 160 Mod 11 = 6. A total of 12 would give "10".
            Dim resultado As Integer = ((total * 10) Mod 11)
            Modulo_11 = resultado.ToString()


        Catch ex As Exception
            ' A non-digit character makes Convert.ToInt32 throw, and the method returns "0".
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Modulo_11 = 0
        End Try

    End Function

    ''' <summary>
    ''' Computes a modulo 11 digit with weights 2 to 9 from the right and "P" read as 1. Results of
    ''' 1, 10 or 11 all return "1".
    ''' </summary>
    Public Shared Function Modulo_9_Uniprime(ByVal intNumero As String) As String

        Try


            ' The 43 weights are written out in full rather than cycled. A number with more than
            ' 43 characters indexes past the end, which throws, and the method returns "0".
            Dim pesos9 As Integer() = {2, 3, 4, 5, 6, 7, 8, 9, 2, 3, 4, 5, 6, 7, 8, 9, 2, 3, 4, 5, 6, 7, 8, 9, 2, 3, 4, 5, 6,
                                       7, 8, 9, 2, 3, 4, 5, 6, 7, 8, 9, 2, 3, 4}

            ' Only uppercase "P" is replaced. Any other non-digit character makes Convert.ToInt32
            ' throw, and the method returns "0".
            Dim numero As String = intNumero.ToString().Replace("P", "1")
            Dim total As Integer = 0
            Dim peso As Integer = 0

            For i As Integer = (numero.Length - 1) To 0 Step -1
                total = total + (Convert.ToInt32(numero(i).ToString()) * pesos9(peso))
                peso = peso + 1
            Next

            ' Because total Mod 11 is between 0 and 10, resultado is always between 1 and 11. For
            ' example, "1234" gives 4*2 + 3*3 + 2*4 + 1*5 = 30 and 30 Mod 11 = 8, so the result is
            ' "3".
            Dim resultado As Integer = (11 - (total Mod 11))

            ' A remainder of 10 gives 1, and remainders of 1 and 0 give 10 and 11. All three are
            ' returned as "1", so the digit always comes back as a single character from 1 to 9.
            If ((resultado = 0) Or (resultado = 1) Or (resultado > 9)) Then
                Modulo_9_Uniprime = "1"
            Else
                Modulo_9_Uniprime = resultado.ToString()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' Over-long input and bad characters both end here. The Integer 0 is returned as "0",
            ' which no successful call produces.
            Modulo_9_Uniprime = 0
        End Try

    End Function

End Class
