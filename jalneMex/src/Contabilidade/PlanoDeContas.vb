' Reads account rows for one company from the SEL_CONTABIL_PLANO_CONTAS view through the shared
' ADO connection in Variaveis.CnBanco and maps each row into a PlanoDeContas object.
' CarregarTodosPlanos runs the query and does the mapping. CarregarPlano narrows that result to
' one account, and ObterConta turns that account into a code string. ValidarDados checks the
' inputs at each entry point and passes its failure text back through a ByRef message. Argument
' errors go back to the caller as ArgumentException, while other errors are passed to Trata_Erros
' and the method returns a default result.
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports System.Linq
Imports System.Reflection
Imports ADODB

Namespace Contabilidade
    Public Class PlanoDeContas
        Inherits PlanoDeContasQE

        ''' <summary>
        ''' Each PlanoDeContas captures a stack trace with file information when it is constructed,
        ''' and that includes every row object built in CarregarTodosPlanos.
        ''' </summary>
        Private st As New StackTrace(True)

        ''' <summary>
        ''' Returns the loaded row whose Cd_Conta equals CdConta, or Nothing if no row matches. A
        ''' company with no rows raises ArgumentException to the caller. Any other failure is logged
        ''' and returns the empty PlanoDeContas created at the start.
        ''' </summary>
        Public Shared Function CarregarPlano(ByVal CdEmpresa As Integer, ByVal CdConta As Integer) As PlanoDeContas
            Dim RETORNO As New List(Of PlanoDeContas)
            Dim PlanoconTA As New PlanoDeContas
            Dim Mensagem As String = String.Empty

            Try

                If Not ValidarDados(Mensagem, CdEmpresa) Then Throw New ArgumentException(Mensagem, "Código da Empresa")

                ' A positive CdConta filters the query to that account. Zero or a negative value
                ' loads the whole company, and the lookup below then matches only a row whose
                ' Cd_Conta equals the value passed.
                RETORNO = CarregarTodosPlanos(CdEmpresa, If(CdConta > 0, CdConta, 0))

                If Not IsNothing(RETORNO) AndAlso RETORNO.Count = 0 Then
                    Throw New ArgumentException("Não Existe Plano de Contas Cadastrado para a Empresa " & CdEmpresa & ".")
                Else
                    PlanoconTA = RETORNO.FirstOrDefault(Function(p) p.Cd_Conta = CdConta)
                End If

            Catch exArg As ArgumentException
                ' Only the message is carried over, so the parameter name given at the throw site
                ' is lost.
                Throw New ArgumentException(exArg.Message)
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                ' Frame 0 of a trace built from the exception is where it was thrown, and
                ' GetFileLineNumber gives 0 when no debug symbols exist.
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(PlanoDeContas).Name)

            End Try

            Return PlanoconTA

        End Function

        ''' <summary>
        ''' Returns one PlanoDeContas per row in query order, and an empty list when there are no
        ''' rows. An invalid company or a non-numeric CdConta raises ArgumentException. Other
        ''' failures are logged and yield Nothing, so callers must handle both an empty list and
        ''' Nothing.
        ''' </summary>
        Public Shared Function CarregarTodosPlanos(ByVal CdEmpresa As Integer, Optional ByVal CdConta As Object = Nothing) As List(Of PlanoDeContas)
            Dim rs As New Recordset
            Dim STR_SQL As String = String.Empty
            Dim STR_INTERNO As String = String.Empty
            Dim Mensagem As String = String.Empty
            Dim RETORNO As New List(Of PlanoDeContas)
            Dim Planocontada As New PlanoDeContas
            Try

                If Not ValidarDados(Mensagem, CdEmpresa) Then Throw New ArgumentException(Mensagem, "Código da Empresa")

                If Not ValidarDados(Mensagem, CdEmpresa, CdConta) Then Throw New ArgumentException(Mensagem, "Código da Conta")

                ' CdConta is an Object, so this comparison is late-bound. Nothing compares as 0
                ' and leaves the query unfiltered.
                If CdConta > 0 Then
                    STR_INTERNO = " AND CD_CONTA = " & CdConta
                Else
                    STR_INTERNO = String.Empty
                End If

                With rs
                    If .State = 1 Then .Close()
                    .ActiveConnection = Variaveis.CnBanco
                    ' A client-side cursor fetches the rows locally, which lets RecordCount report
                    ' the real count.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' For example, CdEmpresa 5 and CdConta 120 give "SELECT * FROM
                    ' SEL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = 5 AND CD_CONTA = 120". Without
                    ' an account, concatenating Nothing adds nothing to the text.
                    STR_SQL = "SELECT * FROM SEL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = " & CdEmpresa & If(Not String.IsNullOrEmpty(STR_INTERNO), STR_INTERNO, Nothing)
                    .Open(STR_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    If .RecordCount > 0 Then

                        Do Until .EOF
                            ' A DBNull field falls back to a default: zero for codes and levels,
                            ' empty text or Nothing for strings, True for X_TIPO and X_ATIVO, and
                            ' the result of Busca_DataHora_Servidor for both dates. Most text
                            ' columns are TrimEnd-ed.
                            Planocontada.Cd_Conta = If(Not IsDBNull(.Fields("CD_CONTA").Value), .Fields("CD_CONTA").Value, 0)
                            Planocontada.Cd_Empresa = If(Not IsDBNull(.Fields("CD_EMPRESA").Value), .Fields("CD_EMPRESA").Value, 0)
                            Planocontada.Cd_Usuario = If(Not IsDBNull(.Fields("CD_USUARIO").Value), .Fields("CD_USUARIO").Value, 0)
                            Planocontada.Cd_Usuarioat = If(Not IsDBNull(.Fields("CD_USUARIOAT").Value), .Fields("CD_USUARIOAT").Value, 0)
                            Planocontada.Ds_Conta = If(Not IsDBNull(.Fields("DS_CONTA").Value), .Fields("DS_CONTA").Value.ToString.TrimEnd, "")
                            Planocontada.Ds_Classificacao = If(Not IsDBNull(.Fields("DS_CLASSIFICACAO").Value), .Fields("DS_CLASSIFICACAO").Value.ToString.TrimEnd, "")
                            Planocontada.Ds_Abreviacao = If(Not IsDBNull(.Fields("DS_ABREVIACAO").Value), .Fields("DS_ABREVIACAO").Value.ToString.TrimEnd, Nothing)
                            Planocontada.Dt_Cadastro = If(Not IsDBNull(.Fields("DT_CADASTRO").Value), .Fields("DT_CADASTRO").Value, Busca_DataHora_Servidor(4))
                            Planocontada.Dt_Atualizacao = If(Not IsDBNull(.Fields("DT_ATUALIZACAO").Value), .Fields("DT_ATUALIZACAO").Value, Busca_DataHora_Servidor(4))
                            Planocontada.Nr_Nivel = If(Not IsDBNull(.Fields("NR_NIVEL").Value), .Fields("NR_NIVEL").Value, 0)
                            Planocontada.Nr_CpfCnpj = If(Not IsDBNull(.Fields("NR_CPFCNPJ").Value), .Fields("NR_CPFCNPJ").Value.ToString.TrimEnd, Nothing)
                            Planocontada.Nr_Natureza = If(Not IsDBNull(.Fields("NR_NATUREZA").Value), .Fields("NR_NATUREZA").Value, "")
                            Planocontada.X_Tipo = If(Not IsDBNull(.Fields("X_TIPO").Value), .Fields("X_TIPO").Value, True)
                            Planocontada.X_Ativo = If(Not IsDBNull(.Fields("X_ATIVO").Value), .Fields("X_ATIVO").Value, True)
                            Planocontada.X_Atributo = If(Not IsDBNull(.Fields("X_ATRIBUTO").Value), .Fields("X_ATRIBUTO").Value, 0)
                            Planocontada.Cd_Entidade = If(Not IsDBNull(.Fields("CD_ENTIDADE").Value), .Fields("CD_ENTIDADE").Value, Nothing)
                            Planocontada.Ds_Login = If(Not IsDBNull(.Fields("DS_LOGIN").Value), .Fields("DS_LOGIN").Value.ToString.TrimEnd, String.Empty)
                            Planocontada.Ds_LoginAt = If(Not IsDBNull(.Fields("DS_LOGINAT").Value), .Fields("DS_LOGINAT").Value.ToString.TrimEnd, String.Empty)
                            Planocontada.Ds_Empresa = If(Not IsDBNull(.Fields("DS_EMPRESA").Value), .Fields("DS_EMPRESA").Value.ToString.TrimEnd, String.Empty)
                            Planocontada.X_Tipo_Conta = If(Not IsDBNull(.Fields("X_TIPO_CONTA").Value), .Fields("X_TIPO_CONTA").Value.ToString.TrimEnd, String.Empty)
                            Planocontada.Ds_Tipo = If(Not IsDBNull(.Fields("DS_TIPO").Value), .Fields("DS_TIPO").Value.ToString.TrimEnd, String.Empty)
                            Planocontada.Ds_Ativo_Extenso = If(Not IsDBNull(.Fields("DS_ATIVO_EXTENSO").Value), .Fields("DS_ATIVO_EXTENSO").Value, String.Empty)
                            ' The CD_CONTA_VINCULADA column fills dsContaVinculada and defaults to
                            ' an empty string. ObterConta uses it ahead of Cd_Conta.
                            Planocontada.dsContaVinculada = If(Not IsDBNull(.Fields("CD_CONTA_VINCULADA").Value), .Fields("CD_CONTA_VINCULADA").Value, String.Empty)
                            RETORNO.Add(Planocontada)
                            ' A fresh instance after each Add keeps the list entries separate. If
                            ' one object were reused, every entry would hold the last row's
                            ' values.
                            Planocontada = New PlanoDeContas
                            .MoveNext()
                        Loop
                    End If
                End With

            Catch exArg As ArgumentException
                Throw New ArgumentException(exArg.Message)
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(PlanoDeContas).Name)
                RETORNO = Nothing
            Finally
                ' State 1 is adStateOpen. This close runs on success, on rethrown argument errors
                ' and after logging.
                If rs.State = 1 Then rs.Close()
            End Try

            Return RETORNO

        End Function

        ''' <summary>
        ''' Picks the trimmed Nr_CpfCnpj if it is not blank, otherwise dsContaVinculada if it is not
        ''' blank, otherwise Cd_Conta. For example, an empty Nr_CpfCnpj with dsContaVinculada "3010"
        ''' gives "3010", and with both blank and Cd_Conta 45 the result is "45". The method returns
        ''' Nothing when no account matches or on error.
        ''' </summary>
        Public Shared Function ObterConta(ByVal CdEmpresa As Integer, ByVal CdConta As Integer) As String
            Dim objCarregarPlano As New PlanoDeContas
            Dim Mensagem As String = String.Empty
            Dim Msgret As Object = Nothing
            Try

                ' Loading happens before the checks below. An ArgumentException from
                ' CarregarPlano, including the no-rows case, goes straight to the catch.
                objCarregarPlano = CarregarPlano(CdEmpresa, CdConta)

                If Not ValidarDados(Mensagem, CdEmpresa) Then Throw New ArgumentException(Mensagem, "Código da Empresa")

                If Not ValidarDados(Mensagem, CdEmpresa, CdConta) Then Throw New ArgumentException(Mensagem, "Código da Conta")

                If IsNothing(objCarregarPlano) Then Return Msgret

                If Not String.IsNullOrEmpty(objCarregarPlano.Nr_CpfCnpj) AndAlso Not String.IsNullOrWhiteSpace(objCarregarPlano.Nr_CpfCnpj) Then
                    Msgret = objCarregarPlano.Nr_CpfCnpj.ToString.TrimEnd
                ElseIf Not String.IsNullOrEmpty(objCarregarPlano.dsContaVinculada) AndAlso Not String.IsNullOrWhiteSpace(objCarregarPlano.dsContaVinculada) Then
                    Msgret = objCarregarPlano.dsContaVinculada.ToString
                Else
                    Msgret = objCarregarPlano.Cd_Conta.ToString
                End If

            Catch exArg As ArgumentException
                ' The argument error is shown in a message box, and the method then returns
                ' Nothing.
                MsgBox(exArg.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(PlanoDeContas).Name)
            End Try
            Return Msgret
        End Function

        ''' <summary>
        ''' Returns False when CodigoEmpresa is Nothing, not numeric or zero, or when CodigoConta is
        ''' given but not numeric. A zero CodigoConta passes. If both checks fail, Mensagem holds
        ''' the account text because that check runs last.
        ''' </summary>
        Private Shared Function ValidarDados(ByRef Mensagem As String, ByVal CodigoEmpresa As Object, Optional ByVal CodigoConta As Object = Nothing) As Boolean
            Dim Retorno As Boolean = True
            Try
                If IsNothing(CodigoEmpresa) OrElse Not IsNumeric(CodigoEmpresa) OrElse Convert.ToInt32(CodigoEmpresa) = 0 Then
                    Retorno = False
                    Mensagem = "O Código informado não pode ser utilizado ou não existe. Valor: " & CodigoEmpresa.ToString
                End If
                If Not IsNothing(CodigoConta) AndAlso Not IsNumeric(CodigoConta) Then
                    Retorno = False
                    Mensagem = "O Código informado não pode ser utilizado ou não existe. Valor: " & CodigoConta.ToString
                End If
            Catch ex As Exception
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbCrLf & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(PlanoDeContas).Name)
            End Try
            Return Retorno
        End Function

    End Class
End Namespace
