' Helpers for the point-of-sale module. They record fiscal audit entries for quote and
' service-order lines through stored procedures, and convert ADODB fields and strings to typed
' values with a fallback default. They also test membership, truncate decimals, and map combo box
' items to numeric codes. They build SQL literals, hash the licence configuration row and load the
' SAT signature. They exchange XML with an integrator folder: each gerarXml routine has a
' montarXml routine write a request, sleeps, then reads the newest response files in
' C:\Integrador\Output\ and deletes the one it consumes.
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports System.Management
Imports System.Math
Imports System.Net.Mail
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports ADODB
Imports Pririro
Imports BemaFiscal
Imports nMivorio.Tools.Net
Imports jalneMex
Imports TalneTix
Imports TalneTix.BD
Imports TalneTix.Entities
Imports TalneTix.MapDB
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports Mivorio.SATCFe
Imports SummaryDataGrid

Partial Module Funcoes

    ''' <summary>
    ''' Origem chooses which stored procedure runs. Unaltered data with type 0 sends 'I', and
    ''' altered data with type 1 sends 'A'. Type 2, any other combination and any unknown Origem run
    ''' no procedure. Codes are interpolated without quotes, so they must be numeric text. Errors
    ''' are passed to Trata_Erros together with the method name and are not rethrown.
    ''' </summary>
    Public Sub Atualiza_Registro_D4(Cod_Orcamento As String, Cod_Item As String, Origem As String,
               X_Alterou_Dados As Boolean, Nr_Tipo_Alteracao As Integer)
        Try
            If Origem = "ORCAMENTO_ITEM" Then
                If (Not X_Alterou_Dados) And Nr_Tipo_Alteracao = 0 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORCAMENTO_ITEM_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'I', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 1 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORCAMENTO_ITEM_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'A', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 2 Then
                End If
            ElseIf Origem = "ORCAMENTO_SERVICO" Then
                If (Not X_Alterou_Dados) And Nr_Tipo_Alteracao = 0 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORCAMENTO_SERVICO_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'I', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 1 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORCAMENTO_SERVICO_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'A', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 2 Then
                End If
            ElseIf Origem = "ORDEM_SERVICO_ITEM" Then
                If (Not X_Alterou_Dados) And Nr_Tipo_Alteracao = 0 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORDEM_SERVICO_ITEM_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'I', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 1 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORDEM_SERVICO_ITEM_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'A', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 2 Then
                End If
            ElseIf Origem = "ORDEM_SERVICO_SERVICOS" Then
                If (Not X_Alterou_Dados) And Nr_Tipo_Alteracao = 0 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORDEM_SERVICO_SERVICOS_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'I', {Variaveis.Nr_Codigo_Impressora_PDV}")
                ElseIf X_Alterou_Dados And Nr_Tipo_Alteracao = 1 Then
                    ConexaoBd.CnBanco.Execute($"PROCEDURE_ORDEM_SERVICO_SERVICOS_PAF_ECF {Cod_Orcamento},  {Cod_Item},  'A', {Variaveis.Nr_Codigo_Impressora_PDV}")
                Else
                End If
            End If

            ' Runs after the branch for every Origem, including when no procedure was executed,
            ' and always filters TBL_ORCAMENTOS_ITENS_LOG by quote and item.
            GravarMD5($"CD_ORCAMENTO = {Cod_Orcamento} AND CD_ITEM = {Cod_Item}",
                                     "TBL_ORCAMENTOS_ITENS_LOG", "")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

#Region "Extensões:"

    ''' <summary>
    ''' The typed Field readers all go through ToType. A DBNull value becomes an empty string, fails
    ''' to convert, and yields DefaultValue.
    ''' </summary>
    Public Function BooleanValue(ByVal Field As Field, Optional ByVal DefaultValue As Boolean = False) As Boolean
        Return ToType(Of Boolean)(Field, DefaultValue)
    End Function

    Public Function DecimalValue(ByVal Field As Field, Optional ByVal DefaultValue As Decimal = 0) As Decimal
        Return ToType(Of Decimal)(Field, DefaultValue)
    End Function

    Public Function DoubleValue(ByVal Field As Field, Optional ByVal DefaultValue As Double = 0) As Double
        Return ToType(Of Double)(Field, DefaultValue)
    End Function

    Public Function IntegerValue(ByVal Field As Field, Optional ByVal DefaultValue As Integer = 0) As Integer
        Return ToType(Of Integer)(Field, DefaultValue)
    End Function

    Public Function LongValue(ByVal Field As Field, Optional ByVal DefaultValue As Long = 0) As Long
        Return ToType(Of Long)(Field, DefaultValue)
    End Function

    ''' <summary>
    ''' DBNull.ToString() is an empty string, so a null column returns DefaultValue. IIf evaluates
    ''' both branches and returns Object, which is converted back to String.
    ''' </summary>
    Public Function StringValue(ByVal Field As Field, Optional ByVal DefaultValue As String = "") As String
        Dim strField As String = Field.Value.ToString()

        Return IIf(strField.Equals(""), DefaultValue, strField)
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

    ''' <summary>
    ''' Converts through the field's text rather than its native value, so numeric columns are
    ''' reparsed with the current culture's rules.
    ''' </summary>
    Private Function ToType(Of T)(ByVal Field As Field, ByVal DefaultValue As T) As T
        Return ToType(Of T)(Field.Value.ToString(), DefaultValue)
    End Function

    ''' <summary>
    ''' CTypeDynamic applies Visual Basic conversion rules to the string. Any failure, such as "" or
    ''' "abc" requested as Integer, is swallowed and DefaultValue is returned.
    ''' </summary>
    Private Function ToType(Of T)(ByVal Value As String, ByVal DefaultValue As T) As T
        Try
            Return CTypeDynamic(Of T)(Value)
        Catch
            Return DefaultValue
        End Try
    End Function

#End Region

#Region "LINQ:"

    ''' <summary>
    ''' Overloads for testing a value against an inline list, such as Contains(code, 1, 5, 9).
    ''' </summary>
    Public Function Contains(ByVal Value As Long, ByVal ParamArray ListValue() As Long) As Boolean
        Return ContainsValue(Of Long)(Value, ListValue)
    End Function

    ''' <summary>
    ''' Text that does not parse becomes -999. For example, Contains("x", -999) is True while
    ''' Contains("x", 1, 2) is False.
    ''' </summary>
    Public Function Contains(ByVal Value As String, ByVal ParamArray ListValue() As Long) As Boolean
        Return ContainsValue(Of Long)(ToLong(Value, -999), ListValue)
    End Function

    Public Function Contains(ByVal Value As String, ByVal ParamArray ListValue() As String) As Boolean
        Return ContainsValue(Of String)(Value, ListValue)
    End Function

    ''' <summary>
    ''' Uses default equality, so string matches are case-sensitive. A list passed explicitly as
    ''' Nothing throws inside the Try and gives False.
    ''' </summary>
    Private Function ContainsValue(Of T)(ByVal Value As T, ByVal ListValue() As T) As Boolean
        Try
            Return ListValue.Contains(Value)
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "Conversões:"

    ''' <summary>
    ''' The Double is converted to Decimal first, so truncation happens in base-10 arithmetic. Very
    ''' large Doubles cannot be converted and throw.
    ''' </summary>
    Public Function Truncate(ByVal Value As Double, ByVal NumeroCasasDecimais As Long) As Double
        Return Truncate(Convert.ToDecimal(Value), NumeroCasasDecimais)
    End Function

    Public Function Truncate(ByVal Value As Decimal, ByVal NumeroCasasDecimais As Long) As Decimal

        ' Negative digit counts are treated as 0, which truncates to a whole number.
        If (NumeroCasasDecimais < 0) Then NumeroCasasDecimais = 0

        ' Builds 10^N as text: N=2 gives "100", so Inteiro=100.
        Dim Inteiro As Long = ToLong("1".PadRight(CInt(NumeroCasasDecimais + 1), "0"c), 0)

        ' Cuts toward zero without rounding. With 12.3456 and N=2: 1234.56 truncates to 1234,
        ' which divided by 100 gives 12.34. With -12.3456 the result is -12.34.
        Return (Math.Truncate(Value * Inteiro) / Inteiro)
    End Function

    ''' <summary>
    ''' Expects item text shaped as "code - description". "12 - Loja" finds the separator at
    ''' position 3 and returns 12. Returns -1 when nothing is selected, the separator is missing or
    ''' is first, or the prefix is not an integer.
    ''' </summary>
    Public Function GetSelectedIndexByDescription(ByVal Value As ComboBox, Optional ByVal Separator As String = "-") As Integer
        Try

            Dim SelectedItem As String = Value.SelectedItem.ToString()
            Dim Index As Integer = SelectedItem.IndexOf(Separator)

            If (Index > 0) Then
                Return ToInteger(SelectedItem.Substring(0, Index).Trim(), -1)
            Else
                Return -1
            End If

        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Inverse of GetSelectedIndexByDescription: returns the list position whose code prefix equals
    ''' Index, or -1. Items with non-numeric prefixes parse to -1, so passing Index = -1 can match
    ''' one of them.
    ''' </summary>
    Public Function GetIndexByIndexDescription(ByVal Value As ComboBox, ByVal Index As Integer, Optional ByVal Separator As String = "-") As Integer
        Try

            For i As Integer = 0 To (Value.Items.Count - 1) Step 1

                ' CStr converts each item to text, so the prefix lookup works on item types that
                ' convert to a string. A conversion failure ends the search with -1.
                Dim TextOfItem As String = CStr(Value.Items(i))
                Dim IndexOfSeparator As Integer = TextOfItem.IndexOf(Separator)

                If (IndexOfSeparator > 0) Then

                    Dim CodOFItem As Integer = ToInteger(TextOfItem.Substring(0, IndexOfSeparator).Trim(), -1)

                    If (CodOFItem = Index) Then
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

#Region "Strings:"

    ''' <summary>
    ''' Relies on the current culture printing a comma as the decimal separator. Under such a
    ''' culture 1234.56 becomes "1234,56", then "1234.56". Under a culture using a point, the point
    ''' is stripped and "123456" results.
    ''' </summary>
    Public Function FormatDecimalValue(Value As Decimal) As String
        Return FormatDecimalValue(Value.ToString())
    End Function

    Public Function FormatDecimalValue(Value As Double) As String
        Return FormatDecimalValue(Value.ToString())
    End Function

    ''' <summary>
    ''' Turns "1.234,56" into "1234.56" for SQL by dropping thousand points and changing the decimal
    ''' comma into a point.
    ''' </summary>
    Public Function FormatDecimalValue(Value As String) As String
        Return Value.Replace(".", "").Replace(",", ".")
    End Function

    ''' <summary>
    ''' Round-trips through text, so CDate must be able to reparse the string that ToString produced
    ''' in the same culture.
    ''' </summary>
    Public Function FormatStandardDateTime(Value As Date) As String
        Return FormatStandardDateTime(Value.ToString())
    End Function

    ''' <summary>
    ''' Returns a quoted SQL literal in yyyyMMdd HH:mm:ss form. Unparsable input yields the unquoted
    ''' keyword NULL, so the result can be spliced directly into a statement.
    ''' </summary>
    Public Function FormatStandardDateTime(Value As String) As String
        Try

            Return $"'{Format(CDate(Value), "yyyyMMdd HH:mm:ss")}'"
        Catch
            Return "NULL"
        End Try
    End Function

    ''' <summary>
    ''' Date-only variant with the same quoting, and the same NULL result on unparsable input.
    ''' </summary>
    Public Function FormatStandardDate(Value As String) As String
        Try

            Return $"'{Format(CDate(Value), "yyyyMMdd")}'"
        Catch
            Return "NULL"
        End Try
    End Function

    ''' <summary>
    ''' Keeps letters as well as digits: the text is uppercased, then anything outside A–Z and 0–9
    ''' is removed. "12.345-ab" gives "12345AB", and accented letters are dropped.
    ''' </summary>
    Public Function ObterSomenteNumeros(Value As String) As String
        Return Text.RegularExpressions.Regex.Replace(Value.Trim().ToUpper(), "[^A-Z0-9]", "")
    End Function

    ''' <summary>
    ''' Concatenates the configuration columns of the row whose NR_CNPJCPF matches, hashes that
    ''' string with Cryptografia.clsCryptHash, and returns the hash. Returns Nothing when no row is
    ''' found or any error occurs. A Nothing argument searches for an empty string. Quotes are
    ''' doubled before the value is placed in the literal.
    ''' </summary>
    Public Function VerificarCheckSum(cnpjCriptografado As String) As String
        Try
            Dim lDados As Object

            lDados = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(
                $"SELECT CONCAT(NR_CNPJCPF," &
                $"NR_EMPRESAS_LIBERADAS," &
                $"NR_ACESSOS_LIBERADOS," &
                $"NR_COMPUTADOR," &
                $"NR_CODIGO_REGISTRO," &
                $"DS_DATABASE," &
                $"DS_REVENDA," &
                $"X_PDV," &
                $"X_FATURAMENTO," &
                $"X_FINANCEIRO," &
                $"X_CRM," &
                $"X_ESTOQUE," &
                $"X_COMPRAS," &
                $"X_NFE," &
                $"X_CTE," &
                $"X_AGRICOLA," &
                $"X_EXPORTAR," &
                $"X_WEBSERVICE_PERSONALIZACAO," &
                $"X_NFSE," &
                $"X_SPED," &
                $"X_PEDIDO_WEB," &
                $"ISNULL(DS_FILIAL_NAO_UTILIZA_PDV, 'NULL')," &
                $"X_ARMAZENA_XML," &
                $"CD_ID_MIVORIO," &
                $"CD_TIPO_EMPRESA," &
                $"CD_REVENDA_MIVORIO," &
                $"X_DDA," &
                $"X_PDV_STANDALONE," &
                $"NR_QUANTIDADE_CAIXAS) AS RETORNO" &
                $" FROM DBO.TBL_CONFIGURACOES_PERSONALIZACAO WHERE NR_CNPJCPF='{If(cnpjCriptografado, "").Replace("'", "''")}'")

            ' lDados is late-bound, so RETORNO is resolved at run time from the column alias in
            ' the query.
            Return If(lDados IsNot Nothing, New Cryptografia().clsCryptHash(lDados.RETORNO), Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Reads DS_ASSINATURA for the current Codigo_Empresa/Codigo_Filial. When the signature is
    ''' empty or missing it warns the user and returns an empty string. Errors are logged and also
    ''' produce an empty string.
    ''' </summary>
    Public Function CarregaAssinatura() As String
        Dim Assinatura$ = String.Empty

        Try
            Dim Sql As String = String.Empty
            Dim oDr_Asx As New ADODB.Recordset

            With oDr_Asx
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes ADO report a real RecordCount, so the > 0 test below
                ' works.
                .CursorLocation = CursorLocationEnum.adUseClient
                ' State 1 is adStateOpen. An already open recordset is closed before being reused.
                If .State = 1 Then .Close()

                Sql = "SELECT * " &
                      "FROM TBL_SAT_ASSINATURA " &
                      "WHERE CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "frm_Principal", oDr_Asx,
                                           Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    ' Only the first matching row's signature is used.
                    Assinatura = .Fields("DS_ASSINATURA").Value
                End If
                If Assinatura = "" Then _
                    MsgBox("Assinatura Digital não encontrada." & vbCrLf &
                           "Verifique Ativação / Associação Assinatura.", vbExclamation,
                           My.Application.Info.Title)
            End With
        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", "", Nothing)
        End Try
        Return Assinatura
    End Function

#End Region

    ''' <summary>
    ''' Has montarXmlRepostaFiscalPos write the request and waits 1.5 s for the reply. It then scans
    ''' responses newest-first by creation time. The first file with a non-empty retorno element is
    ''' stored in NR_RESPOSTA_FISCAL_MFE for the row whose CD_ID is idFila, and that file is
    ''' deleted. Files without that element stay on disk.
    ''' </summary>
    Public Sub gerarXmlRespostaFiscal(cdCupom As Integer, chaveAcesso As String, idFila As String)
        montarXmlRepostaFiscalPos(cdCupom, chaveAcesso, idFila)
        Thread.Sleep(1500)

        Dim info As New DirectoryInfo("C:\Integrador\Output\")
        Dim files = info.GetFileSystemInfos("*.xml").OrderByDescending(Function(x) x.CreationTime)
        For Each file In files
            Dim x = New XmlTextReader(file.FullName)
            ' Leaves the resolver unset so DTDs or entities referenced by a response file are not
            ' fetched.
            x.XmlResolver = Nothing
            Dim retorno As String = ""
            Do While x.Read()
                If x.Name = "retorno" Then
                    retorno = x.ReadElementString("retorno")
                    Exit Do
                End If
            Loop
            x.Close()
            If retorno <> "" Then
                Dim cmdResposta As New ADODB.Command
                cmdResposta.ActiveConnection = ConexaoBd.CnBanco
                cmdResposta.CommandType = CommandTypeEnum.adCmdText
                cmdResposta.CommandText = "UPDATE TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS SET NR_RESPOSTA_FISCAL_MFE = ? WHERE CD_ID = ?"
                ' ADO rejects a zero parameter size, so an empty value is sent with size 1.
                cmdResposta.Parameters.Append(cmdResposta.CreateParameter("resposta", DataTypeEnum.adVarWChar,
                    ParameterDirectionEnum.adParamInput, Math.Max(retorno.Length, 1), retorno))
                cmdResposta.Parameters.Append(cmdResposta.CreateParameter("idFila", DataTypeEnum.adVarWChar,
                    ParameterDirectionEnum.adParamInput, Math.Max(If(idFila, "").Length, 1), idFila))
                cmdResposta.Execute()
                ' The reader was already closed after parsing. Closing again has no effect, and
                ' the file must not be held open when Delete runs.
                x.Close()
                file.Delete()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Return codes: 0 means no response file or IdFila "0", 1 means accepted, 2 means the paid
    ''' value is below vlMfe, and 4 means it is above vlMfe. Every path inside the loop returns, so
    ''' only the newest file is read, and it is deleted before the outcome is decided. On 1, the
    ''' card data is queued in listaDadosEnvioPos.
    ''' </summary>
    Public Function gerarXmlVerificaStatusValidador(cdCupom As Integer, fila As String, ByRef idFilaRetorno As String,
                                                vlMfe As Decimal) As Integer
        montarXmlVerificarStatusValidador(cdCupom, fila)
        Thread.Sleep(1500)

        ' Fields missing from the response keep their defaults. A missing ValorPagamento leaves 0,
        ' which gives code 2 whenever vlMfe is positive.
        Dim dados As New ListaDadosPOS
        Dim vlPagamento As Decimal
        Dim info As New DirectoryInfo("C:\Integrador\Output\")
        Dim files = info.GetFileSystemInfos("*.xml").OrderByDescending(Function(x) x.CreationTime)
        For Each file In files
            Dim x = New XmlTextReader(file.FullName)
            x.XmlResolver = Nothing
            Do While x.Read()
                If x.Name = "IdFila" Then
                    ' idFilaRetorno is ByRef. If the response lacks IdFila, the caller's original
                    ' value is the one compared with "0" and stored.
                    idFilaRetorno = x.ReadElementString("IdFila")
                End If
                If x.Name = "CodigoAutorizacao" Then
                    dados.autorizacaoPOS = x.ReadElementString("CodigoAutorizacao")
                End If
                If x.Name = "InstituicaoFinanceira" Then
                    dados.instituicao = x.ReadElementString("InstituicaoFinanceira")
                End If
                If x.Name = "Tipo" Then
                    dados.descricaoBandeira = x.ReadElementString("Tipo")
                End If
                If x.Name = "UltimosQuatroDigitos" Then
                    dados.ultimosDigitos = x.ReadElementString("UltimosQuatroDigitos")
                End If
                If x.Name = "Bin" Then
                    dados.bin = x.ReadElementString("Bin")
                End If
                If x.Name = "DataExpiracao" Then
                    dados.dataExpiracao = x.ReadElementString("DataExpiracao")
                End If
                If x.Name = "DonoCartao" Then
                    dados.donoCartao = x.ReadElementString("DonoCartao")
                End If
                If x.Name = "CodigoPagamento" Then
                    dados.cdPagamento = x.ReadElementString("CodigoPagamento")
                End If
                If x.Name = "Parcelas" Then
                    ' CInt and Convert.ToDecimal parse with the current culture and are not
                    ' guarded, so malformed numbers throw to the caller.
                    dados.parcelas = CInt(x.ReadElementString("Parcelas"))
                End If
                If x.Name = "ValorPagamento" Then
                    vlPagamento = Convert.ToDecimal(x.ReadElementString("ValorPagamento"))
                End If
            Loop
            x.Close()
            file.Delete()
            If idFilaRetorno = "0" Then
                Return 0
            End If
            If vlPagamento < vlMfe Then
                Return 2 'Valor menor que o do MFE
            End If
            If vlPagamento > vlMfe Then
                Return 4 'Valor maior que o do MFE
            End If
            ' fila is the id the request was built from, and it is recorded as the payment id next
            ' to the integrator's queue id.
            dados.idPagamento = fila
            dados.idFila = idFilaRetorno
            listaDadosEnvioPos.Add(dados)
            Return 1
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Builds the payment request and waits 2.5 s. It then scans responses newest-first by last
    ''' write time, not creation time as the other readers do. It returns the first IdPagamento
    ''' found and deletes only that file. Returns "" when no file contains one.
    ''' </summary>
    Public Function gerarXmlEnvioVFP(cdCupom As Integer, multiplosPagamentos As Boolean, tef As Boolean, vlPagamento As Double,
                                     sessao As Integer) As String
        montarXmlPagamentoVFP(cdCupom, vlPagamento, multiplosPagamentos, serialPosMfe, tef, sessao)
        Thread.Sleep(2500)


        Dim idPagamento As String = ""
        Dim info As New DirectoryInfo("C:\Integrador\Output\")
        Dim files = info.GetFileSystemInfos("*.xml").OrderByDescending(Function(x) x.LastWriteTime)
        For Each file In files
            Dim x = New XmlTextReader(file.FullName)
            x.XmlResolver = Nothing
            Do While x.Read()
                If x.Name = "IdPagamento" Then
                    idPagamento = x.ReadElementString("IdPagamento")
                    ' The reader must release the file before it can be deleted. The later Close
                    ' on an already closed reader does nothing.
                    x.Close()
                    file.Delete()
                    Exit Do
                End If
            Loop
            x.Close()
            If idPagamento <> "" Then Exit For
        Next
        Return idPagamento
    End Function

    ''' <summary>
    ''' vlPagamentoMFE is set before the request is built so the builder can use it. idPagamento is
    ''' ByRef: it is overwritten by the first newest-first file containing IdPagamento, and
    ''' otherwise keeps the value passed in.
    ''' </summary>
    Public Sub gerarXmlVerificarPagamento(cdCupom As Integer, ByRef dado As ListaDadosCartaoTEF, ByRef idPagamento As String,
                                          vlPagamento As Decimal)
        dado.vlPagamentoMFE = vlPagamento
        montarXmlVerificarPagamento(cdCupom, dado, idPagamento)
        Thread.Sleep(1500)


        Dim info As New DirectoryInfo("C:\Integrador\Output\")
        Dim files = info.GetFileSystemInfos("*.xml").OrderByDescending(Function(x) x.CreationTime)
        For Each file In files
            Dim x = New XmlTextReader(file.FullName)
            x.XmlResolver = Nothing
            Do While x.Read()
                If x.Name = "IdPagamento" Then
                    idPagamento = x.ReadElementString("IdPagamento")
                    x.Close()
                    file.Delete()
                    ' Exit For leaves both the Do and the For Each, skipping the Close below. That
                    ' is why the reader is closed before Delete.
                    Exit For
                End If
            Loop
            x.Close()
        Next
    End Sub


End Module
