' Partial form code that runs three fiscal integration jobs (cupom fiscal sales, Redução Z and
' transport conhecimentos) and handles the NF series field. Each job asks for confirmation and
' marks missing date, empresa and filial values on ErrorProvider. It then builds a WHERE clause
' from the form fields, opens an ADO recordset over CnBanco and passes each key it reads to one
' Mivorio_Tributario instance, one call per row. Progress is shown in the form title,
' txt_Processados and ProgressBar, driven by the shared counters Nr_Registro and
' Nr_Registro_Atual. The log name, frm_Chamou and t_inicioArquivo are set in shared fields before
' the query. Elapsed time is computed and logged through Gravar_Log_Exportacao only when an
' exception is caught.
Imports System.IO
Imports ADODB
Imports Mivorio.Utilitarios.Funcoes
Imports Mivorio.Utilitarios.Globais
Imports Mivorio.Utilitarios.Procedures
Imports System.Data.SqlClient
Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

#Region "Modulo PDV"

#Region "Eventos Manutenção da Janela"

    ''' <summary>
    ''' On entry the field is passed to ComFocus with its hint text and the value 1, and LostFocus
    ''' passes the same 1 to SemFocus, so the two handlers stay paired.
    ''' </summary>
    Private Sub txt_SerieNF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.GotFocus
        Call ComFocus(txt_SerieNF,
                      "Código da Série da NF.",
                      1)
    End Sub

    Private Sub txt_SerieNF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.LostFocus
        Call SemFocus(txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        ' Each typed character goes out as its Int32 code through Numeros and comes back as the
        ' char that replaces it, so what the box accepts is decided by Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SerieNF_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SerieNF.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same series search as the button,
            ' by calling its click handler directly.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_SerieNF_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SerieNF_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating
        Dim Rst_Serie_NF As Recordset, Sb_SQL As String

        Try
            ' Text equal to txt_DescCampo is left without a lookup and without any change to the
            ' error state.
            If txt_SerieNF.Text = txt_DescCampo Then Exit Sub
            ' Only numeric text reaches the query, where it is spliced in as the CD_SERIE value;
            ' empty or non-numeric text clears the label and any error instead.
            If IsNumeric(txt_SerieNF.Text) Then
                Rst_Serie_NF = New Recordset
                With Rst_Serie_NF
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount report the real number of rows, which
                    ' the zero test below relies on.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Sb_SQL = "SELECT DS_SERIE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = " & txt_SerieNF.Text & " AND X_ATIVO = 1"
                    .Open(Sb_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    Sb_SQL = String.Empty
                    ' If no active series has this code, an error stays on the box and e.Cancel is
                    ' set, so focus remains on the field until the code is corrected.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' If more than one row matches, only the first row's DS_SERIE is shown.
                        lbl_SerieNF.Text = .Fields("DS_SERIE").Value
                        Call Provider_Erro(ErrorProvider, txt_SerieNF, "")
                    End If
                    .Close()
                End With
            Else
                lbl_SerieNF.Text = ""
                Call Provider_Erro(ErrorProvider, txt_SerieNF, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Botões da Janela"

    ''' <summary>
    ''' frm_Nome is given this form's name before Centra_Pesquisa opens frm_PesqFilial_Serie_NF.
    ''' </summary>
    Private Sub btn_SerieNF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SerieNF.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Sends each cupom fiscal sale in the chosen period and branch to Mivorio_Tributario: one call
    ''' per PDV record, or, in grouped mode, one call per Redução Z.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Cupom_Fiscal()
        Dim Rst_CupomFiscal As Recordset, Sb_SQL As String
        Dim Sb_SQL_Where As String

        ' The name comes from the current time with its colons removed, e.g. 14:05:09 becomes
        ' PDV_Exp_140509_.txt. It is set before the Try so the catch block can log to it.
        Ds_Nome_Arquivo_Log = "PDV_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Try
            If MsgBox("Confirma Integração Saídas - Cupom Fiscal?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            ' These checks only mark fields on ErrorProvider and do not stop the method; the
            ' single decision to stop is made by Verifica_ErrorProvider below.
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            ' Entidade is required when its box is enabled or when grouping by Redução Z (index
            ' 1), because that mode passes txt_Entidade.Text to the integration.
            If txt_Entidade.Enabled = True Or CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 1 Then
                If Not IsNumeric(txt_Entidade.Text) Then Call Provider_Erro(ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
            End If
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If
            ' An earlier file with the same time-of-day name is removed, so this run starts with a
            ' fresh log file.
            If File.Exists(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log) Then
                File.Delete(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log)
            End If
            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            ' This opening log call is made before any query runs; the matching call with error
            ' text and timing happens only in the catch block.
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)


            ' CD_PDV > 0 starts the clause, so every later filter can be appended with AND.
            Sb_SQL_Where = "(CD_PDV > 0) "
            Sb_SQL_Where = Sb_SQL_Where & " AND (CD_FILIAL = " & txt_Filial.Text & ") " &
                                          "AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            ' Both dates are sent to SQL as yyyy-MM-dd text through CONVERT style 102, and BETWEEN
            ' makes both ends of the range inclusive.
            Sb_SQL_Where = Sb_SQL_Where & " AND " &
                                          "(DT_MOVIMENTO " &
                                          "BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                                          "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' In grouped mode the document range filters CD_REDUCAO_Z and applies only when both
            ' bounds are numeric. Otherwise it filters NR_CUPOM_FISCAL whenever the final bound is
            ' numeric, taking a missing initial bound as 0, e.g. blank and 150 give BETWEEN 0 AND
            ' 150.
            If CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 1 Then
                If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                    Sb_SQL_Where = Sb_SQL_Where & " AND (CD_REDUCAO_Z >= " & txt_NrDocumento_Inicial.Text & ") AND (CD_REDUCAO_Z <= " & txt_NrDocumento_Final.Text & ")"
                End If
            Else
                If IsNumeric(txt_NrDocumento_Final.Text) Then
                    Sb_SQL_Where = Sb_SQL_Where & " AND " &
                                                  "(NR_CUPOM_FISCAL " &
                                                  "BETWEEN " & If(IsNumeric(txt_NrDocumento_Inicial.Text), CLng(txt_NrDocumento_Inicial.Text), 0) & " AND " & txt_NrDocumento_Final.Text & ")"
                End If
            End If
            Call Loading_Inicia()
            Rst_CupomFiscal = New Recordset
            With Rst_CupomFiscal
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Index 0 reads each sale ordered by movement date. The grouped query keeps only
                ' rows with CD_STATUS = 2 and collapses them to one row per CD_REDUCAO_Z.
                If CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 0 Then
                    Sb_SQL = "SELECT CD_PDV FROM DBO.SEL_PDV WHERE " & Sb_SQL_Where & " ORDER BY " &
                                                                                    "DT_MOVIMENTO"
                Else
                    Sb_SQL = "SELECT CD_REDUCAO_Z, CD_STATUS " &
                             "FROM DBO.SEL_PDV " &
                             "WHERE " & Sb_SQL_Where & " AND " &
                                       "CD_STATUS = 2 " &
                             "GROUP BY " &
                                "CD_REDUCAO_Z, " &
                                "CD_STATUS"
                End If
                .Open(Sb_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sb_SQL = String.Empty
                ' The counters and the progress bar are sized from the client-side RecordCount;
                ' when there are no rows, only a warning is shown.
                If .RecordCount > 0 Then
                    Nr_Registro = .RecordCount
                    Nr_Registro_Atual = 1

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Application.DoEvents()
                    ' One integration object serves the whole loop.
                    Dim Integracao_Tributario As New Mivorio_Tributario
                    ' MoveFirst positions the recordset on the first row before the EOF-driven
                    ' loop, and the MoveNext at the end of each pass is what lets the loop end.
                    .MoveFirst()
                    While Not .EOF
                        ' Shows the percentage for the row being processed, e.g. row 1 of 4 shows
                        ' 25.00 under the Standard format and the last row shows 100.00.
                        Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"
                        If CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 0 Then
                            txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & .Fields("CD_PDV").Value
                        Else
                            txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Redução: " & .Fields("CD_REDUCAO_Z").Value
                        End If
                        ' Mode 0 passes the CD_PDV with the other arguments empty or False.
                        ' Grouped mode passes the reduction number, True, the entidade code and
                        ' the row's CD_STATUS as text.
                        If CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 0 Then
                            Integracao_Tributario.LctoFisSai_CupomFiscal(CInt(.Fields("CD_PDV").Value),
                                                                         False,
                                                                         False,
                                                                         "",
                                                                         False,
                                                                         "")
                        Else
                            Integracao_Tributario.LctoFisSai_CupomFiscal(CInt(.Fields("CD_REDUCAO_Z").Value),
                                                                         False,
                                                                         True,
                                                                         txt_Entidade.Text,
                                                                         False,
                                                                         CStr(.Fields("CD_STATUS").Value))
                        End If
                        ProgressBar.Value += 1
                        Nr_Registro_Atual += 1

                        ' Lets the form repaint the title, counter and bar between rows, since the
                        ' loop runs on the UI thread.
                        System.Windows.Forms.Application.DoEvents()

                        .MoveNext()
                    End While
                    MsgBox("Integração - Saídas Vendas Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                .Close()
            End With
            Call Loading_Fim()
        Catch ex As Exception
            ' The recordset is still Nothing if the error came before it was created, and then
            ' neither Close nor Loading_Fim is called.
            If Rst_CupomFiscal IsNot Nothing Then
                If Rst_CupomFiscal.State = ObjectStateEnum.adStateOpen Then Rst_CupomFiscal.Close()
                Call Loading_Fim()
            End If
            t_fimArquivo = Now
            ' Both totals describe the whole span, e.g. 90 seconds gives 1.500000 minutos e
            ' 90.000000 segundos.
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Dados As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & Dados, False)
        End Try
    End Sub


    ''' <summary>
    ''' Sends each Redução Z launch from TBL_PDV_REDUCAO_Z in the period and branch to
    ''' LctoFisSai_Reducao_Z, one call per CD_LANCAMENTO.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Cupom_Fiscal_REDUCAO_Z()
        Dim Rst_CupomFiscal As Recordset, Sb_SQL As String
        Dim Sb_SQL_Where As String

        Ds_Nome_Arquivo_Log = "PDV_RZ_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Try
            If MsgBox("Confirma Integração Redução Z?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            ' Only the dates, empresa and filial are checked here, because this job does not use
            ' entidade.
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If
            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            ' The clause has the same shape as the sale filter but starts from CD_LANCAMENTO > 0.
            Sb_SQL_Where = "(CD_LANCAMENTO > 0)"
            Sb_SQL_Where = Sb_SQL_Where & " AND (CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"
            Sb_SQL_Where = Sb_SQL_Where & " AND " &
                                          "(DT_MOVIMENTO " &
                                          "BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                                          "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' The document range, read as launch codes, applies only in grouped mode (index 1) and
            ' only when both bounds are numeric; otherwise every launch in the period is sent.
            If CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 1 Then
                If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                    Sb_SQL_Where = Sb_SQL_Where & " AND (CD_LANCAMENTO >= " & txt_NrDocumento_Inicial.Text & ") AND (CD_LANCAMENTO <= " & txt_NrDocumento_Final.Text & ")"
                End If
            End If
            Call Loading_Inicia()
            Rst_CupomFiscal = New Recordset
            With Rst_CupomFiscal
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Sb_SQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE " & Sb_SQL_Where & " ORDER BY DT_MOVIMENTO"
                .Open(Sb_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sb_SQL = String.Empty
                If .RecordCount > 0 Then
                    Nr_Registro = .RecordCount
                    Nr_Registro_Atual = 1

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Application.DoEvents()
                    Dim Integracao_Tributario As New Mivorio_Tributario
                    .MoveFirst()
                    While Not .EOF
                        Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"
                        txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & .Fields("CD_LANCAMENTO").Value

                        ' DoEvents runs both before and after the integration call, so the
                        ' progress text is painted while each launch is processed.
                        System.Windows.Forms.Application.DoEvents()

                        Integracao_Tributario.LctoFisSai_Reducao_Z(CInt(.Fields("CD_LANCAMENTO").Value),
                                                                   False,
                                                                   False)
                        ProgressBar.Value += 1
                        Nr_Registro_Atual += 1

                        System.Windows.Forms.Application.DoEvents()

                        .MoveNext()
                    End While

                    MsgBox("Integração - Redução Z Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                .Close()
            End With
            Call Loading_Fim()
        Catch ex As Exception
            If Rst_CupomFiscal IsNot Nothing Then
                If Rst_CupomFiscal.State = ObjectStateEnum.adStateOpen Then Rst_CupomFiscal.Close()
                Call Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Dados As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & Dados, False)
        End Try
    End Sub

#End Region

#End Region

#Region "Conhecimento de Transporte"

#Region "Metodos"

    ''' <summary>
    ''' Sends each transport conhecimento in the period and branch to LctoFisSai_Conhecimento_Frete,
    ''' reading keys from both conhecimento tables.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Conhecimento_Transporte()
        Dim Rst_Conhecimento As Recordset, Sb_SQL As String
        Dim Sb_SQL_Where As String

        Ds_Nome_Arquivo_Log = "CTe_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Try
            If MsgBox("Confirma Integração Saídas - Conhecimento de Transporte?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            ' The entidade test reads the cupom fiscal grouping combo as well as the box's Enabled
            ' state, although this job does not pass entidade on.
            If txt_Entidade.Enabled = True Or CInt(cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex) = 1 Then
                If Not IsNumeric(txt_Entidade.Text) Then Call Provider_Erro(ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
            End If
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If
            If File.Exists(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log) Then
                File.Delete(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log)
            End If
            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)


            Sb_SQL_Where = "(CD_CONHECIMENTO > 0) "
            Sb_SQL_Where = Sb_SQL_Where & " AND (CD_FILIAL = " & txt_Filial.Text & ") " &
                                          "AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            ' Filters by DT_EMISSAO rather than DT_MOVIMENTO, using the same inclusive CONVERT
            ' style 102 range.
            Sb_SQL_Where = Sb_SQL_Where & " AND " &
                                          "(DT_EMISSAO " &
                                          "BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                                          "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' The NR_CONHECIMENTO range applies whenever the final bound is numeric, taking a
            ' non-numeric initial bound as 0.
            If IsNumeric(txt_NrDocumento_Final.Text) Then
                Sb_SQL_Where = Sb_SQL_Where & " AND " &
                                              "(NR_CONHECIMENTO " &
                                              "BETWEEN " & If(IsNumeric(txt_NrDocumento_Inicial.Text), CLng(txt_NrDocumento_Inicial.Text), 0) & " AND " & txt_NrDocumento_Final.Text & ")"
            End If
            Call Loading_Inicia()
            Rst_Conhecimento = New Recordset
            With Rst_Conhecimento
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                'Montagem da query para notas de saída e entrda. Pois remessas/retorno de OS entra como de saída também
                Sb_SQL = "SELECT CD_CONHECIMENTO FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE WHERE " & Sb_SQL_Where &
                         " UNION SELECT CD_CONHECIMENTO FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS WHERE " & Sb_SQL_Where
                ' UNION drops duplicate codes, so a CD_CONHECIMENTO found in both tables is
                ' integrated once. The same WHERE text is used for both tables, so both need these
                ' columns.
                .Open(Sb_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Sb_SQL = String.Empty
                If .RecordCount > 0 Then
                    Nr_Registro = .RecordCount
                    Nr_Registro_Atual = 1

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Application.DoEvents()
                    Dim Integracao_Tributario As New Mivorio_Tributario
                    .MoveFirst()
                    While Not .EOF
                        Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100, "Standard") & "% Concluído"
                        txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " CT-e: " & .Fields("CD_CONHECIMENTO").Value

                        Integracao_Tributario.LctoFisSai_Conhecimento_Frete(CInt(.Fields("CD_CONHECIMENTO").Value), False, False)

                        ProgressBar.Value += 1
                        Nr_Registro_Atual += 1

                        System.Windows.Forms.Application.DoEvents()

                        .MoveNext()
                    End While

                    MsgBox("Integração - Saídas Conhecimento Transporte com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                ' In this job the loading indicator is ended before the recordset is closed.
                Call Loading_Fim()
                .Close()
            End With
        Catch ex As Exception
            If Rst_Conhecimento IsNot Nothing Then
                If Rst_Conhecimento.State = ObjectStateEnum.adStateOpen Then Rst_Conhecimento.Close()
                Call Loading_Fim()
            End If
            ' Timing and the final log entry are produced only on this error path, measured from
            ' t_inicioArquivo, which is set before the query.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim Dados As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & Dados, False)
        End Try
    End Sub

#End Region

#End Region

End Class
