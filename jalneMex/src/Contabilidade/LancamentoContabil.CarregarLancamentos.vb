' Reads accounting entries from the database with an SQL query supplied by the caller and returns
' them as a list of LancamentoContabil objects. CarregarLancamentos can first ask a passed Conexao
' to connect. It then opens a client-side ADO recordset on CnBanco through
' Funcoes.Abrir_RecordSet, copies each row's columns into a new instance, and closes the
' recordset. Null columns become Nothing, 0 or 1 depending on the field, and flag columns become 1
' or 0. Any exception goes to Procedures.Trata_Erros, and the method still returns whatever list
' it has built so far.
Imports ADODB
Imports nMivorio.IntegracaoContabil.Contabilidade

Imports nMivorio.Tools.Tools

Namespace Contabilidade
Partial Public Class LancamentoContabil
    Inherits nMivorio.IntegracaoContabil.Contabilidade.LancamentoCtbQE

#Region " Variáveis Públicas da Classe "

#End Region

#Region " Variáveis Públicas da Classe "

#End Region

    ''' <summary>
    ''' The query must return every column read below, including CD_HISTORICO_VINCULADO. The two
    ''' *_VINCULADA columns are needed only when IntegracaoContabil is True. A missing column throws
    ''' inside the loop and ends up in the Catch block. _Formulario and _SqlPesq are copied
    ''' unchanged into every returned entry.
    ''' </summary>
    Public Function CarregarLancamentos(_SqlPesq As String, _Formulario As String, IntegracaoContabil As Boolean, Optional _ConexaoBanco As Conexao = Nothing) As List(Of LancamentoContabil)

        Dim _Reader As New Recordset
        ' Created before the loop and replaced after each Add, so that every list element is a
        ' separate object rather than the same instance overwritten row after row.
        Dim _Lancamento As New LancamentoContabil()
        Dim _Lista As New List(Of LancamentoContabil)

        Try

            ' The supplied connection is only told to connect; the recordset below is always bound
            ' to CnBanco, not to _ConexaoBanco.
            If Not IsNothing(_ConexaoBanco) Then
                _ConexaoBanco.Conectar(True)
            End If

            ' A State of 1 means the recordset is open; closing it first lets ActiveConnection and
            ' CursorLocation be set.
            If _Reader.State = 1 Then _Reader.Close()
            _Reader.ActiveConnection = CnBanco
            ' A client-side cursor gives an accurate RecordCount for the check below; a
            ' server-side forward-only cursor may report -1 instead.
            _Reader.CursorLocation = CursorLocationEnum.adUseClient

            Call Funcoes.Abrir_RecordSet(_Reader, _SqlPesq)

            ' With no rows, the loop is skipped and an empty list is returned.
            If _Reader.RecordCount > 0 Then
                While Not _Reader.EOF

                    ' These are declared inside the loop, so they start as Nothing on every row,
                    ' and a null in one row cannot keep the previous row's account.
                    Dim contaContabilCredito As String = Nothing
                    Dim contaContabilDebito As String = Nothing
                    Dim ContaContabilCreditoVinculada As String = Nothing
                    Dim ContaContabilDebitoVinculada As String = Nothing

                    If Not IsDBNull(_Reader.Fields("CD_CONTA_CREDITO").Value) Then
                        contaContabilCredito = _Reader.Fields("CD_CONTA_CREDITO").Value
                    End If

                    If Not IsDBNull(_Reader.Fields("CD_CONTA_DEBITO").Value) Then
                        contaContabilDebito = _Reader.Fields("CD_CONTA_DEBITO").Value
                    End If

                    ' When IntegracaoContabil is False, this column is never read, so the query
                    ' can omit it and the linked account stays Nothing.
                    If IntegracaoContabil AndAlso Not IsDBNull(_Reader.Fields("CD_CONTA_CREDITO_VINCULADA").Value) Then
                        ContaContabilCreditoVinculada = _Reader.Fields("CD_CONTA_CREDITO_VINCULADA").Value
                    End If

                    If IntegracaoContabil AndAlso Not IsDBNull(_Reader.Fields("CD_CONTA_DEBITO_VINCULADA").Value) Then
                        ContaContabilDebitoVinculada = _Reader.Fields("CD_CONTA_DEBITO_VINCULADA").Value
                    End If

                    _Lancamento.Formulario = _Formulario
                    _Lancamento.SqlPesq = _SqlPesq

                    ' Text-like fields fall back to Nothing on a database null, while the numeric
                    ' codes below fall back to 0.
                    _Lancamento.Cd_Chave = If(Not IsDBNull(_Reader.Fields("CD_CHAVE").Value), _Reader.Fields("CD_CHAVE").Value, Nothing)
                    _Lancamento.Cd_Conta_Credito = contaContabilCredito
                    _Lancamento.Cd_Conta_Credito_Vinculada = ContaContabilCreditoVinculada
                    _Lancamento.cdContaDebitoVinculada = ContaContabilDebitoVinculada
                    _Lancamento.Cd_Conta_Debito = contaContabilDebito
                    _Lancamento.Cd_Empresa = If(Not IsDBNull(_Reader.Fields("CD_EMPRESA").Value), _Reader.Fields("CD_EMPRESA").Value, 0)
                    _Lancamento.Cd_Empresa_Mivorio = If(Not IsDBNull(_Reader.Fields("CD_EMPRESA_MIVORIO").Value), _Reader.Fields("CD_EMPRESA_MIVORIO").Value, 0)
                    _Lancamento.Cd_Entidade = If(Not IsDBNull(_Reader.Fields("CD_ENTIDADE").Value), _Reader.Fields("CD_ENTIDADE").Value, 0)
                    _Lancamento.Cd_Filial = If(Not IsDBNull(_Reader.Fields("CD_FILIAL").Value), _Reader.Fields("CD_FILIAL").Value, 0)
                    _Lancamento.Cd_Filial_Mivorio = If(Not IsDBNull(_Reader.Fields("CD_FILIAL_MIVORIO").Value), _Reader.Fields("CD_FILIAL_MIVORIO").Value, 0)
                    _Lancamento.Cd_Historico = If(Not IsDBNull(_Reader.Fields("CD_HISTORICO").Value), _Reader.Fields("CD_HISTORICO").Value, Nothing)
                    ' The test is written the other way round from its neighbours but has the same
                    ' effect. This column is read whatever IntegracaoContabil is.
                    _Lancamento.Cd_Historico_Vinculado = If(IsDBNull(_Reader.Fields("CD_HISTORICO_VINCULADO").Value), Nothing, _Reader.Fields("CD_HISTORICO_VINCULADO").Value)
                    _Lancamento.Cd_Id = If(Not IsDBNull(_Reader.Fields("CD_ID").Value), _Reader.Fields("CD_ID").Value, 0)
                    _Lancamento.Cd_Item_Parcela = If(Not IsDBNull(_Reader.Fields("CD_ITEM_PARCELA").Value), _Reader.Fields("CD_ITEM_PARCELA").Value, 0)
                    _Lancamento.Cd_Lancamento = If(Not IsDBNull(_Reader.Fields("CD_LANCAMENTO").Value), _Reader.Fields("CD_LANCAMENTO").Value, 0)
                    _Lancamento.Cd_Origem = If(Not IsDBNull(_Reader.Fields("CD_ORIGEM").Value), _Reader.Fields("CD_ORIGEM").Value, 0)
                    _Lancamento.Cd_Usuario = If(Not IsDBNull(_Reader.Fields("CD_USUARIO").Value), _Reader.Fields("CD_USUARIO").Value, Nothing)
                    _Lancamento.Cd_UsuarioAt = If(Not IsDBNull(_Reader.Fields("CD_USUARIOAT").Value), _Reader.Fields("CD_USUARIOAT").Value, Nothing)
                    _Lancamento.Ds_Complemento = If(Not IsDBNull(_Reader.Fields("DS_COMPLEMENTO").Value), _Reader.Fields("DS_COMPLEMENTO").Value, Nothing)
                    _Lancamento.Ds_Conta_Credito = If(Not IsDBNull(_Reader.Fields("DS_CONTA_CREDITO").Value), _Reader.Fields("DS_CONTA_CREDITO").Value, Nothing)
                    _Lancamento.Ds_Conta_Debito = If(Not IsDBNull(_Reader.Fields("DS_CONTA_DEBITO").Value), _Reader.Fields("DS_CONTA_DEBITO").Value, Nothing)
                    _Lancamento.Ds_Entidade = If(Not IsDBNull(_Reader.Fields("DS_ENTIDADE").Value), _Reader.Fields("DS_ENTIDADE").Value, Nothing)
                    _Lancamento.Ds_Historico = If(Not IsDBNull(_Reader.Fields("DS_HISTORICO").Value), _Reader.Fields("DS_HISTORICO").Value, Nothing)
                    _Lancamento.Ds_Referente = If(Not IsDBNull(_Reader.Fields("DS_REFERENTE").Value), _Reader.Fields("DS_REFERENTE").Value, Nothing)
                    _Lancamento.Ds_Texto = If(Not IsDBNull(_Reader.Fields("DS_TEXTO").Value), _Reader.Fields("DS_TEXTO").Value, Nothing)
                    ' CDate runs only when the value is not null, so a null date never reaches the
                    ' conversion.
                    _Lancamento.Dt_Atualizacao = If(Not IsDBNull(_Reader.Fields("DT_ATUALIZACAO").Value), CDate(_Reader.Fields("DT_ATUALIZACAO").Value), Nothing)
                    _Lancamento.Dt_Cadastro = If(Not IsDBNull(_Reader.Fields("DT_CADASTRO").Value), CDate(_Reader.Fields("DT_CADASTRO").Value), Nothing)
                    _Lancamento.Dt_Lancamento = If(Not IsDBNull(_Reader.Fields("DT_LANCAMENTO").Value), CDate(_Reader.Fields("DT_LANCAMENTO").Value), Nothing)
                    _Lancamento.Nr_Cheque = If(Not IsDBNull(_Reader.Fields("NR_CHEQUE").Value), _Reader.Fields("NR_CHEQUE").Value, Nothing)
                    _Lancamento.Nr_Documento = If(Not IsDBNull(_Reader.Fields("NR_DOCUMENTO").Value), _Reader.Fields("NR_DOCUMENTO").Value, Nothing)
                    ' A null installment number and a null installment count both default to 1, so
                    ' such a row is read as installment 1 of 1.
                    _Lancamento.Nr_Parcela = If(Not IsDBNull(_Reader.Fields("NR_PARCELA").Value), _Reader.Fields("NR_PARCELA").Value, 1)
                    _Lancamento.Nr_Parcelas = If(Not IsDBNull(_Reader.Fields("NR_PARCELAS").Value), _Reader.Fields("NR_PARCELAS").Value, 1)
                    _Lancamento.ValorCotacao = If(Not IsDBNull(_Reader.Fields("VL_COTACAO").Value), _Reader.Fields("VL_COTACAO").Value, 0)
                    _Lancamento.Vl_Lancamento = If(Not IsDBNull(_Reader.Fields("VL_LANCAMENTO").Value), _Reader.Fields("VL_LANCAMENTO").Value, 0)
                    ' Flags map to 1 or 0. A null or False value gives 0, and any value that
                    ' Convert.ToBoolean reads as True gives 1, so a numeric 2 also gives 1. A text
                    ' value such as "1" makes Convert.ToBoolean throw, which stops the load.
                    _Lancamento.Cotacao = If(Not IsDBNull(_Reader.Fields("X_COTACAO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_COTACAO").Value), 1, 0)
                    _Lancamento.X_Ativo = If(Not IsDBNull(_Reader.Fields("X_ATIVO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_ATIVO").Value), 1, 0)
                    _Lancamento.X_Cheque = If(Not IsDBNull(_Reader.Fields("X_CHEQUE").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_CHEQUE").Value), 1, 0)
                    _Lancamento.X_Complemento = If(Not IsDBNull(_Reader.Fields("X_COMPLEMENTO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_COMPLEMENTO").Value), 1, 0)
                    ' Despite its name, this column is handled as a yes/no flag like the X_
                    ' fields, not as an account code.
                    _Lancamento.ContaContabilDebitoImposto = If(Not IsDBNull(_Reader.Fields("ContaContabilDebitoImposto").Value) AndAlso Convert.ToBoolean(_Reader.Fields("ContaContabilDebitoImposto").Value), 1, 0)
                    _Lancamento.X_Documento = If(Not IsDBNull(_Reader.Fields("X_DOCUMENTO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_DOCUMENTO").Value), 1, 0)
                    _Lancamento.X_Entidade = If(Not IsDBNull(_Reader.Fields("X_ENTIDADE").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_ENTIDADE").Value), 1, 0)
                    _Lancamento.X_Parcela = If(Not IsDBNull(_Reader.Fields("X_PARCELA").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_PARCELA").Value), 1, 0)
                    ' The database column name and the property name differ here, so renaming
                    ' either side must keep this pairing.
                    _Lancamento.X_Usa_Observacao_Complemento = If(Not IsDBNull(_Reader.Fields("X_USAR_OBSERVACOES_COMPLEMENTO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_USAR_OBSERVACOES_COMPLEMENTO").Value), 1, 0)
                    _Lancamento.X_Usa_Observacao_Complemento_Lancamento_Diario = If(Not IsDBNull(_Reader.Fields("X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO").Value), 1, 0)
                    ' This property is filled from X_COMPLEMENTO_NOTA_FISCAL, not from a column
                    ' named after the property.
                    _Lancamento.X_Usa_Observacao_Nota = If(Not IsDBNull(_Reader.Fields("X_COMPLEMENTO_NOTA_FISCAL").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_COMPLEMENTO_NOTA_FISCAL").Value), 1, 0)
                    _Lancamento.X_Referente = If(Not IsDBNull(_Reader.Fields("X_REFERENTE").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_REFERENTE").Value), 1, 0)
                    _Lancamento.X_UtilizarSeparadorDados = If(Not IsDBNull(_Reader.Fields("X_UTILIZAR_SEPARADOR_DADOS").Value) AndAlso Convert.ToBoolean(_Reader.Fields("X_UTILIZAR_SEPARADOR_DADOS").Value), 1, 0)

                    ' The filled object is added first, and only then is the variable pointed at a
                    ' fresh instance on the next line.
                    Call _Lista.Add(_Lancamento)

                    _Lancamento = New LancamentoContabil

                    ' Without this advance, EOF would never become True and the loop would not
                    ' end.
                    Call _Reader.MoveNext()
                End While

            End If

            ' This close runs only on success; the Catch block has its own close.
            If _Reader.State = 1 Then _Reader.Close()

        Catch ex As Exception
            Dim _StackTrace As New StackTrace(True)
            ' The trace is rebuilt from the exception, so frame 0 is where the error was thrown.
            ' The line number it gives is 0 when no debug symbols are available.
            _StackTrace = New StackTrace(ex, True)
            ' The message carries the method name and the line of the failure, and the class name
            ' is passed as the error's source.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Linha: " & _StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)
            If _Reader.State = 1 Then _Reader.Close()
            ' After an error, the reader is released here. Rows loaded before the failure stay in
            ' _Lista.
            _Reader = Nothing
        End Try
        ' On failure, this list can be partial, so callers cannot tell a complete result from an
        ' interrupted one by the return value alone.
        Return _Lista
    End Function

End Class
End Namespace
