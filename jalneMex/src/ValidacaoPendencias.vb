' Builds the warning texts shown when stock-file or Redução Z records in the database are still
' marked as not transmitted to the tax authority. Each Mensagem function first gets a pending
' count from its Buscar counterpart, which runs a COUNT query on the shared CnBanco connection. It
' then picks a text tier from that count. It also reads the most recent pending date to name the
' file in the suggested menu command. Both Mensagem functions write to and return the same
' Ds_Mensagem field, so each call overwrites the previous result.
Imports Mivorio.BD


Public Class ValidacaoPendencias
    Private Ds_Mensagem As String = String.Empty

    Sub New()

    End Sub

    ''' <summary>
    ''' Opens the given connection before any query runs; a failure is passed to Trata_Erros
    ''' together with the constructor's name instead of being rethrown.
    ''' </summary>
    Sub New(_Conexao As Conexao)
        Try
            _Conexao.Conectar(True)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Tiers by count: 0 gives the success text, 1 the plain notice, 2–3 adds advice to contact the
    ''' supplier, and 4 or more adds the block warning. For example, 3 pending gives the notice plus
    ''' the supplier advice.
    ''' </summary>
    Public Function MensagemEstoque() As String
        Dim _PendenciaEstoque = Buscar_Estoque_Pendente()
        ' The date query has no company or branch filter, unlike the count. It names the latest
        ' pending period as MMyyyy.
        Dim _Msg As String = String.Format("HÁ {0} ARQUIVOS COM INFORMAÇÕES DO ESTOQUE MENSAL DO ESTABELECIMENTO PENDENTES DE TRANSMISSÃO AO FISCO. O CONTRIBUINTE PODE TRANSMITIR OS ARQUIVOS PELO MENU FISCAL POR MEIO DO COMANDO ‘TRANSMITIR ARQUIVO ESTOQUE MENSAL {1}’", _PendenciaEstoque, retornarValorConsultaString("SELECT TOP 1 FORMAT(DT_INICIAL,'MMyyyy') AS Data FROM TBL_PDV_PAF_REQUISITO_LIX WHERE X_TRANSMITIDO = 0 ORDER BY DT_INICIAL DESC", "Data"))
        If _PendenciaEstoque > 0 Then
            Ds_Mensagem = String.Format(_Msg, _PendenciaEstoque)

            If _PendenciaEstoque > 1 AndAlso _PendenciaEstoque < 4 Then
                Ds_Mensagem = String.Format(String.Format("{0} {1} {2} VERIFIQUE COM O FORNECEDOR DO PROGRAMA A SOLUÇÃO DA PENDÊNCIA.", _Msg, vbNewLine, vbNewLine), _PendenciaEstoque)
            End If

            If _PendenciaEstoque >= 4 Then
                Ds_Mensagem = String.Format(String.Format("{0} {1} {2} A PARTIR DA 5ª TRANSMISSÃO PENDENTE, O SEU PROGRAMA SERÁ BLOQUEADO E SOMENTE SERÁ LIBERADO APÓS TODAS AS TRANSMISSÕES SEREM REALIZADAS. VERIFIQUE URGENTEMENTE COM O FORNECEDOR DO PROGRAMA A SOLUÇÃO DA PENDÊNCIA.", _Msg, vbNewLine, vbNewLine), _PendenciaEstoque)
            End If

        Else
            Ds_Mensagem = "Arquivo com Informações do Estoque do PAF-ECF transmitido com sucesso."
        End If

        Return Ds_Mensagem
    End Function

    ''' <summary>
    ''' Uses higher tiers than the stock message: 1–4 gives the plain notice, 5–8 adds supplier
    ''' advice, and 9 or more adds the block warning. For example, 6 pending gives the notice plus
    ''' the advice.
    ''' </summary>
    Public Function MensagemReducaoZ(NrFabricacao As String) As String
        Dim _PendenciaReducaoZ = Buscar_Reducao_Z_Pendente(NrFabricacao)
        ' The latest pending Redução Z is chosen by DT_REDUCAO_Z, but its DT_MOVIMENTO is what
        ' gets printed, as ddMMyyyy.
        Dim _Msg As String = String.Format("HÁ {0} ARQUIVOS COM INFORMAÇÕES DA REDUÇÃO Z DO PAF-ECF PENDENTES DE TRANSMISSÃO AO FISCO. O CONTRIBUINTE PODE TRANSMITIR OS ARQUIVOS PELO MENU FISCAL POR MEIO DO COMANDO ‘TRANSMITIR ARQUIVO REDUÇÃO Z {1}’", _PendenciaReducaoZ, retornarValorConsultaString("SELECT TOP 1 FORMAT(DT_MOVIMENTO,'ddMMyyyy') AS Data FROM TBL_PDV_REDUCAO_Z WHERE X_TRANSMITIDA = 0 ORDER BY DT_REDUCAO_Z DESC", "Data"))
        If _PendenciaReducaoZ > 0 Then
            Ds_Mensagem = String.Format(_Msg, _PendenciaReducaoZ)

            If _PendenciaReducaoZ > 4 AndAlso _PendenciaReducaoZ < 9 Then
                Ds_Mensagem = String.Format(String.Format("{0} {1} {2}VERIFIQUE COM O FORNECEDOR DO PROGRAMA A SOLUÇÃO DA PENDÊNCIA.", _Msg, vbNewLine, vbNewLine), _PendenciaReducaoZ)
            End If

            If _PendenciaReducaoZ >= 9 Then
                Ds_Mensagem = String.Format(String.Format("{0} {1} {2}A PARTIR DA 10ª TRANSMISSÃO PENDENTE, O SEU PROGRAMA SERÁ BLOQUEADO E SOMENTE SERÁ LIBERADO APÓS TODAS AS TRANSMISSÕES SEREM REALIZADAS. VERIFIQUE URGENTEMENTE COM O FORNECEDOR DO PROGRAMA A SOLUÇÃO DA PENDÊNCIA.", _Msg, vbNewLine, vbNewLine), _PendenciaReducaoZ)
            End If
        Else
            Ds_Mensagem = "Arquivo com Informações da Redução Z do PAF-ECF transmitido com sucesso."
        End If
        Return Ds_Mensagem
    End Function

    ''' <summary>
    ''' Counts untransmitted stock rows for the current Codigo_Empresa and Codigo_Filial. If an
    ''' exception occurs, it shows a message box and the function ends without a Return, so the
    ''' caller receives 0.
    ''' </summary>
    Public Function Buscar_Estoque_Pendente() As Integer
        Try
            Dim _pendencia As Integer = 0
            Dim _rsPendencia As New ADODB.Recordset
            With _rsPendencia
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount hold a real row count, which the check
                ' below relies on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' State 1 means the recordset is open, so it is closed before it is reused.
                If .State = 1 Then .Close()
            End With
            Dim _SQL As String = String.Format(" SELECT COUNT(*) AS QTD FROM dbo.TBL_PDV_PAF_REQUISITO_LIX WHERE CD_EMPRESA = {0}  AND CD_FILIAL = {1} AND X_TRANSMITIDO = 0 ", Codigo_Empresa, Codigo_Filial)
            Abrir_RecordSet(_rsPendencia, _SQL)
            _SQL = String.Empty
            If _rsPendencia.RecordCount > 0 Then
                _pendencia = _rsPendencia.Fields("QTD").Value
            Else
                _pendencia = 0
            End If
            Return _pendencia
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' When the serial number is blank, every untransmitted Redução Z across all printers is
    ''' counted. Otherwise only the rows for the printer with that NR_SERIE are counted. An error
    ''' shows a message box and yields 0.
    ''' </summary>
    Public Function Buscar_Reducao_Z_Pendente(NrFabricacao As String) As Integer
        Try
            Dim _pendencia As Integer = 0
            Dim _rsPendencia As New ADODB.Recordset
            With _rsPendencia
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
            End With
            Dim _SQL As String = String.Empty
            If String.IsNullOrWhiteSpace(NrFabricacao) Then
                _SQL = String.Format(" SELECT COUNT(*) AS QTD FROM DBO.TBL_PDV_REDUCAO_Z A INNER JOIN DBO.TBL_PDV_IMPRESSORAS B ON A.CD_IMPRESSORA = B.CD_IMPRESSORA WHERE A.X_TRANSMITIDA = 0 ")
            Else
                ' Single quotes are doubled so the serial number stays inside the SQL string
                ' literal.
                _SQL = String.Format(" SELECT COUNT(*) AS QTD FROM DBO.TBL_PDV_REDUCAO_Z A INNER JOIN DBO.TBL_PDV_IMPRESSORAS B ON A.CD_IMPRESSORA = B.CD_IMPRESSORA WHERE B.NR_SERIE = '{0}' AND A.X_TRANSMITIDA = 0 ", NrFabricacao.Replace("'", "''"))
            End If
            Abrir_RecordSet(_rsPendencia, _SQL)
            _SQL = String.Empty
            If _rsPendencia.RecordCount > 0 Then
                _pendencia = _rsPendencia.Fields("QTD").Value
            Else
                _pendencia = 0
            End If
            _rsPendencia = Nothing
            Return _pendencia
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
End Class
