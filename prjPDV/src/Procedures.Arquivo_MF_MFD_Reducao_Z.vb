' Generates the fiscal printer's MF and MFD memory files for a date range, stores them in the
' application's PafEcf folder, signs them with generateEAD and flags the current day's Z-reduction
' row. Control runs through a confirmation box and the loading indicator, then a Select Case on
' Codigo_Modelo_Impressora that picks one printer DLL routine per model. After that come
' Loading_Fim, a check that at least one named file exists, EAD signing, and the database flag
' plus GravarMD5. The code shares module-level state: Codigo_Filial, Codigo_Empresa,
' Cd_Impressora, Nr_Fabricacao_ECF, Nr_Fabricacao, iRetorno and the key pair
' Ds_Chave_Publica/Ds_Chave_Privada. Every file name comes from the printer serial plus the server
' time to the second, so each branch that names both files waits between building the two names.
#Region "Imports"
Imports System.IO

Imports System.Threading
Imports System.Data.SqlClient
Imports System.Reflection
Imports ADODB
Imports DirectShowLib
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.Funcoes
Imports Mivorio.Empresarial.Utilitarios.Funcoes.Comandos
Imports Mivorio.Empresarial.Utilitarios.Funcoes.Mensagens
Imports Mivorio.Empresarial.Utilitarios.Funcoes.MD5
Imports nMivorio.Tools.Componente
Imports Mivorio.Empresarial.Negocios.GerenciadorDeComandosSQL
Imports Mivorio.Empresarial.Negocios.Utilidades.Abstracoes
Imports Mivorio.Empresarial.DBO


#End Region

Partial Module Procedures

#Region "Impressora Fiscal"

    ''' <summary>
    ''' Dt_Inicio and Dt_Fim arrive as strings. Most branches parse them with CDate, so they must be
    ''' valid dates under the current culture. The Elgin_GeraRFDBinario branch only strips "/" from
    ''' the raw text, and the Pririro_FI_ArquivoMFDPath branch passes the raw strings unchanged.
    ''' </summary>
    Public Sub Arquivo_MF_MFD_Reducao_Z(Dt_Inicio As String, Dt_Fim As String)
        ' Any exception from a file move, a DLL call or a database call jumps straight to the
        ' Catch. Later steps in the block, including Loading_Fim, are then skipped.
        Try

            frm_Principal.st_Status.Text = "Aguarde... PAF-ECF - Requisito XII - Geração de Arquivo MF e MFD."
            frm_Principal.lbl_Produto.Text = "Aguarde... PAF-ECF - Requisito XII - Geração de Arquivo MF e MFD."

            ' The modal box blocks until the operator confirms, so the loading indicator and the
            ' long printer download start only after that.
            MsgBox("CONFORME REQUISITO XII DO PAF-ECF, SERÁ FEITA A GERAÇÃO DO " &
                   "ARQUIVO MF E MFD NA PRIMEIRA REDUÇÃO Z DE CADA MÊS." & vbCr & vbCr &
                   "NÃO DESLIGUE O SEU COMPUTADOR! CASO CONTRÁRIO AS INFORMAÇÕES NÃO " &
                   "SERÃO GERADAS." & vbCr & vbCr &
                   "AGUARDE, POIS O PROCESSO PODE DEMORAR MAIS QUE 5 MIN!", MsgBoxStyle.Information, My.Application.Info.Title)


            ' Loading_Inicia is paired with Loading_Fim after the Select Case, on the normal path
            ' only.
            Call Loading_Inicia()


            frm_Principal.st_Status.Text = "Aguarde... Buscando Razão Social Filial."
            Call Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "",
                                    "DS_FILIAL",
                                    "TBL_EMPRESAS_FILIAIS",
                                    "CD_FILIAL = " & Codigo_Filial, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço Filial."
            Call Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "",
                                    "DS_ENDERECO",
                                    "SEL_EMPRESAS_FILIAIS",
                                    "CD_FILIAL = " & Codigo_Filial, "", "", False)

            Dim Cd_Lancamento As String = ""
            Dim Nome_Arquivo_MF As String = ""
            Dim Nome_Arquivo_MFD As String = ""

            ' Nr_Fabricacao_ECF holds the printer serial from TBL_PDV_IMPRESSORAS and prefixes
            ' every generated file name. The database step near the end filters on Nr_Fabricacao
            ' instead, which is a different variable.
            Nr_Fabricacao_ECF = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "",
                                                    "NR_SERIE",
                                                    "TBL_PDV_IMPRESSORAS",
                                                    "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)

            ' A model with no Case here produces no files, so both names stay "". The existence
            ' check then tests only the PafEcf folder path, File.Exists returns False for a
            ' directory, and the "not generated" status is shown.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    'Pririro
                    Thread.Sleep(1000)
                    ' Builds serial_date_time.txt. For serial "ABC123" at 14:05:09, Format gives
                    ' "ABC123_yyyyMMdd 140509.txt" with the date filled in, and Replace turns the
                    ' space into "_". Any space inside the serial is replaced as well.
                    Nome_Arquivo_MF = Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
                    Nome_Arquivo_MF = Replace(Nome_Arquivo_MF, " ", "_")

                    ' Deleting the target first matters because the copy at the end of this block
                    ' does not overwrite, and File.Copy without overwrite throws IOException when
                    ' the destination exists.
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF) Then
                        File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                    End If

                    ' Stale MFISCAL.MF copies are removed from PafEcf and C:\. After the download,
                    ' any copy found is then from this run, and File.Move, which throws when its
                    ' destination exists, has a free target.
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF") Then
                        File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                    End If

                    If File.Exists("C:\MFISCAL.MF") Then
                        File.Delete("C:\MFISCAL.MF")
                    End If

                    ' The download writes MFISCAL.MF. The three checks that follow look in C:\, in
                    ' the application folder, and in the path made by appending the name with no
                    ' separator.
                    iRetorno = Pririro_FI_DownloadMF("MFISCAL.MF")

                    If File.Exists("C:\MFISCAL.MF") Then
                        File.Move("C:\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "\MFISCAL.MF") Then
                        File.Move(My.Application.Info.DirectoryPath & "\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                    End If
                    ' Because no backslash is inserted, a DirectoryPath of "C:\App" gives
                    ' "C:\AppMFISCAL.MF", a file beside the application folder rather than inside
                    ' it.
                    If File.Exists(My.Application.Info.DirectoryPath & "MFISCAL.MF") Then
                        File.Move(My.Application.Info.DirectoryPath & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                    End If

                    ' Replace turns "MFISCAL.MF" into "MFISCAL.txt", and overwrite is True so a
                    ' previous run's text copy is replaced. If no MFISCAL.MF reached PafEcf, this
                    ' copy throws FileNotFoundException and control goes to the Catch.
                    File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("MFISCAL.MF", ".MF", ".txt"), True)
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.txt") Then
                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                    End If

                    ' The name has one-second resolution, so the eight-second wait makes the MFD
                    ' name differ from the MF name. With equal names, the delete below would
                    ' remove the MF file just produced.
                    Thread.Sleep(8000)

                    Nome_Arquivo_MFD = Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
                    Nome_Arquivo_MFD = Replace(Nome_Arquivo_MFD, " ", "_")

                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD) Then
                        File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                    End If

                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD") Then
                        File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                    End If

                    ' The MFD is downloaded for the parsed date range and then collected from the
                    ' same three candidate locations as the MF.
                    iRetorno = Pririro_FI_DownloadMFD("Download.MFD", "1", CDate(Dt_Inicio), CDate(Dt_Fim), "1")

                    If File.Exists("C:\Download.MFD") Then
                        File.Move("C:\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "\Download.MFD") Then
                        File.Move(My.Application.Info.DirectoryPath & "\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "Download.MFD") Then
                        File.Move(My.Application.Info.DirectoryPath & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                    End If

                    ' Same pattern as for the MF: an overwriting copy to Download.txt, then a
                    ' non-overwriting copy to the timestamped name cleared above.
                    File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("Download.MFD", ".MFD", ".txt"), True)
                    If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\Download.txt") Then
                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\Download.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                    End If

                ' This branch asks rGerarRelatorio_ECF_Daruma for both reports. A return of 1
                ' counts as success; any other code is shown through
                ' DarumaFramework_Mostrar_Retorno_ECF and execution continues anyway.
                Case ModeloImpressora.Daruma
                    'Daruma

                    Nome_Arquivo_MF = Montar_Nome_Arquivo_ECF()
                    ' CDate parses the date, the implicit conversion back to a string uses the
                    ' current culture's short date, and removing "/" gives ddMMyyyy text under a
                    ' dd/MM/yyyy culture.
                    iRetorno = rGerarRelatorio_ECF_Daruma("MF+", "DATAM", Replace(CDate(Dt_Inicio), "/", ""), Replace(CDate(Dt_Fim), "/", ""))
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    ' The wait gives the second Montar_Nome_Arquivo_ECF call a later timestamp
                    ' than the first, so the two names differ.
                    Thread.Sleep(8000)
                    Nome_Arquivo_MFD = Montar_Nome_Arquivo_ECF()
                    iRetorno = rGerarRelatorio_ECF_Daruma("MFD+", "DATAM", Replace(CDate(Dt_Inicio), "/", ""), Replace(CDate(Dt_Fim), "/", ""))
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)

                    ' The routine's outputs appear in the application folder as ATO_MF_DATA.txt
                    ' and ATO_MFD_DATA.txt and are moved into PafEcf under the names built before
                    ' each call.
                    If File.Exists(My.Application.Info.DirectoryPath & "\ATO_MF_DATA.txt") Then
                        File.Move(My.Application.Info.DirectoryPath & "\ATO_MF_DATA.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "\ATO_MFD_DATA.txt") Then
                        File.Move(My.Application.Info.DirectoryPath & "\ATO_MFD_DATA.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                    End If

                ' This branch produces only an MFD file, so Nome_Arquivo_MF stays "". The success
                ' check then depends on the MFD file, and the MF signing failure message is
                ' suppressed by its Nome_Arquivo_MF <> "" test.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    'Urano

                    iRetorno = DLLG2_IniciaDriver(Nr_Porta)

                    ' DLLReadLeMemorias dumps the printer memories to DOWNLOAD.TDM in PafEcf, and
                    ' DLLATO17GeraArquivo then builds the named text file from that dump. Both
                    ' calls must run in this order.
                    iRetorno = DLLReadLeMemorias(Nr_Porta, My.Application.Info.DirectoryPath & "\PafEcf\DOWNLOAD.TDM", Nr_Fabricacao_ECF, "0")

                    Nome_Arquivo_MFD = Montar_Nome_Arquivo_ECF()
                    ' Format already yields yyyyMMdd with no slashes, so each date is passed as
                    ' eight digits. The literal 77 and "TDM" are passed through unchanged.
                    iRetorno = DLLATO17GeraArquivo(My.Application.Info.DirectoryPath & "\PafEcf\DOWNLOAD.TDM",
                                                My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD,
                                                Replace(Format(CDate(Dt_Inicio), "yyyyMMdd"), "/", ""),
                                                Replace(Format(CDate(Dt_Fim), "yyyyMMdd"), "/", ""), 77, "", "TDM")

                ' EPSON_Obter_Dados_MF_MFD runs twice with the same range and base path, 2 then 1
                ' in the fifth argument. Only the second call's return is checked, and here any
                ' non-zero value counts as an error, unlike the other branches, which test for 1.
                Case ModeloImpressora.Epson
                    'Epson

                    iRetorno = EPSON_Obter_Dados_MF_MFD(Replace(CDate(Dt_Inicio), "/", ""), Replace(CDate(Dt_Fim), "/", ""), 0, 65535, 2, 0, My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD")

                    iRetorno = EPSON_Obter_Dados_MF_MFD(Replace(CDate(Dt_Inicio), "/", ""), Replace(CDate(Dt_Fim), "/", ""), 0, 65535, 1, 0, My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD")

                    If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Arq MFD - EPSON_Obter_Dados_MF_MFD")

                    ' The call writes files derived from the base name ArquivoMFD. The _CTP file
                    ' becomes the named MFD file, and the _ESP file is deleted. No MF name is set,
                    ' so only the MFD is signed and reported.
                    Nome_Arquivo_MFD = Montar_Nome_Arquivo_ECF()
                    If File.Exists(My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD_CTP.txt") Then
                        File.Move(My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD_CTP.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                    End If
                    If File.Exists(My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD_ESP.txt") Then
                        File.Delete(My.Application.Info.DirectoryPath & "\PAFECF\ArquivoMFD_ESP.txt")
                    End If

                Case ModeloImpressora.ElginX5
                    'Elgin

                    Dim TotParcial As String = Space(256)
                    ' TotParcial starts as a 256-space buffer for the routine's text output. The
                    ' dates are the caller's strings with "/" removed, with no CDate parsing. A
                    ' return other than 1 is reported and execution continues.
                    iRetorno = Elgin_GeraRFDBinario(Replace(Dt_Inicio, "/", ""), Replace(Dt_Fim, "/", ""),
                                          1, 0, TotParcial)
                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                    '"1= Arquivo Completo (MFD+)."
                    Nome_Arquivo_MFD = Montar_Nome_Arquivo_ECF()
                    TotParcial = My.Application.Info.DirectoryPath & "\PAFECF\" & Nome_Arquivo_MFD

                    ' The routine's file is expected in the application folder as Nr_Fabricacao
                    ' plus ".txt", not Nr_Fabricacao_ECF, and is moved into PafEcf under the new
                    ' name.
                    If File.Exists(My.Application.Info.DirectoryPath & "\" & Nr_Fabricacao & ".txt") Then
                        File.Move(My.Application.Info.DirectoryPath & "\" & Nr_Fabricacao & ".txt", My.Application.Info.DirectoryPath & "\PAFECF\" & Nome_Arquivo_MFD)
                    End If

                ' In this branch the download routines place their output in the fixed folder
                ' below. Each half first empties that folder, so the file taken from it afterwards
                ' belongs to the current download.
                Case ModeloImpressora.Sweda
                    'Sweda

                    If Nome_Arquivo_MF = "" Then
                        ' The folder must already exist: DirectoryInfo.GetFiles throws
                        ' DirectoryNotFoundException otherwise, which ends the run in the Catch.
                        Dim dir As New DirectoryInfo("C:\SWEDA\RFD\S E F A Z - ArqDigital = [CD] & [Transmitir]\")

                        Dim arq() As FileInfo = dir.GetFiles()
                        For Each nome As FileInfo In arq
                            nome.Delete()
                        Next
                        Thread.Sleep(1000)

                        Nome_Arquivo_MF = Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
                        Nome_Arquivo_MF = Replace(Nome_Arquivo_MF, " ", "_")

                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF) Then
                            File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                        End If

                        If File.Exists("C:\MFISCAL.MF") Then
                            File.Delete("C:\MFISCAL.MF")
                        End If

                        ' ECF_DownloadMF returns 1 on success. Other values are reported through
                        ' Sweda_Verifica_iRetorno_Impressora, and the run continues.
                        iRetorno = ECF_DownloadMF("MFISCAL.MF")
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")

                        ' Exit For moves only the first file GetFiles returns into PafEcf under
                        ' the MF name. GetFiles guarantees no order, so this relies on the folder
                        ' having been emptied before the download.
                        Dim files As FileInfo() = dir.GetFiles()
                        For Each fileOriginal As FileInfo In files
                            fileOriginal.MoveTo(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                            Exit For
                        Next


                        ' MFISCAL.MF is also looked for in the same three locations used by the
                        ' branch that calls Pririro_FI_DownloadMF, and copied to its text and
                        ' timestamped forms in the same way.
                        If File.Exists("C:\MFISCAL.MF") Then
                            File.Move("C:\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                        End If
                        If File.Exists(My.Application.Info.DirectoryPath & "\MFISCAL.MF") Then
                            File.Move(My.Application.Info.DirectoryPath & "\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                        End If
                        If File.Exists(My.Application.Info.DirectoryPath & "MFISCAL.MF") Then
                            File.Move(My.Application.Info.DirectoryPath & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF")
                        End If

                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("MFISCAL.MF", ".MF", ".txt"), True)
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.txt") Then
                            File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\MFISCAL.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF)
                        End If

                    End If

                    ' The MFD half repeats the MF steps: empty the output folder, wait, build a
                    ' fresh name, clear old targets, download, then collect the result.
                    If Nome_Arquivo_MFD = "" Then
                        Dim dir As New DirectoryInfo("C:\SWEDA\RFD\S E F A Z - ArqDigital = [CD] & [Transmitir]\")
                        Dim arq() As FileInfo = dir.GetFiles()
                        For Each nome As FileInfo In arq
                            nome.Delete()
                        Next

                        ' Same eight-second spacing as the Pririro branch, so the MFD name cannot
                        ' repeat the MF name built just before.
                        Thread.Sleep(8000)

                        Nome_Arquivo_MFD = Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
                        Nome_Arquivo_MFD = Replace(Nome_Arquivo_MFD, " ", "_")

                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD) Then
                            File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                        End If

                        If File.Exists("C:\Download.MFD") Then
                            File.Delete("C:\Download.MFD")
                        End If

                        ' The date strings are parsed with CDate. The "1" arguments are passed
                        ' through as given.
                        iRetorno = ECF_DownloadMFD("Download.MFD", "1", CDate(Dt_Inicio), CDate(Dt_Fim), "1")
                        If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")

                        If File.Exists("C:\Download.MFD") Then
                            File.Move("C:\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                        End If
                        If File.Exists(My.Application.Info.DirectoryPath & "\Download.MFD") Then
                            File.Move(My.Application.Info.DirectoryPath & "\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                        End If
                        If File.Exists(My.Application.Info.DirectoryPath & "Download.MFD") Then
                            File.Move(My.Application.Info.DirectoryPath & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD")
                        End If

                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("Download.MFD", ".MFD", ".txt"), True)
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\Download.txt") Then
                            File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\Download.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                        End If

                        ' The first file left in the output folder after the copies above is moved
                        ' to the MFD name.
                        Dim files As FileInfo() = dir.GetFiles()
                        For Each fileOriginal As FileInfo In files
                            fileOriginal.MoveTo(My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD)
                            Exit For
                        Next
                    End If

                ' Pririro_FI_ArquivoMFDPath writes straight to the final PafEcf path, so nothing
                ' is moved afterwards. The two calls differ only in target name and the seventh
                ' argument, 0 for the MF and 1 for the MFD, and both pass the key pair.
                Case ModeloImpressora.PririroUsb
                    'Pririro

                    Nome_Arquivo_MF = Montar_Nome_Arquivo_ECF()
                    iRetorno = Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MF, Dt_Inicio, Dt_Fim, "D", "0", 0, Ds_Chave_Publica, Ds_Chave_Privada, 1)

                    Thread.Sleep(8000)
                    Nome_Arquivo_MFD = Montar_Nome_Arquivo_ECF()
                    iRetorno = Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nome_Arquivo_MFD, Dt_Inicio, Dt_Fim, "D", "0", 1, Ds_Chave_Publica, Ds_Chave_Privada, 1)

            End Select

            ' The loading indicator is closed before the result boxes so it does not stay visible
            ' behind them.
            Call Loading_Fim()

            ' The doubled backslash is treated by Windows as a single separator. An empty name
            ' makes the path the folder itself, for which File.Exists is False, so either file
            ' alone counts as success.
            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nome_Arquivo_MF) Or File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nome_Arquivo_MFD) Then

                ' The box shows each name with .txt swapped for .MF or .MFD, while the files on
                ' disk keep the .txt extension.
                MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbCrLf &
                       "CAMINHO MF: " & My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nome_Arquivo_MF, ".txt", ".MF") & vbCrLf & vbCrLf &
                       "CAMINHO MFD: " & My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nome_Arquivo_MFD, ".txt", ".MFD"),
                       MsgBoxStyle.Information, My.Application.Info.Title)

                ' A 256-space buffer receives the signing routine's message text, and both
                ' generateEAD calls share it.
                Dim Mensagem_EAD As String = Space(256)

                '30/04/2020 - Documento EAD
                'I.254 Para garantir a integridade do arquivo você poderá gerar um documento no formato EAD, utilizando o software básico disponibilizado no site http://sat.sef.sc.gov.br/tabelaNCM/, para ser apresentado à Fiscalização em caso de solicitação. Consulte no site informações sobre a elaboração de EAD (Especificações do Arquivo Digital).

                frm_Principal.lbl_Produto.Text = "Aguarde... Assinando Documento EAD."

                ' A return of 0 is treated as failure. For branches that set no MF name, the path
                ' is just the PafEcf folder, and the Nome_Arquivo_MF <> "" test keeps that case
                ' from showing a failure box.
                iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nome_Arquivo_MF, Ds_Chave_Publica, Ds_Chave_Privada, Mensagem_EAD, 1)

                If iRetorno = 0 And Nome_Arquivo_MF <> "" Then
                    MsgBox("Assinatura EAD do Arquivo [ArquivoMF.txt] Falhou!", MsgBoxStyle.Information, "Atenção")
                End If

                iRetorno = generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nome_Arquivo_MFD, Ds_Chave_Publica, Ds_Chave_Privada, Mensagem_EAD, 1)

                ' Unlike the MF test, this failure message is shown whenever the return is 0, with
                ' no check on the name.
                If iRetorno = 0 Then
                    MsgBox("Assinatura EAD do Arquivo [ArquivoMFD.txt] Falhou!", MsgBoxStyle.Information, "Atenção")
                End If
                'I.254

                Dim Dt_Emissao As String = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
                ' Both bounds use the server's current day, so the filter selects rows whose
                ' DT_CADASTRO falls on that single day. CONVERT style 120 yields yyyy-MM-dd text,
                ' which compares correctly as a string. TOP 1 has no ORDER BY, so with several
                ' matches any one may be returned. Doubling single quotes keeps a quote in the
                ' serial inside the SQL literal.
                Cd_Lancamento = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "",
                                                "TOP 1 CD_LANCAMENTO",
                                                "TBL_PDV_REDUCAO_Z",
                                                "CD_IMPRESSORA = " & Cd_Impressora &
                                                " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'" &
                                                " AND CD_FILIAL = " & Codigo_Filial &
                                                " AND CD_EMPRESA = " & Codigo_Empresa &
                                                " AND CONVERT(VARCHAR(10), DT_CADASTRO, 120) >= '" & Format(CDate(Dt_Emissao), "yyyy-MM-dd") & "'" &
                                                " AND CONVERT(VARCHAR(10), DT_CADASTRO, 120) <= '" & Format(CDate(Dt_Emissao), "yyyy-MM-dd") & "'", "", "", False)

                ' When no row matches, the flag and the MD5 step are skipped, but the success
                ' status below is still shown.
                If Trim(Cd_Lancamento) <> "" Then
                    ' Setting X_GEROU_ARQUIVO_REDUCAOZ_MF_MFD to 1 marks this Z reduction as
                    ' already having its monthly files. The filter repeats the owner columns
                    ' besides CD_LANCAMENTO.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_REDUCAO_Z SET X_GEROU_ARQUIVO_REDUCAOZ_MF_MFD = 1 WHERE CD_LANCAMENTO = " & Cd_Lancamento &
                                              " AND CD_EMPRESA = " & Codigo_Empresa &
                                              " AND CD_FILIAL = " & Codigo_Filial &
                                              " AND CD_IMPRESSORA = " & Cd_Impressora &
                                              " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'")

                    ' GravarMD5 receives the same row filter and table as the UPDATE and runs
                    ' after it, so it works on the row as updated.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_EMPRESA = {1} AND CD_FILIAL = {2} AND CD_IMPRESSORA = {3} AND NR_SERIE = '{4}'", Cd_Lancamento, Codigo_Empresa, Codigo_Filial, Cd_Impressora, Replace(Nr_Fabricacao, "'", "''")), "TBL_PDV_REDUCAO_Z", "")

                End If

                frm_Principal.st_Status.Text = "Arquivo Redução Z Mensal MF e MFD Gerado com Sucesso."
                frm_Principal.lbl_Produto.Text = "Arquivo Redução Z Mensal MF e MFD Gerado com Sucesso."
            Else
                frm_Principal.st_Status.Text = "Arquivo Redução Z Mensal MF e MFD Não Foi Gerado."
                frm_Principal.lbl_Produto.Text = "Arquivo Redução Z Mensal MF e MFD Não Foi Gerado."
            End If

        Catch Ex As Exception
            ' The message gets the method name appended. The status labels keep whatever text was
            ' last set before the failure.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the printer serial, "_", the server time as yyyyMMdd_HHmmss and ".txt", with spaces
    ''' replaced by "_". Two calls within the same second return the same name, which is why callers
    ''' wait between building the MF and MFD names.
    ''' </summary>
    Private Function Montar_Nome_Arquivo_ECF() As String
        Return Replace(Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt", " ", "_")
    End Function

#End Region

End Module
