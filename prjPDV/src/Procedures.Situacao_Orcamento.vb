' Moves a sales quote (orçamento) through the company's status flowchart, which is stored as
' ordered CD_ITEM rows in TBL_EMPRESAS_FLUXOGRAMA_SITUACOES. Atualiza_Situacao_Orcamento advances
' a quote and Voltar_Situacao_Orcamento sends it back. Each of them updates TBL_ORCAMENTOS, calls
' GravarMD5 for the row and writes a TBL_LOG entry, showing progress in frm_Principal.st_Status as
' it goes. Set_Data_Pesquisa and Abrir_RecordSet run read queries with a NOLOCK hint. Both retry
' through Get_DeadLock, which waits one second and allows a retry only when the error text
' mentions a deadlock. Gravar_Transacoes serializes an object to a fixed XML file.
Imports Mivorio.Empresarial.DBO
Imports System.Data.SqlClient
Partial Module Procedures

    ''' <summary>
    ''' Returns True only after the update has been written. The user declining, every validation
    ''' block and every caught exception give False, and Exit Function also returns False because
    ''' that is the Boolean default.
    ''' </summary>
    Public Function Atualiza_Situacao_Orcamento(Formulario As System.Windows.Forms.Form, Cod_Orcamento As Int64, Cod_Status As Int64, Ds_Cliente As String, Ds_Form As String) As Boolean
        Try
            Dim TotalOrcamento As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Buscando Fluxograma de Situações."

            ' Without any flowchart rows for the company there is no sequence to advance through,
            ' so the function stops silently.
            If Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) <= 0 Then : Return False : End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Item de Situações de Orçamento."

            Dim vItem_Atual = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_ITEM", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa &
                                                    " AND CD_STATUS  = " & Cod_Status, "", "", False)

            ' If the current status is not in the flowchart, it is treated as item 0, so the next
            ' step becomes item 1.
            If IsNumeric(vItem_Atual) = False Then : vItem_Atual = "0" : End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Item Finalização Fluxograma do Orçamento."

            ' The blocking item is the row count minus one. With 5 rows, a quote at item 4 cannot
            ' advance here. A count of 1 would give 0, so it is raised to 1.
            Dim vItem_Ultimo = CStr(Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) - 1)

            If vItem_Ultimo = "0" Then : vItem_Ultimo = "1" : End If

            If CDbl(vItem_Atual) = CDbl(vItem_Ultimo) Then
                MsgBox("O Orçamento atual está Pronto para Faturamento." & vbCrLf & "Não é Possível Alterar a Situação." & vbCrLf & "Clique no Botão Faturar para Continuar o Processo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Function
            Else
                If MsgBox("Confirma Atualizar Status do Orçamento Nr.: " & CStr(Cod_Orcamento) & "?" & vbCrLf & vbCrLf & "CLIENTE: " & Ds_Cliente, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then : Return False : End If
            End If

            Dim Status_Situacao As String = ""

            'STATUS CADASTRADO PARA ABERTURA DE LIMITE DE CREDITO

            If X_Status_Situacao_Faturamento_Limite_Orcamento = True Then
                ' Only the counter quote form feeds the credit check and the quote total. For any
                ' other form TotalOrcamento stays empty and becomes 0 at the check below.
                Select Case Formulario.Name
                    Case "frm_Orcamentos_Balcao"
                        If Verifica_Limite_Credito(False, frm_Orcamentos_Balcao.txt_FrPagto.Text, frm_Orcamentos_Balcao.txt_Cliente.Text, frm_Orcamentos_Balcao.ed_VlTotalNF.Text, "TBL_ORCAMENTOS") = True Then
                            ' A positive credit-limit check skips the normal next-step lookup
                            ' entirely, because Status_Situacao is then numeric.
                            Status_Situacao = Cod_Status_Situacao_Faturamento_Orcamento
                        End If
                        TotalOrcamento = frm_Orcamentos_Balcao.ed_VlTotalNF.Text
                End Select
            End If

            If IsNumeric(TotalOrcamento) = False Then
                TotalOrcamento = 0
            End If

            If IsNumeric(Vl_Maximo_Avancar_Situacao_Orcamentos) = False Then
                Vl_Maximo_Avancar_Situacao_Orcamentos = 0
            End If

            ' A limit of 0 means no limit. With a limit of 1000 and a total of 1500 the user is
            ' blocked. CDbl parses the text with the current culture.
            If Vl_Maximo_Avancar_Situacao_Orcamentos > 0 AndAlso CDbl(TotalOrcamento) > CDbl(Vl_Maximo_Avancar_Situacao_Orcamentos) Then
                MsgBox("VALOR TOTAL DO ORÇAMENTO SUPERIOR AO MÁXIMO PERMITIDO PARA O USUÁRIO AVANÇAR SITUAÇÃO/ETAPA DO ORÇAMENTO ATUAL!" & vbCrLf &
                       "VERIFIQUE AS CONFIGURAÇÕES DO USUÁRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return False
            End If

            ' The & suffix makes this a Long. It is written to NR_TIPO_AUTORIZACAO_CREDITO: 1 when
            ' the credit-limit path chose the status, 0 otherwise.
            Dim vAberturaLimiteCredito& = 0

            'BUSCA PROXIMO STATUS DO FLUXOGRAMA

            If IsNumeric(Status_Situacao) = False Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Próximo Status do Fluxograma."

                ' The next status is the CD_STATUS of the item after the current one. For example,
                ' a quote at item 2 gets the status of item 3.
                Status_Situacao = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa &
                                                            " AND CD_ITEM  = " & CDbl(vItem_Atual) + 1, "", "", False)

                Dim rstFaturar_Orcamento_Balcao As ADODB.Recordset : rstFaturar_Orcamento_Balcao = New ADODB.Recordset

                Dim Situacao_Pedido_Venda = "", Qr_Sql = "", vCD_TIPO_PAGAMENTO As Int64 = 1, VL_MATERIAIS As String = "0",
                    Vl_Servicos As String = "0"

                frm_Principal.st_Status.Text = "Aguarde... Verificando Dados do Orçamento."

                With rstFaturar_Orcamento_Balcao

                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor is used so that RecordCount is populated for the check
                    ' below.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Qr_Sql = "SELECT CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS, CD_TIPO_PAGAMENTO, VL_SERVICOS, VL_MATERIAIS FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & CStr(Cod_Orcamento)

                    ' Abrir_RecordSet opens the recordset on the connection set above and leaves
                    ' it open. It is closed here after reading.
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", rstFaturar_Orcamento_Balcao, Qr_Sql) : Qr_Sql = String.Empty

                    If .RecordCount > 0 Then

                        ' This field is null-checked before conversion. When it is null, the quote
                        ' keeps the flowchart's next status.
                        If IsDBNull(.Fields("CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value) = False Then Situacao_Pedido_Venda = CStr(.Fields("CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value)

                        vCD_TIPO_PAGAMENTO = CLng(.Fields("CD_TIPO_PAGAMENTO").Value)

                        Vl_Servicos = CStr(.Fields("VL_SERVICOS").Value)

                        VL_MATERIAIS = CStr(.Fields("VL_MATERIAIS").Value)

                    End If

                    .Close()

                End With

                rstFaturar_Orcamento_Balcao = Nothing

                ' A numeric status already stored on the quote view replaces the next-step status
                ' taken from the flowchart.
                If IsNumeric(Situacao_Pedido_Venda) = True Then : Status_Situacao = Situacao_Pedido_Venda : End If

                If IsNumeric(Vl_Servicos_AVista_Orcamento) = False Then : Vl_Servicos_AVista_Orcamento = "0" : End If

                ' This is the services-only cash shortcut, which applies only when a threshold
                ' above 0 and a numeric billing status are both configured.
                If Vl_Servicos_AVista_Orcamento > 0 And
                    IsNumeric(Cod_Status_Situacao_Faturamento_Orcamento) = True Then

                    If Vl_Servicos > 0 And
                        VL_MATERIAIS <= 0 Then

                        ' Example: threshold 500, services 300, materials 0 and payment type 0
                        ' send the quote straight to the billing status. With services of 600, the
                        ' quote takes the normal step instead.
                        If CDbl(Vl_Servicos_AVista_Orcamento) >= CDbl(Vl_Servicos) AndAlso vCD_TIPO_PAGAMENTO = 0 Then
                            Status_Situacao = Cod_Status_Situacao_Faturamento_Orcamento '<= FATURADO/PRONTO PARA ENTREGA
                        End If

                    End If

                End If
            Else
                vAberturaLimiteCredito = 1
                MsgBox("CLIENTE POSSUI LIMITE DE CRÉDITO DISPONÍVEL!" & vbCrLf & "ORÇAMENTO SERÁ LIBERADO PARA FATURAMENTO.", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento."

            ' The status and the credit-authorization flag are written in one UPDATE.
            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS_SITUACAO = " & Status_Situacao & ", NR_TIPO_AUTORIZACAO_CREDITO = " & vAberturaLimiteCredito & " WHERE CD_ORCAMENTO = " & CStr(Cod_Orcamento))

            ' This runs after the UPDATE, with the same key filter, so it works on the row as it
            ' now stands.
            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cod_Orcamento), "TBL_ORCAMENTOS", "")

            ' Without the log database the user is warned, but no log row is written and the
            ' function still goes on to report success.
            If X_Database_Log = False Then
                MsgBox("Banco de Dados de Log não Localizado!" & vbCrLf & "[Contate o Administrador do Sistema].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Else

                frm_Principal.st_Status.Text = "Aguarde... Buscando Código do Formulário."

                Dim Cod_Form As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Buscando Código do Formulário."

                ' The form code is looked up by the fixed name frm_Orcamentos, whatever form the
                ' call came from. If no numeric code is found, logging is skipped.
                Cod_Form = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Orcamentos'", "", "", False)

                If IsNumeric(Cod_Form) = True Then

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Log de Alterações."

                    ' The row goes through the separate log connection. It records the new status
                    ' as the current data, the incoming Cod_Status as the previous data, the main
                    ' database name, and the user login with apostrophes doubled.
                    ConexaoBd.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                    "(    CD_USUARIO, " & _
                                    "     CD_CHAVE_TABELA, " & _
                                    "     CD_FORMULARIO, " & _
                                    "     DS_FORMULARIO, " & _
                                    "     DS_NOMEFORM, " & _
                                    "     DT_LOG, " & _
                                    "     DS_CAMPO, " & _
                                    "     DS_DATABASE_LOG, " & _
                                    "     DS_DADOS_ATUAIS, " & _
                                    "     DS_DADOS_ANTERIORES, " & _
                                    " DS_TABELA, " & _
                                    " DS_LOGIN) " & _
                                    "VALUES " & _
                                    "(" & Codigo_Usuario & ", " & Cod_Orcamento & ", " & Cod_Form & ", 'frm_Orcamentos', 'Emissão de Orçamentos', GETDATE(), 'txt_Status', '" & ConexaoBd.CnBanco.DefaultDatabase & "', '" & Status_Situacao & "', " &
                                    "'" & Cod_Status & "', " & _
                                    "    'TBL_ORCAMENTOS', '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "')")

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Situação do Orçamento."

            ' The description is read back from SEL_ORCAMENTOS after the update, so the message
            ' shows what was actually stored.
            Dim Status = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "DS_STATUS_SITUACAO", "SEL_ORCAMENTOS", "CD_ORCAMENTO = " & CStr(Cod_Orcamento), "", "", False)

            MsgBox("Situação do Orçamento Atualizado com Sucesso." & vbCrLf & "Situação Atual: " & Status, MsgBoxStyle.Information, My.Application.Info.Title)

            Return True

        Catch ex As Exception
            ' The error is reported and the function falls through to the default False.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    Public Function Voltar_Situacao_Orcamento(Cod_Pedido As Int64, Cod_Status As Int64, Ds_Cliente As String, Ds_Form As String) As Boolean
        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando Fluxograma de Situações."

            If Busca_Count("TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa) <= 0 Then : Return False : End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Item de Situações de Orçamento."

            Dim vItem_Atual = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_ITEM", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa &
                                                    " AND CD_STATUS  = " & Cod_Status, "", "", False)

            If IsNumeric(vItem_Atual) = False Then : vItem_Atual = "0" : End If

            ' Item 1, or a status not found in the flowchart (0), cannot go back any further.
            If vItem_Atual <= 1 Then
                MsgBox("Não é Possível Voltar o Status do Orçamento Atual!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return False
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Item Finalização Fluxograma do Orçamento."

            ' Only CD_ITEM = 1 is fetched here, so going back always returns to the first step,
            ' not the previous one. For example, a quote at item 4 goes back to item 1's status.
            Dim vItem_Ultimo = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_ITEM", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa &
                                                    " AND CD_ITEM  = 1", "", "", False)

            If IsNumeric(vItem_Ultimo) = False Then : vItem_Ultimo = "1" : End If

            ' This is only false when the stored item 1 value is 0 or negative. That case falls
            ' through to the failure message at the end.
            If vItem_Ultimo > 0 Then

                If MsgBox("Confirma Voltar a Situação do Orçamento Nr.: " & CStr(Cod_Pedido) & "?" & vbCrLf & vbCrLf & "CLIENTE: " & Ds_Cliente, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then : Return False : End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Situação do Orçamento."

                Dim Status_Situacao = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_STATUS", "TBL_EMPRESAS_FLUXOGRAMA_SITUACOES", "CD_EMPRESA = " & Codigo_Empresa &
                                                            " AND CD_ITEM  = " & CDbl(vItem_Ultimo), "", "", False)

                ' Unlike the advance, this UPDATE does not change NR_TIPO_AUTORIZACAO_CREDITO.
                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS_SITUACAO = " & Status_Situacao & " WHERE CD_ORCAMENTO = " & CStr(Cod_Pedido))

                GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cod_Pedido), "TBL_ORCAMENTOS", "")

                frm_Principal.st_Status.Text = "Aguarde... Gravando Log de Alterações."

                Dim Cod_Form As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Buscando Código do Formulário."

                Cod_Form = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Orcamentos'", "", "", False)

                If IsNumeric(Cod_Form) = True Then

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Log de Alterações."

                    ' This log row goes through the main repository, not the log connection. It
                    ' has no DS_DATABASE_LOG or DS_LOGIN, and it is not gated on X_Database_Log.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_LOG " & _
                                    "(    CD_USUARIO, " & _
                                    "     CD_CHAVE_TABELA, " & _
                                    "    CD_FORMULARIO, " & _
                                    "     DS_FORMULARIO, " & _
                                    "     DS_NOMEFORM, " & _
                                    "     DT_LOG, " & _
                                    "     DS_CAMPO, " & _
                                    "     DS_DADOS_ATUAIS, " & _
                                    "     DS_DADOS_ANTERIORES, " & _
                                    "    DS_TABELA) " & _
                                    "VALUES " & _
                                    "(" & Codigo_Usuario & ", " & Cod_Pedido & ", " & Cod_Form & ", 'frm_Orcamentos', 'Emissão de Orçamentos', GETDATE(), 'txt_Status', '" & Status_Situacao & "', " & _
                                    "'" & Cod_Status & "', " & _
                                    "    'TBL_ORCAMENTOS')")

                End If

                frm_Principal.st_Status.Text = "Aguarde... Buscando Status do Orçamento."

                Dim Status = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "DS_STATUS_SITUACAO", "SEL_ORCAMENTOS", "CD_ORCAMENTO = " & CStr(Cod_Pedido), "", "", False)

                MsgBox("Status do Orçamento Atualizado com Sucesso." & vbCrLf & "Status Atual: " & Status, MsgBoxStyle.Information, My.Application.Info.Title)

                Return True

            End If

            ' Reached only when the first item's value is not positive.
            MsgBox("NÃO FOI POSSÍVEL ATUALIZARA A SITUAÇÃO DO ORÇAMENTO!", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Return False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Cria datatable com os dados que serão consultados pela tela de pesquisa.
    ''' </summary>
    ''' <param name="sql">Texto do comando selec da consulta</param>
    ''' <param name="dataSet">DataSet que será utilizado para preencher a tabela</param>
    ''' <param name="tableName">String com o nome que será dado para a tabela do DataSet</param>    
    Public Sub Set_Data_Pesquisa(sql As String, ByRef dataSet As DataSet, tableName As String, Optional codigoOrigem As Int64 = 0)
        Dim cn As SqlConnection

        ' The JOIN check ignores case, but the replacement is case-sensitive and changes every
        ' exact " WHERE ". For example, "SELECT * FROM T WHERE X=1" becomes "SELECT * FROM T WITH
        ' (NOLOCK) WHERE X=1", while a lowercase where is left as it is.
        If sql.ToUpper.ToUpper.IndexOf(" JOIN ") < 0 Then
            sql = Replace(sql, " WHERE ", " WITH (NOLOCK) WHERE ", Compare:=vbBinaryCompare)
        End If

        ' Origin 1 reads the log database through ADO.NET, closes the connection and returns.
        ' Other origins use ADODB below.
        If codigoOrigem = 1 Then
            cn = New SqlConnection(Variaveis.StringConnAdoNetBancoLOG)
            cn.Open()
TentarNovamente:
            Try
                Dim da As New SqlDataAdapter(sql, cn)
                da.Fill(dataSet, tableName)
            Catch ex As Exception
                ' On a deadlock, Get_DeadLock has already waited one second and the fill restarts,
                ' repeating for as long as deadlocks occur. Any other error is reported and the
                ' table is left unfilled.
                If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message & vbCrLf & "Comando: " & sql) Then : GoTo TentarNovamente : End If
            End Try
            cn.Close()
            Exit Sub
        End If

        Dim rst As ADODB.Recordset : rst = New ADODB.Recordset
        Select Case codigoOrigem
            Case 0
                rst.ActiveConnection = ConexaoBd.CnBanco
            Case 1
                rst.ActiveConnection = ConexaoBd.CnBanco_Log
            Case 2
                rst.ActiveConnection = ConexaoBd.CnBanco_CRM
        End Select

        ' A client cursor is required so the recordset can be disconnected and copied into the
        ' DataSet.
        rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
TentarNovamenteRST:
        Try
            ' Same retry rule as above: only deadlock errors jump back to reopen.
            rst.Open(sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        Catch ex As Exception
            If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message & vbCrLf & "Comando: " & sql) Then : GoTo TentarNovamenteRST : End If
        End Try
        Dim da2 As New OleDb.OleDbDataAdapter
        ' If the open failed for a reason other than a deadlock, the recordset is closed and no
        ' table is added to the DataSet.
        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' The OleDb adapter's overload for ADO recordsets copies the rows into a DataTable
            ' named tableName.
            da2.Fill(dataSet, rst, tableName)
            rst.Close()
        End If
        rst = Nothing
    End Sub

    Public Function Get_DeadLock(Ds_Natureza_Evento As String, Ds_Formulario As String, Erro As String) As Boolean
        Try
            ' The match is case-sensitive on the lowercase word "deadlock". Any other error is
            ' reported to the user here, so callers do not report it again.
            If Trim(Erro.ToString.IndexOf("deadlock") < 0) Then
                Trata_Erros(Erro & vbCrLf & "Natureza do Evento: " & Ds_Natureza_Evento, Ds_Formulario, Nothing)
                Get_DeadLock = False : Exit Function
            End If

            ' Pausing one second before the caller retries gives the competing transaction time to
            ' finish.
            System.Threading.Thread.Sleep(1000)

            Get_DeadLock = True

            Exit Function

        Catch ex As Exception
            ' If deciding fails, no retry is allowed.
            Get_DeadLock = False
        End Try
    End Function

    'ABRE O RECORDSET A PARTIR DO SQL PASSADO
    Public Sub Abrir_RecordSet(Ds_Natureza_Evento As String, Ds_Formulario As String, ByRef Tabela As ADODB.Recordset, SqlPesq As String)
        Try

            ' This uses the same NOLOCK rewrite as Set_Data_Pesquisa. The caller must already have
            ' set ActiveConnection and CursorLocation on Tabela.
            If SqlPesq.ToUpper.ToUpper.IndexOf(" JOIN ") < 0 Then
                SqlPesq = Replace(SqlPesq, " WHERE ", " WITH (NOLOCK) WHERE ", Compare:=vbBinaryCompare)
            End If

            With Tabela
TentarNovamente:
                Try
                    ' The recordset is left open for the caller, who must close it.
                    .Open(SqlPesq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Catch ex As Exception
                    If Get_DeadLock(Ds_Natureza_Evento, Ds_Formulario, ex.Message) Then : GoTo TentarNovamente : End If
                End Try
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Any object is serialized to Sitef\Transacoes.xml under the application folder. The
    ''' StreamWriter overwrites the file, so only the last object written is kept.
    ''' </summary>
    Public Sub Gravar_Transacoes(tipo_objeto As Object)

        Dim objStreamWriter As System.IO.StreamWriter = Nothing

        Try

            ' The folder is created on first use so that opening the writer does not fail.
            If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Sitef\") Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Sitef\")
            End If

            objStreamWriter = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\Sitef\Transacoes.xml")
            Dim x As New System.Xml.Serialization.XmlSerializer(tipo_objeto.GetType)

            x.Serialize(objStreamWriter, tipo_objeto)

            objStreamWriter.Close()
            objStreamWriter = Nothing

        Catch ex As Exception

            ' Errors are swallowed. The inner Try covers the case where the writer was never
            ' created and is still Nothing.
            Try
                objStreamWriter.Close()
                objStreamWriter = Nothing
            Catch
            End Try

        End Try

    End Sub

End Module
