' Writes the return arrays of SAT device calls into the table DBO.TBL_SAT_LOGS_RETORNO, one row
' per call, and reads back the session of the newest row. The constructor is private, so the class
' is used only through its two shared methods. UltimaSessao gives the session number that callers
' can pass to Gravar. Both methods report errors through Trata_Erros and never rethrow, so a
' failed write or read is invisible to the caller.
Namespace SATCFe
Public Class LogRetornoSAT
    Implements ILogRetornoSAT

#Region " Propriedades "
    Public Property Cd_Id As Integer Implements ILogRetornoSAT.Cd_Id
    Public Property Cd_Empresa As Integer Implements ILogRetornoSAT.Cd_Empresa
    Public Property Cd_Filial As Integer Implements ILogRetornoSAT.Cd_Filial
    Public Property Cd_Usuario As Integer Implements ILogRetornoSAT.Cd_Usuario
    Public Property Cd_Sessao As Integer Implements ILogRetornoSAT.Cd_Sessao
    Public Property Dt_Cadastro As Date Implements ILogRetornoSAT.Dt_Cadastro
    Public Property Ds_Metodo As String Implements ILogRetornoSAT.Ds_Metodo
    Public Property Cd_Mensagem As Integer Implements ILogRetornoSAT.Cd_Mensagem
    Public Property Ds_Mensagem As String Implements ILogRetornoSAT.Ds_Mensagem
    Public Property Cd_Mensagem_Sefaz As Integer Implements ILogRetornoSAT.Cd_Mensagem_Sefaz
    Public Property Ds_Mensagem_Sefaz As String Implements ILogRetornoSAT.Ds_Mensagem_Sefaz
    Public Property Ds_Complemento_Retorno As String Implements ILogRetornoSAT.Ds_Complemento_Retorno
#End Region


#Region " Construtores "
    'Construtor Default
    Private Sub New()
    End Sub
#End Region


#Region " Metodos Publicos "
    ''' <summary>
    ''' Retorno is the split response of the named SAT method. Its length decides which items fill
    ''' the message and SEFAZ columns. It must hold at least one item, and at least six when Metodo
    ''' is "EnviarDadosVenda".
    ''' </summary>
    Public Shared Sub Gravar(ByVal CodigoEmpresa As Integer, _
                             ByVal CodigoFilial As Integer, _
                             ByVal Metodo As String, _
                             ByVal Sessao As Integer, _
                             ByVal Retorno() As String, _
                             Optional ByVal ComplementoRetorno As String = Nothing)
        Dim _Rst As New ADODB.Recordset
        Dim _Sql As String = String.Empty

        Try
            With _Rst
                If .State = 1 Then .Close()

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount give a real row count, which the check
                ' below depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = 0 Then
                    ' The filter CD_ID = 0 normally matches no row, so the recordset opens empty
                    ' and is used only to add the new log row.
                    _Sql = "SELECT * FROM DBO.TBL_SAT_LOGS_RETORNO WHERE (CD_ID = 0) AND (CD_EMPRESA = " & CodigoEmpresa & ") AND (CD_FILIAL = " & CodigoFilial & ")"
                    .Open(_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                    _Sql = String.Empty
                End If

                ' If a row did match, it is updated in place and its company, user, session and
                ' date columns are left as they were.
                If .RecordCount <= 0 Then
                    .AddNew()

                    .Fields("CD_EMPRESA").Value = CodigoEmpresa
                    .Fields("CD_FILIAL").Value = CodigoFilial
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_SESSAO").Value = Sessao
                    .Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
                End If

                .Fields("DS_METODO").Value = Metodo
                ' A single-item response stores its only text in DS_MENSAGEM and skips the code
                ' columns.
                If Retorno.Length > 1 Then
                    .Fields("CD_MENSAGEM").Value = Retorno(1)

                    If Not Trim(Metodo) = "EnviarDadosVenda" Then
                        If Retorno.Length > 2 Then .Fields("DS_MENSAGEM").Value = Retorno(2)

                        ' For 5, 9 or 28 items the SEFAZ code and text are items 1 and 2. For
                        ' example {a,b,c,d,e} gives b and c. Other lengths above 3 use items 2 and
                        ' 3, so {a,b,c,d} gives c and d.
                        If (Retorno.Length = 5) OrElse (Retorno.Length = 28) OrElse (Retorno.Length = 9) Then
                            .Fields("CD_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(1)), DBNull.Value, Retorno(1))
                            .Fields("DS_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(2)), DBNull.Value, Retorno(2))
                        ElseIf Retorno.Length > 3 Then
                            .Fields("CD_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(2)), DBNull.Value, Retorno(2))
                            .Fields("DS_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(3)), DBNull.Value, Retorno(3))
                        End If
                    Else
                        ' Sales responses join items 2 and 3 into one message, such as "x-y", and
                        ' take the SEFAZ pair from items 4 and 5.
                        .Fields("DS_MENSAGEM").Value = Retorno(2) & "-" & Retorno(3)

                        .Fields("CD_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(4)), DBNull.Value, Retorno(4))
                        .Fields("DS_MENSAGEM_SEFAZ").Value = IIf(String.IsNullOrEmpty(Retorno(5)), DBNull.Value, Retorno(5))
                    End If
                Else
                    .Fields("DS_MENSAGEM").Value = Retorno(0)
                End If

                ' Empty strings are saved as DBNull rather than as "".
                .Fields("DS_COMPLEMENTO_RETORNO").Value = IIf(String.IsNullOrEmpty(ComplementoRetorno), DBNull.Value, ComplementoRetorno)

                .Update()
            End With
        Catch ex As Exception
            Dim objTrace As New StackTrace(True)
            objTrace = New StackTrace(ex, True)
            ' The line number comes from the first frame of the exception's own trace, which is
            ' where it was thrown.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Linha: " & objTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(LogRetornoSAT).Name, Nothing)
        Finally
            With _Rst
                ' The recordset is closed whether or not the update succeeded.
                If .State = 1 Then .Close()
            End With

            _Rst = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when the company and branch have no log rows, or when the lookup or the integer
    ''' conversion fails.
    ''' </summary>
    Public Shared Function UltimaSessao(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As Integer
        Dim _Sessao As String = String.Empty
        Dim _UltimaSessao As Integer = 0

        Try
            ' Sorting by DT_CADASTRO in descending order makes TOP(1) return the session of the
            ' most recently written row.
            _Sessao = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "TOP(1) CD_SESSAO", "SEL_SAT_LOGS_RETORNO", "CD_EMPRESA = " & CodigoEmpresa & " AND CD_FILIAL = " & CodigoFilial & "  ORDER BY DT_CADASTRO DESC", "", "", False)

            If Not String.IsNullOrEmpty(_Sessao) Then
                _UltimaSessao = Convert.ToInt32(_Sessao)
            End If
        Catch ex As Exception
            Dim objTrace As New StackTrace(True)
            objTrace = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Linha: " & objTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
        End Try

        Return _UltimaSessao
    End Function
#End Region
End Class
End Namespace
