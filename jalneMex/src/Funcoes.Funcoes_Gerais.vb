' Shared helpers for the rest of the program: text for elapsed time, a user-configured sort, the
' server's date format, a ledger history complement built from two database views, a connection
' string, and lenient conversions that return a default instead of throwing. The ADODB routines
' work through the shared connection Variaveis.CnBanco and Abrir_RecordSet, and
' Verifica_DateFormat leaves its result in Variaveis.Ds_Dateformat for other code to read. The
' public conversion and Contains overloads all funnel into two private generic workers, so changes
' to parsing rules belong there.
Imports System.Text.RegularExpressions

Partial Public Module Funcoes

#Region "Funções Gerais do Módulo"

    ''' <summary>
    ''' Builds Portuguese text from the Hours, Minutes and Seconds components of Now minus the
    ''' start, so whole days are not shown. For example, 1 h 5 min 3 s gives "01 hora 05 minutos e
    ''' 03 segundos", while 1 h 5 min 0 s gives "01 hora e 05 minutos".
    ''' </summary>
    Public Function ObterTempoDecorridoDescritivo(ByVal DataHoraInicio As DateTime) As String
        Dim Retorno As String
        Try

            Dim TempoDecorrido As TimeSpan = Now.Subtract(DataHoraInicio)

            Dim sb As New System.Text.StringBuilder

            If TempoDecorrido.Hours > 0 Then sb.Append(String.Format("{0} hora{1}", TempoDecorrido.Hours.ToString.PadLeft(2, "0"), IIf(TempoDecorrido.Hours > 1, "s", "")))
            ' The joiner before minutes depends on whether seconds will follow: a plain space if
            ' they will, since seconds bring their own " e ", and " e " if minutes end the text.
            If TempoDecorrido.Minutes > 0 Then sb.Append(String.Format("{0}{1} minuto{2}", IIf(TempoDecorrido.Hours > 0, IIf(TempoDecorrido.Seconds > 0, " ", " e "), ""), TempoDecorrido.Minutes.ToString.PadLeft(2, "0"), IIf(TempoDecorrido.Minutes > 1, "s", "")))
            If TempoDecorrido.Seconds > 0 Then sb.Append(String.Format("{0}{1} segundo{2}", IIf(sb.Length > 0, " e ", ""), TempoDecorrido.Seconds.ToString.PadLeft(2, "0"), IIf(TempoDecorrido.Seconds > 1, "s", "")))

            ' Milliseconds are used only when hours, minutes and seconds are all zero, so a
            ' sub-second span still yields text.
            If sb.Length = 0 Then sb.Append(String.Format("{0} milésimo{1} de segundo", TempoDecorrido.Milliseconds.ToString.PadLeft(2, "0"), IIf(TempoDecorrido.Milliseconds > 1, "s", "")))

            Retorno = sb.ToString()
        Catch ex As Exception
            ' Only the inner message is carried into the new exception, not the original exception
            ' object.
            Throw New Exception(String.Format("Erro ao formatar o tempo decorrido.{0}{1}", vbNewLine, ex.Message))
        End Try
        Return Retorno
    End Function

#Region "Ordena_Dados_Configuracao_Usuario"
    ''' <summary>
    ''' A blank or whitespace-only Variaveis.Ds_OrderBy leaves the current sort untouched. A sort
    ''' expression the BindingSource rejects is reported to the user in a message box instead of
    ''' being thrown.
    ''' </summary>
    Public Sub Ordenar_Dados_Configuracao_Usuario(ByVal Bs_Dados As BindingSource)
        Try
            If Trim(Variaveis.Ds_OrderBy) <> "" Then Bs_Dados.Sort = Variaveis.Ds_OrderBy
        Catch ex As Exception
            MsgBox("NÃO FOI POSSÍVEL ORDENAR OS DADOS DE ACORDO COM SUA CONFIGURAÇÃO" + vbNewLine + "VERIFIQUE AS CONFIGURAÇÕES DE USUÁRIO.", vbExclamation, My.Application.Info.Title)
        End Try
    End Sub
#End Region

#Region "Verifica_DateFormat"
    ''' <summary>
    ''' Scans the rows returned by dbcc useroptions for the "dateformat" option and copies its
    ''' value. If no such row exists, Variaveis.Ds_Dateformat keeps whatever it held before.
    ''' </summary>
    Public Sub Verifica_DateFormat()
        Dim Ds_Sql As String = String.Empty
        Try
            Dim TbDateFormat As New ADODB.Recordset
            With TbDateFormat
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Ds_Sql = "dbcc useroptions"
                Abrir_RecordSet(TbDateFormat, Ds_Sql)

                Ds_Sql = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()
                    Do Until .EOF()
                        If .Fields("Set Option").Value = "dateformat" Then
                            Variaveis.Ds_Dateformat = .Fields("Value").Value
                            ' The early Exit Sub skips the Close further down, so the recordset is
                            ' closed here first.
                            .Close()
                            TbDateFormat = Nothing
                            Exit Sub
                        End If
                        .MoveNext()
                    Loop
                End If
                .Close()
            End With
            TbDateFormat = Nothing
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "Retorna_Complemento_Historico"
    ''' <summary>
    ''' Reads the display flags of one history code, then reads the complement row for the posting,
    ''' and joins the enabled fields with single spaces in a fixed order: referente, documento,
    ''' parcela, entidade, cheque, obs. For example, with only documento and parcela enabled,
    ''' document 123 and instalment 2 of 3, the result is "123 PARC.2 / 3".
    ''' </summary>
    Public Function Retorna_Complemento_Historico(ByVal CodHistorico As Integer, ByVal CodLancamento As Integer, ByVal Origem As String) As String
        Try
            Dim Ds_Sql As String = String.Empty, Retorno As String = String.Empty, Habilita_Complemento As Boolean = False
            Dim Habilita_Documento As Boolean = False, Habilita_Parcela As Boolean = False, Habilita_Entidade As Boolean = False, Habilita_Cheque As Boolean = False
            Dim Habilita_Obs As Boolean = False
            Dim TbHistorico As New ADODB.Recordset
            Dim TbComplemento As New ADODB.Recordset

            With TbHistorico
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Ds_Sql = "SELECT CD_HISTORICO, DS_HISTORICO, X_COMPLEMENTO, X_DOCUMENTO, X_ENTIDADE, X_PARCELA, X_CHEQUE, X_ATIVO, X_USAR_OBSERVACOES_COMPLEMENTO " _
                         + " FROM DBO.SEL_CONTABIL_HISTORICO WHERE CD_HISTORICO = " & CodHistorico
                Abrir_RecordSet(TbHistorico, Ds_Sql)

                Ds_Sql = String.Empty

                ' With no history row, every flag stays False, so the result is empty even when a
                ' complement row exists.
                If .RecordCount > 0 Then
                    Habilita_Complemento = .Fields("X_COMPLEMENTO").Value
                    Habilita_Documento = .Fields("X_DOCUMENTO").Value
                    Habilita_Parcela = .Fields("X_PARCELA").Value
                    Habilita_Entidade = .Fields("X_ENTIDADE").Value
                    Habilita_Cheque = .Fields("X_CHEQUE").Value
                    Habilita_Obs = .Fields("X_USAR_OBSERVACOES_COMPLEMENTO").Value
                End If
            End With
            TbHistorico.Close()
            TbHistorico = Nothing

            With TbComplemento
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only the exact text "NFV" selects the billing view; any other origin, including
                ' an empty one, reads the purchase view.
                If Origem = "NFV" Then
                    Ds_Sql = " SELECT DS_ENTIDADE, ISNULL(NR_DOCUMENTO,0) AS NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, DS_REFERENTE, DS_OBS " _
                       + " FROM DBO.SEL_EXPORTAR_NOTAS_FATURAMENTO_COMPLEMENTO_HISTORICO WHERE CD_LANCAMENTO =  " & CodLancamento
                Else
                    Ds_Sql = " SELECT DS_ENTIDADE, ISNULL(NR_DOCUMENTO,0) AS NR_DOCUMENTO, NR_CHEQUE, NR_PARCELA, NR_PARCELAS, DS_REFERENTE, DS_OBS " _
                       + " FROM DBO.SEL_EXPORTAR_NOTAS_COMPRA_COMPLEMENTO_HISTORICO " _
                       + " WHERE CD_LANCAMENTO =  " & CodLancamento
                End If
                Abrir_RecordSet(TbComplemento, Ds_Sql)

                Ds_Sql = String.Empty

                ' Only the first complement row is used, because the cursor is never moved.
                If .RecordCount > 0 Then
                    Retorno = String.Empty
                    If Habilita_Complemento = True Then Retorno = .Fields("DS_REFERENTE").Value
                    If Habilita_Documento = True Then
                        ' Each field checks whether Retorno is still empty so that the first
                        ' non-empty part gets no leading space; an empty DS_REFERENTE therefore
                        ' leaves no stray separator.
                        If Retorno = "" Then
                            Retorno = .Fields("NR_DOCUMENTO").Value
                        Else
                            Retorno = Retorno & " " & .Fields("NR_DOCUMENTO").Value
                        End If
                    End If
                    If Habilita_Parcela = True Then
                        If Retorno = "" Then
                            Retorno = "PARC." & .Fields("NR_PARCELA").Value & " / " & .Fields("NR_PARCELAS").Value
                        Else
                            Retorno = Retorno & " PARC." & .Fields("NR_PARCELA").Value & " / " & .Fields("NR_PARCELAS").Value
                        End If
                    End If
                    If Habilita_Entidade = True Then
                        If Retorno = "" Then
                            Retorno = .Fields("DS_ENTIDADE").Value
                        Else
                            Retorno = Retorno & " " & .Fields("DS_ENTIDADE").Value
                        End If
                    End If
                    If Habilita_Cheque = True Then
                        If Retorno = "" Then
                            Retorno = .Fields("NR_CHEQUE").Value
                        Else
                            Retorno = Retorno & " " & .Fields("NR_CHEQUE").Value
                        End If
                    End If
                    If Habilita_Obs = True Then
                        If Retorno = "" Then
                            Retorno = .Fields("DS_OBS").Value
                        Else
                            Retorno = Retorno & " " & .Fields("DS_OBS").Value
                        End If
                    End If
                Else
                    Retorno = String.Empty
                End If
            End With
            TbComplemento.Close()
            TbComplemento = Nothing
            Return Retorno
        Catch ex As Exception
            ' Any failure, including a null field that cannot be assigned to a string, yields an
            ' empty complement instead of an error.
            Return String.Empty
        End Try
    End Function
#End Region

    Public Function GetConnectionString() As String
        Dim Value As String

        ' The values from Variaveis are inserted as they are. The timeout and the minimum pool
        ' size are fixed in the string.
        Value = String.Format("Server={0};Database={1};User Id= {2}; Password={3};timeout=120000;Min Pool Size=10;", Variaveis.Ds_Server_Name, Variaveis.Ds_Database_Name, Variaveis.User_DB, Variaveis.Senha_DB)

        Return Value
    End Function

#End Region

#Region "Funções para Conversão de Dados"

    Public Function DecimalValue(ByVal Field As ADODB.Field, Optional ByVal DefaultValue As Decimal = 0) As Decimal
        Return ToType(Of Decimal)(Field, DefaultValue)
    End Function

    Public Function DoubleValue(ByVal Field As ADODB.Field, Optional ByVal DefaultValue As Double = 0) As Double
        Return ToType(Of Double)(Field, DefaultValue)
    End Function

    Public Function LongValue(ByVal Field As ADODB.Field, Optional ByVal DefaultValue As Long = 0) As Long
        Return ToType(Of Long)(Field, DefaultValue)
    End Function

    Public Function StringValue(ByVal Field As ADODB.Field, Optional ByVal DefaultValue As String = "") As String
        ' A DBNull field turns into "" through ToString, so null and empty fields both return
        ' DefaultValue.
        Dim Value As String = Field.Value.ToString()
        Return IIf(Value.Equals(""), DefaultValue, Value)
    End Function

    Public Function ToDecimal(ByVal Value As String, Optional ByVal DefaultValue As Decimal = 0) As Decimal
        Return ToType(Of Decimal)(Value, DefaultValue)
    End Function

    Public Function ToDouble(ByVal Value As String, Optional ByVal DefaultValue As Double = 0) As Double
        Return ToType(Of Double)(Value, DefaultValue)
    End Function

    Public Function ToInteger(ByVal Value As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        Return ToType(Of Integer)(Value, DefaultValue)
    End Function

    Public Function ToLong(ByVal Value As String, Optional ByVal DefaultValue As Long = 0) As Long
        Return ToType(Of Long)(Value, DefaultValue)
    End Function

    Private Function ToType(Of T)(ByVal Field As ADODB.Field, ByVal DefaultValue As T) As T
        ' The field is converted through its text, so a null field becomes "", the conversion
        ' fails, and the caller's default is returned.
        Return ToType(Of T)(Field.Value.ToString(), DefaultValue)
    End Function

    Private Function ToType(Of T)(ByVal Value As String, ByVal DefaultValue As T) As T
        Try
            ' CTypeDynamic applies Visual Basic conversion rules at run time, so string parsing
            ' follows the current culture. Any conversion failure falls through to DefaultValue.
            Return CTypeDynamic(Of T)(Value)
        Catch
            Return DefaultValue
        End Try
    End Function

#End Region

#Region "Funções para Contains"

    Public Function Contains(ByVal Value As Long, ParamArray ListValue As Long()) As Boolean
        Return ContainsValue(Of Long)(Value, ListValue)
    End Function

    Public Function Contains(ByVal Value As String, ParamArray ListValue As Long()) As Boolean
        ' Text that is not a number becomes -999, so "abc" matches only when -999 is in the list.
        Return ContainsValue(Of Long)(ToLong(Value, -999), ListValue)
    End Function

    Public Function Contains(ByVal Value As String, ParamArray ListValue As String()) As Boolean
        Return ContainsValue(Of String)(Value, ListValue)
    End Function

    Private Function ContainsValue(Of T)(ByVal Value As T, ByVal ListValue As T()) As Boolean
        Try
            ' This is LINQ's Enumerable.Contains. A Nothing list throws there and is caught,
            ' giving False.
            Return ListValue.Contains(Value)
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "Funções Matemáticas"

    Public Function Truncate(ByVal Value As Double, ByVal NumeroCasasDecimais As Long) As Double
        ' The work is done in Decimal. A Double outside Decimal's range makes CDec throw an
        ' OverflowException.
        Return Convert.ToDouble(Truncate(CDec(Value), NumeroCasasDecimais))
    End Function

    Public Function Truncate(ByVal Value As Decimal, ByVal NumeroCasasDecimais As Long) As Decimal
        If (NumeroCasasDecimais < 0) Then NumeroCasasDecimais = 0
        ' The divisor is 10^n, built as "1" followed by n zeros: n = 2 gives 100, so 12.3456
        ' becomes 1234.56, then 1234, then 12.34. Negative values truncate toward zero, so -1.239
        ' becomes -1.23. For n of 19 or more, the text exceeds Long, ToLong returns 0, and the
        ' Decimal division throws.
        Dim Divisor As Long = ToLong("1".PadRight(NumeroCasasDecimais + 1, "0"), 0)

        Return (Math.Truncate((Value * Divisor)) / Divisor)
    End Function

#End Region

#Region "Funções para Manipulação de Objetos"

    ''' <summary>
    ''' Expects items such as "12 - Nome" and returns the number before the separator, here 12. It
    ''' returns -1 when the separator is absent or leads the text, when the prefix is not an
    ''' integer, or when nothing is selected, because the null SelectedItem throws and is caught.
    ''' </summary>
    Public Function GetSelectedIndexByDescription(ByVal Value As ComboBox, Optional ByVal Separator As String = "-") As Integer
        Try
            Dim ItemSelected As String = Value.SelectedItem.ToString()

            Dim Position As Integer = ItemSelected.IndexOf(Separator)
            If Position > 0 Then
                Return ToInteger(ItemSelected.Substring(0, Position).Trim, -1)
            End If

            Return -1
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Reverse of the above: finds the list position of the first item whose numeric prefix equals
    ''' Index, or returns -1. An item that CStr cannot convert ends the search with -1.
    ''' </summary>
    Public Function GetIndexByIndexDescription(ByVal Value As ComboBox, ByVal Index As Integer, Optional ByVal Separator As String = "-") As Integer
        Try
            Dim Item As String
            Dim Position As Integer

            For i As Integer = 0 To Value.Items.Count - 1
                Item = CStr(Value.Items(i))

                Position = Item.IndexOf(Separator)
                If Position > 0 Then
                    If ToInteger(Item.Substring(0, Position).Trim, -1) = Index Then
                        Return i
                    End If
                End If
            Next

            Return -1
        Catch
            Return -1
        End Try
    End Function

#End Region

#Region "Funções para String"

    Public Function SplitByLength(ByVal Value As String, ByVal Length As Integer) As String()
        Dim pedacos As New List(Of String)

        ' The count of chunks rounds up: "ABCDEFG" with Length 3 gives resto 1 and 2 + 1 = 3
        ' iterations, producing "ABC", "DEF", "G". A Length of 0 makes the integer Mod throw.
        Dim resto As Integer = Value.Length Mod Length
        Dim iterations As Integer = CInt(((Value.Length - resto) / Length))
        If (resto > 0) Then iterations += 1
        For i As Integer = 1 To iterations
            ' Mid is 1-based, hence the + 1 on each chunk start.
            Dim start As Integer = ((i - 1) * Length) + 1
            pedacos.Add(Mid(Value, start, Length))
        Next

        Return pedacos.ToArray
    End Function

    Public Function FormatStandardDateTime(ByVal Value As String) As String
        Try
            ' Produces a quoted yyyyMMdd HH:mm:ss literal for SQL text. CDate parses using the
            ' current culture, and unparseable input returns the unquoted keyword NULL so it can
            ' be placed in SQL text the same way.
            Return String.Format("'{0}'", Format(CDate(Value), "yyyyMMdd HH:mm:ss"))
        Catch
            Return "NULL"
        End Try
    End Function

    Public Function ObterSomenteNumeros(ByVal Value As String) As String
        ' Removes every character except the ASCII digits 0-9, so "123.456-78" becomes "12345678".
        Return Regex.Replace(Value, "[^0-9]", "")
    End Function

#End Region

End Module
