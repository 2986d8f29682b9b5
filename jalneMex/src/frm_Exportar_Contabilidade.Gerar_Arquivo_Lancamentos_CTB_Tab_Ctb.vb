' Exports accounting entries for one company and branch over a date range into a
' semicolon-separated text file, and copies the starting document number into the ending one when
' that field is validated. The export checks the form fields through the error provider. It then
' reads entries from a database view ordered by date and document and writes one "C" line per
' entry, with a description built from per-entry flags. When the company's export configuration
' enables it, each entry is followed by "XX" lines of cost-center totals read from a second view.
' A progress bar, status text and tree view report progress and a summary, and the recordsets and
' writer are closed on both the success and error paths.
Imports ADODB
Imports System.Text
Imports System.IO

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the file to the chosen folder as Lanc_CTB_TabCtb.txt. Validation errors are collected
    ''' on the error provider first, and the export runs only when none remain.
    ''' </summary>
    Private Sub Gerar_Arquivo_Lancamentos_CTB_Tab_Ctb()

        Dim _NameOfTab As String = "Lanc_CTB_TabCtb"
        Dim _NameOfFile As String = txt_Caminho_Arquivo.Text & "\" & _NameOfTab & ".txt"

        ' The folder is created before validation, so it exists even when the export is then
        ' refused.
        If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        If IsDate(txt_DtInicial.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If IsDate(txt_DtFinal.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If IsNumeric(txt_Empresa.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If IsNumeric(txt_Filial.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' The order check runs only when both dates parse, and its error is attached to the start
        ' date; equal dates pass.
        If IsDate(txt_DtInicial.Text) = True And IsDate(txt_DtFinal.Text) = True Then

            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        ' Any error set above stops here, before the loading indicator starts and before the
        ' writer is created, so an earlier file is not overwritten.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Call Loading_Inicia()

        ' False overwrites any previous file, and Encoding.Default writes in the system ANSI code
        ' page. The writer is declared outside the Try block so the Catch block can still close it.
        Dim _Writer As StreamWriter = Nothing
        Dim _rsLancContabil As New ADODB.Recordset
        Dim _rsCustos As New ADODB.Recordset

        Try

            _Writer = New StreamWriter(_NameOfFile, False, Encoding.Default)

            ' The configuration row for the company decides whether cost-center lines follow each
            ' entry; a value that CBool cannot convert raises an exception handled by the Catch
            ' block.
            Dim _Flag_utilizaVlRateio As Boolean = CBool(Busca_Campo_Tabela(Me.Name,
                                                                "X_REGISTRO_O",
                                                                "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB",
                                                                "CD_EMPRESA = " & txt_Empresa.Text,
                                                                ""))

            Dim _SQL As String = ""
            Dim _Where As String = ""
            Dim _WhereCustos As String = ""

            Dim _Referente As String = ""
            Dim _CD_CONVERCAO_DOCUMENTO As String = String.Empty
            Dim _CD_HISTORICO As Long
            Dim _Tempo As TimeSpan
            Dim _CountRec As Long

            ' Static keeps the value between calls, so it is reset below to measure only the
            ' current run.
            Static _DtInicio As Date = Now
            Static _DtFinal As Date

            _DtInicio = Now

            ' Client-side cursors make RecordCount return the real row count, which sizes the
            ' progress bar and the reported total.
            _rsLancContabil.ActiveConnection = CnBanco
            _rsLancContabil.CursorLocation = CursorLocationEnum.adUseClient

            _rsCustos.ActiveConnection = CnBanco
            _rsCustos.CursorLocation = CursorLocationEnum.adUseClient

            With _rsLancContabil
                If .State = 1 Then .Close()
            End With

            ' The company and branch texts are inserted as numeric literals, which the IsNumeric
            ' checks above require.
            _Where = "(CD_LANCAMENTO > 0)"
            _Where &= " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            _Where &= " AND (CD_FILIAL = " & txt_Filial.Text & ")"

            ' BETWEEN includes both dates, and the yyyy-MM-dd text with style 102 is read by the
            ' server as year, month, day whatever the client culture.
            If IsDate(txt_DtInicial.Text) Then
                _Where &= " AND (DT_LANCAMENTO BETWEEN " &
                                                            "CONVERT(DATETIME, " &
                                                            "'" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', " &
                                                            "102) AND " &
                                                            "CONVERT(DATETIME, " &
                                                            "'" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', " &
                                                            "102)" &
                                                            ")"
            End If

            ' Ordering by date and then document number fixes the order of lines in the output
            ' file.
            _SQL = String.Format("SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANC_CTB WHERE {0} ORDER BY DT_LANCAMENTO, NR_DOCUMENTO ", _Where)

            _rsLancContabil.Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            _SQL = String.Empty

            ' With no matching entries the file is still created, empty, and the summary reports
            ' zero.
            If _rsLancContabil.RecordCount > 0 Then

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = _rsLancContabil.RecordCount

                ' Counts entries only; cost-center lines are not included.
                _CountRec += _rsLancContabil.RecordCount

                Do While Not _rsLancContabil.EOF

                    st_Status.Text = "Aguarde... Gerando Histórico Contábil."
                    ' DoEvents lets the form repaint the status and progress bar during the long
                    ' loop.
                    Application.DoEvents()

                    _Referente = String.Empty

                    ' A numeric history code builds the description from the flags below;
                    ' otherwise the code is written as 0 and the description is only the trimmed
                    ' DS_REFERENTE.
                    If IsNumeric(_rsLancContabil!CD_HISTORICO.Value) Then
                        _CD_HISTORICO = CLng(_rsLancContabil!CD_HISTORICO.Value)

                        ' Parts are added in a fixed order: entry text, complement, document,
                        ' entity, installment, cheque. For example, entry text "PAGTO", complement
                        ' "NF", document 123 and installment 2 of 5 give "PAGTONF 123 PARC.2 / 5".
                        If _rsLancContabil!X_REFERENTE.Value = True Then
                            If Not IsDBNull(_rsLancContabil!DS_REFERENTE_LANCAMENTO.Value) Then
                                _Referente = Trim(_rsLancContabil!DS_REFERENTE_LANCAMENTO.Value)
                            End If
                        End If

                        ' The complement is appended with no separator, unlike the later parts,
                        ' which are separated by a space only when text already exists.
                        If _rsLancContabil!X_COMPLEMENTO.Value = True Then
                            If Not IsDBNull(_rsLancContabil!DS_REFERENTE.Value) Then
                                _Referente &= Trim(_rsLancContabil!DS_REFERENTE.Value)
                            End If
                        End If

                        If _rsLancContabil!X_DOCUMENTO.Value = True Then
                            If IsNumeric(_rsLancContabil!NR_DOCUMENTO.Value) Then
                                If _Referente = "" Then
                                    _Referente = _rsLancContabil!NR_DOCUMENTO.Value
                                Else
                                    _Referente &= " " & _rsLancContabil!NR_DOCUMENTO.Value
                                End If
                            End If
                        End If

                        If _rsLancContabil!X_ENTIDADE.Value = True Then
                            If Not IsDBNull(_rsLancContabil!DS_ENTIDADE.Value) Then
                                If _Referente = "" Then
                                    _Referente = Trim(_rsLancContabil!DS_ENTIDADE.Value)
                                Else
                                    _Referente &= " " & Trim(_rsLancContabil!DS_ENTIDADE.Value)
                                End If
                            End If
                        End If

                        ' Only NR_PARCELA is tested as numeric; NR_PARCELAS is concatenated as it
                        ' comes.
                        If _rsLancContabil!X_PARCELA.Value = True Then
                            If IsNumeric(_rsLancContabil!NR_PARCELA.Value) Then
                                If _Referente = "" Then
                                    _Referente = "PARC." & _
                                                 _rsLancContabil!NR_PARCELA.Value & " / " & _
                                                 _rsLancContabil!NR_PARCELAS.Value
                                Else
                                    _Referente &= " " & _
                                                  "PARC." & _
                                                   _rsLancContabil!NR_PARCELA.Value & " / " & _
                                                   _rsLancContabil!NR_PARCELAS.Value
                                End If
                            End If
                        End If

                        If _rsLancContabil!X_CHEQUE.Value = True Then
                            If Not IsDBNull(_rsLancContabil!NR_CHEQUE.Value) Then
                                If _Referente = "" Then
                                    _Referente = Trim(_rsLancContabil!NR_CHEQUE.Value)
                                Else
                                    _Referente &= " " & Trim(_rsLancContabil!NR_CHEQUE.Value)
                                End If
                            End If
                        End If

                    Else
                        _CD_HISTORICO = 0
                        If Not IsDBNull(_rsLancContabil!DS_REFERENTE.Value) Then
                            _Referente = Trim(_rsLancContabil!DS_REFERENTE.Value)
                        End If
                    End If

                    ' Line layout: C;company;date as dd/MM/yyyy;document;debit account;credit
                    ' account;value;history code;description; with a trailing semicolon. Field
                    ' values go through Write(Object), so the value column follows the current
                    ' culture's number format.
                    Call _Writer.Write("C")
                    Call _Writer.Write(";")
                    Call _Writer.Write(_rsLancContabil!CD_EMPRESA_MIVORIO.Value)
                    Call _Writer.Write(";")
                    Call _Writer.Write(Format(CDate(_rsLancContabil!DT_LANCAMENTO.Value), "dd/MM/yyyy"))
                    Call _Writer.Write(";")
                    Call _Writer.Write(_rsLancContabil!NR_DOCUMENTO.Value)
                    Call _Writer.Write(";")
                    Call _Writer.Write(_rsLancContabil!CD_CONTA_DEBITO.Value)
                    Call _Writer.Write(";")
                    Call _Writer.Write(_rsLancContabil!CD_CONTA_CREDITO.Value)
                    Call _Writer.Write(";")
                    Call _Writer.Write(_rsLancContabil!VL_LANCAMENTO.Value)
                    Call _Writer.Write(";")
                    Call _Writer.Write(_CD_HISTORICO)
                    Call _Writer.Write(";")
                    ' Limits the description to 300 characters; shorter text is written whole.
                    Call _Writer.Write(Strings.Left(_Referente, 300))
                    Call _Writer.Write(";")
                    Call _Writer.WriteLine()

                    If _Flag_utilizaVlRateio = True Then

                        ' Cost rows are matched by entry key, value and date. The comma is
                        ' replaced by a dot so a value rendered as 1234,56 becomes the SQL literal
                        ' 1234.56.
                        _WhereCustos = "(CD_LANCAMENTO = " & _rsLancContabil!CD_LANCAMENTO.Value & ")" &
                                        " AND (VL_LANCAMENTO = " & Replace(_rsLancContabil!VL_LANCAMENTO.Value, ",", ".") & ")" &
                                        " AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(_rsLancContabil!DT_LANCAMENTO.Value), "yyyy-MM-dd") & "', 102))"

                        With _rsCustos
                            ' Maps the entry's origin to the origin used in the cost view and to
                            ' the sign written on each XX line. Origins 2 and 3 both map to 5 but
                            ' with opposite signs, 6 and 9 both map to 11, and any unlisted origin
                            ' filters on -1 with sign 1.
                            Select Case _rsLancContabil!CD_ORIGEM.Value
                                Case 1
                                    _WhereCustos &= " AND CD_ORIGEM = 2"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case 2
                                    _WhereCustos &= " AND CD_ORIGEM = 5"
                                    _CD_CONVERCAO_DOCUMENTO = "1"

                                Case 3
                                    _WhereCustos &= " AND CD_ORIGEM = 5"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case 4
                                    _WhereCustos &= " AND CD_ORIGEM = 6"
                                    _CD_CONVERCAO_DOCUMENTO = "1"

                                Case 5
                                    _WhereCustos &= " AND CD_ORIGEM = 10"
                                    _CD_CONVERCAO_DOCUMENTO = "1"

                                Case 6
                                    _WhereCustos &= " AND CD_ORIGEM = 11"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case 7
                                    _WhereCustos &= " AND CD_ORIGEM = 4"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case 8
                                    _WhereCustos &= " AND CD_ORIGEM = 3 "
                                    _CD_CONVERCAO_DOCUMENTO = "1"

                                Case 9
                                    _WhereCustos &= " AND CD_ORIGEM = 11"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case 30
                                    _WhereCustos &= " AND CD_ORIGEM = 1"
                                    _CD_CONVERCAO_DOCUMENTO = "-1"

                                Case Else
                                    _WhereCustos &= " AND CD_ORIGEM = -1"
                                    _CD_CONVERCAO_DOCUMENTO = "1"
                            End Select

                            ' The same recordset is reused for every entry, so it must be closed
                            ' before the next Open.
                            If .State = 1 Then .Close()

                            ' Grouping by cost center and summing VL_CUSTO yields one XX line per
                            ' center for the entry.
                            _SQL = "SELECT CD_CENTRO_CUSTO, SUM(VL_CUSTO) AS VL_CUSTO FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANC_CTB_CENTRO_CUSTOS WHERE " & _WhereCustos & " GROUP BY CD_CENTRO_CUSTO"
                            .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                            _SQL = String.Empty

                            If .RecordCount > 0 Then
                                Do While Not .EOF

                                    st_Status.Text = "Aguarde... Lcto CTB - [Custos]."
                                    Application.DoEvents()

                                    ' Line layout: XX;sign;cost center;summed amount; written
                                    ' directly after the entry's C line.
                                    Call _Writer.Write("XX")
                                    Call _Writer.Write(";")
                                    Call _Writer.Write(_CD_CONVERCAO_DOCUMENTO)
                                    Call _Writer.Write(";")
                                    Call _Writer.Write(!CD_CENTRO_CUSTO.Value)
                                    Call _Writer.Write(";")
                                    Call _Writer.Write(!VL_CUSTO.Value)
                                    Call _Writer.Write(";")
                                    Call _Writer.WriteLine()

                                    .MoveNext()
                                Loop
                            End If

                            ' Closed after each entry so the next iteration can reopen it with a
                            ' new filter.
                            .Close()

                        End With

                    End If

                    ' Advances once per entry, so the bar reaches the Maximum set from RecordCount
                    ' when the loop ends.
                    ProgressBar.Value = ProgressBar.Value + 1
                    _rsLancContabil.MoveNext()

                Loop

            End If

            ' Closing flushes the buffered text to disk before the summary reports the file as
            ' generated.
            _Writer.Close()
            _DtFinal = Now
            _Tempo = _DtFinal.Subtract(_DtInicio)

            TreeView.Nodes.Add("Informações Arquivo Lançamentos Contábeis Despesas.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & _NameOfTab & ".txt")
            ' Both figures are the full duration in their own unit, not minutes plus leftover
            ' seconds: 90 seconds shows as 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & _Tempo.TotalMinutes.ToString("0.000000") & " minutos" & " e " & _Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Número de Lançamentos Contábeis Por Tabela Contábil Gerados: " & _CountRec)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            _DtInicio = Now
            _Tempo = _DtInicio.Subtract(_DtInicio)

            ' Recordsets are closed only when open (State 1), since either may already be closed.
            With _rsLancContabil
                If .State = 1 Then .Close()
            End With

            _rsLancContabil = Nothing

            With _rsCustos
                If .State = 1 Then .Close()
            End With

            _rsCustos = Nothing

            _NameOfFile = String.Empty

            _Writer.Close()

            ProgressBar.Visible = False

            _Referente = String.Empty
            _CD_HISTORICO = 0

            Call Loading_Fim()

            st_Status.Text = "Pronto."

        Catch ex As Exception

            ' The writer is Nothing if its constructor failed, and the recordset variables may
            ' already be Nothing if the failure came after they were cleared, so each is checked
            ' before closing.
            If _Writer IsNot Nothing Then _Writer.Close()

            If _rsCustos IsNot Nothing AndAlso _rsCustos.State = 1 Then _rsCustos.Close()
            If _rsLancContabil IsNot Nothing AndAlso _rsLancContabil.State = 1 Then _rsLancContabil.Close()

            ProgressBar.Visible = False
            Call Loading_Fim()

            ' The method name is read through reflection and added to the message passed to the
            ' shared error handler.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Every time the starting document number is validated, it overwrites the ending number, so an
    ''' ending number typed earlier is replaced.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating

        Try

            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

End Class
