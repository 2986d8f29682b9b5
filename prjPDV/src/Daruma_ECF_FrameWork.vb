' Declares the native entry points of DarumaFrameWork.dll that drive the fiscal printer, grouped
' by the module's own headings: generic receipt calls, RG, CCD, MF, CNF, specific operations,
' configuration, return methods, DUAL and miscellaneous. Every library binding returns an Integer
' status code. DarumaFramework_Mostrar_Retorno_ECF maps that code to a Boolean, so a caller can
' pass each code to it and go on only on True. For any code other than 1, it asks the library to
' describe the code and the last command's warning and error, shows them in a message box and
' copies the error text to the main form.
Imports Pririro.Fiscal
Imports prj_PDV.Fiscal_TESTE

Module Daruma_ECF_FrameWork
    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the given milliseconds; on the UI thread the forms
    ''' stop responding for that whole time.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' FindWindowA finds a top-level window by class name and/or title and returns 0 when no window
    ''' matches.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    'Método Genérico
    Declare Function iCFAbrir_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal CPF As String, ByVal Nome As String, ByVal Endereco As String) As Integer
    Declare Function iCFAbrirPadrao_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    ''' <summary>
    ''' Every quantity, price and discount value crosses as text rather than as a number, so the
    ''' caller formats each one before the call.
    ''' </summary>
    Declare Function iCFVender_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal Aliq As String, ByVal Qtd As String, ByVal PrecoUn As String, ByVal TipoDescAcresc As String, ByVal VlrDescAcresc As String, ByVal CodItem As String, ByVal Un As String, ByVal DescricaoItem As String) As Integer
    Declare Function iCFLancarAcrescimoItem_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNumItem As String, ByVal pszTipoDescAcresc As String, ByVal pszValorDescAcresc As String) As Integer
    Declare Function iCFLancarDescontoItem_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNumItem As String, ByVal pszTipoDescAcresc As String, ByVal pszValorDescAcresc As String) As Integer
    Declare Function iCFCancelarItem_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal NumItem As String) As Integer
    Declare Function iCFCancelarDescontoItem_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNumItem As String) As Integer
    Declare Function iCFCancelarAcrescimoItem_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNumItem As String) As Integer
    Declare Function iCFTotalizarCupom_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal TipoDescAcresc As String, ByVal VlrDescAcresc As String) As Integer
    Declare Function iCFEfetuarPagamento_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszFormaPgto As String, ByVal pszValor As String, ByVal pszInfoAdicional As String) As Integer
    Declare Function iCFEncerrar_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszCupomAdicional As String, ByVal pszMensagem As String) As Integer
    Declare Function iCFCancelar_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    ''' <summary>
    ''' The subtotal comes back through the string argument rather than the Integer result, so the
    ''' caller must pass a buffer that already has room for it, as the Space(200) calls below do for
    ''' message text.
    ''' </summary>
    Declare Function rCFSubTotal_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszValor As String) As Integer
    ''' <summary>
    ''' cStatusCF receives the status as text, and the ByRef piStatusCF receives it as a number from
    ''' the same call.
    ''' </summary>
    Declare Function rCFVerificarStatus_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal cStatusCF As String, ByRef piStatusCF As Integer) As Integer
    Declare Function rRGVerificarStatus_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal cStatusRG As String) As Integer
    Declare Function rGerarEspelhoMFD_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszTipo As String, ByVal pszInicial As String, ByVal pszFinal As String) As Integer
    Declare Function rGerarMapaResumo_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function rGerarRelatorio_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszRelatorio As String, ByVal pszTipo As String, ByVal pszInicial As String, ByVal pszFinal As String) As Integer
    Declare Function rEfetuarDownloadMF_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNomeArquivo As String) As Integer
    Declare Function rEfetuarDownloadMFD_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNomeArquivo As String) As Integer
    Declare Function iImprimirCodigoBarras_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszTipo As String, ByVal pszLargura As String, ByVal pszAltura As String, ByVal pszImprTexto As String, ByVal pszCodigo As String, ByVal pszOrientacao As String, ByVal pszTextoLivre As String) As Integer
    'RG
    Declare Function iRGAbrir_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNomeRG As String) As Integer
    Declare Function iRGImprimirTexto_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal psztexto As String) As Integer
    Declare Function iRGFechar_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    'CCD
    Declare Function iCCDAbrir_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszFormaPgto As String, ByVal pszParcelas As String, ByVal pszDocOrigem As String, ByVal pszValor As String, ByVal pszCPF As String, ByVal pszNome As String, ByVal pszEndereco As String) As Integer
    Declare Function iCCDImprimirTexto_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal psztexto As String) As Integer
    Declare Function iCCDFechar_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer

    'MF
    Declare Function iMFLerSerial_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszInicial As String, ByVal pszFinal As String) As Integer
    Declare Function iMFLer_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszInicial As String, ByVal pszFinal As String) As Integer
    'CNF
    Declare Function iCNFAbrirPadrao_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function iCNFReceberSemDesc_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszIndice As String, ByVal pszValor As String) As Integer
    Declare Function iCNFTotalizarComprovantePadrao_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function iCNFEfetuarPagamento_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszFormaPgto As String, ByVal pszValor As String, ByVal pszInfoAdicional As String) As Integer
    Declare Function iCNFEncerrarPadrao_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function iCNFCancelar_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer

    'Métodos Específicos
    Declare Function iLeituraX_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function iSangria_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszValor As String, ByVal pszMensagem As String) As Integer
    Declare Function iSuprimento_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszValor As String, ByVal pszMensagem As String) As Integer
    Declare Function iReducaoZ_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal Inicial As String, ByVal Final As String) As Integer

    'Configuração ECF
    Declare Function confCadastrarPadrao_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszCadastrar As String, ByVal pszValor As String) As Integer
    Declare Function confCadastrar_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszCadastrar As String, ByVal pszValor As String, ByVal pszSeparador As String) As Integer
    Declare Function iRelatorioConfiguracao_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function rLerCNF_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszNaoFiscais As String) As Integer
    Declare Function rLerRG_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszRelatorios As String) As Integer

    'Métodos de Retorno
    Declare Function regAlterarValor_Daruma Lib "DarumaFrameWork.dll" (ByVal pszChave As String, ByVal pszValor As String) As Integer
    Declare Function rLerDecimais_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszDecimalQtde As String, ByVal pszDecimalValor As String, ByRef piDecimalQtde As Long, ByRef piDecimalValor As Long) As Integer
    Declare Function rDataHoraImpressora_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszData As String, ByVal pszHora As String) As Integer
    Declare Function rVerificarImpressoraLigada_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function rVerificarReducaoZ_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal zPendente As String) As Integer
    Declare Function rRetornarInformacao_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszIndice As String, ByVal pszRetornar As String) As Integer
    Declare Function rRetornarDadosReducaoZ_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszDados As String) As Integer
    Declare Function eRetornarAvisoErroUltimoCMD_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal Str_Msg_NumAviso As String, ByVal Str_Msg_NumErro As String) As Integer

    'DUAL
    Declare Function rStatusImpressora_DUAL_DarumaFramework Lib "DarumaFrameWork.dll" () As Integer
    Declare Function eAcionarGuilhotina_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal sTipoCorte As String) As Integer

    'Métodos Diversos
    Declare Function eAbrirGaveta_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    ''' <summary>
    ''' Writes a readable description of iErro into sMsg_Erro; the function below depends on this to
    ''' turn a bare code into text.
    ''' </summary>
    Declare Function eInterpretarRetorno_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal iErro As Integer, ByVal sMsg_Erro As String) As Integer

    ''' <summary>
    ''' Returns True only when Retorno is 1; for example, 1 gives True with nothing shown, while 0
    ''' or -1 shows the library's explanation and gives False.
    ''' </summary>
    Public Function DarumaFramework_Mostrar_Retorno_ECF(Retorno As Integer) As Boolean
        Dim Produto As String = ""
        Dim msg1 As String = Nothing
        Dim msg2 As String = Nothing
        Dim msg3 As String = Nothing

        Try
            ' Any value other than exactly 1, including 0 and negative codes, takes the error
            ' path.
            If Retorno <> 1 Then
                msg2 = Space(200)
                msg3 = Space(200)
                ' The three buffers get 200 characters before the calls because the library writes
                ' its text into them. The results are not trimmed, so any unused padding stays in
                ' the message box and the label.
                msg1 = Space(200)
                ' iRetorno is overwritten by both lookup calls and never checked. If a lookup
                ' fails, its buffer still shows blanks.
                iRetorno = eInterpretarRetorno_ECF_Daruma(Retorno, msg2)
                ' Argument order decides the labels: the first buffer gets the warning text (msg1)
                ' and the second gets the error text (msg3). Swapping them would put each text
                ' under the wrong heading in the message box.
                iRetorno = eRetornarAvisoErroUltimoCMD_ECF_Daruma(msg1, msg3)
                Produto = msg3

                ' The Critical style box is modal, so the sale flow waits until the operator
                ' dismisses it.
                MsgBox("Retorno do Método:  " + msg2 + vbNewLine + vbNewLine + "Mensagem de Erro:  " + msg3 + vbNewLine + vbNewLine + "Mensagem de Aviso:  " + msg1, MsgBoxStyle.Critical, My.Application.Info.Title)
                ' The error text replaces whatever the main form's product label showed, so the
                ' operator still sees the failure after the box closes.
                frm_Principal.lbl_Produto.Text = Produto
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' After the error is logged, control leaves the Catch and reaches End Function without
            ' a Return, so the function yields the Boolean default False and the caller sees a
            ' failure.
            Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function


End Module
