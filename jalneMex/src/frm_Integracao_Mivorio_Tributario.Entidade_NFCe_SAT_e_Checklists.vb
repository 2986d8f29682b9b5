' Handles the entity field, which is looked up by code or by CPF/CNPJ digits, typed or picked in a
' search, and enabled or disabled by the coupon-grouping combo. Also runs the NFC-e and SAT/CF-e
' outgoing exports and keeps the entry-origin checklist in step with its select-all box. Each
' export first marks invalid inputs on the shared ErrorProvider and stops if
' Verifica_ErrorProvider finds any mark. It then resets the log file named in Ds_Nome_Arquivo_Log,
' reads the matching CD_PDV values, and passes each one to Mivorio_Tributario.LctoFisSai_NFCe
' while updating the progress bar, title and counter. The start time kept in t_inicioArquivo is
' used by the catch block to log the elapsed time.
Imports ADODB
Imports System.IO

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComFocus and SemFocus are called with the same control and the same value 1, so a change to
    ''' one of these calls should be mirrored in the other.
    ''' </summary>
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Call ComFocus(Me.txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Call SemFocus(Me.txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Each typed character is replaced by whatever Letras returns before it reaches the box,
        ' so keys can be changed or dropped here.
        e.KeyChar = Letras(e.KeyChar, False)
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same entity search as the button.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Entidade_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            Dim ssSQL As String

            ' Text equal to txt_DescCampo ends validation at once and leaves the label and error
            ' mark as they were.
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Entidade."
                ' DoEvents lets the status text paint before the blocking query runs.
                Application.DoEvents()
                Dim Tabela As New ADODB.Recordset

                Tabela.ActiveConnection = CnBanco
                ' With a client-side cursor, RecordCount holds the real row count, which the zero
                ' check below depends on.
                Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Numeric text matches either the entity code or the stored CPF/CNPJ after
                ' DBO.LIMPAR_CNPJ_ALFANUMERICO. Typing 123 finds entity 123 or an entity whose
                ' cleaned document is '123'.
                ssSQL = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES " & _
                        "WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Entidade.Text & "')"

                Tabela.Open(ssSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ssSQL = ""

                ' When nothing matches, the error is marked and Validating is cancelled, so focus
                ' stays in the box. If both a code and a document match, the label shows the
                ' description of the first row.
                If Tabela.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Entidade, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Entidade.Text = Tabela.Fields("DS_ENTIDADE").Value
                    Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "")
                End If
                Tabela.Close()
                Tabela = Nothing
            ElseIf txt_Entidade.Text <> "" Then
                'Chama a Pesquisa Auxiliar
                frm_Nome = Mid(Me.Name, 1, 19) & "_Entidade"
                ' Text that is neither numeric nor empty opens the entity search. frm_Nome is
                ' first set to the first 19 characters of the form name plus "_Entidade". If the
                ' box still holds non-numeric text afterwards, the code and description are
                ' cleared along with the error.
                Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
                If IsNumeric(Me.txt_Entidade.Text) = False Then
                    Me.txt_Entidade.Text = ""
                    Me.lbl_Entidade.Text = ""
                    Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "")
                End If
            Else
                ' An empty box clears the description and any error, so the entity can be left
                ' blank.
                Me.lbl_Entidade.Text = ""
                Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            ' This path sets frm_Nome to the plain form name, unlike the validating path, which
            ' appends "_Entidade".
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#Region "NFC-e"

    Private Sub cmb_Agrupar_Saidas_Cupom_Fiscal_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedValueChanged
        ' Index 0 disables and clears every entity input and its error. Any other index only
        ' re-enables them and leaves the text blank. The exports require an entity when the box is
        ' enabled or when index 1 is selected.
        If cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex = 0 Then
            Me.txt_Entidade.Enabled = False
            Me.btn_Entidade.Enabled = False
            Me.lbl_Entidade.Enabled = False
            Me.lab_Entidade.Enabled = False
            Me.txt_Entidade.Text = ""
            Me.lbl_Entidade.Text = ""
            Call Provider_Erro(ErrorProvider, txt_Entidade, "")
        Else
            Me.txt_Entidade.Enabled = True
            Me.btn_Entidade.Enabled = True
            Me.lbl_Entidade.Enabled = True
            Me.lab_Entidade.Enabled = True
        End If
    End Sub

    Private Sub Gerar_Arquivo_Saidas_NFCe()
        ' The log name is built from the current time with its colons removed, so 14:05:09 gives
        ' "PDV_Exp_140509_.txt". Two runs in the same second share one file.
        Ds_Nome_Arquivo_Log = "PDV_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Dim Tabela As ADODB.Recordset = Nothing
        Try
            If MsgBox("Confirma Integração Saídas - NFC-e (Nota-Fiscal de Consumidor Eletrônico)?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            Dim ssSQL As String

            ' A failed check only marks its control and does not exit. Verifica_ErrorProvider
            ' below then sees every mark at once, including marks left by earlier Validating
            ' events, and the user gets a single message.
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(Me.txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(Me.txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            ' The entity code is required only when its box is enabled or grouping index 1 is
            ' selected.
            If Me.txt_Entidade.Enabled = True Or Me.cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex = 1 Then
                If Not IsNumeric(Me.txt_Entidade.Text) Then Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "Código da Entidade é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' Any log with the same name is deleted first, so the start entry written by
            ' Gravar_Log_Exportacao begins a fresh file.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log) = True Then
                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log)
            End If

            Variaveis.frm_Chamou = Me.Name

            ' The catch block subtracts this start time to report how long the run took.
            t_inicioArquivo = Now
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Dim WHR As String = ""
            WHR = "(CD_PDV > 0)  " 'MdlPdv.CD_PDV MAIOR QUE ZERO

            ' Branch and company are pasted as typed text. The IsNumeric checks above have already
            ' stopped the run if either is not numeric.
            WHR = WHR & " AND (CD_FILIAL = " & Me.txt_Filial.Text & ") " & _
                        "AND (CD_EMPRESA = " & Me.txt_Empresa.Text & ")"

            '*** CONTROLE DE DATAS - VALORES PARAMETRO ***
            WHR = WHR & " AND (CONVERT(DATE, DT_MOVIMENTO, 102) BETWEEN CONVERT(DATE, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATE, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            '*** FILTROS NÚMERO DOCUMENTOS ***
            If IsNumeric(txt_NrDocumento_Final.Text) Then
                ' The range applies only when the final number is numeric. Val turns a blank
                ' initial number into 0, so a blank start and 500 give BETWEEN 0 AND 500.
                WHR = WHR & " AND (NR_CUPOM_FISCAL BETWEEN " & Val(txt_NrDocumento_Inicial.Text) & " AND " & txt_NrDocumento_Final.Text & ")"
            End If

            Call Loading_Inicia()

            Tabela = New ADODB.Recordset

            Tabela.ActiveConnection = CnBanco
            Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Only CD_PDV is read, ordered by DT_CUPOM_FISCAL, so records are exported in
            ' coupon-time order. DT_MOVIMENTO is converted to DATE above, which drops the time, so
            ' movements at any hour of the final day are included.
            ssSQL = "SELECT CD_PDV FROM DBO.SEL_PDV_NFCE WHERE " & WHR & " ORDER BY DT_CUPOM_FISCAL"

            Tabela.Open(ssSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ssSQL = ""

            If Tabela.RecordCount > 0 Then
                ' The counter starts at 1 and the percentage is computed before the increment.
                ' With 4 records the title reads 25.00% on the first and 100.00% on the last.
                Nr_Registro = Tabela.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Tabela.RecordCount
                Application.DoEvents()

                Dim Mivorio As New Mivorio_Tributario

                Tabela.MoveFirst()
                Do While Not Tabela.EOF

                    Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro * 100), "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & Tabela.Fields("CD_PDV").Value

                    ' One Mivorio_Tributario instance handles every record. Each call receives the
                    ' CD_PDV plus fixed False, False, "" and False arguments.
                    Call Mivorio.LctoFisSai_NFCe(Tabela.Fields("CD_PDV").Value, False, False, "", False)

                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    Tabela.MoveNext()
                Loop

                MsgBox("Integração - Saídas NFC-e Gerada com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            ' On success the recordset is closed and the loading display is ended. The end time
            ' and the closing log entry are written only in the catch block.
            Tabela.Close()
            Tabela = Nothing

            Call Loading_Fim()

        Catch ex As Exception
            ' Tabela is created only after Loading_Inicia, so a non-null Tabela means the loading
            ' display was started and must be ended here. An error before that point skips
            ' Loading_Fim.
            If Tabela IsNot Nothing Then
                If Tabela.State <> ADODB.ObjectStateEnum.adStateClosed Then Tabela.Close()
                Tabela = Nothing
                Call Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Each figure is the whole span in its own unit, so 90 seconds reads "1.500000 minutos
            ' e 90.000000 segundos".
            Dim tempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " &
                                            t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tempoDecorrido, False)
        End Try
    End Sub
#End Region

#Region "Saida SAT - CFe"
    ''' <summary>
    ''' Follows the same steps as the NFC-e export but reads the SEL_PDV_SAT_CFE view and compares
    ''' DT_MOVIMENTO without stripping the time.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saida_SAT_CFe()
        Ds_Nome_Arquivo_Log = "PDV_Exp_" & Replace(TimeString, ":", "") & "_.txt"
        Dim Tabela As ADODB.Recordset = Nothing
        Try
            If MsgBox("Confirma Integração Saídas - SAT/CF-e (Cupom Fiscal Eletrônico - SAT)?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            Dim ssSQL As String

            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(Me.txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(Me.txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            If Me.txt_Entidade.Enabled = True Or Me.cmb_Agrupar_Saidas_Cupom_Fiscal.SelectedIndex = 1 Then
                If Not IsNumeric(Me.txt_Entidade.Text) Then Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "Código da Entidade é Obrigatório.")
            End If

            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log) = True Then
                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\" & Ds_Nome_Arquivo_Log)
            End If

            Variaveis.frm_Chamou = Me.Name

            t_inicioArquivo = Now
            Call Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, TreeView, "", "", "", True)

            Dim WHR As String = ""
            WHR = "(CD_PDV > 0)  " 'MdlPdv.CD_PDV MAIOR QUE ZERO

            WHR = WHR & " AND (CD_FILIAL = " & Me.txt_Filial.Text & ") " & _
                        "AND (CD_EMPRESA = " & Me.txt_Empresa.Text & ")"

            '*** CONTROLE DE DATAS - VALORES PARAMETRO ***
            WHR = WHR & " AND (DT_MOVIMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            '*** FILTROS NÚMERO DOCUMENTOS ***
            If IsNumeric(txt_NrDocumento_Final.Text) Then
                WHR = WHR & " AND (NR_CUPOM_FISCAL BETWEEN " & Val(txt_NrDocumento_Inicial.Text) & " AND " & txt_NrDocumento_Final.Text & ")"
            End If

            Call Loading_Inicia()

            Tabela = New ADODB.Recordset

            Tabela.ActiveConnection = CnBanco
            Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ssSQL = "SELECT CD_PDV FROM DBO.SEL_PDV_SAT_CFE WHERE " & WHR & " ORDER BY DT_CUPOM_FISCAL"

            Tabela.Open(ssSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            ssSQL = ""

            If Tabela.RecordCount > 0 Then
                Nr_Registro = Tabela.RecordCount
                Nr_Registro_Atual = 1
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = Tabela.RecordCount
                Application.DoEvents()

                Dim Mivorio As New Mivorio_Tributario

                Tabela.MoveFirst()
                Do While Not Tabela.EOF

                    Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro * 100), "Standard") & "% Concluído"
                    txt_Processados.Text = "Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Lcto: " & Tabela.Fields("CD_PDV").Value

                    ' SAT/CF-e records also go through LctoFisSai_NFCe, with the same fixed
                    ' arguments as the NFC-e loop.
                    Call Mivorio.LctoFisSai_NFCe(Tabela.Fields("CD_PDV").Value, False, False, "", False)

                    ProgressBar.Value = ProgressBar.Value + 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()

                    Tabela.MoveNext()
                Loop

                MsgBox("Integração - Saídas SAT/CF-e Gerada com Sucesso!", vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Registro Localizado para Integração!", vbExclamation, My.Application.Info.Title)
            End If

            Tabela.Close()
            Tabela = Nothing

            Call Loading_Fim()

        Catch ex As Exception
            If Tabela IsNot Nothing Then
                If Tabela.State <> ADODB.ObjectStateEnum.adStateClosed Then Tabela.Close()
                Tabela = Nothing
                Call Loading_Fim()
            End If
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " &
                                            t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Gravar_Log_Exportacao(True, Ds_Nome_Arquivo_Log, TreeView, ex.Message,
                                       System.Reflection.MethodBase.GetCurrentMethod().Name,
                                       "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tempoDecorrido, False)
        End Try
    End Sub
#End Region

#Region "CheckList Opções"

    Private Sub ckd_Opcoes_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ckd_Opcoes.ItemCheck
        Try
            ' ItemCheck fires before the state changes, so GetItemChecked returns the old value.
            ' Item 0 unchecked before means it is being checked, which enables the entry group and
            ' moves focus to it, while checked before means it is being cleared. SelectedIndex is
            ' tested rather than e.Index, so only a change on the selected item 0 has any effect.
            If ckd_Opcoes.SelectedIndex = 0 AndAlso (Not ckd_Opcoes.GetItemChecked(ckd_Opcoes.SelectedIndex)) Then
                Call ControlarExibicaoDosLancamentos(True)
                ckd_Origem_Lcto_Contabil.Focus()
            ElseIf ckd_Opcoes.SelectedIndex = 0 AndAlso ckd_Opcoes.GetItemChecked(ckd_Opcoes.SelectedIndex) Then
                Call ControlarExibicaoDosLancamentos()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                         "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                         "Natureza do Evento: " & _
                         System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

#Region "Checklist Lançamentos"
    Private Sub ckd_Origem_Lcto_Contabil_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ckd_Origem_Lcto_Contabil.ItemCheck
        Try
            ' CheckedIndices still holds the count before this change. With 5 items, unchecking
            ' one while 5 are checked clears select-all, and checking one while 4 are checked (5 -
            ' 1) sets it. NewValue 0 is CheckState.Unchecked.
            If e.NewValue = 0 And ckd_Origem_Lcto_Contabil.CheckedIndices.Count = ckd_Origem_Lcto_Contabil.Items.Count Then
                ' Setting Checked in code raises CheckedChanged, not Click, so
                ' ControlarSelecaoLancamentos is not run again from here.
                ckb_Selecionar_Todos.Checked = False
            ElseIf e.NewValue = CheckState.Checked And ckd_Origem_Lcto_Contabil.CheckedIndices.Count = ckd_Origem_Lcto_Contabil.Items.Count - 1 Then
                ckb_Selecionar_Todos.Checked = True
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Private Sub ControlarSelecaoLancamentos(X_Selecionou As Boolean)
        Try
            Dim I_Coll As Integer
            For I_Coll = 0 To ckd_Origem_Lcto_Contabil.Items.Count - 1
                ' Each SetItemChecked raises ItemCheck, and that handler keeps the select-all box
                ' in step as items change.
                ckd_Origem_Lcto_Contabil.SetItemChecked(I_Coll, X_Selecionou)
            Next
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                             "Natureza do Evento: " & _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' By default (False) every checked item is unchecked, the group is disabled and select-all is
    ''' cleared. True only enables the group. In both cases the first item ends up selected.
    ''' </summary>
    Private Sub ControlarExibicaoDosLancamentos(Optional X_Selecionou As Boolean = False)
        Try
            If X_Selecionou = False Then
                For Each Index_Desmarcado As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices
                    Me.ckd_Origem_Lcto_Contabil.SetItemChecked(Index_Desmarcado, False)
                Next
                Me.grp_Lcto_Contabil.Enabled = False
                Me.ckb_Selecionar_Todos.Checked = False
            Else
                Me.grp_Lcto_Contabil.Enabled = True
            End If
            Me.ckd_Origem_Lcto_Contabil.SelectedIndex = 0
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                         "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                         "Natureza do Evento: " & _
                         System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Private Sub ckb_Selecionar_Todos_Click(sender As Object, e As EventArgs) Handles ckb_Selecionar_Todos.Click
        Try
            ' Click is raised after Checked toggles, so the new value is the one applied to every
            ' item.
            Call ControlarSelecaoLancamentos(Me.ckb_Selecionar_Todos.Checked)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                        "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Each passing check sets the flag to True and clears that control's error, so the result
    ''' starts as True if any one check passes. The later Verifica_ErrorProvider test resets it to
    ''' False when any control on the form still has a mark, including marks from other fields. If
    ''' an exception occurs, the value set so far is returned.
    ''' </summary>
    Private Function ValidarDadosObrigatorios() As Boolean
        Dim X_Integrar As Boolean

        Try
            If Not IsDate(Me.txt_DtInicial.Text) Then
                Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "O Data Inicial é Obrigatória.")
            Else
                Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "")
                X_Integrar = True
            End If

            If Not IsDate(Me.txt_DtFinal.Text) Then
                Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "O Data Final é Obrigatória.")
            Else
                Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "")
                X_Integrar = True
            End If

            If Not IsNumeric(Me.txt_Empresa.Text) Then
                Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "O Código da Empresa é Obrigatório.")
            Else
                Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "")
                X_Integrar = True
            End If


            If Funcoes.Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Call Procedures.Seta_Foco_Erro(ErrorProvider, Me)
                X_Integrar = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                               "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & vbNewLine & _
                               "Natureza do Evento: " & _
                               System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return X_Integrar
    End Function

End Class
