' Turns numeric codes from bank return files for Itaú, Santander and Caixa into Portuguese
' description texts, as part of the Boleto class. Each function fills a local array on every call,
' with the code as the index, then reads one slot and returns it, so no state is kept between
' calls or shared between functions. The Itaú reason lookup is two-level: Nr_Posicao picks which
' table gets filled, and the reason code in Comando is the index into it. The other four lookups
' index one fixed table directly with Nr_Posicao. A code that cannot be converted or falls outside
' the array is caught, passed to Trata_Erros with the method name, and yields "". A code inside
' the array that has no text yields Nothing, or only the code prefix in the Itaú case.
Imports Microsoft.VisualBasic.FileIO
Imports nMivorio.ServicosBancarios.Cobranca
Imports nMivorio.ServicosBancarios.Cobranca.Entidades

Partial Public Class Boleto

    ''' <summary>
    ''' Builds the reason text for an Itaú occurrence. Nr_Posicao selects which group of reason
    ''' codes is loaded, and Comando is the reason code as text. The result is Comando, a space,
    ''' then the text found for that code. Comando is used twice: once as the printed prefix,
    ''' unchanged, and once after CInt as the array index. A Nr_Posicao that matches no Case leaves
    ''' every slot empty, so the result is just Comando followed by a space.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Itau(ByVal Nr_Posicao As Long _
                                               , ByVal Comando As String) As String
        Dim Motivo As String
        ' Upper bound 5000 gives slots 0 to 5000. Groups 24, 25 and 57 use four-digit codes, with
        ' the highest at 3939, so the array has to be this long. Only the slots of the selected
        ' group are filled on each call.
        Dim aMotivo(5000) As String

        Try

            ' Only one Case runs, so codes that appear in several groups (for example 4, 16 or 21)
            ' never collide. Each group has its own meaning for the same number within the single
            ' call.
            Select Case Nr_Posicao
                ' Group 3 uses two-digit codes from 3 to 99, with gaps. A gap code, such as 6 or
                ' 16, returns only the prefix, e.g. "06 ".
                Case Is = 3
                    aMotivo(3) = "Não foi possível atribuir a agência  pelo CEP ou CEP inválido "
                    aMotivo(4) = "Sigla do Estado inválida"
                    aMotivo(5) = "prazo da operação menor que prazo mínimo ou maior que o máximo"
                    aMotivo(7) = "VALOR DO TÍTULO MAIOR QUE 10.000.000,00"
                    aMotivo(8) = "Não informado ou deslocado "
                    aMotivo(9) = "Agência encerrada "

                    aMotivo(10) = "Não informado ou deslocado"
                    aMotivo(11) = "CEP não NUMÉRICO"
                    aMotivo(12) = "nome Não informado ou deslocado (Bancos correspondentes) "
                    aMotivo(13) = "CEP incompatível com a sigla do estado"
                    aMotivo(14) = "Nosso Número já registrado no cadastro do Banco ou fora da faixa"
                    aMotivo(15) = "nosso número em duplicidade no mesmo movimento"

                    aMotivo(18) = "data de entrada inválida para operar com esta carteira"
                    aMotivo(19) = "ocorrência inválida"

                    ' One code holds three separate conditions in a single text, so the caller
                    ' cannot tell from the text which of them applied.
                    aMotivo(21) = "Carteira não aceita depositária correspondente, Estado da agência diferente do Estado Do Sacado Ag. cobradora não consta no cadastro ou encerrando"
                    aMotivo(22) = "Carteira não permitida (necessário cadastrar Faixa Livre)"

                    aMotivo(26) = "AGÊNCIA/CONTA NÃO LIBERADA PARA OPERAR COM COBRANÇA"
                    aMotivo(27) = "CNPJ do cEdente inapto"
                    aMotivo(29) = "Categoria da conta inválida "
                    aMotivo(30) = "ENTRADAS BLOQUEADAS, CONTA SUSPENSA EM COBRANÇA"
                    aMotivo(31) = "conta NÃO TEM permissão para protestar (CONTATE SEU GERENTE)"

                    aMotivo(35) = "iof maior que 5%"
                    aMotivo(36) = "quantidade de moeda incompatível com valor do título"
                    aMotivo(37) = "não numérico ou igual a zeros"

                    aMotivo(42) = "nosso número fora de faixa"

                    aMotivo(52) = "Empresa não aceita Banco Correspondente"
                    aMotivo(53) = "Empresa não aceita Banco Correspondente - cobrança mensagem"
                    aMotivo(54) = "Banco Correspondente - Título com vencimento inferior a 15 dias"
                    aMotivo(55) = "cep não pertence À depositária informada"
                    aMotivo(56) = "vencto superior a 180 dias da data de entrada"
                    aMotivo(57) = "CEP só depositária Bco do Brasil com vencto inferior a 8 dias"

                    aMotivo(60) = "valor do abatimento inválido"
                    aMotivo(61) = "juros de mora maior que o permitido"
                    aMotivo(63) = "valor DA IMPORTÂNCIA POR DIA DE DESCONTO (IDD) NÃO PERMITIDO"
                    aMotivo(65) = "taxa inválida (vendor)"
                    aMotivo(66) = "invalida/fora de prazo de operação (mínimo ou máximo)"
                    aMotivo(67) = "valor do título/quantidade de moeda inválido"
                    aMotivo(68) = "carteira inválida"

                    aMotivo(69) = "CARTEIRA INVÁLIDA PARA TÍTULOS COM RATEIO DE CRÉDITO"
                    aMotivo(70) = "CEDENTE NÃO CADASTRADO PARA FAZER RATEIO DE CRÉDITO"
                    aMotivo(78) = "DUPLICIDADE DE AGÊNCIA/CONTA BENEFICIÁRIA DO RATEIO DE CRÉDITO"
                    aMotivo(80) = "QUANTIDADE DE CONTAS BENEFICIÁRIAS DO RATEIO MAIOR DO QUE O PERMITIDO (MÁXIMO DE 30 CONTAS POR TÍTULO)"
                    aMotivo(81) = "CONTA PARA RATEIO DE CRÉDITO INVÁLIDA / NÃO PERTENCE AO ITAÚ"
                    aMotivo(82) = "DESCONTO/ABATIMENTO NÃO PERMITIDO PARA TÍTULOS COM RATEIO DE CRÉDITO"
                    aMotivo(83) = "VALOR DO TÍTULO MENOR QUE A SOMA DOS VALORES ESTIPULADOS PARA RATEIO"
                    aMotivo(84) = "AGÊNCIA/CONTA BENEFICIÁRIA DO RATEIO É A CENTRALIZADORA DE CRÉDITO DO CEDENTE"
                    aMotivo(85) = "AGÊNCIA/CONTA DO CEDENTE É CONTRATUAL / RATEIO DE CRÉDITO NÃO PERMITIDO"
                    aMotivo(86) = "CÓDIGO DO TIPO DE VALOR INVÁLIDO / NÃO PREVISTO PARA TÍTULOS COM RATEIO DE CRÉDITO"
                    aMotivo(87) = "registro tipo 4 sem informação de agências/contas beneficiárias do rateio"
                    aMotivo(90) = "COBRANÇA MENSAGEM - NÚMERO DA LINHA DA MENSAGEM INVÁLIDO"
                    aMotivo(97) = "COBRANÇA MENSAGEM SEM MENSAGEM (SÓ DE CAMPOS FIXOS), PORÉM COM REGISTRO DO TIPO 7 OU 8"
                    aMotivo(98) = "REGISTRO MENSAGEM SEM FLASH CADASTRADO OU FLASH INFORMADO DIFERENTE DO CADASTRADO"
                    aMotivo(99) = "conta de cobrança COM FLASH CADASTRADO E SEM REGISTRO DE MENSAGEM CORRESPONDENTE"

                    ' Codes 91 to 96 are written after 97 to 99. The order does not matter because
                    ' each slot is assigned once before the lookup at the end.
                    aMotivo(91) = "dac agência / conta corrente inválido"
                    aMotivo(92) = "dac agência/conta/carteira/nosso número inválido"
                    aMotivo(93) = "sigla estado inválida"
                    aMotivo(94) = "SIGLA ESTADA INCOMPATÍVEL COM CEP DO SACADO"
                    aMotivo(95) = "cep DO sacAdo não numérico ou inválido"
                    aMotivo(96) = "endereço / nome / cidade sacado inválido"
                ' Group 15 has codes 1 and 4 to 11. Every text here concerns a baixa request or a
                ' title that was not written off.
                Case Is = 15
                    aMotivo(1) = "CARTEIRA/Nº NÚMERO NÃO NUMÉRICO"

                    aMotivo(4) = "Nosso Número em duplicidade num mesmo movimento "
                    aMotivo(5) = "Solicitação de baixa para título já baixado ou liquidado "
                    aMotivo(6) = "Solicitação de baixa para título não registrado no sistema "
                    aMotivo(7) = "Cobrança Prazo Curto – solicitação de baixa p/ título não registrado no sistema "
                    aMotivo(8) = "Solicitação de baixa para título em FLOATING"

                    aMotivo(10) = "Valor do titulo faz parte de Garantia de emprestimo"
                    aMotivo(11) = "PAGO ATRAVÉS DO SISPAG POR CRÉDITO EM C/C E NÃO BAIXADO"

                ' Group 16 has codes 1 to 38 with gaps. The texts here describe why an instruction
                ' for an existing title was refused.
                Case Is = 16
                    aMotivo(1) = "Instrução/Ocorrência não existente"
                    aMotivo(3) = "conta NÃO TEM permissão para protestar (CONTATE SEU GERENTE)"
                    aMotivo(6) = "Nosso Número igual a zeros "

                    aMotivo(9) = "CNPJ/CPF  do Sacador/Avalista inválido "
                    aMotivo(10) = "VALOR DO ABATIMENTO IGUAL OU MAIOR QUE O VALOR DO TÍTULO"

                    aMotivo(14) = "Registro em duplicidade "
                    aMotivo(15) = "CNPJ/CPF informado sem nome do Sacador/Avalista "

                    aMotivo(19) = "valor do abatimento maior que 90% do valor do TÍTULO"

                    aMotivo(21) = "Título não registrado no sistema "
                    aMotivo(22) = "Título baixado ou liquidado "
                    aMotivo(23) = "Instrução não aceita por ter sido emitido último aviso ao sacado "
                    aMotivo(24) = "Instrução incompatível - existe instrução de protesto para o título"
                    aMotivo(25) = "Instrução incompatível – não existe instrução de protesto para o título "
                    aMotivo(26) = "Instrução não aceita por JÁ ter sido emitidA A ORDEM DE PROTESTO AO CARTÓRIO"
                    aMotivo(27) = "Instrução não aceita por não ter sido emitida a ordem de protesto ao CARTÓRIO"
                    aMotivo(28) = "Já existe uma mesma instrução cadastrada anteriormente para o título "
                    aMotivo(29) = "Valor líquido + Valor do abatimento diferente do valor do título registrado"
                    aMotivo(30) = "Existe uma instrução de Não Protestar ativa para o título"
                    aMotivo(31) = "Existe uma ocorrência do Sacado que bloqueia a INSTRUÇÃO"
                    aMotivo(32) = "Depositária do título = 9999 ou carteira não aceita protesto "
                    aMotivo(33) = "Alteração de vencimento igual à registrada no sistema ou que torna o título vencido "
                    aMotivo(34) = "Instrução de emissão de aviso de cobrança para título vencido antes do vencimento "
                    aMotivo(35) = "Solicitação de cancelamento de instrução INEXISTENTE"
                    aMotivo(36) = "Título sofrendo alteração de controle (Agência/Conta/Carteira/Nosso Número) "
                    aMotivo(37) = "Instrução não permitida para a carteira "
                    aMotivo(38) = "INSTRUÇÃO NÃO PERMITIDA PARA TÍTULO COM RATEIO DE CRÉDITO"
                ' Group 17 has codes 2 to 87 with gaps. Most texts reject a change because the
                ' field is invalid or unchanged.
                Case Is = 17
                    aMotivo(2) = "Agência Cobradora inválida ou com o mesmo CONTEÚDO"
                    aMotivo(4) = "Sigla do Estado inválida"
                    aMotivo(5) = "Data de vencimento inválida ou com o mesmo conteúdo "
                    aMotivo(6) = "Valor do título com outra alteração simultânea"
                    aMotivo(8) = "Nome do Sacado com o mesmo CONTEÚDO"
                    aMotivo(9) = "AGÊNCIA/CONTA INCORRETA"
                    aMotivo(11) = "CEP inválido "
                    aMotivo(13) = "Seu Número com o mesmo conteúdo "

                    aMotivo(16) = "ABATIMENTO/ALTERAÇÃO DO VALOR DO TÍTULO OU SOLICITAÇÃO DE BAIXA BLOQUEADA"

                    aMotivo(20) = "ESPÉCIE INVÁLIDA"
                    aMotivo(21) = "Agência cobradora não consta no cadastro de depositária ou em encerramento "
                    aMotivo(23) = "DATA DE EMISSÃO DO TÍTULO INVÁLIDA OU COM MESMO CONTEÚDO"
                    aMotivo(41) = "CAMPO ACEITE INVÁLIDO OU COM MESMO CONTEÚDO"
                    aMotivo(42) = "ALTERAÇÃO INVÁLIDA PARA TÍTULO VENCIDO"
                    aMotivo(43) = "ALTERAÇÃO BLOQUEADA – VENCIMENTO JÁ ALTERADO"
                    aMotivo(53) = "Instrução com o mesmo conteúdo"
                    aMotivo(54) = "data VENCIMENTO para bancos correspondentes inferior ao aceito pelo banco"
                    aMotivo(55) = "Alterações iguais para o mesmo controle (Agência/Conta/Carteira/Nosso Número)"
                    aMotivo(56) = "CNPJ/CPF INVÁLIDO NÃO NUMÉRICO OU ZERADO"
                    aMotivo(57) = "PRAZO DE VENCIMENTO INFERIOR A 15 DIAS"
                    aMotivo(60) = "Valor de Iof – Alteração não permitida para carteiras de N.S. – Moeda VARIÁVEL"
                    aMotivo(61) = "Título já baixado ou liquidado ou não existe título correspondente no sistema "
                    aMotivo(66) = "Alteração não permitida para carteiras de Notas de Seguros – Moeda Variável "
                    aMotivo(81) = "Alteração bloqueada – Título com protesto "

                    aMotivo(87) = "ALTERAÇÃO BLOQUEADA – TÍTULO COM RATEIO DE CRÉDITO"
                ' Group 18 has the single code 16. Its text matches group 17 code 16 except for
                ' the plural ending, so any other code in this group returns only the prefix.
                Case Is = 18
                    aMotivo(16) = "ABATIMENTO/ALTERAÇÃO DO VALOR DO TÍTULO OU SOLICITAÇÃO DE BAIXA BLOQUEADOS"

                ' Group 24 uses four-digit codes from 1610 to 3939. For example, Comando "3814"
                ' gives "3814 SACADO APRESENTOU QUITAÇÃO DO TÍTULO". A three-digit value such as
                ' "381" falls on an empty slot and returns "381 ".
                Case Is = 24
                    aMotivo(1610) = "documentação solicitada ao cedente"
                    aMotivo(3111) = "sustação solicitada ag. cedente"
                    aMotivo(3160) = "NOME DO SACADO INCOMPLETO/INCORRETO"
                    aMotivo(3186) = "NOME DO SACADOR INCOMPLETO/INCORRETO"
                    aMotivo(3228) = "ATOS DA CORREGEDORIA ESTADUAL"
                    aMotivo(3244) = "protesto sustado / cedente não entregou a documentação"
                    aMotivo(3269) = "DATA DE EMISSÃO DO TÍTULO INVÁLIDA / IRREGULAR"
                    aMotivo(3285) = "PRAÇA NÃO ATENDIDA PELA REDE BANCÁRIA"
                    aMotivo(3301) = "CNPJ/cpf do sacado inválido / incorreto"
                    aMotivo(3319) = "sacador/avalista e pessoa física"
                    aMotivo(3327) = "cep do sacado incorreto "
                    aMotivo(3335) = "depositária incompatível com cep do sacado"
                    aMotivo(3343) = "cNPJ/cpf sacador invalido / incorreto"
                    aMotivo(3350) = "endereço do sacado insuficiente"
                    aMotivo(3368) = "praça pagto incompatível com endereço"
                    aMotivo(3376) = "FALTA NÚMERO/ESPÉCIE DO TÍTULO"
                    aMotivo(3384) = "TÍTULO ACEITO S/ ASSINATURA DO SACADOr"
                    aMotivo(3392) = "TÍTULO ACEITO S/ ENDOSSO CEDente OU IRREGular"
                    aMotivo(3400) = "TÍTULO SEM LOCAL OU DATA DE EMISSÃO"
                    aMotivo(3418) = "TÍTULO ACEITO COM VALor EXTENSO DIFerente DO NUMérico"
                    aMotivo(3426) = "TÍTULO ACEITO DEFINIR ESPÉCIE da DUPLICata"
                    aMotivo(3434) = "data emissão posterior ao vencimento"
                    aMotivo(3442) = "título aceito documento não protestável"
                    aMotivo(3459) = "título aceito extenso VENCIMENTO irregular"
                    aMotivo(3467) = "título aceito falta nome favorecido"
                    aMotivo(3475) = "título aceito falta praça de pagamento"
                    aMotivo(3483) = "título aceito falta cpf ASSINANTE cheque"
                    aMotivo(3491) = "FALTA NÚMERO DO TÍTULO (SEU NÚMERO)"
                    aMotivo(3509) = "cartório da praça com atividade suspensa"
                    aMotivo(3814) = "SACADO APRESENTOU QUITAÇÃO DO TÍTULO"
                    aMotivo(3822) = "SACADO IRÁ NEGOCIAR COM CEDENTE"
                    aMotivo(3830) = "CPF INCOMPATÍVEL COM A ESPÉCIE DO TÍTULO"
                    aMotivo(3848) = "TÍTULO DE OUTRA JURISDIÇÃO TERRITORIAL"
                    aMotivo(3855) = "TÍTULO COM EMISSÃO ANTERIOR A CONCORDATA DO SACADO"
                    aMotivo(3863) = "SACADO CONSTA NA LISTA DE FALÊNCIA"
                    aMotivo(3871) = "APRESENTANTE NÃO ACEITA PUBLICAÇÃO DE EDITAL"
                    aMotivo(3889) = "cartório COM PROBLEMAS OPERACIONAIS"
                    aMotivo(3921) = "ESPÉCIE NÃO PROTESTÁVEL NO ESTADO"
                    aMotivo(3939) = "FALTA ENDEREÇO OU DOCUMENTO DO SACADOR AVALISTA"

                ' Group 25 uses four-digit codes from 1313 to 1826. Several texts here end in a
                ' colon, because the wording expects a date or an amount to follow.
                Case Is = 25
                    ' The method appends nothing after the colon. Comando "1313" returns "1313
                    ' solicita a prorrogação do vencimento para: ", with the trailing space kept.
                    aMotivo(1313) = "solicita a prorrogação do vencimento para: "
                    aMotivo(1321) = "Solicita a dispensa dos juros de mora"
                    aMotivo(1339) = "não recebeu a mercadoria "
                    aMotivo(1347) = "a mercadoria chegou atrasada "
                    aMotivo(1354) = "a mercadoria chegou avariada "
                    aMotivo(1362) = "a mercadoria chegou incompleta "
                    aMotivo(1370) = "a mercadoria não confere com o pedido "
                    aMotivo(1388) = "a mercadoria está à disposição "
                    aMotivo(1396) = "devolveu a mercadoria "
                    aMotivo(1404) = "não recebeu a fatura "
                    aMotivo(1412) = "a fatura está em desacordo com a nota FISCAL"
                    aMotivo(1420) = "o pedido de compra foi cancelado "
                    aMotivo(1438) = "a duplicata foi cancelada "
                    aMotivo(1446) = "que nada deve ou comprou"
                    aMotivo(1453) = "que mantém entendimentos com o sacador "
                    aMotivo(1461) = "que pagará o título em: "
                    aMotivo(1479) = "que pagou o título diretamente ao cedente em: "
                    aMotivo(1487) = "que pagará o título diretamente ao cedente em:"
                    aMotivo(1495) = "que o vencimento correto é:"
                    aMotivo(1503) = "que tem desconto ou abatimento de: "
                    aMotivo(1719) = "SACADO não foi localizado; confirmar endereço "
                    aMotivo(1727) = "SACADO está em regime de concordata"
                    aMotivo(1735) = "SACADO está em regime de falência"
                    ' This text starts with a space, so the result has two spaces after the code,
                    ' e.g. "1750  SACADO se recusa a pagar juros bancários". Keep this in mind
                    ' when comparing results.
                    aMotivo(1750) = " SACADO se recusa a pagar juros bancários"
                    aMotivo(1768) = "sacado se recusa a pagar comissão de permanência"
                    aMotivo(1776) = "não foi possível a entrEGa do bloqueto ao sacado"
                    aMotivo(1784) = "bloqueto não entregue, mudou-se / desconhecido"
                    aMotivo(1792) = "bloqueto não entregue, cep errado / incompleto"
                    aMotivo(1800) = "bloqueto não entregue, número não existe/endereço incompleto"
                    aMotivo(1818) = "bloqueto não retirado pelo sacado. reenviado pelo correio"
                    aMotivo(1826) = "endereço de e-mail inválido/COBRANÇA MENSAGEM. bloqueto enviado pelo correio"

                ' Group 57 has only two codes, 1156 and 2261. Any other value in this group
                ' returns just the prefix.
                Case Is = 57
                    aMotivo(1156) = "NÃO PROTESTAR"
                    aMotivo(2261) = "DISPENSAR JUROS/COMISSÃO DE  PERMANÊNCIA"

                ' Group 69 holds cheque return reasons with codes 11 to 49. The texts for 43 and
                ' 49 refer to other codes of this same group.
                Case Is = 69
                    aMotivo(11) = "Cheque sem fundos - primeira apresentação."
                    aMotivo(12) = "Cheque sem fundos - segunda apresentação."
                    aMotivo(13) = "Conta encerrada."
                    aMotivo(14) = "Prática espúria."
                    aMotivo(20) = "Folha de cheque cancelada por solicitação do correntista."
                    aMotivo(21) = "Contra-ordem (ou Revogação) ou Oposição (ou Sustação) ao Pagamento pelo Emitente ou pelo Portador."
                    aMotivo(22) = "Divergência ou insuficiência de assinatura."
                    aMotivo(23) = "Cheques emitidos por entidades e órgãos da administração pública federal direta e indireta, em desacordo com os requisitos constantes do artigo 74, § 2º, do Decreto-lei nº 200, de 25.02.1967."
                    aMotivo(24) = "Bloqueio judicial ou determinação do Banco Central do Brasil."
                    aMotivo(25) = "Cancelamento de talonário pelo banco sacado."
                    aMotivo(28) = "Contra-ordem (ou Revogação) ou Oposição (ou Sustação) ao Pagamento Ocasionada por Furto ou Roubo."
                    aMotivo(29) = "Cheque bloqueado por falta de confirmação do recebimento do talonário pelo correntista."
                    aMotivo(30) = "Furto ou roubo de malotes."
                    aMotivo(31) = "Erro formal (sem data de emissão, com o mês grafado numericamente, ausência de assinatura, não-registro do valor por extenso)."
                    aMotivo(32) = "Ausência ou irregularidade na aplicação do carimbo de compensação."
                    aMotivo(33) = "Divergência de endosso."
                    aMotivo(34) = "Cheque apresentado por estabelecimento bancário que não o indicado no cruzamento em preto, sem o endosso-mandato."
                    aMotivo(35) = "Cheque fraudado, emitido sem prévio controle ou responsabilidade do estabelecimento bancário (cheque universal), ou ainda com adulteração da praça sacada."
                    aMotivo(36) = "Cheque emitido com mais de um endosso."
                    aMotivo(40) = "Moeda inválida."
                    aMotivo(41) = "Cheque apresentado a banco que não o sacado."
                    aMotivo(42) = "Cheque não-compensável na sessão ou sistema de compensação em que foi apresentado."
                    aMotivo(43) = "Cheque, devolvido anteriormente pelos motivos 21, 22, 23, 24, 31 ou 34, não-passível de reapresentação em virtude de persistir o motivo da devolução."
                    aMotivo(44) = "Cheque prescrito."
                    aMotivo(45) = "Cheque emitido por entidade obrigada a realizar movimentação e utilização de recursos financeiros do Tesouro Nacional mediante ordem bancária."
                    aMotivo(48) = "Cheque de valor superior ao estabelecido, Emitido sem a identificação do beneficiário, devendo ser devolvido a qualquer tempo."
                    aMotivo(49) = "Remessa nula, caracterizada pela reapresentação de cheque devolvido pelos motivos 12, 13, 14, 20, 25, 28, 30, 35, 43, 44 e 45, podendo a sua devolução ocorrer a qualquer tempo."

            End Select

            ' CInt parses Comando into the index, so "07" and "7" reach the same slot, but the
            ' prefix keeps Comando as given. With Nr_Posicao 3, "07" returns "07 VALOR DO TÍTULO
            ' MAIOR QUE 10.000.000,00". An empty or non-numeric Comando makes CInt throw. A value
            ' above 5000 or below 0 throws an index error. Both cases land in the Catch block.
            Motivo = Comando & " " & aMotivo(CInt(Comando))
        Catch ex As Exception
            ' The exception message is joined with the running method's name, taken from
            ' reflection, and handed to Trata_Erros. The exception is not rethrown, so callers
            ' only see the empty result set below.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            ' On failure the result is "", with no code prefix. A caller can tell this apart from
            ' an unknown but valid code, which still returns the code and a space.
            Motivo = ""
        End Try

        Return Motivo
    End Function

    ''' <summary>
    ''' Returns the Santander occurrence text for a code, with no code prefix. A valid code with no
    ''' text returns Nothing rather than "". That happens for 0, 18 to 20, 23 and 27 to 100.
    ''' </summary>
    Public Function Get_Ocorrencia_Santander(ByVal Nr_Posicao As Long) As String
        Dim Ocorrencia As String
        ' Upper bound 100 gives slots 0 to 100. Only 1 to 17, 21, 22 and 24 to 26 are filled.
        Dim Vetor_Ocorrencia(100) As String

        Try
            Vetor_Ocorrencia(1) = "título não existe"
            Vetor_Ocorrencia(2) = "entrada tít. confirmada"
            Vetor_Ocorrencia(3) = "entrada tít. rejeitada"
            Vetor_Ocorrencia(4) = "SPC"
            Vetor_Ocorrencia(5) = "descontado"
            Vetor_Ocorrencia(6) = "liquidação"
            Vetor_Ocorrencia(7) = "liquidação por conta"
            Vetor_Ocorrencia(8) = "liquidação por saldo"
            Vetor_Ocorrencia(9) = "baixa automática"
            Vetor_Ocorrencia(10) = "tít. baix. conf. instrução ou por título protestado"

            Vetor_Ocorrencia(11) = "em ser"
            Vetor_Ocorrencia(12) = "abatimento concedido"
            Vetor_Ocorrencia(13) = "abatimento cancelado"
            Vetor_Ocorrencia(14) = "prorrogação de vencimento"
            Vetor_Ocorrencia(15) = "Enviado para Cartório"
            Vetor_Ocorrencia(16) = "tít. já baixado/liquidado"
            Vetor_Ocorrencia(17) = "liquidado em cartório"

            Vetor_Ocorrencia(21) = "Entrada em Cartório"
            Vetor_Ocorrencia(22) = "Retirado de cartório"

            Vetor_Ocorrencia(24) = "Custas de Cartório"
            Vetor_Ocorrencia(25) = "Protestar Título"
            Vetor_Ocorrencia(26) = "Sustar Protesto"


            ' CInt narrows the Long. A value beyond the Integer range throws an overflow error,
            ' and a value above 100 or below 0 throws an index error. Both return "" through the
            ' Catch block.
            Ocorrencia = Vetor_Ocorrencia(CInt(Nr_Posicao))
        Catch ex As Exception
            ' Same error path as the other lookups: the message and method name go to Trata_Erros,
            ' and the function returns "".
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Ocorrencia = ""
        End Try

        Return Ocorrencia
    End Function

    ''' <summary>
    ''' Returns the Caixa occurrence text for a code. Unlike the Santander lookup, each text already
    ''' starts with its two-digit code and a hyphen. Codes 0, 13 to 19, 34 to 98 and 100 have no
    ''' text and return Nothing.
    ''' </summary>
    Public Function Get_Ocorrencia_Caixa(ByVal Nr_Posicao As Long) As String
        Dim Ocorrencia As String
        Dim Vetor_Ocorrencia(100) As String

        Try
            ' The prefix is part of the stored text, so the caller must not add the code again.
            ' For example, code 1 returns "01-Entrada Confirmada".
            Vetor_Ocorrencia(1) = "01-Entrada Confirmada"
            Vetor_Ocorrencia(2) = "02-Baixa Confirmada"
            Vetor_Ocorrencia(3) = "03-Abatimento Concedido"
            Vetor_Ocorrencia(4) = "04-Abatimento Cancelado"
            Vetor_Ocorrencia(5) = "05-Vencimento Alterado"
            Vetor_Ocorrencia(6) = "06-Uso da Empresa Alterado"
            Vetor_Ocorrencia(7) = "07-Prazo de Protesto Alterado"
            Vetor_Ocorrencia(8) = "08-Prazo de Devolução Alterado"
            Vetor_Ocorrencia(9) = "09-Alteração Confirmada"
            Vetor_Ocorrencia(10) = "10-Alteração com Reemissão de Boquete Confirmada"
            Vetor_Ocorrencia(11) = "11-Alteração da Opção de Protesto para Devolução Confirmada"
            Vetor_Ocorrencia(12) = "12-Alteração da Opção de Devolução para protesto Confirmada"

            ' This text carries trailing spaces, so an exact comparison against "20-Em Ser" fails
            ' unless the result is trimmed.
            Vetor_Ocorrencia(20) = "20-Em Ser            "
            Vetor_Ocorrencia(21) = "21-Liquidação"
            Vetor_Ocorrencia(22) = "22-Liquidação em Cartório"
            Vetor_Ocorrencia(23) = "23-Baixa por Devolução"
            Vetor_Ocorrencia(24) = "24-Baixa Franco Pagamento"
            Vetor_Ocorrencia(25) = "25-Baixa por Protesto"
            Vetor_Ocorrencia(26) = "26-Título enviado para Cartório"
            Vetor_Ocorrencia(27) = "27-Sustação de Protesto"
            Vetor_Ocorrencia(28) = "28-Estorno de Protesto"
            Vetor_Ocorrencia(29) = "29-Estorno de Sustação de Protesto"
            Vetor_Ocorrencia(30) = "30-Alteração de Título"
            Vetor_Ocorrencia(31) = "31-Tarifa sobre Título Vencido"
            Vetor_Ocorrencia(32) = "32-Outras Tarifas de Alteração"
            Vetor_Ocorrencia(33) = "33-Estorno de Baixa /Liquidação"

            ' Code 99 marks a rejection whose reason is given separately. That rejection code can
            ' be translated with Get_Motivo_Ocorrencia_Caixa.
            Vetor_Ocorrencia(99) = "99-Rejeição do Título - Cód. rejeição informado nas POS 80 a 82"

            ' Nr_Posicao above 100, below 0, or beyond the Integer range makes this line throw,
            ' which sends control to the Catch block. It never returns a text from a neighbouring
            ' slot.
            Ocorrencia = Vetor_Ocorrencia(CInt(Nr_Posicao))
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Ocorrencia = ""
        End Try

        Return Ocorrencia
    End Function

    ''' <summary>
    ''' Returns the Caixa rejection reason text for a code, with the two-digit code and a hyphen
    ''' already inside the text. Filled codes are scattered between 1 and 84. Any other value from 0
    ''' to 100 returns Nothing.
    ''' </summary>
    Public Function Get_Motivo_Ocorrencia_Caixa(ByVal Nr_Posicao As Long) As String
        Dim Motivo As String
        Dim aMotivo(100) As String

        Try
            aMotivo(1) = "01-Movimento sem Cedente Correspondente"
            aMotivo(2) = "02-Movimento sem Título Correspondente"

            aMotivo(8) = "08-Movimento para Título já com Movimentação no dia"
            aMotivo(9) = "09-Nosso Número não Pertence ao Cedente"
            aMotivo(10) = "10-Inclusão de Título já Existente"
            aMotivo(12) = "12-Movimento Duplicado"
            aMotivo(13) = "13-Entrada Inválida para Cobrança Caucionada ( Cedente não possui conta Caução)"

            aMotivo(20) = "20-CEP do Sacado não Encontrado ( Não foi possível a Determinação da Agência Cobradora para o Título)"
            aMotivo(21) = "21-Agência Cobradora não Encontrada( Agência Designada para Cobradora não Cadastrada no SICOB)"
            aMotivo(22) = "22-Agência Cedente não Encontrada (Agência do Cedente não Cadastrada no SICOB)"

            aMotivo(45) = "45-Data de vencimento maior que 1 ano"

            aMotivo(49) = "49-Movimento Inválido para Título Baixado/Liquidado"
            aMotivo(50) = "50-Movimento Inválido para Título enviado ao cartório"

            aMotivo(54) = "54-Faixa de CEP da Agência Cobradora não Abrange CEP do Sacado"
            aMotivo(55) = "55-Título já com Opção de Devolução"
            aMotivo(56) = "56-Processo de Protesto em Andamento"
            aMotivo(57) = "57-Título já com Opção de Protesto"
            aMotivo(58) = "58-Processo de Devolução em Andamento"
            aMotivo(59) = "59-Novo Prazo p/ Protesto/ Devolução Inválido"

            aMotivo(76) = "76-Alteração de Prazo de Protesto Inválida"
            aMotivo(77) = "77-Alteração de Prazo de Devolução Inválida"

            aMotivo(81) = "81-CEP do Sacado Inválido"
            aMotivo(82) = "82-CNPJ/CPF do Sacado Inválido (Dígito não Confere)"
            aMotivo(83) = "83-Número do Documento (Seu Número) inválido"
            aMotivo(84) = "84-Protesto inválido para título sem Número do Documento (Seu Número)"

            ' For example, Nr_Posicao 82 returns "82-CNPJ/CPF do Sacado Inválido (Dígito não
            ' Confere)". Nr_Posicao 3 falls on an empty slot and returns Nothing. Nr_Posicao 101
            ' throws and returns "".
            Motivo = aMotivo(CInt(Nr_Posicao))
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Motivo = ""
        End Try

        Return Motivo
    End Function

    ''' <summary>
    ''' Returns the Caixa occurrence text for the SIGCB table, with no code prefix. It uses the same
    ''' numbers as Get_Ocorrencia_Caixa but a different meaning for each, so a caller must pick the
    ''' lookup that matches the file layout it is reading.
    ''' </summary>
    Public Function Get_Ocorrencia_Caixa_SIGCB(ByVal Nr_Posicao As Long) As String
        Dim Ocorrencia As String
        ' Slots 0 to 100 exist. Codes 1 to 9, 12 to 14, 19, 20, 25 to 28, 30, 35 to 41, 44 and 45
        ' have text, and the remaining slots return Nothing.
        Dim Vetor_Ocorrencia(100) As String

        Try
            Vetor_Ocorrencia(1) = "Solicitação de Impressão de Títulos Confirmada"
            Vetor_Ocorrencia(2) = "Entrada Confirmada"
            Vetor_Ocorrencia(3) = "Entrada Rejeitada"
            Vetor_Ocorrencia(4) = "Transferência de Carteira/Entrada"
            Vetor_Ocorrencia(5) = "Transferência de Carteira/Baixa"
            Vetor_Ocorrencia(6) = "Liquidação"
            Vetor_Ocorrencia(7) = "Confirmação do Recebimento da Instrução de Desconto"
            Vetor_Ocorrencia(8) = "Confirmação do Recebimento do Cancelamento do Desconto"
            Vetor_Ocorrencia(9) = "Baixa"

            Vetor_Ocorrencia(12) = "Confirmação Recebimento Instrução de Abatimento"
            Vetor_Ocorrencia(13) = "Confirmação Recebimento Instrução de Cancelamento Abatimento"
            Vetor_Ocorrencia(14) = "Confirmação Recebimento Instrução Alteração de Vencimento"

            Vetor_Ocorrencia(19) = "Confirmação Recebimento Instrução de Protesto"
            Vetor_Ocorrencia(20) = "Confirmação Recebimento Instrução de Sustação/Cancelamento de Protesto"

            Vetor_Ocorrencia(25) = "Protestado e Baixado (Baixa por Ter Sido Protestado)"
            Vetor_Ocorrencia(26) = "Instrução Rejeitada"
            Vetor_Ocorrencia(27) = "Confirmação do Pedido de Alteração de Outros Dados"
            Vetor_Ocorrencia(28) = "Débito de Tarifas/Custas"

            Vetor_Ocorrencia(30) = "Alteração de Dados Rejeitada"

            Vetor_Ocorrencia(35) = "Confirmação de Inclusão Banco de Sacado"
            Vetor_Ocorrencia(36) = "Confirmação de Alteração Banco de Sacado"
            Vetor_Ocorrencia(37) = "Confirmação de Exclusão Banco de Sacado"
            Vetor_Ocorrencia(38) = "Emissão de Bloquetos de Banco de Sacado"
            Vetor_Ocorrencia(39) = "Manutenção de Sacado Rejeitada"
            Vetor_Ocorrencia(40) = "Entrada de Título via Banco de Sacado Rejeitada"
            Vetor_Ocorrencia(41) = "Manutenção de Banco de Sacado Rejeitada"

            Vetor_Ocorrencia(44) = "Estorno de Baixa / Liquidação"
            Vetor_Ocorrencia(45) = "Alteração de Dados"

            ' Codes outside 0 to 100, or beyond the Integer range, throw here and return ""
            ' through the Catch block. For example, code 26 returns "Instrução Rejeitada".
            Ocorrencia = Vetor_Ocorrencia(CInt(Nr_Posicao))
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Ocorrencia = ""
        End Try

        Return Ocorrencia
    End Function

End Class
