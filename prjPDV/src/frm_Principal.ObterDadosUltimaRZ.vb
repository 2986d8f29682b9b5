' Writes the last Z reduction of the fiscal printer to a text file beside the program and opens
' that file; it also handles several other menu and status-bar clicks of the main PDV form. The
' reduction handler picks one branch by Codigo_Modelo_Impressora. Each branch reads its values
' through that model's own driver calls, often into preallocated string buffers, and writes them
' as pairs of lines: a label, then its value. In several branches a failed driver call ends the
' handler early. Several of the other handlers first refuse when Get_Cupom_Aberto reports an open
' coupon, and every handler sends any exception to Trata_Erros with the message and the method
' name.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Mivorio.Empresarial.DBO
Imports System.Management
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Windows

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Controle de Janelas"

    ''' <summary>
    ''' Builds the reduction file in a fixed order: remove the old file, write the current model's
    ''' block inside a Using, optionally replace the file from the C: root, then open it. An Exit
    ''' Sub inside a branch still disposes the writer through End Using. In the Daruma, Urano and
    ''' Sweda branches those exits happen before any WriteLine, so the file is left empty and is
    ''' never opened.
    ''' </summary>
    Private Sub mnu_Programar_ECF_ObterDadosUltimaRZ_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_ObterDadosUltimaRZ.Click
        Try
            Dim NomeArquivo As String
            Dim Numero_Reducao As String
            Dim Cro As String
            Dim Coo As String
            Dim TextoDadosReducao() As String
            Dim strDadosUltimaReducaoMFD As String
            Dim dtDataReducao As String
            Dim dtHoraReducao As String
            Dim DadosUltimaReducao As String
            Dim COO_Final_Reduzido As String ' COO ATÉ A ULTIMA REDUÇÃO
            Dim COO_Inicio_Reducao As String ' COO DO INICIO DA REDUÇÃO
            Dim sRetorno As String


            ' The same absolute path is rebuilt by hand further down, in the C: root check and in
            ' Process.Start, so all three places must change together.
            NomeArquivo = My.Application.Info.DirectoryPath + "\Arquivos\DADOS_ULTIMA_REDUCAO_Z.txt"
            ' The folder beside the program, created as the PAF-ECF files' folder is.
            If Not IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Arquivos") Then IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Arquivos")
            ' StreamWriter with append False would truncate the file anyway. The delete only makes
            ' sure no earlier content survives if the writer fails to open.
            If IO.File.Exists(NomeArquivo) Then
                IO.File.Delete(NomeArquivo)
            End If

            ' These start empty so that any branch that never assigns one writes a blank value
            ' line under its label instead of failing.
            Dim DataMovimento As String = String.Empty
            Dim DataReducao As String = String.Empty
            Dim Hora_Reducao As String = String.Empty
            Dim TotalOperacaoNaoFiscal As String = String.Empty
            Dim TotalLiquido As String = String.Empty
            Dim Operacoes_Nao_Fiscais_Canceladas As String = String.Empty
            Dim Operacoes_Nao_Fiscais_Descontos As String = String.Empty
            Dim Operacoes_Nao_Fiscais_Acrescimos As String = String.Empty
            Dim TotalBruto As String = String.Empty
            Dim TotalCancelado As String = String.Empty
            Dim TotalDescontos As String = String.Empty
            Dim Contador_Reducao As String = String.Empty
            Dim Contador_ReinicioOperacao As String = String.Empty
            Dim Cancelamento_ICMS As String = String.Empty
            Dim Desconto_ICMS As String = String.Empty
            Dim Total_Desconto_ISSQN As String = String.Empty


            ' The file is ASCII, so accented characters in labels such as "DATA REDUÇÃO Z" and in
            ' any driver text are written as '?'.
            Using sw As New StreamWriter(NomeArquivo, _
                             False, _
                             Encoding.ASCII)

            ' Only the listed models write anything. For any other value of
            ' Codigo_Modelo_Impressora the file is created empty and then opened.
            Select Case Codigo_Modelo_Impressora
                ' The Pririro branch reads values through the
                ' ImpressoraECF.Informacao.DadosUltimaReducao object instead of raw buffers.
                ' Totals that are needed again below are kept in locals so that the sums can reuse
                ' them.
                Case Is = ModeloImpressora.Pririro
                    sw.WriteLine("TOTALIZADOR GERAL")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.GrandeTotal)
                    sw.WriteLine("TOTALIZADOR CANCELAMENTO")
                    TotalCancelado = ImpressoraECF.Informacao.DadosUltimaReducao.CancelamentoTotal
                    sw.WriteLine(TotalCancelado)
                    sw.WriteLine("TOTALIZADOR DESCONTO")
                    TotalDescontos = ImpressoraECF.Informacao.DadosUltimaReducao.DescontoTotal
                    sw.WriteLine(TotalDescontos)
                    sw.WriteLine("TOTALIZADOR VALOR BRUTO")
                    TotalBruto = ImpressoraECF.Informacao.DadosUltimaReducao.VendaBruta
                    sw.WriteLine(TotalBruto)

                    sw.WriteLine("VALOR ICMS ST")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.SubstituicaoICMS)
                    sw.WriteLine("VALOR ICMS ISENTO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.IsencaoICMS)
                    sw.WriteLine("VALOR ICMS NAO INCIDENCIA")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.NaoIncidenciaICMS)
                    sw.WriteLine("VALOR ICMS CANCELAMENTOS")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.CancelamentoICMS)
                    sw.WriteLine("VALOR ICMS DESCONTOS")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.DescontoICMS)
                    sw.WriteLine("VALOR ICMS ACRESCIMO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.AcrescimoICMS)

                    sw.WriteLine("VALOR ISSQN ST")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.SubstituicaoISSQN)
                    sw.WriteLine("VALOR ISSQN ISENTO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.IsencaoISSQN)
                    sw.WriteLine("VALOR ISSQN NAO ICIDENCIA")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.NaoIncidenciaISSQN)
                    sw.WriteLine("VALOR ISSQN DESCONTO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.DescontoISSQN)
                    sw.WriteLine("VALOR ISSQN ACRESCIMO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.AcrescimoISSQN)
                    sw.WriteLine("VALOR ISSQN CANCELADO")
                    sw.WriteLine(ImpressoraECF.Informacao.DadosUltimaReducao.CancelamentoISSQN)

                    '****************************************************************************
                    '*                          OPERACOES NÃO FISCAIS                           *
                    '****************************************************************************

                    sw.WriteLine("VALOR TOTAL OPERACAO NAO FISCAIS CANCELADAS")
                    Operacoes_Nao_Fiscais_Canceladas = ImpressoraECF.Informacao.DadosUltimaReducao.CancelamentosNaoFiscais
                    sw.WriteLine(Operacoes_Nao_Fiscais_Canceladas)
                    sw.WriteLine("VALOR TOTAL OPERACAO NAO FISCAIS DESCONTOS")
                    Operacoes_Nao_Fiscais_Descontos = ImpressoraECF.Informacao.DadosUltimaReducao.DescontosNaoFiscais
                    sw.WriteLine(Operacoes_Nao_Fiscais_Descontos)
                    sw.WriteLine("VALOR TOTAL OPERACAO NAO FISCAIS ACRESCIMOS")
                    Operacoes_Nao_Fiscais_Acrescimos = ImpressoraECF.Informacao.DadosUltimaReducao.AcrescimosNaoFiscais
                    sw.WriteLine(Operacoes_Nao_Fiscais_Acrescimos)
                    sw.WriteLine("VALOR TOTAL OPERACAO NAO FISCAIS")
                    ' The three non-fiscal amounts are all added together, discounts included. For
                    ' example, 2 cancelled, 1 discount and 0.5 surcharge give 3.5. CDbl parses
                    ' with the current culture, and the Double is turned back into a string on
                    ' assignment.
                    TotalOperacaoNaoFiscal = CDbl(Operacoes_Nao_Fiscais_Canceladas) _
                                                 + CDbl(Operacoes_Nao_Fiscais_Descontos) _
                                                 + CDbl(Operacoes_Nao_Fiscais_Acrescimos)
                    sw.WriteLine(TotalOperacaoNaoFiscal)

                    sw.WriteLine("VALOR VENDA LIQUIDA")
                    ' Net sales are gross minus cancellations minus discounts. For example, 100
                    ' gross, 10 cancelled and 5 discounts give 85.
                    TotalLiquido = CDbl(TotalBruto) - CDbl(TotalCancelado) - CDbl(TotalDescontos)
                    sw.WriteLine(TotalLiquido)

                    ' When the movement date equals the fixed date in this comparison, the
                    ' timestamp of the last reduction is written instead. Otherwise the movement
                    ' date reported for the reduction is used.
                    If ImpressoraECF.Informacao.DadosUltimaReducao.DataMovimento = CDate("01/01/2001") Then
                        DataMovimento = ImpressoraECF.Informacao.DataHoraUltimaReducao
                    Else
                        DataMovimento = ImpressoraECF.Informacao.DadosUltimaReducao.DataMovimento
                    End If

                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(DataMovimento)
                    ' Close flushes the file before End Using runs. Disposing a StreamWriter that
                    ' is already closed does nothing more.
                    sw.Close()
                Case Is = ModeloImpressora.Daruma 'DARUMA
                    Dim TipoRetornoReducao As String
                    Dim DadosRZ As String = String.Empty

                    DadosUltimaReducao = String.Empty

                    ' Each Space call sets the buffer length the Daruma calls fill. DadosRZ must
                    ' hold the whole ';'-separated record that is split below.
                    DadosUltimaReducao = Space(1164)
                    DadosRZ = Space(1209)
                    DataReducao = Space(8)
                    Hora_Reducao = Space(6)
                    Contador_Reducao = Space(4)
                    Contador_ReinicioOperacao = Space(4)

                    Cancelamento_ICMS = Space(13)
                    Desconto_ICMS = Space(13)
                    Total_Desconto_ISSQN = Space(13)

                    ' For Daruma a result of 1 means success. Any other result is shown by
                    ' DarumaFramework_Mostrar_Retorno_ECF, and when that returns False the handler
                    ' stops.
                    iRetorno = rRetornarDadosReducaoZ_ECF_Daruma(DadosRZ)
                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            Exit Sub
                        End If
                    End If

                    ' Field positions are zero-based after the split. The record must have at
                    ' least 29 fields, or the indexing below throws and the Catch reports it.
                    TextoDadosReducao = Split(DadosRZ, ";", , CompareMethod.Binary)

                    ' This call overwrites DataReducao and Hora_Reducao. They are later written
                    ' together, separated by a space, under DATA REDUCAO Z.
                    iRetorno = rDataHoraImpressora_ECF_Daruma(DataReducao, Hora_Reducao)
                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            Exit Sub
                        End If
                    End If

                    ' Fields 28, 27, 5, 3 and 4 of the split record fill the counters and the
                    ' ICMS/ISSQN totals that are written below under their own labels.
                    Contador_Reducao = TextoDadosReducao(28)
                    Contador_ReinicioOperacao = TextoDadosReducao(27)
                    Cancelamento_ICMS = TextoDadosReducao(05)
                    Desconto_ICMS = TextoDadosReducao(03)
                    Total_Desconto_ISSQN = TextoDadosReducao(04)

                    ' TipoRetornoReducao is a String, so the number is stored as the text "140"
                    ' and is passed that way to rRetornarInformacao_ECF_Daruma.
                    TipoRetornoReducao = 140

                    ' The result of this call goes into DadosUltimaReducao, which is written under
                    ' TOTALIZADORES GERAIS. It follows the same rule: result 1 is success,
                    ' otherwise the display routine decides whether to go on.
                    iRetorno = rRetornarInformacao_ECF_Daruma(TipoRetornoReducao, DadosUltimaReducao)
                    If iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(iRetorno) Then
                            Exit Sub
                        End If
                    End If


                    ' Nothing is written until all three Daruma calls have passed, so a stop
                    ' leaves the file empty.
                    sw.WriteLine("CONTADOR DA REDUCAO")
                    sw.WriteLine(Contador_Reducao)


                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(DadosRZ)

                    sw.WriteLine("CONTADOR DE REINICIO")
                    sw.WriteLine(Contador_ReinicioOperacao)

                    sw.WriteLine("VALOR CANCELAMENTOS ICMS")
                    sw.WriteLine(Cancelamento_ICMS)

                    sw.WriteLine("VALOR DESCONTOS ICMS")
                    sw.WriteLine(Desconto_ICMS)

                    sw.WriteLine("VALOR DESCONTOS ISSQN")
                    sw.WriteLine(Total_Desconto_ISSQN)


                    sw.WriteLine("TOTALIZADORES GERAIS")
                    sw.WriteLine(DadosUltimaReducao)
                    sw.WriteLine("DATA REDUCAO Z")
                    sw.WriteLine(DataReducao & " " & Hora_Reducao)
                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(DataMovimento)
                    sw.Close()
                ' The Urano and ElginFitPadraoFiscnet models share this branch. Every value is
                ' read by name through FiscNet_Obtem_Retornos, and a False result ends the handler
                ' before anything is written.
                Case Is = ModeloImpressora.Urano, Is = ModeloImpressora.ElginFitPadraoFiscnet 'URANO
                    strDadosUltimaReducaoMFD = String.Empty
                    Numero_Reducao = String.Empty
                    dtDataReducao = String.Empty
                    dtHoraReducao = String.Empty
                    COO_Final_Reduzido = String.Empty
                    COO_Inicio_Reducao = String.Empty
                    Cro = String.Empty
                    Coo = String.Empty

                    ' The full reduction text is read first, because the movement date is cut out
                    ' of it below.
                    If Not FiscNet_Obtem_Retornos(strDadosUltimaReducaoMFD, "Gera Movimento Redução Z", "LeTexto", "NomeTexto", "DadosUltimaReducaoZ", 7, True) Then
                        Exit Sub
                    End If

                    ' The reduction counter CRZ is read before the indexed names "DataReducao[n]"
                    ' and "HoraReducao[n]", which need it as their index.
                    If Not FiscNet_Obtem_Retornos(Numero_Reducao, "Gera Movimento Redução Z", "LeInteiro", "NomeInteiro", "CRZ", 7, True) Then
                        Exit Sub
                    End If

                    If Not FiscNet_Obtem_Retornos(dtDataReducao, "Gera Movimento Redução Z", "LeData", "NomeData", "DataReducao[" & Numero_Reducao & "]", 7, True) Then
                        Exit Sub
                    End If

                    If Not FiscNet_Obtem_Retornos(dtHoraReducao, "Gera Movimento Redução Z", "LeHora", "NomeHora", "HoraReducao[" & Numero_Reducao & "]", 7, True) Then
                        Exit Sub
                    End If

                    ' Characters 583–584, 585–586 and 587–588 of the reduction text (Mid is
                    ' 1-based) are joined with slashes into a short date. The text must be at
                    ' least 588 characters long for all three parts to be present.
                    DataMovimento = Mid(strDadosUltimaReducaoMFD, 583, 2) & "/" & Mid(strDadosUltimaReducaoMFD, 585, 2) & "/" & Mid(strDadosUltimaReducaoMFD, 587, 2)

                    ' CDate reads the joined text using the current culture's date order.
                    ' Formatting as dd/MM/yyyy then gives four-digit years. Text that is not a
                    ' date throws and lands in the Catch.
                    DataMovimento = Format(CDate(DataMovimento), "dd/MM/yyyy")

                    ' Numero_Reducao is a string, so "- 1" converts it to a number. For example,
                    ' "15" builds "COOReducao[14]", and that value is stored in
                    ' COO_Final_Reduzido.
                    If Not FiscNet_Obtem_Retornos(COO_Final_Reduzido, "Gera Movimento Redução Z", "LeInteiro", "NomeInteiro", "COOReducao[" & Numero_Reducao - 1 & "]", 7, True) Then
                        Exit Sub
                    End If

                    If Not FiscNet_Obtem_Retornos(COO_Inicio_Reducao, "Gera Movimento Redução Z", "LeInteiro", "NomeInteiro", "COOReducao[" & Numero_Reducao & "]", 7, True) Then
                        Exit Sub
                    End If

                    If Not FiscNet_Obtem_Retornos(Cro, "Gera Movimento Redução Z", "LeInteiro", "NomeInteiro", "CRO", 7, True) Then
                        Exit Sub
                    End If

                    If Not FiscNet_Obtem_Retornos(Coo, "Gera Movimento Redução Z", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                        Exit Sub
                    End If

                    ' The COO pair below is written as the value for reduction n-1 first, then the
                    ' value for reduction n, separated by one space.
                    sw.WriteLine("NUMERO DA REDUCAO")
                    sw.WriteLine(Numero_Reducao)

                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(strDadosUltimaReducaoMFD)

                    sw.WriteLine("COO INCIAL E COO FINAL")
                    sw.WriteLine(COO_Final_Reduzido & " " & COO_Inicio_Reducao)

                    sw.WriteLine("CONTADOR DE REINICIO")
                    sw.WriteLine(Cro)

                    sw.WriteLine("CONTADOR DE COO")
                    sw.WriteLine(Coo)

                    sw.WriteLine("DATA REDUCAO Z")
                    sw.WriteLine(dtDataReducao & " " & dtHoraReducao)
                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(DataMovimento)
                    sw.Close()
                ' In the Epson branch, a non-zero result means failure.
                Case Is = ModeloImpressora.Epson 'EPSON
                    Dim Dados_Reducao As String = String.Empty
                    Dim Total_Cancelados As String = String.Empty
                    Dim Total_Acrescimos As String = String.Empty
                    Dim Total_Descontos As String = String.Empty
                    Dim Total_Brutos As String = String.Empty

                    ' The buffer lengths are the sizes the EPSON calls fill.
                    Total_Cancelados = Space(51)
                    Total_Acrescimos = Space(51)
                    Total_Descontos = Space(51)
                    Total_Brutos = Space(17)
                    Dados_Reducao = Space(1168)

                    ' Only this first call reports a failure and carries on. Each of the following
                    ' four calls reports and then ends the handler.
                    iRetorno = EPSON_Obter_Dados_Ultima_RZ(Dados_Reducao)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("EPSON_Obter_Dados_Ultima_RZ")
                    End If

                    iRetorno = EPSON_Obter_Total_Cancelado(Total_Cancelados)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Gera Movimento Z - EPSON_Obter_Total_Cancelado")
                        Exit Sub
                    End If

                    iRetorno = EPSON_Obter_Total_Acrescimos(Total_Acrescimos)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Gera Movimento Z - EPSON_Obter_Total_Acrescimos")
                        Exit Sub
                    End If

                    iRetorno = EPSON_Obter_Total_Descontos(Total_Descontos)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Gera Movimento Z - EPSON_Obter_Total_Descontos")
                        Exit Sub
                    End If

                    iRetorno = EPSON_Obter_Total_Bruto(Total_Brutos)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Gera Movimento Z - EPSON_Obter_Total_Bruto")
                        Exit Sub
                    End If

                    ' The Epson block writes the raw driver strings unchanged, buffer padding
                    ' included, and has no date lines.
                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(Dados_Reducao)

                    sw.WriteLine("TOTAL CANCELADOS")
                    sw.WriteLine(Total_Cancelados)

                    sw.WriteLine("TOTAL ACRESCIMOS")
                    sw.WriteLine(Total_Acrescimos)

                    sw.WriteLine("TOTAL DESCONTOS")
                    sw.WriteLine(Total_Descontos)

                    sw.WriteLine("TOTAL BRUTO")
                    sw.WriteLine(Total_Brutos)

                    sw.Close()

                ' The ElginX5 branch makes three calls and writes their buffers as they are. The
                ' results stored in iRetorno are not checked.
                Case Is = ModeloImpressora.ElginX5 'ELGIN
                    Dim DadosReducaoZ As String = String.Empty
                    Dim DataMov As String = String.Empty
                    Dim HoraMov As String = String.Empty
                    Dim sDataMovimentoUltimaReducao As String = String.Empty

                    ' Each buffer is sized before the call, because the driver writes into the
                    ' existing string.
                    DataMov = Space(6)
                    HoraMov = Space(6)
                    sDataMovimentoUltimaReducao = Space(6)
                    DadosReducaoZ = Space(1242)

                    ' Each call overwrites iRetorno, so only the last result is kept, and nothing
                    ' tests it.
                    iRetorno = Elgin_DadosUltimaReducaoMFD(DadosReducaoZ)
                    iRetorno = Elgin_DataHoraReducao(DataMov, HoraMov)
                    iRetorno = Elgin_DataMovimentoUltimaReducaoMFD(sDataMovimentoUltimaReducao)

                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(DadosReducaoZ)

                    sw.WriteLine("DATA E HORA DO MOVIMENTO")
                    sw.WriteLine(DataMov & " " & HoraMov)

                    ' The same DataMov/HoraMov pair is written under both "DATA E HORA DO
                    ' MOVIMENTO" and "DATA REDUÇÃO Z".
                    sw.WriteLine("DATA REDUÇÃO Z")
                    sw.WriteLine(DataMov & " " & HoraMov)

                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(sDataMovimentoUltimaReducao)

                    sw.Close()

                ' The Sweda branch reads the reduction count and then uses that count to ask for
                ' that reduction's data. In this branch a non-zero result is passed to
                ' Sweda_Verifica_iRetorno_Impressora, which decides whether to stop.
                Case Is = ModeloImpressora.Sweda 'SWEDA
                    Dim NumeroReducao As String = String.Empty
                    Dim DadosReducao As String = String.Empty
                    Dim DataMov As String = String.Empty
                    Dim HoraMov As String = String.Empty
                    Dim COOInicialFinal As String = String.Empty
                    Dim COOFinalUltimaReducao As String = String.Empty
                    Dim Array() As String

                    DataMov = Space(6)
                    HoraMov = Space(6)
                    NumeroReducao = Space(4)
                    COOInicialFinal = Space(6)
                    COOFinalUltimaReducao = Space(6)
                    DadosReducao = Space(2600)

                    ' The result of ECF_NumeroReducoes is overwritten by the next call before
                    ' anything tests it. NumeroReducao is passed on exactly as this call filled
                    ' it.
                    iRetorno = ECF_NumeroReducoes(NumeroReducao)
                    iRetorno = ECF_DadosReducaoMFD(NumeroReducao, DadosReducao)
                    If iRetorno <> 0 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Gera Movimento Z - ECF_DadosUltimaReducaoMFD") Then
                            Exit Sub
                        End If
                    End If

                    iRetorno = ECF_DataHoraReducao(DataMov, HoraMov)
                    If iRetorno <> 0 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Gera Movimento Z - ECF_DataHoraReducao") Then
                            Exit Sub
                        End If
                    End If

                    iRetorno = ECF_InicioFimCOOsMFD(COOInicialFinal, COOFinalUltimaReducao)
                    If iRetorno <> 0 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Gera Movimento Z - ECF_InicioFimCOOsMFD") Then
                            Exit Sub
                        End If
                    End If

                    ' The reduction data is split on commas. The check of field 56 below needs at
                    ' least 57 fields, or it throws into the Catch.
                    Array = Split(DadosReducao, ",", , CompareMethod.Binary)

                    ' DataMov is cut as characters 1–2, 3–4 and 5 onward (Mid stops at the end of
                    ' the 6-character buffer) and joined with slashes.
                    DataReducao = Mid(DataMov, 1, 2) & "/" & Mid(DataMov, 3, 2) & "/" & Mid(DataMov, 5, 4)

                    ' The date is reparsed with CDate under the current culture and rewritten as
                    ' dd/MM/yyyy. Text that cannot be parsed throws and goes to the Catch.
                    DataReducao = Format(CDate(DataReducao), "dd/MM/yyyy")

                    ' If field 56 is "010101", DataMov is written as DATA DO MOVIMENTO; otherwise
                    ' field 56 itself is written.
                    If Array(56) = "010101" Then
                        DataMovimento = DataMov
                    Else
                        DataMovimento = Array(56)
                    End If

                    sw.WriteLine("NUMERO DE REDUCOES")
                    sw.WriteLine(NumeroReducao)

                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(DadosReducao)

                    sw.WriteLine("DATA E HORA DO MOVIMENTO")
                    sw.WriteLine(DataMov & " " & HoraMov)

                    sw.WriteLine("COO INCIAL E COO FINAL")
                    sw.WriteLine(COOInicialFinal & " " & COOFinalUltimaReducao)

                    sw.WriteLine("DATA REDUÇÃO Z")
                    sw.WriteLine(DataReducao)

                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(DataMovimento)

                    sw.Close()

                ' PririroUsb has its own driver calls, separate from the Pririro branch. Its
                ' output layout is the same as ElginX5: raw reduction data, date/time written
                ' twice, then the movement date.
                Case Is = ModeloImpressora.PririroUsb 'PRIRIRO
                    Dim DadosReducaoZ As String = String.Empty
                    Dim DataMov As String = String.Empty
                    Dim HoraMov As String = String.Empty
                    Dim sDataMovimentoUltimaReducao As String = String.Empty

                    ' These preset lengths are the buffers the Pririro calls fill.
                    DadosReducaoZ = Space(1279)
                    DataMov = Space(7)
                    HoraMov = Space(7)
                    sDataMovimentoUltimaReducao = Space(7)

                    ' The three results overwrite one another in iRetorno and are not checked, so
                    ' a failed call still writes whatever is in its buffer.
                    iRetorno = Pririro_FI_DadosUltimaReducaoMFD(DadosReducaoZ)
                    iRetorno = Pririro_FI_DataHoraReducao(DataMov, HoraMov)
                    iRetorno = Pririro_FI_DataMovimentoUltimaReducaoMFD(sDataMovimentoUltimaReducao)

                    sw.WriteLine("DADOS ULTIMA REDUCAO")
                    sw.WriteLine(DadosReducaoZ)

                    sw.WriteLine("DATA E HORA DO MOVIMENTO")
                    sw.WriteLine(DataMov & " " & HoraMov)

                    sw.WriteLine("DATA REDUÇÃO Z")
                    sw.WriteLine(DataMov & " " & HoraMov)

                    sw.WriteLine("DATA DO MOVIMENTO")
                    sw.WriteLine(sDataMovimentoUltimaReducao)

                    sw.Close()
            End Select
            End Using

            sRetorno = Busca_DataHora_Servidor(4)

            ' When a file with the same name exists in the C: root, it replaces the one just
            ' generated. The generated file is deleted first because File.Move does not overwrite.
            If IO.File.Exists("C:\DADOS_ULTIMA_REDUCAO_Z.txt") Then
                IO.File.Delete(My.Application.Info.DirectoryPath + "\Arquivos\DADOS_ULTIMA_REDUCAO_Z.txt")
                IO.File.Move("C:\DADOS_ULTIMA_REDUCAO_Z.txt", My.Application.Info.DirectoryPath + "\Arquivos\DADOS_ULTIMA_REDUCAO_Z.txt")
            End If

            ' Process.Start with a file path opens the file in the shell's default program for
            ' .txt.
            Process.Start(My.Application.Info.DirectoryPath + "\Arquivos\DADOS_ULTIMA_REDUCAO_Z.txt")


        Catch ex As Exception
            ' Every failure in the steps above, including CDbl, CDate and array-index errors, ends
            ' up here with the message and the method name.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Financeiro_BaixaDeTitulos_Click(sender As Object, e As EventArgs) Handles mnu_Financeiro_BaixaDeTitulos.Click
        Try
            ' When Get_Cupom_Aberto returns True, the title write-off form is not opened.
            If Get_Cupom_Aberto(True) Then Exit Sub

            Call CentraFormulario(frm_Financeiro_Baixa_Titulos)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the user's open login record in TBL_USUARIOS_LOGIN and then shows the logon form. The
    ''' logon form is shown whether or not a login record was updated.
    ''' </summary>
    Private Sub st_Logoff_Click(sender As Object, e As EventArgs) Handles st_Logoff.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub
            ' Answering No leaves everything unchanged. The open-coupon check runs before this
            ' question, so the question is not asked while a coupon is open.
            If MsgBox("CONFIRMA REALIZAR LOGOFF DO SISTEMA?" & vbNewLine & "TODAS A JANELAS SERÃO FECHADAS!", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

            ' With no user code above zero, or with a session id of zero, no database row is
            ' touched, but the logon form still opens.
            If Codigo_Usuario > 0 Then
                Dim Cd_Usuario As String
                Dim Dt_Login As String = String.Empty

                If Cd_SPID_BD <> 0 Then
                    ' This filter is reused for both the read and the update. It matches this
                    ' user, this server session id and this application title.
                    Cd_Usuario = "CD_USUARIO = " & Codigo_Usuario & " AND CD_SPID = " & Cd_SPID_BD & " AND DS_APLICATIVO = '" & My.Application.Info.Title & "'"

                    ' Ds_Dateformat picks how the date is passed. With "dmy" the login date is
                    ' read through CONVERT style 113 and the logout is set from the server's
                    ' GETDATE.
                    If Ds_Dateformat = "dmy" Then 'SQL 06
                        Dt_Login = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DT_LOGIN", "TBL_USUARIOS_LOGIN", Cd_Usuario & " AND DT_LOGOUT IS NULL", "CONVERT(CHAR(24), DT_LOGIN, 113)", "", False)
                        ' The update matches the row by its exact login text, so the format read
                        ' back must equal the stored value to the second.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE dbo.TBL_USUARIOS_LOGIN SET DT_LOGOUT = CONVERT(CHAR(24), GETDATE(), 13) WHERE " & Cd_Usuario & " AND DT_LOGIN = '" & Dt_Login & "'")
                    Else ' SQL 10
                        ' In the other date format the login is read without conversion. Both
                        ' dates are then written as yyyy-MM-dd HH:mm:ss, and the logout time comes
                        ' from Busca_DataHora_Servidor(5).
                        Dt_Login = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DT_LOGIN", "TBL_USUARIOS_LOGIN", Cd_Usuario & " AND DT_LOGOUT IS NULL", "", "", False)
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE dbo.TBL_USUARIOS_LOGIN SET DT_LOGOUT = '" & Format(Busca_DataHora_Servidor(5), "yyyy-MM-dd HH:mm:ss") & "' WHERE " & Cd_Usuario & " AND DT_LOGIN = '" & Format(CDate(Dt_Login), "yyyy-MM-dd HH:mm:ss") & "'")
                    End If

                    ' X_Saiu_Logoff is set only after a login row has been closed.
                    X_Saiu_Logoff = True
                End If

            End If

            Call Centra_Pesquisa_Sem_Maximizar(frm_Logon)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ICMS rate programming form, unless a coupon is open.
    ''' </summary>
    Private Sub mnu_OutrasFuncoes_ProgramarAliquotaDeICMS_Click(sender As Object, e As EventArgs) Handles mnu_Programar_ECF_ProgramarAliquotaDeICMS.Click
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub

            ' The shared frm_Chamou is set to this form's name before the rate form is shown.
            frm_Chamou = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Programa_Aliquotas_ICMS)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the DAV/OS import form and then runs ImportarDavOs, in that order.
    ''' </summary>
    Private Sub mnu_Fiscal_AbrirDAVOS_Click(sender As Object, e As EventArgs) Handles mnu_Fiscal_AbrirDAVOS.Click
        Try

            ' A disabled menu item makes the handler do nothing, even if Click is raised some
            ' other way.
            If Not mnu_Fiscal_AbrirDAVOS.Enabled Then Exit Sub
            If Get_Cupom_Aberto(True) Then Exit Sub

            Call Centra_Pesquisa_Sem_Maximizar(frm_Importar_DAV_OS)
            Call ImportarDavOs()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Unlike most of the handlers here, this one does not check for an open coupon. It only
    ''' requires the menu item to be enabled.
    ''' </summary>
    Private Sub mnu_Outras_Funcoes_ConfigurarIndicadorPresenca_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_ConfigurarIndicadorPresenca.Click
        Try
            If Not mnu_Outras_Funcoes_ConfigurarIndicadorPresenca.Enabled Then Exit Sub
            Call Centra_Pesquisa_Sem_Maximizar(frmIdentificadorPresenca)

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a sale by calling Abrir_Cupom_Global(False) for the current printer model.
    ''' </summary>
    Private Sub mnu_Outras_Funcoes_IniciarVenda_Click(sender As Object, e As EventArgs) Handles mnu_Outras_Funcoes_IniciarVenda.Click
        Try
            If Not mnu_Outras_Funcoes_IniciarVenda.Enabled Then Exit Sub

            ' Every listed model makes the same call. Any model value not listed does nothing and
            ' raises no error.
            Select Case Codigo_Modelo_Impressora
                Case Is = ModeloImpressora.Pririro
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.Daruma
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.Urano
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.Epson
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.ElginX5
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.Sweda
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.ElginFitPadraoFiscnet
                    Call Abrir_Cupom_Global(False)
                Case Is = ModeloImpressora.PririroUsb
                    Call Abrir_Cupom_Global(False)
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

#Region "Procedimentos"

#End Region

End Class
