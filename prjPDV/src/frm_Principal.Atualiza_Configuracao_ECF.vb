' Refreshes the encrypted printer serial number and grand total kept in ConfigECF.txt beside the
' executable, and finishes a TEF card transaction by printing its receipts and then confirming or
' cancelling it. Atualiza_Configuracao_ECF reads both values through the printer library that
' matches Variaveis.Codigo_Modelo_Impressora and leaves them in the shared Variaveis.Nr_Fabricacao
' and Vl_GT. It then rewrites the file with those two entries first and keeps the other lines.
' When the serial reads as EMULADOR, the grand total is set to 0 and the printer is not asked for
' it. ImprimirTEF clears the printer's TEF transaction list whichever way the receipt printing
' goes.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports BLL
Imports Componentes
Imports Nullables.NullableExtensions
Imports Mivorio.Modelos.Impressoras
Imports Microsoft.VisualBasic
Imports System.Runtime.Remoting.Metadata.W3cXsd2001

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    Public Sub Atualiza_Configuracao_ECF()

        ' With no configuration file, the user is told and the method returns before any printer
        ' is queried.
        If Not System.IO.File.Exists(My.Application.Info.DirectoryPath & "\ConfigECF.txt") Then
            MsgBox("FALHA AO ATUALIZAR CONFIGURAÇÃO DO ECF!" & vbNewLine &
                   "ARQUIVO DE CONFIGURAÇÃO DO ECF NÃO EXISTE.", MsgBoxStyle.Critical, My.Application.Info.Title)
            Exit Sub
        End If

        Dim Ln_Linhas() As String
        Dim Ln_Campos_Lidos() As String
        Dim Ln_Escrever As System.IO.StreamWriter
        ' This starts at 9, so the first exception raises it to 10 and the Catch shows the message
        ' at once instead of jumping back to Tentar. Each lower starting value would allow one
        ' more pass.
        Dim intTentativas As Long = 9

Tentar:
        Try
            lbl_Produto.Text = "Atualizando Configuração do ECF."
            Dim WsCrypto As New Cryptografia

            ' Recuperar informações 

            Select Case Variaveis.Codigo_Modelo_Impressora
                ' This model is read through the ImpressoraECF object rather than a DLL call. The
                ' serial is compared exactly, without Trim.
                Case ModeloImpressora.Pririro
                    Variaveis.Nr_Fabricacao = Variaveis.ImpressoraECF.Informacao.NumeroSerie
                    If Variaveis.Nr_Fabricacao = "EMULADOR" Then
                        Vl_GT = 0
                        GoTo Continuar
                    End If
                    Vl_GT = Variaveis.ImpressoraECF.Informacao.GrandeTotal

                ' Both queries use rRetornarInformacao_ECF_Daruma with an index in iComando: 78
                ' for the serial and 1 for the grand total. The response strings are pre-filled
                ' with spaces to 21 and 18 characters and trimmed afterwards. A return other than
                ' 1 is reported, but the code still goes on with whatever the buffer holds.
                Case ModeloImpressora.Daruma

                    Dim bResp As String = Space(21)
                    Dim iComando As String = 78
                    Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(iComando, bResp)
                    If Variaveis.iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    Variaveis.Nr_Fabricacao = Trim(bResp)
                    If Trim(Variaveis.Nr_Fabricacao) = "EMULADOR" Then
                        Vl_GT = 0
                    Else
                        Vl_GT = Space(18)
                        Dim Retorno As String = Space(18)

                        iComando = 1
                        Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(iComando, Retorno)
                        If Variaveis.iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                        Vl_GT = Trim(Retorno)
                        Retorno = vbNullString
                    End If

                    bResp = vbNullString

                ' Both models share the FiscNet path, which fills Nr_Fabricacao and then Vl_GT
                ' through its first argument. Vl_GT is reset to an empty string before the grand
                ' total read.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    Urano_ECF.FiscNet_Obtem_Retornos(Variaveis.Nr_Fabricacao, "Atualiza Configuracao ECF", "LeTexto", "NomeTexto", "NumeroSerieECF", 7, True)
                    If Trim(Variaveis.Nr_Fabricacao) = "EMULADOR" Then
                        Vl_GT = 0
                        GoTo Continuar
                    End If

                    Vl_GT = ""
                    Urano_ECF.FiscNet_Obtem_Retornos(Vl_GT, "Atualiza Configuracao ECF", "LeMoeda", "NomeDadoMonetario", "GT", 7, True)
                ' Here a return of 0 means success, unlike the other libraries, which expect 1.
                ' The serial is the first 20 characters of a 108-character data block.
                Case ModeloImpressora.Epson
                    Dim Retorno As String = Space(108)
                    Variaveis.iRetorno = EPSON_Obter_Dados_Impressora(Retorno)
                    If Not Variaveis.iRetorno = 0 Then
                        Epson_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - EPSON_Obter_Dados_Impressora")
                    End If
                    Variaveis.Nr_Fabricacao = Mid(Retorno, 1, 20)

                    If Trim(Variaveis.Nr_Fabricacao) = "EMULADOR" Then
                        Vl_GT = 0
                    Else
                        Vl_GT = Space(18)
                        Variaveis.iRetorno = EPSON_Obter_GT(Vl_GT)
                        If Not Variaveis.iRetorno = 0 Then
                            Epson_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - EPSON_Obter_GT")
                        End If
                    End If

                    Retorno = vbNullString

                ' ElginX5, Sweda and PririroUsb follow one pattern: a 20-space serial buffer, an
                ' 18-space grand total buffer and 1 as success. The serial is compared with
                ' EMULADOR untrimmed, so it matches only when the buffer holds exactly that text.
                Case ModeloImpressora.ElginX5
                    Variaveis.Nr_Fabricacao = Space(20)
                    Variaveis.iRetorno = Elgin_NumeroSerie(Variaveis.Nr_Fabricacao)
                    If Not Variaveis.iRetorno = 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - Elgin_NumeroSerie")
                    End If

                    If Variaveis.Nr_Fabricacao = "EMULADOR" Then
                        Vl_GT = 0
                        GoTo Continuar
                    End If

                    Vl_GT = Space(18)
                    Variaveis.iRetorno = Elgin_GrandeTotal(Vl_GT)
                    If Not Variaveis.iRetorno = 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - Elgin_GrandeTotal")
                    End If

                Case ModeloImpressora.Sweda
                    Variaveis.Nr_Fabricacao = Space(20)
                    Variaveis.iRetorno = ECF_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - ECF_NumeroSerieMFD")
                    End If

                    If Variaveis.Nr_Fabricacao = "EMULADOR" Then
                        Vl_GT = 0
                        GoTo Continuar
                    End If

                    Vl_GT = Space(18)
                    Variaveis.iRetorno = ECF_GrandeTotal(Vl_GT)
                    If Not Variaveis.iRetorno = 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - ECF_GrandeTotal")
                    End If

                Case ModeloImpressora.PririroUsb
                    Variaveis.Nr_Fabricacao = Space(20)
                    Variaveis.iRetorno = Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                    If Not Variaveis.iRetorno = 1 Then
                        Pririro_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - Pririro_FI_NumeroSerie", False)
                    End If

                    If Variaveis.Nr_Fabricacao = "EMULADOR" Then
                        Vl_GT = 0
                        GoTo Continuar
                    End If

                    Vl_GT = Space(18)
                    Variaveis.iRetorno = Pririro_FI_GrandeTotal(Vl_GT)
                    If Not Variaveis.iRetorno = 1 Then
                        Pririro_Verifica_iRetorno_Impressora("Atualiza Configuracao ECF - " & vbNewLine, False)
                    End If

            End Select

' Reached after the Select or by GoTo. A model that matches no Case leaves Nr_Fabricacao and Vl_GT
' as they were, and those values are written.
Continuar:

            ' The file is read before the writer opens it, because a StreamWriter with append set
            ' to False truncates it.
            Ln_Linhas = System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\ConfigECF.txt")
            Ln_Escrever = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\ConfigECF.txt", False, System.Text.Encoding.ASCII)
            ' The two entries always become the first lines. For example, a file holding "Porta:
            ' COM1" and "GT ECF Conectada: x" is rewritten as the serial line, the GT line, then
            ' "Porta: COM1".
            Ln_Escrever.WriteLine("Serie ECF Conectada: " & WsCrypto.clsCrypto(Variaveis.Nr_Fabricacao, True))
            Ln_Escrever.WriteLine("GT ECF Conectada: " & WsCrypto.clsCrypto(Vl_GT, True))

            For Each Campo In Ln_Linhas
                ' Every other line is written back as it was read, a line with no colon or an
                ' empty one included.
                Ln_Campos_Lidos = Split(Campo.ToString, ":")
                ' Only the text before the first colon is compared, after trimming, so old serial
                ' and GT entries anywhere in the file are dropped.
                If Trim(Ln_Campos_Lidos(0)) <> "Serie ECF Conectada" And
                   Trim(Ln_Campos_Lidos(0)) <> "GT ECF Conectada" Then
                    Ln_Escrever.WriteLine(Campo)
                End If
            Next

            Ln_Escrever.Close()

            WsCrypto = Nothing
            Ln_Campos_Lidos = Nothing

        Catch ex As Exception

            ' After a failure, the method waits half a second and then retries the whole printer
            ' query and rewrite from Tentar.
            intTentativas += 1
            System.Threading.Thread.Sleep(500)

            ' Ln_Escrever is still Nothing when the failure came before the writer opened; the
            ' empty Catch absorbs the resulting error.
            Try
                Ln_Escrever.Close()
                Ln_Escrever = Nothing
            Catch

            End Try

            Try
                Ln_Escrever = Nothing
                Ln_Escrever.Close()
            Catch

            End Try

            ' Once the count reaches 10, the error message and the method name are shown and the
            ' method ends without writing.
            If intTentativas >= 10 Then
                MsgBox("Falha ao Atualizar Configuração do ECF!" & vbNewLine &
                       "Motivo: " & ex.Message & vbNewLine &
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & vbNewLine &
                       "TENTE NOVAMENTE!", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                GoTo Tentar
            End If
        End Try

        Ln_Escrever = Nothing
        intTentativas = 0

    End Sub


    ''' <summary>
    ''' When the receipts print, the transaction is confirmed. Otherwise, the advance data is
    ''' deleted and the transaction is left unconfirmed and cancelled, in that order.
    ''' </summary>
    Private Sub ImprimirTEF()
        If Imprimir_ComprovantesTEF(False) Then
            Confirmar_TransacaoTEF()
        Else
            Excluir_Dados_Adiantamento()

            Nao_Confirmar_TransacaoTEF()
            Cancelar_TransacaoTEF()
        End If
        st_Status.Text = "Aguarde... Limpando Transações TEF."
        lbl_Produto.Text = "Aguarde... Limpando Transações TEF."

        ' This runs after both branches, so the printer's TEF list is cleared whether the
        ' transaction was confirmed or cancelled.
        Variaveis.ImpressoraECF.TEF.ClearTransacoes()

        st_Status.Text = "Pronto."
        lbl_Produto.Text = "Pronto."
    End Sub
End Class
