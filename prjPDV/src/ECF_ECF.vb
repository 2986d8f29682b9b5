Imports System.Reflection

''' <summary>
''' Declarations for CONVECF.DLL, followed by helpers that turn the printer's status into messages
''' for the cashier. In Visual Basic, a Declare with no character set marshals String as ANSI. So
''' the plain declarations and the ones marked Ansi pass strings the same way. If the DLL or an
''' entry point cannot be found, the .NET runtime raises an exception at the first call, not when
''' the module loads. The helpers below read and change iRetorno, iAck, iSt1, iSt2 and iSt3, so any
''' code that runs after them sees the values they leave behind.
''' </summary>
Module ECF_ECF
    '########################################## Funções da Impressora Sweda  ##########################################

    'Fun‡Æo que Liga a Impressora
    Public Declare Function ECF_AbrePortaSerial Lib "CONVECF.DLL" () As Integer
    'Fun‡Æo que Desliga a Impressora
    Public Declare Function ECF_FechaPortaSerial Lib "CONVECF.DLL" () As Integer
    'Fun‡Æo que Verifica a Impressora
    Public Declare Function ECF_VerificaImpressoraLigada Lib "CONVECF.DLL" () As Integer

    'Verifica quais Funções Fiscais Estão Disponiveis
    Public Declare Function ECF_FlagsFiscais Lib "CONVECF.DLL" (ByRef FlagFiscal As Integer) As Integer

    'Fun‡Æo que Verifica Estado da Impressora
    Public Declare Function ECF_VerificaEstadoImpressoraMFD Lib "CONVECF.DLL" (ByRef Ack As Integer, ByRef St1 As Integer, ByRef St2 As Integer, ByRef St3 As Integer) As Integer
    'Fun‡Æo que Retor‡a Informa‡Æo do Estado da Impressora
    Public Declare Function ECF_RetornoImpressoraMFD Lib "CONVECF.DLL" (ByRef Ack As Integer, ByRef St1 As Integer, ByRef St2 As Integer, ByRef St3 As Integer) As Integer
    'Fun‡Æo que Programa Formas de Pagamentos
    Public Declare Function ECF_ProgramaFormasPagamento Lib "CONVECF.DLL" (ByRef TabFormaPag As String) As Integer
    'Funcao para Programar a Aliquotas
    Public Declare Ansi Function ECF_ProgramaAliquota Lib "CONVECF.dll" (ByRef Aliquota As String, ByVal ICMS_ou_ISS As Integer) As Integer
    'Fun‡Æo que Retorna as Al¡quotas Cadastradas no ECF)
    Public Declare Function ECF_RetornoAliquotas Lib "CONVECF.DLL" (ByRef cAliquotas As String) As Integer
    'Funcao que Vrifica o Numero de Serie da Impressora
    Public Declare Function ECF_NumeroSerieMFD Lib "CONVECF.DLL" (ByRef NumSerie As String) As Integer
    'Funcão que Vrifica os Totalizadores Não Fiscais Cadastrados na Impressora
    Public Declare Function ECF_VerificaTotalizadoresNaoFiscais Lib "CONVECF.DLL" (ByRef Totalizadores As String) As Integer
    'Funcão que Cria os Totalizador Nao Fiscal
    Public Declare Function ECF_NomeiaTotalizadorNaoSujeitoIcms Lib "CONVECF.DLL" (ByVal Indice As Integer, ByRef Totalizador As String) As Integer
    'Funcao que Verifica o Grande Total Acumulado
    Public Declare Function ECF_GrandeTotal Lib "CONVECF.DLL" (ByRef GT As String) As Integer
    'Funcao que Verifica o Ultimo Documento Fiscal Emitido
    Public Declare Function ECF_DataHoraUltimoDocumentoMFD Lib "CONVECF.DLL" (ByRef DataHora As String) As Integer
    'Funcao que Verifica a Data e Hora da Redcucao que Foi Feita
    Public Declare Function ECF_DataHoraReducao Lib "CONVECF.DLL" (ByRef DataReducao As String, ByRef HoraReducao As String) As Integer
    'Funcao que Verifica a Data do Movimento da Ultima Reducao
    Public Declare Function ECF_DataMovimentoUltimaReducaoMFD Lib "CONVECF.DLL" (ByRef Data As String) As Integer
    'Funcao que Monta para Emissao da McCOO Incial e Final
    Public Declare Function ECF_InicioFimCOOsMFD Lib "CONVECF.DLL" (ByRef Inicial As String, ByRef Final As String) As Integer
    'Fun‡Æo baixa os dados da MF pela MFD
    Public Declare Function ECF_DadosUltimaReducao Lib "CONVECF.DLL" (ByRef DadosRed As String) As Integer
    'Funcao que Verifica a Data e Hora da impressora
    Public Declare Ansi Function ECF_DataHoraImpressora Lib "CONVECF.dll" (ByRef Data As String, ByRef Hora As String) As Integer
    'Fun‡æo que abre Cupom
    Public Declare Function ECF_AbreCupomMFD Lib "CONVECF.DLL" (ByRef cCPF As String, ByRef cNome As String, ByRef cEnd As String) As Integer
    'Fun‡ao que Vende Item no Cupom
    Public Declare Function ECF_VendeItem Lib "CONVECF.DLL" (ByRef CodProd As String, ByRef Descr As String, ByRef Aliq As String, ByRef TipQtde As String, ByRef Qtde As String, ByVal CasasDec As Integer, ByRef Preço As String, ByRef TipoDesc As String, ByRef Desc As String) As Integer
    'Funcao que Acrescenta ou Desconto Poraliquota
    Public Declare Function ECF_AcrescimoDescontoItemMFD Lib "CONVECF.DLL" (ByRef item As String, ByRef AcrescDesc As String, ByRef TipoAcrDesc As String, ByRef Valor As String) As Integer
    'Funcao que Cancela Item Passado
    Public Declare Function ECF_CancelaItemGenerico Lib "CONVECF.DLL" (ByRef NumItem As String) As Integer
    'Funcao que Cancela Cupom
    Public Declare Function ECF_CancelaCupom Lib "CONVECF.DLL" () As Integer
    'Funcao que abre Relatorio Gerencial
    Public Declare Function ECF_AbreRelatorioGerencial Lib "CONVECF.dll" () As Integer
    'Funcao que Fecha o Relatorio Gerencial
    Public Declare Function ECF_FechaRelatorioGerencial Lib "CONVECF.dll" () As Integer
    'Funcao que Complementa na Impressora o Nome e CNPJ
    Public Declare Function ECF_CNPJMFD Lib "CONVECF.DLL" (ByRef CNPJ As String) As Integer
    'Funcao que Verifica a Inscricao Estadual da empresa
    Public Declare Function ECF_InscricaoEstadualMFD Lib "CONVECF.DLL" (ByRef IE As String) As Integer
    'Funcao que Muda o Cliche
    Public Declare Function ECF_ClicheProprietario Lib "CONVECF.DLL" (ByRef Cliche As String) As Integer
    'Verifica as Alicotas Iss Disponiveis na Imporessora
    Public Declare Function ECF_VerificaIndiceAliquotasIss Lib "CONVECF.DLL" (ByRef IndiceAliq As String) As Integer
    'Verifica o Valor de Impostos Cadastrados no O ECF
    Public Declare Function ECF_VerificaAliquotasIss Lib "CONVECF.DLL" (ByRef sAliquotasISS As String) As Integer
    'Funcao que verifica o SubTotal
    Public Declare Function ECF_SubTotal Lib "CONVECF.DLL" (ByRef SubTotal As String) As Integer
    'Funcao que Verifica qual o Numero do Upom que Passa
    Public Declare Function ECF_NumeroCupom Lib "CONVECF.DLL" (ByRef NumCupom As String) As Integer
    'Funcao que Verifica as Formas de Pagamentos Cadastradas no ECF
    Public Declare Function ECF_VerificaFormasPagamentoMFD Lib "CONVECF.DLL" (ByRef FormasPag As String) As Integer
    'Funcao que Aciona a Gaveta da Impresso
    Public Declare Function ECF_AcionaGaveta Lib "CONVECF.dll" () As Integer
    'Funcao que Verifica o Nuemro de Cupon Emitido
    Public Declare Function ECF_ContadorCupomFiscalMFD Lib "CONVECF.DLL" (ByRef CupEmitidos As String) As Integer
    'Funcao que Verifica o Numero de Operacoes Nao Fiscais Feitos
    Public Declare Function ECF_NumeroOperacoesNaoFiscais Lib "CONVECF.DLL" (ByRef Operacoes As String) As Integer
    'Funcao que Vefifica os Numero de Comparovantes de Credio do Ecf
    Public Declare Function ECF_ContadorComprovantesCreditoMFD Lib "CONVECF.DLL" (ByRef Comprovantes As String) As Integer
    'Funcao que Verifica o Contador Geral de Relatorio
    Public Declare Function ECF_ContadorRelatoriosGerenciaisMFD Lib "CONVECF.DLL" (ByRef QTRelat As String) As Integer
    'Funcao que Verifica Reducoes
    Public Declare Function ECF_NumeroReducoes Lib "CONVECF.DLL" (ByRef CRZ As String) As Integer
    'Funcao que Realiza Redu‡Æo 'Z '
    Public Declare Function ECF_ReducaoZ Lib "CONVECF.DLL" (ByRef Data As String, ByRef Hora As String) As Integer
    'Funcao que Realiza Leitura 'X'
    Public Declare Function ECF_LeituraX Lib "CONVECF.DLL" () As Integer
    'Funcao que Realiza Sangria
    Public Declare Function ECF_Sangria Lib "CONVECF.DLL" (ByRef Valor As String) As Integer
    'Funcao que Realiza Suprimento
    Public Declare Function ECF_Suprimento Lib "CONVECF.DLL" (ByRef Valor As String, ByRef FormaPag As String) As Integer
    'Fun‡Æo que Informa a Forma de Pagamento e Valor
    Public Declare Function ECF_EfetuaFormaPagamento Lib "CONVECF.DLL" (ByRef FormaPagamento As String,
                                                                        ByRef ValorFormaPagamento As String) As Integer
    'Fun‡Æo que Efetua Pagamento Nao Fiscal
    Public Declare Function ECF_RecebimentoNaoFiscal Lib "CONVECF.DLL" (ByRef IndiceTotal As String,
                                                                        ByRef ValorReceb As String,
                                                                        ByRef FormaPag As String) As Integer
    'Fun‡Æo que Fecha Cupom Fiscal
    Public Declare Function ECF_TerminaFechamentoCupom Lib "CONVECF.DLL" (ByRef Mensagem As String) As Integer
    'Funcao que Inicia o Fechamneto do Cupon
    Public Declare Function ECF_IniciaFechamentoCupom Lib "CONVECF.DLL" (ByRef AcrescimoDesconto As String,
                                                                         ByRef TipoAcrescimoDesconto As String,
                                                                         ByRef ValorAcrescimoDesconto As String) As Integer
    'Funcao para Verificar Reducao se a Reducao Z
    Public Declare Function ECF_VerificaZPendente Lib "CONVECF.DLL" (ByRef zPendente As String) As Integer
    'Funcao que Emite Cupom Vinculado
    Public Declare Function ECF_AbreComprovanteNaoFiscalVinculadoMFD Lib "CONVECF.DLL" (ByRef FormaPag As String,
                                                                                        ByRef Valor As String,
                                                                                        ByRef NumeroCupom As String,
                                                                                        ByRef CNPJ As String,
                                                                                        ByRef Nome As String,
                                                                                        ByRef Endereco As String) As Integer
    'Funcao que Ususa Comprovante Nao FIscal
    Public Declare Function ECF_UsaComprovanteNaoFiscalVinculado Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    'Funcao que Fecha Comprovante Nao Fiscal Vinculado
    Public Declare Function ECF_FechaComprovanteNaoFiscalVinculado Lib "CONVECF.DLL" () As Integer
    'Funcao que Utiliza Relatorio Gerencial
    Public Declare Ansi Function ECF_RelatorioGerencial Lib "CONVECF.dll" (ByRef Texto As String) As Integer
    'Funcao que Tem Como Funcao Imprimir Relatorio Gerencial 
    Public Declare Function ECF_UsaRelatorioGerencialMFDTEF Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    'Funcao que Verifica o Status do Relatorio Gerencial
    Public Declare Function ECF_StatusRelatorioGerencial Lib "CONVECF.DLL" (ByRef Indic As String) As Integer
    'Informacoees de Marca Modelo e Tipo
    Public Declare Function ECF_MarcaModeloTipoImpressoraMFD Lib "CONVECF.DLL" (ByRef Marca As String,
                                                                                ByRef Modelo As String,
                                                                                ByRef Tipo As String) As Integer
    'Funcao que Verifica qual a Ultima Reducao Tirada
    Public Declare Function ECF_DadosReducaoMFD Lib "CONVECF.DLL" (ByRef CRZ As String, ByRef Dados As String) As Integer
    Public Declare Function ECF_Registry_AplMensagem1 Lib "CONVECF.DLL" (ByRef apl As String) As Integer
    'Funcao para Leitura da Memoria Fiscal em Uma Determinando Data
    Public Declare Function ECF_LeituraMemoriaFiscalSerialDataMFD Lib "CONVECF.DLL" (ByRef cDatai As String,
                                                                                     ByRef cDataf As String,
                                                                                     ByRef Flag As String) As Integer
    Public Declare Function ECF_LeituraMemoriaFiscalSerialReducaoMFD Lib "CONVECF.DLL" (ByRef cDatai As String,
                                                                                        ByRef cDataf As String,
                                                                                        ByRef Flag As String) As Integer
    Public Declare Function ECF_LeituraMemoriaFiscalDataMFD Lib "CONVECF.DLL" (ByRef cDatai As String,
                                                                                ByRef cDataf As String,
                                                                                ByRef tipo As String) As Integer
    Public Declare Function ECF_LeituraMemoriaFiscalReducaoMFD Lib "CONVECF.DLL" (ByRef cCRZi As String,
                                                                                ByRef cCRZf As String,
                                                                                ByRef tipo As String) As Integer
    'Comandos para Dowonload do Espelho da Impressora
    Public Declare Function ECF_DownloadMF Lib "CONVECF.DLL" (ByRef nome As String) As Integer
    Public Declare Function ECF_DownloadMFD Lib "CONVECF.DLL" (ByRef nome As String,
                                                                ByRef tipo As String,
                                                                ByRef inicio As String,
                                                                ByRef fim As String,
                                                                ByRef usuario As String) As Integer
    Public Declare Function ECF_FormatoDadosMFD Lib "CONVECF.DLL" (ByRef Origem As String,
                                                                    ByRef Destino As String,
                                                                    ByRef Formato As String,
                                                                    ByRef Tipo As String,
                                                                    ByRef Inicio As String,
                                                                    ByRef Fim As String,
                                                                    ByRef Usuario As String) As Integer

    Public Declare Function ECF_ReproduzirMemoriaFiscalMFD Lib "CONVECF.DLL" (ByRef Tipo As String,
                                                                                ByRef Inicio As String,
                                                                                ByRef Fim As String,
                                                                                ByRef Binario As String,
                                                                                ByRef Arquivo As String) As Integer
    'Funcao que Programa Relatorio Gerencial
    Public Declare Function ECF_ProgramaRelatoriosGerenciais Lib "CONVECF.DLL" (ByRef NomeRelatorio As String) As Integer
    'Imprimi Codigo de Barras
    Public Declare Function ECF_CodigoBarrasEAN13MFD Lib "CONVECF.DLL" (ByRef Codigo As String) As Integer
    Public Declare Function ECF_ConfiguraCodigoBarrasMFD Lib "CONVECF.DLL" (ByVal Altura As Integer,
                                                                            ByVal Largura As Integer,
                                                                            ByVal PosicaoCaracteres As Integer,
                                                                            ByVal Fonte As Integer,
                                                                            ByVal Margem As Integer) As Integer
    'Funcao que Verifica o Numero do COO
    Public Declare Function ECF_RetornaCOO Lib "CONVECF.DLL" (ByRef COO As String) As Integer
    'Funcao que Imprime as Configuracoes de Impressora
    Public Declare Function ECF_ImprimeConfiguracoesImpressora Lib "CONVECF.DLL" () As Integer
    'Programa Horario de Verao
    Public Declare Function ECF_ProgramaHorarioVerao Lib "CONVECF.DLL" () As Integer
    'Verifica o Horario de Verao
    Public Declare Function ECF_VerificaHorarioVerao Lib "CONVECF.DLL" (ByRef verao As String) As Integer
    'Funcao para Cancelar Desconto de Item
    Public Declare Function ECF_CancelaAcrescimoDescontoItemMFD Lib "CONVECF.DLL" (ByRef cFlag As String,
                                                                                ByRef cItem As String) As Integer
    'Funcao que Cancela um Recebimento Nao Fiscal
    Public Declare Function ECF_CancelaRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef CGC As String,
                                                                                ByRef Nome As String,
                                                                                ByRef Endereco As String) As Integer
    'Funcao para Programar o Como Sera Feito o Arredondamento
    Public Declare Function ECF_ProgramaTruncamento Lib "CONVECF.DLL" () As Integer
    ''' <summary>
    ''' This is the counterpart of ECF_ProgramaTruncamento above, and the comment above that one
    ''' covers both.
    ''' </summary>
    Public Declare Function ECF_ProgramaArredondamento Lib "CONVECF.DLL" () As Integer
    'Funcao que Traz  Dados Da MF pela MFD
    Public Declare Function ECF_DadosUltimaReducaoMFD Lib "CONVECF.DLL" (ByRef DadosReducao As String) As Integer
    'Funcao que Verifica a Data e Hora da Gravacao e Usuario e Software Basico
    Public Declare Function ECF_DataHoraGravacaoUsuarioSWBasicoMFAdicional Lib "CONVECF.DLL" (ByRef datusu As String,
                                                                                            ByRef datsof As String,
                                                                                            ByRef Ind As String) As Integer
    '################################################################ Funcao que Verifica Status da Impressora
    Public Function Sweda_Verifica_iRetorno_Impressora(Ds_Funcao As String) As Boolean

        ' These start empty, so any part of the status that matches no case shows up as a blank
        ' line in the message.
        Dim Ds_Ack As String = ""
        Dim Ds_St3 As String = ""
        Dim Ds_St1 As String = ""
        Dim Ds_St2 As String = ""

        ' This refreshes iAck, iSt1, iSt2 and iSt3 before they are decoded. Its own return code is
        ' thrown away, so the Select below classifies whatever iRetorno the caller stored from its
        ' own driver call.
        ECF_RetornoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

        ' iRetorno must hold the return code of the command being checked before this function is
        ' called. A value of 1 and any unlisted code leave Ds_Ack empty.
        Select Case iRetorno
            Case 1
            Case 0
                Ds_Ack = "Erro de comunicação"
            Case -24
                Ds_Ack = "Forma de Pagamento não Programada"
            Case -27
                Ds_Ack = "Status do ECF Diferente de 6,0,0,0 (iAck,iSt1,iSt2 e ST3)"
            Case -11
                Ds_Ack = "Existe um Documento Aberto "
            Case -6
                Ds_Ack = "O Mês Selecionado Ainda não Está Terminado."
            Case -2
                Ds_Ack = "Parâmetro Inválido. "
            Case -8
                Ds_Ack = "Erro ao Criar ou Gravar no Arquivo iRetorno.TXT."
            Case -30
                Ds_Ack = "Função não compatível com a impressora."
            Case Else
        End Select

        ' St1, St2 and a listed error return code decide the result: if all are clear the function
        ' returns True, whatever iAck or iSt3 hold. Ds_Ack and Ds_St3 are shown only inside this branch.
        If iSt1 <> 0 Or iSt2 <> 0 Or Ds_Ack <> "" Then

            ' The Ack test runs only inside this branch. Its text also goes into Ds_St1,
            ' so any St1 message below replaces it.
            If iAck <> 6 Then
                ' Houve problema com a comunicação com a porta Com1 ou a impressora está desligada
                Ds_St1 = "PROBLEMAS AO ENVIAR COMANDO"
            End If


            'St1 - Tratamento de erros inesperados Funçao parcial Cancelada 
            If iSt1 >= 128 Then
                ' This is an ElseIf chain, so only the highest set bit of St1 gets a message.
                ' Example: iSt1 = 130 (128 + 2) shows the end-of-paper text and leaves iSt1 at 2,
                ' and the open-coupon bit is never reported.
                Ds_St1 = "FIM DE PAPEL TROCAR BUBINA"
                ' The subtraction changes iSt1 itself, so any code that reads it after this
                ' function sees the reduced value rather than the raw byte.
                iSt1 -= 128
            ElseIf (iSt1 >= 64) Then
                Ds_St1 = "O PAPEL ESTA TERMINANDO - VERIFICAR PAPEL"
                iSt1 -= 64
            ElseIf (iSt1 >= 32) Then
                Ds_St1 = "ERRO NO RELOGIO INTERNO DO ECF"
                iSt1 -= 32
            ElseIf (iSt1 >= 16) Then
                Ds_St1 = "IMPRESSORA EM ERROR - DESLIGUE E LIGUE O ECF"
                iSt1 -= 16
            ElseIf (iSt1 >= 8) Then
                Ds_St1 = "ERRO NO ENVIO DO COMANDO - FAVOR REPETIR A OPERAÇÃO"
                iSt1 -= 8
            ElseIf (iSt1 >= 4) Then
                Ds_St1 = "COMANDO INEXISTENTE"
                iSt1 -= 4
            ElseIf (iSt1 >= 2) Then
                Ds_St1 = "CUPOM FISCAL ABERTO - CANCELE OU TERMINE A VENDA"
                iSt1 -= 2
            ElseIf (iSt1 >= 1) Then
                Ds_St1 = "PARAMETRO INVALIDO"
                iSt1 -= 1
            End If

            '-'St2 - Tratamento de erros Esperados e Inesperado funçao não efetivada
            If iSt2 >= 128 Then
                ' St2 messages are written into Ds_St2, so when both bytes have bits set, the
                ' St1 text and the St2 text both reach the message box.
                Ds_St2 = "TIPO DE CMD INVALIDO - ABRIR CHAMADO"
                ' As with St1, only the highest set bit of St2 is decoded, and iSt2 is left
                ' holding the remaining lower bits.
                iSt2 -= 128

            ElseIf (iSt2 >= 64) Then
                Ds_St2 = "MEMORIA FISCAL CHEIA CHAMAR ASSITÊNCIA TECNICA"
                iSt2 -= 64

            ElseIf (iSt2 >= 32) Then
                Ds_St2 = "ERRO DE CMOS DO ECF CHAMAR ASSINTECIA TECNICA"
                iSt2 -= 32

            ElseIf (iSt2 >= 16) Then
                Ds_St2 = "ALIQUOTA NÃO PROGRAMADA"
                iSt2 -= 16

            ElseIf (iSt2 >= 8) Then
                Ds_St2 = "CAPACIDADE DE ALIQUOTA LOTADA "
                iSt2 -= 8

            ElseIf (iSt2 >= 4) Then
                Ds_St2 = "CANCELAMENTO NÃO PERMITIDO PELO ECF"
                iSt2 -= 4

            ElseIf (iSt2 >= 2) Then
                Ds_St2 = "CGC/IE NÃO PROGRAMADOS CHAMAR ASSITENCIA TECNICA"
                iSt2 -= 2

            ElseIf (iSt2 >= 1) Then
                Ds_St2 = "COMANDO NÃO EXECUTADO -  VERIFIQUE STATUS DA IMPRESSORA"
                iSt2 -= 1
            End If

            'St3 - Informações Adicionais
            Select Case iSt3
                ' St3 is one error code, not a set of bit flags, so it is matched exactly. Any
                ' value outside 1 to 104, including 0, leaves Ds_St3 empty.
                Case 1
                    Ds_St3 += "COMANDO INVÁLIDO"
                Case 2
                    Ds_St3 += "ERRO DESCONHECIDO"
                Case 3
                    Ds_St3 += "NÚMERO DE PARÂMETRO INVÁLIDO"
                Case 4
                    Ds_St3 += "TIPO DE PARÂMETRO INVÁLIDO"
                Case 5
                    Ds_St3 += "TODAS ALÍQUOTAS JÁ PROGRAMADAS"
                Case 6
                    Ds_St3 += "TOTALIZADOR NÃO FISCAL JÁ PROGRAMADO"
                Case 7
                    Ds_St3 += "CUPOM FISCAL ABERTO"
                Case 8
                    Ds_St3 += "CUPOM FISCAL FECHADO"
                Case 9
                    Ds_St3 += "ECF OCUPADO"
                Case 10
                    Ds_St3 += "IMPRESSORA EM ERRO"
                Case 11
                    Ds_St3 += "IMPRESSORA SEM PAPEL"
                Case 12
                    Ds_St3 += "IMPRESSORA COM CABEÇA LEVANTADA"
                Case 13
                    Ds_St3 += "IMPRESSORA OFF LINE"
                Case 14
                    Ds_St3 += "ALÍQUOTA NÃO PROGRAMADA"
                Case 15
                    Ds_St3 += "TERMINADOR DE STRING FALTANDO"
                Case 16
                    Ds_St3 += "ACRÉSCIMO OU DESCONTO MAIOR QUE O TOTAL DO CUPOM FISCAL"
                Case 17
                    Ds_St3 += "CUPOM FISCAL SEM ITEM VENDIDO"
                Case 18
                    Ds_St3 += "COMANDO NÃO EFETIVADO"
                Case 19
                    Ds_St3 += "SEM ESPAÇO PARA NOVAS FORMAS DE PAGAMENTO"
                Case 20
                    Ds_St3 += "FORMA DE PAGAMENTO NÃO PROGRAMADA"
                Case 21
                    Ds_St3 += "ÍNDICE MAIOR QUE NÚMERO DE FORMA DE PAGAMENTO"
                Case 22
                    Ds_St3 += "FORMAS DE PAGAMENTO ENCERRADAS"
                Case 23
                    Ds_St3 += "CUPOM NÃO TOTALIZADO"
                Case 24
                    Ds_St3 += "COMANDO MAIOR QUE 7Fh (127d)"
                Case 25
                    Ds_St3 += "CUPOM FISCAL ABERTO E SEM ÍTEM"
                Case 26
                    Ds_St3 += "CANCELAMENTO NÃO IMEDIATAMENTE APÓS"
                Case 27
                    Ds_St3 += "CANCELAMENTO JÁ EFETUADO"
                Case 28
                    Ds_St3 += "COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO OU JÁ EMITIDO"
                Case 29
                    Ds_St3 += "MEIO DE PAGAMENTO NÃO PERMITE TEF"
                Case 30
                    Ds_St3 += "SEM COMPROVANTE NÃO FISCAL ABERTO"
                Case 31
                    Ds_St3 += "COMPROVANTE DE CRÉDITO OU DÉBITO JÁ ABERTO"
                Case 32
                    Ds_St3 += "REIMPRESSÃO NÃO PERMITIDA"
                Case 33
                    Ds_St3 += "COMPROVANTE NÃO FISCAL JÁ ABERTO"
                Case 34
                    Ds_St3 += "TOTALIZADOR NÃO FISCAL NÃO PROGRAMADO"
                Case 35
                    Ds_St3 += "CUPOM NÃO FISCAL SEM ÍTEM VENDIDO"
                Case 36
                    Ds_St3 += "ACRÉSCIMO E DESCONTO MAIOR QUE TOTAL CNF"
                Case 37
                    Ds_St3 += "MEIO DE PAGAMENTO NÃO INDICADO"
                Case 38
                    Ds_St3 += "MEIO DE PAGAMENTO DIFERENTE DO TOTAL DO RECEBIMENTO"
                Case 39
                    Ds_St3 += "NÃO PERMITIDO MAIS DE UMA SANGRIA OU SUPRIMENTO"
                Case 40
                    Ds_St3 += "RELATÓRIO GERENCIAL JÁ PROGRAMADO"
                Case 41
                    Ds_St3 += "RELATÓRIO GERENCIAL NÃO PROGRAMADO"
                Case 42
                    Ds_St3 += "RELATÓRIO GERENCIAL NÃO PERMITIDO"
                Case 43
                    Ds_St3 += "MFD NÃO INICIALIZADA"
                Case 44
                    Ds_St3 += "MFD AUSENTE"
                Case 45
                    Ds_St3 += "MFD SEM NÚMERO DE SÉRIE"
                Case 46
                    Ds_St3 += "MFD JÁ INICIALIZADA"
                Case 47
                    Ds_St3 += "MFD LOTADA"
                Case 48
                    Ds_St3 += "CUPOM NÃO FISCAL ABERTO"
                Case 49
                    Ds_St3 += "MEMÓRIA FISCAL DESCONECTADA"
                Case 50
                    Ds_St3 += "MEMÓRIA FISCAL SEM NÚMERO DE SÉRIE DA MFD"
                Case 51
                    Ds_St3 += "MEMÓRIA FISCAL LOTADA"
                Case 52
                    Ds_St3 += "DATA INICIAL INVÁLIDA"
                Case 53
                    Ds_St3 += "DATA FINAL INVÁLIDA"
                Case 54
                    Ds_St3 += "CONTADOR DE REDUÇÃO Z INICIAL INVÁLIDO"
                Case 55
                    Ds_St3 += "CONTADOR DE REDUÇÃO Z FINAL INVÁLIDO"
                Case 56
                    Ds_St3 += "ERRO DE ALOCAÇÃO"
                Case 57
                    Ds_St3 += "DADOS DO RTC INCORRETOS"
                Case 58
                    Ds_St3 += "DATA ANTERIOR AO ÚLTIMO DOCUMENTO EMITIDO"
                Case 59
                    Ds_St3 += "FORA DE INTERVENÇÃO TÉCNICA"
                Case 60
                    Ds_St3 += "EM INTERVENÇÃO TÉCNICA"
                Case 61
                    Ds_St3 += "ERRO NA MEMÓRIA DE TRABALHO"
                Case 62
                    Ds_St3 += "JÁ HOUVE MOVIMENTO NO DIA"
                Case 63
                    Ds_St3 += "BLOQUEIO POR RZ"
                Case 64
                    Ds_St3 += "FORMA DE PAGAMENTO ABERTA"
                Case 65
                    Ds_St3 += "AGUARDANDO PRIMEIRO PROPRIETÁRIO"
                Case 66
                    Ds_St3 += "AGUARDANDO RZ"
                Case 67
                    Ds_St3 += "ECF OU LOJA IGUAL A ZERO"
                Case 68
                    Ds_St3 += "CUPOM ADICIONAL NÃO PERMITIDO"
                Case 69
                    Ds_St3 += "DESCONTO MAIOR QUE TOTAL VENDIDO EM ICMS"
                Case 70
                    Ds_St3 += "RECEBIMENTO NÃO FISCAL NULO NÃO PERMITIDO"
                Case 71
                    Ds_St3 += "ACRÉSCIMO OU DESCONTO MAIOR QUE TOTAL NÃO FISCAL"
                Case 72
                    Ds_St3 += "MEMÓRIA FISCAL LOTADA PARA NOVO CARTUCHO"
                Case 73
                    Ds_St3 += "ERRO DE GRAVAÇÃO NA MF"
                Case 74
                    Ds_St3 += "ERRO DE GRAVAÇÃO NA MFD"
                Case 75
                    Ds_St3 += "DADOS DO RTC ANTERIORES AO ÚLTIMO DOC ARMAZENADO"
                Case 76
                    Ds_St3 += "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR LEITURAS DA MFD"
                Case 77
                    Ds_St3 += "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR VERSAO DO SB"
                Case 78
                    Ds_St3 += "DESCRIÇÃO IGUAL A DEFAULT NÃO PERMITIDO"
                Case 79
                    Ds_St3 += "EXTRAPOLADO NÚMERO DE REPETIÇÕES PERMITIDAS"
                Case 80
                    Ds_St3 += "SEGUNDA VIA DO COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO"
                Case 81
                    Ds_St3 += "PARCELAMENTO FORA DA SEQUÊNCIA"
                Case 82
                    Ds_St3 += "COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
                Case 83
                    Ds_St3 += "TEXTO COM SEQUÊNCIA DE ESC INVÁLIDA"
                Case 84
                    Ds_St3 += "TEXTO COM SEQUÊNCIA DE ESC INCOMPLETA"
                Case 85
                    Ds_St3 += "VENDA COM VALOR NULO"
                Case 86
                    Ds_St3 += "ESTORNO DE VALOR NULO"
                Case 87
                    Ds_St3 += "FORMA DE PAGAMENTO DIFERENTE DO TOTAL DA SANGRIA"
                Case 88
                    Ds_St3 += "REDUÇÃO NÃO PERMITIDA EM INTERVENÇÃO TÉCNICA"
                Case 89
                    Ds_St3 += "AGUARDANDO RZ PARA ENTRADA EM INTERVENÇÃO TÉCNICA"
                Case 90
                    Ds_St3 += "FORMA DE PAGAMENTO COM VALOR NULO NÃO PERMITIDO"
                Case 91
                    Ds_St3 += "ACRÉSCIMO E DESCONTO MAIOR QUE VALOR DO ÍTEM"
                Case 92
                    Ds_St3 += "AUTENTICAÇÃO NÃO PERMITIDA"
                Case 93
                    Ds_St3 += "TIMEOUT NA VALIDAÇÃO"
                Case 94
                    Ds_St3 += "COMANDO NÃO EXECUTADO EM IMPRESSORA BILHETE DE PASSAGEM"
                Case 95
                    Ds_St3 += "COMANDO NÃO EXECUTADO EM IMPRESSORA DE CUPOM FISCAL"
                Case 96
                    Ds_St3 += "CUPOM NÃO FISCAL FECHADO"
                Case 97
                    Ds_St3 += "PARÂMETRO NÃO ASCII EM CAMPO ASCII"
                Case 98
                    Ds_St3 += "PARÂMETRO NÃO ASCII NUMÉRICO EM CAMPO ASCII NUMÉRICO"
                Case 99
                    Ds_St3 += "TIPO DE TRANSPORTE INVÁLIDO"
                Case 100
                    Ds_St3 += "DATA E HORA INVÁLIDA"
                Case 101
                    Ds_St3 += "SEM RELATÓRIO GERENCIAL OU COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
                Case 102
                    Ds_St3 += "NÚMERO DO TOTALIZADOR NÃO FISCAL INVÁLIDO"
                Case 103
                    Ds_St3 += "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO"
                Case 104
                    Ds_St3 += "ACRÉSCIMO OU DESCONTO EM SANGRIA OU SUPRIMENTO NÃO PERMITIDO"
            End Select

            ' The message lines run in a fixed order: return-code text, St3 text, St1 text, St2 text,
            ' then the name of the calling function. Empty parts still take up a line.
            MsgBox(Ds_Ack + vbNewLine + Ds_St3 + vbNewLine + Ds_St1 + vbNewLine + Ds_St2 +
                   vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)

            ' Only the St3 text goes on the main screen's product label. If St3 matched no case,
            ' the label is cleared to an empty string.
            frm_Principal.lbl_Produto.Text = Ds_St3
            ' False means St1, St2 or the return code reported a problem, and the cashier has
            ' already seen the message box.
            Return False
        Else
            ' Reached when St1 and St2 are both zero and the return code is not a listed error. No
            ' message is shown and the label is left as it was.
            Return True
        End If
    End Function

    '###################################################################
    'Funcao para Validar a ST1 Pela Resposta Binária da Impressora
    Public Sub Sweda_Verifica_ST(ByVal Ds_Funcao As String)
        ' Unlike Sweda_Verifica_iRetorno_Impressora, this routine shows a separate message box for
        ' each condition it finds. It returns nothing, so callers cannot tell from it whether the
        ' printer reported a problem.
        ECF_RetornoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

        ' Nothing is reported while St1 and St2 are both zero, even if iAck is not 6 or St3 is
        ' nonzero.
        If iSt1 <> 0 Or iSt2 <> 0 Then
            '-Variáveis de Retorno da Função de Verificação de Estado do ECF
            '-iAck Códigos Brutos
            '-6 = Ok
            '-15 = Erro no Envio do Comando
            '-21 = Comando Inválido
            '-24 = Comando Maior que 7Fh
            '-Demais Bytes = Matemática

            If iAck <> 6 Then
                ' Houve problema com a comunicação com a porta Com1 ou a impressora está desligada
                MsgBox("PROBLEMAS AO ENVIAR COMANDO" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
            End If


            'St1 - Tratamento de erros inesperados Funçao parcial Cancelada 
            If iSt1 >= 128 Then
                ' Only the highest set bit of St1 gets a box. Example: iSt1 = 6 (4 + 2) shows
                ' "COMANDO INEXISTENTE" and leaves iSt1 at 2 without reporting the open coupon.
                MsgBox("FIM DE PAPEL TROCAR BUBINA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                ' This changes iSt1 itself, so later readers see what is left after the highest
                ' bit is removed.
                iSt1 -= 128
            ElseIf (iSt1 >= 64) Then
                MsgBox("O PAPEL ESTA TERMINANDO - VERIFICAR PAPAL" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 64
            ElseIf (iSt1 >= 32) Then
                MsgBox("ERRO NO RELOGIO INTERNO DO ECF" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 32
            ElseIf (iSt1 >= 16) Then
                MsgBox("IMPRESSORA EM ERROR - DESLIGUE E LIGUE O ECF" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 16
            ElseIf (iSt1 >= 8) Then
                MsgBox("ERRO NO ENVIO DO COMANDO - FAVOR REPETIR A OPERAÇÃO" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 8
            ElseIf (iSt1 >= 4) Then
                MsgBox("COMANDO INEXISTENTE" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 4
            ElseIf (iSt1 >= 2) Then
                MsgBox("CUPOM FISCAL ABERTO - CANCELE OU TERMINE A VENDA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 2
            ElseIf (iSt1 >= 1) Then
                MsgBox("PARAMETRO INVALIDO" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 -= 1
            End If

            '-'St2 - Tratamento de erros Esperados e Inesperado funçao não efetivada
            If iSt2 >= 128 Then
                ' The St2 checks run after the St1 box, so the cashier can get up to three boxes:
                ' Ack, St1 and St2. Only the highest set bit of St2 is reported.
                MsgBox("TIPO DE CMD INVALIDO - ABRIR CHAMADO" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 128
                ' The sub ends right after the St2 message. Nothing else is checked once an St2
                ' bit has been reported.
                Exit Sub
            ElseIf (iSt2 >= 64) Then
                MsgBox("MEMORIA FISCAL CHEIA CHAMAR ASSITÊNCIA TECNICA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 64
                Exit Sub
            ElseIf (iSt2 >= 32) Then
                MsgBox("ERRO DE CMOS DO ECF CHAMAR ASSINTECIA TECNICA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 32
                Exit Sub
            ElseIf (iSt2 >= 16) Then
                MsgBox("ALIQUOTA NÃO PROGRAMADA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 16
                Exit Sub
            ElseIf (iSt2 >= 8) Then
                MsgBox("CAPACIDADE DE ALIQUOTA LOTADA " + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 8
                Exit Sub
            ElseIf (iSt2 >= 4) Then
                MsgBox("CANCELAMENTO NÃO PERMITIDO PELO ECF" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 4
                Exit Sub
            ElseIf (iSt2 >= 2) Then
                MsgBox("CGC/IE NÃO PROGRAMADOS CHAMAR ASSITENCIA TECNICA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 2
                Exit Sub
            ElseIf (iSt2 >= 1) Then
                MsgBox("COMANDO NÃO EXECULTADO -  VERIFIQUE STATUS DA IMPRESSORA" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 -= 1
            End If
        End If
    End Sub

    '###################################################################################################
    'Funçao que Verifica qual Flage Fiscal Disponivel Impressora
    Public Sub Sweda_Verifica_Flags(ByVal Ds_Funcao As String)

        ' Exceptions from the native call, such as a missing DLL or entry point, are passed to
        ' Trata_Erros with this method's name instead of reaching the caller.
        Try
            ' This starts at 0. If the driver does not write the flags, every test below fails and
            ' no message appears.
            Dim iFlagFiscal As Integer
            ' This overwrites iRetorno. Calling this sub between a printer command and
            ' Sweda_Verifica_iRetorno_Impressora changes which return code that function
            ' classifies.
            iRetorno = ECF_FlagsFiscais(iFlagFiscal)

            ' Each flag is tested with its own If, not ElseIf, so every matching flag gets its own
            ' box, from highest to lowest. Example: 41 (32 + 8 + 1) shows the cancel-allowed,
            ' Z-done and coupon-open messages in that order.
            If iFlagFiscal >= 128 Then
                MsgBox("Memória Fiscal Lotada" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                ' Subtracting the flag once it has been reported lets the next, smaller test see
                ' only the lower flags.
                iFlagFiscal -= 128
            End If

            ' Every message here uses the Critical style, including flags that describe a normal
            ' state such as cancellation being allowed.
            If iFlagFiscal >= 32 Then
                MsgBox("Permite o Cancelamento do Cupom" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 32
            End If

            If iFlagFiscal >= 8 Then
                MsgBox("Já houve Redução 'Z' no dia" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 8
            End If

            If iFlagFiscal >= 4 Then
                MsgBox("Horário de Verão Selecionado" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 4
            End If

            If iFlagFiscal >= 2 Then
                MsgBox("Fechamento de Formas de Pagamento Iniciado" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 2
            End If

            If iFlagFiscal >= 1 Then
                MsgBox("Cupom Fiscal Aberto" + vbNewLine + "Função: " + Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 1
            End If

        Catch ex As Exception
            ' The error text is the exception message plus this method's name. The other two
            ' arguments are always an empty string and Nothing here.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the fiscal flags report that a Z reduction has already been done, and
    ''' shows a message when that happens. Returns False otherwise or when reading the flags fails.
    ''' </summary>
    Public Function Sweda_Verifica_ReducaoZ() As Boolean
        Try
            Dim iFlagFiscal As Integer
            ' This overwrites iRetorno, just as Sweda_Verifica_Flags does. The driver's return
            ' code is not checked before the flag value is used.
            iRetorno = ECF_FlagsFiscais(iFlagFiscal)

            ' Only the Z-reduction bit (8) of the flag value is tested.
            If (iFlagFiscal And 8) <> 0 Then
                ' The message box appears every time the check finds the flag, so callers that
                ' test repeatedly will show it repeatedly.
                MsgBox("Já houve Redução 'Z'.", MsgBoxStyle.Critical, My.Application.Info.Title)
                iFlagFiscal -= 8
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
        ' Reached only after an exception has been passed to Trata_Erros, so a failed read counts
        ' as no Z reduction yet.
        Return False
    End Function

End Module
