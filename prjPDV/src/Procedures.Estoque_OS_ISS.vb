' Checks stock and updates stock records for a service order's raw materials, fills ISS rates on
' imported rows, opens the configured default form for a screen, and copies a customer's financial
' discount onto an invoice. Reads go through client-side ADODB recordsets on the shared
' ConexaoBd.CnBanco connection. Writes and stored-procedure calls go through
' RepositorioBaseEmpresarial.ObterInstancia.Query. Progress is shown in frm_Principal.st_Status,
' and each routine's exceptions go to Trata_Erros with the method name attached. In
' Calcula_Estoque_OS, the summed shortage check runs before any per-line stock procedure, and a
' shortage stops all updates.
Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Análises_Gerenciais
imports Mivorio.Análises_Gerenciais_Resultados
imports Mivorio.Comercial
imports Mivorio.SATCFe
Imports Mivorio.Enumeradores
Imports Mivorio.Principal
Imports Mivorio.Principal.TabelasSistema
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Services
Imports Mivorio.Empresarial.Infra
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Metadados
Imports nMivorio.Tools
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.DBO
Partial Module Procedures
    ''' <summary>
    ''' Returns False when the stock check finds a shortage or an exception occurs. It stays True
    ''' when the order has no raw material, when X_Cancelar is set, or when the check is turned
    ''' off. An exception is passed to Trata_Erros, and the function then returns False.
    ''' </summary>
    Public Function Calcula_Estoque_OS(ByVal Cod_Ordem As Long, _
                                       ByVal Formulario As Form, _
                                       ByVal X_Cancelar As Boolean, _
                                       ByVal X_Valida_Estoque_Materia_Prima As Boolean) As Boolean

        ' Starting at True means every path that finds no shortage and throws no exception reports
        ' success, including an order with no material lines.
        Calcula_Estoque_OS = True

        ' Holds one row per raw-material line of the order, with header fields joined in. It
        ' supplies CD_FILIAL for the stock check and drives the update loop.
        Dim Rst_Ordem_Servico_Materia_Prima As New ADODB.Recordset
        ' Created only when the check runs. It stays Nothing otherwise, so the Finally block can
        ' tell whether it exists.
        Dim Rst_Ordem_Servico_Materia_Prima_Soma As ADODB.Recordset = Nothing

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Matéria Prima."

            Dim Sql As String = ""

            Rst_Ordem_Servico_Materia_Prima.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor makes RecordCount return the real row count, which the > 0
            ' tests below depend on.
            Rst_Ordem_Servico_Materia_Prima.CursorLocation = CursorLocationEnum.adUseClient

            ' Because of the inner join, an order without material lines returns no rows, and the
            ' function skips everything below.
            Sql = "SELECT DBO.TBL_ORDEM_SERVICO.CD_ORDEM, " & _
                  "DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA.CD_ID, " & _
                  "DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA.CD_ALMOXARIFADO, " & _
                  "DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA.CD_LOTE, " & _
                  "DBO.TBL_ORDEM_SERVICO.DT_EMISSAO, " & _
                  "DBO.TBL_ORDEM_SERVICO.CD_FILIAL, " & _
                  "DBO.TBL_ORDEM_SERVICO.CD_EMPRESA, " & _
                  "DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA.CD_MATERIAL " & _
                  "FROM DBO.TBL_ORDEM_SERVICO INNER JOIN " & _
                  "DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA ON " & _
                  "DBO.TBL_ORDEM_SERVICO.CD_ORDEM = DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA.CD_ORDEM " & _
                  "WHERE(DBO.TBL_ORDEM_SERVICO.CD_ORDEM = " & Cod_Ordem & ")"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Ordem_Servico_Materia_Prima, Sql)
            Sql = String.Empty

            If Rst_Ordem_Servico_Materia_Prima.RecordCount > 0 Then

                ' A cancellation skips the shortage check and goes straight to the update loop
                ' with X_Cancelar set.
                If X_Cancelar = False Then

                    If X_Valida_Estoque_Materia_Prima Then

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Matéria Prima."

                        Rst_Ordem_Servico_Materia_Prima_Soma = New ADODB.Recordset
                        Rst_Ordem_Servico_Materia_Prima_Soma.ActiveConnection = ConexaoBd.CnBanco
                        Rst_Ordem_Servico_Materia_Prima_Soma.CursorLocation = CursorLocationEnum.adUseClient
                        ' Grouping sums the quantities per material, so one material on several
                        ' lines is checked once against its total. For example, lines of 3 and 4
                        ' units of the same material give one row of 7.
                        Sql = "SELECT CD_MATERIAL, DS_MATERIAL, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(NR_QUANTIDADE_CONVERTIDA) AS NR_QUANTIDADE_CONVERTIDA " & _
                              "FROM DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA " & _
                              "WHERE(CD_ORDEM = " & Cod_Ordem & ") " & _
                              "GROUP BY CD_MATERIAL, DS_MATERIAL"
                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Ordem_Servico_Materia_Prima_Soma, Sql)
                        Sql = String.Empty

                        If Rst_Ordem_Servico_Materia_Prima_Soma.RecordCount > 0 Then

                            Dim tDs As New DataSet
                            Dim tQuantidade As String = ""
                            While Rst_Ordem_Servico_Materia_Prima_Soma.EOF = False

                                ' CD_FILIAL comes from the detail recordset's current row, which
                                ' is still the first row here. All its rows belong to the same
                                ' order.
                                tDs = Get_Estoque_Produto(CStr(Rst_Ordem_Servico_Materia_Prima_Soma.Fields("CD_MATERIAL").Value), CStr(Rst_Ordem_Servico_Materia_Prima.Fields("CD_FILIAL").Value), "")

                                ' The converted quantity is used when it is positive; otherwise
                                ' the plain quantity is used. Example: NR_QUANTIDADE 2 with
                                ' NR_QUANTIDADE_CONVERTIDA 24 compares 24 with stock, and a
                                ' converted value of 0 falls back to 2.
                                If Rst_Ordem_Servico_Materia_Prima_Soma.Fields("NR_QUANTIDADE_CONVERTIDA").Value > 0 Then
                                    tQuantidade = Rst_Ordem_Servico_Materia_Prima_Soma.Fields("NR_QUANTIDADE_CONVERTIDA").Value
                                Else
                                    tQuantidade = Rst_Ordem_Servico_Materia_Prima_Soma.Fields("NR_QUANTIDADE").Value
                                End If

                                ' The test is strictly greater, so asking for exactly the
                                ' available amount passes. With stock 5, a request of 5 is
                                ' accepted and a request of 6 is a shortage.
                                If CDbl(tQuantidade) > CDbl(tDs.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString) Then
                                    Calcula_Estoque_OS = False
                                    MsgBox("ESTOQUE MATÉRIA PRIMA NÃO DISPONÍVEL!" & vbNewLine & vbNewLine & _
                                           "Matéria Prima: " & Rst_Ordem_Servico_Materia_Prima_Soma.Fields("CD_MATERIAL").Value & " - " & Rst_Ordem_Servico_Materia_Prima_Soma.Fields("DS_MATERIAL").Value & vbNewLine & _
                                           "Quantidade Disponível: " & Format(CDbl(tDs.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "Standard") & vbNewLine & _
                                           "Quantidade Solicitada: " & Format(CDbl(tQuantidade), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    ' Only the first short material is reported. The function then
                                    ' returns False, and the update loop below does not run.
                                    Exit While
                                End If

                                Rst_Ordem_Servico_Materia_Prima_Soma.MoveNext()
                            End While

                        End If
                        ' Setting the variable to Nothing after closing keeps the Finally block
                        ' from touching it again.
                        Rst_Ordem_Servico_Materia_Prima_Soma.Close()
                        Rst_Ordem_Servico_Materia_Prima_Soma = Nothing

                    End If

                End If

                ' Only the summary recordset was advanced during the check, so this loop starts at
                ' the first material line.
                If Calcula_Estoque_OS Then

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque - Matéria Prima."

                    While Rst_Ordem_Servico_Materia_Prima.EOF = False

                        ' Cancelling runs the stock procedure and then deletes this order's ledger
                        ' rows before the lot and warehouse recalculations. Saving runs only the
                        ' procedure and the recalculations.
                        If X_Cancelar Then
                            ' The arguments are company, the fixed origin code 48, order, line
                            ' CD_ID, issue date as six-digit yyMMdd text, branch and material. The
                            ' date is quoted, and the numeric values are concatenated as they come
                            ' from the fields.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_EMPRESA").Value & ", " & _
                                                                            "48," & Rst_Ordem_Servico_Materia_Prima.Fields("CD_ORDEM").Value & ", " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_ID").Value & ", '" & _
                                                                            Format(Rst_Ordem_Servico_Materia_Prima.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_FILIAL").Value & ", " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)

                            ' These deletes filter on origin 48 and the whole order code, not on
                            ' the current line. The first iteration removes all of the order's
                            ' rows, and later iterations find nothing to delete.
                            Dim SQLKardex = "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " & vbTab & vbTab & "WHERE (CD_ORIGEM = 48) AND (CD_LANCAMENTO = " & Cod_Ordem & ")"
                            RepositorioBaseEmpresarial.ObterInstancia.Query(SQLKardex)

                            SQLKardex = "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " & vbTab & vbTab & "WHERE (CD_ORIGEM = 48) AND (CD_LANCAMENTO = " & Cod_Ordem & ")"
                            RepositorioBaseEmpresarial.ObterInstancia.Query(SQLKardex)

                            SQLKardex = "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES WHERE (CD_ORIGEM = 48) AND (CD_LANCAMENTO = " & Cod_Ordem & ")"
                            RepositorioBaseEmpresarial.ObterInstancia.Query(SQLKardex)

                            SQLKardex = "DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO WHERE (CD_ORIGEM = 48) AND (CD_LANCAMENTO = " & Cod_Ordem & ")"
                            RepositorioBaseEmpresarial.ObterInstancia.Query(SQLKardex)

                            ' IsNumeric returns False for a null or blank lot, so lines without a
                            ' lot skip the lot recalculation. The warehouse test below behaves the
                            ' same way.
                            If IsNumeric(Rst_Ordem_Servico_Materia_Prima.Fields("CD_LOTE").Value) Then
                                RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_LOTE").Value & ", " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)
                            End If

                            If IsNumeric(Rst_Ordem_Servico_Materia_Prima.Fields("CD_ALMOXARIFADO").Value) Then
                                RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_ALMOXARIFADO").Value & ", " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)
                            End If

                        Else

                            ' The same stock procedure call as in the cancel branch, with the same
                            ' arguments, but no ledger rows are deleted afterwards.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_EMPRESA").Value & ", " & _
                                                                            "48," & Rst_Ordem_Servico_Materia_Prima.Fields("CD_ORDEM").Value & ", " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_ID").Value & ", '" & _
                                                                            Format(Rst_Ordem_Servico_Materia_Prima.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_FILIAL").Value & ", " & _
                                                                            Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)

                            If IsNumeric(Rst_Ordem_Servico_Materia_Prima.Fields("CD_LOTE").Value) Then
                                RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_LOTE").Value & ", " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)
                            End If

                            If IsNumeric(Rst_Ordem_Servico_Materia_Prima.Fields("CD_ALMOXARIFADO").Value) Then
                                RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_ALMOXARIFADO").Value & ", " & _
                                                                                Rst_Ordem_Servico_Materia_Prima.Fields("CD_MATERIAL").Value)
                            End If
                        End If

                        ' Advancing at the end of each pass processes every material line exactly
                        ' once.
                        Rst_Ordem_Servico_Materia_Prima.MoveNext()

                    End While
                End If
            End If

            ' Reached only when no exception occurred. After an error the Finally block closes it.
            Rst_Ordem_Servico_Materia_Prima.Close()
            Rst_Ordem_Servico_Materia_Prima = Nothing

        Catch ex As Exception
            ' Any exception turns the result to False, even after some stock procedures have
            ' already run for earlier lines.
            Calcula_Estoque_OS = False
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            ' The State checks keep the Finally block from closing a recordset that is already
            ' closed. On the normal path both variables are already Nothing, so nothing happens
            ' here.
            If Rst_Ordem_Servico_Materia_Prima_Soma IsNot Nothing AndAlso Rst_Ordem_Servico_Materia_Prima_Soma.State <> ObjectStateEnum.adStateClosed Then Rst_Ordem_Servico_Materia_Prima_Soma.Close()
            If Rst_Ordem_Servico_Materia_Prima IsNot Nothing AndAlso Rst_Ordem_Servico_Materia_Prima.State <> ObjectStateEnum.adStateClosed Then Rst_Ordem_Servico_Materia_Prima.Close()
        End Try

    End Function

    ''' <summary>
    ''' For each imported row of the current user that is flagged as a service, looks up the ISS
    ''' rate for its material and the given entity, then writes that rate into AL_ISS.
    ''' </summary>
    Public Sub Atualizar_Aliquota_ISS_Importacao_Dados(ByVal Cod_Entidade As String)

        Try

            ' A non-numeric entity code ends the routine before any status message or query.
            If IsNumeric(Cod_Entidade) = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Aliquotas ISS - Serviços."

            Dim Rst_Consulta_Aliquotas_ISS As New ADODB.Recordset
            Dim Sql As String = ""

            Rst_Consulta_Aliquotas_ISS.ActiveConnection = ConexaoBd.CnBanco
            Rst_Consulta_Aliquotas_ISS.CursorLocation = CursorLocationEnum.adUseClient

            ' Filtering on the current user's code leaves other users' rows in the same temporary
            ' table untouched.
            Sql = "SELECT CD_ID, " & _
                  "CD_MATERIAL " & _
                  "FROM DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                  "WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") AND " & _
                  "(X_SERVICO = 1) " & _
                  "ORDER BY CD_ID"
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Consulta_Aliquotas_ISS, Sql)
            Sql = String.Empty

            If Rst_Consulta_Aliquotas_ISS.RecordCount > 0 Then

                ' One TextBox is reused as the output holder, and its Text is read after each
                ' Get_Aliquota_ISS call. Each call overwrites the value left by the previous row.
                Dim tAliquota_ISS As New TextBox

                While Rst_Consulta_Aliquotas_ISS.EOF = False

                    Call Get_Aliquota_ISS(tAliquota_ISS, CStr(Rst_Consulta_Aliquotas_ISS.Fields("CD_MATERIAL").Value), Cod_Entidade)

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Aliquota ISS - Serviços."

                    ' CDbl and CStr use the current culture, so the comma is replaced to give SQL
                    ' a dot decimal. In a comma culture, "2,5" becomes "2.5". Empty or non-numeric
                    ' text makes CDbl throw, and the remaining rows are not updated.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET AL_ISS = " & Replace(CStr(CDbl(tAliquota_ISS.Text)), ",", ".") & " WHERE CD_ID = " & Rst_Consulta_Aliquotas_ISS.Fields("CD_ID").Value)

                    Rst_Consulta_Aliquotas_ISS.MoveNext()

                End While

            End If

            ' Closed whether or not rows were found.
            Rst_Consulta_Aliquotas_ISS.Close()
            Rst_Consulta_Aliquotas_ISS = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the form for the given screen code through CentraMDIFilho. Each case reads one setting
    ''' that chooses the variant, and a non-numeric setting falls back to the full form.
    ''' </summary>
    Public Sub Get_Tela_Padrao(ByVal Cod_Tela As Long)

        'Ordem Código
        '0 - Clientes
        '1 - Orçamento
        '2 - Nota Fiscal

        Dim Res As String = ""

        Try

            ' Codes other than 0, 1 and 2 match no case and open nothing.
            Select Case Cod_Tela
                Case 0 'Tela de Clientes

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Clientes Padrão."

                    'Se nenhuma tela estiver configurada, abre como antes
                    Res = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_CLIENTES_ABRIR", "TBL_USUARIOS", "CD_CODUSUARIO = " & Variaveis.Codigo_Usuario, "", "", False)
                    ' A numeric setting other than 0 or 1 matches neither inner case, so no
                    ' customer form opens. For example, "2" opens nothing.
                    If IsNumeric(Res) Then
                        Select Case Res
                            Case 0
                                Call CentraMDIFilho(frm_Principal, frm_Clientes, 1)
                            Case 1
                                Call CentraMDIFilho(frm_Principal, frm_Clientes_Simplificado, 1)
                        End Select
                    Else
                        Call CentraMDIFilho(frm_Principal, frm_Clientes, 1)
                    End If

                Case 1 'Tela de Orçamento

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Orçamento Padrão."

                    ' Unlike the customer setting, which is stored per user, this setting is read
                    ' per company and branch.
                    Res = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_ORCAMENTO_ABRIR", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
                    If IsNumeric(Res) Then
                        Select Case Res
                            Case 0
                                Call CentraMDIFilho(frm_Principal, frm_Orcamentos, 1)
                            Case 1
                                Call CentraMDIFilho(frm_Principal, frm_Orcamentos_Balcao, 1)
                        End Select
                    Else
                        Call CentraMDIFilho(frm_Principal, frm_Orcamentos, 1)
                    End If

                Case 2 'Tela de Notas Fiscais

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de NF Padrão."

                    Res = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_NOTA_FISCAL_ABRIR", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
                    If IsNumeric(Res) Then
                        ' Only the text "0" opens the invoice form. Any other numeric value opens
                        ' nothing, while a non-numeric value opens the form through the Else
                        ' branch.
                        If Res = "0" Then
                            Call CentraMDIFilho(frm_Principal, frm_Notas_Faturamento, 1)
                        End If
                    Else
                        Call CentraMDIFilho(frm_Principal, frm_Notas_Faturamento, 1)
                    End If

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Copies the entity's PR_DESCONTO_FINANCEIRO onto the invoice identified by Cod_Lancamento.
    ''' When X_Deduzir_Desconto_Financeiro is False, nothing is read or written.
    ''' </summary>
    Public Sub Atualiza_Desconto_Financeiro(ByVal Formulario As Form,
                                      ByVal X_Deduzir_Desconto_Financeiro As Boolean,
                                      ByVal Cod_Entidade As String,
                                      ByVal Cod_Lancamento As String)

        Try

            ' A non-numeric entity code becomes 0, so the lookup filter is still a valid numeric
            ' comparison.
            If IsNumeric(Cod_Entidade) = False Then
                Cod_Entidade = "0"
            End If

            ' A non-numeric invoice code becomes 0, so the UPDATE below targets CD_LANCAMENTO = 0.
            If IsNumeric(Cod_Lancamento) = False Then
                Cod_Lancamento = "0"
            End If

            If X_Deduzir_Desconto_Financeiro Then

                Dim PR_DESCONTO_FINANCEIRO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name,
                                                                          Formulario.Name,
                                                                          "PR_DESCONTO_FINANCEIRO",
                                                                          "TBL_ENTIDADES",
                                                                          "CD_ENTIDADE = " & Cod_Entidade, "", "", False)

                ' A missing or non-numeric percentage is written as 0, which replaces any discount
                ' already stored on the invoice.
                If IsNumeric(PR_DESCONTO_FINANCEIRO) = False Then
                    PR_DESCONTO_FINANCEIRO = "0"
                End If

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Desconto Financeiro."

                ' The same comma-to-dot step as for the ISS rate, so a value such as 1,5 reaches
                ' SQL as 1.5.
                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET PR_DESCONTO_FINANCEIRO = " & Replace(CStr(CDbl(PR_DESCONTO_FINANCEIRO)), ",", ".") & " WHERE CD_LANCAMENTO = " & Cod_Lancamento)
                ' GravarMD5 receives the same row filter and table as the UPDATE. It runs only
                ' after the UPDATE returns, so if the UPDATE throws, it is skipped.
                GravarMD5("CD_LANCAMENTO = " & Cod_Lancamento, "TBL_NOTAS_FATURAMENTO", "")

            End If

        Catch ex As Exception
            ' The calling form's name is passed along, so the error report is tied to the screen
            ' that asked for the update.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

    End Sub


End Module
