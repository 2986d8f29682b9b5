' Exports data read from the connected printer into a text file under the application's PafEcf
' folder, for the report kind in Nr_Tipo_Arquivo ("MFD", "MF", "TDM" or "CAT52"). Arquivo_MFD
' first reads the branch name, the branch address and the printer serial from the database and
' builds a timestamped file name. It then picks a vendor library call by Codigo_Modelo_Impressora,
' by the global frm_Chamou naming the calling form, and by that form's checkboxes or the X_ flags.
' After the Select, the existence of PafEcf\Nm_Arquivo decides the rest: a success message, line
' filtering by record prefix, CNPJ patching for CAT52, signing through Pririro_ECF.generateEAD and
' opening the file. The method relies on globals it does not own (iRetorno, Nr_Fabricacao_ECF,
' Ds_Chave_Publica, Ds_Chave_Privada, Cd_Impressora, Codigo_Filial) and clears frm_Chamou on both
' the success and the error path, so a caller must set frm_Chamou again before every call.
Imports prj_PDV.Pririro_ECF
Imports prj_PDV.Daruma_ECF_FrameWork
Imports prj_PDV.ECF_ECF
Imports prj_PDV.Elgin_ECF
Imports prj_PDV.Epson_ECF
Imports prj_PDV.Funcoes
Imports prj_PDV.Urano_ECF
Imports System.IO

Partial Module Procedures
    ''' <summary>
    ''' Only the PririroUsb, ElginX5 and Sweda branches read the four X_ flags, and only on paths
    ''' not taken by a specific form; the form branches read their own checkboxes instead. Dt_Inicio
    ''' and Dt_Fim carry either dates or counters. Branches that use CDate expect a date such as
    ''' dd/MM/yyyy, while branches that use CDbl or Val expect a number: "12" formatted with "0000"
    ''' becomes "0012". Both are ByVal, so the reassignments in the COO path stay local to this
    ''' call.
    ''' </summary>
    Public Sub Arquivo_MFD(Nr_Tipo_Arquivo As String, X_Completa As Boolean, X_Data As Boolean, X_Cupom As Boolean, X_Reducao As Boolean, Dt_Inicio As String, Dt_Fim As String)

        Try
            ' Loading_Inicia is paired with Loading_Fim, which runs once the Select has finished
            ' and before the existence check on the output file.
            Loading_Inicia()
            ' sSigla_Filial holds 256 spaces and is never reassigned here; the same string is the
            ' fourth argument of every generateEAD call in the method.
            Dim sSigla_Filial = Space(256)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Razão Social Filial."
            ' Busca_Campo_Tabela takes the field, the table and the filter separately; here it
            ' reads DS_FILIAL from TBL_EMPRESAS_FILIAIS for the current Codigo_Filial. This name
            ' and the address below are used only by the BemaGeraRegistrosTipoE calls in the
            ' Pririro case.
            Dim Ds_Razao_Social As String = "" : Ds_Razao_Social = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço Filial."
            Dim Ds_Endereco As String = "" : Ds_Endereco = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_ENDERECO", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial, "", "", False)
            ' Nr_Fabricacao_ECF is not a local and is overwritten on every call with NR_SERIE of
            ' printer Cd_Impressora. It becomes part of every generated file name and is also
            ' passed to Urano_ECF.DLLReadLeMemorias.
            Dim Nm_Arquivo = "" : Nr_Fabricacao_ECF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_SERIE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Cd_Impressora, "", "", False)
            ' With serial "X1" the name is "MFDX1_" plus the server time as "yyyyMMdd HHmmss" plus
            ' ".txt"; the space becomes an underscore further on. The "MFD" prefix is swapped for
            ' "MF", "TDM" or "CAT52" only in the PririroUsb branches below, so every other model
            ' writes an MFD-prefixed name whatever Nr_Tipo_Arquivo is.
            Nm_Arquivo = "MFD" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
            ' Nm_Arquivo_Origem asks the server for the time a second time and keeps its space and
            ' the .MFD extension. Only the PririroUsb MFD download right below uses it.
            Dim Nm_Arquivo_Origem = My.Application.Info.DirectoryPath & "\PafEcf\MFD" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".MFD"


            ' Runs before the Select, and only for PririroUsb. For MFD, unless the caller is
            ' frm_ArqAC_1704 or frm_MemoriaFical_Total, it downloads the raw memory to
            ' Nm_Arquivo_Origem, passes it through RemoverInformacoesMFD, copies it to the .txt
            ' name, then signs and opens that copy. Control still reaches the PririroUsb case of
            ' the Select afterwards, which may write a second file under the underscored name. For
            ' MF, TDM and CAT52 this chain only renames Nm_Arquivo, and for MF it also downloads a
            ' .MF file beside it.
            If Nr_Tipo_Arquivo = "MFD" AndAlso frm_Chamou <> "frm_ArqAC_1704" AndAlso Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb AndAlso frm_Chamou <> "frm_MemoriaFical_Total" Then
                Dim Chave_Publica As String = "0"
                Dim Chave_Privada As String = "1"
                Dim Chave_Sh_Bytes As String = "10000"
                Dim Modelo_Passo As String = "1"
                iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD(Nm_Arquivo_Origem, Chave_Publica, Chave_Privada, Chave_Sh_Bytes, Modelo_Passo)
                ' Here a return of 1 from the download means success. Any other value skips the
                ' copy, the signature and the message without telling the user.
                If iRetorno = 1 Then
                    RemoverInformacoesMFD(Nm_Arquivo_Origem)
                    ' The copy target still contains the space, because the underscore replacement
                    ' comes later. File.Copy without overwrite throws into the Catch if that name
                    ' already exists.
                    File.Copy(Nm_Arquivo_Origem, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo, Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                    ' Throughout the method, generateEAD returning 0 counts as failure. The
                    ' message always names "ArquivoMFD.txt", and the copy is opened whether or not
                    ' signing failed.
                    If iRetorno = 0 Then
                        MsgBox("Assinatura EAD do Arquivo [ArquivoMFD.txt] Falhou!", 64, "Atenção")
                    Else
                        Application.DoEvents()
                        MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbCrLf & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, 64, My.Application.Info.Title)
                    End If
                    Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo)
                End If
            ElseIf Nr_Tipo_Arquivo = "MF" AndAlso Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                ' The MF name replaces the default one, and the raw download goes to the same name
                ' with .MF. The PririroUsb case below writes its text output under the .txt form
                ' of this name.
                Nm_Arquivo = "MF" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
                Pririro_ECF.Pririro_FI_DownloadMF(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo.Replace(".txt", ".MF"))
            ElseIf Nr_Tipo_Arquivo = "TDM" AndAlso Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                ' TDM and CAT52 are only renamed here. Their files are produced later by
                ' Pririro_FI_ArquivoMFDPath in the PririroUsb case.
                Nm_Arquivo = "TDM" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
            ElseIf Nr_Tipo_Arquivo = "CAT52" AndAlso Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                Nm_Arquivo = "CAT52" & Nr_Fabricacao_ECF & "_" & Format(Busca_DataHora_Servidor(4), "yyyyMMdd HHmmss") & ".txt"
            End If

            ' "MFDX1_yyyyMMdd HHmmss.txt" becomes "MFDX1_yyyyMMdd_HHmmss.txt", and every later
            ' path uses this form.
            Nm_Arquivo = Replace(Nm_Arquivo, " ", "_")

            ' The target has to be cleared first: File.Copy without overwrite and File.Move both
            ' throw when the destination exists. Clearing it also means the existence check after
            ' the Select can only find a file made during this call.
            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo) Then File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

            ' The label shows which report kind is being generated while the vendor call below
            ' holds the thread.
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Arquivo " & Nr_Tipo_Arquivo
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Arquivo " & Nr_Tipo_Arquivo

            ' Each case calls one vendor library: 1 and 10 Pririro_ECF, 3 Daruma_ECF_FrameWork, 4
            ' and 8 Urano_ECF, 5 Epson_ECF, 6 Elgin_ECF, 7 ECF_ECF. An unlisted model writes no
            ' file, so the existence check after the Select skips every follow-up step.
            Select Case Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro
                    ' In the Pririro case the calling form picks the route. From
                    ' frm_MemoriaFical_Total, X_GerarArquivo takes the raw MF path, and the Cotepe
                    ' MFD or TDM boxes take the download-and-convert path; other callers go
                    ' through the ElseIf chain below.
                    If frm_Chamou = "frm_MemoriaFical_Total" Then
                        If frm_MemoriaFical_Total.X_GerarArquivo.Checked Then
                            ' Stale MFISCAL.MF copies are removed from PafEcf and from C:\, so the
                            ' probes after the download can only find the new file.
                            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF") Then File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                            If File.Exists("C:\" & "MFISCAL.MF") Then File.Delete("C:\" & "MFISCAL.MF")

                            ' Only a bare file name is passed, so the folder the file lands in is
                            ' not set here. The three checks that follow look in C:\, in the
                            ' application folder, and at the application path with the name
                            ' appended without a separator, and move whichever file they find into
                            ' PafEcf.
                            iRetorno = Pririro_ECF.Pririro_FI_DownloadMF("MFISCAL.MF")

                            ' If the file turns up in more than one of these places, the second
                            ' File.Move finds the PafEcf destination already taken and throws into
                            ' the Catch.
                            If File.Exists("C:\" & "MFISCAL.MF") Then File.Move("C:\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                            If File.Exists(My.Application.Info.DirectoryPath & "\" & "MFISCAL.MF") Then File.Move(My.Application.Info.DirectoryPath & "\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                            If File.Exists(My.Application.Info.DirectoryPath & "MFISCAL.MF") Then File.Move(My.Application.Info.DirectoryPath & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")

                            ' Replace("MFISCAL.MF", ".MF", ".txt") gives "MFISCAL.txt". This copy
                            ' overwrites, but it throws FileNotFoundException into the Catch if
                            ' none of the moves above produced PafEcf\MFISCAL.MF. The next copy
                            ' gives the text file the timestamped name that the final check looks
                            ' for.
                            File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("MFISCAL.MF", ".MF", ".txt"), True)
                            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.txt") Then File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)


                        ElseIf frm_MemoriaFical_Total.X_GerarArquivo_CotepeMFD.Checked Or frm_MemoriaFical_Total.X_GerarArquivo_CotepeTDM.Checked Then
                            ' Here the dates are converted with CDate, whereas the frm_Arquivo_MFD
                            ' branch passes them as strings with the slashes stripped.
                            ' BemaGeraRegistrosTipoE then reads Download.MFD and writes
                            ' Nm_Arquivo. "\PAFECF\" is the same folder as "\PafEcf\" because
                            ' Windows paths are not case-sensitive.
                            iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD("Download.MFD", "1", CDate(Dt_Inicio), CDate(Dt_Fim), "1")

                            iRetorno = Pririro_ECF.BemaGeraRegistrosTipoE("Download.MFD", My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo, "", "", _
                                                                           Ds_Razao_Social, Ds_Endereco, "", "2", _
                                                                           "", "", "", "", "", "", "", "", "", "", _
                                                                           "", "", "", "", "", "", "", "", "", "")
                        End If

                    ElseIf frm_Chamou = "frm_Arquivo_MF" Then
                        ' frm_Arquivo_MF repeats the MF download, probing and copy steps of the
                        ' frm_MemoriaFical_Total X_GerarArquivo route. Because the caller is
                        ' frm_Arquivo_MF, the line filter after the Select is skipped for this
                        ' file.
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF") Then File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                        If File.Exists("C:\" & "MFISCAL.MF") Then File.Delete("C:\" & "MFISCAL.MF")

                        iRetorno = Pririro_ECF.Pririro_FI_DownloadMF("MFISCAL.MF")

                        If File.Exists("C:\" & "MFISCAL.MF") Then File.Move("C:\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                        If File.Exists(My.Application.Info.DirectoryPath & "\" & "MFISCAL.MF") Then File.Move(My.Application.Info.DirectoryPath & "\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")
                        If File.Exists(My.Application.Info.DirectoryPath & "MFISCAL.MF") Then File.Move(My.Application.Info.DirectoryPath & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF")

                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.MF", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("MFISCAL.MF", ".MF", ".txt"), True)
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.txt") Then File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "MFISCAL.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

                    ElseIf frm_Chamou = "frm_Arquivo_MFD" Then
                        ' Removing old Download.MFD copies stops the three probes below from
                        ' moving a file left over from an earlier run.
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD") Then File.Delete(My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD")
                        If File.Exists("C:\" & "Download.MFD") Then File.Delete("C:\" & "Download.MFD")

                        ' The window's period (its first receipt to its last reduction), ddMMyyyy.
                        iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD("Download.MFD", "1", Replace(Dt_Inicio, "/", ""), Replace(Dt_Fim, "/", ""), "1")

                        If File.Exists("C:\" & "Download.MFD") Then File.Move("C:\" & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD")
                        If File.Exists(My.Application.Info.DirectoryPath & "\" & "Download.MFD") Then File.Move(My.Application.Info.DirectoryPath & "\" & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD")
                        If File.Exists(My.Application.Info.DirectoryPath & "Download.MFD") Then File.Move(My.Application.Info.DirectoryPath & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD")

                        ' Download.MFD is copied unchanged to Download.txt, with overwrite
                        ' allowed, and Download.txt is the file signed next. When Nr_Tipo_Arquivo
                        ' is "MFD", the signing step after the Select is skipped for this caller,
                        ' so this is the only signature applied.
                        File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.MFD", My.Application.Info.DirectoryPath & "\PafEcf\" & Replace("Download.MFD", ".MFD", ".txt"), True)
                        iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\\" & "Download.txt", Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                        If iRetorno = 0 Then MsgBox("Assinatura EAD do Arquivo [Download.txt] Falhou!", 64, "Atenção")

                        ' The copy to Nm_Arquivo is made after Download.txt is signed, so the
                        ' delivered file carries the signature.
                        If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.txt") Then File.Copy(My.Application.Info.DirectoryPath & "\PafEcf\" & "Download.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

                    ElseIf frm_Chamou = "frm_ArqAC_1704" Then
                        ' For frm_ArqAC_1704 by date, the download and conversion are the same as
                        ' on the frm_MemoriaFical_Total Cotepe route, with the date range left
                        ' blank in BemaGeraRegistrosTipoE.
                        If frm_ArqAC_1704.X_Data.Checked Then
                            iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD("Download.MFD", "1", CDate(Dt_Inicio), CDate(Dt_Fim), "1")

                            iRetorno = Pririro_ECF.BemaGeraRegistrosTipoE("Download.MFD", My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo, "", "", _
                                                                           Ds_Razao_Social, Ds_Endereco, "", "2", _
                                                                           "", "", "", "", "", "", "", "", "", "", _
                                                                           "", "", "", "", "", "", "", "", "", "")
                        ElseIf frm_ArqAC_1704.X_COO.Checked Then

                            ' By COO, the form supplies receipt numbers, but the download below is
                            ' called with CDate values. The numbers are therefore first mapped to
                            ' dates through the issued-receipt view.
                            Dim rsTalao_Fiscal As New ADODB.Recordset
                            Dim Ds_Sql As String = ""
                            With rsTalao_Fiscal
                                ' CursorLocation 3 is the ADO client-side cursor, which lets
                                ' RecordCount report the real row count and lets MoveLast reach
                                ' the final row.
                                .ActiveConnection = CnBanco : .CursorLocation = 3
                                ' Val keeps the leading numeric part: "000120" gives 120 and a
                                ' non-numeric string gives 0. The rows come in date order, so the
                                ' first row holds the earliest date in the range and, after
                                ' MoveLast, the current row holds the latest.
                                Ds_Sql = "SELECT DT_CUPOM_FISCAL FROM DBO.SEL_PDV_DAV_EMITIDOS WHERE NR_CUPOM_FISCAL BETWEEN  " & Val(Dt_Inicio) & " AND " & Val(Dt_Fim) & " ORDER BY DT_CUPOM_FISCAL"
                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsTalao_Fiscal, Ds_Sql) : Ds_Sql = String.Empty

                                Dim Dt_Inicial, Dt_Final As String
                                If .RecordCount > 0 Then
                                    Dt_Inicial = Format(CDate(.Fields("DT_CUPOM_FISCAL").Value), "dd/MM/yyyy")
                                    .MoveLast()
                                    Dt_Final = Format(CDate(.Fields("DT_CUPOM_FISCAL").Value), "dd/MM/yyyy")
                                Else
                                    ' When no receipt falls in the range, both ends become the
                                    ' date of the most recent receipt in the view. If the view is
                                    ' empty, reading the field at end of file raises an error that
                                    ' lands in the Catch.
                                    If .State = 1 Then .Close()
                                    Ds_Sql = "SELECT TOP(1) DT_CUPOM_FISCAL FROM DBO.SEL_PDV_DAV_EMITIDOS ORDER BY DT_CUPOM_FISCAL DESC"
                                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsTalao_Fiscal, Ds_Sql) : Ds_Sql = String.Empty

                                    Dt_Inicial = Format(CDate(.Fields("DT_CUPOM_FISCAL").Value), "dd/MM/yyyy")
                                    Dt_Final = Format(CDate(.Fields("DT_CUPOM_FISCAL").Value), "dd/MM/yyyy")
                                End If

                                ' Reassigning the ByVal parameters makes the download and
                                ' conversion calls below use the mapped dates; for example, COO
                                ' 120 to 125 becomes the dd/MM/yyyy dates of those two receipts.
                                Dt_Inicio = Dt_Inicial
                                Dt_Fim = Dt_Final
                            End With

                            ' If the mapped value does not parse as a date,
                            ' Busca_DataHora_Servidor(1) takes its place, so that CDate below does
                            ' not throw.
                            If Not IsDate(Dt_Inicio) Then Dt_Inicio = Busca_DataHora_Servidor(1)
                            If Not IsDate(Dt_Fim) Then Dt_Fim = Busca_DataHora_Servidor(1)

                            iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD("Download.MFD", "1", CDate(Dt_Inicio), CDate(Dt_Fim), "1")

                            ' Unlike the date route, this call passes the mapped dates to
                            ' BemaGeraRegistrosTipoE as well as to the download.
                            iRetorno = Pririro_ECF.BemaGeraRegistrosTipoE("Download.MFD", My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, _
                                                                           Ds_Razao_Social, Ds_Endereco, "", "2", _
                                                                           "", "", "", "", "", "", "", "", "", "", _
                                                                           "", "", "", "", "", "", "", "", "", "")
                        End If

                    End If

                Case ModeloImpressora.Daruma
                    ' The Daruma case runs in three stages. First, frm_MF or
                    ' frm_MemoriaFical_Total pick a report kind ("MF+", "MFD+" or "TDM+") and a
                    ' range kind. Next, two printer queries supply the range used by the
                    ' frm_Arquivo_ forms, and frm_ArqAC_1704 sets its own range. Last, whichever
                    ' ATO_ file resulted is moved into PafEcf.
                    If frm_Chamou = "frm_MF" Then
                        If frm_MF.X_GerarArquivo_Cotepe.Checked Then
                            If frm_MF.X_Data.Checked Then
                                ' For "DATAM" the date goes through CDate and then CStr, so its
                                ' text follows the current culture's short date format; with
                                ' dd/MM/yyyy, stripping the slashes gives ddMMyyyy.
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MF+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                ' Any return other than 1 is shown through
                                ' DarumaFramework_Mostrar_Retorno_ECF and execution carries on; no
                                ' Daruma step stops the method on failure.
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MF.X_Reducao.Checked Then
                                ' For "CRZ" the counters are padded to four digits, so "7" becomes
                                ' "0007". CDbl throws into the Catch if the text is not numeric.
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MF+", "CRZ", Format(CDbl(Dt_Inicio), "0000"), Format(CDbl(Dt_Fim), "0000"))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                        ElseIf frm_MF.X_GerarArquivo_CotepeMFD.Checked Then
                            If frm_MF.X_Data.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MF.X_Reducao.Checked Then
                                ' This MFD+ CRZ call passes CStr(CDbl(...)) without padding, so
                                ' "7" stays "7", unlike the MF+ and TDM+ CRZ calls.
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "CRZ", CStr(CDbl(Dt_Inicio)), CStr(CDbl(Dt_Fim)))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                        ElseIf frm_MF.X_GerarArquivo_CotepeTDM.Checked Then
                            If frm_MF.X_Data.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("TDM+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MF.X_Reducao.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("TDM+", "CRZ", Format(CDbl(Dt_Inicio), "0000"), Format(CDbl(Dt_Fim), "0000"))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                        End If
                    End If

                    ' frm_MemoriaFical_Total uses the same mapping, except that MFD+ and TDM+ by
                    ' reduction only show a message and produce no file.
                    If frm_Chamou = "frm_MemoriaFical_Total" Then
                        If frm_MemoriaFical_Total.X_GerarArquivo_Cotepe.Checked Then
                            If frm_MemoriaFical_Total.X_Data.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MF+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MemoriaFical_Total.X_Reducao.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MF+", "CRZ", Format(CDbl(Dt_Inicio), "0000"), Format(CDbl(Dt_Fim), "0000"))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If
                        ElseIf frm_MemoriaFical_Total.X_GerarArquivo_CotepeMFD.Checked Then
                            If frm_MemoriaFical_Total.X_Data.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MemoriaFical_Total.X_Reducao.Checked Then
                                MsgBox("O relatório não pode ser gerado por esse tipo de intervalo!", 64, "Atenção")
                            End If
                        ElseIf frm_MemoriaFical_Total.X_GerarArquivo_CotepeTDM.Checked Then
                            If frm_MemoriaFical_Total.X_Data.Checked Then
                                iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("TDM+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                                If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            ElseIf frm_MemoriaFical_Total.X_Reducao.Checked Then
                                MsgBox("O relatório não pode ser gerado por esse tipo de intervalo!", 64, "Atenção")
                            End If
                        End If
                    End If

                    ' These two queries run on every Daruma call, whoever the caller is, and each
                    ' fills a buffer pre-filled with a fixed number of spaces. Dt_Final_ECF takes
                    ' the first eight characters of the first trimmed buffer and Dt_Inicial_ECF
                    ' takes characters 9 to 16 of the second; only the frm_Arquivo_MF and
                    ' frm_Arquivo_MFD reports use them.
                    Dim Ds_Retorno_Data_Final As String = Space(1164)
                    iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(140, Ds_Retorno_Data_Final)
                    If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    Dim Dt_Final_ECF As String = Mid(Trim(Ds_Retorno_Data_Final), 1, 8)
                    Dim Ds_Retorno_Data_Inicial As String = Space(22)
                    iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(149, Ds_Retorno_Data_Inicial)
                    If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    Dim Dt_Inicial_ECF As String = Mid(Trim(Ds_Retorno_Data_Inicial), 9, 8)

                    If frm_Chamou = "frm_Arquivo_MF" Then
                        ' frm_Arquivo_MF asks for the MF+ report over the range the printer
                        ' reported. It signs Daruma.mf and ATO_MF_DATA.TXT while they are still in
                        ' the application folder, before the move into PafEcf below.
                        iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MF+", "DATAM", Dt_Inicial_ECF, Dt_Final_ECF)
                        If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\Daruma.mf", Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                        If iRetorno = 0 Then MsgBox("Assinatura EAD do Arquivo [Daruma.mf] Falhou!", 64, "Atenção")
                        iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\ATO_MF_DATA.TXT", Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                        If iRetorno = 0 Then MsgBox("Assinatura EAD do Arquivo [ATO_MF_DATA.TXT] Falhou!", 64, "Atenção")
                    End If

                    ' frm_Arquivo_MFD follows the same pattern with "MFD+", signing Daruma.mfd and
                    ' ATO_MFD_DATA.TXT.
                    If frm_Chamou = "frm_Arquivo_MFD" Then
                        iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "DATAM", Dt_Inicial_ECF, Dt_Final_ECF)
                        If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\Daruma.mfd", Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                        If iRetorno = 0 Then MsgBox("Assinatura EAD do Arquivo [Daruma.mfd] Falhou!", 64, "Atenção")
                        iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\ATO_MFD_DATA.TXT", Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                        If iRetorno = 0 Then MsgBox("Assinatura EAD do Arquivo [ATO_MFD_DATA.TXT] Falhou!", 64, "Atenção")
                    End If

                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_COO.Checked Then
                            ' By COO, the receipt numbers are padded to six digits, so "120"
                            ' becomes "000120"; by date, the same culture-dependent ddMMyyyy text
                            ' as above is sent.
                            iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "COO", Format(CDbl(Dt_Inicio), "000000"), Format(CDbl(Dt_Fim), "000000"))
                            If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        ElseIf frm_ArqAC_1704.X_Data.Checked Then
                            iRetorno = Daruma_ECF_FrameWork.rGerarRelatorio_ECF_Daruma("MFD+", "DATAM", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""))
                            If iRetorno <> 1 Then Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        End If
                    End If

                    ' The seven names cover the report and range combinations requested above, and
                    ' whichever file exists is moved to PafEcf as Nm_Arquivo. File.Exists ignores
                    ' case, so "ATO_MF_DATA.txt" matches the ".TXT" file signed earlier. If two of
                    ' these files exist at once, the second move throws because the destination is
                    ' already taken.
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_MF_DATA.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_MF_DATA.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_DATA.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_DATA.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_TDM_DATA.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_TDM_DATA.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_MF_CRZ.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_MF_CRZ.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_CRZ.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_CRZ.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_TDM_CRZ.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_TDM_CRZ.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                    If File.Exists(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_COO.txt") Then File.Move(My.Application.Info.DirectoryPath & "\" + "ATO_MFD_COO.txt", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    ' ModeloImpressora.Urano and ElginFitPadraoFiscnet share this path. The driver
                    ' is started on Nr_Porta, and the memory is read into PafEcf\DOWNLOAD.TDM
                    ' before any range is applied.
                    iRetorno = Urano_ECF.DLLG2_IniciaDriver(Nr_Porta)
                    iRetorno = Urano_ECF.DLLReadLeMemorias(Nr_Porta, My.Application.Info.DirectoryPath & "\PafEcf\DOWNLOAD.TDM", Nr_Fabricacao_ECF, "0")

                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_Data.Checked Then
                            Dim Ind_Escolha As Integer = 77
                            ' DLLATO17GeraArquivo gets DOWNLOAD.TDM as its source and
                            ' PafEcf\Nm_Arquivo as its target, with the range as yyyyMMdd. That
                            ' custom format contains no slashes, so the Replace leaves the text
                            ' unchanged.
                            iRetorno = Urano_ECF.DLLATO17GeraArquivo(My.Application.Info.DirectoryPath & "\PafEcf\DOWNLOAD.TDM", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, _
                                                                     Replace(Format(CDate(Dt_Inicio), "yyyyMMdd"), "/", ""), Replace(Format(CDate(Dt_Fim), "yyyyMMdd"), "/", ""), Ind_Escolha, "", "TDM")
                        ElseIf frm_ArqAC_1704.X_COO.Checked Then
                            ' By COO, nothing is generated for this model, even though
                            ' DOWNLOAD.TDM has already been read above.
                            MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESSE MODELO DE ECF!", MsgBoxStyle.Information, My.Application.Info.Title)
                        End If
                    Else
                        ' Callers other than frm_ArqAC_1704 always take the date route. This model
                        ' never reads the X_ flags, and CDate requires Dt_Inicio and Dt_Fim to be
                        ' dates.
                        Dim Ind_Escolha As Integer = 77
                        iRetorno = Urano_ECF.DLLATO17GeraArquivo(My.Application.Info.DirectoryPath & "\PafEcf\DOWNLOAD.TDM", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, _
                                                                 Replace(Format(CDate(Dt_Inicio), "yyyyMMdd"), "/", ""), Replace(Format(CDate(Dt_Fim), "yyyyMMdd"), "/", ""), Ind_Escolha, "", "TDM")
                    End If

                Case ModeloImpressora.Epson
                    ' In ModeloImpressora.Epson, the three routes differ only in how the dates are
                    ' prepared and in Opcao_Completa_Somatorio (1, 10 or 2).
                    ' EPSON_Obter_Dados_MF_MFD receives the target path without ".txt", for
                    ' example "...\MFDX1_yyyyMMdd_HHmmss".
                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_Data.Checked Then
                            Dim Dt_Inicial = Replace(Dt_Inicio, "/", "")
                            Dim Dt_Final = Replace(Dt_Fim, "/", "")
                            Dim Ind_Escolha = 0
                            Dim Tipo_Geracao = 0
                            Dim Opcao_Completa_Somatorio = 1
                            Dim Opcao_Gera_Cotepe = 0 ' 0-Atos Cotepe 35/08 e 25/09(MF e MFD) / 2-Atos Cotepe 35/08 e 13/09(TDM) / 1- Ato Cotepe 17/04(CAT 52,TDM,MFD,MF)
                            Dim Nm_Arquivo_Epson = My.Application.Info.DirectoryPath & "\PAFECF\" & Replace(Nm_Arquivo, ".txt", "")
                            iRetorno = Epson_ECF.EPSON_Obter_Dados_MF_MFD(Dt_Inicial, Dt_Final, Ind_Escolha, Tipo_Geracao, Opcao_Completa_Somatorio, Opcao_Gera_Cotepe, Nm_Arquivo_Epson)
                        End If
                        ' This is a separate If rather than an ElseIf, so with both boxes checked
                        ' the date file is still requested and the message appears as well.
                        If frm_ArqAC_1704.X_COO.Checked Then
                            MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESSE MODELO DE ECF!", MsgBoxStyle.Information, My.Application.Info.Title)
                        End If
                    ElseIf Nr_Tipo_Arquivo = "MFD" Then
                        Dim Dt_Inicial = Replace(Dt_Inicio, "/", "")
                        Dim Dt_Final = Replace(Dt_Fim, "/", "")
                        Dim Ind_Escolha = 0
                        Dim Tipo_Geracao = 0
                        Dim Opcao_Completa_Somatorio = 10
                        Dim Opcao_Gera_Cotepe = 0
                        Dim Nm_Arquivo_Epson = My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nm_Arquivo, ".txt", "")
                        iRetorno = Epson_ECF.EPSON_Obter_Dados_MF_MFD(Dt_Inicial, Dt_Final, Ind_Escolha, Tipo_Geracao, Opcao_Completa_Somatorio, Opcao_Gera_Cotepe, Nm_Arquivo_Epson)
                    Else
                        ' The MFD route above strips slashes from the raw text, while this route
                        ' first passes the dates through CDate and CStr, which rewrites them in
                        ' the current culture's short date format before the slashes go.
                        Dim Dt_Inicial = Replace(CStr(CDate(Dt_Inicio)), "/", "")
                        Dim Dt_Final = Replace(CStr(CDate(Dt_Fim)), "/", "")
                        Dim Ind_Escolha = 0
                        Dim Tipo_Geracao = 0
                        Dim Opcao_Completa_Somatorio = 2
                        Dim Opcao_Gera_Cotepe = 0 ' 0-Atos Cotepe 35/08 e 25/09(MF e MFD) / 2-Atos Cotepe 35/08 e 13/09(TDM) / 1- Ato Cotepe 17/04(CAT 52,TDM,MFD,MF)
                        Dim Nm_Arquivo_Epson = My.Application.Info.DirectoryPath & "\PAFECF\" & Replace(Nm_Arquivo, ".txt", "")
                        iRetorno = Epson_ECF.EPSON_Obter_Dados_MF_MFD(Dt_Inicial, Dt_Final, Ind_Escolha, Tipo_Geracao, Opcao_Completa_Somatorio, Opcao_Gera_Cotepe, Nm_Arquivo_Epson)
                    End If

                    ' For this library a nonzero return triggers
                    ' Epson_Verifica_iRetorno_Impressora, whereas the other vendor checks in this
                    ' method treat 1 as success.
                    If iRetorno <> 0 Then Epson_ECF.Epson_Verifica_iRetorno_Impressora("Arq MFD - EPSON_Obter_Dados_MF_MFD")
                    ' The rename runs on every Epson route. The existence check after the Select
                    ' therefore looks for "MFDX1_yyyyMMdd_HHmmss_CTP.txt", and the filter, signing
                    ' and open steps use that name too.
                    Nm_Arquivo = Nm_Arquivo.Replace(".txt", "_CTP.txt")

                Case ModeloImpressora.ElginX5
                    ' In ModeloImpressora.ElginX5, Elgin_GeraRFDBinario gets range kind 2 with COO
                    ' numbers padded to six digits, 1 with dates whose slashes are removed, or 0
                    ' with empty bounds for the X_Completa request. Buffer_Retorno starts as 256
                    ' spaces and is passed to each call.
                    Dim Buffer_Retorno As String = Space(256)
                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_COO.Checked Then
                            iRetorno = Elgin_ECF.Elgin_GeraRFDBinario(Format(CDbl(Dt_Inicio), "000000"), Format(CDbl(Dt_Fim), "000000"), 2, 0, Buffer_Retorno)
                            If iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                            ' This assignment only changes the local string. The file that reaches
                            ' PafEcf comes from the move after this block.
                            Buffer_Retorno = My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo
                        End If
                        If frm_ArqAC_1704.X_Data.Checked Then
                            iRetorno = Elgin_ECF.Elgin_GeraRFDBinario(Replace(Dt_Inicio, "/", ""), Replace(Dt_Fim, "/", ""), 1, 0, Buffer_Retorno)
                            If iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                            Buffer_Retorno = My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo
                        End If
                    Else
                        ' The flags are independent Ifs, so setting more than one of them makes
                        ' several Elgin_GeraRFDBinario calls in a row.
                        If X_Completa Then
                            iRetorno = Elgin_ECF.Elgin_GeraRFDBinario("", "", 0, 0, Buffer_Retorno)
                            If iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                        End If
                        If X_Cupom Then
                            iRetorno = Elgin_ECF.Elgin_GeraRFDBinario(Format(CDbl(Dt_Inicio), "000000"), Format(CDbl(Dt_Fim), "000000"), 2, 0, Buffer_Retorno)
                            If iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                            Buffer_Retorno = My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo
                        End If
                        If X_Data Then
                            iRetorno = Elgin_ECF.Elgin_GeraRFDBinario(Replace(Dt_Inicio, "/", ""), Replace(Dt_Fim, "/", ""), 1, 0, Buffer_Retorno)
                            If iRetorno <> 1 Then Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Elgin_GeraRFDBinario")
                            Buffer_Retorno = My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo
                        End If
                    End If
                    ' The output is looked for in the application folder as Nr_Fabricacao plus
                    ' ".txt" and moved to PAFECF as Nm_Arquivo. Nr_Fabricacao is a different
                    ' variable from the Nr_Fabricacao_ECF read at the start of the method.
                    If File.Exists(My.Application.Info.DirectoryPath & "\" & Nr_Fabricacao & ".txt") Then File.Move(My.Application.Info.DirectoryPath & "\" & Nr_Fabricacao & ".txt", My.Application.Info.DirectoryPath & "\PAFECF\" & Nm_Arquivo)

                Case ModeloImpressora.Sweda
                    ' The Sweda output folder is fixed by this literal. If the folder does not
                    ' exist, GetFiles throws into the Catch before any printer call is made.
                    Dim DiretorioEcf As DirectoryInfo = New DirectoryInfo("C:\SWEDA\RFD\S E F A Z - ArqDigital = [CD] & [Transmitir]\")

                    'Limpa o diretório, caso alguma coisa já esteja lá.
                    For Each Arquivo As FileInfo In DiretorioEcf.GetFiles()
                        Arquivo.Delete()
                    Next

                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_COO.Checked Then
                            ' By COO, the numbers are padded to four digits ("12" becomes "0012");
                            ' by date, they go through CDate and CStr and the slashes are
                            ' stripped. Every ECF_ReproduzirMemoriaFiscalMFD call in this case
                            ' passes "2" as its first argument.
                            iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Format(CDbl(Dt_Inicio), "0000"), Format(CDbl(Dt_Fim), "0000"), My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, "")
                            If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                        End If
                        If frm_ArqAC_1704.X_Data.Checked Then
                            iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""), _
                                                                              My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nm_Arquivo, ".txt", ".MFD"), My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                            If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                        End If
                    Else
                        If frm_Chamou = "frm_Arquivo_MFD" Then  'MFD
                            ' frm_Arquivo_MFD first downloads to the .MFD name with a fixed
                            ' literal date range instead of Dt_Inicio and Dt_Fim, then calls the
                            ' reproduction with blank bounds.
                            iRetorno = ECF_ECF.ECF_DownloadMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nm_Arquivo, ".txt", ".MFD"), "1", "01012012", "31122022", "1")
                            iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", "", "", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                            If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                        ElseIf frm_Chamou = "frm_Arquivo_MF" Then  'MF
                            ' frm_Arquivo_MF does the same, using ECF_DownloadMF to the .MF name.
                            iRetorno = ECF_ECF.ECF_DownloadMF(My.Application.Info.DirectoryPath & "\PafEcf\" & Replace(Nm_Arquivo, ".txt", ".MF"))
                            iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", "", "", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                            If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                        Else

                            ' For other callers the flags are independent Ifs, so several can run
                            ' one after another. X_Completa downloads to PafEcf\Download.TXT with
                            ' CDate-normalised dates, then calls the reproduction with blank
                            ' bounds.
                            If X_Completa Then
                                iRetorno = ECF_ECF.ECF_DownloadMFD(My.Application.Info.DirectoryPath & "\PafEcf\Download.TXT", "1", Replace(CStr(CDate(Dt_Inicio)), "/", ""), _
                                                                   Replace(CStr(CDate(Dt_Fim)), "/", ""), "1")
                                iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", "", "", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                                If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                            End If
                            If X_Cupom Then
                                iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Format(CDbl(Dt_Inicio), "0000"), Format(CDbl(Dt_Fim), "0000"), My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, "")
                                If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                            End If

                            If X_Data Then
                                ' Only the MFD type normalises the dates through CDate; MF and TDM
                                ' pass Dt_Inicio and Dt_Fim exactly as they were received.
                                If Nr_Tipo_Arquivo = "MFD" Then
                                    iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Replace(CStr(CDate(Dt_Inicio)), "/", ""), Replace(CStr(CDate(Dt_Fim)), "/", ""), My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, "")
                                ElseIf Nr_Tipo_Arquivo = "MF" Then
                                    iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Dt_Inicio, Dt_Fim, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                                ElseIf Nr_Tipo_Arquivo = "TDM" Then
                                    iRetorno = ECF_ECF.ECF_ReproduzirMemoriaFiscalMFD("2", Dt_Inicio, Dt_Fim, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                                End If
                                If iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("ECF_ReproduzirMemoriaFiscalMFD")
                            End If
                        End If
                    End If

                    'Verifica se dentro do diretório tem algum arquivo, caso afirmativo, começa a move-lo.
                    For Each Arquivo As FileInfo In DiretorioEcf.GetFiles()
                        ' Exit For limits the move to the first file found. MoveTo throws into the
                        ' Catch if PafEcf already holds a file named Nm_Arquivo.
                        Arquivo.MoveTo(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)
                        Exit For
                    Next

                Case ModeloImpressora.PririroUsb
                    ' In ModeloImpressora.PririroUsb, Pririro_FI_ArquivoMFDPath gets the range
                    ' kind as its fifth argument ("D" under X_Data, "Z" under X_Reducao, "C" under
                    ' X_Cupom). It gets the report kind as its seventh (0 for MF, 1 for MFD, 2 for
                    ' TDM and CAT52), along with the public and private keys from the globals.
                    If frm_Chamou = "frm_ArqAC_1704" Then
                        If frm_ArqAC_1704.X_Data.Checked Then
                            iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0", _
                                                                               1, Ds_Chave_Publica, Ds_Chave_Privada, 1)
                        End If
                        If frm_ArqAC_1704.X_COO.Checked Then
                            ' By COO, the numbers are turned into dates by reading the printer
                            ' itself. The MFD is downloaded with the COO range into memoria.mfd,
                            ' formatted into Espelho.txt, and that text is then searched.
                            iRetorno = Pririro_ECF.Pririro_FI_DownloadMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & "memoria.mfd", 2, Dt_Inicio, Dt_Fim, 1)
                            iRetorno = Pririro_ECF.Pririro_FI_FormatoDadosMFD(My.Application.Info.DirectoryPath & "\PafEcf\" & "memoria.mfd", My.Application.Info.DirectoryPath & "\PafEcf\" & "Espelho.txt", "0", "0", "", "", "")

                            ' Slashes become "@" and line breaks are removed so the whole text is
                            ' one string. The first pattern finds "--" followed by two, two and
                            ' four digits joined by "@" and restores the slashes. The second takes
                            ' the nine digits after "COO:" as integers, so "COO:000000123" gives
                            ' 123.
                            Dim Conteudo As String = File.ReadAllText(My.Application.Info.DirectoryPath & "\PafEcf\" & "Espelho.txt").Replace("/", "@").Replace(Chr(13) & Chr(10), "")
                            Dim Lista_Data = (From Ln In System.Text.RegularExpressions.Regex.Matches(Conteudo, "--\d{2}@\d{2}@\d{4}").Cast(Of System.Text.RegularExpressions.Match).ToList Select Ln.Value.Replace("-", "").Replace("@", "/")).ToList
                            Dim Lista_COO = (From Ln In System.Text.RegularExpressions.Regex.Matches(Conteudo, "COO:\d{9}").Cast(Of System.Text.RegularExpressions.Match).ToList Select ToInteger(Ln.Value.Replace("COO:", ""))).ToList
                            ' The code pairs dates and COO numbers by position, so the k-th date
                            ' found goes with the k-th COO found. FirstOrDefault gives 0 when a
                            ' requested COO is absent, IndexOf(0) then returns -1 unless a zero
                            ' COO exists, and Lista_Data(-1) throws into the Catch. Both lookups
                            ' use IndexOf, which returns the first position holding the value.
                            Dim eInicio = (From Ln In Lista_COO Where Ln = CInt(Dt_Inicio)).FirstOrDefault
                            Lista_COO.Reverse()
                            Dim eFim = (From Ln In Lista_COO Where Ln = CInt(Dt_Fim)).FirstOrDefault
                            Lista_COO.Reverse()

                            ' The range passed on runs from the date of the starting COO to the
                            ' date of the ending COO, with kind "D" and report 1, as on the date
                            ' route above.
                            iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Lista_Data(Lista_COO.IndexOf(eInicio)), Lista_Data(Lista_COO.IndexOf(eFim)), "D", "0", 1,
                                                                               Ds_Chave_Publica, Ds_Chave_Privada, 1)


                        End If
                    Else
                        ' For callers other than frm_ArqAC_1704 the flags form an ElseIf chain, so
                        ' only the first flag set is acted on, in the order X_Completa, X_Data,
                        ' X_Reducao, X_Cupom. Under X_Completa, MFD and CAT52 make no call here,
                        ' and MF downloads the raw memory straight to the .txt name.
                        If X_Completa Then
                            If Nr_Tipo_Arquivo = "MF" Then
                                Pririro_ECF.Pririro_FI_DownloadMF(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

                            ElseIf Nr_Tipo_Arquivo = "TDM" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0", 2,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            End If
                        ElseIf X_Data Then
                            ' Escreva o Início e Fim em formato dd/MM/yyyy
                            ' Exemplo: "01/01/2008 31/12/2012" bem como os intervalos especificados
                            ' por datas inválidas serão desconsideradas pela DLL
                            ' Caso a chave privada não tenha sido informada, a data inicial
                            ' será considerada como a mais antiga encontrada na memória fiscal.
                            ' Caso a chave pública não tenha sido informada, a data final será
                            ' considerada como a mais recente disponível.
                            If Nr_Tipo_Arquivo = "MF" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0",
                                                                                   0, Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            ElseIf Nr_Tipo_Arquivo = "MFD" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0",
                                                                                   1, Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            ElseIf Nr_Tipo_Arquivo = "TDM" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0",
                                        2, Ds_Chave_Publica, Ds_Chave_Privada, 1)

                            ElseIf Nr_Tipo_Arquivo = "CAT52" Then
                                ' CAT52 is requested with the same report code as TDM. What sets
                                ' it apart is the EAD removal and E14 rewriting after the Select.
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "D", "0",
                                                                                   2, Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            End If

                        ElseIf X_Reducao Then
                            If Nr_Tipo_Arquivo = "MF" Then
                                ' X_Reducao and X_Cupom have no CAT52 branch, so that type writes
                                ' nothing on these routes.
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "Z", "0", 0,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            ElseIf Nr_Tipo_Arquivo = "MFD" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "Z", "0", 1,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            ElseIf Nr_Tipo_Arquivo = "TDM" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "Z", "0", 2,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            End If

                        ElseIf X_Cupom Then 'Cupom
                            If Nr_Tipo_Arquivo = "MF" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "C", "0", 0,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)


                            ElseIf Nr_Tipo_Arquivo = "MFD" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "C", "0", 1,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)


                            ElseIf Nr_Tipo_Arquivo = "TDM" Then
                                iRetorno = Pririro_ECF.Pririro_FI_ArquivoMFDPath("", My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, Dt_Inicio, Dt_Fim, "C", "0", 2,
                                                                                   Ds_Chave_Publica, Ds_Chave_Privada, 1)
                            End If

                        End If
                    End If
            End Select


            Loading_Fim()

            ' The file's presence is the only test of success here; no library return code is
            ' consulted. The doubled backslash resolves to the same PafEcf path.
            If File.Exists(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo) Then

                MsgBox("ARQUIVO GERADO COM SUCESSO!" & vbCrLf & "CAMINHO: " & My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo, 64, My.Application.Info.Title)

                ' And does not short-circuit, so the checkbox on frm_MemoriaFical_Total is read
                ' even when another form made the call.
                If frm_Chamou = "frm_MemoriaFical_Total" And frm_MemoriaFical_Total.X_GerarArquivo_CotepeMFD.Checked Then Gravar_Dados_MFD_Temporarios(My.Application.Info.DirectoryPath & "\PafEcf\" & Nm_Arquivo)

                ' The line filter runs for every caller except frm_Arquivo_MF and frm_Arquivo_MFD.
                ' It keeps lines by their first three characters: MFD keeps E01, E02 and E14 to
                ' E21, MF keeps E01 to E13, and TDM and CAT52 keep E01 to E21; any other type
                ' keeps every line. The last line is never tested, so a trailing line such as an
                ' EAD line survives.
                If frm_Chamou <> "frm_Arquivo_MF" And frm_Chamou <> "frm_Arquivo_MFD" Then
                    Dim Lista_Arquivo As List(Of String) = File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo, System.Text.Encoding.Default).ToList
                    ' The For bound is fixed before any removal, so the checks against the live
                    ' Count end the loop at the last remaining line. After a removal, when the
                    ' index is above zero it steps back, so the line that moved into that slot is
                    ' examined next.
                    For i As Integer = 0 To CInt(Lista_Arquivo.Count - 1)
                        If Nr_Tipo_Arquivo = "MFD" Then
                            If i = Lista_Arquivo.Count - 1 Then Exit For
                            Select Case Mid(Lista_Arquivo(i).ToString, 1, 3)
                                Case "E01", "E02", "E14", "E15", "E16", "E17", "E18", "E19", "E20", "E21"
                                Case Else
                                    Lista_Arquivo.RemoveAt(i) : If i > 0 Then i -= 1
                            End Select
                        ElseIf Nr_Tipo_Arquivo = "MF" Then
                            If i = Lista_Arquivo.Count - 1 Then Exit For
                            Select Case Mid(Lista_Arquivo(i).ToString, 1, 3)
                                Case "E01", "E02", "E03", "E04", "E05", "E06", "E07", "E08", "E09", "E10", "E11", "E12", "E13"
                                Case Else
                                    Lista_Arquivo.RemoveAt(i) : If i > 0 Then i -= 1
                            End Select

                        ElseIf Nr_Tipo_Arquivo = "TDM" Or Nr_Tipo_Arquivo = "CAT52" Then
                            If i = Lista_Arquivo.Count - 1 Then Exit For

                            Select Case Mid(Lista_Arquivo(i).ToString, 1, 3)
                                Case "E01", "E02", "E03", "E04", "E05", "E06", "E07", "E08", "E09", "E10", "E11", "E12", "E13", "E14", "E15", "E16", "E17", "E18", "E19", "E20", "E21"
                                Case Else
                                    Lista_Arquivo.RemoveAt(i) : If i > 0 Then i -= 1
                            End Select
                        End If
                    Next

                    ' For CAT52 a final EAD line is dropped and the filtered list is written back
                    ' before the E14 pass. An empty list makes the index -1, which throws into the
                    ' Catch.
                    If Nr_Tipo_Arquivo = "CAT52" Then
                        If Mid(Lista_Arquivo(CInt(Lista_Arquivo.Count - 1)).ToString, 1, 3) = "EAD" Then
                            Lista_Arquivo.RemoveAt(CInt(Lista_Arquivo.Count - 1))
                        End If
                        System.IO.File.WriteAllLines(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo, Lista_Arquivo.ToArray(), System.Text.Encoding.Default)
                        Dim linha As String = ""
                        Dim eItem As String = ""
                        Dim Cnpj As String = ""
                        Dim Arquivo As String() = System.IO.File.ReadAllLines(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo)
                        Dim sw As System.IO.StreamWriter
                        ' The StreamWriter replaces the file in ASCII, so any character outside
                        ' ASCII is written as "?".
                        sw = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo, False, System.Text.Encoding.ASCII)
                        For Each Item In Arquivo
                            linha = Item.ToString
                            ' In an E14 line, characters 53 to 58 give the value matched against
                            ' NR_CUPOM_FISCAL and characters 178 to 191 hold the CNPJ field. When
                            ' that field is all zeros, NR_CPFCNPJ is looked up in TBL_PDV by
                            ' receipt, printer and branch.
                            If Mid(linha, 1, 3) = "E14" Then
                                eItem = Mid(linha, 53, 6)
                                Cnpj = Mid(linha, 178, 14)
                                If Cnpj = "00000000000000" Then
                                    Cnpj = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CPFCNPJ", "TBL_PDV", "NR_CUPOM_FISCAL = " & Val(eItem) & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
                                    ' Punctuation is stripped and the value is left-padded with
                                    ' zeros to 14 digits, so "123.456.789-09" becomes
                                    ' "00012345678909" and an empty lookup gives fourteen zeros.
                                    ' The rewritten line keeps only the first 177 characters, so
                                    ' anything past column 191 is dropped.
                                    Cnpj = Replace(Replace(Replace(Cnpj, ".", ""), "/", ""), "-", "").PadLeft(14, "0"c)
                                    sw.WriteLine(Mid(linha, 1, 177) & Cnpj)
                                Else
                                    sw.WriteLine(linha)
                                End If
                            Else
                                sw.WriteLine(linha)
                            End If
                        Next
                        sw.Close()
                    End If
                End If

                ' Signing is skipped only for MFD files from callers other than frm_ArqAC_1704.
                ' For CAT52 it runs after the EAD line has been removed and the E14 lines
                ' rewritten. Process.Start then opens the file with the shell's default handler;
                ' Nm_Arquivo ends in ".txt", so the ".MFD" replacement leaves it unchanged.
                If Nr_Tipo_Arquivo <> "MFD" Or frm_Chamou = "frm_ArqAC_1704" Then
                    iRetorno = Pririro_ECF.generateEAD(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo, Ds_Chave_Publica, Ds_Chave_Privada, sSigla_Filial, 1)
                    If iRetorno = 0 Then
                        MsgBox("Assinatura EAD do Arquivo [ArquivoMFD.txt] Falhou!", 64, "Atenção")
                    End If
                    Process.Start(My.Application.Info.DirectoryPath & "\PafEcf\\" & Nm_Arquivo.Replace(".MFD", ".txt"))
                End If
            End If

            ' frm_Chamou is cleared so that a later call cannot follow this caller's route. The
            ' label text is set whether or not the file was found.
            frm_Chamou = ""
            frm_Principal.lbl_Produto.Text = "Arquivo " & Nr_Tipo_Arquivo & " Gerado Com Sucesso"
            frm_Principal.lbl_Produto.Text = "Arquivo " & Nr_Tipo_Arquivo & " Gerado Com Sucesso"

        Catch ex As Exception
            ' The error path also clears frm_Chamou and passes the message, with the method name,
            ' to Trata_Erros. Any exception from the vendor calls, file moves, record reads or
            ' lookups ends here.
            frm_Chamou = ""
            frm_Principal.st_Status.Text = "Erro Ao Gerar Arquivo " & Nr_Tipo_Arquivo
            frm_Principal.lbl_Produto.Text = "Erro Ao Gerar Arquivo " & Nr_Tipo_Arquivo
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


End Module
