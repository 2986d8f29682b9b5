' Turns the return code of the last Daruma fiscal printer call into a pass/fail result, and on
' failure gathers and shows the printer's diagnostics. Daruma_Verifica_iRetorno_Impressora reads
' the shared iRetorno value, so it must be called right after a Daruma32.dll call has stored its
' result there, with Ds_Funcao naming that call for the message. On failure it asks
' Daruma_FI_RetornoImpressora for the ACK and two status bytes, and in some cases asks
' Daruma_FI_RetornaErroExtendido for an extended code. It shows all the text in one message box
' and writes the extended text to the configuration form's log label. After a failure, iRetorno
' holds the status query's result, not the original code.
Imports System
Imports System.Data.SqlClient
Imports Pririro
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Text.Encoding


Partial Module Daruma_ECF

#Region "Funções de retorno da impressora Daruma"
    'Retorno da impressora
    Public Declare Function Daruma_FI_RetornoImpressora Lib "Daruma32.dll" (ByRef ACK As Integer, ByRef ST1 As Integer, ByRef ST2 As Integer) As Integer
    'Retorna o Retorno Estendido
    Public Declare Function Daruma_FI_RetornaErroExtendido Lib "Daruma32.dll" (ByVal ErroExtendido As String) As Integer
    ''' <summary>
    ''' Returns True only when iRetorno is 1; any other value, including 0, shows the message box
    ''' and returns False. If an exception is raised, it goes to Trata_Erros, and the function then
    ''' returns the Boolean default, False.
    ''' </summary>
    Public Function Daruma_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean
        Try
            ' StRetorno describes the library return code, Erro_Extendido the printer's extended
            ' code, and Ultimo_Status a single status-byte text: the first set bit found, scanning
            ' from the highest bit down.
            Dim StRetorno, Erro_Extendido, Ultimo_Status As String
            Dim rAck, rSt1, rSt2, rErro, iRetornoComando As Integer
            ' These start empty on purpose. An empty StRetorno later forces the extended-error
            ' lookup, and an empty Ultimo_Status is what lets a status bit store its text.
            StRetorno = ""
            Erro_Extendido = ""
            Ultimo_Status = ""

            ' Maps the library return code to text. The branches with no text (0, -7, -9, -10,
            ' -26, -29, -30), and any code not listed, leave StRetorno empty, so the extended
            ' error is fetched to explain the failure.
            Select Case iRetorno
                Case 1 : StRetorno = "Ok método enviado com sucesso."
                Case 0 :
                Case -1 : StRetorno = "Erro de comunicação."
                Case -2 : StRetorno = "Parâmetro inválido passado no método."
                Case -3 : StRetorno = "Alíquota não programada no ECF."
                Case -4 : StRetorno = "A Chave ou Valor no Registry Não foi encontrado."
                Case -5 : StRetorno = "Erro ao abrir a porta de comunicação."
                Case -6 : StRetorno = "Impressora desligada ou cabo de comunicação desconectado."
                Case -7 :
                Case -8 : StRetorno = "Erro ao criar ou gravar no arquivo STATUS.TXT ou RETORNO.TXT."
                Case -9 :
                Case -10 :
                Case -11 : StRetorno = "Método não pode ser executado, impressora conectada não é uma MFD."
                Case -24 : StRetorno = "Forma de pagamento não programada."
                Case -25 : StRetorno = "Totalizador Não Fiscal Não Programado."
                Case -26 :
                Case -27 : StRetorno = "A Função Executou o Comando porém o ECF sinalizou Erro, chame a DARUMA_FI_RETORNOIMPRESSORA para identificar o Erro."
                Case -28 : StRetorno = "Time-Out, o Tempo esgotou e o Arquivo não foiu encontrado no Path passado como Parâmetro"
                Case -29 :
                Case -30 :
                Case -31 : StRetorno = "Forma de pagamento não finalizada."
            End Select

            ' Anything but 1 counts as failure, so 0 and unlisted codes also reach the diagnostics
            ' and the message box.
            If iRetorno <> 1 Then
                ' Nothing assigned to an Integer is 0, so all three ByRef outputs start at zero
                ' before the DLL fills them.
                rAck = Nothing
                rSt1 = Nothing
                rSt2 = Nothing
                ' Keeps the original code, because the next line overwrites iRetorno. The -27 test
                ' below must use this saved copy, not the status query's result.
                iRetornoComando = iRetorno

                ' Fills rAck, rSt1 and rSt2 with the printer's acknowledgement and its two status
                ' bytes. These are decoded below whether or not this call succeeds.
                iRetorno = Daruma_FI_RetornoImpressora(rAck, rSt1, rSt2)

                'Verifica o Retorno da impressora
                If StRetorno = "" Or iRetornoComando = -27 Then
                    'Captura o Erro Estendido quado iRetorno esta sinalizando o Erro -27
                    Erro_Extendido = Space(4)
                    ' The four-space buffer gives the DLL room to write the extended code into the
                    ' string. Three-digit codes such as 181 and 182 still fit.
                    rErro = Daruma_FI_RetornaErroExtendido(Erro_Extendido)

                    ' Val turns the buffer text into a number, and each string case is compared as
                    ' a number, so "05" from the printer matches Case "05". The message is
                    ' prefixed with Val's result, so "05" becomes "5 - Falha mecânica na IF". A
                    ' code not listed leaves the raw buffer text in Erro_Extendido.
                    Select Case Val(Erro_Extendido)
                        Case "00" : Erro_Extendido = Val(Erro_Extendido) & " - IF em modo Manutenção. Foi ligada sem o Jumper de Operação"
                        Case "01" : Erro_Extendido = Val(Erro_Extendido) & " - Método disponível somente em modo Manutenção"
                        Case "02" : Erro_Extendido = Val(Erro_Extendido) & " - Erro durante a gravação da Memória Fiscal"
                        Case "03" : Erro_Extendido = Val(Erro_Extendido) & " - Memória Fiscal esgotada"
                        Case "04" : Erro_Extendido = Val(Erro_Extendido) & " - Erro no relógio interno da IF"
                        Case "05" : Erro_Extendido = Val(Erro_Extendido) & " - Falha mecânica na IF"
                        Case "06" : Erro_Extendido = Val(Erro_Extendido) & " - Erro durante a leitura da Memória Fiscal"
                        Case "07" : Erro_Extendido = Val(Erro_Extendido) & " - Metodo permitido apenas em modo fiscal (IF sem jmper)"
                        Case "08" : Erro_Extendido = Val(Erro_Extendido) & " - Relatório Gerêncial não aberto"
                        Case "10" : Erro_Extendido = Val(Erro_Extendido) & " - Documento sendo emitido"
                        Case "11" : Erro_Extendido = Val(Erro_Extendido) & " - Documento não foi aberto"
                        Case "12" : Erro_Extendido = Val(Erro_Extendido) & " - Não existe documento a cancelar"
                        Case "13" : Erro_Extendido = Val(Erro_Extendido) & " - Dígito não numérico não esperado, foi encontrado nos Parâmetros do Método"
                        Case "14" : Erro_Extendido = Val(Erro_Extendido) & " - Não há mais memória disponível para esta operação/Não há nenhuma posição de méria disponível."
                        Case "15" : Erro_Extendido = Val(Erro_Extendido) & " - Item a cancelar não foi encontrado"
                        Case "16" : Erro_Extendido = Val(Erro_Extendido) & " - Erro de sintaxe no método"
                        Case "17" : Erro_Extendido = Val(Erro_Extendido) & " - Estouro de capacidade numérica (overflow)"
                        Case "18" : Erro_Extendido = Val(Erro_Extendido) & " - Selecionado totalizador tributado com alíquota de imposto não definida"
                        Case "19" : Erro_Extendido = Val(Erro_Extendido) & " - Memória Fiscal vazia"
                        Case "20" : Erro_Extendido = Val(Erro_Extendido) & " - Não existem campos que requerem atualização"
                        Case "21" : Erro_Extendido = Val(Erro_Extendido) & " - Detectado proximidade do final da bobina de papel"
                        Case "22" : Erro_Extendido = Val(Erro_Extendido) & " - Cupom de Redução Z já foi emitido. IF inoperante até 0:00h do próximo dia"
                        Case "23" : Erro_Extendido = Val(Erro_Extendido) & " - Redução Z do período anterior ainda pendente. IF inoperante"
                        Case "24" : Erro_Extendido = Val(Erro_Extendido) & " - Valor de desconto ou acréscimo inválido (limitado a 100%)"
                        Case "25" : Erro_Extendido = Val(Erro_Extendido) & " - Caráctere inválido foi encontrado nos Parâmetros do Métodos"
                        Case "26" : Erro_Extendido = Val(Erro_Extendido) & " - Médoto não pode ser executado"
                        Case "27" : Erro_Extendido = Val(Erro_Extendido) & " - Impressora fora de Linha/Nenhum periférico conectado a interface auxiliar"
                        Case "28" : Erro_Extendido = Val(Erro_Extendido) & " - Foi encontrado um campo em zero"
                        Case "29" : Erro_Extendido = Val(Erro_Extendido) & " - Documento anterior não foi Cupom Fiscal. Não pode emitir Cupom Adicional"
                        Case "30" : Erro_Extendido = Val(Erro_Extendido) & " - Acumulador Não Fiscal selecionado não é válido ou não está disponível"
                        Case "31" : Erro_Extendido = Val(Erro_Extendido) & " - Não pode autenticar. Excedeu 4 repetições ou não é permitida nesta fase"
                        Case "32" : Erro_Extendido = Val(Erro_Extendido) & " - Cupom adicional inibido por configuração"
                        Case "35" : Erro_Extendido = Val(Erro_Extendido) & " - Relógio Interno Inoperante"
                        Case "36" : Erro_Extendido = Val(Erro_Extendido) & " - Versão do firmware gravada na Memória Fiscal não é a esperada"
                        Case "37" : Erro_Extendido = Val(Erro_Extendido) & " - Alíquota de imposto informada já está carregada na memória"
                        Case "38" : Erro_Extendido = Val(Erro_Extendido) & " - Forma de pagamento selecionada não é válida"
                        Case "39" : Erro_Extendido = Val(Erro_Extendido) & " - Erro na seqüência de fechamento do Cupom Fiscal"
                        Case "40" : Erro_Extendido = Val(Erro_Extendido) & " - IF em Jornada Fiscal. Alteração da configuração não é permitida"
                        Case "41" : Erro_Extendido = Val(Erro_Extendido) & " - Data inválida. Data fornecida é inferior à última gravada na Memória Fiscal"
                        Case "42" : Erro_Extendido = Val(Erro_Extendido) & " - Leitura X inicial ainda não foi emitida"
                        Case "43" : Erro_Extendido = Val(Erro_Extendido) & " - Não pode emitir Comprovante Vinculado"
                        Case "44" : Erro_Extendido = Val(Erro_Extendido) & " - Cupom de Orçamento não permitido para este estabelecimento(Mensagem do Aplicativo Não Programada)"
                        Case "45" : Erro_Extendido = Val(Erro_Extendido) & " - Campo obrigatório em branco"
                        Case "48" : Erro_Extendido = Val(Erro_Extendido) & " - Não pode estornar"
                        Case "49" : Erro_Extendido = Val(Erro_Extendido) & " - Forma de pagamento indicada não encontrada"
                        Case "50" : Erro_Extendido = Val(Erro_Extendido) & " - Fim da bobina de papel"
                        Case "51" : Erro_Extendido = Val(Erro_Extendido) & " - Nenhum usuário cadastrado na MF"
                        Case "52" : Erro_Extendido = Val(Erro_Extendido) & " - MF não instalada ou não inicializada"
                        Case "56" : Erro_Extendido = Val(Erro_Extendido) & " - Documento já aberto"
                        Case "61" : Erro_Extendido = Val(Erro_Extendido) & " - Queda de energia durante a emissão de Cupom Fiscal"
                        Case "75" : Erro_Extendido = Val(Erro_Extendido) & " - Operação com ISS não permitida (se a sua impressora for uma FS600 ou FS2100T, então será preciso ter uma inscrição municipal gravada em sua impressora para que seja possível programar/utilizar alíquota de serviço)."
                        Case "76" : Erro_Extendido = Val(Erro_Extendido) & " - Desconto em ISS não permitido neste ECF (a programação deverá ser feita por meio de intervenção técnica e caso o Estado permita)"
                        Case "77" : Erro_Extendido = Val(Erro_Extendido) & " - Acréscimo em IOF inibido"
                        Case "80" : Erro_Extendido = Val(Erro_Extendido) & " - Periférico na interface auxiliar não pode ser reconhecido"
                        Case "81" : Erro_Extendido = Val(Erro_Extendido) & " - Solicitado preenchimento de cheque de banco desconhecido"
                        Case "82" : Erro_Extendido = Val(Erro_Extendido) & " - Solicitado transmissão de mensagem nula pela interface auxiliar"
                        Case "83" : Erro_Extendido = Val(Erro_Extendido) & " - Extenso do cheque não cabe no espaço disponível"
                        Case "84" : Erro_Extendido = Val(Erro_Extendido) & " - Erro na comunicação com a interface auxiliar"
                        Case "85" : Erro_Extendido = Val(Erro_Extendido) & " - Erro no dígito verificador durante comunicação com a PertoCheck"
                        Case "86" : Erro_Extendido = Val(Erro_Extendido) & " - Falha na carga de geometria de folha de cheque"
                        Case "87" : Erro_Extendido = Val(Erro_Extendido) & " - Parâmetros do Método: invállido para o campo de data do cheque"
                        Case "90" : Erro_Extendido = Val(Erro_Extendido) & " - Sequência de validação de número de série inválida"
                        Case "181" : Erro_Extendido = Val(Erro_Extendido) & " - Não é possivel realizar Redução Z entre 00:00 e 02:00"
                        Case "182" : Erro_Extendido = Val(Erro_Extendido) & " - Tampa aberta."

                    End Select
                End If

                ' ST1 is decoded bit by bit from 128 down. Each set bit is subtracted, so the
                ' lower tests see only the bits still left. Only the highest set bit's text is
                ' kept, because every later test first checks that Ultimo_Status is empty.
                ' Example: rSt1 = 66 passes the 64 test, stores "O PAPEL ESTA ACABANDO" and leaves
                ' 2. The 2 test then clears that bit but keeps the paper message.
                If rSt1 >= 128 Then
                    rSt1 = rSt1 - 128
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "O PAPEL ACABOU"
                End If
                If rSt1 >= 64 Then
                    rSt1 = rSt1 - 64
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "O PAPEL ESTA ACABANDO"
                End If
                If rSt1 >= 32 Then
                    rSt1 = rSt1 - 32
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "ERRO NO RELÓGIO DA IMPRESSORA"
                End If
                If rSt1 >= 16 Then
                    rSt1 = rSt1 - 16
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "IMPRESSORA EM ERRO"
                End If
                If rSt1 >= 8 Then
                    rSt1 = rSt1 - 8
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "PRIMEIRO DADO DO MÉTODO NÃO FOI ESC"
                End If
                If rSt1 >= 4 Then
                    rSt1 = rSt1 - 4
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "MÉTODO INEXISTENTE"
                End If
                If rSt1 >= 2 Then
                    rSt1 = rSt1 - 2
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "CUPOM FISCAL ABERTO"
                End If
                ' For any ST1 value from 0 to 255, rSt1 is 0 after this last subtraction.
                If rSt1 >= 1 Then
                    rSt1 = rSt1 - 1
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "NÚMERO DE PARÂMETRO(S) INVÁLIDO(S)"
                End If

                ' ST2 is decoded the same way. Its text appears only when no ST1 bit was set,
                ' because otherwise Ultimo_Status is already filled. Example: rSt1 = 0 and rSt2 =
                ' 17 gives "ALÍQUOTA NÃO DEFINIDA" from the 16 bit, and the 1 bit is cleared
                ' without a message.
                If rSt2 >= 128 Then
                    rSt2 = rSt2 - 128
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "TIPO DE PARÂMETRO DO MÉTODO INVÁLIDO"
                End If
                If rSt2 >= 64 Then
                    rSt2 = rSt2 - 64
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "MEMÓRIA FISCAL CHEIA"
                End If
                If rSt2 >= 32 Then
                    rSt2 = rSt2 - 32
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "ERRO NA MEMÓRIA RAM"
                End If
                If rSt2 >= 16 Then
                    rSt2 = rSt2 - 16
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "ALÍQUOTA NÃO DEFINIDA"
                End If
                If rSt2 >= 8 Then
                    rSt2 = rSt2 - 8
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "CAPACIDADE DE ALÍQUOTAS ESGOTADA"
                End If
                If rSt2 >= 4 Then
                    rSt2 = rSt2 - 4
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "ESTE CANCELAMENTO NÃO É PERMITIDO"
                End If
                If rSt2 >= 2 Then
                    rSt2 = rSt2 - 2
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "CNPJ/IE DO PROPRIETÁRIO NÃO DEFINIDOS"
                End If
                If rSt2 >= 1 Then
                    rSt2 = rSt2 - 1
                    If Trim(Ultimo_Status) = "" Then Ultimo_Status = "MÉTODO NÃO EXECUTADO"
                End If

                ' Puts the return-code text, status text, extended text and function name in one
                ' critical message box titled with the application name, separated by blank lines.
                ' Empty parts still leave their blank lines. The box is modal, so execution
                ' resumes only after the user closes it.
                MsgBox(StRetorno & vbCrLf & vbCrLf & Ultimo_Status & vbCrLf & vbCrLf & Erro_Extendido & vbCrLf & vbCrLf & "Função: " & Ds_Funcao, vbCritical, My.Application.Info.Title)
                ' The log label gets only the extended error. It is empty unless the extended
                ' lookup ran.
                frm_ConfigECF_PDV.lb_Log.Text = Erro_Extendido
                ' The caller gets False only after the operator has seen the message. iRetorno now
                ' holds the status query's return, not the failed code.
                Return False
            Else
                ' On success the printer status is not queried and nothing is shown, so iRetorno
                ' stays 1.
                Return True
            End If
        Catch ex As Exception
            ' A failure inside the checks, such as Daruma32.dll failing to load at the status
            ' call, skips the message box and the log label. Trata_Erros receives only the
            ' exception text.
            Call Trata_Erros(ex.Message.ToString)
        End Try
    End Function

#End Region

End Module
