' Handles the main form's menu commands for programming and querying the fiscal printer, plus
' several cancel, fiscal and help actions. The printer handlers branch on
' Variaveis.Codigo_Modelo_Impressora and call the matching vendor library. Each handler stores
' that library's return code in the shared Variaveis.iRetorno and passes a failure to the same
' library's error report. Most other handlers stop while Get_Cupom_Aberto(True) reports an open
' receipt, and otherwise hand the work to a routine or form of frm_Principal. Handlers with a Try
' send exceptions to Trata_Erros with the handler's own name, and two helpers read and decrypt a
' reseller code from the configuration before acting.
Imports ADODB

Imports Pririro
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Reflection
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Utilitarios

Imports Mivorio.Empresarial.Entities.Usuarios
Imports Mivorio.Empresarial.Repositorio.Usuarios
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Negocios.Integracoes.Movidesk
Imports Mivorio.SuporteOnline.Exceptions
Imports Mivorio.Empresarial.Negocios.Principal.Pdv
Imports Mivorio.Empresarial.Negocios.Principal
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities

Imports Mivorio.Empresarial.Entities.Orcamento
Imports Mivorio.Empresarial.Repositorio.Orcamento

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Função/Sub"

#Region "Menu Programar ECF"

    ' Programar ----------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Programar_ECF_Horario_Verao_Click(sender As Object, e As EventArgs) _
        Handles mnu_Programar_ECF_Horario_Verao.Click

        ' The Try covers both message boxes and every vendor call, so an exception from any
        ' printer library reaches Trata_Erros instead of escaping the menu click.
        Try

            ' This first box only explains the toggle and appears every time, and the user has no
            ' way to cancel from it.
            MsgBox("PROGRAMA E DESPROGRAMA O HORÁRIO DE VERÃO." & vbCrLf &
                   "SE A IMPRESSORA JÁ ESTIVER NO HORÁRIO DE VERÃO" & vbCrLf &
                   "O MESMO SERÁ DESPROGRAMADO ATRASANDO O" & vbCrLf &
                   "RELÓGIO EM 1 (UMA) HORA, CASO CONTRÁRIO" & vbCrLf &
                   "SERÁ ADIANTADO 1 (UMA) HORA.", vbInformation, My.Application.Info.Title)

            ' Nothing is sent to the printer unless this second box returns Yes, and any other
            ' answer leaves the handler without making a call.
            If MsgBox("A PROGRAMAÇÃO DO HORÁRIO DE VERÃO SERÁ" & vbCrLf &
                      " REALIZADA SOMENTE APÓS UMA REDUÇÃO Z. " & vbCrLf &
                      "PARA DESPROGRAMAR, SOMENTE 1 (UMA) HORA APÓS A " & vbCrLf &
                      "REDUÇÃO Z E NÃO PODE TER HAVIDO MOVIMENTO " &
                      "NA IMPRESSORA NESSE PERÍODO." & vbCrLf & vbCrLf &
                      "CONFIRMA A PROGRAMAÇÃO?",
               MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) =
                MsgBoxResult.Yes Then

                ' The printer model code chooses the vendor library. Codes 1 and 10 run the same
                ' Pririro calls, and a code with no Case here does nothing and shows nothing.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro ' Pririro
                        ' The status goes into the shared Variaveis.iRetorno, which every printer
                        ' handler overwrites, so it is tested at once.
                        Variaveis.iRetorno = pririro_ECF.Pririro_FI_ProgramaHorarioVerao()
                        ' Pririro, Elgin, the ECF library and the Daruma framework report success
                        ' as 1, but Epson reports it as 0. The empty branch leaves success silent,
                        ' and only a failure reaches the vendor's error report.
                        If Variaveis.iRetorno = 1 Then
                        Else
                            ' The text names the handler and the vendor call, so the error report
                            ' shows where the failure came from. Both Pririro branches pass False
                            ' as the second argument.
                            pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                                "mnu_Programar_ECF_Horario_Verao_Click - Pririro_FI_ProgramaHorarioVerao", False)
                        End If
                    ' For these three models the refusal comes after the user has already
                    ' confirmed, and no library call is made.
                    Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet ' Sweda / Urano / Diebold
                        MsgBox("FUNÇÃO NÃO SUPORTADA PARA ESTE MODELO DE ECF!", vbExclamation, My.Application.Info.Title)
                    Case ModeloImpressora.Epson ' Epson
                        Variaveis.iRetorno = epson_ecf.EPSON_Config_Horario_Verao()
                        If Variaveis.iRetorno = 0 Then
                        Else
                            epson_ecf.Epson_Verifica_iRetorno_Impressora(
                                "mnu_Programar_ECF_Horario_Verao_Click - EPSON_Config_Horario_Verao")
                        End If
                    Case ModeloImpressora.ElginX5 ' Elgin
                        Variaveis.iRetorno = elgin_ecf.Elgin_ProgramaHorarioVerao()
                        If Variaveis.iRetorno = 1 Then
                        Else
                            elgin_ecf.Elgin_Verifica_iRetorno_Impressora(
                                "mnu_Programar_ECF_Horario_Verao_Click - Elgin_ProgramaHorarioVerao")
                        End If
                    ' The Sweda model is served by the ECF_ECF library, whose error report is
                    ' Sweda_Verifica_iRetorno_Impressora.
                    Case ModeloImpressora.Sweda ' ECF

                        Variaveis.iRetorno = ECF_ECF.ECF_ProgramaHorarioVerao()
                        If Variaveis.iRetorno = 1 Then
                        Else
                            ECF_ECF.Sweda_Verifica_iRetorno_Impressora(
                                "mnu_Programar_ECF_Horario_Verao_Click - ECF_ProgramaHorarioVerao")
                        End If
                    Case ModeloImpressora.PririroUsb
                        ' This branch makes the same call, uses the same success value and passes
                        ' the same error text and False flag as the Pririro branch.
                        Variaveis.iRetorno = pririro_ECF.Pririro_FI_ProgramaHorarioVerao()
                        If Variaveis.iRetorno = 1 Then
                        Else
                            pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                                "mnu_Programar_ECF_Horario_Verao_Click - Pririro_FI_ProgramaHorarioVerao", False)
                        End If
                End Select
            End If

        Catch ex As Exception
            ' MethodInfo.GetCurrentMethod().Name gives this handler's own name and Me.Name gives
            ' the form's name, so the log shows which menu command failed.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------

    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click(sender As Object, e As EventArgs) _
        Handles mnu_Programar_ECF_Data_Ultimo_Movimento_RZ.Click

        Try

            ' Both strings are replaced by space-filled strings of 8 and 70 characters before a
            ' vendor call receives them. The reads below pick characters by position, and Mid past
            ' the end of a string returns an empty string rather than raising an error.
            Dim Data_Ultimo_Movimento As String = String.Empty
            Dim Retorno_Impressora As String = String.Empty
            Data_Ultimo_Movimento = Space(8)
            Retorno_Impressora = Space(70)

            ' A printer model with no Case here leaves the handler without showing anything.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro ' Pririro

                    Variaveis.iRetorno = pririro_ECF.Pririro_FI_DataMovimentoUltimaReducaoMFD(Data_Ultimo_Movimento)
                    ' The buffer is read as three pairs for day, month and year, so "150324" is
                    ' shown as "15/03/24". The box appears before iRetorno is tested, so on a
                    ' failure the date box comes first and the error report follows it.
                    MsgBox(
                        "DATA ÚLTIMA REDUÇÃO Z: " & Mid(Data_Ultimo_Movimento, 1, 2) & "/" & Mid(Data_Ultimo_Movimento, 3, 2) & "/" &
                        Mid(Data_Ultimo_Movimento, 5, 2), vbInformation, My.Application.Info.Title)
                    If Variaveis.iRetorno = 1 Then
                    Else
                        pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click - Pririro_FI_DataMovimentoUltimaReducaoMFD", False)
                    End If
                Case ModeloImpressora.Daruma ' Sweda / Urano / Diebold

                    Dim Cod_Retorno As String
                    ' CStr gives the string "134", and that string is the code handed to the
                    ' Daruma call.
                    Cod_Retorno = CStr(134)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(Cod_Retorno,
                                                                                            Data_Ultimo_Movimento)
                    If Variaveis.iRetorno = 1 Then
                    Else
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                    ' This branch reads four year characters from position 5, so "15032024" is
                    ' shown as "15/03/2024".
                    MsgBox(
                        "DATA ÚLTIMO MOVIMENTO DE REDUÇÃO Z: " & Mid(Data_Ultimo_Movimento, 1, 2) & "/" &
                        Mid(Data_Ultimo_Movimento, 3, 2) & "/" & Mid(Data_Ultimo_Movimento, 5, 4), vbInformation,
                        My.Application.Info.Title)
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet ' Sweda / Urano / Diebold

                    ' FiscNet_Obtem_Retornos fills Retorno_Impressora. When it returns False the
                    ' handler exits here and shows no message of its own.
                    If Urano_ECF.FiscNet_Obtem_Retornos(Retorno_Impressora, "Reducao Z", "LeTexto",
                                                        "NomeTexto", "DadosUltimaReducaoZ", 7, True) = False Then
                        Exit Sub
                    End If
                    ' Characters 583–584, 585–586 and 587–588 of the returned text are joined with
                    ' slashes, so "150324" at those positions becomes "15/03/24".
                    Data_Ultimo_Movimento = Mid(Retorno_Impressora, 583, 2) & "/" & Mid(Retorno_Impressora, 585, 2) & "/" & Mid(Retorno_Impressora, 587, 2)
                    ' CDate parses the text under the current culture, and Format rewrites it with
                    ' a four-digit year, turning "15/03/24" into "15/03/2024" under a day-first
                    ' culture. Text that isn't a date makes CDate throw, and the exception goes to
                    ' the Catch.
                    Data_Ultimo_Movimento = Format(CDate(Data_Ultimo_Movimento), "dd/MM/yyyy")
                    MsgBox("DATA ÚLTIMO MOVIMENTO DE REDUÇÃO Z: " & Data_Ultimo_Movimento, vbInformation, My.Application.Info.Title)
                Case ModeloImpressora.Epson ' Epson

                    ' Epson writes its data into the 70-character buffer rather than the
                    ' 8-character one used by the other models.
                    Variaveis.iRetorno = epson_ecf.EPSON_Obter_Dados_Jornada(Retorno_Impressora)
                    ' The date comes from characters 15–16, 17–18 and 19–22, so "15032024"
                    ' starting at position 15 is shown as "15/03/2024".
                    MsgBox(
                        "DATA ÚLTIMA REDUÇÃO Z: " & Mid(Retorno_Impressora, 15, 2) & "/" & Mid(Retorno_Impressora, 17, 2) &
                        "/" & Mid(Retorno_Impressora, 19, 4), vbInformation, My.Application.Info.Title)
                    If Variaveis.iRetorno = 0 Then
                    Else
                        epson_ecf.Epson_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click - EPSON_Obter_Dados_Jornada")
                    End If
                Case ModeloImpressora.ElginX5 ' Elgin

                    ' Elgin uses the same six-character, two-digit-year layout as Pririro, and the
                    ' date box again comes before the return check.
                    Variaveis.iRetorno = elgin_ecf.Elgin_DataMovimentoUltimaReducaoMFD(Data_Ultimo_Movimento)
                    MsgBox(
                        "DATA ÚLTIMA REDUÇÃO Z: " & Mid(Data_Ultimo_Movimento, 1, 2) & "/" & Mid(Data_Ultimo_Movimento, 3, 2) & "/" &
                        Mid(Data_Ultimo_Movimento, 5, 2), vbInformation, My.Application.Info.Title)
                    If Variaveis.iRetorno = 1 Then
                    Else
                        elgin_ecf.Elgin_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click - Elgin_DataMovimentoUltimaReducaoMFD")
                    End If
                Case ModeloImpressora.Sweda ' ECF

                    ' The Sweda call fills the same 8-character buffer and is read with the same
                    ' two-digit-year layout.
                    Variaveis.iRetorno = ECF_ECF.ECF_DataMovimentoUltimaReducaoMFD(Data_Ultimo_Movimento)
                    MsgBox(
                        "DATA ÚLTIMA REDUÇÃO Z: " & Mid(Data_Ultimo_Movimento, 1, 2) & "/" & Mid(Data_Ultimo_Movimento, 3, 2) & "/" &
                        Mid(Data_Ultimo_Movimento, 5, 2), vbInformation, My.Application.Info.Title)
                    If Variaveis.iRetorno = 1 Then
                    Else
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click - ECF_DataMovimentoUltimaReducaoMFD")
                    End If
                Case ModeloImpressora.PririroUsb
                    ' This branch repeats the Pririro branch call for call, including the False
                    ' flag passed to the error report.
                    Variaveis.iRetorno = pririro_ECF.Pririro_FI_DataMovimentoUltimaReducaoMFD(Data_Ultimo_Movimento)
                    MsgBox(
                        "DATA ÚLTIMA REDUÇÃO Z: " & Mid(Data_Ultimo_Movimento, 1, 2) & "/" & Mid(Data_Ultimo_Movimento, 3, 2) & "/" &
                        Mid(Data_Ultimo_Movimento, 5, 2), vbInformation, My.Application.Info.Title)
                    If Variaveis.iRetorno = 1 Then
                    Else
                        pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ_Click - Pririro_FI_DataMovimentoUltimaReducaoMFD", False)
                    End If
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ' --------------------------------------------------------------------------------------------------

    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Programar_ECF_Verifica_Horario_Verao_Click(sender As Object, e As EventArgs) _
        Handles mnu_Programar_ECF_Verifica_Horario_Verao.Click

        Try

            ' Flags_Fiscais starts at 0 and keeps that value until a flags call writes it, and a
            ' value of 0 reads as not programmed.
            Dim Flags_Fiscais As Integer
            ' Horario_Verao also starts at 0, and the Epson test below treats 0 as not programmed.
            Dim Horario_Verao As Integer
            Dim Retorno_Impressora As String = String.Empty
            ' Sweda receives a two-character buffer, and the Daruma branch shrinks it to one
            ' character before its own call.
            Retorno_Impressora = Space(2)

            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro ' Pririro
                    Variaveis.iRetorno = pririro_ECF.Pririro_FI_FlagsFiscais(Flags_Fiscais)
                    ' Only a flags value with bit 4 set counts as programmed, whatever else it
                    ' holds.
                    If (Flags_Fiscais And 4) = 0 Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If

                    ' As in the other branches, the result box is shown before the return code is
                    ' tested.
                    If Variaveis.iRetorno = 1 Then
                    Else
                        pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Verifica_Horario_Verao_Click - Pririro_FI_FlagsFiscais", False)
                    End If

                Case ModeloImpressora.Daruma ' Sweda / Urano / Diebold

                    Retorno_Impressora = Space(1)
                    Dim Cod_Retorno As String
                    ' The code 108 is handed to the Daruma call as the string "108", and the
                    ' one-character buffer receives the answer.
                    Cod_Retorno = CStr(108)
                    Variaveis.iRetorno = Daruma_ECF_FrameWork.rRetornarInformacao_ECF_Daruma(Cod_Retorno,
                                                                                            Retorno_Impressora)
                    ' Only the exact text "0" counts as not programmed. Any other buffer content,
                    ' including the untouched space, leads to the programmed message.
                    If Retorno_Impressora = "0" Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If
                    If Variaveis.iRetorno = 1 Then
                    Else
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet ' Sweda / Urano / Diebold

                    ' These two models get only the refusal and make no library call.
                    MsgBox("FUNÇÃO NÃO SUPORTADA PARA ESTE MODELO DE ECF!", vbExclamation, My.Application.Info.Title)
                Case ModeloImpressora.Epson ' Epson
                    Variaveis.iRetorno = epson_ecf.EPSON_Obter_Estado_Horario_Verao(Horario_Verao)
                    ' For an Integer, Nothing is 0, so this is a test for zero. A value of 0 shows
                    ' not programmed and any other value, such as 1, shows programmed.
                    If Horario_Verao = Nothing Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If
                    If Variaveis.iRetorno = 0 Then
                    Else
                        epson_ecf.Epson_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Verifica_Horario_Verao_Click - EPSON_Obter_Estado_Horario_Verao")
                    End If
                Case ModeloImpressora.ElginX5 ' Elgin
                    Variaveis.iRetorno = elgin_ecf.Elgin_FlagsFiscais(Flags_Fiscais)
                    ' This uses the same bit test as the Pririro branch. Flags 6 (binary 110)
                    ' contain 4 and read as programmed, while flags 3 (binary 011) do not.
                    If (Flags_Fiscais And 4) = 0 Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If

                    If Variaveis.iRetorno = 1 Then
                    Else
                        elgin_ecf.Elgin_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Verifica_Horario_Verao_Click - Elgin_FlagsFiscais")
                    End If

                Case ModeloImpressora.Sweda ' ECF

                    Variaveis.iRetorno = ECF_ECF.ECF_VerificaHorarioVerao(Retorno_Impressora)
                    ' The whole two-character buffer is compared with "0", so only a buffer that
                    ' holds exactly "0" shows the not-programmed message.
                    If Retorno_Impressora = "0" Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If

                    If Variaveis.iRetorno = 1 Then
                    Else
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Verifica_Horario_Verao_Click - ECF_VerificaHorarioVerao")
                    End If
                Case ModeloImpressora.PririroUsb
                    ' This branch repeats the Pririro branch: the same flags call, the same bit
                    ' test and the same error text.
                    Variaveis.iRetorno = pririro_ECF.Pririro_FI_FlagsFiscais(Flags_Fiscais)
                    If (Flags_Fiscais And 4) = 0 Then
                        MsgBox("RELÓGIO DA IMPRESSORA NÃO PROGRAMADO PARA HORÁRIO DE VERÃO.", vbInformation,
                               My.Application.Info.Title)
                    Else
                        MsgBox("RELÓGIO DA IMPRESSORA PROGRAMADO PARA HORÁRIO DE VERÃO!", vbInformation, My.Application.Info.Title)
                    End If
                    If Variaveis.iRetorno = 1 Then
                    Else
                        pririro_ECF.Pririro_Verifica_iRetorno_Impressora(
                            "mnu_Programar_ECF_Verifica_Horario_Verao_Click - Pririro_FI_FlagsFiscais", False)
                    End If
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------

#End Region

#Region "Outras Funções"

    ' Outras Funções -----------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Desconto_Item_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Desconto_Item.Click
        Try
            ' All the work happens in Cancela_Desconto_Item, and this handler only routes its
            ' exceptions to Trata_Erros.
            Cancela_Desconto_Item()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Acréscimo_Item_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Acréscimo_Item.Click
        Try
            ' Cancela_Acrescimo_Item does the work, and this wrapper only adds the standard error
            ' handling.
            Cancela_Acrescimo_Item()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Desconto_Total_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Desconto_Total.Click
        Try
            ' Cancela_Desconto_Total_Cupom does the work, with no receipt-open check in front of
            ' it.
            Cancela_Desconto_Total_Cupom()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Acrescimo_Total_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Acrescimo_Total.Click
        Try
            ' Cancela_Acrescimo_Total_Cupom does the work, with the same error handling as its
            ' neighbours.
            Cancela_Acrescimo_Total_Cupom()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------
    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Fechamento_Cupom_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Fechamento_Cupom.Click
        Try
            ' The Enabled check stops the command whenever the item is disabled, however the
            ' handler is reached.
            If mnu_Outras_Funcoes_Cancela_Fechamento_Cupom.Enabled = False Then Exit Sub
            ' "^{ESC}" is Ctrl+Esc in SendKeys notation and goes to the active window. The cancel
            ' therefore runs through whatever key handling reacts to that combination, not through
            ' a direct call.
            SendKeys.Send("^{ESC}")
        Catch ex As Exception
            Trata_Erros _
                (ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------
#End Region

    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal_Click(sender As Object, e As EventArgs) _
        Handles mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal.Click
        Try
            ' The shared frm_Chamou receives this form's name plus "_Cancelar_NC" before the
            ' authorization form is shown, so the value is already set whenever that form reads
            ' it.
            Variaveis.frm_Chamou = Me.Name & "_Cancelar_NC"
            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
            ' X_Autorizou_Credito is read right after the form call returns, and unless it is True
            ' the cancel routine never runs.
            If Variaveis.X_Autorizou_Credito = False Then
                Exit Sub
            End If
            Cancela_Recebimento_Nao_Fiscal()
        Catch ex As Exception
            Trata_Erros _
                (ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------

    ' --------------------------------------------------------------------------------------------------
    Private Sub mnu_Programar_ECF_RetornaModeloMarcaECF_Click(sender As Object, e As EventArgs) _
        Handles mnu_Programar_ECF_RetornaModeloMarcaECF.Click
        Try
            ' When Get_Cupom_Aberto(True) returns True the command stops, and Get_Marca_Modelo_ECF
            ' is not called while a receipt is open.
            If Get_Cupom_Aberto(True) Then
                Exit Sub
            End If

            Get_Marca_Modelo_ECF()
        Catch ex As Exception
            Trata_Erros _
                (ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ' --------------------------------------------------------------------------------------------------

    Private Sub mnu_Programar_ECF_ObterNumeroFabricacaoECF_Click(sender As Object, e As EventArgs) _
        Handles mnu_Programar_ECF_ObterNumeroFabricacaoECF.Click
        Try
            ' Unlike the commands around it, this one skips the Get_Cupom_Aberto check and calls
            ' Get_Serie_ECF at any time.
            Get_Serie_ECF()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Fiscal_ImprimirComprovanteEntrega_Click(sender As Object, e As EventArgs) _
        Handles mnu_Fiscal_ImprimirComprovanteEntrega.Click
        Try
            ' The same open-receipt guard keeps frm_Comprovante_Entrega from opening during a
            ' sale.
            If Get_Cupom_Aberto(True) Then
                Exit Sub
            End If

            Centra_Pesquisa_Sem_Maximizar(frm_Comprovante_Entrega)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Fiscal_TabIndiceTecnicoProducao_Click(sender As Object, e As EventArgs) _
        Handles mnu_Fiscal_TabIndiceTecnicoProducao.Click
        ' The handler only shows a fixed warning and has no Try of its own.
        MsgBox("Este PAF-ECF Não executa funções de baixa de estoque com base em índices técnicos de produção," &
               vbCrLf &
               " não podendo ser utilizado por estabelecimento que necessite deste recurso.", vbExclamation,
               My.Application.Info.Title)
    End Sub

    Private Sub mnu_Ajuda_Click(sender As Object, e As EventArgs)
        Try
            ' Ajuda does the work, and any exception it raises is logged through Trata_Erros with
            ' this handler's name.
            Ajuda()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub mnu_Ajuda_SuporteOnLine_Click(sender As Object, e As EventArgs)
    End Sub


    Private Sub IniciarSuporteOnline()

        Try

            ' The reseller code is read from the personalization settings and decrypted in one
            ' chained call, and a failure anywhere in the chain lands in the general Catch.
            Dim codigoRevendaCripto As String = New PadroesRepositorio(
                RepositorioBaseEmpresarial.ObterInstancia).ObterConfiguracoesPersonalizacao() _
                .DesencriptarCodigoRevendaMivorio()
            ' Convert.ToInt32 throws when Variaveis.Codigo_Usuario can't be converted, and that
            ' exception also reaches the general Catch before any message appears.
            Dim usuario As Usuario =
                    New UsuarioRepositorio(
                        RepositorioBaseEmpresarial.ObterInstancia).ObterUsuario(Convert.ToInt32(Variaveis.Codigo_Usuario))

            ' Only the decrypted code "003" goes further, and any other code leaves the method
            ' silently.
            If codigoRevendaCripto.Equals("003") Then
                If String.IsNullOrWhiteSpace(codigoRevendaCripto) Then
                    MsgBox("Licença não encontrada.", vbExclamation,
                           My.Application.Info.Title)
                    Exit Sub
                End If

                ' A SuporteOnlineServico is built with the reseller code and asked for this user's
                ' record, and only that record's Url is kept.
                Dim url = New SuporteOnlineServico(codigoRevendaCripto).BuscarUsuarioMivorioId(usuario,
                        codigoRevendaCripto).Url

                If String.IsNullOrWhiteSpace(url) Then
                    MsgBox("URL de acesso não encontrada.", vbExclamation,
                           My.Application.Info.Title)
                    Exit Sub
                End If

                ' Process.Start hands the URL to the operating system, so it opens outside the
                ' application.
                Process.Start(url)
            End If

        Catch ex As ResponseErroException
            ' ResponseErroException is caught before the general Exception, so its message appears
            ' as-is in a warning box. If the general Catch came first, this block would never run
            ' and these errors would go to Trata_Erros.
            MsgBox(ex.Message, vbExclamation, My.Application.Info.Title)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza Do Evento " &
                MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub VerificaListaDirect()

        ' The reseller value is fetched by Funcoes.retornarValorConsulta from a query ordered by
        ' CD_ID and then decrypted by clsCrypto with False.
        Dim lsCnpj = New Cryptografia().clsCrypto(
                        Funcoes.retornarValorConsulta(Of String)("SELECT CD_REVENDA_MIVORIO FROM DBO.TBL_CONFIGURACOES_PERSONALIZACAO ORDER BY CD_ID", "", False),
                        False)

        ' Mid starting at Length - 2 for three characters takes the last three, so a 14-character
        ' value gives characters 12 to 14. The flag is set when Funcoes.ToInteger returns 3 or 6
        ' for them. A value shorter than three characters gives Mid a start below 1, which makes
        ' it throw, and this method has no Try.
        If (Funcoes.ToInteger(Mid(lsCnpj, lsCnpj.Length - 2, 3), 0) = 3) Or
            (Funcoes.ToInteger(Mid(lsCnpj, lsCnpj.Length - 2, 3), 0) = 6) Then
            ' X_Cliente_Direct is only ever set to True here and never cleared, so a True from an
            ' earlier call survives a later value that doesn't match.
            Me.X_Cliente_Direct = True
        End If

    End Sub

    '------------------------------------------------------------------------------------------------------------------
    Private Sub mnu_Fiscal_NFCe_Inutilizar_Click(sender As Object, e As EventArgs) _
        Handles mnu_Fiscal_NFCe_Inutilizar.Click
        Try

            ' The open-receipt guard runs before the NFC-e inutilization form can open.
            If Get_Cupom_Aberto(True) Then
                Exit Sub
            End If

            ' frm_NFCe_Inutilizacao opens through Centra_Detalhamento_Sem_Maximizar with 1 as its
            ' second argument, unlike the Centra_Pesquisa_Sem_Maximizar calls used elsewhere.
            Centra_Detalhamento_Sem_Maximizar(frm_NFCe_Inutilizacao, 1)


        Catch ex As Exception
            Trata_Erros _
                (ex.Message & vbCrLf & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
