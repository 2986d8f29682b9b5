' Handles the numbering steps of the current note, plus an optional observation about the relay
' carrier. The note is the TBL_NOTAS_EMITIDAS row whose CD_NOTA is in lbl_Cod.Text. Every database
' write goes through the shared CnBanco connection and is followed by GravarMD5 for the same
' CD_NOTA. The two numbering functions run in a fixed order: first the document number, taken from
' the series' NR_ULTIMA_NOTA and used only while TbNotaEmitida has no numeric NR_DOCUMENTO, then
' the NSU, which runs only while the return flag is still 1. Documento_NotaFiscal decides whether
' Documento_Fatura is reached, based on the NF-e status text and a flag on the branch record.
Imports ADODB
Imports System.Threading


Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

    ''' <summary>
    ''' Builds one text from the relay carrier's entity row and writes it into the note's DS_OBS. A
    ''' null field is skipped, but the separators of the other fields stay as written. For example,
    ''' name N, address E, number 12, city C and state U, with null IE and CPF/CNPJ, give
    ''' "Transportador Redespacho - N,E, 12, C/U, ".
    ''' </summary>
    Private Sub Atualiza_Observacoes_Transportador_Redespacho()
        Try

            ' ************************************************************************************
            ' Verificar se o Campo Transportador Redespacho é diferente de ZERO
            ' ************************************************************************************
            If Not IsNumeric(txt_Transportador_Redespacho.Text) Then Exit Sub
            ' Text such as "abc", "0" or a negative code leaves DS_OBS untouched and runs no
            ' query.
            If CDbl(txt_Transportador_Redespacho.Text) <= 0 Then Exit Sub

            Dim TbTransportadora As New Recordset
            Dim tSql As String = ""
            Dim vNC_Auxiliar As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador Redespacho."
            Application.DoEvents()

            With TbTransportadora
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The code goes into the SQL as typed, which is acceptable here only because the
                ' two checks above passed.
                tSql = "SELECT * FROM DBO.SEL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Transportador_Redespacho.Text & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbTransportadora, tSql)

                tSql = String.Empty
                ' When no entity matches the code, nothing is written and GravarMD5 is not called.
                If .RecordCount > 0 Then

                    ' ************************************************************************************
                    ' Definir Texto de Exibição do Transportador Redespacho
                    ' ************************************************************************************
                    If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then vNC_Auxiliar = vNC_Auxiliar & "Transportador Redespacho - " & .Fields("DS_ENTIDADE").Value & ","
                    If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("DS_ENDERECO").Value & ", "
                    If Not IsDBNull(.Fields("NR_NUMERO").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("NR_NUMERO").Value & ", "
                    If Not IsDBNull(.Fields("DS_CIDADE").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("DS_CIDADE").Value & "/"
                    If Not IsDBNull(.Fields("DS_UF").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("DS_UF").Value & ", "
                    If Not IsDBNull(.Fields("NR_IE").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("NR_IE").Value & ", "
                    If Not IsDBNull(.Fields("NR_CPFCNPJ").Value) Then vNC_Auxiliar = vNC_Auxiliar & .Fields("NR_CPFCNPJ").Value

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações do Lançamento."
                    Application.DoEvents()
                    ' A blank observation box replaces DS_OBS outright. Otherwise the text is
                    ' appended after a space, and ISNULL keeps the concatenation from turning NULL
                    ' when DS_OBS is empty in the database. Quotes are doubled so a name
                    ' containing an apostrophe stays inside the SQL string literal.
                    If Trim(txt_OBS.Text) = "" Then
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = '" & Replace(vNC_Auxiliar, "'", "''") & "' WHERE (CD_NOTA = " & lbl_Cod.Text & ")")
                    Else
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = ISNULL(DS_OBS, '') + ' " & Replace(vNC_Auxiliar, "'", "''") & "' WHERE (CD_NOTA = " & lbl_Cod.Text & ")")
                    End If

                    ' ************************************************************************************
                    ' Gravar Informações no MD5
                    ' ************************************************************************************
                    Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                End If

                ' The recordset is closed only on the normal path; an exception jumps straight to
                ' the handler.
                .Close()
            End With

            TbTransportadora = Nothing
        Catch ex As Exception
            ' Errors are reported with this method's name and are not rethrown, so the caller
            ' carries on.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Documento - Gerar Nr. Nota Fiscal"

    ''' <summary>
    ''' Reprocessing variant of the numbering step. Before computing a number, it asks
    ''' Retorna_Nro_Documento_Serie for one already recorded for this launch and reuses it. Only
    ''' when that returns 0 does it take last+1 and step forward past taken numbers. Unlike
    ''' Documento_NotaFiscal_Numero, it does not call Gravar_Serie_Atualizada. Returns 1 when both
    ''' the number and the NSU steps succeed, otherwise 0.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero_Reprocessar(ByVal X_NFE As Boolean) As Byte
        Dim Nr_Documento As Integer
        ' Acts as a continue flag: 1 lets the NSU step run, 0 skips it. It narrows to Byte on
        ' return.
        Dim xRetorno As Long = 1
        Dim TbSerie As New Recordset

        Try
            Aguarda_Tempo()

            Dim vSql As String = ""

            With TbSerie
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' CLng throws on a non-numeric series or branch text; the outer Catch then returns
                ' 0.
                vSql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSerie, vSql)

                vSql = String.Empty
                ' No series row for this company and branch ends the number step with a message
                ' and 0, which also skips the NSU.
                If .RecordCount > 0 Then
                    ' ************************************************************************************
                    '[Gerar número de Nota Fiscal(Modelo Inteligente)]
                    ' ************************************************************************************

                    Do
                        ' An exception inside the loop goes to Get_DeadLock. A True result repeats
                        ' the whole pass, and False leaves the loop without changing xRetorno.
                        Try

                            ' A note that already has a numeric NR_DOCUMENTO keeps it; the
                            ' function then goes straight on to the NSU.
                            If Not IsNumeric(TbNotaEmitida.Fields("NR_DOCUMENTO").Value) Then
                                Nr_Documento = 0
                                ' A nonzero result means this launch already owns a number, so the
                                ' duplicate search and the recording below are skipped.
                                Nr_Documento = Retorna_Nro_Documento_Serie("NFO", lbl_Cod.Text, CStr(Codigo_Empresa), CStr(Codigo_Filial))

                                frm_Principal.st_Status.Text = "Aguarde... Gerando Nr. da Nota do Documento."
                                Application.DoEvents()

                                If Nr_Documento = 0 Then

                                    ' Example: NR_ULTIMA_NOTA 150 gives 151. If 151 and 152 are
                                    ' already recorded, the loop below waits one second per step
                                    ' and stops at 153.
                                    Nr_Documento = .Fields("NR_DOCUMENTO").Value + 1

                                    'Aqui esta fixo para não repetir Nr. de Nota
                                    'Até definirmos uma sistemática preguiçosa
                                    While Busca_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, Nr_Documento, "NFO", lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text)
                                        Thread.Sleep(1000)
                                        Nr_Documento = Nr_Documento + 1
                                    End While

                                    ' Records the chosen number against this launch, so a later
                                    ' reprocess finds it through Retorna_Nro_Documento_Serie.
                                    Call Gravar_Lancamento_Serie(txt_SerieNF.Text, Nr_Documento, "NFO", lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text)
                                End If

                                ' Runs for both a reused number and a newly computed one.
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_DOCUMENTO = " & Nr_Documento & " WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

                                ' ************************************************************************************
                                ' Gravar Informações no MD5
                                ' ************************************************************************************
                                Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                                Aguarda_Tempo()

                            End If

                            ' One successful pass ends the retry loop.
                            Exit Do
                        Catch ex As Exception
                            ' vSql was cleared after the query opened, so the message carries only
                            ' the exception text.
                            If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message & vbCrLf & "Comando: " & vSql) Then Exit Do
                        End Try
                    Loop
                    ' ************************************************************************************

                Else
                    ' Reached when the series is not linked to the branch; the NSU step is then
                    ' skipped.
                    MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    xRetorno = 0
                End If

                ' Closing here lets the same recordset object be reopened for the NSU query.
                .Close()
            End With

            ' ************************************************************************************
            '[Gerar Nr. NSU]
            ' ************************************************************************************
            If xRetorno = 1 Then
                ' ************************************************************************************
                With TbSerie
                    ' State 1 is the ADO open state; the check avoids closing an already closed
                    ' recordset.
                    If .State = 1 Then .Close()
                    ' The series' last NSU is advanced before it is read, so no other station reads the same value.
                    CnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = ISNULL(NR_ULTIMA_NSU,0) + 1 WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")")
                    ' Reads back the value the UPDATE just produced; a NULL column becomes 1 after
                    ' ISNULL(...,0)+1.
                    vSql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSerie, vSql)
                    vSql = String.Empty

                    ' An empty result after the increment means the series row is missing, and the
                    ' flag drops to 0.
                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Gerando NSU."
                        Application.DoEvents()

                        ' Stores the NSU and the server time it was generated.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_NSU = " & .Fields("NR_NSU").Value & ", DT_GERACAO_NSU = GETDATE() WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

                        ' ************************************************************************************
                        ' Gravar Informações no MD5
                        ' ************************************************************************************
                        Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                    Else
                        ' Same message as the number step, for the case where the series row is
                        ' not found at the NSU query.
                        MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        xRetorno = 0
                    End If
                    .Close()
                End With
                ' ************************************************************************************
            End If

            ' Drops the reference once both steps are done.
            TbSerie = Nothing

            ' Returns 1 only when neither step set the flag to 0.
            Documento_NotaFiscal_Numero_Reprocessar = xRetorno
        Catch ex As Exception
            ' Closes the recordset if the failure left it open, before reporting the error.
            If TbSerie IsNot Nothing AndAlso TbSerie.State = 1 Then TbSerie.Close()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            xRetorno = 0
            ' Any exception yields 0, so the caller treats the numbering as failed.
            Documento_NotaFiscal_Numero_Reprocessar = xRetorno
        End Try
    End Function

    ''' <summary>
    ''' First-issue numbering: always takes NR_ULTIMA_NOTA + 1, with no lookup of a number recorded
    ''' earlier. If that number is already taken, it shows the clash and returns 0 instead of moving
    ''' on to the next free number. On success it advances the series through
    ''' Gravar_Serie_Atualizada, records the launch, and waits one second before the NSU step.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero(ByVal X_NFE As Boolean) As Byte
        Dim Nr_Documento As Integer
        ' The same 1/0 flag as in the reprocess variant; 0 skips the NSU block.
        Dim xRetorno As Long = 1

        Try
            ' Called before the series is read, as in the reprocess variant.
            Aguarda_Tempo()

            Dim TbSerie As New Recordset
            Dim xSql As String = ""

            ' ************************************************************************************
            '[Gerar Nr. Nota Fiscal]
            ' ************************************************************************************
            With TbSerie
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                xSql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                ' Reads the series' last issued number for the current company and branch.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSerie, xSql)
                xSql = String.Empty

                ' No matching series row means a message and 0 below.
                If .RecordCount > 0 Then
                    ' ************************************************************************************
                    ' Gerar número de Nota Fiscal (Modelo Inteligente)
                    ' ************************************************************************************
                    Do
                        ' Deadlocks and other exceptions go to Get_DeadLock, which decides whether
                        ' the pass is retried.
                        Try
                            ' A numeric NR_DOCUMENTO means the note was already numbered, so
                            ' nothing is written and only the NSU step follows.
                            If Not IsNumeric(TbNotaEmitida.Fields("NR_DOCUMENTO").Value) Then
                                Nr_Documento = 0
                                ' Example: a last number of 150 makes this note 151. A NULL last
                                ' number reads as 0, giving 1.
                                Nr_Documento = .Fields("NR_DOCUMENTO").Value + 1

                                'Aqui esta fixo para não repetir Nr. de Nota
                                'Até definirmos uma sistemática preguiçosa
                                If Busca_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, Nr_Documento, "NFO", lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text) Then
                                    ' A clash is shown to the user and the flag drops to 0, so the
                                    ' note keeps no number and no NSU is generated.
                                    Exibe_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, Nr_Documento, "NFO", lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text)
                                    xRetorno = 0
                                Else
                                    frm_Principal.st_Status.Text = "Aguarde... Gerando Nr. da Nota do Documento."
                                    Application.DoEvents()

                                    ' The note gets its number before the series counter and the
                                    ' launch record are updated.
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_DOCUMENTO = " & Nr_Documento & " WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

                                    ' ************************************************************************************
                                    ' Gravar Informações no MD5
                                    ' ************************************************************************************
                                    Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Última NF Emitida."
                                    Application.DoEvents()

                                    ' ************************************************************************************
                                    ' Gravar  Serie_Atualizada na Tabela TBL_EMPRESAS_FILIAIS_SERIE_NOTAS
                                    ' ************************************************************************************
                                    Call Gravar_Serie_Atualizada(txt_SerieNF.Text, Nr_Documento, lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text)
                                    ' ************************************************************************************
                                    Call Gravar_Lancamento_Serie(txt_SerieNF.Text, Nr_Documento, "NFO", lbl_Cod.Text, CStr(Codigo_Empresa), ed_Filial.Text)
                                    ' ************************************************************************************
                                    Thread.Sleep(1000)
                                End If
                            End If

                            ' Leaves the retry loop after one pass, whatever branch ran.
                            Exit Do
                        Catch ex As Exception
                            ' xSql is already empty here, so only the exception text reaches
                            ' Get_DeadLock.
                            If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message & vbCrLf & "Comando: " & xSql) Then Exit Do
                        End Try
                    Loop
                    ' ************************************************************************************
                Else
                    ' The series is not linked to the branch, so neither a number nor an NSU is
                    ' produced.
                    MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    xRetorno = 0
                End If

                ' Closing lets the NSU block below reopen TbSerie with a new query.
                .Close()
            End With

            ' ************************************************************************************
            '[Gerar Nr. NSU]
            ' ************************************************************************************
            If xRetorno = 1 Then
                ' The NSU runs only after a successful or skipped number step, and increments the
                ' series before reading it back.
                With TbSerie
                    ' Guards against closing twice, since the recordset was closed just above.
                    If .State = 1 Then .Close()
                    ' The series' last NSU is advanced before it is read, so no other station reads the same value.
                    CnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = ISNULL(NR_ULTIMA_NSU,0) + 1 WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")")
                    xSql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & CLng(txt_SerieNF.Text) & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                    ' Reads back the value the UPDATE just produced.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSerie, xSql)
                    xSql = String.Empty

                    ' An empty read-back means the series row is missing; the flag is then set to
                    ' 0.
                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Gerando NSU."
                        Application.DoEvents()

                        ' Stores the NSU and the server time it was generated.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET NR_NSU = " & .Fields("NR_NSU").Value & ", DT_GERACAO_NSU = GETDATE() WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

                        ' ************************************************************************************
                        ' Gravar Informações no MD5
                        ' ************************************************************************************
                        Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                    Else
                        MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        xRetorno = 0
                    End If

                    .Close()
                End With
            End If
            ' ************************************************************************************

            TbSerie = Nothing

            ' 1 means the number and NSU are written, or the number already existed and an NSU was
            ' written.
            Documento_NotaFiscal_Numero = xRetorno
        Catch ex As Exception
            ' Any exception yields 0 without a call to Trata_Erros, so the caller sees only the
            ' return value.
            xRetorno = 0
            Documento_NotaFiscal_Numero = xRetorno
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Entry point that leads to Documento_Fatura, passing 1 and the two flags unchanged. It first
    ''' checks the first three characters of ed_Status_NFE.Text: "101" (cancelled), "301" or "302"
    ''' (denied) stop with a message.
    ''' </summary>
    Private Sub Documento_NotaFiscal(ByVal X_NFe As Boolean, Optional ByVal X_Reprocessar_Faturamento As Boolean = False)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações do Formulário."
            Application.DoEvents()

            ' Example: a status text of "101 - ..." matches here and nothing is invoiced.
            If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then
                MsgBox("Não é Possível Faturar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            ElseIf Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then
                MsgBox("Não é Possível Faturar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' ************************************************************************************
            ' Verificar Status da Nota (Se Finalizada Sair)
            ' Verificar Status da Nota (Se Valor Zerado Sair)
            ' ************************************************************************************
            If Documento_Status() = 2 And Val(ed_VlTotalNF.Text) > 0 Then
                Dim xTbEmpresaFilial As New Recordset
                Dim xSql As String

                With xTbEmpresaFilial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The branch record is looked up by CD_FILIAL alone.
                    xSql = "SELECT X_SEG_NR_FORM FROM DBO.TBL_EMPRESAS_FILIAIS WHERE (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, xTbEmpresaFilial, xSql)

                    xSql = String.Empty

                    ' A False flag does nothing, so a status-2 note with a positive total is
                    ' invoiced only when X_SEG_NR_FORM is True.
                    Select Case .Fields("X_SEG_NR_FORM").Value
                        Case False
                        Case True
                            Call Documento_Fatura(1, X_NFe, X_Reprocessar_Faturamento)
                    End Select

                    ' Closed before the reference is released.
                    .Close()

                    xTbEmpresaFilial = Nothing
                End With
            Else
                ' Covers every note that is not status 2 or whose total reads as zero through Val.
                Call Documento_Fatura(1, X_NFe, X_Reprocessar_Faturamento)
            End If

            ' ************************************************************************************
        Catch ex As Exception
            ' Errors here, including those raised inside Documento_Fatura, are reported with this
            ' method's name.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
