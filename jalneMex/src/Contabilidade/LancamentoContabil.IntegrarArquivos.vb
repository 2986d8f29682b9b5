' Loads accounting entries from a caller-supplied SQL query and exports chosen subsets of such
' entries to integration files. The load method runs the query on the shared connection CnBanco
' and maps each row into a new LancamentoContabil. Each shared IntegrarArquivos method keeps only
' the entries with given Cd_Origem codes and converts them through ObterLancamentosContabeisQE
' into IntegracaoCtb records. It then passes those records, with its own stored procedure name,
' the folder, the file name and the cost-center flag, to GerarLancamentosIntegracaoContabil.
' Failures are reported through Trata_Erros rather than thrown, so callers only get a result list
' or nothing.
Imports ADODB
Imports nMivorio.IntegracaoContabil
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports TalneTix
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports Mivorio.Empresaria.DBO
Imports nMivorio.IntegracaoContabil.Contabilidade

Namespace Contabilidade
    Partial Public Class LancamentoContabil
        Inherits LancamentoCtbQE

#Region "CARREGAR"
        ''' <summary>
        ''' Runs _SqlPesq and maps every returned row into a LancamentoContabil, stamping each one
        ''' with _Formulario and the query text. The query must return every column read below,
        ''' because a missing column throws. That error is reported through Trata_Erros, and the
        ''' rows mapped before it are still returned. With no rows the result is an empty list,
        ''' never Nothing.
        ''' </summary>
        Public Function CarregarOutrosLancamentos(_SqlPesq As String, _Formulario As String) As List(Of LancamentoContabil)
            ' The recordset lives only for this call and is closed on both the success path and
            ' the error path.
            Dim Rst As New ADODB.Recordset
            ' One instance is filled per row and replaced right after it is added, so each list
            ' element is a separate object. Without the New below, every element would be the same
            ' object holding the last row.
            Dim Registro As New LancamentoContabil
            Dim Lista As New List(Of LancamentoContabil)

            Try
                With Rst
                    ' State 1 is the ADO open state. A freshly created recordset is closed, so
                    ' this only guards against reuse.
                    If .State = 1 Then .Close()
                    .ActiveConnection = CnBanco
                    ' With a client-side cursor, ADO reports a real RecordCount. A server cursor
                    ' can report -1, which would skip the loop below entirely.
                    .CursorLocation = CursorLocationEnum.adUseClientBatch
                    .Open(_SqlPesq, CursorType:=CursorTypeEnum.adOpenDynamic, LockType:=LockTypeEnum.adLockPessimistic)

                    ' An empty result skips the loop and leaves Lista empty.
                    If .RecordCount > 0 Then
                        While Not .EOF
                            Registro.Formulario = _Formulario
                            Registro.SqlPesq = _SqlPesq

                            ' Each column maps DBNull to Nothing. If the target property is a
                            ' value type, Nothing turns into that type's default, such as 0.
                            Registro.Cd_Id = If(IsDBNull(.Fields("CD_ID").Value), Nothing, .Fields("CD_ID").Value)
                            Registro.Cd_Lancamento = If(IsDBNull(.Fields("CD_LANCAMENTO").Value), Nothing, .Fields("CD_LANCAMENTO").Value)
                            Registro.Cd_Origem = If(IsDBNull(.Fields("CD_ORIGEM").Value), Nothing, .Fields("CD_ORIGEM").Value)
                            Registro.Cd_Item_Parcela = If(IsDBNull(.Fields("CD_ITEM_PARCELA").Value), Nothing, .Fields("CD_ITEM_PARCELA").Value)
                            Registro.Cd_Empresa = If(IsDBNull(.Fields("CD_EMPRESA").Value), Nothing, .Fields("CD_EMPRESA").Value)
                            Registro.Cd_Filial = If(IsDBNull(.Fields("CD_FILIAL").Value), Nothing, .Fields("CD_FILIAL").Value)
                            Registro.Cd_Conta_Credito = If(IsDBNull(.Fields("CD_CONTA_CREDITO").Value), Nothing, .Fields("CD_CONTA_CREDITO").Value)
                            Registro.Cd_Conta_Debito = If(IsDBNull(.Fields("CD_CONTA_DEBITO").Value), Nothing, .Fields("CD_CONTA_DEBITO").Value)
                            Registro.Cd_Historico = If(IsDBNull(.Fields("CD_HISTORICO").Value), Nothing, .Fields("CD_HISTORICO").Value)
                            Registro.Cd_Historico_Vinculado = If(IsDBNull(.Fields("CD_HISTORICO_VINCULADO").Value), Nothing, .Fields("CD_HISTORICO_VINCULADO").Value)

                            ' Same null test as the other columns, written with the condition
                            ' inverted.
                            Registro.Dt_Lancamento = If(Not IsDBNull(.Fields("DT_LANCAMENTO").Value), .Fields("DT_LANCAMENTO").Value, Nothing)
                            Registro.Vl_Lancamento = If(IsDBNull(.Fields("VL_LANCAMENTO").Value), Nothing, .Fields("VL_LANCAMENTO").Value)
                            Registro.Nr_Documento = If(IsDBNull(.Fields("NR_DOCUMENTO").Value), Nothing, .Fields("NR_DOCUMENTO").Value)
                            ' The X_ flags pass through Convert.ToBoolean, so a numeric 0/1 column
                            ' or a "True"/"False" string becomes a Boolean. A null leaves Nothing,
                            ' which reads as False in a Boolean property.
                            Registro.X_Complemento = If(IsDBNull(.Fields("X_COMPLEMENTO").Value), Nothing, Convert.ToBoolean(.Fields("X_COMPLEMENTO").Value))
                            Registro.X_Documento = If(IsDBNull(.Fields("X_DOCUMENTO").Value), Nothing, Convert.ToBoolean(.Fields("X_DOCUMENTO").Value))
                            Registro.X_Entidade = If(IsDBNull(.Fields("X_ENTIDADE").Value), Nothing, Convert.ToBoolean(.Fields("X_ENTIDADE").Value))
                            Registro.X_Parcela = If(IsDBNull(.Fields("X_PARCELA").Value), Nothing, Convert.ToBoolean(.Fields("X_PARCELA").Value))
                            Registro.X_Cheque = If(IsDBNull(.Fields("X_CHEQUE").Value), Nothing, Convert.ToBoolean(.Fields("X_CHEQUE").Value))
                            Registro.X_Ativo = If(IsDBNull(.Fields("X_ATIVO").Value), Nothing, Convert.ToBoolean(.Fields("X_ATIVO").Value))
                            Registro.Ds_Referente = If(IsDBNull(.Fields("DS_REFERENTE").Value), Nothing, .Fields("DS_REFERENTE").Value)

                            Registro.Cd_Empresa_Mivorio = If(IsDBNull(.Fields("CD_EMPRESA_MIVORIO").Value), Nothing, .Fields("CD_EMPRESA_MIVORIO").Value)

                            Registro.Nr_Cheque = If(IsDBNull(.Fields("NR_CHEQUE").Value), Nothing, .Fields("NR_CHEQUE").Value)
                            ' Unlike the other columns, Nr_Parcela, Cd_Entidade and Nr_Parcelas
                            ' default to 1 instead of Nothing. For example, a row with null
                            ' NR_PARCELA and NR_PARCELAS is read as installment 1 of 1.
                            Registro.Nr_Parcela = If(IsDBNull(.Fields("NR_PARCELA").Value), 1, .Fields("NR_PARCELA").Value)
                            Registro.Cd_Entidade = If(IsDBNull(.Fields("CD_ENTIDADE").Value), 1, .Fields("CD_ENTIDADE").Value)
                            Registro.Ds_Entidade = If(IsDBNull(.Fields("DS_ENTIDADE").Value), Nothing, .Fields("DS_ENTIDADE").Value)

                            Registro.Nr_Parcelas = If(IsDBNull(.Fields("NR_PARCELAS").Value), 1, .Fields("NR_PARCELAS").Value)
                            Registro.Cd_Filial_Mivorio = If(IsDBNull(.Fields("CD_FILIAL_MIVORIO").Value), Nothing, .Fields("CD_FILIAL_MIVORIO").Value)
                            Registro.X_Referente = If(IsDBNull(.Fields("X_REFERENTE").Value), Nothing, Convert.ToBoolean(.Fields("X_REFERENTE").Value))

                            ' The filled object is stored before a fresh one replaces it on the
                            ' next line.
                            Lista.Add(Registro)
                            Registro = New LancamentoContabil
                            ' Advancing is what ends the loop at EOF; without it the same row
                            ' would be added forever.
                            .MoveNext()

                        End While
                    End If
                End With
                ' Closed once every row has been read, before the list is returned.
                If Rst.State = 1 Then Rst.Close()
            Catch ex As Exception
                ' The first StackTrace is overwritten at once. The second one is built from the
                ' exception, with file information, so frame 0 is the frame where it was thrown.
                ' If no debug symbols are available, GetFileLineNumber gives 0.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                ' The report joins the message, this method's name and the throwing line, and
                ' passes the class name as a second argument.
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
                ' A failure may leave the recordset open, so it is closed and released here.
                ' Execution then falls through to return whatever was mapped so far.
                If Rst.State = 1 Then Rst.Close()
                Rst = Nothing
            End Try

            Return Lista
        End Function
#End Region

#Region "INTEGRAÇÃO CONTÁBIL"
        ''' <summary>
        ''' Exports only the entries whose Cd_Origem is 4, using the procedure named below. Entries
        ''' of any other origin are ignored, so the same mixed list can be passed to each
        ''' IntegrarArquivos method in turn. An empty filtered list still goes through both calls.
        ''' </summary>
        Public Shared Sub IntegrarArquivosTransferenciaEntreContasCorrentes(Lancamentos As List(Of LancamentoContabil), _
                                                                             CaminhoPasta As String, _
                                                                             NomeArquivo As String, _
                                                                             DesdobrarCentroDeCustos As Boolean)

            ' Apart from the origin filter, this name is the only value that differs between the
            ' seven export methods.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS_CENTRO_CUSTOS"

            ' The filter runs outside the Try. If Lancamentos is Nothing, the exception reaches
            ' the caller instead of Trata_Erros. The filtered list is a new list, so the caller's
            ' list is left untouched.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(4) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            ' This empty list is only a placeholder; it is replaced by the converted result.
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Conversion to IntegracaoCtb must happen first, because the file generator takes
                ' IntegracaoCtb records, not LancamentoContabil.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                ' DesdobrarCentroDeCustos is forwarded unchanged. The final argument is True in
                ' every export method of this class.
                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Errors from the conversion or the file generation are swallowed after reporting,
                ' so the caller cannot tell a failed export from a finished one.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow as the other exports, restricted to entries with Cd_Origem 2 and this method's
        ''' procedure.
        ''' </summary>
        Public Shared Sub IntegrarArquivosSaidasLancamentosDiarios(Lancamentos As List(Of LancamentoContabil), _
                                                                   CaminhoPasta As String, _
                                                                   NomeArquivo As String, _
                                                                   DesdobrarCentroDeCustos As Boolean)

            ' Procedure name handed to GerarLancamentosIntegracaoContabil for the origin 2
            ' entries.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS_CENTRO_CUSTOS"

            ' Only Cd_Origem 2 is kept; a Nothing list throws here, before the Try.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(2) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Converts just the filtered entries.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                ' Writes the file under CaminhoPasta and NomeArquivo with this procedure; the
                ' cost-center flag passes through unchanged.
                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Reported the same way as in the other methods, with this method's name and the
                ' throwing line.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow, restricted to entries with Cd_Origem 8.
        ''' </summary>
        Public Shared Sub IntegrarArquivosSaidasViaContasAPagar(Lancamentos As List(Of LancamentoContabil), _
                                                            CaminhoPasta As String, _
                                                            NomeArquivo As String, _
                                                            DesdobrarCentroDeCustos As Boolean)

            ' Procedure used for the origin 8 entries.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_CENTRO_CUSTOS"

            ' Only Cd_Origem 8 is kept; the caller's list is not changed.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(8) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Converts the filtered entries before file generation.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Failures are reported, not rethrown.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub


        ''' <summary>
        ''' Same flow, restricted to entries with Cd_Origem 5.
        ''' </summary>
        Public Shared Sub IntegrarArquivosSaidasViaContasAPagarBaixas(Lancamentos As List(Of LancamentoContabil), _
                                                           CaminhoPasta As String, _
                                                           NomeArquivo As String, _
                                                           DesdobrarCentroDeCustos As Boolean)

            ' Procedure used for the origin 5 entries.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_CENTRO_CUSTOS"

            ' Only Cd_Origem 5 is kept.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(5) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Converts the filtered entries before they are written.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Failures are reported with this method's name and are not rethrown.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow, restricted to entries with Cd_Origem 7.
        ''' </summary>
        Public Shared Sub IntegrarArquivosEntradasViaContasAReceber(Lancamentos As List(Of LancamentoContabil), _
                                                                    CaminhoPasta As String, _
                                                                    NomeArquivo As String, _
                                                                    DesdobrarCentroDeCustos As Boolean)

            ' Procedure used for the origin 7 entries.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_CENTRO_CUSTOS"

            ' Only Cd_Origem 7 is kept.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(7) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Converts the filtered entries before they are written.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Failures are reported, not rethrown.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' The only export that accepts two origin codes, 6 and 9. Both go to a single file
        ''' generated with one procedure.
        ''' </summary>
        Public Shared Sub IntegrarArquivosEntradasViaContasAReceberBaixas(Lancamentos As List(Of LancamentoContabil), _
                                                            CaminhoPasta As String, _
                                                            NomeArquivo As String, _
                                                            DesdobrarCentroDeCustos As Boolean)

            ' One procedure serves both origins 6 and 9.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_CENTRO_CUSTOS"

            ' An entry matching either code is kept, in the order of the input list. For example,
            ' origins 6, 2, 9 produce a two-entry list of the 6 and the 9. Using Or instead of
            ' OrElse is harmless here, since both sides are plain comparisons.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(6) Or _
                                                                                                             lcto.Cd_Origem = Convert.ToInt32(9) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Entries of both origins are converted together in one call.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Failures are reported, not rethrown.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Same flow, restricted to entries with Cd_Origem 3.
        ''' </summary>
        Public Shared Sub IntegrarArquivosEntradasLancamentosDiarios(Lancamentos As List(Of LancamentoContabil), _
                                                                   CaminhoPasta As String, _
                                                                   NomeArquivo As String, _
                                                                   DesdobrarCentroDeCustos As Boolean)

            ' Procedure used for the origin 3 entries.
            Dim vStoredProcedure As String = "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS_CENTRO_CUSTOS"

            ' Only Cd_Origem 3 is kept.
            Dim _LancamentosAconsiderar As List(Of LancamentoContabil) = New List(Of LancamentoContabil)((From lcto In Lancamentos
                                                                                                             Where lcto.Cd_Origem = Convert.ToInt32(3) _
                                                                                                             Select lcto).ToList())

            Dim _LancamentoCtb As New LctoCtbQE
            Dim _LancamentosContabeis As New List(Of IntegracaoCtb)

            Try

                ' Converts the filtered entries before they are written.
                _LancamentosContabeis = ObterLancamentosContabeisQE(_LancamentosAconsiderar)

                ' Writes the file with this procedure and the forwarded cost-center flag.
                GerarLancamentosIntegracaoContabil(_LancamentosContabeis, _
                                                    CaminhoPasta, _
                                                    NomeArquivo, _
                                                    vStoredProcedure, _
                                                    DesdobrarCentroDeCustos, _
                                                    True)

            Catch ex As Exception
                ' Failures are reported with this method's name and are not rethrown.
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                                    "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString(),
                                    GetType(LancamentoContabil).Name)
            End Try
        End Sub

#End Region


    End Class
End Namespace
