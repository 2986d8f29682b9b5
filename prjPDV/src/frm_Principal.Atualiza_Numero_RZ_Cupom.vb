' Reads the number and movement date of the last Redução Z from whichever fiscal printer model is
' configured, then links that day's TBL_PDV sales rows to the matching TBL_PDV_REDUCAO_Z record.
' Each printer branch parses its own driver buffer layout into two strings: a reduction number and
' a dd/MM/yyyy date. Both are validated before any database work. The database step disables a
' trigger on TBL_PDV, runs two UPDATEs, re-enables the trigger and then calls Procedures.GravarMD5
' on the touched tables. A small helper builds numeric format strings for a given number of
' decimal places.
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Strings
Imports BemaFI32
Imports ECF
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Views
Imports Mivorio.Empresarial.Negocios

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Rotinas"

    Private Sub Atualiza_Numero_RZ_Cupom()
        Try
            Dim Dados() As String
            Dim DadosECF As String = String.Empty
            Dim Numero_Reducao_Z As String = String.Empty
            Dim Data_Movimento_RZ As String = String.Empty
            Dim Impressora_Buffer As String = String.Empty
            Dim Impressora_Buffer_Milenium As String = String.Empty
            Dim Impressora_Dados_DadosUltimaRZ_Dataregis As String = String.Empty

            ' The same wait message goes to both the status bar and the product label, so the
            ' operator sees it whichever is visible while the printer is queried.
            st_Status.Text = "Aguarde... Buscando Número Da Redução Z Dos Lançamentos"
            lbl_Produto.Text = "Aguarde... Buscando Número Da Redução Z Dos Lançamentos"

            ' Each case must leave Numero_Reducao_Z and Data_Movimento_RZ filled. A model with no
            ' case, or the empty Nfce case, leaves both empty, so the validation after the Select
            ' skips the database step.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    Numero_Reducao_Z = Variaveis.ImpressoraECF.Informacao.DadosUltimaReducao.NumeroCupomReducao
                    Data_Movimento_RZ = Variaveis.ImpressoraECF.Informacao.DadosUltimaReducao.DataMovimento
                Case ModeloImpressora.Daruma
                    'Impressora Daruma
                    DadosECF = Space(8)
                    ' The driver writes into the preallocated DadosECF buffer. For Daruma a return
                    ' of 1 means success, and any other value shows the driver message and
                    ' abandons the update.
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(70, DadosECF)
                    If Variaveis.iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        Exit Sub
                    End If

                    Impressora_Buffer = Space(1209)       'Buffer
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarDadosReducaoZ_ECF_Daruma(Impressora_Buffer)
                    If Variaveis.iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    ' The buffer is semicolon-separated: field 30 holds the reduction number, and
                    ' field 0 starts with the date as ddMMyyyy. Mid(…,1,2), Mid(…,3,2) and
                    ' Mid(…,5,4) take characters 1-2, 3-4 and 5-8.
                    Dados = Split(Impressora_Buffer, ";")
                    Numero_Reducao_Z = Dados(30)
                    Data_Movimento_RZ = Mid(Dados(0), 1, 2) & "/" & Mid(Dados(0), 3, 2) & "/" & Mid(Dados(0), 5, 4)
                    ' Round-tripping through CDate normalises the text to dd/MM/yyyy and throws on
                    ' an impossible date, which the outer Catch reports.
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
                Case ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Urano
                    Impressora_Buffer = ""
                    'Chama funcao generica para retornar informacoes sobre a impressora.
                    If Urano_ECF.FiscNet_Obtem_Retornos(Impressora_Buffer,
                                                        "Reducao Z",
                                                        "LeTexto",
                                                        "NomeTexto",
                                                        "DadosUltimaReducaoZ",
                                                        7,
                                                        True) = False Then
                        Exit Sub
                    End If

                    ' The date sits at characters 583-588 of the returned text as ddMMyy with a
                    ' two-digit year. An unparseable value falls back to 01/01/1900, so unlike the
                    ' other branches this CDate cannot throw.
                    Data_Movimento_RZ = Mid(Impressora_Buffer, 583, 2) & "/" & Mid(Impressora_Buffer, 585, 2) & "/" & Mid(Impressora_Buffer, 587, 2)
                    If Not IsDate(Data_Movimento_RZ) Then
                        Data_Movimento_RZ = "01/01/1900"
                    End If
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
                    ' A second driver query reads the integer named COO, and that value is used as
                    ' the reduction number for this model.
                    If Urano_ECF.FiscNet_Obtem_Retornos(Impressora_Buffer_Milenium,
                                                        "Gera Movimento Redução Z",
                                                        "LeInteiro",
                                                        "NomeInteiro",
                                                        "COO",
                                                        7,
                                                        True) = False Then
                        Exit Sub
                    End If

                    Numero_Reducao_Z = Impressora_Buffer_Milenium
                Case ModeloImpressora.Epson
                    'Impressora Epson
                    DadosECF = Space(1167)
                    ' Epson reports success with 0, not 1 as the other drivers do, so the check
                    ' here is inverted.
                    Variaveis.iRetorno = Epson_ECF.EPSON_Obter_Dados_Ultima_RZ(DadosECF)
                    If Variaveis.iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Atualiza Nr. RZ Cupom - ECF_DadosUltimaReducao")
                        Exit Sub
                    End If

                    ' Fixed-position layout: the reduction number is characters 21-26, and the
                    ' date is characters 1160-1167 as ddMMyyyy.
                    Numero_Reducao_Z = Mid(DadosECF, 21, 6)
                    Data_Movimento_RZ = Mid(DadosECF, 1160, 2) & "/" & Mid(DadosECF, 1162, 2) & "/" & Mid(DadosECF, 1164, 4)
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
                Case ModeloImpressora.ElginX5
                    'Impressora Elgin
                    DadosECF = Space(631)
                    Variaveis.iRetorno = Elgin_ECF.Elgin_DadosUltimaReducao(DadosECF)
                    If Variaveis.iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Atualiza Nr. RZ Cupom - Elgin_DadosUltimaReducao")
                        Exit Sub
                    End If
                    ' Comma-separated layout: field 10 is the reduction number, and field 13 is
                    ' the date as ddMMyy.
                    Dados = Split(DadosECF, ",")
                    Numero_Reducao_Z = Dados(10)
                    Data_Movimento_RZ = Mid(Dados(13), 1, 2) & "/" & Mid(Dados(13), 3, 2) & "/" & Mid(Dados(13), 5, 2)
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
                Case ModeloImpressora.Sweda
                    'Impressora Sweda
                    DadosECF = Space(631)
                    Variaveis.iRetorno = ECF_ECF.ECF_DadosUltimaReducao(DadosECF)
                    If Variaveis.iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Atualiza Nr. RZ Cupom - ECF_DadosUltimaReducao")
                        Exit Sub
                    End If
                    ' Sweda returns the same comma layout as Elgin X5, with the number in field 10
                    ' and the ddMMyy date in field 13.
                    Dados = Split(DadosECF, ",")
                    Numero_Reducao_Z = Dados(10)
                    Data_Movimento_RZ = Mid(Dados(13), 1, 2) & "/" & Mid(Dados(13), 3, 2) & "/" & Mid(Dados(13), 5, 2)
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
                ' No printer data is read here, so both values stay empty and nothing is written
                ' to the database.
                Case ModeloImpressora.Nfce
                    'Equação Fiscal
                Case ModeloImpressora.PririroUsb
                    'Impressora Pririro MP25 MFD
                    Impressora_Dados_DadosUltimaRZ_Dataregis = Space(1279)
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DadosUltimaReducaoMFD(Impressora_Dados_DadosUltimaRZ_Dataregis)
                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Atualiza Nr. RZ Cupom - Pririro_FI_DadosUltimaReducao", False)
                        Exit Sub
                    End If
                    Dados = Split(Impressora_Dados_DadosUltimaRZ_Dataregis, ",")
                    ' In the MFD layout the reduction number is field 3 and the movement date is
                    ' field 36 as ddMMyy.
                    Numero_Reducao_Z = Dados(3)
                    Data_Movimento_RZ = Mid(Dados(36), 1, 2) & "/" & Mid(Dados(36), 3, 2) & "/" & Mid(Dados(36), 5, 2)
                    Data_Movimento_RZ = Format(CDate(Data_Movimento_RZ), "dd/MM/yyyy")
            End Select

            ' All three values are later placed unquoted into SQL text, so each must pass these
            ' checks. Because And is used rather than AndAlso, all three tests are evaluated.
            If IsDate(Data_Movimento_RZ) And _
            IsNumeric(Numero_Reducao_Z) And _
            IsNumeric(Variaveis.Cd_Impressora) Then
                st_Status.Text = "Aguarde... Gravando Número Da Redução Z Dos Lançamentos"

                ' The Redução Z record is located by its operation counter and printer. A result
                ' that is not positive skips the update block.
                Dim Cd_RZ_PDV As Integer = Funcoes.retornarValorConsulta(Of Integer)($"SELECT CD_LANCAMENTO FROM TBL_PDV_REDUCAO_Z WHERE NR_CONTADOR_ORDEM_OPERACAO = {Numero_Reducao_Z} AND CD_IMPRESSORA  = {Variaveis.Cd_Impressora}", 0, False)

                If Data_Movimento_RZ = "00:00:00" Then
                    Data_Movimento_RZ = Format(Funcoes.Busca_DataHora_Servidor(1), "dd/MM/yyyy")
                End If
                If IsNumeric(Cd_RZ_PDV) Then
                    If Cd_RZ_PDV > 0 Then
                        Try
                            ' The trigger is switched off only for the bulk UPDATE on TBL_PDV. It
                            ' is switched back on both after the updates and in the Catch, so a
                            ' failure in between does not leave it disabled.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("ALTER TABLE DBO.TBL_PDV DISABLE TRIGGER TRG_TBL_PDV_REGATUALIZAR")
                            ' Every sale of this printer whose cupom date equals the movement date
                            ' is compared as yyyy-MM-dd through CONVERT style 120. Each matching
                            ' sale is linked to the reduction and set to status -2.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET CD_STATUS_PDV_STANDALONE = -2, CD_REDUCAO_Z = " & Cd_RZ_PDV & " WHERE CD_IMPRESSORA  = " & Variaveis.Cd_Impressora & " AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) = '" & Format(CDate(Data_Movimento_RZ), "yyyy-MM-dd") & "'")
                            ' The reduction row moves from status 2 to 1 only when id, printer and
                            ' date all match. A row in any other status is left unchanged.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_REDUCAO_Z SET CD_STATUS_PDV_STANDALONE = 1 " & _
                                                           " WHERE CD_LANCAMENTO = " & Cd_RZ_PDV & " " & _
                                                           " AND CD_IMPRESSORA  = " & Variaveis.Cd_Impressora & _
                                                           " AND CONVERT(VARCHAR(10), DT_MOVIMENTO, 120) = '" & Format(CDate(Data_Movimento_RZ), "yyyy-MM-dd") & "'" & _
                                                           " AND (CD_STATUS_PDV_STANDALONE = 2)")
                            RepositorioBaseEmpresarial.ObterInstancia.Query("ALTER TABLE DBO.TBL_PDV ENABLE  TRIGGER TRG_TBL_PDV_REGATUALIZAR")

                            ' GravarMD5 runs only after the updates, first for all of this
                            ' printer's rows in both tables. It then runs for the single reduction
                            ' row, whose filter requires status 1 and so depends on the UPDATE
                            ' above having succeeded.
                            Call Procedures.GravarMD5($"CD_IMPRESSORA = {Variaveis.Cd_Impressora}",
                                                "TBL_PDV", "")

                            Call Procedures.GravarMD5($"CD_IMPRESSORA = {Variaveis.Cd_Impressora}",
                                                "TBL_PDV_REDUCAO_Z", "")
                            Call Procedures.GravarMD5($"CD_LANCAMENTO = {Cd_RZ_PDV} AND CD_IMPRESSORA = {Variaveis.Cd_Impressora} AND CONVERT(VARCHAR(10), DT_MOVIMENTO, 120) = '{Format(CDate(Data_Movimento_RZ), "yyyy-MM-dd")}' AND (CD_STATUS_PDV_STANDALONE = 1)",
                                                     "TBL_PDV_REDUCAO_Z", "")
                            ' These messages are set only when every statement above completed
                            ' without an exception.
                            st_Status.Text = "Aguarde... Atualizando Número Da Redução Z Nos Lançamentos"
                            lbl_Produto.Text = "Aguarde... Atualizando Número Da Redução Z Nos Lançamentos"
                        Catch ex As Exception
                            RepositorioBaseEmpresarial.ObterInstancia.Query("ALTER TABLE DBO.TBL_PDV ENABLE TRIGGER TRG_TBL_PDV_REGATUALIZAR")
                            ' The inner Catch reports the error without rethrowing, so the method
                            ' finishes normally and the outer Catch is not reached.
                            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & "", Me.Name, Nothing)
                        End Try
                    End If
                End If
                Cd_RZ_PDV = 0
            End If
            DadosECF = Nothing
            Numero_Reducao_Z = Nothing
            Data_Movimento_RZ = Nothing
            Impressora_Buffer = Nothing
            Impressora_Dados_DadosUltimaRZ_Dataregis = Nothing
            Impressora_Buffer_Milenium = Nothing
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & "", Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a .NET custom numeric format with NumeroCasasDecimais zeros after the point. For
    ''' example, 2 gives "#,##0.00" and 0 gives "#,##0." with a trailing point.
    ''' </summary>
    Private Function GetFormatacaoCasasDecimais(ByVal NumeroCasasDecimais As Long) As String
        Return String.Format("#,##0.{0}", "".PadLeft(NumeroCasasDecimais, "0"))
    End Function

#End Region

End Class
