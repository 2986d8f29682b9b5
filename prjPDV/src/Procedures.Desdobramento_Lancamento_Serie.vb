' Helper procedures for the POS module. They generate cost-centre split rows for a daily
' current-account entry, build a web proxy from the current user's Windows Internet settings, and
' record, check and read document-number-per-series rows in TBL_LANCAMENTOS_SERIE. They also
' compare stock kardex rows against document items and load ICMS destination rates. Numeric
' arguments in the series and kardex procedures are first passed through
' Numero_Sql_Lancamento_Serie, so text that is not an integer raises an exception that the
' procedure's own Catch hands to Trata_Erros. The series procedures share one convention: origin
' "NFV" keys rows by CD_LANCAMENTO, and any other origin keys them by CD_NOTA.
Imports Mivorio.Empresarial.DBO

Partial Module Procedures

    ''' <summary>
    ''' Inserts split rows into TBL_CUSTOS_DESDOBRADOS for daily entry CodLancamento when the
    ''' financial setting allows it. It finds which source document the entry came from (sales
    ''' invoice, purchase entry or PDV), reads that source's split view, and inserts one row per
    ''' view row.
    ''' </summary>
    Public Sub Gera_Desdobramento_Automatico(ByVal Formulario As System.Windows.Forms.Form, ByVal CodLancamento As Integer)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Geração das Complementares."

            Dim _X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO As Boolean = False
            Dim _X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO As Boolean = False
            Dim ConfiguracoesFinanceiras As New DataSet
            ConfiguracoesFinanceiras = Get_Configuracoes_Financeiras()
            If ConfiguracoesFinanceiras.Tables.Count > 0 Then
                If ConfiguracoesFinanceiras.Tables(0).Rows.Count > 0 Then
                    ' The setting text is converted implicitly to Boolean on assignment. If the
                    ' configuration has no table or no row, both flags stay False and nothing is
                    ' generated.
                    _X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO = CStr(ConfiguracoesFinanceiras.Tables(0).Rows(0).Item("X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO").ToString())
                    _X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO = CStr(ConfiguracoesFinanceiras.Tables(0).Rows(0).Item("X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO").ToString())
                End If
            End If

            If _X_DESDOBRAR_CUSTO_AUTOMATICAMENTE_ORIGEM_LANCAMENTO_DIARIO Then 'Verifica seu há geração de desdobro automático pelo sistema.

                Dim Sql As String = String.Empty

                ' Item counter written to CD_ITEM. It starts at 1 and grows after each inserted
                ' row, so three view rows become items 1, 2 and 3.
                Dim _TOTAL As Integer = 1

                'Variáveis para recupercão de dado de origem
                Dim _CD_ORIGEM As Integer
                Dim _DT_EMISSAO As String = String.Empty
                Dim _CD_CONTA_CORRENTE As String = String.Empty
                Dim _NR_DOCUMENTO As String = String.Empty

                Dim rsLctoDiario = New ADODB.Recordset
                rsLctoDiario.ActiveConnection = ConexaoBd.CnBanco
                rsLctoDiario.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                'Consulta para identificar a origem do Lançamento.
                With rsLctoDiario
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    Sql = "SELECT CD_NOTA_FATURAMENTO, CD_ENTRADA_COMPRA, CD_PDV, DT_LANCAMENTO AS DT_EMISSAO, CD_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = " & CodLancamento
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsLctoDiario, Sql)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        _DT_EMISSAO = rsLctoDiario.Fields("DT_EMISSAO").Value
                        _CD_CONTA_CORRENTE = rsLctoDiario.Fields("CD_CONTA_CORRENTE").Value

                        ' The origin is chosen by the first non-null column in this order: invoice
                        ' gives 0, purchase entry gives 1, PDV gives 2. If all three are null,
                        ' _NR_DOCUMENTO stays empty and the IsNumeric test below skips generation.
                        If Not IsDBNull(rsLctoDiario.Fields("CD_NOTA_FATURAMENTO").Value) Then
                            _NR_DOCUMENTO = rsLctoDiario.Fields("CD_NOTA_FATURAMENTO").Value
                            _CD_ORIGEM = 0
                        ElseIf Not IsDBNull(rsLctoDiario.Fields("CD_ENTRADA_COMPRA").Value) Then
                            _NR_DOCUMENTO = rsLctoDiario.Fields("CD_ENTRADA_COMPRA").Value
                            _CD_ORIGEM = 1
                        ElseIf Not IsDBNull(rsLctoDiario.Fields("CD_PDV").Value) Then
                            _NR_DOCUMENTO = rsLctoDiario.Fields("CD_PDV").Value
                            _CD_ORIGEM = 2
                        End If
                    Else
                        _NR_DOCUMENTO = String.Empty
                    End If

                    rsLctoDiario.Close()
                End With
                rsLctoDiario = Nothing

                ' Generation continues only when a source document number was found; an empty
                ' string from a missing entry or from all-null origins fails IsNumeric.
                If IsNumeric(_NR_DOCUMENTO) Then
                    Dim ConfiguracoesFilial As New DataSet, _NR_REGIME_APURACAO_CUSTOS As Integer
                    ConfiguracoesFilial = Funcoes.Get_Configuracoes_Filial()
                    If ConfiguracoesFilial.Tables.Count > 0 Then
                        If ConfiguracoesFilial.Tables(0).Rows.Count > 0 Then
                            ' Stays 0 when no branch configuration row exists; only the value 2
                            ' adds the schedule fields further down.
                            _NR_REGIME_APURACAO_CUSTOS = CStr(ConfiguracoesFilial.Tables(0).Rows(0).Item("NR_REGIME_APURACAO_CUSTOS").ToString())
                        End If
                    End If

                    Dim rsGeraDesdobra As New ADODB.Recordset
                    rsGeraDesdobra.ActiveConnection = ConexaoBd.CnBanco
                    rsGeraDesdobra.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Dim rsGravaDesdobra As New ADODB.Recordset
                    rsGravaDesdobra.ActiveConnection = ConexaoBd.CnBanco
                    rsGravaDesdobra.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    'Consulta para recuperar informações para desdobramento
                    With rsGeraDesdobra
                        ' _CD_ORIGEM picks both the view and its key column: the purchase view is
                        ' filtered by CD_ENTRADA, the invoice and PDV views by CD_LANCAMENTO.
                        Select Case _CD_ORIGEM
                            Case 0
                                Sql = "SELECT * FROM DBO.SEL_NOTAS_FATURAMENTO_DESDOBRAMENTO_CUSTO_REGIME_CAIXA WHERE CD_LANCAMENTO = " & _NR_DOCUMENTO
                            Case 1
                                Sql = "SELECT * FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_DESDOBRAMENTO_CUSTO_REGIME_CAIXA WHERE CD_ENTRADA = " & _NR_DOCUMENTO
                            Case 2
                                Sql = "SELECT * FROM DBO.SEL_PDV_DESDOBRAMENTO_CUSTO_REGIME_CAIXA WHERE CD_LANCAMENTO = " & _NR_DOCUMENTO
                        End Select

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rsGeraDesdobra, Sql)
                        Sql = String.Empty

                        If .RecordCount > 0 Then
                            While Not rsGeraDesdobra.EOF
                                'Abre o destino
                                With rsGravaDesdobra
                                    ' The destination is reopened for every source row, filtered
                                    ' to CD_LANCAMENTO = 0, and used only as the target of AddNew
                                    ' and Update under a dynamic pessimistic cursor, so each loop
                                    ' pass inserts exactly one row.
                                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                    Sql = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic) 'Propriedades (Cursor, lock, command type/ options)
                                    Sql = String.Empty

                                    .AddNew()

                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                    .Fields("CD_LANCAMENTO").Value = CodLancamento

                                    ' With the setting off, the split date is the server login
                                    ' date; otherwise it is the entry's own DT_LANCAMENTO read
                                    ' above.
                                    If _X_SUGERIR_DATA_LANCAMENTO_DESDOBRO_IGUAL_LCTO = False Then
                                        .Fields("DT_LANCAMENTO").Value = Dt_Servidor_Login
                                    Else
                                        .Fields("DT_LANCAMENTO").Value = _DT_EMISSAO
                                    End If

                                    ' Competence is the month and year of the entry date; for
                                    ' example, an entry dated in March gives "03/" followed by the
                                    ' four-digit year.
                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(_DT_EMISSAO), "MM/yyyy")
                                    .Fields("CD_ITEM").Value = _TOTAL
                                    ' A fixed origin code of 5 and the daily-entries form name
                                    ' mark these rows as generated from the daily-entry screen.
                                    .Fields("CD_ORIGEM").Value = 5
                                    .Fields("CD_CENTRO_CUSTO").Value = rsGeraDesdobra.Fields("CD_CENTRO_CUSTO").Value
                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Financeiro_Lancamentos_Diarios"
                                    .Fields("VL_CUSTO").Value = rsGeraDesdobra.Fields("VL_TOTAL_ITEM").Value
                                    .Fields("NR_PERCENTUAL").Value = rsGeraDesdobra.Fields("PR_DESDOBRADO").Value

                                    ' A null or non-numeric management account is stored as DBNull
                                    ' instead of copying the source value.
                                    If IsNumeric(rsGeraDesdobra.Fields("CD_CONTA_GERENCIAL").Value) Then
                                        .Fields("CD_CONTA_GERENCIAL").Value = rsGeraDesdobra.Fields("CD_CONTA_GERENCIAL").Value
                                    Else
                                        .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value
                                    End If

                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                                    ' Only under regime 2 does the row also get emission and due
                                    ' dates equal to the entry date, the entry's current account,
                                    ' and a single installment numbered 1 of 1.
                                    If _NR_REGIME_APURACAO_CUSTOS = 2 Then 'Planilhado
                                        .Fields("DT_EMISSAO").Value = _DT_EMISSAO
                                        .Fields("DT_VENCIMENTO").Value = _DT_EMISSAO
                                        .Fields("CD_CONTA_CORRENTE").Value = _CD_CONTA_CORRENTE
                                        .Fields("NR_PARCELAS").Value = 1
                                        .Fields("NR_PARCELA").Value = 1
                                        .Fields("CD_ITEM_PARCELA").Value = 1
                                    End If

                                    .Update()
                                End With
                                _TOTAL = _TOTAL + 1
                                rsGeraDesdobra.MoveNext()
                            End While
                        End If

                    End With
                    ' Each recordset is closed only if it is open, because rsGravaDesdobra is
                    ' never opened when the view returns no rows.
                    If rsGeraDesdobra.State = ADODB.ObjectStateEnum.adStateOpen Then rsGeraDesdobra.Close()
                    rsGeraDesdobra = Nothing
                    If rsGravaDesdobra.State = ADODB.ObjectStateEnum.adStateOpen Then rsGravaDesdobra.Close()
                    rsGravaDesdobra = Nothing
                End If
            End If
        Catch Excecao As Exception
            ' Any error, including a failed Boolean or date conversion, is passed to Trata_Erros
            ' and not rethrown; rows already saved by earlier Update calls remain in the table.
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WebProxy from the current user's Internet Settings registry key and returns Nothing
    ''' when ProxyEnable is not 1.
    ''' </summary>
    Public Function Get_Proxy() As System.Net.WebProxy
        Dim wp As Net.WebProxy = Nothing
        Dim addrProxy As String
        Dim portaProxy As Integer

        Dim ChaveProxy As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", False)

        If (ChaveProxy.GetValue("ProxyEnable") = 1) Then
            ' Primeiro, pegue o valor assim: 1.2.3.4:9999
            Dim d = Split(ChaveProxy.GetValue("ProxyServer"), ":")
            ' Então extraia os dados para duas variáveis
            addrProxy = d(0) ' Isso = 1.2.3.4
            portaProxy = CInt(d(1)) ' Isso =  9999

            Dim proxyObject As New Net.WebProxy(addrProxy, portaProxy)
            Dim Credentials As Net.NetworkCredential

            ' When the configuration asks for a proxy password and no user is stored yet, the
            ' modal frm_Senha_Proxy is shown before the user and password are read from Variaveis.
            If Variaveis.X_Solicitar_Senha_Internet_Proxy AndAlso Variaveis.Ds_Usuario_Internet_Proxy = "" Then frm_Senha_Proxy.ShowDialog()

            ' Credentials, with an empty domain, are attached only when a user name is present;
            ' otherwise the proxy is returned without credentials.
            If Variaveis.Ds_Usuario_Internet_Proxy <> "" Then
                Credentials = New Net.NetworkCredential(Variaveis.Ds_Usuario_Internet_Proxy, Variaveis.Ds_Senha_Internet_Proxy, "")
                proxyObject.Credentials = Credentials
            End If

            wp = proxyObject

        End If

        ' The key is closed whether or not a proxy was built.
        ChaveProxy.Close()

        Get_Proxy = wp

    End Function

    ''' <summary>
    ''' Inserts one TBL_LANCAMENTOS_SERIE row linking a series and document number to an entry or
    ''' note, stamped with the current user and this machine's name as terminal.
    ''' </summary>
    Public Sub Gravar_Lancamento_Serie(ByVal Serie As String, ByVal Documento As String, ByVal Origem As String, ByVal Lancamento As String, ByVal CodEmpresa As String, ByVal CodFilial As String)
        Try

            ' Each numeric argument is parsed as an integer and re-rendered, so " 0015 " becomes
            ' "15". Text that is not an integer throws before the insert, so nothing is written.
            CodEmpresa = Numero_Sql_Lancamento_Serie(CodEmpresa)
            CodFilial = Numero_Sql_Lancamento_Serie(CodFilial)
            Serie = Numero_Sql_Lancamento_Serie(Serie)
            Documento = Numero_Sql_Lancamento_Serie(Documento)
            Lancamento = Numero_Sql_Lancamento_Serie(Lancamento)

            ' "NFV" stores Lancamento in CD_LANCAMENTO and any other origin stores it in CD_NOTA;
            ' Retorna_Chave_Lancamento_Serie reads rows back with the same split.
            If Origem = "NFV" Then
                RepositorioBaseEmpresarial.ObterInstancia.Query(" INSERT INTO dbo.TBL_LANCAMENTOS_SERIE " &
                                                                "(   CD_EMPRESA,          CD_FILIAL,         CD_SERIE,     NR_DOCUMENTO,     CD_LANCAMENTO,       CD_USUARIO ,           DS_TERMINAL) " &
                                                                " VALUES                        (        " & CodEmpresa & ", " & CodFilial & " , " & Serie & "," & Documento & ", " & Lancamento & ", " & Codigo_Usuario & ", '" & My.Computer.Name & "' )")
            Else
                RepositorioBaseEmpresarial.ObterInstancia.Query(" INSERT INTO dbo.TBL_LANCAMENTOS_SERIE " &
                                                                "(   CD_EMPRESA,          CD_FILIAL,          CD_SERIE,     NR_DOCUMENTO,     CD_NOTA,       CD_USUARIO ,           DS_TERMINAL) " &
                                                                " VALUES                              (  " & CodEmpresa & ", " & CodFilial & " , " & Serie & "," & Documento & ", " & Lancamento & ", " & Codigo_Usuario & ", '" & My.Computer.Name & "' )")

            End If

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a TBL_LANCAMENTOS_SERIE row already has the same company, branch, series
    ''' and document number.
    ''' </summary>
    Public Function Busca_Duplicidade_Lancamento_Serie(ByVal Serie As String, ByVal Documento As String, ByVal Origem As String, ByVal Lancamento As String, ByVal CodEmpresa As String, ByVal CodFilial As String) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Duplicidade do Número de Documento."

            Dim rs = New ADODB.Recordset
            Dim Sql As String = ""
            Dim Existe As Boolean = True

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                Sql = " SELECT COUNT(*) AS QTD " &
                      "FROM  DBO.TBL_LANCAMENTOS_SERIE " &
                      "WHERE CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(CodEmpresa) & "  AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(CodFilial) & " AND CD_SERIE =  " & Numero_Sql_Lancamento_Serie(Serie) & " AND NR_DOCUMENTO = " & Numero_Sql_Lancamento_Serie(Documento)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' COUNT(*) returns one row, so this test decides the result: QTD 2 gives True,
                    ' QTD 0 gives False.
                    If CDbl(rs.Fields("QTD").Value) > 0 Then
                        Existe = True
                    Else
                        Existe = False
                    End If
                Else
                    Existe = False
                End If

                rs.Close()
            End With
            rs = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            ' If an exception is caught, the function name is never assigned, so the caller
            ' receives the Boolean default False.
            Busca_Duplicidade_Lancamento_Serie = Existe
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Writes the access key and status onto every series row matching company, branch, series and
    ''' document; if no row matches, the update changes nothing.
    ''' </summary>
    Public Sub Atualiza_Chave_Lancamento_Serie(ByVal Serie As String, ByVal Documento As String, ByVal ChaveNFe As String, ByVal StatusNFe As String, ByVal CodEmpresa As String, ByVal CodFilial As String)

        Try
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Chave de Acesso."
            ' Quotes in the key are doubled to keep the literal intact.
            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_LANCAMENTOS_SERIE SET NR_CHAVE_NFE = '" & Replace(ChaveNFe, "'", "''") & "', CD_STATUS_NFE = " & Numero_Sql_Lancamento_Serie(StatusNFe) & " WHERE CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(CodEmpresa) & " AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(CodFilial) & " AND CD_SERIE = " & Numero_Sql_Lancamento_Serie(Serie) & " AND NR_DOCUMENTO = " & Numero_Sql_Lancamento_Serie(Documento))
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same lookup as Busca_Duplicidade_Lancamento_Serie and, when a row exists, shows a
    ''' warning with the first matching row's document and entry numbers; nothing is returned to the
    ''' caller.
    ''' </summary>
    Public Sub Exibe_Duplicidade_Lancamento_Serie(ByVal Serie As String, ByVal Documento As String, ByVal Origem As String, ByVal Lancamento As String, ByVal CodEmpresa As String, ByVal CodFilial As String)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Duplicidade do Número de Documento."

            Dim rs = New ADODB.Recordset
            Dim Sql As String = ""

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                Sql = " SELECT *  FROM  DBO.TBL_LANCAMENTOS_SERIE WHERE CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(CodEmpresa) & "  AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(CodFilial) & " AND CD_SERIE =  " & Numero_Sql_Lancamento_Serie(Serie) & " AND NR_DOCUMENTO = " & Numero_Sql_Lancamento_Serie(Documento)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' The entry shown is CD_LANCAMENTO when filled and CD_NOTA otherwise,
                    ' following the NFV/other split used when the row was recorded.
                    MsgBox("A T E N Ç Ã O ! " & vbCrLf &
                           "Existe um documento com número IGUAL ao que esta sendo faturado: " & vbCrLf &
                           "Número do Documento: " & .Fields("NR_DOCUMENTO").Value & vbCrLf &
                           "Numero do Lançamento: " & IIf(Not IsDBNull(.Fields("CD_LANCAMENTO").Value), .Fields("CD_LANCAMENTO").Value, .Fields("CD_NOTA").Value) & vbCrLf &
                           "INFORME O ADMINISTRADOR O SISTEMA!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If

                rs.Close()
            End With

            rs = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored access key and status of an entry through the ByRef parameters; if no row
    ''' is found they are left exactly as the caller passed them.
    ''' </summary>
    Public Sub Retorna_Chave_Lancamento_Serie(ByVal Origem As String, ByVal Lancamento As String, ByRef NrChave As String, ByRef StatusNFe As String, ByVal CodEmpresa As String, ByVal CodFilial As String)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Existencia de Chave de Acesso para o Lançamento atual."

            Dim rs = New ADODB.Recordset
            Dim Sql As String = ""

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' "NFV" searches by CD_LANCAMENTO and any other origin by CD_NOTA, matching how
                ' Gravar_Lancamento_Serie stored the row.
                If Origem = "NFV" Then
                    Sql = " SELECT *  FROM  DBO.TBL_LANCAMENTOS_SERIE WHERE CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(CodEmpresa) & "  AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(CodFilial) & " AND CD_LANCAMENTO =  " & Numero_Sql_Lancamento_Serie(Lancamento)
                Else
                    Sql = " SELECT *  FROM  DBO.TBL_LANCAMENTOS_SERIE WHERE CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(CodEmpresa) & "  AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(CodFilial) & " AND CD_NOTA =  " & Numero_Sql_Lancamento_Serie(Lancamento)
                End If

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", rs, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    ' Only the first matching row is read, and a database null becomes an empty
                    ' string.
                    NrChave = If(IsDBNull(.Fields("NR_CHAVE_NFE").Value), "", .Fields("NR_CHAVE_NFE").Value)
                    StatusNFe = If(IsDBNull(.Fields("CD_STATUS_NFE").Value), "", .Fields("CD_STATUS_NFE").Value)
                End If

                rs.Close()
            End With

            rs = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the number of item rows in the source document equals the number of kardex
    ''' stock rows for the same entry, company, branch and origin code.
    ''' </summary>
    Public Function Verifica_Linha_Kardex_Estoque(ByVal Ds_Origem As String, ByVal Cd_Lancamento As String, ByVal Cd_Origem As String, ByRef Cd_Empresa As String, ByRef Cd_Filial As String) As Boolean
        Try
            Dim Sql As String = String.Empty
            Dim Kardex_Count As Long = 0
            Dim Movto_Count As Long = 0

            ' A blank Ds_Origem skips both counts, leaving both at 0, so the result is True.
            If Trim(Ds_Origem) <> "" Then
                Cd_Lancamento = Numero_Sql_Lancamento_Serie(Cd_Lancamento)
                Cd_Origem = Numero_Sql_Lancamento_Serie(Cd_Origem)
                If Ds_Origem = "PDV" Then
                    Movto_Count = Busca_Count("TBL_PDV_ITENS", "CD_PDV = " & Cd_Lancamento)
                    ' The PDV branch filters by the session's Codigo_Empresa and Codigo_Filial,
                    ' while the other branch uses the normalized Cd_Empresa and Cd_Filial
                    ' parameters.
                    Kardex_Count = Busca_Count("TBL_MATERIAIS_KARDEX_ESTOQUE", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_ORIGEM = " & Cd_Origem)
                Else
                    ' "NFV" counts TBL_NOTAS_FATURAMENTO_ITENS by CD_LANCAMENTO; any other non-PDV
                    ' origin counts TBL_NOTAS_EMITIDAS_ITENS by CD_NOTA.
                    Movto_Count = Busca_Count(IIf(Ds_Origem.Equals("NFV"), "TBL_NOTAS_FATURAMENTO_ITENS", "TBL_NOTAS_EMITIDAS_ITENS"), IIf(Ds_Origem.Equals("NFV"), "CD_LANCAMENTO", "CD_NOTA") & " = " & Cd_Lancamento)
                    Kardex_Count = Busca_Count("TBL_MATERIAIS_KARDEX_ESTOQUE", "CD_LANCAMENTO = " & Cd_Lancamento & " AND CD_EMPRESA = " & Numero_Sql_Lancamento_Serie(Cd_Empresa) & " AND CD_FILIAL = " & Numero_Sql_Lancamento_Serie(Cd_Filial) & " AND CD_ORIGEM = " & Cd_Origem)
                End If
            End If

            ' The first "=" assigns and the second compares: 5 items and 5 kardex rows give True,
            ' 5 and 4 give False. After a caught exception the function returns False.
            Verifica_Linha_Kardex_Estoque = Kardex_Count = Movto_Count
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Loads the destination and sender ICMS percentages for the current server year into the
    ''' module-level Grupo_Tributacao_ICMS_ variables.
    ''' </summary>
    Public Sub Get_Grupo_Tributacao_ICMS_Destinatario()
        Try
            'Zera as variáveis
            Dim rs = New ADODB.Recordset
            Dim Sql As String = ""
            Dim DsDataEmissao As String = Busca_DataHora_Servidor(1)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grupo Tributação ICMS Destinatário..."

            With rs
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' Mid takes characters 7 to 10 of the server date text, which is the year when the
                ' text is in dd/MM/yyyy form.
                Sql = "SELECT NR_ANO_EMISSAO, PR_ICMS_DESTINO, PR_ICMS_REMETENTE FROM DBO.TBL_GRUPO_TRIBUTACAO_ICMS_UF_DESTINATARIO WHERE NR_ANO_EMISSAO = " & Mid(DsDataEmissao, 7, 4)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedures", rs, Sql)
                Sql = String.Empty

                ' When no row exists for the year, both percentage variables keep whatever values
                ' they held before.
                If .RecordCount > 0 Then
                    Grupo_Tributacao_ICMS_PR_ICMS_Destino = rs.Fields("PR_ICMS_DESTINO").Value
                    Grupo_Tributacao_ICMS_PR_ICMS_Remetente = rs.Fields("PR_ICMS_REMETENTE").Value
                End If

                rs.Close()
            End With

            rs = Nothing

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes integer text for SQL by parsing it as Long with invariant culture and formatting
    ''' it back. NumberStyles.Integer allows surrounding whitespace and a leading sign, so "-07"
    ''' becomes "-7". Decimals, thousands separators, empty text or values beyond the Long range
    ''' throw instead.
    ''' </summary>
    Private Function Numero_Sql_Lancamento_Serie(ByVal Valor As String) As String
        Return Long.Parse(Valor, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
