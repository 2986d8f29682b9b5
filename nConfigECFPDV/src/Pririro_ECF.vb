' Judges the outcome of a command sent to the printer through the Pririro_ library and turns each
' failure into text for the operator. The caller leaves the library return code in the shared
' iRetorno. The function reads that code, then queries the printer with
' Pririro_FI_RetornoImpressoraMFD for an ACK byte and three status values. ST1 and ST2 are decoded
' bit by bit and ST3 as one whole code, all into a single message string. Order matters: iRetorno
' must hold the code of the command being checked, and this function reads it without changing it.
Imports ADODB

Partial Module Pririro_ECF

    ''' <summary>
    ''' Checks the outcome of the last printer command. It looks first at the library return code,
    ''' then at the ACK byte, then at the three status values. It shows at most one message box. It
    ''' returns True only when ST1, ST2 and ST3 are all zero, or when the low-paper flag (64) is
    ''' the only status bit set. Every other path returns False.
    ''' </summary>
    Public Function Pririro_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean

        ' Holds the return of the status query apart from iRetorno, so the caller's code stays as
        ' it was and the two results are judged separately.
        Dim iRetorno2 As Integer
        ' Filled ByRef by the status query. Only the value 21 is acted on; any other value goes on
        ' to the status checks.
        Dim ACK As Integer
        ' ST1 is read as a bit mask and counted down in place as each bit is reported, so after
        ' decoding it no longer holds the printer's value.
        Dim ST1 As Integer
        ' ST2 is decoded the same way as ST1, but none of its bits can turn the result True.
        Dim ST2 As Integer
        ' ST3 is never split into bits. The Select Case near the end looks it up as a single code
        ' from 0 to 208.
        Dim ST3 As Integer
        ' Collects every line of text to show. An empty string means nothing needs reporting, and
        ' the checks below test it that way.
        Dim sDescricao As String = ""

        ACK = ST1 = ST2 = ST3 = 0

        sDescricao = ""
        ' False is the result of every early exit below. Only the all-zero status and the
        ' low-paper flag turn it True.
        Pririro_Verifica_iRetorno_Impressora = False
        ' iRetorno is not declared in this function, so the caller must leave the return code of
        ' the previous library call in it before calling here. Only the codes listed below stop
        ' the check. Any other value, positive ones included, leaves sDescricao empty and goes on
        ' to read the status values.
        Select Case iRetorno
            ' Zero is treated as a failure here, not as success.
            Case 0
                ' For example, a caller that stored iRetorno = 0 gets this box and False back, and
                ' Pririro_FI_RetornoImpressoraMFD is never called.
                sDescricao = "Erro de Comunicação !"
            Case -1
                ' The texts for -1 to -3 describe a failed function call rather than a printer
                ' state. Like every listed code, they leave the result False.
                sDescricao = "Erro de execução na Função !"
            Case -2
                sDescricao = "Parâmetro inválido na Função !"
            Case -3
                sDescricao = "Alíquota não Programada !"
            Case -4
                ' The texts for -4 and -7 name the BEMAFI32.INI file. They stop the check like any
                ' other listed code.
                sDescricao = "Arquivo BEMAFI32.INI não Encontrado !"
            Case -5
                sDescricao = "Erro ao abrir a Porta de Comunicação !"
            Case -6
                sDescricao = "Impressora Desligada ou Cabo de Comunicação Desconectado !"
            Case -7
                sDescricao = "Código do Banco não encontrado no arquivo BEMAFI32.INI !"
            Case -8
                sDescricao = "Erro ao criar ou gravar arquivo STATUS.TXT ou RETORNO.TXT !"
            Case -30
                ' -30 is the last code in the list. A code such as -9 or -31 passes every Case,
                ' leaves sDescricao empty, and the status query still runs.
                sDescricao = "Função incompatível com a impressora fiscal YANCO !"
        End Select

        ' A library-level error ends the check here. The status values are never read and the
        ' result stays False.
        If Not sDescricao = "" Then
            ' MsgBox is modal, so the caller only gets False back after the user closes the box.
            MsgBox(sDescricao, MsgBoxStyle.Information, "Atenção")
            ' Returns the False stored before the Select. Because of this exit, no second message
            ' box can appear in the same call.
            Exit Function
        End If

        ' sDescricao is always empty when control reaches here, because any text set above led to
        ' the exit. The status lines are appended to this empty start.
        sDescricao = ""
        ' The ACK and ST1 to ST3 checks below read the values as they stand after this call. A
        ' return of -27 (status other than 6,0,0,0) still fills them; other codes of 0 or less do not.
        iRetorno2 = Pririro_FI_RetornoImpressoraMFD(ACK, ST1, ST2, ST3)
        ' Worked cases: iRetorno2 = 1, or any other positive value, goes on. A value of 0, -1 or
        ' -5 stops here. A value of -27 goes on because the values it returns still hold the
        ' status to decode. VB And evaluates both sides, which does no harm with two plain
        ' comparisons.
        If iRetorno2 <= 0 And iRetorno2 <> -27 Then
            ' The text matches the Case 0 message above, and the result stays False.
            MsgBox("Erro de Comunicação !", MsgBoxStyle.Information, "Atenção")
            ' Leaves before ACK and the status values are looked at, because a return like this
            ' does not fill them.
            Exit Function
        End If

        ' 21 is the ASCII NAK control code, meaning the printer refused the command frame. In that
        ' case ST1 to ST3 are not decoded and the result is False.
        If ACK = 21 Then
            ' Chr(13) splits the box into two lines. The NAK case shows its own text and never
            ' reaches the box at the end of the function.
            MsgBox("A Impressora retornou NAK !" & Chr(13) & "Erro de Protocolo de Comunicação !", MsgBoxStyle.Information, "Atenção")
            ' Returns False with ST1 to ST3 unread, so even all-zero status values cannot make a
            ' NAK count as ready.
            Exit Function
        Else

            ' All three status values at zero is the only ready case that shows no message.
            If ST1 = 0 And ST2 = 0 And ST3 = 0 Then
                ' Setting the function name assigns the return value. The Exit Function that
                ' follows skips the final message box, so a ready printer gives True without a
                ' message.
                Pririro_Verifica_iRetorno_Impressora = True
                ' Exiting here also skips the ST3 lookup. As a result, the COMANDO OK line only
                ' appears when some ST1 or ST2 bit is set.
                Exit Function
            Else

                '(ST1)
                If ST1 >= 128 Then
                    ' The bits are tested one after another, so every set bit of ST1 is
                    ' reported. For example, ST1 = 66 (64 + 2) shows "Pouco Papel" and "Cupom
                    ' Fiscal Aberto" and the result stays False. Any value of 128 or more lands in
                    ' this first branch, and a negative value matches no branch.
                    ST1 = (ST1 - 128)
                    ' 128 is the highest bit tested. For an input up to 255, subtracting it leaves
                    ' ST1 between 0 and 127, so each following test sees just one bit.
                    sDescricao = sDescricao & "Fim de Papel" & Chr(13)
                End If
                ' Worked case: ST1 = 64 with ST2 = 0 and ST3 = 0 reaches here with sDescricao
                ' empty. ST1 drops to 0, sDescricao becomes "Pouco Papel" plus Chr(13), and the
                ' result turns True.
                If ST1 >= 64 Then
                    ST1 = (ST1 - 64)
                    ' The True test on the next line runs before the lower ST1 bits are counted
                    ' down. So ST1 = 0 there means no lower bit is set, and sDescricao equal to
                    ' this single line means bit 128 was not set. ST2 and ST3 still hold their raw
                    ' values at this point.
                    sDescricao = sDescricao & "Pouco Papel" & Chr(13)
                    ' Low paper is the only status flag that still counts as ready, and only when
                    ' no other bit of ST1, ST2 or ST3 is set.
                    Pririro_Verifica_iRetorno_Impressora = (sDescricao = "Pouco Papel" & Chr(13) And ST1 = 0 And ST2 = 0 And ST3 = 0)
                End If
                ' Worked case: ST1 = 40 (32 + 8) subtracts 32 here to leave 8. It skips the 16
                ' test and subtracts 8 below, giving two lines of text and a False result.
                If ST1 >= 32 Then
                    ST1 = (ST1 - 32)
                    sDescricao = sDescricao & "Erro no Relógio" & Chr(13)
                End If
                ' Each test only sees the bits below those already subtracted, so the order from
                ' 128 down to 1 must be kept. Testing 1 before 2, for example, would misreport ST1
                ' = 2.
                If ST1 >= 16 Then
                    ST1 = (ST1 - 16)
                    sDescricao = sDescricao & "Impressora em Erro" & Chr(13)
                End If
                ' Like every ST1 branch except the 64 one, this adds text but leaves the result
                ' False.
                If ST1 >= 8 Then
                    ST1 = (ST1 - 8)
                    sDescricao = sDescricao & "Primeiro Dado do Comando não foi ESC" & Chr(13)
                End If
                If ST1 >= 4 Then
                    ST1 = (ST1 - 4)
                    sDescricao = sDescricao & "Comando Inexistente" & Chr(13)
                End If
                If ST1 >= 2 Then
                    ST1 = (ST1 - 2)
                    sDescricao = sDescricao & "Cupom Fiscal Aberto" & Chr(13)
                End If
                ' After the 1 test, ST1 is 0 for any starting value from 0 to 255, and ST1 is not
                ' read again.
                If ST1 >= 1 Then
                    ST1 = (ST1 - 1)
                    sDescricao = sDescricao & "Número de Parâmetros Inválidos" & Chr(13)
                End If

                '(ST2)
                If ST2 >= 128 Then
                    ' Every set bit of ST2 is reported, as for ST1. For example, ST2 = 48 (32 +
                    ' 16) reports "Erro na CMOS" and "Alíquota não Programada". No ST2 branch
                    ' changes the result, so an ST2 error leaves it False.
                    ST2 = (ST2 - 128)
                    ' ST2 is decoded from 128 down to 1 with the same subtract-and-append steps as
                    ' ST1. Each set bit adds one line after the ST1 lines.
                    sDescricao = sDescricao & "Tipo de Parâmetro de Comando Inválido" & Chr(13)
                End If
                ' The low-paper test above read the raw ST2, so if any ST2 bit is set here, the
                ' result is already False.
                If ST2 >= 64 Then
                    ST2 = (ST2 - 64)
                    sDescricao = sDescricao & "Memória Fiscal Lotada" & Chr(13)
                End If
                If ST2 >= 32 Then
                    ST2 = (ST2 - 32)
                    sDescricao = sDescricao & "Erro na CMOS" & Chr(13)
                End If
                ' Worked case: ST2 = 16 alone subtracts 16 here, skips the tests for 8 down to 1,
                ' and adds one line. With ST3 = 0, the box then ends with the COMANDO OK line.
                If ST2 >= 16 Then
                    ST2 = (ST2 - 16)
                    sDescricao = sDescricao & "Alíquota não Programada" & Chr(13)
                End If
                If ST2 >= 8 Then
                    ST2 = (ST2 - 8)
                    ' Bits 8, 4 and 2 of ST2 follow the same pattern. For example, ST2 = 14 (8 + 4
                    ' + 2) adds three lines in that order and ends at 0.
                    sDescricao = sDescricao & "Capacidade de Alíquota Programáveis Lotada" & Chr(13)
                End If
                If ST2 >= 4 Then
                    ST2 = (ST2 - 4)
                    sDescricao = sDescricao & "Cancelamento não permitido" & Chr(13)
                End If
                If ST2 >= 2 Then
                    ST2 = (ST2 - 2)
                    sDescricao = sDescricao & "CGC/IE do Proprietário não Programados" & Chr(13)
                End If
                ' Once the 1 test runs, ST2 has been counted down to 0 for any value from 0 to
                ' 255, and it is not read again.
                If ST2 >= 1 Then
                    ST2 = (ST2 - 1)
                    sDescricao = sDescricao & "Comando não executado" & Chr(13)
                End If

                '(ST3)
                Select Case ST3
                    ' ST3 is matched as a whole number, not as bits. Zero still adds "COMANDO OK"
                    ' to the message whenever ST1 or ST2 is nonzero. A value outside 0 to 208 adds
                    ' nothing. If ST1 and ST2 are also zero, no message appears and the result is
                    ' False with nothing shown to the user.
                    Case 0
                        ' Worked case: ST1 = 64 with ST2 = 0 and ST3 = 0 gets True from the
                        ' low-paper branch and then appends this line. The final box shows both
                        ' lines while the function still returns True.
                        sDescricao = sDescricao & "COMANDO OK" & Chr(13)
                    Case 1
                        ' Codes 1 to 208 each add one fixed line. The ST3 line is appended after
                        ' the ST1 and ST2 text, so it is always the last line in the box.
                        sDescricao = sDescricao & "COMANDO INVÁLIDO" & Chr(13)
                    Case 2
                        ' Worked case: ST1 = 1, ST2 = 0 and ST3 = 2 give a box with "Número de
                        ' Parâmetros Inválidos" followed by "ERRO DESCONHECIDO", one per line, and
                        ' a False result.
                        sDescricao = sDescricao & "ERRO DESCONHECIDO" & Chr(13)
                    Case 3
                        sDescricao = sDescricao & "NÚMERO DE PARÂMETRO INVÁLIDO" & Chr(13)
                    Case 4
                        sDescricao = sDescricao & "TIPO DE PARÂMETRO INVÁLIDO" & Chr(13)
                    Case 5
                        sDescricao = sDescricao & "TODAS ALÍQUOTAS JÁ PROGRAMADAS" & Chr(13)
                    Case 6
                        sDescricao = sDescricao & "TOTALIZADOR NÃO FISCAL JÁ PROGRAMADO" & Chr(13)
                    Case 7
                        ' This is a whole-value match. An ST3 of 7 does not mean bits 1, 2 and 4,
                        ' as it would for ST1 or ST2.
                        sDescricao = sDescricao & "CUPOM FISCAL ABERTO" & Chr(13)
                    Case 8
                        sDescricao = sDescricao & "CUPOM FISCAL FECHADO" & Chr(13)
                    Case 9
                        ' Worked case: ST1 = 0, ST2 = 0 and ST3 = 9 skip every bit test and show
                        ' only this line, with a False result.
                        sDescricao = sDescricao & "ECF OCUPADO" & Chr(13)
                    Case 10
                        sDescricao = sDescricao & "IMPRESSORA EM ERRO" & Chr(13)
                    Case 11
                        sDescricao = sDescricao & "IMPRESSORA SEM PAPEL" & Chr(13)
                    Case 12
                        sDescricao = sDescricao & "IMPRESSORA COM CABEÇA LEVANTADA" & Chr(13)
                    Case 13
                        sDescricao = sDescricao & "IMPRESSORA OFF LINE" & Chr(13)
                    Case 14
                        sDescricao = sDescricao & "ALÍQUOTA NÃO PROGRAMADA" & Chr(13)
                    Case 15
                        sDescricao = sDescricao & "TERMINADOR DE STRING FALTANDO" & Chr(13)
                    Case 16
                        sDescricao = sDescricao & "ACRÉSCIMO OU DESCONTO MAIOR QUE O TOTAL DO CUPOM FISCAL" & Chr(13)
                    Case 17
                        sDescricao = sDescricao & "CUPOM FISCAL SEM ITEM VENDIDO" & Chr(13)
                    Case 18
                        sDescricao = sDescricao & "COMANDO NÃO EFETIVADO" & Chr(13)
                    Case 19
                        sDescricao = sDescricao & "SEM ESPAÇO PARA NOVAS FORMAS DE PAGAMENTO" & Chr(13)
                    Case 20
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO NÃO PROGRAMADA" & Chr(13)
                    Case 21
                        sDescricao = sDescricao & "ÍNDICE MAIOR QUE NÚMERO DE FORMA DE PAGAMENTO" & Chr(13)
                    Case 22
                        sDescricao = sDescricao & "FORMAS DE PAGAMENTO ENCERRADAS" & Chr(13)
                    Case 23
                        sDescricao = sDescricao & "CUPOM NÃO TOTALIZADO" & Chr(13)
                    Case 24
                        sDescricao = sDescricao & "COMANDO MAIOR QUE 7Fh (127d)" & Chr(13)
                    Case 25
                        sDescricao = sDescricao & "CUPOM FISCAL ABERTO E SEM ÍTEM" & Chr(13)
                    Case 26
                        sDescricao = sDescricao & "CANCELAMENTO NÃO IMEDIATAMENTE APÓS" & Chr(13)
                    Case 27
                        sDescricao = sDescricao & "CANCELAMENTO JÁ EFETUADO" & Chr(13)
                    Case 28
                        sDescricao = sDescricao & "COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO OU JÁ EMITIDO" & Chr(13)
                    Case 29
                        sDescricao = sDescricao & "MEIO DE PAGAMENTO NÃO PERMITE TEF" & Chr(13)
                    Case 30
                        sDescricao = sDescricao & "SEM COMPROVANTE NÃO FISCAL ABERTO" & Chr(13)
                    Case 31
                        sDescricao = sDescricao & "COMPROVANTE DE CRÉDITO OU DÉBITO JÁ ABERTO" & Chr(13)
                    Case 32
                        sDescricao = sDescricao & "REIMPRESSÃO NÃO PERMITIDA" & Chr(13)
                    Case 33
                        sDescricao = sDescricao & "COMPROVANTE NÃO FISCAL JÁ ABERTO" & Chr(13)
                    Case 34
                        sDescricao = sDescricao & "TOTALIZADOR NÃO FISCAL NÃO PROGRAMADO" & Chr(13)
                    Case 35
                        sDescricao = sDescricao & "CUPOM NÃO FISCAL SEM ÍTEM VENDIDO" & Chr(13)
                    Case 36
                        sDescricao = sDescricao & "ACRÉSCIMO E DESCONTO MAIOR QUE TOTAL CNF" & Chr(13)
                    Case 37
                        sDescricao = sDescricao & "MEIO DE PAGAMENTO NÃO INDICADO" & Chr(13)
                    Case 38
                        sDescricao = sDescricao & "MEIO DE PAGAMENTO DIFERENTE DO TOTAL DO RECEBIMENTO" & Chr(13)
                    Case 39
                        sDescricao = sDescricao & "NÃO PERMITIDO MAIS DE UMA SANGRIA OU SUPRIMENTO" & Chr(13)
                    Case 40
                        sDescricao = sDescricao & "RELATÓRIO GERENCIAL JÁ PROGRAMADO" & Chr(13)
                    Case 41
                        sDescricao = sDescricao & "RELATÓRIO GERENCIAL NÃO PROGRAMADO" & Chr(13)
                    Case 42
                        sDescricao = sDescricao & "RELATÓRIO GERENCIAL NÃO PERMITIDO" & Chr(13)
                    Case 43
                        sDescricao = sDescricao & "MFD NÃO INICIALIZADA" & Chr(13)
                    Case 44
                        sDescricao = sDescricao & "MFD AUSENTE" & Chr(13)
                    Case 45
                        sDescricao = sDescricao & "MFD SEM NÚMERO DE SÉRIE" & Chr(13)
                    Case 46
                        sDescricao = sDescricao & "MFD JÁ INICIALIZADA" & Chr(13)
                    Case 47
                        sDescricao = sDescricao & "MFD LOTADA" & Chr(13)
                    Case 48
                        sDescricao = sDescricao & "CUPOM NÃO FISCAL ABERTO" & Chr(13)
                    Case 49
                        sDescricao = sDescricao & "MEMÓRIA FISCAL DESCONECTADA" & Chr(13)
                    Case 50
                        sDescricao = sDescricao & "MEMÓRIA FISCAL SEM NÚMERO DE SÉRIE DA MFD" & Chr(13)
                    Case 51
                        sDescricao = sDescricao & "MEMÓRIA FISCAL LOTADA" & Chr(13)
                    Case 52
                        sDescricao = sDescricao & "DATA INICIAL INVÁLIDA" & Chr(13)
                    Case 53
                        sDescricao = sDescricao & "DATA FINAL INVÁLIDA" & Chr(13)
                    Case 54
                        sDescricao = sDescricao & "CONTADOR DE REDUÇÃO Z INICIAL INVÁLIDO" & Chr(13)
                    Case 55
                        sDescricao = sDescricao & "CONTADOR DE REDUÇÃO Z FINAL INVÁLIDO" & Chr(13)
                    Case 56
                        sDescricao = sDescricao & "ERRO DE ALOCAÇÃO" & Chr(13)
                    Case 57
                        sDescricao = sDescricao & "DADOS DO RTC INCORRETOS" & Chr(13)
                    Case 58
                        sDescricao = sDescricao & "DATA ANTERIOR AO ÚLTIMO DOCUMENTO EMITIDO" & Chr(13)
                    Case 59
                        sDescricao = sDescricao & "FORA DE INTERVENÇÃO TÉCNICA" & Chr(13)
                    Case 60
                        sDescricao = sDescricao & "EM INTERVENÇÃO TÉCNICA" & Chr(13)
                    Case 61
                        sDescricao = sDescricao & "ERRO NA MEMÓRIA DE TRABALHO" & Chr(13)
                    Case 62
                        sDescricao = sDescricao & " JÁ HOUVE MOVIMENTO NO DIA" & Chr(13)
                    Case 63
                        sDescricao = sDescricao & "BLOQUEIO POR RZ" & Chr(13)
                    Case 64
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO ABERTA" & Chr(13)
                    Case 65
                        sDescricao = sDescricao & "AGUARDANDO PRIMEIRO PROPRIETÁRIO" & Chr(13)
                    Case 66
                        sDescricao = sDescricao & "AGUARDANDO RZ" & Chr(13)
                    Case 67
                        sDescricao = sDescricao & "ECF OU LOJA IGUAL A ZERO" & Chr(13)
                    Case 68
                        sDescricao = sDescricao & "CUPOM ADICIONAL NÃO PERMITIDO" & Chr(13)
                    Case 69
                        sDescricao = sDescricao & "DESCONTO MAIOR QUE TOTAL VENDIDO EM ICMS" & Chr(13)
                    Case 70
                        sDescricao = sDescricao & "RECEBIMENTO NÃO FISCAL NULO NÃO PERMITIDO" & Chr(13)
                    Case 71
                        sDescricao = sDescricao & "ACRÉSCIMO OU DESCONTO MAIOR QUE TOTAL NÃO FISCAL" & Chr(13)
                    Case 72
                        sDescricao = sDescricao & "MEMÓRIA FISCAL LOTADA PARA NOVO CARTUCHO" & Chr(13)
                    Case 73
                        sDescricao = sDescricao & "ERRO DE GRAVAÇÃO NA MF" & Chr(13)
                    Case 74
                        sDescricao = sDescricao & "ERRO DE GRAVAÇÃO NA MFD" & Chr(13)
                    Case 75
                        sDescricao = sDescricao & "DADOS DO RTC ANTERIORES AO ÚLTIMO DOC ARMAZENADO" & Chr(13)
                    Case 76
                        sDescricao = sDescricao & "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR LEITURAS DA MFD" & Chr(13)
                    Case 77
                        sDescricao = sDescricao & "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR VERSAO DO SB" & Chr(13)
                    Case 78
                        sDescricao = sDescricao & "DESCRIÇÃO IGUAL A DEFAULT NÃO PERMITIDO" & Chr(13)
                    Case 79
                        sDescricao = sDescricao & "EXTRAPOLADO NÚMERO DE REPETIÇÕES PERMITIDAS" & Chr(13)
                    Case 80
                        sDescricao = sDescricao & "SEGUNDA VIA DO COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO" & Chr(13)
                    Case 81
                        sDescricao = sDescricao & "PARCELAMENTO FORA DA SEQUÊNCIA" & Chr(13)
                    Case 82
                        sDescricao = sDescricao & "COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO" & Chr(13)
                    Case 83
                        sDescricao = sDescricao & "TEXTO COM SEQUÊNCIA DE ESC INVÁLIDA" & Chr(13)
                    Case 84
                        sDescricao = sDescricao & "TEXTO COM SEQUÊNCIA DE ESC INCOMPLETA" & Chr(13)
                    Case 85
                        sDescricao = sDescricao & "VENDA COM VALOR NULO" & Chr(13)
                    Case 86
                        sDescricao = sDescricao & "ESTORNO DE VALOR NULO" & Chr(13)
                    Case 87
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO DIFERENTE DO TOTAL DA SANGRIA" & Chr(13)
                    Case 88
                        sDescricao = sDescricao & "REDUÇÃO NÃO PERMITIDA EM INTERVENÇÃO TÉCNICA" & Chr(13)
                    Case 89
                        sDescricao = sDescricao & "AGUARDANDO RZ PARA ENTRADA EM INTERVENÇÃO TÉCNICA" & Chr(13)
                    Case 90
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO COM VALOR NULO NÃO PERMITIDO" & Chr(13)
                    Case 91
                        sDescricao = sDescricao & "ACRÉSCIMO E DESCONTO MAIOR QUE VALOR DO ÍTEM" & Chr(13)
                    Case 92
                        sDescricao = sDescricao & "AUTENTICAÇÃO NÃO PERMITIDA" & Chr(13)
                    Case 93
                        ' Whatever line ST3 adds, the result depends only on the ST1 and ST2
                        ' checks above. No Case in this Select assigns the return value.
                        sDescricao = sDescricao & "TIMEOUT NA VALIDAÇÃO" & Chr(13)
                    Case 94
                        sDescricao = sDescricao & "COMANDO NÃO EXECUTADO EM IMPRESSORA BILHETE DE PASSAGEM" & Chr(13)
                    Case 95
                        sDescricao = sDescricao & "COMANDO NÃO EXECUTADO EM IMPRESSORA DE CUPOM FISCAL" & Chr(13)
                    Case 96
                        sDescricao = sDescricao & "CUPOM NÃO FISCAL FECHADO" & Chr(13)
                    Case 97
                        sDescricao = sDescricao & "PARÂMETRO NÃO ASCII EM CAMPO ASCII" & Chr(13)
                    Case 98
                        sDescricao = sDescricao & "PARÂMETRO NÃO ASCII NUMÉRICO EM CAMPO ASCII NUMÉRICO" & Chr(13)
                    Case 99
                        sDescricao = sDescricao & "TIPO DE TRANSPORTE INVÁLIDO" & Chr(13)
                    Case 100
                        sDescricao = sDescricao & "DATA E HORA INVÁLIDA" & Chr(13)
                    Case 101
                        sDescricao = sDescricao & "SEM RELATÓRIO GERENCIAL OU COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO" & Chr(13)
                    Case 102
                        sDescricao = sDescricao & "NÚMERO DO TOTALIZADOR NÃO FISCAL INVÁLIDO" & Chr(13)
                    Case 103
                        sDescricao = sDescricao & "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO" & Chr(13)
                    Case 104
                        sDescricao = sDescricao & "ACRÉSCIMO OU DESCONTO EM SANGRIA OU SUPRIMENTO NÃO PERMITIDO" & Chr(13)
                    Case 105
                        sDescricao = sDescricao & "NÚMERO DO RELATÓRIO GERENCIAL INVÁLIDO" & Chr(13)
                    Case 106
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO ORIGEM NÃO PROGRAMADA" & Chr(13)
                    Case 107
                        sDescricao = sDescricao & "FORMA DE PAGAMENTO DESTINO NÃO PROGRAMADA" & Chr(13)
                    Case 108
                        sDescricao = sDescricao & "ESTORNO MAIOR QUE FORMA PAGAMENTO" & Chr(13)
                    Case 109
                        sDescricao = sDescricao & "CARACTER NUMÉRICO NA CODIFICAÇÃO GT NÃO PERMITIDO" & Chr(13)
                    Case 110
                        sDescricao = sDescricao & "ERRO NA INICIALIZAÇÃO DA MF" & Chr(13)
                    Case 111
                        sDescricao = sDescricao & "NOME DO TOTALIZADOR EM BRANCO NÃO PERMITIDO" & Chr(13)
                    Case 112
                        sDescricao = sDescricao & "DATA E HORA ANTERIORES AO ÚLTIMO DOC ARMAZENADO" & Chr(13)
                    ' Codes 103 and 113 show the same text, so the message alone cannot tell them
                    ' apart.
                    Case 113
                        sDescricao = sDescricao & "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO" & Chr(13)
                    Case 114
                        sDescricao = sDescricao & "ÍTEM ANTERIOR AOS TREZENTOS ÚLTIMOS" & Chr(13)
                    Case 115
                        sDescricao = sDescricao & "ÍTEM NÃO EXISTE OU JÁ CANCELADO" & Chr(13)
                    Case 116
                        sDescricao = sDescricao & "CÓDIGO COM ESPAÇOS NÃO PERMITIDO" & Chr(13)
                    Case 117
                        sDescricao = sDescricao & "DESCRICAO SEM CARACTER ALFABÉTICO NÃO PERMITIDO" & Chr(13)
                    Case 118
                        sDescricao = sDescricao & "ACRÉSCIMO MAIOR QUE VALOR DO ÍTEM" & Chr(13)
                    Case 119
                        sDescricao = sDescricao & "DESCONTO MAIOR QUE VALOR DO ÍTEM" & Chr(13)
                    Case 120
                        sDescricao = sDescricao & "DESCONTO EM ISS NÃO PERMITIDO" & Chr(13)
                    Case 121
                        sDescricao = sDescricao & "ACRÉSCIMO EM ÍTEM JÁ EFETUADO" & Chr(13)
                    Case 122
                        sDescricao = sDescricao & "DESCONTO EM ÍTEM JÁ EFETUADO" & Chr(13)
                    Case 123
                        sDescricao = sDescricao & "ERRO NA MEMÓRIA FISCAL CHAMAR CREDENCIADO" & Chr(13)
                    Case 124
                        sDescricao = sDescricao & "AGUARDANDO GRAVAÇÃO NA MEMÓRIA FISCAL" & Chr(13)
                    Case 125
                        sDescricao = sDescricao & "CARACTER REPETIDO NA CODIFICAÇÃO DO GT" & Chr(13)
                    Case 126
                        sDescricao = sDescricao & "VERSÃO JÁ GRAVADA NA MEMÓRIA FISCAL" & Chr(13)
                    Case 127
                        sDescricao = sDescricao & "ESTOURO DE CAPACIDADE NO CHEQUE" & Chr(13)
                    Case 128
                        ' ST3 runs past 127 as a plain number. Here 128 is one code, not a bit
                        ' flag as it was for ST1 and ST2.
                        sDescricao = sDescricao & "TIMEOUT NA LEITURA DO CHEQUE" & Chr(13)
                    Case 129
                        sDescricao = sDescricao & "MÊS INVÁLIDO" & Chr(13)
                    Case 130
                        sDescricao = sDescricao & "COORDENADA INVÁLIDA" & Chr(13)
                    Case 131
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO" & Chr(13)
                    Case 132
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO VALOR" & Chr(13)
                    Case 133
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO EXTENSO" & Chr(13)
                    Case 134
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO FAVORECIDO" & Chr(13)
                    Case 135
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NA LOCALIDADE" & Chr(13)
                    Case 136
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO OPCIONAL" & Chr(13)
                    Case 137
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO DIA" & Chr(13)
                    Case 138
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO MÊS" & Chr(13)
                    Case 139
                        sDescricao = sDescricao & "SOBREPOSIÇÃO DE TEXTO NO ANO" & Chr(13)
                    Case 140
                        sDescricao = sDescricao & "USANDO MFD DE OUTRO ECF" & Chr(13)
                    Case 141
                        sDescricao = sDescricao & "PRIMEIRO DADO DIFERENTE DE ESC OU 1C" & Chr(13)
                    Case 142
                        sDescricao = sDescricao & "NÃO PERMITIDO ALTERAR SEM INTERVENÇÃO TÉCNICA" & Chr(13)
                    Case 143
                        sDescricao = sDescricao & "DADOS DA ÚLTIMA RZ CORROMPIDOS" & Chr(13)
                    Case 144
                        sDescricao = sDescricao & "COMANDO NÃO PERMITIDO NO MODO INICIALIZAÇÃO" & Chr(13)
                    Case 145
                        sDescricao = sDescricao & "AGUARDANDO ACERTO DE RELÓGIO" & Chr(13)
                    Case 146
                        sDescricao = sDescricao & "MFD JÁ INICIALIZADA PARA OUTRA MF" & Chr(13)
                    Case 147
                        sDescricao = sDescricao & "AGUARDANDO ACERTO DO RELÓGIO OU DESBLOQUEIO PELO TECLADO" & Chr(13)
                    Case 148
                        sDescricao = sDescricao & "VALOR FORMA DE PAGAMENTO MAIOR QUE MÁXIMO PERMITIDO" & Chr(13)
                    Case 149
                        sDescricao = sDescricao & "RAZÃO SOCIAL EM BRANCO" & Chr(13)
                    Case 150
                        sDescricao = sDescricao & "NOME DE FANTASIA EM BRANCO" & Chr(13)
                    Case 151
                        sDescricao = sDescricao & "ENDEREÇO EM BRANCO" & Chr(13)
                    Case 152
                        sDescricao = sDescricao & "ESTORNO DE CDC NÃO PERMITIDO" & Chr(13)
                    Case 153
                        sDescricao = sDescricao & "DADOS DO PROPRIETÁRIO IGUAIS AO ATUAL" & Chr(13)
                    Case 154
                        sDescricao = sDescricao & "ESTORNO DE FORMA DE PAGAMENTO NÃO PERMITIDO" & Chr(13)
                    Case 155
                        sDescricao = sDescricao & "DESCRIÇÃO FORMA DE PAGAMENTO IGUAL JÁ PROGRAMADA" & Chr(13)
                    Case 156
                        sDescricao = sDescricao & "ACERTO DE HORÁRIO DE VERÃO SÓ IMEDIATAMENTE APÓS RZ" & Chr(13)
                    Case 157
                        sDescricao = sDescricao & "IT NÃO PERMITIDA MF RESERVADA PARA RZ" & Chr(13)
                    Case 158
                        sDescricao = sDescricao & "SENHA CNPJ INVÁLIDA" & Chr(13)
                    Case 159
                        sDescricao = sDescricao & "TIMEOUT NA INICIALIZAÇÃO DA NOVA MF" & Chr(13)
                    Case 160
                        sDescricao = sDescricao & "NÃO ENCONTRADO DADOS NA MFD" & Chr(13)
                    Case 161
                        sDescricao = sDescricao & "SANGRIA OU SUPRIMENTO DEVEM SER ÚNICOS NO CNF" & Chr(13)
                    Case 162
                        sDescricao = sDescricao & "ÍNDICE DA FORMA DE PAGAMENTO NULO NÃO PERMITIDO" & Chr(13)
                    Case 163
                        sDescricao = sDescricao & "UF DESTINO INVÁLIDA" & Chr(13)
                    Case 164
                        sDescricao = sDescricao & "TIPO DE TRANSPORTE INCOMPATÍVEL COM UF DESTINO" & Chr(13)
                    Case 165
                        sDescricao = sDescricao & "DESCRIÇÃO DO PRIMEIRO ÍTEM DO BILHETE DE PASSAGEM DIFERENTE DE TARIFA" & Chr(13)
                    Case 166
                        sDescricao = sDescricao & "AGUARDANDO IMPRESSÃO DE CHEQUE OU AUTENTICAÇÃO" & Chr(13)
                    Case 167
                        sDescricao = sDescricao & "NÃO PERMITIDO PROGRAMAÇAO CNPJ IE COM ESPAÇOS EM BRANCO" & Chr(13)
                    Case 168
                        sDescricao = sDescricao & "NÃO PERMITIDO PROGRAMAÇÃO UF COM ESPAÇOS EM BRANCO" & Chr(13)
                    Case 169
                        sDescricao = sDescricao & "NÚMERO DE IMPRESSÕES DA FITA DETALHE NESTA INTERVENÇÃO TÉCNICA ESGOTADO" & Chr(13)
                    Case 170
                        sDescricao = sDescricao & "CF JÁ SUBTOTALIZADO" & Chr(13)
                    Case 171
                        sDescricao = sDescricao & "CUPOM NÃO SUBTOTALIZADO" & Chr(13)
                    Case 172
                        sDescricao = sDescricao & "ACRÉSCIMO EM SUBTOTAL JÁ EFETUADO" & Chr(13)
                    Case 173
                        sDescricao = sDescricao & "DESCONTO EM SUBTOTAL JÁ EFETUADO" & Chr(13)
                    Case 174
                        sDescricao = sDescricao & "ACRÉSCIMO NULO NÃO PERMITIDO" & Chr(13)
                    Case 175
                        sDescricao = sDescricao & "DESCONTO NULO NÃO PERMITIDO" & Chr(13)
                    Case 176
                        sDescricao = sDescricao & "CANCELAMENTO DE ACRÉSCIMO OU DESCONTO EM SUBTOTAL NÃO PERMITIDO" & Chr(13)
                    Case 177
                        sDescricao = sDescricao & "DATA INVÁLIDA" & Chr(13)
                    Case 178
                        sDescricao = sDescricao & "VALOR DO CHEQUE NULO NÃO PERMITIDO" & Chr(13)
                    Case 179
                        sDescricao = sDescricao & "VALOR DO CHEQUE INVÁLIDO" & Chr(13)
                    Case 180
                        sDescricao = sDescricao & "CHEQUE SEM LOCALIDADE NÃO PERMITIDO" & Chr(13)
                    Case 181
                        sDescricao = sDescricao & "CANCELAMENTO ACRÉSCIMO EM ÍTEM NÃO PERMITIDO" & Chr(13)
                    Case 182
                        sDescricao = sDescricao & "CANCELAMENTO DESCONTO EM ÍTEM NÃO PERMITIDO" & Chr(13)
                    Case 183
                        sDescricao = sDescricao & "NÚMERO MÁXIMO DE ÍTENS ATINGIDO" & Chr(13)
                    Case 184
                        sDescricao = sDescricao & "NÚMERO DE ÍTEM NULO NÃO PERMITIDO" & Chr(13)
                    Case 185
                        sDescricao = sDescricao & "MAIS QUE DUAS ALÍQUOTAS DIFERENTES NO BILHETE DE PASSAGEM NÃO PERMITIDO" & Chr(13)
                    Case 186
                        sDescricao = sDescricao & "ACRÉSCIMO OU DESCONTO EM ITEM NÃO PERMITIDO" & Chr(13)
                    Case 187
                        sDescricao = sDescricao & "CANCELAMENTO DE ACRÉSCIMO OU DESCONTO EM ITEM NÃO PERMITIDO" & Chr(13)
                    Case 188
                        sDescricao = sDescricao & "CLICHE JÁ IMPRESSO" & Chr(13)
                    Case 189
                        sDescricao = sDescricao & "TEXTO OPCIONAL DO CHEQUE EXCEDEU O MÁXIMO PERMITIDO" & Chr(13)
                    Case 190
                        sDescricao = sDescricao & "IMPRESSÃO AUTOMÁTICA NO VERSO NÃO PERMITIDO NESTE EQUIPAMENTO" & Chr(13)
                    Case 191
                        sDescricao = sDescricao & "TIMEOUT NA INSERÇÃO DO CHEQUE" & Chr(13)
                    Case 192
                        sDescricao = sDescricao & "OVERFLOW NA CAPACIDADE DE TEXTO DO COMPROVANTE DE CRÉDITO OU DÉBITO" & Chr(13)
                    Case 193
                        sDescricao = sDescricao & "PROGRAMAÇÃO DE ESPAÇOS ENTRE CUPONS MENOR QUE O MÍNIMO PERMITIDO" & Chr(13)
                    Case 194
                        sDescricao = sDescricao & "EQUIPAMENTO NÃO POSSUI LEITOR DE CHEQUE" & Chr(13)
                    Case 195
                        sDescricao = sDescricao & "PROGRAMAÇÃO DE ALÍQUOTA COM VALOR NULO NÃO PERMITIDO" & Chr(13)
                    Case 196
                        sDescricao = sDescricao & "PARÂMETRO BAUD RATE INVÁLIDO" & Chr(13)
                    Case 197
                        sDescricao = sDescricao & "CONFIGURAÇÃO PERMITIDA SOMENTE PELA PORTA DOS FISCO" & Chr(13)
                    Case 198
                        sDescricao = sDescricao & "VALOR TOTAL DO ITEM EXCEDE 11 DÍGITOS" & Chr(13)
                    Case 199
                        sDescricao = sDescricao & "PROGRAMAÇÃO DA MOEDA COM ESPAÇOS EM BRACO NÃO PERMITIDO" & Chr(13)
                    Case 200
                        sDescricao = sDescricao & "CASAS DECIMAIS DEVEM SER PROGRAMADAS COM 2 OU 3" & Chr(13)
                    Case 201
                        sDescricao = sDescricao & "NÃO PERMITE CADASTRAR USUÁRIOS DIFERENTES NA MESMA MFD" & Chr(13)
                    Case 202
                        sDescricao = sDescricao & "IDENTIFICAÇÃO DO CONSUMIDOR NÃO PERMITIDA PARA SANGRIA OU SUPRIMENTO" & Chr(13)
                    Case 203
                        sDescricao = sDescricao & "CASAS DECIMAIS EM QUANTIDADE MAIOR DO QUE A PERMITIDA" & Chr(13)
                    Case 204
                        sDescricao = sDescricao & "CASAS DECIMAIS DO UNITÁRIO MAIOR DO QUE O PERMITIDA" & Chr(13)
                    Case 205
                        sDescricao = sDescricao & "POSIÇÃO RESERVADA PARA ICMS" & Chr(13)
                    Case 206
                        sDescricao = sDescricao & "POSIÇÃO RESERVADA PARA ISS" & Chr(13)
                    Case 207
                        sDescricao = sDescricao & "TODAS AS ALÍQUOTAS COM A MESMA VINCULAÇÃO NÃO PERMITIDO" & Chr(13)
                    Case 208
                        ' 208 is the highest code listed. An ST3 of 209 or more, or below 0, adds
                        ' no line, but with ST1 or ST2 nonzero the box still shows their lines.
                        sDescricao = sDescricao & "DATA DE EMBARQUE ANTERIOR A DATA DE EMISSÃO" & Chr(13)
                End Select


            End If

        End If

        ' The ST1, ST2 and ST3 lines all go into one box, each ended by Chr(13), a carriage
        ' return. The box is also shown in the low-paper case, so a True result can still come
        ' with a message.
        If Not sDescricao = "" Then
            ' Reached only after the status decode, so this is the one box for the call. In the
            ' low-paper case it appears before the caller receives True, because MsgBox waits for
            ' the user.
            MsgBox(sDescricao, MsgBoxStyle.Information, "Atenção")
        End If

        ' This returns False unless the low-paper branch set True. The all-zero case has already
        ' returned before this point.
        Return Pririro_Verifica_iRetorno_Impressora

    End Function


End Module
