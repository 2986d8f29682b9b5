' Translates codes from bank collection return records into their Portuguese description text,
' using tables that each call builds and then discards. One lookup picks one of three motive
' tables from an occurrence position, then indexes that table by the numeric motive code. Another
' scans a list of prefixed entries for a two-character code, and the third indexes one positional
' array of occurrence codes. The lookups keep no state between calls and can be called in any
' order. Each one reports any exception to Trata_Erros with its own method name and returns "" in
' that case, while an in-range code with no text comes back as Nothing from the two indexed
' lookups.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Escrituracao = nMivorio.ServicosBancarios.Cobranca
Partial Public Class Boleto

    '########################################################################################
    Function Get_Motivo_Ocorrencia_Caixa_SIGCB(Nr_Posicao As Long, Nr_Motivo As String) As String
        ' Everything sits inside this Try, including the final array access, so a motive code that
        ' parses outside 0 to 999 never reaches the caller as an exception. Nr_Motivo becomes an
        ' index through Val, which reads leading digits and stops at the first other character.
        ' For example, "12AB" gives 12, while a non-numeric code such as "AB" gives 0. Slot 0 is
        ' never assigned in any of the three tables, so such input yields Nothing. Val also
        ' accepts a decimal point and CLng then rounds half to even, so "2.5" becomes index 2.
        Try
            ' Slots 0 to 999. Any slot the chosen table does not fill stays Nothing, so a code
            ' with no text comes back as Nothing rather than "".
            Dim Vetor_Motivo(999) As String

            Dim I As Long
            I = 0

            ' Tipo_Campo records which table the second Select Case fills. 1 is the
            ' validation-error texts, 2 the tariff and cost texts, 3 the payment and write-off
            ' channel texts, and 0 means no table.
            Dim Tipo_Campo As Long
            Tipo_Campo = 0

            ' Nr_Posicao is a Long and the cases are string literals, so the comparison is numeric
            ' and leading zeros do not matter. For example, 2 matches "02" and 30 matches "30".
            Select Case Nr_Posicao
                ' Four positions share the validation-error table. Select Case stops at the first
                ' Case that matches, so a position listed on two Case lines would only ever reach
                ' the first. A new position belongs on exactly one of these lines.
                Case "02", "03", "26", "30" : Tipo_Campo = 1
                ' Only position 28 reaches the tariff and cost table. For example, Nr_Posicao 28
                ' with Nr_Motivo "04" gives Tipo_Campo 2 and then slot 4, "Tarifa de Protesto".
                Case "28" : Tipo_Campo = 2
                ' Positions 6, 9 and 17 share the channel table, so a given motive code reads the
                ' same text for each of them. For example, position 9 with motive "06" ends at
                ' slot 6 of table 3, "Internet Banking", and so does position 17 with "06".
                Case "06", "09", "17" : Tipo_Campo = 3
            End Select

            ' A position outside every case leaves Tipo_Campo at 0. No slot is then filled, and
            ' any in-range motive code returns Nothing.
            Select Case Tipo_Campo
                ' Slots 1 to 99 are filled without gaps, so every motive from "01" to "99" has
                ' text here. Within 0 to 999, only 0 and 100 to 999 come back as Nothing. For
                ' example, Nr_Posicao 3 with Nr_Motivo "48" selects table 1, Val gives 48, and the
                ' result is "CEP Inválido".
                Case 1 'Motivos de Ocorrência "02", "03", "26", "30"
                    ' The same 99 texts appear again, each with its two-digit code in front, in
                    ' the pre-validation list of Get_Pre_Critica_Caixa_SIGCB. Editing a wording
                    ' here does not change that lookup unless the matching entry there is edited
                    ' too.
                    Vetor_Motivo(1) = "Código do Banco Inválido"
                    Vetor_Motivo(2) = "Código do Registro Inválido"
                    Vetor_Motivo(3) = "Código do Segmento Inválido"
                    Vetor_Motivo(4) = "Código do Movimento não Permitido p/ Carteira"
                    Vetor_Motivo(5) = "Código do Movimento Inválido"
                    Vetor_Motivo(6) = "Tipo Número Inscrição Cedente Inválido"
                    Vetor_Motivo(7) = "Agencia/Conta/DV Inválidos"
                    Vetor_Motivo(8) = "Nosso Número Inválido"
                    ' Motive "09" parses to 9 and lands here. "9" and " 9" reach the same slot,
                    ' because Val skips leading blanks.
                    Vetor_Motivo(9) = "Nosso Número Duplicado"
                    Vetor_Motivo(10) = "Carteira Inválida"
                    Vetor_Motivo(11) = "Data de Geração Inválida"
                    Vetor_Motivo(12) = "Tipo de Documento Inválido"
                    Vetor_Motivo(13) = "Identif. Da Emissão do Bloqueto Inválida"
                    Vetor_Motivo(14) = "Identif. Da Distribuição do Bloqueto Inválida"
                    Vetor_Motivo(15) = "Características Cobrança Incompatíveis"
                    Vetor_Motivo(16) = "Data de Vencimento Inválida"
                    Vetor_Motivo(17) = "Data de Vencimento Anterior a Data de Emissão"
                    Vetor_Motivo(18) = "Vencimento fora do prazo de operação"
                    ' The letters XX are part of the stored text and are returned unchanged. No
                    ' code here puts a number of days in their place.
                    Vetor_Motivo(19) = "Título a Cargo de Bco Correspondentes c/ Vencto Inferior a XX Dias"
                    Vetor_Motivo(20) = "Valor do Título Inválido"
                    Vetor_Motivo(21) = "Espécie do Título Inválida"
                    Vetor_Motivo(22) = "Espécie do Título Não Permitida para a Carteira"
                    Vetor_Motivo(23) = "Aceite Inválido"
                    Vetor_Motivo(24) = "Data da Emissão Inválida"
                    Vetor_Motivo(25) = "Data da Emissão Posterior a Data de Entrada"
                    Vetor_Motivo(26) = "Código de Juros de Mora Inválido"
                    Vetor_Motivo(27) = "Valor/Taxa de Juros de Mora Inválido"
                    Vetor_Motivo(28) = "Código do Desconto Inválido"
                    Vetor_Motivo(29) = "Valor do Desconto Maior ou Igual ao Valor do Título"
                    Vetor_Motivo(30) = "Desconto a Conceder Não Confere"
                    Vetor_Motivo(31) = "Concessão de Desconto - Já Existe Desconto Anterior"
                    Vetor_Motivo(32) = "Valor do IOF Inválido"
                    Vetor_Motivo(33) = "Valor do Abatimento Inválido"
                    Vetor_Motivo(34) = "Valor do Abatimento Maior ou Igual ao Valor do Título"
                    Vetor_Motivo(35) = "Valor Abatimento a Conceder Não Confere"
                    Vetor_Motivo(36) = "Concessão de Abatimento - Já Existe Abatimento Anterior"
                    Vetor_Motivo(37) = "Código para Protesto Inválido"
                    Vetor_Motivo(38) = "Prazo para Protesto Inválido"
                    Vetor_Motivo(39) = "Pedido de Protesto Não Permitido para o Título"
                    Vetor_Motivo(40) = "Título com Ordem de Protesto Emitida"
                    Vetor_Motivo(41) = "Pedido Cancelamento/Sustação p/ Títulos sem Instrução Protesto"
                    Vetor_Motivo(42) = "Código para Baixa/Devolução Inválido"
                    Vetor_Motivo(43) = "Prazo para Baixa/Devolução Inválido"
                    Vetor_Motivo(44) = "Código da Moeda Inválido"
                    Vetor_Motivo(45) = "Nome do Sacado Não Informado"
                    Vetor_Motivo(46) = "Tipo/Número de Inscrição do Sacado Inválidos"
                    Vetor_Motivo(47) = "Endereço do Sacado Não Informado"
                    Vetor_Motivo(48) = "CEP Inválido"
                    Vetor_Motivo(49) = "CEP Sem Praça de Cobrança (Não Localizado)"
                    Vetor_Motivo(50) = "CEP Referente a um Banco Correspondente"
                    Vetor_Motivo(51) = "CEP incompatível com a Unidade da Federação"
                    Vetor_Motivo(52) = "Unidade da Federação Inválida"
                    Vetor_Motivo(53) = "Tipo/Número de Inscrição do Sacador/Avalista Inválidos"
                    Vetor_Motivo(54) = "Sacador/Avalista Não Informado"
                    Vetor_Motivo(55) = "Nosso número no Banco Correspondente Não Informado"
                    Vetor_Motivo(56) = "Código do Banco Correspondente Não Informado"
                    Vetor_Motivo(57) = "Código da Multa Inválido"
                    Vetor_Motivo(58) = "Data da Multa Inválida"
                    Vetor_Motivo(59) = "Valor/Percentual da Multa Inválido"
                    Vetor_Motivo(60) = "Movimento para Título Não Cadastrado"
                    Vetor_Motivo(61) = "Alteração da Agência Cobradora/DV Inválida"
                    Vetor_Motivo(62) = "Tipo de Impressão Inválido"
                    Vetor_Motivo(63) = "Entrada para Título já Cadastrado"
                    Vetor_Motivo(64) = "Entrada Inválida para Cobrança Caucionada"
                    Vetor_Motivo(65) = "CEP do Sacado não encontrado"
                    Vetor_Motivo(66) = "Agencia Cobradora não encontrada"
                    Vetor_Motivo(67) = "Agencia Cedente não encontrada"
                    Vetor_Motivo(68) = "Movimentação inválida para título"
                    Vetor_Motivo(69) = "Alteração de dados inválida"
                    Vetor_Motivo(70) = "Apelido do cliente não cadastrado"
                    Vetor_Motivo(71) = "Erro na composição do arquivo"
                    Vetor_Motivo(72) = "Lote de serviço inválido"
                    Vetor_Motivo(73) = "Código do Cedente inválido"
                    Vetor_Motivo(74) = "Cedente não pertencente a Cobrança Eletrônica"
                    Vetor_Motivo(75) = "Nome da Empresa inválido"
                    Vetor_Motivo(76) = "Nome do Banco inválido"
                    Vetor_Motivo(77) = "Código da Remessa inválido"
                    Vetor_Motivo(78) = "Data/Hora Geração do arquivo inválida"
                    Vetor_Motivo(79) = "Número Sequencial do arquivo inválido"
                    Vetor_Motivo(80) = "Versão do Lay out do arquivo inválido"
                    Vetor_Motivo(81) = "Literal REMESSA-TESTE - Válido só p/ fase testes"
                    Vetor_Motivo(82) = "Literal REMESSA-TESTE - Obrigatório p/ fase testes"
                    Vetor_Motivo(83) = "Tp Número Inscrição Empresa inválido"
                    Vetor_Motivo(84) = "Tipo de Operação inválido"
                    Vetor_Motivo(85) = "Tipo de serviço inválido"
                    Vetor_Motivo(86) = "Forma de lançamento inválido"
                    Vetor_Motivo(87) = "Número da remessa inválido"
                    Vetor_Motivo(88) = "Número da remessa menor/igual remessa anterior"
                    Vetor_Motivo(89) = "Lote de serviço divergente"
                    Vetor_Motivo(90) = "Número sequencial do registro inválido"
                    Vetor_Motivo(91) = "Erro seq de segmento do registro detalhe"
                    Vetor_Motivo(92) = "Cod movto divergente entre grupo de segm"
                    Vetor_Motivo(93) = "Qtde registros no lote inválido"
                    Vetor_Motivo(94) = "Qtde registros no lote divergente"
                    Vetor_Motivo(95) = "Qtde lotes no arquivo inválido"
                    Vetor_Motivo(96) = "Qtde lotes no arquivo divergente"
                    Vetor_Motivo(97) = "Qtde registros no arquivo inválido"
                    Vetor_Motivo(98) = "Qtde registros no arquivo divergente"
                    ' 99 is the highest index this table fills. A motive such as "100" parses to
                    ' 100 and returns Nothing, while "1000" parses past the array bound and ends
                    ' in the Catch with "".
                    Vetor_Motivo(99) = "Código de DDD inválido"

                ' This table is sparse. Codes 1 to 21, 31, 42 and 45 have text, and every other
                ' slot returns Nothing. A new code only needs its own index assigned here.
                Case 2 'Motivos de Ocorrência "28"
                    ' Unlike table 3, this table fills slot 1, so position 28 with motive "01"
                    ' returns text rather than Nothing.
                    Vetor_Motivo(1) = "Tarifa de Emissão de Extrato de Posição"
                    Vetor_Motivo(2) = "Tarifa de Manutenção de Título Vencido"
                    Vetor_Motivo(3) = "Tarifa de Sustação"
                    Vetor_Motivo(4) = "Tarifa de Protesto"
                    Vetor_Motivo(5) = "Tarifa de Outras Instruções"
                    Vetor_Motivo(6) = "Tarifa de Outras Ocorrências"
                    Vetor_Motivo(7) = "Tarifa de Envio de Duplicata ao Sacado"
                    Vetor_Motivo(8) = "Custas de Protesto"
                    Vetor_Motivo(9) = "Custas de Sustação de Protesto"
                    Vetor_Motivo(10) = "Custas de Cartório Distribuidor"
                    Vetor_Motivo(11) = "Custas de Edital"
                    Vetor_Motivo(12) = "Redisponibilização de Arquivo Retorno Eletrônico"
                    ' Position 28 with motive "13" returns this text. The same motive at position
                    ' 2 returns "Identif. Da Emissão do Bloqueto Inválida" from table 1, because
                    ' each call fills only the one table that Tipo_Campo selects.
                    Vetor_Motivo(13) = "Tarifa Sobre Registro Cobrada na Baixa/Liquidação"
                    Vetor_Motivo(14) = "Tarifa Sobre Reapresentação Automática"
                    Vetor_Motivo(15) = "Banco de Sacados"
                    Vetor_Motivo(16) = "Tarifa Sobre Informações Via Fax"
                    Vetor_Motivo(17) = "Entrega Aviso Disp Bloqueto via e-amail ao sacado (s/ emissão Bloqueto)"
                    Vetor_Motivo(18) = "Emissão de Bloqueto Pré-impresso CAIXA matricial"
                    Vetor_Motivo(19) = "Emissão de Bloqueto Pré-impresso CAIXA A4"
                    Vetor_Motivo(20) = "Emissão de Bloqueto Padrão CAIXA"
                    Vetor_Motivo(21) = "Emissão de Bloqueto/Carnê"
                    ' Indices 22 to 30 are skipped here. For example, position 28 with motive "25"
                    ' returns Nothing, while "31" returns this entry.
                    Vetor_Motivo(31) = "Emissão de Aviso de Vencido"
                    ' Table 1 also fills index 42. Only Tipo_Campo decides which of the two texts
                    ' a motive of 42 returns.
                    Vetor_Motivo(42) = "Alteração cadastral de dados do título - sem emissão de aviso"
                    ' 45 is the highest tariff index, so any motive from 46 to 999 at position 28
                    ' returns Nothing.
                    Vetor_Motivo(45) = "Emissão de 2ª via de Bloqueto Cobrança Registrada"

                ' This table starts at index 2, so code 1 returns Nothing, as does any code above
                ' 14.
                Case 3 'Motivos de Pagamento "6", "9", "17"
                    ' For example, Nr_Posicao 6 with Nr_Motivo "03" gives Tipo_Campo 3 and slot 3,
                    ' "Agências CAIXA".
                    Vetor_Motivo(2) = "Casa Lotérica"
                    Vetor_Motivo(3) = "Agências CAIXA"
                    Vetor_Motivo(4) = "Compensação Eletrônica"
                    Vetor_Motivo(5) = "Compensação Convencional"
                    Vetor_Motivo(6) = "Internet Banking"
                    Vetor_Motivo(7) = "Correspondente Bancário"
                    Vetor_Motivo(8) = "Em Cartório"
                    Vetor_Motivo(9) = "Comandada Banco"
                    Vetor_Motivo(10) = "Comandada Cliente via Arquivo"
                    ' Motive "11" at position 6 returns this text. The same motive at position 28
                    ' returns "Custas de Edital" instead, because the index alone never decides
                    ' the table.
                    Vetor_Motivo(11) = "Comandada Cliente On-line"
                    Vetor_Motivo(12) = "Decurso Prazo - Cliente"
                    Vetor_Motivo(13) = "Decurso Prazo - Banco"
                    ' 14 is the last entry, so a payment motive of 15 or more returns Nothing.
                    Vetor_Motivo(14) = "Protestado"


            End Select

            ' An index below 0 or above 999 throws. The Catch below then reports it and returns ""
            ' instead of Nothing.
            Return Vetor_Motivo(CLng(Val(Nr_Motivo)))

        Catch ex As Exception

            ' Sends the exception text plus this method's name to the shared handler. Returning ""
            ' keeps the caller running, but a failed lookup then looks the same as a blank
            ' description.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            ' In Visual Basic, comparing a string with = "" treats Nothing and "" alike. A caller
            ' that must tell this error path apart from an unfilled slot has to test Is Nothing
            ' instead.
            Return ""
        End Try
    End Function
    '########################################################################################
    Function Get_Pre_Critica_Caixa_SIGCB(Ds_Erro As String) As String
        ' The list is rebuilt on every call, and both the build and the scan run inside this Try.
        Try
            ' Up to 1000 entries fit. The slots left unset are Nothing, and the loop below also
            ' visits them.
            Dim Vetor_Motivo(999) As String

            ' Each entry must be exactly a two-character code, one space, then the text. The code
            ' is read from characters 1 to 2 and the text from character 3 onward. A longer or
            ' shorter code would never match, or would return text with the wrong part cut off.
            Vetor_Motivo(1) = "AA Cód Desconto Preenchido, Obrig Data e Valor/Perc"
            ' A one-character Ds_Erro such as "A" never equals any stored two-character prefix, so
            ' it returns "".
            Vetor_Motivo(2) = "AB Cod Desconto Obrigatório p/ Cód Mov = 7"
            Vetor_Motivo(3) = "AC Forma de Cadastramento Inválida"
            Vetor_Motivo(4) = "AD Data de Desconto deve estar em Ordem Crescente"
            Vetor_Motivo(5) = "AE Data de Desconto é Posterior a Data de Vencimento"
            Vetor_Motivo(6) = "AF Título não está com situação Em Aberto"
            Vetor_Motivo(7) = "AG Título já está Vencido / Vencendo"
            Vetor_Motivo(8) = "AH Não existe desconto a ser cancelado"
            Vetor_Motivo(9) = "AI Data solicitada p/ Prot/Dev é anterior a data atual"
            Vetor_Motivo(10) = "AJ Código do Sacado Inválido"
            Vetor_Motivo(11) = "AK Número da Parcela Invalida ou Fora de Sequencia"
            Vetor_Motivo(12) = "AL Estorno de Envio Não Permitido"
            Vetor_Motivo(13) = "AM Nosso Numero Fora de Sequencia"
            ' Letter codes sit in alphabetical blocks: AA to AM in slots 1 to 13, VA to VZ in 14
            ' to 39, WA to WZ in 40 to 65, XA to XZ in 66 to 91, YA to YZ in 92 to 117, and ZA to
            ' ZZ in 118 to 143. The block order does not affect matching, because the loop checks
            ' every slot.
            Vetor_Motivo(14) = "VA Arq.Ret.Inexis. P/ Redisp. Nesta Dt/Nro"
            Vetor_Motivo(15) = "VB Registro Duplicado"
            Vetor_Motivo(16) = "VC Cedente deve ser padrão CNAB240"
            Vetor_Motivo(17) = "VD Ident. Banco Sacado Inválida"
            Vetor_Motivo(18) = "VE Num Docto Cobr Inválido"
            Vetor_Motivo(19) = "VF Vlr/Perc a ser concedido inválido"
            Vetor_Motivo(20) = "VG Data de Inscrição Inválida"
            Vetor_Motivo(21) = "VH Data Movto Inválida"
            Vetor_Motivo(22) = "VI Data Inicial Inválida"
            Vetor_Motivo(23) = "VJ Data Final Inválida"
            Vetor_Motivo(24) = "VK Banco de Sacado já cadastrado"
            Vetor_Motivo(25) = "VL Cedente não cadastrado"
            Vetor_Motivo(26) = "VM Número de Lote Duplicado"
            Vetor_Motivo(27) = "VN Forma de Emissão de Bloqueto Inválida"
            Vetor_Motivo(28) = "VO Forma Entrega Bloqueto Inválida p/ Emissão via Banco"
            Vetor_Motivo(29) = "VP Forma Entrega Bloqueto Invalida p/ Emissão via Cedente"
            Vetor_Motivo(30) = "VQ Opção para Endosso Inválida"
            Vetor_Motivo(31) = "VR Tipo de Juros ao Mês Inválido"
            Vetor_Motivo(32) = "VS Percentual de Juros ao Mês Inválido"
            Vetor_Motivo(33) = "VT Percentual / Valor de Desconto Inválido"
            Vetor_Motivo(34) = "VU Prazo de Desconto Inválido"
            Vetor_Motivo(35) = "VV Preencher Somente Percentual ou Valor"
            Vetor_Motivo(36) = "VW Prazo de Multa Invalido"
            Vetor_Motivo(37) = "VX Perc. Desconto tem que estar em ordem decrescente"
            Vetor_Motivo(38) = "VY Valor Desconto tem que estar em ordem descrescente"
            Vetor_Motivo(39) = "VZ Dias/Data desconto tem que estar em ordem decrescente"
            Vetor_Motivo(40) = "WA Vlr Contr p/ aquisição de Bens Inválid"
            Vetor_Motivo(41) = "WB Vlr Contr p/ Fundo de Reserva Inválid"
            Vetor_Motivo(42) = "WC Vlr Rend. Aplicações Financ Inválido"
            Vetor_Motivo(43) = "WD Valor Multa/Juros Monetarios Inválido"
            Vetor_Motivo(44) = "WE Valor Premios de Seguro Inválido"
            Vetor_Motivo(45) = "WF Valor Custas Judiciais Inválido"
            Vetor_Motivo(46) = "WG Valor Reembolso de Despesas Inválido"
            Vetor_Motivo(47) = "WH Valor Outros Inválido"
            Vetor_Motivo(48) = "WI Valor de Aquisição de Bens Inválido"
            Vetor_Motivo(49) = "WJ Valor Devolvido ao Consorciado Inválido"
            Vetor_Motivo(50) = "WK Vlr Desp. Registro de Contrato Inválido"
            Vetor_Motivo(51) = "WL Valor de Rendimentos Pagos Inválido"
            Vetor_Motivo(52) = "WM Data de Descrição Inválida"
            ' WN and ZB, and likewise XT and ZN, carry identical wording. The code prefix is the
            ' key, not the text, so each code still matches its own entry, and a reverse lookup by
            ' text would find two codes.
            Vetor_Motivo(53) = "WN Valor do Seguro Inválido"
            Vetor_Motivo(54) = "WO Data de Vencimento Inválida"
            Vetor_Motivo(55) = "WP Data de Nascimento Inválida"
            Vetor_Motivo(56) = "WQ CPF/CNPJ do Aluno Inválido"
            Vetor_Motivo(57) = "WR Data de Avaliação Inválida"
            Vetor_Motivo(58) = "WS CPF/CNPJ do Locatario Inválido"
            Vetor_Motivo(59) = "WT Literal da Remessa Inválida"
            Vetor_Motivo(60) = "WU Tipo de Registro Inválido"
            Vetor_Motivo(61) = "WV Modelo Inválido"
            Vetor_Motivo(62) = "WW Código do Banco de Sacados Inválido"
            Vetor_Motivo(63) = "WX Banco de Sacados não Cadastrado"
            ' The limits 2 and 90 exist only inside this text. Nothing in this method checks a day
            ' count.
            Vetor_Motivo(64) = "WY Qtde dias para Protesto tem que estar entre 2 e 90"
            Vetor_Motivo(65) = "WZ Não existem Sacados para este Banco"
            Vetor_Motivo(66) = "XA Preço Unitario do Produto Inválido"
            Vetor_Motivo(67) = "XB Preço Total do Produto Inválido"
            Vetor_Motivo(68) = "XC Valor Atual do Bem Inválido"
            Vetor_Motivo(69) = "XD Quantidade de Bens Entregues Inválido"
            Vetor_Motivo(70) = "XE Quantidade de Bens Distribuidos Inválido"
            Vetor_Motivo(71) = "XF Quantidade de Bens não Distribuidos Inválido"
            Vetor_Motivo(72) = "XG Número da Próxima Assembléia Inválido"
            Vetor_Motivo(73) = "XH Horario da Próxima Assembléia Inválido"
            Vetor_Motivo(74) = "XI Data da Próxima Assembléia Inválida"
            Vetor_Motivo(75) = "XJ Número de Ativos Inválido"
            Vetor_Motivo(76) = "XK Número de Desistentes Excluidos Inválido"
            Vetor_Motivo(77) = "XL Número de Quitados Inválido"
            Vetor_Motivo(78) = "XM Número de Contemplados Inválido"
            Vetor_Motivo(79) = "XN Número de não Contemplados Inválido"
            Vetor_Motivo(80) = "XO Data da Última Assembléia Inválida"
            Vetor_Motivo(81) = "XP Quantidade de Prestações Inválida"
            Vetor_Motivo(82) = "XQ Data de Vencimento da Parcela Inválida"
            Vetor_Motivo(83) = "XR Valor da Amortização Inválida"
            Vetor_Motivo(84) = "XS Código do Personalizado Inválido"
            Vetor_Motivo(85) = "XT Valor da Contribuição Inválida"
            Vetor_Motivo(86) = "XU Percentual da Contribuição Inválido"
            Vetor_Motivo(87) = "XV Valor do Fundo de Reserva Inválido"
            Vetor_Motivo(88) = "XW Número Parcela Inválido ou Fora de Sequência"
            ' XX is an ordinary code here, and the loop compares it like any other pair of
            ' letters.
            Vetor_Motivo(89) = "XX Percentual Fundo de Reserva Inválido"
            Vetor_Motivo(90) = "XY Prz Desc/Multa Preenchido, Obrigat.Perc. ou Valor"
            Vetor_Motivo(91) = "XZ Valor Taxa de Administração Inválida"
            Vetor_Motivo(92) = "YA Data de Juros Inválida ou Não Informada"
            Vetor_Motivo(93) = "YB Data Desconto Inválida ou Não Informada"
            Vetor_Motivo(94) = "YC E-mail Inválido"
            Vetor_Motivo(95) = "YD Código de Ocorrência Inválido"
            Vetor_Motivo(96) = "YE Sacado já Cadastrado (Banco de Sacados)"
            Vetor_Motivo(97) = "YF Sacado não Cadastrado (Banco de Sacados)"
            Vetor_Motivo(98) = "YG Remessa Sem Registro Tipo 9"
            Vetor_Motivo(99) = "YH Identificação da Solicitação Inválida"
            Vetor_Motivo(100) = "YI Quantidade Bloquetos Solicitada Inválida"
            Vetor_Motivo(101) = "YJ Trailler do Arquivo não Encontrado"
            Vetor_Motivo(102) = "YK Tipo Inscrição do Responsable Inválido"
            Vetor_Motivo(103) = "YL Número Inscrição do Responsable Inválido"
            Vetor_Motivo(104) = "YM Ajuste de Vencimento Inválido"
            Vetor_Motivo(105) = "YN Ajuste de Emissão Inválido"
            Vetor_Motivo(106) = "YO Código de Modelo Inválido"
            Vetor_Motivo(107) = "YP Vía de Entrega Inválido"
            Vetor_Motivo(108) = "YQ Espécie Banco de Sacado Inválido"
            Vetor_Motivo(109) = "YR Aceite Banco de Sacado Inválido"
            Vetor_Motivo(110) = "YS Sacado já Cadastrado"
            Vetor_Motivo(111) = "YT Sacado não Cadastrado"
            Vetor_Motivo(112) = "YU Número do Telefone Inválido"
            Vetor_Motivo(113) = "YV CNPJ do Condomínio Inválido"
            Vetor_Motivo(114) = "YW Indicador de Registro de Título Inválido"
            Vetor_Motivo(115) = "YX Valor da Nota Inválido"
            ' As with WY, the limits 5 and 120 are only text returned to the caller and are not
            ' enforced.
            Vetor_Motivo(116) = "YY Qtde de dias para Devolução tem que estar entre 5 e 120"
            Vetor_Motivo(117) = "YZ Quantidade de Produtos Inválida"
            Vetor_Motivo(118) = "ZA Perc. Taxa de Administração Inválido"
            Vetor_Motivo(119) = "ZB Valor do Seguro Inválido"
            Vetor_Motivo(120) = "ZC Percentual do Seguro Inválido"
            Vetor_Motivo(121) = "ZD Valor da Diferença da Parcela Inválido"
            Vetor_Motivo(122) = "ZE Perc. Da Diferença da Parcela Inválido"
            Vetor_Motivo(123) = "ZF Valor Reajuste do Saldo de Caixa Inválido"
            Vetor_Motivo(124) = "ZG Perc. Reajuste do Saldo de Caixa Inválido"
            Vetor_Motivo(125) = "ZH Valor Total a Pagar Inválido"
            Vetor_Motivo(126) = "ZI Percentual ao Total a Pagar Inválido"
            Vetor_Motivo(127) = "ZJ Valor de Outros Acréscimos Inválido"
            Vetor_Motivo(128) = "ZK Perc. De Outros Acréscimos Inválido"
            Vetor_Motivo(129) = "ZL Valor de Outras Deduções Inválido"
            Vetor_Motivo(130) = "ZM Perc. De Outras Deduções Inválido"
            Vetor_Motivo(131) = "ZN Valor da Contribuição Inválida"
            Vetor_Motivo(132) = "ZO Percentual da Contribuição Inválida"
            Vetor_Motivo(133) = "ZP Valor de Juros/Multa Inválido"
            Vetor_Motivo(134) = "ZQ Percentual de Juros/Multa Inválido"
            Vetor_Motivo(135) = "ZR Valor Cobrado Inválido"
            Vetor_Motivo(136) = "ZS Percentual Cobrado Inválido"
            Vetor_Motivo(137) = "ZT Valor Disponibilizado em Caixa Inválido"
            Vetor_Motivo(138) = "ZU Valor Depósito Bancario Inválido"
            Vetor_Motivo(139) = "ZV Valor Aplicações Financieras Inválido"
            Vetor_Motivo(140) = "ZW Data/Valor Preenchidos, Obrigatório Dódigo Desconto"
            Vetor_Motivo(141) = "ZX Valor Cheques em Cobrança Inválido"
            Vetor_Motivo(142) = "ZY Desconto c/ valor Fixo, Obrigatório Valor do Título"
            ' ZZ, in slot 143, is the last letter code. The numeric codes follow directly in the
            ' next slot.
            Vetor_Motivo(143) = "ZZ Código Movimento Inválido p/ Segmento Y8"
            ' Numeric codes are stored with a leading zero. Ds_Erro must also carry it, because
            ' "7" does not match "07" and returns no description.
            Vetor_Motivo(144) = "01 Código do Banco Inválido"
            ' Slots 144 to 242 hold codes 01 to 99 in order, so the slot number minus 143 gives
            ' the code. For example, slot 150 holds "07". Their texts match slots 1 to 99 of the
            ' validation-error table in Get_Motivo_Ocorrencia_Caixa_SIGCB.
            Vetor_Motivo(145) = "02 Código do Registro Inválido"
            Vetor_Motivo(146) = "03 Código do Segmento Inválido"
            Vetor_Motivo(147) = "04 Código do Movimento não Permitido p/ Carteira"
            Vetor_Motivo(148) = "05 Código do Movimento Inválido"
            Vetor_Motivo(149) = "06 Tipo Número Inscrição Cedente Inválido"
            Vetor_Motivo(150) = "07 Agencia/Conta/DV Inválidos"
            Vetor_Motivo(151) = "08 Nosso Número Inválido"
            Vetor_Motivo(152) = "09 Nosso Número Duplicado"
            Vetor_Motivo(153) = "10 Carteira Inválida"
            Vetor_Motivo(154) = "11 Data de Geração Inválida"
            Vetor_Motivo(155) = "12 Tipo de Documento Inválido"
            Vetor_Motivo(156) = "13 Identif. Da Emissão do Bloqueto Inválida"
            Vetor_Motivo(157) = "14 Identif. Da Distribuição do Bloqueto Inválida"
            Vetor_Motivo(158) = "15 Características Cobrança Incompatíveis"
            Vetor_Motivo(159) = "16 Data de Vencimento Inválida"
            Vetor_Motivo(160) = "17 Data de Vencimento Anterior a Data de Emissão"
            Vetor_Motivo(161) = "18 Vencimento fora do prazo de operação"
            Vetor_Motivo(162) = "19 Título a Cargo de Bco Correspondentes c/ Vencto Inferior a XX Dias"
            Vetor_Motivo(163) = "20 Valor do Título Inválido"
            Vetor_Motivo(164) = "21 Espécie do Título Inválida"
            Vetor_Motivo(165) = "22 Espécie do Título Não Permitida para a Carteira"
            Vetor_Motivo(166) = "23 Aceite Inválido"
            Vetor_Motivo(167) = "24 Data da Emissão Inválida"
            Vetor_Motivo(168) = "25 Data da Emissão Posterior a Data de Entrada"
            Vetor_Motivo(169) = "26 Código de Juros de Mora Inválido"
            Vetor_Motivo(170) = "27 Valor/Taxa de Juros de Mora Inválido"
            Vetor_Motivo(171) = "28 Código do Desconto Inválido"
            Vetor_Motivo(172) = "29 Valor do Desconto Maior ou Igual ao Valor do Título"
            Vetor_Motivo(173) = "30 Desconto a Conceder Não Confere"
            Vetor_Motivo(174) = "31 Concessão de Desconto - Já Existe Desconto Anterior"
            Vetor_Motivo(175) = "32 Valor do IOF Inválido"
            Vetor_Motivo(176) = "33 Valor do Abatimento Inválido"
            Vetor_Motivo(177) = "34 Valor do Abatimento Maior ou Igual ao Valor do Título"
            Vetor_Motivo(178) = "35 Valor Abatimento a Conceder Não Confere"
            Vetor_Motivo(179) = "36 Concessão de Abatimento - Já Existe Abatimento Anterior"
            Vetor_Motivo(180) = "37 Código para Protesto Inválido"
            Vetor_Motivo(181) = "38 Prazo para Protesto Inválido"
            Vetor_Motivo(182) = "39 Pedido de Protesto Não Permitido para o Título"
            Vetor_Motivo(183) = "40 Título com Ordem de Protesto Emitida"
            Vetor_Motivo(184) = "41 Pedido Cancelamento/Sustação p/ Títulos sem Instrução Protesto"
            Vetor_Motivo(185) = "42 Código para Baixa/Devolução Inválido"
            Vetor_Motivo(186) = "43 Prazo para Baixa/Devolução Inválido"
            Vetor_Motivo(187) = "44 Código da Moeda Inválido"
            ' Ds_Erro "45" matches this entry in slot 188. The result depends only on the code
            ' prefix and never on the slot number, so entries can be renumbered freely as long as
            ' no slot is overwritten.
            Vetor_Motivo(188) = "45 Nome do Sacado Não Informado"
            Vetor_Motivo(189) = "46 Tipo/Número de Inscrição do Sacado Inválidos"
            Vetor_Motivo(190) = "47 Endereço do Sacado Não Informado"
            Vetor_Motivo(191) = "48 CEP Inválido"
            Vetor_Motivo(192) = "49 CEP Sem Praça de Cobrança (Não Localizado)"
            Vetor_Motivo(193) = "50 CEP Referente a um Banco Correspondente"
            Vetor_Motivo(194) = "51 CEP incompatível com a Unidade da Federação"
            Vetor_Motivo(195) = "52 Unidade da Federação Inválida"
            Vetor_Motivo(196) = "53 Tipo/Número de Inscrição do Sacador/Avalista Inválidos"
            Vetor_Motivo(197) = "54 Sacador/Avalista Não Informado"
            Vetor_Motivo(198) = "55 Nosso número no Banco Correspondente Não Informado"
            Vetor_Motivo(199) = "56 Código do Banco Correspondente Não Informado"
            Vetor_Motivo(200) = "57 Código da Multa Inválido"
            Vetor_Motivo(201) = "58 Data da Multa Inválida"
            Vetor_Motivo(202) = "59 Valor/Percentual da Multa Inválido"
            Vetor_Motivo(203) = "60 Movimento para Título Não Cadastrado"
            Vetor_Motivo(204) = "61 Alteração da Agência Cobradora/DV Inválida"
            Vetor_Motivo(205) = "62 Tipo de Impressão Inválido"
            Vetor_Motivo(206) = "63 Entrada para Título já Cadastrado"
            Vetor_Motivo(207) = "64 Entrada Inválida para Cobrança Caucionada"
            Vetor_Motivo(208) = "65 CEP do Sacado não encontrado"
            Vetor_Motivo(209) = "66 Agencia Cobradora não encontrada"
            Vetor_Motivo(210) = "67 Agencia Cedente não encontrada"
            Vetor_Motivo(211) = "68 Movimentação inválida para título"
            Vetor_Motivo(212) = "69 Alteração de dados inválida"
            Vetor_Motivo(213) = "70 Apelido do cliente não cadastrado"
            Vetor_Motivo(214) = "71 Erro na composição do arquivo"
            Vetor_Motivo(215) = "72 Lote de serviço inválido"
            Vetor_Motivo(216) = "73 Código do Cedente inválido"
            Vetor_Motivo(217) = "74 Cedente não pertencente a Cobrança Eletrônica"
            Vetor_Motivo(218) = "75 Nome da Empresa inválido"
            Vetor_Motivo(219) = "76 Nome do Banco inválido"
            Vetor_Motivo(220) = "77 Código da Remessa inválido"
            Vetor_Motivo(221) = "78 Data/Hora Geração do arquivo inválida"
            Vetor_Motivo(222) = "79 Número Sequencial do arquivo inválido"
            Vetor_Motivo(223) = "80 Versão do Lay out do arquivo inválido"
            Vetor_Motivo(224) = "81 Literal REMESSA-TESTE - Válido só p/ fase testes"
            Vetor_Motivo(225) = "82 Literal REMESSA-TESTE - Obrigatório p/ fase testes"
            Vetor_Motivo(226) = "83 Tp Número Inscrição Empresa inválido"
            Vetor_Motivo(227) = "84 Tipo de Operação inválido"
            Vetor_Motivo(228) = "85 Tipo de serviço inválido"
            Vetor_Motivo(229) = "86 Forma de lançamento inválido"
            Vetor_Motivo(230) = "87 Número da remessa inválido"
            Vetor_Motivo(231) = "88 Número da remessa menor/igual remessa anterior"
            Vetor_Motivo(232) = "89 Lote de serviço divergente"
            Vetor_Motivo(233) = "90 Número sequencial do registro inválido"
            Vetor_Motivo(234) = "91 Erro seq de segmento do registro detalhe"
            Vetor_Motivo(235) = "92 Cod movto divergente entre grupo de segm"
            Vetor_Motivo(236) = "93 Qtde registros no lote inválido"
            Vetor_Motivo(237) = "94 Qtde registros no lote divergente"
            Vetor_Motivo(238) = "95 Qtde lotes no arquivo inválido"
            Vetor_Motivo(239) = "96 Qtde lotes no arquivo divergente"
            Vetor_Motivo(240) = "97 Qtde registros no arquivo inválido"
            Vetor_Motivo(241) = "98 Qtde registros no arquivo divergente"
            ' 242 is the last filled slot. Slots 243 to 999 stay unset but are still compared on
            ' every call.
            Vetor_Motivo(242) = "99 Código de DDD inválido"

            ' Because this starts empty, a code that matches nothing returns "", not the Nothing
            ' that the two indexed lookups give for an unfilled slot.
            Dim Ds_Motivo_Rejeicao As String = ""
            ' Every slot is visited and the loop never exits early, so if two entries shared a
            ' prefix the later one would win. All the codes in the table are distinct, so at most
            ' one entry matches.
            For I As Long = 0 To Vetor_Motivo.Length - 1
                ' Only the first two characters of Ds_Erro are compared and the rest is ignored.
                ' For example, "YC" followed by anything still selects the "YC" entry.
                If Mid(Ds_Erro, 1, 2) = Mid(Vetor_Motivo(I), 1, 2) Then
                    ' Mid starts at character 3, which is the space after the code, so the result
                    ' keeps one leading space. For example, "AB" gives " Cod Desconto Obrigatório
                    ' p/ Cód Mov = 7".
                    Ds_Motivo_Rejeicao = Mid(Vetor_Motivo(I), 3, Len(Vetor_Motivo(I)))
                End If
            Next

            ' If no prefix matches, the initial "" is returned, the same value the Catch returns
            ' after an error.
            Return Ds_Motivo_Rejeicao

        Catch ex As Exception

            ' Same reporting as the other lookups. Callers get "" both here and when no code
            ' matched.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            ' This return abandons the scan part-way. Any match found before the exception is
            ' dropped and not returned.
            Return ""
        End Try
    End Function
    '********************************************************************************
    Function Get_Ocorrencia_Banrisul(Nr_Posicao As Long) As String
        ' Nr_Posicao indexes the array directly with no parsing, so the caller must already hold
        ' the numeric occurrence code. For example, 25 returns "Devolução, Liquidado
        ' Anteriormente" and 40 returns "Baixa de títulos protestados. (**)". Codes 24, 27 to 29
        ' and 35 to 39 sit on Nothing and return Nothing. The two rateio texts come after long
        ' runs of Nothing, so their codes depend on counting every element before them.
        Try

            ' Lookup is purely by position, so each element's place in this literal is its
            ' occurrence code. For example, index 2 is "Confirmação da Entrada" and index 6 is
            ' "Liquidação Normal". Adding or removing a single Nothing shifts every later code by
            ' one. Nothing marks a code with no description, which includes 0, 1 and 5. The "(*)"
            ' and "(**)" marks are part of the text and are returned with it.
            Dim Vetor_Motivo() As String = {Nothing, Nothing, "Confirmação da Entrada", "Entrada Rejeitada (*)", _
                                            "Baixa de Título Liquidado por Edital", Nothing, "Liquidação Normal", _
                                            "Liquidação Parcial", "Baixa Por Pagamento, Liquidação Pelo Saldo", _
                                            "Devolução Automática", "Baixado Conforme Instruções", "Arquivo Levantamento.", _
                                            "Concessão de Abatimento", "Cancelamento de Abatimento", _
                                            "Vencimento Alterado", "Pagamento em Cartório", "Alteração de dados (*)", _
                                            Nothing, "Alteração de instruções (*)", "Confirmação de Instrução Protesto", _
                                            "Confirmação de Instrução Para Sustar Protesto", _
                                            "Aguardando Autorização Para Protesto Por Edital", _
                                            "Protesto Sustado Por Alteração de vencimento e prazo de cartório", _
                                            "Confirmação da Entrada em Cartório", Nothing, "Devolução, Liquidado Anteriormente", _
                                            "Devolvido Pelo Cartório - erro de informação", Nothing, Nothing, Nothing, _
                                            "Cobrança a Creditar (Liquidação Em Trânsito). (**)", _
                                            "Título em trânsito pago em cartório. (**)", _
                                            "Reembolso e Transferência Desconto e Vendor ou Carteira em Garantia.", _
                                            "Reembolso e Devolução Desconto e Vendor.", "Reembolso Não Efetuado Por Falta de Saldo.", Nothing, Nothing, _
                                            Nothing, Nothing, Nothing, "Baixa de títulos protestados. (**)", "Despesa de aponte. (**)", _
                                            "Alteração de título.", "Relação de títulos.", "Manutenção mensal.", _
                                            "Sustação de cartório e envio de título a cartório.", "Fornecimento de formulário pré-impresso.", _
                                            "Confirmação de Entrada – Sacado DDA (**)", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                            Nothing, "Acerto dos dados do rateio de crédito", _
                                            "Cancelamento dos dados do rateio", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}

            ' A code at a Nothing slot returns Nothing. A negative code, or one past the last
            ' element, throws, and the Catch turns it into "".
            Return Vetor_Motivo(Nr_Posicao)

        Catch ex As Exception

            ' Reports the error with this method's name and returns "". That is a different value
            ' from the Nothing returned for an unassigned code.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
            ' The method name passed to Trata_Erros comes from reflection at run time, so renaming
            ' this function changes the reported text with no other edit. The same holds for the
            ' other two lookups.
            Return ""
        End Try
    End Function


End Class
