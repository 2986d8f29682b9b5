' Lets the operator export a range of the printer's records, chosen either by COO number or by
' date, to a text file in the PafEcf folder beside the executable, and then signs and opens that
' file. btn_Confirmar_Click validates the two boxes and builds a unique file name. It then
' branches on Variaveis.Codigo_Modelo_Impressora to the matching printer library, and each branch
' must write or move its output into PafEcf under that name. The FiscNet-style case gets text back
' instead of a file, so LerEspelhoMFDFiscNet writes that text and rewraps it, via
' RemoverCaracteresEspeciais, into 48-column lines. X_Cupom and X_Data switch what txt_Inicial and
' txt_Final mean, and the focus, key and validating handlers all read those same check states.
Imports System.IO

Public Class frm_Espelho_MFD

    ''' <summary>
    ''' Routes every key press on the form through Enter_Tab; any exception is reported through
    ''' Trata_Erros with the handler's name rather than raised.
    ''' </summary>
    Private Sub frm_Espelho_MFD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Espelho_MFD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Writes the raw text to the target file, reads it back line by line, cleans and rewraps each
    ''' line to at most 48 characters, then overwrites the same file with the result. Any exception
    ''' is swallowed after closing the writer, so the file can be left holding the raw text and the
    ''' caller still goes on to sign whatever exists.
    ''' </summary>
    Private Sub LerEspelhoMFDFiscNet(ByVal Ds_Espelho As String, ByVal Ds_Nome_Arquivo As String)
        Dim ArquivoSaida As StreamWriter = Nothing
        Dim ConteudoArquivo As String = ""
        ' Column counter that starts at 1 and reaches 49 once 48 characters have been appended,
        ' which is the wrap point.
        Dim iCont As Long = 1
        Dim RetornoImpFinal As String = ""

        Try
            ' Round-tripping through the file lets File.ReadAllLines split the text on CR, LF or
            ' CRLF. ASCII encoding turns each non-ASCII character into '?'.
            ArquivoSaida = New StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\" & Ds_Nome_Arquivo, False, System.Text.Encoding.ASCII)
            ArquivoSaida.Write(Ds_Espelho)
            ArquivoSaida.Close()

            ' Each line is processed on its own, so the line breaks from the printer text are kept
            ' and only over-long lines get extra breaks.
            For Each linha As String In File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\" & Ds_Nome_Arquivo)
                ' Asterisks become zeros first. Then every character outside the whitelist
                ' (letters, digits, whitespace and - / # £ ( ) ? : . % , $ =) is dropped, and
                ' finally the fixed sequences in RemoverCaracteresEspeciais are removed. Example:
                ' "A*B!" becomes "A0B!" and then "A0B".
                linha = RemoverCaracteresEspeciais(System.Text.RegularExpressions.Regex.Replace(linha.Replace("*", "0"), "[^A-Za-z0-9\-/#\s\£\(\)\?\:\-\.\%\,\$\=]", ""))

                RetornoImpFinal = Replace(linha.ToString, Chr(10), vbNewLine)

                ' Reset for each line so every source line starts a fresh 48-character count.
                iCont = 1
                For j As Integer = 1 To Len(RetornoImpFinal)
                    ' Characters are appended one by one with Mid, which is 1-based, so j runs
                    ' from 1 to the length.
                    ConteudoArquivo = ConteudoArquivo & Mid(RetornoImpFinal, j, 1)
                    iCont += 1
                    ' Example: a 100-character line gives 48 characters, a break, 48 more, a
                    ' break, then 4. A line of exactly 48 characters ends with two breaks, leaving
                    ' an empty line after it.
                    If iCont = 49 Then
                        ConteudoArquivo = ConteudoArquivo & vbNewLine
                        iCont = 1
                    End If
                Next
                ' Ends each source line, so empty input lines stay as empty output lines.
                ConteudoArquivo = ConteudoArquivo & vbNewLine
            Next
            ' A new writer replaces the file written above with the wrapped text; the first writer
            ' is already closed, so the file is free to reopen.
            ArquivoSaida = New StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\" & Ds_Nome_Arquivo, False, System.Text.Encoding.ASCII)
            ArquivoSaida.Write(ConteudoArquivo)
            ArquivoSaida.Close()

        Catch ex As Exception
            If ArquivoSaida IsNot Nothing Then
                ArquivoSaida.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Validates the range, chooses the file name, runs the printer-specific export for the active
    ''' mode, then signs and opens the result. Each branch must leave its output at PafEcf plus
    ''' NomeAquivoEspelho, or change that name to match, because the final File.Exists check on that
    ''' path decides whether signing and the success message happen at all.
    ''' </summary>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try

            '=========> Verificando se existe algo preenchido no Campo Filtro
            If X_Data.Checked Then
                If Not IsDate(txt_Inicial.Text) Then
                    MsgBox("A Data Inicial deve é Obrigatório.")
                    Exit Sub
                End If
                If Not IsDate(txt_Final.Text) Then
                    MsgBox("A Data Final deve é Obrigatório.")
                    Exit Sub
                End If
                If CType(txt_Final.Text, Date) < CType(txt_Inicial.Text, Date) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "A Data Final não pode ser Maior que a Data Inicial.")
                    Exit Sub
                End If
            End If

            ' COO mode: both boxes must be numeric. They are compared as Double, so "0012" and
            ' "12" count as equal.
            If X_Cupom.Checked Then
                If Not IsNumeric(txt_Inicial.Text) Then
                    MsgBox("A Número do COO Inicial deve é Obrigatório.")
                    Exit Sub
                End If
                If Not IsNumeric(txt_Final.Text) Then
                    MsgBox("A Número do COO Final deve é Obrigatório.")
                    Exit Sub
                End If
                If CDbl(txt_Final.Text) < CDbl(txt_Inicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "O Número do COO Final não pode ser Menor que o COO Inicial.")
                    Exit Sub
                End If
            End If

            'Salva Espelho para Interpretação do FISCO
            Dim NomeAquivoEspelho As String = ("EMFD" & Variaveis.Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMddHHmmss") & ".txt")
            ' A leftover file with the same name is deleted so each export starts from an empty
            ' target path.
            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho) Then
                File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
            End If

            ' DoEvents lets the status label repaint before the blocking printer calls.
            Loading_Inicia()
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Arquivo Espelho MFD."
            Application.DoEvents()
            ' COO branch: bounds are formatted to six digits, so 45 becomes "000045". The download
            ' calls with a selector string pass "2" here, where the date branch passes "1".
            If X_Cupom.Checked Then
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro
                        ' Two steps: the range is downloaded into Download.MFD, and that file is
                        ' then converted into the text file at the target path.
                        Variaveis.iRetorno = Pririro_FI_DownloadMFD("Download.MFD", "2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"), "1")
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("Pririro_FI_DownloadMFD", False)
                        End If
                        Variaveis.iRetorno = Pririro_FI_FormatoDadosMFD("Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "0", "2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"), "1")
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("VerificaRetornoFuncaoImpressoraMFD", False)
                        End If
                    Case ModeloImpressora.Daruma
                        Variaveis.iRetorno = Daruma_ECF_FrameWork.rGerarEspelhoMFD_ECF_Daruma("2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"))
                        ' A return other than 1 aborts the click only when
                        ' DarumaFramework_Mostrar_Retorno_ECF returns False; otherwise the move
                        ' below still runs.
                        If Variaveis.iRetorno <> 1 Then
                            If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                Loading_Fim()
                                Exit Sub
                            End If
                        End If
                        ' If Espelho_MFD.txt exists beside the executable afterwards, it is moved
                        ' into PafEcf under the generated name.
                        If File.Exists(My.Application.Info.DirectoryPath & "\Espelho_MFD.txt") Then
                            File.Move(My.Application.Info.DirectoryPath & "\Espelho_MFD.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Urano, _
                         8
                        ' Command-style interface using the handle in Variaveis.iRetorno_FiscNet.
                        ' It sets a 120 timeout, clears parameters, adds the COO bounds as named
                        ' parameters with type code 5, and then runs EmiteLeituraFitaDetalhe.
                        DLLG2_DefineTimeout(Variaveis.iRetorno_FiscNet, 120)
                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "COOFinal", txt_Final.Text, 5)
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "COOInicial", txt_Inicial.Text, 5)
                        DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EmiteLeituraFitaDetalhe")
                        ' A failed command closes the loading indicator and resets the label
                        ' before leaving; a failed read below does the same.
                        If Not FiscNet_Verifica_iRetorno_Impressora("Espelho MFD - DLLG2_ExecutaComando: EmiteLeituraFitaDetalhe", True) Then
                            Loading_Fim()
                            frm_Principal.lbl_Produto.Text = "Pronto."
                            Exit Sub
                        End If
                        Dim Retornos As String = ""
                        ' The printed text left in Retornos goes to LerEspelhoMFDFiscNet, which
                        ' creates the target file itself because this case yields text, not a
                        ' file.
                        If Not FiscNet_Obtem_Retornos(Retornos, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then
                            Loading_Fim()
                            frm_Principal.lbl_Produto.Text = "Pronto."
                            Exit Sub
                        Else
                            LerEspelhoMFDFiscNet(Retornos, NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Epson
                        ' The output path is given without an extension. The name is then changed
                        ' to end in _ESP.txt, so the final existence check, signing and opening
                        ' use that file.
                        Variaveis.iRetorno = EPSON_Obter_Dados_MF_MFD(Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"),
                                                                      2, 31, 0, 0,
                                                                      My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho.Replace(".txt", ""))
                        ' A non-OK status is only reported through the check routine; the rename
                        ' below runs regardless.
                        If Variaveis.iRetorno <> Epson_RETORNO_STATUS.EpsonOK Then
                            Epson_Verifica_iRetorno_Impressora("EPSON_Obter_Dados_MF_MFD")
                        End If
                        NomeAquivoEspelho = NomeAquivoEspelho.Replace(".txt", "_ESP.txt")
                    Case ModeloImpressora.ElginX5
                        ' Download to Download.MFD, then conversion to the target path. Either
                        ' failure aborts only if Elgin_Verifica_iRetorno_Impressora returns False,
                        ' with the same cleanup both times.
                        Variaveis.iRetorno = Elgin_DownloadMFD("Download.MFD", "2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"), "1")
                        If Variaveis.iRetorno <> 1 Then
                            If Not Elgin_Verifica_iRetorno_Impressora("Espelho MFD - Elgin_DownloadMFD") Then Loading_Fim() : frm_Principal.lbl_Produto.Text = "Pronto." : Exit Sub
                        End If
                        Variaveis.iRetorno = Elgin_FormatoDadosMFD("Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "2", "", "", "", "")
                        If Variaveis.iRetorno <> 1 Then
                            If Not Elgin_Verifica_iRetorno_Impressora("Espelho MFD - Elgin_DownloadMFD") Then
                                Loading_Fim()
                                frm_Principal.lbl_Produto.Text = "Pronto."
                                Exit Sub
                            End If
                        End If
                        ' If the output shows up at the root of C: instead, it is moved into
                        ' PafEcf under the same name.
                        If File.Exists("C:\" & NomeAquivoEspelho) Then
                            File.Move("C:\" & NomeAquivoEspelho, My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Sweda
                        ' Raw data is downloaded next to the target under the same name with .MFD,
                        ' then converted into the .txt. The check results are not tested, so both
                        ' steps always run.
                        Variaveis.iRetorno = ECF_DownloadMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(NomeAquivoEspelho, ".txt", ".MFD"), "2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"), "1")
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("ECF_DownloadMFD")
                        End If
                        Variaveis.iRetorno = ECF_FormatoDadosMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(NomeAquivoEspelho, ".txt", ".MFD"), My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "0", "2", Format(CDbl(txt_Inicial.Text), "000000"), Format(CDbl(txt_Final.Text), "000000"), "1")
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("ECF_DownloadMFD")
                        End If
                        If File.Exists("C:\" & NomeAquivoEspelho) Then
                            File.Move("C:\" & NomeAquivoEspelho, My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.PririroUsb
                        ' A single call writes the file directly. It gets the typed text
                        ' unformatted, "C" where the date branch passes "D", and both keys from
                        ' Variaveis.
                        Variaveis.iRetorno = Pririro_FI_EspelhoMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, txt_Inicial.Text, txt_Final.Text,
                                                                    "C", "0", Variaveis.Ds_Chave_Publica, Variaveis.Ds_Chave_Privada)
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("Pririro_FI_EspelhoMFD", False)
                        End If
                End Select
            End If

            If X_Data.Checked Then
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro
                        ' Dates are passed as CStr(CDate(text)) with slashes removed, so the
                        ' digits follow the current culture's short date format, giving eight
                        ' digits under dd/MM/yyyy. The ElginX5 and Sweda cases below do the same.
                        Variaveis.iRetorno = Pririro_FI_DownloadMFD("Download.MFD", "1", Replace(CStr(CDate(txt_Inicial.Text)), "/", ""), Replace(CStr(CDate(txt_Final.Text)), "/", ""), "1")
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("Pririro_FI_DownloadMFD", False)
                        End If
                        Variaveis.iRetorno = Pririro_FI_FormatoDadosMFD("Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "0", "1", Replace(CStr(CDate(txt_Inicial.Text)), "/", ""), Replace(CStr(CDate(txt_Final.Text)), "/", ""), "1")
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("VerificaRetornoFuncaoImpressoraMFD", False)
                        End If
                    Case ModeloImpressora.Daruma
                        Dim DataIni As String = Format(CDate(txt_Inicial.Text), "dd/MM/yy")
                        Dim DataFin As String = Format(CDate(txt_Final.Text), "dd/MM/yy")
                        ' Dates go as ddMMyy, six digits, with "1" as the selector; the abort and
                        ' move rules match the COO case.
                        Variaveis.iRetorno = Daruma_ECF_FrameWork.rGerarEspelhoMFD_ECF_Daruma("1", Replace(Format(CDate(txt_Inicial.Text), "dd/MM/yy"), "/", ""), Replace(Format(CDate(txt_Final.Text), "dd/MM/yy"), "/", ""))

                        If Variaveis.iRetorno <> 1 Then
                            If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then
                                Loading_Fim()
                                Exit Sub
                            End If
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\Espelho_MFD.txt") Then
                            File.Move(My.Application.Info.DirectoryPath & "\Espelho_MFD.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Urano, _
                         8
                        DLLG2_DefineTimeout(Variaveis.iRetorno_FiscNet, 120)
                        FiscNet_Limpa_Parametros()
                        ' Bounds are passed as typed, named DataInicial and DataFinal with type
                        ' code 2, in place of the COO parameters with code 5.
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "DataInicial", txt_Inicial.Text, 2)
                        DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "DataFinal", txt_Final.Text, 2)
                        DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EmiteLeituraFitaDetalhe")
                        If Not FiscNet_Verifica_iRetorno_Impressora("Espelho MFD - DLLG2_ExecutaComando: EmiteLeituraFitaDetalhe", True) Then
                            Loading_Fim()
                            frm_Principal.lbl_Produto.Text = "Pronto."
                            Exit Sub
                        End If
                        Dim Retornos As String = ""
                        If Not FiscNet_Obtem_Retornos(Retornos, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then
                            Loading_Fim()
                            frm_Principal.lbl_Produto.Text = "Pronto."
                            Exit Sub
                        Else
                            LerEspelhoMFDFiscNet(Retornos, NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Epson
                        ' Dates are passed as typed with slashes removed, with 0 and 255 where the
                        ' COO case uses 2 and 31; the _ESP.txt renaming follows the COO case.
                        Variaveis.iRetorno = EPSON_Obter_Dados_MF_MFD(Replace(txt_Inicial.Text, "/", ""), Replace(txt_Final.Text, "/", ""),
                                                                      0, 255, 0, 0,
                                                                      My.Application.Info.DirectoryPath & "\PAFECF\" & Replace(NomeAquivoEspelho, ".txt", ""))
                        If Variaveis.iRetorno <> Epson_RETORNO_STATUS.EpsonOK Then
                            Epson_Verifica_iRetorno_Impressora("EPSON_Obter_Dados_MF_MFD")
                        End If
                        NomeAquivoEspelho = NomeAquivoEspelho.Replace(".txt", "_ESP.txt")
                    Case ModeloImpressora.ElginX5
                        ' Same two-step download and conversion as the COO case, but with "1" as
                        ' the selector and an empty last argument.
                        Variaveis.iRetorno = Elgin_DownloadMFD("Download.MFD", "1", Replace(CStr(CDate(txt_Inicial.Text)), "/", ""), Replace(CStr(CDate(txt_Final.Text)), "/", ""), "")
                        If Variaveis.iRetorno <> 1 Then
                            If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Sangria") Then Loading_Fim() : frm_Principal.lbl_Produto.Text = "Pronto." : Exit Sub
                        End If
                        Variaveis.iRetorno = Elgin_FormatoDadosMFD("Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "2", "", "", "", "")
                        If Variaveis.iRetorno <> 1 Then
                            If Not Elgin_Verifica_iRetorno_Impressora("Suprimento/Sangria - Elgin_Sangria") Then Loading_Fim() : frm_Principal.lbl_Produto.Text = "Pronto." : Exit Sub
                        End If
                        If File.Exists("C:\" & NomeAquivoEspelho) Then
                            File.Move("C:\" & NomeAquivoEspelho, My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.Sweda
                        ' Same as the COO case, with "1" as the selector and culture-formatted
                        ' dates.
                        Variaveis.iRetorno = ECF_DownloadMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(NomeAquivoEspelho, ".txt", ".MFD"), "1", Replace(CStr(CDate(txt_Inicial.Text)), "/", ""), Replace(CStr(CDate(txt_Final.Text)), "/", ""), "1")
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("ECF_DownloadMFD")
                        End If
                        Variaveis.iRetorno = ECF_FormatoDadosMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(NomeAquivoEspelho, ".txt", ".MFD"), My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, "0", "1", Replace(CStr(CDate(txt_Inicial.Text)), "/", ""), Replace(CStr(CDate(txt_Final.Text)), "/", ""), "1")
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("ECF_DownloadMFD")
                        End If
                        If File.Exists("C:\" & NomeAquivoEspelho) Then
                            File.Move("C:\" & NomeAquivoEspelho, My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
                        End If
                    Case ModeloImpressora.PririroUsb
                        '==========> Gera o Arquivo do Espelho da MFD 
                        Variaveis.iRetorno = Pririro_FI_EspelhoMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, txt_Inicial.Text, txt_Final.Text,
                                                                    "D", "0", Variaveis.Ds_Chave_Publica, Variaveis.Ds_Chave_Privada)
                        If Not Variaveis.iRetorno = 1 Or Variaveis.iRetorno = -27 Then
                            Pririro_Verifica_iRetorno_Impressora("Pririro_FI_EspelhoMFD", False)
                        End If
                End Select
            End If

            Loading_Fim()

            ' Nothing is signed or reported unless the branch left a file at this path. An export
            ' that produced no file simply ends with the label set to Pronto.
            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho) Then
                frm_Principal.lbl_Produto.Text = "Aguarde... Assinando Documento EAD."
                Application.DoEvents()
                ' A 256-space buffer is passed to generateEAD for the signature. A return of 0
                ' shows a failure notice, yet the success message and opening still follow.
                Dim Ds_Assinatura_EAD As String = Space(256)
                Variaveis.iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, Variaveis.Ds_Chave_Publica, Variaveis.Ds_Chave_Privada, Ds_Assinatura_EAD, 1)
                If Variaveis.iRetorno = 0 Then
                    MsgBox("Assinatura EAD do Arquivo [" & NomeAquivoEspelho & "] Falhou!", MsgBoxStyle.Information, "Atenção")
                End If
                MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbNewLine & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho, MsgBoxStyle.Information, My.Application.Info.Title)
                ' Opens the file with whatever program the shell associates with its extension.
                Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" & NomeAquivoEspelho)
            End If

            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch ex As Pririro.PririroException

            ' PririroException is reported without resetting the status label, while all other
            ' exceptions reset it first. Neither handler calls Loading_Fim.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        Catch ex As Exception
            frm_Principal.lbl_Produto.Text = "Pronto."
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Removes every occurrence of each listed sequence, in list order. The list includes sequences
    ''' starting with Chr(27) and the bare pairs E0 and E1, so those letters are also removed from
    ''' ordinary text: "E1234" becomes "234".
    ''' </summary>
    Private Function RemoverCaracteresEspeciais(ByVal texto As String) As String

        Dim lstIgnorar = New List(Of String)(New String() {"\a", "\b", "\f", "\n", "\r", "\t", "\v", "\'", "\\", "??=", "??(", "??/", "??)", "??'", "??!", "??-", _
                                                     Chr(27) & "E1", Chr(27) & Chr(33) & Chr(2), Chr(27) & "E0", Chr(27) & Chr(33) & Chr(40), "E0", "E1"})
        ' The lambda reassigns the captured parameter, so each Replace works on the previous
        ' result. Order matters because a whole ESC sequence is removed before the bare E0/E1
        ' entries are tried.
        lstIgnorar.ForEach(Sub(x) texto = texto.Replace(x, ""))
        Return texto
    End Function

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Disposing the form closes it without running any export.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' The prompt shown through ComFocus follows the active mode.
    ''' </summary>
    Private Sub txt_Inicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Inicial.GotFocus
        If X_Cupom.Checked Then
            ComFocus(txt_Inicial, "Número do COO Inicial.", 1)
        End If
        If X_Data.Checked Then ' Filtro por Data
            ComFocus(txt_Inicial, "Data Inicial.", 1)
        End If
    End Sub

    Private Sub txt_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Inicial.LostFocus
        SemFocus(txt_Inicial, 1)
    End Sub

    ''' <summary>
    ''' Enter is turned into a Tab to move focus. Every character is then replaced by what Numeros
    ''' returns for its code.
    ''' </summary>
    Private Sub txt_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Inicial.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        End If
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Date mode: an empty box shows an error but does not cancel, so focus can still leave. A
    ''' non-empty value that Format_Data rejects cancels validation and keeps focus here, while an
    ''' accepted one clears the error.
    ''' </summary>
    Private Sub txt_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Inicial.Validating
        Try
            If X_Data.Checked Then
                If txt_Inicial.Text = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "A Data Inicial é Obrigatório.")
                    Exit Sub
                Else
                    If Trim(txt_Inicial.Text) <> "" Then
                        If Not CBool(Format_Data(txt_Inicial, txt_Inicial.Text)) Then
                            e.Cancel = True
                        Else
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "")
                        End If
                    End If
                End If
            End If

            ' COO mode: a valid initial COO is copied into txt_Final, so one coupon is the default
            ' range until the final box is edited.
            If X_Cupom.Checked Then
                If Not IsNumeric(txt_Inicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "O Número do COO Inicial é Obrigatório.")
                    Exit Sub
                End If
                txt_Final.Text = txt_Inicial.Text
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Final.GotFocus
        If X_Cupom.Checked Then
            ComFocus(txt_Final, "Número do Cupom Final.", 1)
        End If
        If X_Data.Checked Then ' Filtro por Data
            ComFocus(txt_Final, "Data Final.", 1)
        End If
    End Sub

    Private Sub txt_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Final.LostFocus
        SemFocus(txt_Final, 1)
    End Sub

    ''' <summary>
    ''' Same key rules as txt_Inicial: Enter becomes Tab, and each character is replaced via
    ''' Numeros.
    ''' </summary>
    Private Sub txt_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Final.KeyPress
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        End If
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirrors the initial-box checks. In COO mode a final value below the initial one is flagged
    ''' on txt_Inicial without cancelling, and btn_Confirmar_Click repeats that comparison before
    ''' exporting.
    ''' </summary>
    Private Sub txt_Final_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Final.Validating
        Try
            If X_Data.Checked Then
                If txt_Final.Text = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "A Data Final é Obrigatório.")
                    Exit Sub
                Else
                    If Trim(txt_Final.Text) <> "" Then
                        If Not CBool(Format_Data(txt_Final, txt_Final.Text)) Then
                            e.Cancel = True
                        Else
                            Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "")
                        End If
                    End If
                End If
            End If
            If X_Cupom.Checked Then
                If Not IsNumeric(txt_Final.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "O Número do COO Final é Obrigatório.")
                    Exit Sub
                End If
                If CDbl(txt_Final.Text) < CDbl(txt_Inicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "O Número do COOO Final não pode ser Menor que o COO Inicial.")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub X_Completa_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lab_Final.Enabled = True
        txt_Final.Enabled = True
        lab_Final.Text = "DATA FINAL"
        lab_Inicial.Enabled = True
        txt_Inicial.Enabled = True
        lab_Inicial.Text = "DATA INICIAL"
        txt_Final.Text = Busca_DataHora_Servidor(1)
        txt_Inicial.Text = Busca_DataHora_Servidor(1)
        Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "")
        Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "")
    End Sub

    ''' <summary>
    ''' Runs both when the box is checked and when it is unchecked. It relabels the boxes for COO
    ''' numbers, clears them and their errors, and moves focus to the initial box.
    ''' </summary>
    Private Sub X_Cupom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_Cupom.CheckedChanged
        lab_Final.Enabled = True
        txt_Final.Enabled = True
        lab_Final.Text = "COO FINAL"
        lab_Inicial.Enabled = True
        txt_Inicial.Enabled = True
        lab_Inicial.Text = "COO INICIAL"

        txt_Final.Text = ""
        txt_Inicial.Text = ""

        Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "")
        Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "")
        txt_Inicial.Focus()
    End Sub

    ''' <summary>
    ''' Relabels the boxes for dates and fills both with Busca_DataHora_Servidor(1), so both bounds
    ''' start equal. Errors are cleared and focus goes to the initial box.
    ''' </summary>
    Private Sub X_Data_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_Data.CheckedChanged
        lab_Final.Enabled = True
        txt_Final.Enabled = True
        lab_Final.Text = "DATA FINAL"
        lab_Inicial.Enabled = True
        txt_Inicial.Enabled = True
        lab_Inicial.Text = "DATA INICIAL"
        txt_Final.Text = Busca_DataHora_Servidor(1)
        txt_Inicial.Text = Busca_DataHora_Servidor(1)
        Provider_Erro(frm_Principal.ErrorProvider, txt_Inicial, "")
        Provider_Erro(frm_Principal.ErrorProvider, txt_Final, "")
        txt_Inicial.Focus()
    End Sub

End Class
