' Runs a fiscal-memory reading on the printer model chosen in Variaveis.Codigo_Modelo_Impressora,
' for a range typed as two dates or two reduction counters. The reading is either printed by the
' device or saved as a text file under the PafEcf folder. btn_Confirmar_Click validates the range
' and then branches three ways: simplified or complete reading, file or print output, and, in
' complete mode only, the three export boxes that hand the work to Procedures.Arquivo_MFD instead.
' For file output, each device branch either returns text directly or makes its library write a
' side file, and that file is copied into the report. The report is then passed to generateEAD and
' opened. ImpressoraECF is built in Load and used only by the ModeloImpressora.Pririro branches,
' while the two range boxes are reused for dates or counters as X_Data and X_Reducao relabel and
' clear them.
Imports Pririro
Imports ADODB
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Reflection
Imports Pririro.Fiscal.ECF
Imports System.Windows.Forms.SendKeys

Public Class frm_MF

    ''' <summary>
    ''' Assigned in frm_MF_Load by ImpressoraFiscal.Construir and read only in the
    ''' ModeloImpressora.Pririro branches of btn_Confirmar_Click. If Construir threw during Load,
    ''' the field stays Nothing, and those branches then throw into the Catch of the confirm
    ''' handler.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' Works in four steps: validate the range according to X_Data or X_Reducao, make sure PafEcf
    ''' exists, choose simplified or complete mode from X_Completa, then choose file output from
    ''' X_GerarArquivo or printing otherwise. In complete mode the export boxes take priority over
    ''' both outputs. Grava_Demais_Documentos runs after simplified printing and after both complete
    ''' outputs, but not after simplified file output or the export path. An early Exit Sub leaves
    ''' lbl_Produto and Variaveis.frm_Chamou as they were.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        ' Has no initialiser, so it is Nothing until a file branch opens it; the Catch relies on
        ' that to close only a writer that was actually opened. The FiscNet file branches replace
        ' it with a second writer on the same path.
        Dim Arquivo_MF As StreamWriter
        Dim Local_Arquivo As String = Nothing
        ' Declared Integer and never assigned, so it stays 0. It reaches
        ' EPSON_RelatorioFiscal_Leitura_MF as the text "0" and DLLG2_DefineTimeout as its first
        ' argument.
        Dim iRetorno_MF_Cotepe As Integer = Nothing
        ' Retorno_Arquivo, Retorno_Arquivo_Daruma, iRetorno_Protecao, iRetorno_MF and
        ' Contador_Aux_Completo are String scratch slots shared by all device branches. Whatever
        ' their names, a branch may fill them with a registry key or value, a converted start or
        ' end of the range, a one-letter flag or text read back from a side file. What each one
        ' holds must be read per branch.
        Dim Retorno_Arquivo As String = Nothing
        Dim Retorno_Arquivo_Daruma As String = Nothing
        Dim iRetorno_MF As String = Nothing
        Dim Linha_Arquivo_Completo As String = Nothing
        Dim Contador_Aux_Completo As String = Nothing
        Dim Retorno_Arquivo_EPSON As String = Nothing
        Dim Tamanho_String_MFD As String = Nothing
        Dim iRetorno_Protecao As String = Nothing
        ' In the counter export path, Data_Movimento holds the first DT_MOVIMENTO of the requested
        ' reductions and Tamanho_String_MFD the last, both as dd/MM/yyyy, and the two together
        ' become the date range given to Arquivo_MFD.
        Dim Data_Movimento As String = Nothing

        Try
            ' Date mode requires both boxes to parse with IsDate and the end not to precede the
            ' start. Equal dates pass, so a one-day range is accepted.
            If X_Data.Checked = True Then
                If Not IsDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf Not IsDate(txt_DtFinal.Text) Then
                    MsgBox("A DATA FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    MsgBox("A DATA INICIAL DEVE SER MAIOR QUE A DATA FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
            ' Counter mode requires both boxes to be numeric, the end not to be below the start,
            ' and neither to exceed 9999. For the 9999 tests the text is converted to a number, so
            ' "0012" compares as 12 and passes while "10000" is rejected. If neither X_Data nor
            ' X_Reducao is checked, no range check runs at all.
            If X_Reducao.Checked = True Then
                If Not IsNumeric(txt_DtInicial.Text) Then
                    MsgBox("A REDUÇÃO INICIAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf Not IsNumeric(txt_DtFinal.Text) Then
                    MsgBox("A REDUÇÃO FINAL É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf CDbl(txt_DtFinal.Text) < CDbl(txt_DtInicial.Text) Then
                    MsgBox("A REDUÇÃO INICIAL DEVE SER MAIOR QUE A REDUÇÃO FINAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf txt_DtInicial.Text > 9999 Then
                    MsgBox("A REDUÇÃO INICIAL DEVE SER MENOR QUE 9999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                ElseIf txt_DtFinal.Text > 9999 Then
                    MsgBox("A REDUÇÃO FINAL DEVE SER MENOR QUE 9999.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
            'CONFIRMA SE EXISTE PASTA PARA SALVAR ARQUIVOS
            If Not IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")

            ' X_Completa unchecked selects the simplified reading, for both file and print output.
            ' Each device call here uses the value paired with this mode: True for the
            ' ImpressoraECF calls, "0" for LMFCompleta, "1" for LeituraSimplificada and "s" as the
            ' flag. The complete branches use False, "1", "0" and "c" in the same places.
            If X_Completa.Checked = False Then
                If X_GerarArquivo.Checked = True Then 'FILTRA SE A SAIDA DO RELATORIO SERÁ EM ARQUIVO
                    'SE SAIDA DO RELATORIO FOR ARQUIVO, TRABALHA AQUI
                    'EXCLUI O ARQUIVO RETORNO CASO O MESMO EXISTA
                    If File.Exists("C:\RETORNO.TXT") = True Then File.Delete("C:\RETORNO.TXT")
                    If File.Exists("C:\Retorno.TXT") = True Then File.Delete("C:\Retorno.TXT")
                    If File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                        File.Delete(My.Application.Info.DirectoryPath + "\Retorno.TXT")
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then File.Delete(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT")
                    ' The report name is MFD, the start text, an underscore, the end text and
                    ' .txt, with every slash turned into a hyphen; reductions 12 to 15 give
                    ' MFD12_15.txt. Any older report for the same range is deleted before the
                    ' writer creates a new one.
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") + ".txt") Then
                        File.Delete(My.Application.Info.DirectoryPath + "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/",
                                                        "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt")
                    End If

                    'VARIAVEL ONDE SERA SALVO O ARQUIVO
                    Local_Arquivo = My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt"
                    ' Append False starts from an empty file. Encoding.ASCII writes any character
                    ' above code 127 as a question mark.
                    Arquivo_MF = New StreamWriter(Local_Arquivo, False, System.Text.Encoding.ASCII)

                    ' Each case must leave its text in Arquivo_MF, and the writer is closed once
                    ' after the Select. ModeloImpressora.Nfce has no body, so for that model the
                    ' report stays empty.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If X_Data.Checked = True Then
                                ' ReceberLeituraMemoriaFiscal returns the reading as a string.
                                ' Date mode uses the Date overload and counter mode the CInt
                                ' overload. Replace then puts a CR before every LF, including an
                                ' LF that already had one.
                                Arquivo_MF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), True), Chr(10), Chr(13) + Chr(10)))
                            Else
                                Arquivo_MF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CInt(txt_DtInicial.Text), CInt(txt_DtFinal.Text), True), Chr(10), Chr(13) + Chr(10)))
                            End If
                        Case ModeloImpressora.Daruma 'DARUMA
                            ' The LMFCompleta key is set to "0" through regAlterarValor_Daruma
                            ' before the serial read. The complete branches set it to "1", so the
                            ' stored value follows the last mode run here. The result of this
                            ' write is replaced by the next call's result.
                            Retorno_Arquivo_Daruma = "ECF\LMFCompleta"
                            Retorno_Arquivo = "0"
                            iRetorno = regAlterarValor_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                            If X_Data.Checked = True Then
                                ' Converting a Date back to String uses the current culture's
                                ' short date format. Dropping the slashes then gives eight digits,
                                ' in ddMMyyyy order under a dd/MM/yyyy culture.
                                Retorno_Arquivo = Replace(CDate(txt_DtInicial.Text), "/", "")
                                Retorno_Arquivo_Daruma = Replace(CDate(txt_DtFinal.Text), "/", "")
                                iRetorno = iMFLerSerial_ECF_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            Else
                                ' CDbl drops leading zeros before the value is stored as text, so
                                ' "0012" is sent as "12". Only 1 counts as success; any other code
                                ' goes to DarumaFramework_Mostrar_Retorno_ECF, and the method
                                ' still goes on to copy the side file.
                                Retorno_Arquivo_Daruma = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                iRetorno = iMFLerSerial_ECF_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                                If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                            ' The serial read leaves its text in RETORNO.TXT in the application
                            ' folder. The whole file is copied into the report with LF turned into
                            ' CRLF.
                            If File.Exists(My.Application.Info.DirectoryPath + "\RETORNO.TXT") Then
                                Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath + "\RETORNO.TXT", System.Text.Encoding.ASCII)
                                iRetorno_MF = ""
                                iRetorno_MF = Sr.ReadToEnd()
                                Arquivo_MF.Write(Replace(iRetorno_MF, Chr(10), Chr(13) + Chr(10)))
                                Sr.Close()
                            End If
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO OU FISCNET
                            ' Each FiscNet branch follows the same order. It calls
                            ' FiscNet_Limpa_Parametros, adds the range parameters, adds Destino
                            ' and LeituraSimplificada, runs DLLG2_ExecutaComando with
                            ' EmiteLeituraMF, then checks the status. Every DLLG2 call receives
                            ' iRetorno_FiscNet. Destino is "S" in the file branches and "I" in the
                            ' printing ones.
                            Call FiscNet_Limpa_Parametros()

                            If X_Data.Checked = True Then
                                ' Date mode sends the box text unconverted as DataInicial and
                                ' DataFinal; counter mode sends it as ReducaoInicial and
                                ' ReducaoFinal. The last argument is the parameter type code.
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5) 'vbinteger
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If

                            Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "S", 7)                     ' vbtext
                            Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "1", 9)    ' vbboolean
                            Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                            ' A False result closes the still-empty report and leaves the method,
                            ' so no success message, signing or opening follows, and the empty
                            ' file stays on disk.
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then
                                Arquivo_MF.Close()
                                Exit Sub
                            Else
                                Thread.Sleep(500)

                                Dim TextoImpressao = ""
                                ' TextoImpressao is passed in empty and is what gets written
                                ' below; it is requested half a second after the command, through
                                ' the LeImpressao query. A False result closes the empty report
                                ' and exits, as the status check above does.
                                If Not FiscNet_Obtem_Retornos(TextoImpressao, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then
                                    Arquivo_MF.Close()
                                    Exit Sub
                                Else
                                    Dim Espelho_MFD = ""
                                    Dim Contador As Long = 1
                                    Dim Texto As String = ""
                                    Try
                                        ' The raw text is written and the file closed, then read
                                        ' back with File.ReadAllLines. That call strips CR and LF,
                                        ' so the Replace below normally changes nothing and each
                                        ' line is rebuilt by hand.
                                        Arquivo_MF.Write(TextoImpressao)
                                        Arquivo_MF.Close()
                                        Dim Arquivo_Retorno() As String = File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/",
                                                            "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") + ".txt")
                                        For Each texto_arquivo In Arquivo_Retorno
                                            Texto = Replace(texto_arquivo.ToString, Chr(10), Chr(13) + Chr(10))
                                            Contador = 1
                                            ' Each line is re-wrapped at 48 characters. Contador
                                            ' starts at 1 and reaches 49 after the 48th character,
                                            ' when a CRLF is added and the count restarts. A
                                            ' 100-character line becomes lines of 48, 48 and 4
                                            ' characters. A line of exactly 48 gets the inner CRLF
                                            ' and then the end-of-line CRLF, which leaves an empty
                                            ' line, and an empty line yields just CRLF.
                                            For Conta_Ar = 1 To Len(Texto)
                                                Espelho_MFD = Espelho_MFD + Mid(Texto, Conta_Ar, 1)
                                                Contador = Contador + 1
                                                If Contador = 49 Then
                                                    Espelho_MFD = Espelho_MFD + Chr(13) & Chr(10)
                                                    Contador = 1
                                                End If
                                            Next
                                            Espelho_MFD = Espelho_MFD + Chr(13) & Chr(10)
                                        Next
                                        'apaga conteudo arquivo
                                        Arquivo_MF = New StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/",
                                                    "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt", False, System.Text.Encoding.ASCII)
                                        ' The second writer truncates the file and writes the
                                        ' re-wrapped text in ASCII. It replaces the variable, so
                                        ' the Close after the Select reaches this already-closed
                                        ' writer, and a second Close on a StreamWriter does
                                        ' nothing.
                                        Arquivo_MF.Write(Espelho_MFD)
                                        Arquivo_MF.Close()

                                    Catch ex As Exception
                                        ' Any failure during the rewrite is absorbed here and the
                                        ' method goes on to the success message. If the failure
                                        ' came before the second writer opened, the report keeps
                                        ' the raw text.
                                        Arquivo_MF.Close()
                                    End Try
                                End If
                            End If
                        Case ModeloImpressora.Epson 'EPSON
                            ' Retorno_Arquivo_EPSON is passed as a buffer of 1024 spaces plus
                            ' CRLF, with 1024 as the last argument. The reading itself goes to
                            ' C:\RETORNO.TXT, which is copied into the report below. This branch
                            ' passes 19 for dates and 18 for counters; the complete file branch
                            ' uses 17 and 16, and the printing branches use 7, 6, 5 and 4.
                            Retorno_Arquivo_EPSON = Space(1024) & vbCrLf
                            If X_Data.Checked = True Then
                                Retorno_Arquivo = Replace(CDate(txt_DtInicial.Text), "/", "")
                                Retorno_Arquivo_Daruma = Replace(CDate(txt_DtFinal.Text), "/", "")
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Retorno_Arquivo, Retorno_Arquivo_Daruma, 19, Retorno_Arquivo_EPSON, "C:\RETORNO.TXT", CStr(iRetorno_MF_Cotepe), 1024)
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo_Daruma = CDbl(txt_DtFinal.Text)
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(iRetorno_Protecao, Retorno_Arquivo_Daruma, 18, Retorno_Arquivo_EPSON, "C:\RETORNO.TXT", CStr(iRetorno_MF_Cotepe), 1024)
                            End If
                            ' For this library success is 0, where the other libraries in this
                            ' method use 1. Any other value calls
                            ' Epson_Verifica_iRetorno_Impressora, and the method still copies
                            ' whatever side file exists.
                            If Not iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            If File.Exists("C:\RETORNO.TXT") Then
                                Dim Sr As StreamReader = New StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Retorno_Arquivo_Daruma = ""
                                Retorno_Arquivo_Daruma = Sr.ReadToEnd()
                                Arquivo_MF.Write(Replace(Retorno_Arquivo_Daruma, Chr(10), Chr(13) + Chr(10)))
                                Sr.Close()
                            End If
                        Case ModeloImpressora.ElginX5 'ELGIN
                            ' The dates are stored as CDate results turned back into text, so
                            ' unlike the ModeloImpressora.Daruma and ModeloImpressora.Epson
                            ' branches the slashes stay. In counter mode the start goes in
                            ' iRetorno_Protecao, the end in Retorno_Arquivo and the flag in
                            ' Retorno_Arquivo_Daruma. In both modes the library therefore receives
                            ' start, end and "s" in that order.
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalSerialData(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Simplificada - Elgin_LeituraMemoriaFiscalSerialData")
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalSerialReducao(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("MFD Simplificada - Elgin_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If
                            ' This library's text is read from IMPRESSAO.TXT in the application
                            ' folder, which was deleted at the start of the branch.
                            If File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                                Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT", System.Text.Encoding.ASCII)
                                iRetorno_MF = ""
                                iRetorno_MF = Sr.ReadToEnd()
                                Arquivo_MF.Write(Replace(iRetorno_MF, Chr(10), Chr(13) + Chr(10)))
                                Sr.Close()
                            End If
                        ' Follows the ModeloImpressora.ElginX5 argument order, with "s" as the
                        ' flag and 1 as success, but the output is read from C:\RETORNO.TXT.
                        Case ModeloImpressora.Sweda
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalData")
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalSerialReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalSerialReducao")
                                End If
                            End If
                            If File.Exists("C:\RETORNO.TXT") Then
                                Dim Sr As StreamReader = New StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                Retorno_Arquivo_Daruma = ""
                                Retorno_Arquivo_Daruma = Sr.ReadToEnd()
                                Arquivo_MF.Write(Replace(Retorno_Arquivo_Daruma, Chr(10), Chr(13) + Chr(10)))
                                Sr.Close()
                            End If
                        ' With no body here, the report is created empty and still gets the
                        ' success message, signing and opening below.
                        Case ModeloImpressora.Nfce
                        ' Model 10 calls the Pririro_FI_ functions directly, unlike model 1,
                        ' which goes through ImpressoraECF.
                        Case ModeloImpressora.PririroUsb
                            ' Follows the ModeloImpressora.ElginX5 argument order, with "s" as the
                            ' flag and 1 as success. Failures are reported with False as the
                            ' second argument, and the output comes from Retorno.TXT in the
                            ' application folder.
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Simplificada - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("MFD Simplificada - Pririro_FI_LeituraMemoriaFiscalReducaoMFD", False)
                                End If
                            End If
                            If File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then
                                Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath & "\Retorno.TXT", System.Text.Encoding.ASCII)
                                iRetorno_MF = ""
                                iRetorno_MF = Sr.ReadToEnd()
                                Arquivo_MF.Write(Replace(iRetorno_MF, Chr(10), Chr(13) + Chr(10)))
                                Sr.Close()
                            End If
                    End Select
                    ' Flushes and closes the report. This has to happen before generateEAD reads
                    ' the file and Process.Start opens it.
                    Arquivo_MF.Close()

                    ' The writer above created the file, so this check holds even when the device
                    ' branch wrote nothing. The success message, signing and opening then follow
                    ' an empty report too.
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt") Then

                        MsgBox("ARQUIVO GERADO COM SUCESSO!" & Chr(13) + Chr(10) & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/",
                                "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt", MsgBoxStyle.Information, My.Application.Info.Title)

                        ' Ds_Assinado is a 256-space buffer passed to generateEAD together with
                        ' the report path and the public and private keys kept in Variaveis. The
                        ' result lands in Variaveis.iRetorno, where 0 shows the error message.
                        ' Signing runs only after the modal success message is dismissed, and
                        ' before the file is opened.
                        Dim Ds_Assinado As String = Space(256)
                        Variaveis.iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt",
                                                     Variaveis.Ds_Chave_Publica, Variaveis.Ds_Chave_Privada, Ds_Assinado, 1)

                        '	Registro E: Assinatura digital utilizada na auntenticação do arquivo.

                        ''aqui mostra o retorno do programa
                        If Variaveis.iRetorno = 0 Then
                            MsgBox("Erro de execução!", MsgBoxStyle.Information, "Atenção")
                        End If

                        ' Process.Start on a .txt path asks the shell to open it with its
                        ' associated program. This runs whatever generateEAD returned.
                        Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" + "MFD" & Replace(txt_DtInicial.Text, "/", "-") & "_" & Replace(txt_DtFinal.Text, "/", "-") & ".txt")
                    End If
                Else
                    ' In the printing path nothing is written locally; each device prints the
                    ' reading itself. Only the FiscNet check exits early. The other branches
                    ' report a bad status and then fall through, so the status texts and
                    ' Grava_Demais_Documentos still run.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If X_Data.Checked = True Then 'TRABALHA AQUI SE A OPCAO FOR RELATRICO SIMPLIFICADO
                                ' These overloads follow the file path: Date arguments in date
                                ' mode, CInt counters otherwise, with True in this simplified
                                ' branch and False in the complete one.
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), True)
                            Else
                                ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CInt(txt_DtInicial.Text), CInt(txt_DtFinal.Text), True)
                            End If
                        Case ModeloImpressora.Daruma 'DARUMA
                            Retorno_Arquivo = "ECF\LMFCompleta"
                            Retorno_Arquivo_Daruma = "0"
                            ' Sets LMFCompleta to "0" and then calls iMFLer_ECF_Daruma, the
                            ' printing counterpart of the iMFLerSerial_ECF_Daruma call used for
                            ' file output. The start of the range is passed first in both modes.
                            iRetorno = regAlterarValor_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)

                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = Replace(CDate(txt_DtInicial.Text), "/", "")
                                Retorno_Arquivo = Replace(CDate(txt_DtFinal.Text), "/", "")
                                iRetorno = iMFLer_ECF_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                                If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            Else
                                Retorno_Arquivo_Daruma = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                iRetorno = iMFLer_ECF_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                                If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO OU FISCNET
                            Call FiscNet_Limpa_Parametros()

                            If X_Data.Checked = True Then
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                            Else
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                            End If

                            ' Destino "I" is what sets this branch apart from the simplified file
                            ' branch, which sends "S" and then fetches the text. Here nothing is
                            ' fetched, and a failed check exits before Grava_Demais_Documentos.
                            Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "I", 7)
                            Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "1", 9)
                            Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")
                            If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then
                                Exit Sub
                            End If

                        Case ModeloImpressora.Epson 'EPSON
                            ' The printing calls pass empty strings where the file calls passed
                            ' the buffer, the C:\RETORNO.TXT path and the "0" text. They use 7 for
                            ' dates and 6 for counters, and no side file is read afterwards.
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = Replace(CDate(txt_DtInicial.Text), "/", "")
                                Retorno_Arquivo = Replace(CDate(txt_DtFinal.Text), "/", "")
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Retorno_Arquivo_Daruma, Retorno_Arquivo, 7, "", "", "", 1024)
                            Else
                                Contador_Aux_Completo = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Contador_Aux_Completo, Retorno_Arquivo, 6, "", "", "", 1024)
                            End If
                            If Not iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                        Case ModeloImpressora.ElginX5 'ELGIN
                            ' Elgin_LeituraMemoriaFiscalData and Elgin_LeituraMemoriaFiscalReducao
                            ' print directly, where the file branches use the Serial calls. The
                            ' argument order and the "s" flag stay the same.
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalData(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("Elgin_LeituraMemoriaFiscalData")
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = Elgin_LeituraMemoriaFiscalReducao(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("Elgin_LeituraMemoriaFiscalReducao")
                                End If
                            End If
                        ' Uses ECF_LeituraMemoriaFiscalDataMFD and
                        ' ECF_LeituraMemoriaFiscalReducaoMFD, the non-serial counterparts of the
                        ' file branch, with start, end and "s" in the same order.
                        Case ModeloImpressora.Sweda
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = ECF_LeituraMemoriaFiscalReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                End If
                            End If
                        ' ModeloImpressora.Nfce prints nothing here, yet the method still reaches
                        ' Grava_Demais_Documentos below.
                        Case ModeloImpressora.Nfce
                        Case ModeloImpressora.PririroUsb
                            ' Prints through the non-serial Pririro_FI_ calls, with the same
                            ' argument order, the "s" flag and 1 as success.
                            If X_Data.Checked = True Then
                                Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                iRetorno_Protecao = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                If Not iRetorno = 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                End If
                            Else
                                iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                Retorno_Arquivo_Daruma = "s"
                                iRetorno = Pririro_FI_LeituraMemoriaFiscalReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If Not iRetorno = 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                End If
                            End If
                    End Select
                    ' Both frm_Principal labels show a progress text before
                    ' Grava_Demais_Documentos runs with "MF". lbl_Produto changes to "Pronto."
                    ' only at the end of the Try.
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LMF."

                    'CASO SUCESSO
                    Call frm_Principal.Grava_Demais_Documentos("MF", "", "", False, "", "", "", "")
                End If
            Else
                'VERIFICA SE FOI SELEIONADO ALGUMA DAS OPÇÕES DE GERAÇÃO DE ARQUIVO

                If X_GerarArquivo_Cotepe.Checked = True Or X_GerarArquivo_CotepeMFD.Checked = True Or X_GerarArquivo_CotepeTDM.Checked = True Then
                    ' Variaveis.frm_Chamou names this form while the exports run. It is cleared
                    ' only at the end of the Try, so an exception leaves it set.
                    Variaveis.frm_Chamou = "frm_MF"
                    ' Date mode passes the box texts unchanged as the range. Each export runs only
                    ' if its box is checked, in the order MF, MFD, TDM.
                    If X_Data.Checked = True Then
                        If X_GerarArquivo_Cotepe.Checked = True Then
                            Call Procedures.Arquivo_MFD("MF", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                        End If
                        If X_GerarArquivo_CotepeMFD.Checked = True Then
                            Call Procedures.Arquivo_MFD("MFD", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                        End If
                        If X_GerarArquivo_CotepeTDM.Checked = True Then
                            Call Procedures.Arquivo_MFD("TDM", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                        End If
                    End If
                    ' For most models, counter mode must turn reduction numbers into dates. It
                    ' looks up the movement dates of those reductions for this printer and uses
                    ' the first and the last.
                    If X_Reducao.Checked = True Then

                        Dim ArqRegZ As New Recordset
                        Dim Condicao As String = ""
                        frm_Principal.st_Status.Text = "Aguarde... Buscando Reduções Z."
                        ' DoEvents lets the status text repaint before the query blocks the UI
                        ' thread.
                        System.Windows.Forms.Application.DoEvents()
                        With ArqRegZ
                            .ActiveConnection = ConexaoBd.CnBanco
                            ' A client-side cursor makes RecordCount return the real row count,
                            ' which the test below depends on; with a server-side cursor ADO can
                            ' report -1.
                            .CursorLocation = CursorLocationEnum.adUseClient

                            ' Both counters go through CLng, so only numbers reach the SQL text,
                            ' and the printer filter is Variaveis.Cd_Impressora. Rows are sorted
                            ' by DT_MOVIMENTO, so the first and last records hold the earliest and
                            ' latest dates. For example, reductions 12 to 15 recorded over three
                            ' days yield those rows, and the export range runs from the first day
                            ' to the third.
                            Condicao = "SELECT DT_MOVIMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE NR_CONTADOR_REDUCAO_Z BETWEEN  " & CLng(txt_DtInicial.Text) & _
                                " AND " & CLng(txt_DtFinal.Text) & " AND CD_IMPRESSORA  = " & Variaveis.Cd_Impressora & " ORDER BY DT_MOVIMENTO"
                            Call Procedures.Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, ArqRegZ, Condicao)
                            Condicao = String.Empty

                            If .RecordCount > 0 Then
                                Select Case Variaveis.Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.PririroUsb, ModeloImpressora.ElginFitPadraoFiscnet
                                        ' The first row is read before MoveLast and the last row
                                        ' after it, each formatted dd/MM/yyyy. A single row gives
                                        ' the same start and end.
                                        Data_Movimento = Format(CDate(ArqRegZ("DT_MOVIMENTO").Value), "dd/MM/yyyy")
                                        .MoveLast()
                                        Tamanho_String_MFD = Format(CDate(ArqRegZ("DT_MOVIMENTO").Value), "dd/MM/yyyy")
                                        If X_GerarArquivo_Cotepe.Checked = True Then
                                            Call Procedures.Arquivo_MFD("MF", False, True, False, False, Data_Movimento, Tamanho_String_MFD)
                                        End If
                                        If X_GerarArquivo_CotepeMFD.Checked = True Then
                                            Call Procedures.Arquivo_MFD("MFD", False, True, False, False, Data_Movimento, Tamanho_String_MFD)
                                        End If
                                        If X_GerarArquivo_CotepeTDM.Checked = True Then
                                            Call Procedures.Arquivo_MFD("TDM", False, True, False, False, Data_Movimento, Tamanho_String_MFD)
                                        End If
                                    ' The ModeloImpressora.Daruma exports get the raw reduction
                                    ' numbers from the boxes instead of the looked-up dates. The
                                    ' query must still find at least one row for them to run.
                                    Case ModeloImpressora.Daruma
                                        Variaveis.frm_Chamou = "frm_MF"
                                        If X_GerarArquivo_Cotepe.Checked = True Then
                                            Call Procedures.Arquivo_MFD("MF", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                        End If
                                        If X_GerarArquivo_CotepeMFD.Checked = True Then
                                            Call Procedures.Arquivo_MFD("MFD", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                        End If
                                        If X_GerarArquivo_CotepeTDM.Checked = True Then
                                            Call Procedures.Arquivo_MFD("TDM", False, True, False, False, txt_DtInicial.Text, txt_DtFinal.Text)
                                        End If
                                End Select

                            Else
                                ' With no matching rows, no export runs and only this message is
                                ' shown.
                                MsgBox("Não foi encontrado nenhum registro de Redução Z para esta ECF. Verifique!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            End If
                            ' Closes the recordset on both the found and the not-found paths.
                            .Close()
                        End With
                    End If
                Else
                    ' This is complete mode with no export box checked, giving file output or
                    ' printing, and both are followed by Grava_Demais_Documentos. Each device call
                    ' here uses the complete value: False for ImpressoraECF, "1" for LMFCompleta,
                    ' "0" for LeituraSimplificada and "c" as the flag.
                    If Not IO.Directory.Exists(My.Application.Info.DirectoryPath & "\PafEcf") Then IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\PafEcf")
                    If X_GerarArquivo.Checked = True Then 'FILTRA SE A SAIDA DO RELATORIO SERÁ EM ARQUIVO
                        'SE SAIDA DO RELATORIO FOR ARQUIVO, TRABALHA AQUI
                        Local_Arquivo = "EMF" & Variaveis.Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") + ".txt"

                        If File.Exists(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo) = True Then File.Delete(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo)
                        ' Removes the side files the device branches read, so only output from
                        ' this run is copied into the report.
                        If File.Exists("C:\RETORNO.TXT") = True Then File.Delete("C:\RETORNO.TXT")
                        If File.Exists(My.Application.Info.DirectoryPath & "\Retorno.TXT") Then File.Delete(My.Application.Info.DirectoryPath & "\Retorno.TXT")
                        If File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then File.Delete(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT")
                        ' This writer uses Encoding.UTF8, which makes StreamWriter start the file
                        ' with a byte-order mark. The FiscNet rewrite below and the simplified
                        ' reports use ASCII instead.
                        Arquivo_MF = New StreamWriter(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo, False, System.Text.Encoding.UTF8)
                        Select Case Variaveis.Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro 'PRIRIRO
                                If X_Data.Checked = True Then
                                    Arquivo_MF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), False), Chr(10), Chr(13) + Chr(10)))
                                Else
                                    Arquivo_MF.Write(Replace(ImpressoraECF.RelatoriosFiscais.ReceberLeituraMemoriaFiscal(CInt(txt_DtInicial.Text), CInt(txt_DtFinal.Text), False), Chr(10), Chr(13) + Chr(10)))
                                End If
                            ' Sets LMFCompleta to "1" before the serial read. The read then leaves
                            ' RETORNO.TXT in the application folder, which is copied into the
                            ' report as in the simplified branch.
                            Case ModeloImpressora.Daruma 'DARUMA
                                Retorno_Arquivo = "ECF\LMFCompleta"
                                Retorno_Arquivo_Daruma = "1"
                                iRetorno = regAlterarValor_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo_Daruma = Replace(CDate(txt_DtInicial.Text), "/", "")
                                    Retorno_Arquivo = Replace(CDate(txt_DtFinal.Text), "/", "")
                                    iRetorno = iMFLerSerial_ECF_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                Else
                                    Retorno_Arquivo_Daruma = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    iRetorno = iMFLerSerial_ECF_Daruma(Retorno_Arquivo_Daruma, Retorno_Arquivo)
                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                                If File.Exists(My.Application.Info.DirectoryPath + "\RETORNO.TXT") = True Then
                                    Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath + "\RETORNO.TXT", System.Text.Encoding.ASCII)
                                    Retorno_Arquivo = ""
                                    Retorno_Arquivo = Sr.ReadToEnd()
                                    Arquivo_MF.Write(Replace(Retorno_Arquivo, Chr(10), Chr(13) + Chr(10)))
                                    Sr.Close()
                                End If
                            ' Matches the simplified FiscNet file branch except for
                            ' LeituraSimplificada "0" and the path built from Local_Arquivo. The
                            ' rewrite again wraps lines at 48 characters and saves them in ASCII,
                            ' replacing the UTF-8 text.
                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO OU FISCNET
                                Call FiscNet_Limpa_Parametros()

                                If X_Data.Checked = True Then
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                                Else
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                                End If

                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "S", 7)
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "0", 9)
                                Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                                If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then
                                    Arquivo_MF.Close()
                                    Exit Sub
                                Else
                                    Thread.Sleep(500)

                                    Dim TextoImpressao = ""
                                    If Not FiscNet_Obtem_Retornos(TextoImpressao, "Espelho MFD", "LeImpressao", "TextoImpressao", "", 7, True) Then
                                        Arquivo_MF.Close()
                                        Exit Sub
                                    Else
                                        Dim Espelho_MFD = ""
                                        Dim Contador As Long = 1
                                        Dim Texto_MFD As String = ""
                                        Try
                                            Arquivo_MF.Write(TextoImpressao)
                                            Arquivo_MF.Close()
                                            Dim Arquivo_Retorno() As String = File.ReadAllLines(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo)
                                            For Each texto_arquivo In Arquivo_Retorno
                                                Texto_MFD = Replace(texto_arquivo.ToString, Chr(10), Chr(13) + Chr(10))
                                                Contador = 1
                                                For Conta_Ar = 1 To Len(Texto_MFD)
                                                    Espelho_MFD = Espelho_MFD + Mid(Texto_MFD, Conta_Ar, 1)
                                                    Contador = Contador + 1
                                                    ' Contador reaches 49 after each 48th character of a
                                                    ' line, as in the simplified re-wrap.
                                                    If Contador = 49 Then
                                                        Espelho_MFD = Espelho_MFD + Chr(13) & Chr(10)
                                                        Contador = 1
                                                    End If
                                                Next
                                                Espelho_MFD = Espelho_MFD + Chr(13) & Chr(10)
                                            Next
                                            'apaga conteudo arquivo
                                            Arquivo_MF = New StreamWriter(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo, False, System.Text.Encoding.ASCII)
                                            Arquivo_MF.Write(Espelho_MFD)
                                            Arquivo_MF.Close()

                                        Catch ex As Exception
                                            Arquivo_MF.Close()
                                        End Try
                                    End If
                                End If
                            Case ModeloImpressora.Epson 'EPSON
                                ' Uses 17 for dates and 16 for counters; the buffer, the
                                ' C:\RETORNO.TXT output and success code 0 are as in the
                                ' simplified file branch.
                                Retorno_Arquivo_EPSON = Space(1024) & vbCrLf
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo = Replace(CDate(txt_DtInicial.Text), "/", "")
                                    Retorno_Arquivo_Daruma = Replace(CDate(txt_DtFinal.Text), "/", "")
                                    iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Retorno_Arquivo, Retorno_Arquivo_Daruma, 17, Retorno_Arquivo_EPSON, "C:\RETORNO.TXT", CStr(iRetorno_MF_Cotepe), 1024)
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo_Daruma = CDbl(txt_DtFinal.Text)
                                    iRetorno = EPSON_RelatorioFiscal_Leitura_MF(iRetorno_Protecao, Retorno_Arquivo_Daruma, 16, Retorno_Arquivo_EPSON, "C:\RETORNO.TXT", CStr(iRetorno_MF_Cotepe), 1024)
                                End If
                                If Not iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                                If File.Exists("C:\RETORNO.TXT") Then
                                    Dim Sr As StreamReader = New StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                    Retorno_Arquivo = ""
                                    Retorno_Arquivo = Sr.ReadToEnd()
                                    Arquivo_MF.Write(Replace(Retorno_Arquivo, Chr(10), Chr(13) + Chr(10)))
                                    Sr.Close()
                                End If
                            Case ModeloImpressora.ElginX5 'ELGIN
                                ' Here the start goes in Retorno_Arquivo and the end in
                                ' Retorno_Arquivo_Daruma, the reverse of the simplified branch,
                                ' but the start is still passed first, followed by the flag "c".
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo = CDate(txt_DtInicial.Text)
                                    Retorno_Arquivo_Daruma = CDate(txt_DtFinal.Text)
                                    iRetorno_Protecao = "c"
                                    iRetorno = Elgin_LeituraMemoriaFiscalSerialData(Retorno_Arquivo, Retorno_Arquivo_Daruma, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("MFD Completa - Elgin_LeituraMemoriaFiscalSerialData")
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = Elgin_LeituraMemoriaFiscalSerialReducao(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("MFD Completa - Elgin_LeituraMemoriaFiscalSerialReducao")
                                    End If
                                End If
                                If File.Exists(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT") Then
                                    Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath & "\IMPRESSAO.TXT", System.Text.Encoding.ASCII)
                                    iRetorno_MF = ""
                                    iRetorno_MF = Sr.ReadToEnd()
                                    Arquivo_MF.Write(Replace(iRetorno_MF, Chr(10), Chr(13) + Chr(10)))
                                    Sr.Close()
                                End If
                            Case ModeloImpressora.Sweda
                                ' Same Serial library calls as the simplified file branch, only
                                ' with "c". The output again comes from C:\RETORNO.TXT.
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo = CDate(txt_DtInicial.Text)
                                    Retorno_Arquivo_Daruma = CDate(txt_DtFinal.Text)
                                    iRetorno_Protecao = "c"
                                    iRetorno = ECF_LeituraMemoriaFiscalSerialDataMFD(Retorno_Arquivo, Retorno_Arquivo_Daruma, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalData")
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = ECF_LeituraMemoriaFiscalSerialReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("MFD Simplificada - ECF_LeituraMemoriaFiscalSerialReducao")
                                    End If
                                End If
                                If File.Exists("C:\RETORNO.TXT") Then
                                    Dim Sr As StreamReader = New StreamReader("C:\RETORNO.TXT", System.Text.Encoding.ASCII)
                                    Retorno_Arquivo = ""
                                    Retorno_Arquivo = Sr.ReadToEnd()
                                    Arquivo_MF.Write(Replace(Retorno_Arquivo, Chr(10), Chr(13) + Chr(10)))
                                    Sr.Close()
                                End If
                            ' With no body, the EMF file stays empty yet still gets the success
                            ' message, signing, opening and Grava_Demais_Documentos.
                            Case ModeloImpressora.Nfce
                            Case ModeloImpressora.PririroUsb
                                ' Same Serial Pririro_FI_ calls as the simplified file branch,
                                ' with "c" as the flag. The output comes from Retorno.TXT in the
                                ' application folder.
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo = CDate(txt_DtInicial.Text)
                                    Retorno_Arquivo_Daruma = CDate(txt_DtFinal.Text)
                                    iRetorno_Protecao = "c"
                                    iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialDataMFD(Retorno_Arquivo, Retorno_Arquivo_Daruma, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                    End If
                                End If
                                If File.Exists(My.Application.Info.DirectoryPath + "\Retorno.TXT") Then
                                    Dim Sr As StreamReader = New StreamReader(My.Application.Info.DirectoryPath + "\Retorno.TXT", System.Text.Encoding.ASCII)
                                    Retorno_Arquivo = ""
                                    Retorno_Arquivo = Sr.ReadToEnd()
                                    Arquivo_MF.Write(Replace(Retorno_Arquivo, Chr(10), Chr(13) + Chr(10)))
                                    Sr.Close()
                                End If
                        End Select
                        ' Closing here flushes the UTF-8 text to disk before the File.Exists
                        ' check, signing and opening.
                        Arquivo_MF.Close()
                        If File.Exists(My.Application.Info.DirectoryPath + "\PafEcf\" + Local_Arquivo) Then
                            MsgBox("ARQUIVO GERADO COM SUCESSO!" & Chr(13) + Chr(10) &
                                    "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" + Local_Arquivo, MsgBoxStyle.Information, My.Application.Info.Title)
                            Dim Ds_Assinado As String = Space(256)
                            ' Signing and opening follow the simplified file path, using
                            ' Local_Arquivo for the path. A return of 0 shows the same error
                            ' message.
                            Variaveis.iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\" + Local_Arquivo,
                                                     Variaveis.Ds_Chave_Publica, Variaveis.Ds_Chave_Privada, Ds_Assinado, 1)

                            '	Registro E: Assinatura digital utilizada na auntenticação do arquivo.

                            'aqui mostra o retorno do programa
                            If Variaveis.iRetorno = 0 Then
                                MsgBox("Erro de execução!", MsgBoxStyle.Information, "Atenção")
                            End If

                            Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\" + Local_Arquivo)
                        End If
                    Else
                        ' Complete printing: each model prints the reading itself with its
                        ' complete value, and Grava_Demais_Documentos follows unless the FiscNet
                        ' check exits.
                        Select Case Variaveis.Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro 'PRIRIRO
                                If X_Data.Checked = True Then
                                    ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), False)
                                Else
                                    ImpressoraECF.RelatoriosFiscais.ImprimirLeituraMemoriaFiscal(CInt(txt_DtInicial.Text), CInt(txt_DtFinal.Text), False)
                                End If
                            Case ModeloImpressora.Daruma 'DARUMA
                                Retorno_Arquivo = "ECF\LMFCompleta"
                                Retorno_Arquivo_Daruma = "1"
                                iRetorno = regAlterarValor_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo = Replace(CDate(txt_DtInicial.Text), "/", "")
                                    Retorno_Arquivo_Daruma = Replace(CDate(txt_DtFinal.Text), "/", "")
                                    iRetorno = iMFLer_ECF_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                Else
                                    Retorno_Arquivo = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo_Daruma = CDbl(txt_DtFinal.Text)
                                    iRetorno = iMFLer_ECF_Daruma(Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                End If
                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO OU FISCNET
                                Call FiscNet_Limpa_Parametros()
                                ' The call to DLLG2_DefineTimeout with 12000 is issued only in
                                ' this complete printing branch, before the parameters are added.
                                Call DLLG2_DefineTimeout(iRetorno_MF_Cotepe, 12000)

                                If X_Data.Checked = True Then
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataInicial", txt_DtInicial.Text, 2)
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "DataFinal", txt_DtFinal.Text, 2)
                                Else
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoInicial", txt_DtInicial.Text, 5)
                                    Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "ReducaoFinal", txt_DtFinal.Text, 5)
                                End If

                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "Destino", "I", 7)
                                Call DLLG2_AdicionaParam(CInt(iRetorno_FiscNet), "LeituraSimplificada", "0", 9)
                                Call DLLG2_ExecutaComando(CInt(iRetorno_FiscNet), "EmiteLeituraMF")

                                If Not FiscNet_Verifica_iRetorno_Impressora("Leitura MFD - DLLG2_ExecutaComando: EmiteLeituraMF", True) Then
                                    Exit Sub
                                End If

                            Case ModeloImpressora.Epson 'EPSON
                                ' Uses 5 for dates and 4 for counters, with empty strings for the
                                ' buffer, path and text arguments. Only 0 counts as success.
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo_Daruma = Replace(CDate(txt_DtInicial.Text), "/", "")
                                    Retorno_Arquivo = Replace(CDate(txt_DtFinal.Text), "/", "")
                                    iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Retorno_Arquivo_Daruma, Retorno_Arquivo, 5, "", "", "", 1024)
                                Else
                                    Contador_Aux_Completo = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    iRetorno = EPSON_RelatorioFiscal_Leitura_MF(Contador_Aux_Completo, Retorno_Arquivo, 4, "", "", "", 1024)
                                End If
                                If Not iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("EPSON_RelatorioFiscal_Leitura_MF")
                            Case ModeloImpressora.ElginX5 'ELGIN
                                ' Prints through the non-serial Elgin calls with start, end and
                                ' "c".
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                    Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                    iRetorno_Protecao = "c"
                                    iRetorno = Elgin_LeituraMemoriaFiscalData(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = Elgin_LeituraMemoriaFiscalReducao(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                    End If
                                End If
                            ' Prints through the non-serial ECF_ calls with start, end and "c".
                            ' Only 1 counts as success.
                            Case ModeloImpressora.Sweda
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                    Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                    iRetorno_Protecao = "c"
                                    iRetorno = ECF_LeituraMemoriaFiscalDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = ECF_LeituraMemoriaFiscalReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("ECF_LeituraMemoriaFiscalDataMFD")
                                    End If
                                End If
                            ' ModeloImpressora.Nfce prints nothing, but Grava_Demais_Documentos
                            ' still runs after the Select.
                            Case ModeloImpressora.Nfce
                            Case ModeloImpressora.PririroUsb
                                ' Prints through the non-serial Pririro_FI_ calls with start, end
                                ' and "c".
                                If X_Data.Checked = True Then
                                    Retorno_Arquivo_Daruma = (CDate(txt_DtInicial.Text))
                                    Retorno_Arquivo = (CDate(txt_DtFinal.Text))
                                    iRetorno_Protecao = "c"
                                    iRetorno = Pririro_FI_LeituraMemoriaFiscalDataMFD(Retorno_Arquivo_Daruma, Retorno_Arquivo, iRetorno_Protecao)
                                    If Not iRetorno = 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialDataMFD", False)
                                    End If
                                Else
                                    iRetorno_Protecao = CDbl(txt_DtInicial.Text)
                                    Retorno_Arquivo = CDbl(txt_DtFinal.Text)
                                    Retorno_Arquivo_Daruma = "c"
                                    iRetorno = Pririro_FI_LeituraMemoriaFiscalReducaoMFD(iRetorno_Protecao, Retorno_Arquivo, Retorno_Arquivo_Daruma)
                                    If Not iRetorno = 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("MFD Completa - Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD", False)
                                    End If
                                End If
                        End Select
                    End If
                    ' Reached after both complete file output and complete printing. In simplified
                    ' mode only printing reaches the matching call.
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Demais Documentos - LMF."
                    frm_Principal.lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LMF."

                    'CASO SUCESSO
                    Call frm_Principal.Grava_Demais_Documentos("MF", "", "", False, "", "", "", "")
                End If
            End If
            ' This is reached only when no branch exits early and no exception occurs.
            Variaveis.frm_Chamou = ""
            frm_Principal.lbl_Produto.Text = "Pronto."
        Catch ex As Exception
            ' Arquivo_MF is Nothing when the failure came before any file branch opened it, such
            ' as a CDate error during validation. Closing a writer that was already closed does
            ' nothing. Trata_Erros receives the message and the method name, while frm_Chamou and
            ' lbl_Produto keep their last values.
            If Arquivo_MF IsNot Nothing Then Arquivo_MF.Close()
            Arquivo_MF = Nothing
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Passes every key press the form receives to Enter_Tab; an error there is reported through
    ''' Trata_Erros instead of being raised.
    ''' </summary>
    Private Sub frm_MF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the printer object used by the ModeloImpressora.Pririro branches and fills both range
    ''' boxes with the same Busca_DataHora_Servidor(1) value, so the default range starts and ends
    ''' on one value.
    ''' </summary>
    Private Sub frm_MF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ImpressoraECF = ImpressoraFiscal.Construir()

            txt_DtInicial.Text = Busca_DataHora_Servidor(1)
            txt_DtFinal.Text = Busca_DataHora_Servidor(1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Dispose closes and releases the form without running any reading.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Dispose()
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 1)
    End Sub
    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub
    ''' <summary>
    ''' Enter first moves focus with a TAB keystroke. Every key, Enter included, is then replaced by
    ''' the character whose code Numeros returns for the pressed code.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        If e.KeyChar = ChrW(13) Then Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Runs only in date mode with a non-empty box. Format_Data decides validity through CBool, and
    ''' False cancels so focus stays in the box. On success the error mark is cleared and the end
    ''' box is overwritten with the start, so editing the start resets the range to a single day.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If X_Data.Checked = True Then
                If Not Trim(txt_DtInicial.Text) = "" Then
                    If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                        e.Cancel = True
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        'A DATA FINAL SEMPRE SERÁ A MESMA DA INICIAL
                        txt_DtFinal.Text = txt_DtInicial.Text
                        If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                            MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            e.Cancel = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 1)
    End Sub
    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub
    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        ' Same Enter and Numeros handling as the start box.
        If e.KeyChar = ChrW(13) Then Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' A bad format cancels. When the start box holds a date, an end before it shows a message and
    ''' cancels too, so focus stays until the range is in order. A blank end passes here and is
    ''' caught by the IsDate check in btn_Confirmar_Click.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If X_Data.Checked = True Then
                If Not Trim(txt_DtFinal.Text) = "" Then
                    If Not CBool(Format_Data(txt_DtFinal, txt_DtFinal.Text)) Then
                        e.Cancel = True
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        MsgBox("A DATA FINAL NÃO PODE SER INFERIOR A DATA INICIAL.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Relabels the boxes for dates and empties both, so counters typed earlier are never read as
    ''' dates. It runs on every change of X_Data, whether it becomes checked or unchecked.
    ''' </summary>
    Private Sub X_Data_CheckedChanged(sender As Object, e As EventArgs) Handles X_Data.CheckedChanged
        lbl_Inicio.Text = "Data Inicial"
        lbl_Final.Text = "Data Final"

        txt_DtInicial.Text = ""
        txt_DtFinal.Text = ""

        txt_DtInicial.Focus()
    End Sub
    ''' <summary>
    ''' Relabels the boxes for reduction counters and empties both, so dates typed earlier are never
    ''' read as counters. It runs on every change of X_Reducao.
    ''' </summary>
    Private Sub X_Reducao_CheckedChanged(sender As Object, e As EventArgs) Handles X_Reducao.CheckedChanged
        lbl_Inicio.Text = "Redução Inicial"
        lbl_Final.Text = "Redução Final"

        txt_DtInicial.Text = ""
        txt_DtFinal.Text = ""

        txt_DtInicial.Focus()
    End Sub

    Private Sub X_GerarArquivo_Click(sender As Object, e As EventArgs)
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub
    ''' <summary>
    ''' Ticking this box unticks the other two, and unticking it ticks the other two. Click runs
    ''' after the CheckBox has already toggled Checked, and setting Checked from code raises no
    ''' Click, so the three handlers never trigger one another. For example, ticking Cotepe and then
    ''' unticking it leaves MFD and TDM checked.
    ''' </summary>
    Private Sub X_GerarArquivo_Cotepe_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_Cotepe.Click
        If X_GerarArquivo_Cotepe.Checked Then
            X_GerarArquivo_CotepeMFD.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_CotepeMFD.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule applied to the MFD box.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeMFD_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_CotepeMFD.Click
        If X_GerarArquivo_CotepeMFD.Checked Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeTDM.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeTDM.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Same rule applied to the TDM box.
    ''' </summary>
    Private Sub X_GerarArquivo_CotepeTDM_Click(sender As Object, e As EventArgs) Handles X_GerarArquivo_CotepeTDM.Click
        If X_GerarArquivo_CotepeTDM.Checked Then
            X_GerarArquivo_Cotepe.Checked = False
            X_GerarArquivo_CotepeMFD.Checked = False
        Else
            X_GerarArquivo_Cotepe.Checked = True
            X_GerarArquivo_CotepeMFD.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of X_Simplificada, disabling the export group and clearing all three
    ''' export boxes. Export choices left from earlier therefore cannot send a later complete
    ''' reading to Arquivo_MFD.
    ''' </summary>
    Private Sub X_Simplificada_CheckedChanged(sender As Object, e As EventArgs) Handles X_Simplificada.CheckedChanged
        gb_Tipo_Arquivo.Enabled = False
        X_GerarArquivo_Cotepe.Checked = False
        X_GerarArquivo_CotepeMFD.Checked = False
        X_GerarArquivo_CotepeTDM.Checked = False
    End Sub
    ''' <summary>
    ''' Only re-enables the export group; the boxes cleared by the simplified choice stay unticked
    ''' until the user ticks one again.
    ''' </summary>
    Private Sub X_Completa_CheckedChanged(sender As Object, e As EventArgs) Handles X_Completa.CheckedChanged
        gb_Tipo_Arquivo.Enabled = True
    End Sub
End Class
