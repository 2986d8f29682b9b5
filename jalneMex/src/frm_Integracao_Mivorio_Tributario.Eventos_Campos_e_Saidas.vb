' Validates the form's date range, company, branch and document-number fields, then runs two batch
' integrations of outgoing invoices through a Mivorio_Tributario instance. The Validating handlers
' record problems with Provider_Erro on the shared ErrorProvider. The generation routines add
' their own checks and then ask Verifica_ErrorProvider, so any field still flagged blocks a run.
' Each routine builds a WHERE clause from the field text, opens a client-side ADO recordset on
' CnBanco and calls one posting method per returned key, updating the progress bar, caption and
' txt_Processados. Gravar_Log_Exportacao writes a start entry, plus an entry with timing when a
' run fails.
Imports System.Reflection
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports TalneTix.IntegracaoTributario

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty field is flagged without setting e.Cancel, so focus can still leave it. A non-empty
    ''' value that Format_Data rejects cancels validation and keeps focus here. When the value is
    ''' accepted and the final date is not yet a valid date, the final date is copied from the
    ''' initial one, so entering only the initial date yields a one-day range.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If txt_DtInicial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")
            Else
                ' Text made only of spaces reaches this test and falls to the Else branch, which
                ' clears the final date rather than flagging the initial one.
                If Trim(txt_DtInicial.Text) <> "" Then
                    If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                        e.Cancel = True
                    Else
                        If Not IsDate(txt_DtFinal.Text) Then
                            txt_DtFinal.Text = txt_DtInicial.Text
                        End If
                    End If
                Else
                    txt_DtFinal.Text = ""
                End If
            End If
        Catch ex As Exception
            ' Every handler in this class reports failures the same way: the exception message
            ' plus the running method's name, taken by reflection, go to Trata_Erros with this
            ' form's name.
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub
    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        ' The typed character's code goes through Numeros, and whatever code it returns replaces
        ' the key the control receives. The company, connection and branch fields use the same
        ' call, while the document-number fields use NumerosP.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirrors the initial-date handler. An empty value is flagged without cancelling, a rejected
    ''' value cancels, and an accepted value is copied into the initial date when that field does
    ''' not yet hold a valid date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If txt_DtFinal.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")
            Else
                If Trim(txt_DtFinal.Text) <> "" Then
                    If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                        e.Cancel = True
                    Else
                        ' Together with the matching step in the initial-date handler, this means
                        ' filling either date alone produces a range whose start and end are
                        ' equal.
                        If Not IsDate(txt_DtInicial.Text) Then
                            txt_DtInicial.Text = txt_DtFinal.Text
                        End If
                    End If
                Else
                    txt_DtFinal.Text = ""
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Try
            ComFocus(txt_Empresa, "Código da Empresa.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Try
            SemFocus(txt_Empresa, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both txt_Empresa and txtConexao, so any change to the key handling here
    ''' affects both fields.
    ''' </summary>
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress, txtConexao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Pressing the key stored in Cd_Campo_Pesq opens the same search the button opens, passing the
    ''' key event through as the click arguments.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Lookup is skipped when the text equals txt_DescCampo. A numeric code is looked up in
    ''' TBL_EMPRESAS. No row flags the field and cancels; a found row fills lbl_Empresa and clears
    ''' the flag by passing an empty message. Non-numeric text, including empty text, clears the
    ''' label and flags the field without cancelling.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            If txt_Empresa.Text <> txt_DescCampo Then
                If IsNumeric(txt_Empresa.Text) Then
                    Dim rSQL As Recordset
                    Dim SQL As String
                    rSQL = New Recordset
                    rSQL.ActiveConnection = CnBanco
                    rSQL.CursorLocation = CursorLocationEnum.adUseClient
                    ' The code is appended as a bare numeric literal, and only text that passed
                    ' IsNumeric gets here.
                    SQL = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                    rSQL.Open(SQL, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty
                    ' RecordCount gives a real row count here because the cursor location was set
                    ' to adUseClient before Open.
                    If rSQL.RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Empresa.Text = rSQL.Fields("DS_EMPRESA").Value
                        Provider_Erro(ErrorProvider, txt_Empresa, "")
                    End If
                    rSQL.Close()
                    rSQL = Nothing
                    ' Configura_Conexao(0) runs only after a company lookup; the branch lookup
                    ' below closes its recordset without this call.
                    Configura_Conexao(0)
                Else
                    lbl_Empresa.Text = ""
                    Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome is set to this form's name before Centra_Pesquisa opens frm_PesqEmpresa, so the
    ''' search form can tell which form called it.
    ''' </summary>
    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub
    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub
    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' An empty branch is flagged without cancelling. Otherwise the lookup uses both the branch
    ''' code and the current company text, so the same branch code can give different descriptions
    ''' under different companies, and the company field's value matters here.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            Else
                If txt_Filial.Text <> txt_DescCampo Then
                    If IsNumeric(txt_Filial.Text) Then
                        Dim rSQL As Recordset
                        Dim SQL As String
                        rSQL = New Recordset
                        rSQL.ActiveConnection = CnBanco
                        rSQL.CursorLocation = CursorLocationEnum.adUseClient
                        ' txt_Empresa.Text is inserted without its own numeric check; if it is not
                        ' a valid number the query fails and the Catch below reports it.
                        SQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text
                        rSQL.Open(SQL, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty
                        If rSQL.RecordCount = 0 Then
                            Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                            e.Cancel = True
                        Else
                            lbl_Filial.Text = rSQL.Fields("DS_FILIAL").Value
                            Provider_Erro(ErrorProvider, txt_Filial, "")
                        End If
                        rSQL.Close()
                        rSQL = Nothing
                    Else
                        lbl_Filial.Text = ""
                        Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name,
                   Me.Name)
        End Try
    End Sub
    Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        ' The document-number fields pass keys through NumerosP rather than Numeros, the same
        ' pattern as the other numeric fields.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(txt_NrDocumento_Final, 1)
    End Sub

#Region "Arquivos NFVendas_Exp - Arquivo de Saída NFV Vendas "
    ''' <summary>
    ''' Posts each qualifying sales invoice launch through
    ''' Mivorio_Tributario.LctoFisSai_Faturamento. The log name is built from TimeString with its
    ''' colons removed, so at 14:05:09 it becomes NFV_Exp_140509_.txt, and two runs started in the
    ''' same second share a name.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Vendas()
        Ds_Nome_Arquivo_Log = "NFV_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Dim rSQL As Recordset = Nothing
        Try
            ' Answering No leaves before any field check, log entry or query.
            If MsgBox("Confirma Integração Saídas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                Exit Sub
            End If

            ' These checks only add flags and do not exit; the single decision to stop is made by
            ' Verifica_ErrorProvider below, which also sees flags left by the Validating handlers.
            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' t_inicioArquivo marks the start used for the elapsed time reported in the Catch
            ' block. The start log call passes False first and True last, the reverse of the
            ' failure call.
            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            Gravar_Log_Exportacao(
                False,
                Ds_Nome_Arquivo_Log,
                TreeView,
                "",
                "",
                "",
                True
                )

            Dim Condicao As String = ""
            ' Only rows with a positive CD_LANCAMENTO and a CD_STATUS of 2 or 4 are selected,
            ' restricted to the chosen branch and company.
            Condicao = "(CD_LANCAMENTO > 0) AND (CD_STATUS = 2 OR CD_STATUS = 4)"
            Condicao &= " AND (CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"

            ' CDate parses the typed dates under the current culture and Format rewrites them as
            ' yyyy-MM-dd for CONVERT style 102, so the SQL text does not depend on the culture.
            ' BETWEEN includes both limits.
            Condicao &= " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND "
            Condicao &= "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' The series filter applies only when txt_SerieNF holds a number; otherwise every
            ' series is included.
            If IsNumeric(txt_SerieNF.Text) Then
                Condicao &= " AND (CD_SERIE_NF = " & txt_SerieNF.Text & ")"
            End If

            ' The document-number range applies only when both ends are numeric. Filling just one
            ' of them adds no document filter at all.
            If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                Condicao &= " AND (NR_DOCUMENTO >= " & txt_NrDocumento_Inicial.Text & ") AND (NR_DOCUMENTO <= " & txt_NrDocumento_Final.Text & ")"
            End If


            ' Loading_Inicia is paired with Loading_Fim at the end of the Try and inside the Catch
            ' cleanup.
            Loading_Inicia()

            Dim SQL As String

            rSQL = New Recordset
            rSQL.ActiveConnection = CnBanco
            rSQL.CursorLocation = CursorLocationEnum.adUseClient

            ' Ordering by DT_EMISSAO makes the launches post in emission order.
            SQL = "SELECT CD_LANCAMENTO FROM DBO.SEL_NOTAS_FATURAMENTO WHERE " & Condicao & " ORDER BY DT_EMISSAO"
            rSQL.Open(SQL, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty

            If rSQL.RecordCount > 0 Then

                ' Nr_Registro_Atual starts at 1 and names the record being processed, so the
                ' caption shows that record's share. For example, the 3rd of 8 gives 3 / 8 * 100 =
                ' 37.50, and the first of 8 already shows 12.50.
                Nr_Registro = rSQL.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = rSQL.RecordCount
                ' DoEvents lets the form repaint the progress bar and caption inside this loop on
                ' the UI thread. It also processes any user input queued in the meantime.
                Application.DoEvents()

                ' One Mivorio_Tributario instance is reused for every record in the run.
                Dim Operacao_Tributacao As Mivorio_Tributario = New Mivorio_Tributario

                rSQL.MoveFirst()

                Do While Not rSQL.EOF
                    Me.Text = "Gerando: - " & Format(((Nr_Registro_Atual / Nr_Registro) * 100), "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & rSQL.Fields("CD_LANCAMENTO").Value

                    Application.DoEvents()

                    ' The lancamento key is converted with CInt before the call. If a posting
                    ' throws, the loop stops at that record and control goes to the Catch, so the
                    ' records before it stay processed.
                    Operacao_Tributacao.LctoFisSai_Faturamento(CInt(rSQL.Fields("CD_LANCAMENTO").Value), False, False)

                    ' After the last record ProgressBar.Value equals Maximum, which was set to the
                    ' same RecordCount.
                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    rSQL.MoveNext()
                Loop

                ' The success message shows only after every record has gone through the loop
                ' without an exception.
                MsgBox("Integração - Saídas Vendas Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

            Else
                MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            ' The recordset is closed on both the found and not-found paths before the loading
            ' indicator ends.
            rSQL.Close()
            rSQL = Nothing

            Loading_Fim()
        Catch ex As Exception
            ' Cleanup runs only when the recordset was created. A failure before that point, such
            ' as CDate rejecting a date while the condition is built, happens before
            ' Loading_Inicia, so Loading_Fim is correctly skipped too.
            If rSQL IsNot Nothing Then
                If rSQL.State = ObjectStateEnum.adStateOpen Then rSQL.Close()
                rSQL = Nothing
                Loading_Fim()
            End If
            ' TotalMinutes and TotalSeconds each express the whole duration, so a 90-second run is
            ' logged as 1.500000 minutos e 90.000000 segundos.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim _time As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            ' This failure entry carries the exception message, method name and timing; the
            ' success path writes no closing entry in this routine.
            Gravar_Log_Exportacao(
            True,
            Ds_Nome_Arquivo_Log,
            TreeView,
            ex.Message,
            System.Reflection.MethodBase.GetCurrentMethod().Name,
            "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & _time,
            False
            )
        End Try
    End Sub
#End Region

#Region "Arquivos NFOutras_Exp - Arquivo de Saída NF para Outras Saidas  "
    ''' <summary>
    ''' Comando 0 asks for confirmation, shows result messages and posts through
    ''' LctoFisSai_Outras_Notas_Saidas. Comando 1 runs silently and posts through the
    ''' referenced-invoice variant. Any other value skips the prompt and messages and walks the
    ''' records without calling either method.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Outras(ByVal Comando As Long)

        ' Same time-based naming as the sales routine but with the NFVO_Exp_ prefix, so the two
        ' kinds of run produce separate log files.
        Ds_Nome_Arquivo_Log = "NFVO_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Dim rSQL As Recordset = Nothing

        Try
            ' Only Comando 0 asks for confirmation, so a caller passing 1 starts straight away.
            ' The field checks below still apply to both values.
            If Comando = 0 Then
                If MsgBox("Confirma Integração Outras Saídas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            frm_Chamou = Me.Name
            t_inicioArquivo = Now
            Gravar_Log_Exportacao(
                False,
                Ds_Nome_Arquivo_Log,
                TreeView,
                "",
                "",
                "",
                True
                )

            Dim Condicao As String = ""
            ' Selects notes with a positive CD_NOTA, CD_OPERACAO 2 and CD_STATUS 2 or 4. The
            ' branch, company, date, series and document filters are built exactly as in the sales
            ' routine.
            Condicao = "(CD_NOTA > 0) AND (CD_OPERACAO = 2) AND (CD_STATUS = 2 OR CD_STATUS = 4)"
            Condicao &= " AND (CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"

            Condicao &= " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND "
            Condicao &= "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            If IsNumeric(txt_SerieNF.Text) Then
                Condicao &= " AND (CD_SERIE_NF = " & txt_SerieNF.Text & ")"
            End If

            If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                Condicao &= " AND (NR_DOCUMENTO >= " & txt_NrDocumento_Inicial.Text & ") AND (NR_DOCUMENTO <= " & txt_NrDocumento_Final.Text & ")"
            End If

            Loading_Inicia()

            Dim SQL As String

            rSQL = New Recordset
            rSQL.ActiveConnection = CnBanco
            rSQL.CursorLocation = CursorLocationEnum.adUseClient

            ' This query reads a different view and returns CD_NOTA keys instead of CD_LANCAMENTO.
            SQL = "SELECT CD_NOTA FROM DBO.SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_SAIDAS WHERE " & Condicao & " ORDER BY DT_EMISSAO"
            rSQL.Open(SQL, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty

            If rSQL.RecordCount > 0 Then

                Nr_Registro = rSQL.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = rSQL.RecordCount
                Application.DoEvents()

                Dim Operacao_Tributacao As Mivorio_Tributario = New Mivorio_Tributario

                rSQL.MoveFirst()

                Do While Not rSQL.EOF
                    Me.Text = "Gerando: - " & Format(((Nr_Registro_Atual / Nr_Registro) * 100), "Standard") & "% Concluído"
                    ' The progress text keeps the Lcto: label but shows the CD_NOTA key being
                    ' processed.
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & rSQL.Fields("CD_NOTA").Value

                    Application.DoEvents()

                    ' Case 0 also passes the typed date range, parsed again with CDate; Case 1
                    ' passes only the note key and the two False flags.
                    Select Case Comando
                        Case 0
                            Operacao_Tributacao.LctoFisSai_Outras_Notas_Saidas(CInt(rSQL.Fields("CD_NOTA").Value), False, False, CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text))
                        Case 1
                            Operacao_Tributacao.LctoFisSai_Outras_Notas_Saidas_NF_Referenciada(CInt(rSQL.Fields("CD_NOTA").Value), False, False)
                    End Select

                    ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    rSQL.MoveNext()
                Loop

                ' Result messages depend on Comando, so a silent run with Comando 1 gives no
                ' feedback on success or on an empty result.
                If Comando = 0 Then
                    MsgBox("Integração - Outras Saídas Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If

            Else
                If Comando = 0 Then
                    MsgBox("Nenhum Registro Localizado para Integração!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If

            rSQL.Close()
            rSQL = Nothing

            Loading_Fim()
        Catch ex As Exception
            ' Same cleanup and failure logging as the sales routine, including skipping
            ' Loading_Fim when the failure came before the recordset existed.
            If rSQL IsNot Nothing Then
                If rSQL.State = ObjectStateEnum.adStateOpen Then rSQL.Close()
                rSQL = Nothing
                Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim _time As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
            Gravar_Log_Exportacao(
            True,
            Ds_Nome_Arquivo_Log,
            TreeView,
            ex.Message,
            System.Reflection.MethodBase.GetCurrentMethod().Name,
            "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & _time,
            False
            )
        End Try
    End Sub
#End Region

End Class
