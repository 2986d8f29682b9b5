' Shifts a due date that falls on a weekend, and records the payment lines of a sale or note in
' TBL_PDV_MEIO_PAGAMENTO. Calcula_Vencimento_Titulo_Fim_Semana works on its own: it updates the
' caller's date string in place and shows progress in the status bar of frm_Principal.
' Gravar_Meio_Pagamento uses an origin code to pick one of several views and runs an INSERT ...
' SELECT from it. It builds the inserted rows from the shared values Cd_Impressora, Codigo_Usuario
' and Nr_Fabricacao_ECF, then passes the new rows to GravarMD5. Neither procedure lets an
' exception reach its caller: each one catches it and reports it through Trata_Erros with its own
' method name.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Globalization
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio

''' <summary>
''' As a Module, its members are shared and can be called without qualification anywhere in the
''' project, as the status-bar form and the globals they read are.
''' </summary>
Module Procedures

#Region "Sub's"

    ''' <summary>
    ''' Moves Dt_Vencimento off Saturday or Sunday by a rule chosen with
    ''' Nr_Metodo_Titulo_Vencido_Fim_Semana: 1 pulls the date back to Friday, 2 pushes it on to
    ''' Monday, and any other value leaves it alone. The result reaches the caller only through the
    ''' ByRef string. Formulario is accepted but not read.
    ''' </summary>
    Public Sub Calcula_Vencimento_Titulo_Fim_Semana(Formulario As Form,
                                                    Nr_Metodo_Titulo_Vencido_Fim_Semana As String,
                                                    Cod_Forma_Pagamento As String,
                                                    ByRef Dt_Vencimento As String)
        ' Each early exit below happens before the status text is set, so a call that does nothing
        ' leaves the status bar untouched.
        Try
            ' A method code that is not numeric, such as an empty string, is treated as 0, meaning
            ' "no adjustment". The parameter is a String, so this assignment stores "0".
            If Not IsNumeric(Nr_Metodo_Titulo_Vencido_Fim_Semana) Then Nr_Metodo_Titulo_Vencido_Fim_Semana = 0
            ' With Option Strict off, the string is compared numerically, so "0" and "00" both end
            ' the call here.
            If Nr_Metodo_Titulo_Vencido_Fim_Semana = 0 Then Exit Sub
            ' The payment-form code is only checked for being numeric. A non-numeric code stops
            ' the call and leaves the date unchanged, but the code's value plays no part in the
            ' shift.
            If Not IsNumeric(Cod_Forma_Pagamento) Then Exit Sub
            ' IsDate and the CDate calls below parse with the current culture, so a string that
            ' culture cannot read is left exactly as passed.
            If Not IsDate(Dt_Vencimento) Then Exit Sub
            ' The text is set before the work and replaced by "Pronto." at the end, so it shows
            ' only while the day-name lookup runs.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Método Vencimento Fim Semana."
            Dim Dia_Semana As String
            Dim Cultura As New CultureInfo("pt-BR")
            Dim DTFInfo As DateTimeFormatInfo = Cultura.DateTimeFormat
            ' The day name is taken from the pt-BR culture whatever the machine culture is.
            ' ToTitleCase makes its casing match the capitalised entries of Filtro_Dia_Semana, so
            ' the comparisons below work in either case.
            Dia_Semana = Cultura.TextInfo.ToTitleCase(DTFInfo.GetDayName(CDate(Dt_Vencimento).DayOfWeek))
            ' Index 0 is Saturday and index 1 is Sunday. The Case blocks refer to them by index,
            ' so the order of the entries matters.
            Dim Filtro_Dia_Semana As String() = {"Sábado", "Domingo"}
            ' A String matched against Integer cases is compared as a number. "1" selects method 1
            ' and "2" selects method 2, while "3" or "5" match nothing and leave the date
            ' unchanged.
            Select Case Nr_Metodo_Titulo_Vencido_Fim_Semana
                Case 1 'Caso Método 1 seja o selecionado
                    ' Method 1, traced: a Saturday date minus 1 day lands on the Friday before.
                    ' The new value is a Date assigned to a String, so it comes back formatted by
                    ' the current culture.
                    If Dia_Semana = Filtro_Dia_Semana(0) Then
                        Dt_Vencimento = CDate(Dt_Vencimento).AddDays(-1)
                    End If
                    ' Dia_Semana was computed once from the original date, so after a Saturday is
                    ' moved to Friday this second test still sees "Sábado" and fails. At most one
                    ' shift is ever applied. Sunday minus 2 days is also that Friday.
                    If Dia_Semana = Filtro_Dia_Semana(1) Then
                        Dt_Vencimento = CDate(Dt_Vencimento).AddDays(-2)
                    End If
                ' Method 2, traced: Saturday plus 2 days and Sunday plus 1 day both land on the
                ' following Monday. Weekdays fall through both tests unchanged.
                Case 2 'Caso Método 2 seja o selecionado
                    If Dia_Semana = Filtro_Dia_Semana(0) Then
                        Dt_Vencimento = CDate(Dt_Vencimento).AddDays(2)
                    End If
                    If Dia_Semana = Filtro_Dia_Semana(1) Then
                        Dt_Vencimento = CDate(Dt_Vencimento).AddDays(1)
                    End If
            End Select
            ' Reached only when the date was valid and a method was set, whether or not a shift
            ' happened.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The exception is reported rather than rethrown, with the method name taken by
            ' reflection added to the message. The caller continues with whatever value
            ' Dt_Vencimento held when the error occurred.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Origem chooses both the source view and how the row is labelled. 0, 4 and 9 read
    ''' SEL_PDV_MEIOS_DE_PAGAMENTO by CD_LANCAMENTO, and 1, 2, 5 and 6 read views keyed on a note
    ''' code. 3 instead stores a cancellation value on TBL_PDV_DEMAIS_DOCUMENTOS. Any other value
    ''' runs no query in the Select.
    ''' </summary>
    Public Sub Gravar_Meio_Pagamento(Origem As Long,
                                     Cod_Lancamento As Long,
                                     Optional Valor_Cancelamento As String = "",
                                     Optional Ds_Forma_Pagamento_ECF As String = "")
        ' Any failed query jumps straight to the Catch, so the GravarMD5 call after the Select is
        ' skipped for that call.
        Try
            ' Every row inserted below gets a CD_ID above the highest one now in the table.
            Dim Primeiro_ID As Long = Busca_MaxItem("CD_ID", "TBL_PDV_MEIO_PAGAMENTO", "")
            ' Each INSERT ... SELECT writes one row per matching row of its view, so a document
            ' with three payment lines gives three rows, and a code with no match gives none.
            ' Cod_Lancamento is a Long, so it can be concatenated into the WHERE clause as a
            ' number.
            Select Case Origem
                ' Origin 0 labels rows 'CUPOM FISCAL' with type 1 and stores 0 as the payment-form
                ' code. Both descriptions, including the ECF one, come from the view, so the
                ' Ds_Forma_Pagamento_ECF argument is not used here.
                Case 0
                    ' Cd_Impressora and Codigo_Usuario are concatenated without quotes, so they
                    ' must hold numeric text for the SQL to parse. The same user code fills both
                    ' CD_USUARIO and CD_USUARIOAT. Nr_Fabricacao_ECF is quoted, with each
                    ' apostrophe doubled to keep the literal intact.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'CUPOM FISCAL',     " &
                                                                                               "1,                 " &
                                                                                               "0,                  " &
                                                                                               "DS_FORMA_PAGAMENTO, " &
                                                                                               "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO " &
                                                                   "WHERE CD_LANCAMENTO = " & Cod_Lancamento)
                ' Origin 1 labels rows 'NOTA FISCAL' with type 3 and, unlike origin 2, copies
                ' CD_FORMA_PAGAMENTO from the view. It reads the receivable-title header view
                ' filtered by CD_NOTA_FATURAMENTO.
                Case 1
                    ' The ECF description comes from the argument rather than the view: a blank or
                    ' all-space argument inserts SQL NULL, and anything else is inserted quoted
                    ' with its apostrophes doubled. IIf evaluates both branches, which is harmless
                    ' here because both are plain string building.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'NOTA FISCAL',      " &
                                                                                               "3,                 " &
                                                                                               "CD_FORMA_PAGAMENTO, " &
                                                                                               "DS_FORMA_PAGAMENTO, " &
                                                                                               IIf(Trim(Ds_Forma_Pagamento_ECF) = "", "NULL", "'" & Replace(Ds_Forma_Pagamento_ECF, "'", "''") & "'") & ", " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO_TITULOS_ARECEBER_CABECALHO_NF " &
                                                                   "WHERE CD_NOTA_FATURAMENTO = " & Cod_Lancamento)
                ' Origin 2 uses the same note key as origin 1 but reads the daily-entries view and
                ' stores 0 as the payment-form code instead of copying it.
                Case 2
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'NOTA FISCAL',      " &
                                                                                               "3,                 " &
                                                                                               "0,                  " &
                                                                                               "DS_FORMA_PAGAMENTO, " &
                                                                                               IIf(Trim(Ds_Forma_Pagamento_ECF) = "", "NULL", "'" & Replace(Ds_Forma_Pagamento_ECF, "'", "''") & "'") & ", " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO_LANCAMENTOS_DIARIOS_NF " &
                                                                   "WHERE CD_NOTA_FATURAMENTO = " & Cod_Lancamento)
                ' Origin 3 inserts nothing into TBL_PDV_MEIO_PAGAMENTO. It only records a
                ' cancellation amount on the existing TBL_PDV_DEMAIS_DOCUMENTOS row for
                ' Cod_Lancamento.
                Case 3
                    ' Non-numeric text, including the default empty string, becomes 0, as does the
                    ' literal "0,00". The test after it then skips the update for these, and for
                    ' any negative amount as well.
                    If Not IsNumeric(Valor_Cancelamento) Or Valor_Cancelamento = "0,00" Then Valor_Cancelamento = 0
                    ' CDbl parses with the current culture. With a comma decimal separator,
                    ' "12,50" becomes 12.5 and passes this test.
                    If CDbl(Valor_Cancelamento) > 0 Then
                        ' The Double is turned back into text in the current culture and every
                        ' comma is replaced with a dot, so SQL receives a dot-decimal literal.
                        ' Traced: 12.5 prints as "12,5" and is sent as 12.5.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS" &
                                                                      " SET VL_CANCELAMENTO = " & Replace(CDbl(Valor_Cancelamento), ",", ".") &
                                                                " WHERE CD_LANCAMENTO = " & Cod_Lancamento)
                        ' Called only when the UPDATE ran, with a filter naming the one document
                        ' just changed, so TBL_PDV_DEMAIS_DOCUMENTOS is not passed to GravarMD5
                        ' when no amount was stored.
                        GravarMD5($"CD_LANCAMENTO = {Cod_Lancamento}", "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                    End If
                ' Origin 4 labels rows 'COMPROVANTES NAO FISCAIS' with type 2. It reads the same
                ' view and key as origin 0, but takes the ECF description from the argument, NULL
                ' when blank, instead of from the view.
                Case 4
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO,         " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'COMPROVANTES NAO FISCAIS',                 " &
                                                                                               "2,                  " &
                                                                                               "0, DS_FORMA_PAGAMENTO, " &
                                                                                               IIf(Trim(Ds_Forma_Pagamento_ECF) = "", "NULL", "'" & Replace(Ds_Forma_Pagamento_ECF, "'", "''") & "'") & ", " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO " &
                                                                         "WHERE CD_LANCAMENTO = " & Cod_Lancamento)
                ' Origin 5 labels rows as 'NOTA FISCAL' type 3 and copies CD_FORMA_PAGAMENTO like
                ' origin 1. It reads the receivable-title header view for other notes, filtered by
                ' CD_NOTA_EMITIDA.
                Case 5
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'NOTA FISCAL',      " &
                                                                                               "3,                 " &
                                                                                               "CD_FORMA_PAGAMENTO, " &
                                                                                               "DS_FORMA_PAGAMENTO, " &
                                                                                               IIf(Trim(Ds_Forma_Pagamento_ECF) = "", "NULL", "'" & Replace(Ds_Forma_Pagamento_ECF, "'", "''") & "'") & ", " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO_TITULOS_ARECEBER_CABECALHO_OUTRAS_NOTAS " &
                                                                   "WHERE CD_NOTA_EMITIDA = " & Cod_Lancamento)
                ' Origin 6 reads the daily-entries view for other notes, keyed on CD_NOTA, and
                ' stores 0 as the payment-form code, as origin 2 does for its view.
                Case 6
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                          "SELECT                             " & Cd_Impressora & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               Codigo_Usuario & ", " &
                                                                                               "'NOTA FISCAL',      " &
                                                                                               "3,                 " &
                                                                                               "0,                  " &
                                                                                               "DS_FORMA_PAGAMENTO, " &
                                                                                               IIf(Trim(Ds_Forma_Pagamento_ECF) = "", "NULL", "'" & Replace(Ds_Forma_Pagamento_ECF, "'", "''") & "'") & ", " &
                                                                                               "NR_DOCUMENTO, " &
                                                                                               "'" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                               "DT_LANCAMENTO, " &
                                                                                               "VL_LANCAMENTO " &
                                                                         "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO_LANCAMENTOS_DIARIOS_OUTRAS_NOTAS " &
                                                                   "WHERE CD_NOTA = " & Cod_Lancamento)
                ' Origin 9 matches origin 0 in source view, key, and use of the view's own ECF
                ' description. It differs only in labelling the rows 'NOTA FISCAL' with type 3
                ' instead of 'CUPOM FISCAL' with type 1.
                Case 9
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_PDV_MEIO_PAGAMENTO" &
                                                                                "(CD_IMPRESSORA,         " &
                                                                                "CD_USUARIO,             " &
                                                                                "CD_USUARIOAT,        " &
                                                                                "DS_TIPO_DOCUMENTO, " &
                                                                                "CD_TIPO_DOCUMENTO, " &
                                                                                "CD_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                "NR_DOCUMENTO,      " &
                                                                                "NR_SERIE,          " &
                                                                                      "DT_LANCAMENTO, " &
                                                                                      "VL_LANCAMENTO)" &
                                                                           "SELECT                             " & Cd_Impressora & ", " &
                                                                                                Codigo_Usuario & ", " &
                                                                                                Codigo_Usuario & ", " &
                                                                                                "'NOTA FISCAL',     " &
                                                                                                "3,                 " &
                                                                                                "0,                  " &
                                                                                                "DS_FORMA_PAGAMENTO, " &
                                                                                                "DS_FORMA_PAGAMENTO_ECF, " &
                                                                                                "NR_DOCUMENTO, '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "', " &
                                                                                                "DT_LANCAMENTO, " &
                                                                                                "VL_LANCAMENTO " &
                                                                          "FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO " &
                                                                    "WHERE CD_LANCAMENTO = " & Cod_Lancamento)
            End Select
            ' This runs once after the Select, so it has to stay after the INSERT of each case. It
            ' hashes each row the case inserted, and none when it inserted none.
            GravarMD5($"CD_ID >= {Primeiro_ID}", "TBL_PDV_MEIO_PAGAMENTO", "")
        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the method name, not rethrown. When an
            ' INSERT fails, the caller gets no signal beyond that report.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

#End Region

End Module
