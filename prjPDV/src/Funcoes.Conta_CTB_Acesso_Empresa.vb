' Helper routines for the shared Funcoes module of an ADO-backed point-of-sale app. They create or
' rename a customer's account in the company chart of accounts, look up a federal activity code,
' build a filial filter fragment, fill in a quantity discount, check closed accounting periods,
' check a user's access to a company or filial, and read company and PDV flags. The routines share
' module-level state such as CnBanco, Codigo_Empresa, Codigo_Usuario and the Variaveis settings,
' and they build SQL by string concatenation. Each catches its own exceptions and hands them to
' Trata_Erros, so callers get a default or partial result instead of an exception.
Imports System.Data.SqlClient
Imports System.Security.Cryptography

Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Design
Imports System.Reflection
Imports System.Resources
Imports System.Text.RegularExpressions

Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Utilitarios


Partial Module Funcoes


    ''' <summary>
    ''' Makes sure the customer has an analytic account (X_ATRIBUTO = 1) in the logged company's
    ''' chart of accounts. It reads the chart configuration, then looks for an existing account. If
    ''' none exists, it inserts one under the next free code. If a domestic account already exists,
    ''' it may rename it. Returns True on success. It returns False, the function's unassigned
    ''' default, when the configuration is missing, the code range is full, or an exception occurs.
    ''' </summary>
    Public Function Gera_Conta_CTB_Clientes(ByVal Cnpj As String, ByVal NomeConta As String, ByVal X_Conta_Estrangeira As Boolean, ByVal Cd_Entidade As String) As Boolean

        Try

            Dim vConf_Contabil As Recordset
            Dim vSql As String
            Dim vClassificacao As String
            Dim vInicial As Long
            Dim vFinal As Long

            vConf_Contabil = New Recordset
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
            ' When this company flag is set, domestic accounts are matched on the first 10
            ' characters of the CPF/CNPJ rather than the whole number. The same prefix rule is
            ' used in the lookup and in the rename further down.
            Dim vX_usa_Conta_CTB_MatrizFilial As Boolean = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "X_USA_CONTA_CTB_MATRIZ_FILIAL", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)


            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração do Plano de Contas."

            With vConf_Contabil
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                vSql = "SELECT * FROM DBO.TBL_CONTABIL_PLANO_CONTAS_CONFIGURACAO WHERE (CD_EMPRESA = " & Codigo_Empresa & ")"

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConf_Contabil, vSql)
                vSql = String.Empty

                ' Without a configuration row, no classification or code range can be chosen, so
                ' the routine stops here and returns False.
                If .RecordCount = 0 Then

                    MsgBox("Nenhuma Configuração de Contas Contábeis Encontrada para a Empresa Logada.", MsgBoxStyle.Critical, My.Application.Info.Title)

                    .Close()
                    Exit Function

                Else

                    If X_Conta_Estrangeira = False Then
                        ' The classification is wrapped in quotes here, so the INSERT below can
                        ' concatenate it directly as a SQL literal.
                        vClassificacao = "'" & .Fields("DS_CLASSIFICACAO_CLIENTE").Value & "'"
                    Else
                        vClassificacao = "'" & .Fields("DS_CLASSIFICACAO_EXTERIOR").Value & "'"
                    End If

                    ' When the initial code is not numeric (for example Null), vInicial and vFinal
                    ' stay 0. That later selects the unbounded numbering branch instead of a
                    ' configured range.
                    If IsNumeric(.Fields("CD_CONTA_CTB_CLIENTE_INICIAL").Value) = True Then
                        vInicial = .Fields("CD_CONTA_CTB_CLIENTE_INICIAL").Value
                        vFinal = .Fields("CD_CONTA_CTB_CLIENTE_FINAL").Value
                    End If

                End If

                .Close()

            End With

            vConf_Contabil = Nothing

            Dim vConsulta_Conta_Ctb_Existe As Recordset

            vConsulta_Conta_Ctb_Existe = New Recordset
            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Cliente já possui conta no plano de contas da empresa logada."

            With vConsulta_Conta_Ctb_Existe
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If X_Conta_Estrangeira = False Then 'verificando apenas se for cliente pessoa do brasil

                    If vX_usa_Conta_CTB_MatrizFilial = True Then
                        ' SUBSTRING(x, 0, 11) in SQL Server yields the first 10 characters, which
                        ' lines up with Mid(Cnpj, 1, 10). For example, "12345678000100" becomes
                        ' "1234567800" on both sides.
                        vSql = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '" & Replace(Mid(Cnpj, 1, 10), "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                    Else
                        vSql = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '" & Replace(Cnpj, "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"
                    End If

                Else

                    ' Foreign accounts are identified by the entity code, because that is the key
                    ' stored by the foreign INSERT below.
                    vSql = "SELECT CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_ENTIDADE = '" & Replace(Cd_Entidade, "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")"

                End If

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta_Conta_Ctb_Existe, vSql)
                vSql = String.Empty

                ' No existing account was found, so a new account code must be allocated and
                ' inserted.
                If .RecordCount = 0 Then

                    Dim vConsulta_Conta_Ctb As Recordset
                    Dim vCodigo_Conta_Ctb As Integer

                    vConsulta_Conta_Ctb = New Recordset

                    With vConsulta_Conta_Ctb
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Bounded numbering uses the highest code already inside the configured
                        ' range. With a range of 1000–1999: if the highest code is 1042, the new
                        ' code is 1043; if no code is in range, the new code is 1000; if 1999 is
                        ' already used, the routine refuses.
                        If vInicial > 0 Then

                            vSql = "SELECT CD_EMPRESA, CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = (SELECT MAX(CD_CONTA) AS CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_1 WHERE (CD_EMPRESA = " & Codigo_Empresa & " AND CD_CONTA BETWEEN " & vInicial & " AND " & vFinal & ") GROUP BY CD_EMPRESA))"
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta_Conta_Ctb, vSql)
                            vSql = String.Empty

                            If .RecordCount = 0 Then
                                vCodigo_Conta_Ctb = vInicial
                            Else

                                ' The MAX is restricted to the range, so reaching vFinal exactly
                                ' is the only way the range can be full. Both recordsets are
                                ' closed before the early exit.
                                If .Fields("CD_CONTA").Value = vFinal Then
                                    MsgBox("Não Foi Possível Gerar a Conta Contábil do Cliente!" & vbNewLine & "O Limite da Configuração Inicial/Final excedeu o Limite.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    .Close()
                                    vConsulta_Conta_Ctb_Existe.Close()
                                    Exit Function
                                Else
                                    vCodigo_Conta_Ctb = .Fields("CD_CONTA").Value + 1
                                End If

                            End If

                        Else

                            ' With no configured range, the new code is simply one past the
                            ' company's highest existing code, regardless of account type or
                            ' level.
                            vSql = "SELECT CD_EMPRESA, CD_CONTA, DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = (SELECT MAX(CD_CONTA) AS CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_1 WHERE (CD_EMPRESA = " & Codigo_Empresa & ") GROUP BY CD_EMPRESA))"
                            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta_Conta_Ctb, vSql)
                            vSql = String.Empty

                            vCodigo_Conta_Ctb = .Fields("CD_CONTA").Value + 1

                        End If

                        If X_Conta_Estrangeira = False Then
                            ' New domestic accounts are created at level 5 with nature 'D', and
                            ' the current user is recorded as both creator and updater.
                            ' Apostrophes are stripped from the account name but doubled in the
                            ' CPF/CNPJ, so the name is stored slightly altered.
                            CnBanco.Execute("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,     CD_CONTA,          CD_EMPRESA,             NR_NIVEL,     NR_NATUREZA,  CD_USUARIO,             CD_USUARIOAT,            DS_CONTA,                             DS_CLASSIFICACAO,        Nr_CPFCNPJ) VALUES                                   (" & 1 & ",  " & vCodigo_Conta_Ctb & ", " & Codigo_Empresa & ", " & 5 & ",  'D',  " & Codigo_Usuario & ", " & Codigo_Usuario & ", '" & Replace(NomeConta, "'", "") & "', " & vClassificacao & ", '" & Replace(Cnpj, "'", "''") & "')")
                        Else
                            ' Foreign accounts also store Cd_Entidade, so a later call finds them
                            ' through the entity-code lookup instead of creating a duplicate.
                            CnBanco.Execute("INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS(X_ATRIBUTO,     CD_CONTA,          CD_EMPRESA,             NR_NIVEL,     NR_NATUREZA,  CD_USUARIO,             CD_USUARIOAT,            DS_CONTA,                             DS_CLASSIFICACAO,        Nr_CPFCNPJ,   CD_ENTIDADE) VALUES                                   (" & 1 & ",  " & vCodigo_Conta_Ctb & ", " & Codigo_Empresa & ", " & 5 & ",  'D',  " & Codigo_Usuario & ", " & Codigo_Usuario & ", '" & Replace(NomeConta, "'", "") & "', " & vClassificacao & ", '" & Replace(Cnpj, "'", "''") & "','" & Replace(Cd_Entidade, "'", "''") & "')")
                        End If


                        .Close()

                    End With

                    vConsulta_Conta_Ctb = Nothing
                    vCodigo_Conta_Ctb = 0

                ElseIf X_Conta_Estrangeira = False Then

                    ' An existing domestic account is renamed only when the global
                    ' X_Atualizar_Conta_Contabil setting is on. Existing foreign accounts are
                    ' never changed.
                    If Variaveis.X_Atualizar_Conta_Contabil = True Then

                        If vX_usa_Conta_CTB_MatrizFilial = True Then
                            ' This uses the same 10-character prefix as the lookup, so every
                            ' matching account with X_ATRIBUTO = 1 receives the new name.
                            CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '" & Replace(NomeConta, "'", "") & "' WHERE (SUBSTRING(NR_CPFCNPJ, 0, 11) = '" & Replace(Mid(Cnpj, 1, 10), "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")")
                        Else
                            CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_PLANO_CONTAS SET DS_CONTA = '" & Replace(NomeConta, "'", "") & "' WHERE (NR_CPFCNPJ = '" & Replace(Cnpj, "'", "''") & "') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Codigo_Empresa & ")")
                        End If

                    End If

                End If

                .Close()

            End With

            vConsulta_Conta_Ctb_Existe = Nothing
            vClassificacao = String.Empty

            ' True is also returned when the account already existed and nothing was written.
            Gera_Conta_CTB_Clientes = True

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns CD_ATIVIDADE_FEDERAL for a CNAE number. It returns an empty string for blank input,
    ''' when no row matches, or after an error.
    ''' </summary>
    Public Function Busca_Atividade_Federal(ByVal Cod_CNAE As String) As String

        Try

            If Trim(Cod_CNAE) = "" Then
                Return ""
            End If

            Dim vConsulta As Recordset
            Dim vSql As String
            Dim vCidade_Brasil As String = ""

            vConsulta = New Recordset

            With vConsulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Buscando Cidade pelo Código da Rais."

                vSql = "SELECT CD_ATIVIDADE_FEDERAL FROM DBO.TBL_ATIVIDADE_FEDERAL WHERE NR_CNAE = '" & Replace(Cod_CNAE, "'", "''") & "'"
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta, vSql)
                vSql = String.Empty

                ' If several rows share the CNAE, only the first row read is used.
                If .RecordCount > 0 Then vCidade_Brasil = .Fields("CD_ATIVIDADE_FEDERAL").Value

                .Close()

            End With

            vConsulta = Nothing

            Return vCidade_Brasil

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns a SQL fragment that starts with " AND", for appending to an entity query's WHERE
    ''' clause; it is empty when filial validation is off. An entity matches when it has no filial,
    ''' exactly the current filial, or the current filial inside a semicolon list. For example, with
    ''' filial 3, "1;3;7" becomes ";1;3;7;" and matches "%;3;%", while "13" becomes ";13;" and does
    ''' not match.
    ''' </summary>
    Public Function Get_Filtro_Entidade_Filial(ByVal Formulario As Form)

        Dim vRetorno As String = ""

        Try

            If Variaveis.X_Validar_Clientes_Filial = True Then
                vRetorno = " AND (DS_FILIAL_ENTIDADE IS NULL OR DS_FILIAL_ENTIDADE = '' OR DS_FILIAL_ENTIDADE = '" & Variaveis.Codigo_Filial & "' OR ';' + DS_FILIAL_ENTIDADE + ';' LIKE '%;" & Variaveis.Codigo_Filial & ";%')"
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name,
                             Formulario.Name, Nothing)
        End Try

        Return vRetorno

    End Function

    ''' <summary>
    ''' Looks up the percentage for the quantity tier of a material and writes it into Pr_Desconto.
    ''' When no tier matches, both the percentage and the value controls are set to 0. Non-numeric
    ''' or non-positive inputs exit early and leave both controls unchanged.
    ''' </summary>
    Public Sub Get_Desconto_Quantidade(ByVal Cd_Material As String, ByVal Nr_Quantidade As String, ByVal Vl_Unitario As String, ByVal Vl_Desconto As Windows.Forms.Control, ByVal Pr_Desconto As Windows.Forms.Control)

        Try

            If IsNumeric(Cd_Material) = False Then Exit Sub
            If IsNumeric(Nr_Quantidade) = False Then Exit Sub
            If IsNumeric(Vl_Unitario) = False Then Exit Sub
            If CDbl(Nr_Quantidade) <= 0 Then Exit Sub
            If CDbl(Vl_Unitario) <= 0 Then Exit Sub

            ' The quantity goes through CDbl and then has its comma replaced by a dot, so a
            ' comma-decimal culture still produces a valid SQL number: "2,5" becomes "2.5". Tier
            ' bounds are inclusive because of BETWEEN.
            Dim vRetorno = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT PR_DESCONTO FROM DBO.TBL_MATERIAIS_DESCONTO_QUANTIDADE WHERE (CD_MATERIAL = " & Cd_Material & ") AND (" & Replace(CDbl(Nr_Quantidade), ",", ".") & " BETWEEN NR_QUANTIDADE AND NR_QUANTIDADE_FINAL)")

            If Not vRetorno Is Nothing Then
                Pr_Desconto.Text = vRetorno.PR_DESCONTO
            Else
                Pr_Desconto.Text = 0
                Vl_Desconto.Text = 0
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name,
                             Vl_Desconto.FindForm.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the in-memory list Variaveis.Lista_Fechamento_Periodo_Contabil rather than the
    ''' database. It returns True, after warning the user, when the date falls in a closed period
    ''' for this company and filial. An invalid date returns False without a message.
    ''' </summary>
    Public Function Get_Situacao_Periodo_Contabil_Fiscal(ByVal Cod_Empresa As Integer, ByVal Cod_Filial As Integer, ByVal Dt_Lancamento As String) As Boolean

        Dim vRetorno As Boolean = False

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Periodo Contábil."

            If Not IsDate(Dt_Lancamento) Then Exit Function

            ' The date is normalized to the dd/MM/yyyy form before it is compared with each
            ' period's bounds.
            Dt_Lancamento = Format(CDate(Dt_Lancamento), "dd/MM/yyyy")

            Dim vQuery = From obj In Variaveis.Lista_Fechamento_Periodo_Contabil
                         Where obj.Cd_Empresa = Cod_Empresa And
                         obj.Cd_Filial = Cod_Filial And
                         obj.Dt_Inicial <= Dt_Lancamento And
                         obj.Dt_Final >= Dt_Lancamento

            ' Only the first matching period decides the result, even when several periods overlap
            ' the date.
            If vQuery.Count > 0 Then
                vRetorno = vQuery(0).X_Periodo_Fechado
            End If

            If vRetorno = True Then

                MsgBox("ATENÇÃO!" & vbNewLine &
                       "A Data Informada encontra-se dentro do Período Contábil/Fiscal Fechado para esta Empresa / Filial." & vbNewLine &
                       "Verifique as configurações pelo Menu: " & vbNewLine &
                       " [Gerenciador de Empresas / Configuração do Período Contábil/Fiscal]",
                       MsgBoxStyle.Information, My.Application.Info.Title)

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

        Return vRetorno

    End Function

    ''' <summary>
    ''' Checks access at group level when the user has a numeric group code, and at user level
    ''' otherwise. A non-numeric company code skips the query and is reported as no access.
    ''' </summary>
    Public Function Verifica_Acesso_Empresa(ByVal Cd_Empresa As String) As Boolean
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Acesso a Empresa."

            Dim vRetorno As Boolean = False
            Dim vQuery As String = ""
            Dim vCd_Empresa As Long

            If Long.TryParse(Cd_Empresa, vCd_Empresa) Then

                If IsNumeric(Cod_Grupo_Usuario) Then
                    vQuery = "SELECT 1 FROM DBO.TBL_USUARIOS_GRUPO_ACESSOS_EMPRESAS WHERE CD_EMPRESA = " & vCd_Empresa & " AND CD_GRUPO = " & Cod_Grupo_Usuario
                Else
                    vQuery = "SELECT 1 FROM DBO.TBL_USUARIOS_ACESSOS_EMPRESAS WHERE CD_EMPRESA = " & vCd_Empresa & " AND CD_USUARIO = " & Codigo_Usuario
                End If

                ' The query selects the constant 1 for a matching row, and that value is read here
                ' as a Boolean.
                vRetorno = retornarValorConsulta(Of Boolean)(vQuery, False, False)

            End If

            If vRetorno = False Then
                MsgBox("Usuário não possui Acesso a Empresa Atual.", MsgBoxStyle.Exclamation,
                       My.Application.Info.Title)
            End If

            frm_Principal.st_Status.Text = "Pronto."

            Return vRetorno

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same group-or-user rule as Verifica_Acesso_Empresa, but through an ADO recordset
    ''' whose row count decides the result.
    ''' </summary>
    Public Function Verifica_Acesso_Filial(ByVal Cd_Filial As String) As Boolean
        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Acesso a Filial."

            Dim vConsulta As Recordset
            Dim vRecord As Boolean = False
            Dim vSql As String = ""
            Dim vCd_Filial As Long

            ' An unparseable filial code gets the same message and result as a filial the user
            ' cannot access.
            If Not Long.TryParse(Cd_Filial, vCd_Filial) Then
                MsgBox("Usuário não possui Acesso a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                frm_Principal.st_Status.Text = "Pronto."
                Return False
            End If

            vConsulta = New Recordset

            With vConsulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If IsNumeric(Cod_Grupo_Usuario) Then
                    vSql = "SELECT * FROM DBO.TBL_USUARIOS_GRUPO_ACESSOS_FILIAIS WHERE CD_FILIAL = " & vCd_Filial & " AND CD_GRUPO = " & Cod_Grupo_Usuario
                Else
                    vSql = "SELECT * FROM DBO.TBL_USUARIOS_ACESSOS_FILIAIS WHERE CD_FILIAL = " & vCd_Filial & " AND CD_USUARIO = " & Codigo_Usuario
                End If

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta, vSql)
                vSql = String.Empty

                If .RecordCount <= 0 Then
                    MsgBox("Usuário não possui Acesso a Filial Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    vRecord = False
                Else
                    vRecord = True
                End If

                .Close()

            End With

            vConsulta = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            Return vRecord

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns the company's automatic-account flag. It returns False when the company row is
    ''' missing, and also after an error, because the catch path never assigns a return value.
    ''' </summary>
    Public Function VerificaEmpresaGeraContaCtbAutomatica() As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Gera Conta Contábil Automática."

            Dim vSql As String = ""
            Dim vRGerar As Boolean = False
            Dim vConsulta As Recordset

            vConsulta = New Recordset

            With vConsulta
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                vSql = "SELECT X_GERA_CONTA_CTB_AUTOMATICA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa & ""
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "", vConsulta, vSql)
                vSql = String.Empty

                If .RecordCount > 0 Then
                    vRGerar = .Fields("X_GERA_CONTA_CTB_AUTOMATICA").Value
                End If

                .Close()

            End With

            vConsulta = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            Return vRGerar
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the PDV already has at least one parcel row. It returns False for a
    ''' non-numeric code or when no rows exist. Instead of Abrir_RecordSet, it opens the recordset
    ''' in its own deadlock retry loop.
    ''' </summary>
    Public Function Get_Parcela_Forma_Pagto_PDV(ByVal Cd_PDV As String) As Boolean
        Try

            If IsNumeric(Cd_PDV) = False Then
                Return False
            End If

            Dim vRParcela As Boolean = True
            Dim vConsulta_SQL As RecordsetClass
            Dim vSql As String = ""

            vConsulta_SQL = New ADODB.RecordsetClass

            frm_Principal.st_Status.Text = "Aguarde... Verificando Parcelas PDV."

            With vConsulta_SQL

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The NOLOCK hint lets this existence check read without waiting on locks held by
                ' other writers.
                vSql = "SELECT CD_PDV FROM DBO.TBL_PDV_PARCELAS WITH (NOLOCK) WHERE (CD_PDV = " & Cd_PDV & ")"

                ' The open is retried for as long as Procedures.Get_DeadLock returns True for the
                ' error message. When it returns False, the loop exits with the recordset still
                ' closed. The RecordCount read below then raises, and the outer catch ends the
                ' function with its default False.
                While True
                    Try
                        .Open(vSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch ex As Exception
                        If Not Procedures.Get_DeadLock(MethodBase.GetCurrentMethod().Name, "", ex.Message) Then
                            Exit While
                        End If
                    End Try
                End While

                vSql = String.Empty

                If .RecordCount > 0 Then
                    vRParcela = True
                Else
                    vRParcela = False
                End If

                .Close()

            End With

            vConsulta_SQL = Nothing

            Return vRParcela

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

End Module
