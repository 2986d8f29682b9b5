' Helper functions for the sales screen, all run against the shared connection CnBanco. They
' decide whether a product may be sold to a given customer or entity, build a SQL filter that
' hides products reserved for other entities, pick a unit price according to the document type,
' map NF-e type and purpose codes to labels, load tax settings into a DataSet, and enforce a
' monthly quantity limit per customer. Each query writes progress to frm_Principal.st_Status,
' opens an ADODB recordset with a client-side cursor, and reports exceptions through Trata_Erros.
' Limite_Venda_Mes calls Busca_Total_Venda_Mes for the quantity already sold, so the limit check
' always runs on fresh totals.
Imports System.Data.OleDb
Imports CrystalDecisions
Imports System.Linq
Imports ADODB
Imports System.Math
Imports Mivorio.Empresarial.Bibliotecas.Crypto
Imports System.IO.Directory
Imports NfeInutilizacao = nMivorio_NFe.NfeNet.ServicoInutilizaNumeros.NfeRetInutNet
Imports System.Net.Mail
Imports System.Windows.Forms
Imports nMivorio.TabOrder
Imports MRG.Controls.UI

Partial Module Funcoes

#Region "Entidades Específicas"

    ''' <summary>
    ''' Returns True when the product may be sold to Cod_Entidade. That holds when the product has
    ''' no rows in the restrictions table, or when one of its rows names this entity. It returns
    ''' False after a warning when the product is reserved only for others. On an exception the
    ''' Catch has no Return, so the function yields the Boolean default, False, and the sale is
    ''' blocked.
    ''' </summary>
    Public Function Get_Entidade_Especifica(Cod_Produto As String, Cod_Entidade As String) As Boolean

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Produto Possui Entidade Específica."

            Dim Sql As String = ""
            Dim Rst_Entidade_Especifica As New ADODB.Recordset

            Dim b_Retorno As Boolean = False

            With Rst_Entidade_Especifica
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Val turns a non-numeric or partly numeric code into a number, for example
                ' "12abc" becomes 12 and "abc" becomes 0, so the query text stays valid whatever
                ' the caller passes.
                Sql = "SELECT *" &
                      " FROM DBO.TBL_MATERIAIS_ENTIDADES_ESPECIFICAS " &
                      "WHERE CD_MATERIAL = " & Val(Cod_Produto)

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Rst_Entidade_Especifica, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se é Específico para o Cliente."

                    ' The filter runs on the rows already fetched to the client, and RecordCount
                    ' then counts only the filtered rows. Zero means the product is reserved, but
                    ' not for this entity.
                    .Filter = "CD_ENTIDADE = " & Cod_Entidade

                    If .RecordCount <= 0 Then

                        MsgBox("O Produto Atual é Específico para Outros Clientes/Entidades!" & vbNewLine &
                               "VENDA NÃO PERMITIDA PARA O CLIENTE/ENTIDADE ATUAL.", vbExclamation, My.Application.Info.Title)

                        b_Retorno = False

                    Else

                        b_Retorno = True

                    End If

                Else

                    ' A product with no restriction rows is free to sell to any entity.
                    b_Retorno = True

                End If
                .Close()

                Rst_Entidade_Especifica = Nothing

            End With

            Return b_Retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)

        End Try

    End Function

    ''' <summary>
    ''' Builds a string of " AND (CD_MATERIAL &lt;&gt; n)" clauses, one for each product that is
    ''' reserved for some other entity and not also for Cod_Entidade. For example, with rows (10,5),
    ''' (10,7) and (20,5) and entity 7, product 10 is kept because it has a row for 7, and the
    ''' result is " AND (CD_MATERIAL &lt;&gt; 20)". Every clause begins with AND, so the caller must
    ''' append it to a WHERE that already has a condition. Empty input, no rows or an error give "",
    ''' which leaves the listing unfiltered.
    ''' </summary>
    Public Function Get_Entidade_Especifica_Filtro(Cod_Entidade As String) As String

        Try

            ' A non-numeric entity returns an empty filter before its text is pasted into the SQL
            ' below.
            If Not IsNumeric(Cod_Entidade) Then

                Return ""

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Produto Possui Entidade Específica."

            Dim Sql As String = ""
            Dim s_Filtro As String = ""
            Dim Rst_Entidade_Especifica As New ADODB.Recordset

            With Rst_Entidade_Especifica
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The same product comes back once for each other entity it is reserved for, so it
                ' can add the same clause more than once. The repeated clauses are redundant but
                ' do not change the result.
                Sql = "SELECT CD_MATERIAL" &
                      " FROM DBO.TBL_MATERIAIS_ENTIDADES_ESPECIFICAS " &
                      "WHERE CD_ENTIDADE <> " & Cod_Entidade

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Rst_Entidade_Especifica, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Montando Filtro Produtos Específicos."

                    ' One lookup recordset is reused for every product in the loop. It is
                    ' configured once here and reopened on each pass.
                    Dim Rst_Entidade_Especifica_Pesquisa As New ADODB.Recordset
                    With Rst_Entidade_Especifica_Pesquisa
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    Do While Not .EOF

                        With Rst_Entidade_Especifica_Pesquisa

                            ' State 1 means open, and the recordset must be closed before
                            ' Abrir_RecordSet can reopen it with the next query.
                            If .State = 1 Then .Close()

                            Sql = "SELECT *" &
                                  " FROM DBO.TBL_MATERIAIS_ENTIDADES_ESPECIFICAS " &
                                  "WHERE CD_MATERIAL = " & Rst_Entidade_Especifica.Fields("CD_MATERIAL").Value & " AND CD_ENTIDADE = " & Cod_Entidade

                            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Rst_Entidade_Especifica_Pesquisa, Sql)

                            Sql = String.Empty

                            ' No row pairing this product with the current entity means the
                            ' product belongs only to others, so it is excluded.
                            If .RecordCount <= 0 Then

                                s_Filtro = s_Filtro & " AND (CD_MATERIAL <> " & Rst_Entidade_Especifica.Fields("CD_MATERIAL").Value & ")"

                            End If

                        End With
                        ' The inner With has ended, so this advances the outer list of products,
                        ' not the lookup recordset.
                        .MoveNext()
                    Loop

                    ' The lookup recordset is closed once, after the loop, because each pass
                    ' closed only the previous query.
                    If Rst_Entidade_Especifica_Pesquisa.State = 1 Then Rst_Entidade_Especifica_Pesquisa.Close()
                    Rst_Entidade_Especifica_Pesquisa = Nothing

                Else

                    ' No product is reserved for any other entity, so no filter is needed.
                    .Close()
                    Rst_Entidade_Especifica = Nothing
                    Return ""

                End If

                .Close()
                Rst_Entidade_Especifica = Nothing

                Return s_Filtro

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return ""

        End Try

    End Function

#End Region

#Region "Preços do Produto"

    ''' <summary>
    ''' Returns the unit price for a product and branch. The price column comes from
    ''' NR_VALOR_UNITARIO on the document type: 0 is the sale price, 1 the average cost, 2 the last
    ''' purchase price, 3 the replacement cost, and 4 the managerial cost from a different view. The
    ''' result is a String. It is "0" when the price kind is unknown, when the stored value is not
    ''' positive, or on an error, and String.Empty when no stock row exists for the product and
    ''' branch.
    ''' </summary>
    Public Function Get_Valor_Unitario_Tipo_Documento(
                                                  Cod_Tipo_Documento As Long,
                                                  Cod_Produto As Long,
                                                  Cod_Filial As Long
                                                  ) As String
        Try

            If Not IsNumeric(Cod_Produto) Then Return 0

            Dim VL_Retorno As String = String.Empty

            Dim Rst_Pesquisa As New ADODB.Recordset
            Dim Sql As String = 0
            Dim Nr_Tipo_Preco As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "",
                                                              "NR_VALOR_UNITARIO",
                                                              "TBL_TIPO_DOCUMENTOS",
                                                              "CD_TIPODOCUMENTO = " & Cod_Tipo_Documento,
                                                              "", "", False)

            ' A missing or non-numeric price kind on the document type falls back to 0, the plain
            ' sale price.
            If Not IsNumeric(Nr_Tipo_Preco) Then Nr_Tipo_Preco = 0

            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Médio."

                ' Every branch aliases its column as VL_VENDA, so the reading code below is the
                ' same for all. For example, a document type with price kind 2 reads
                ' VL_ULTIMA_COMPRA.
                Select Case Nr_Tipo_Preco

                    Case 0
                        Sql = "SELECT VL_VENDA           AS VL_VENDA" &
                              " FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                              " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                                    " AND (CD_FILIAL = " & Cod_Filial & ")"

                    Case 1
                        Sql = "SELECT VL_CUSTO_MEDIO     AS VL_VENDA" &
                              " FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                              " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                                    " AND (CD_FILIAL = " & Cod_Filial & ")"

                    Case 2
                        Sql = "SELECT VL_ULTIMA_COMPRA   AS VL_VENDA" &
                              " FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                              " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                                    " AND (CD_FILIAL = " & Cod_Filial & ")"

                    Case 3
                        Sql = "SELECT VL_CUSTO_REPOSICAO AS VL_VENDA" &
                              " FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                              " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                                    " AND (CD_FILIAL = " & Cod_Filial & ")"

                    Case 4
                        Sql = "SELECT VL_CUSTO_GERENCIAL AS VL_VENDA" &
                              " FROM DBO.SEL_MATERIAIS_PESQUISA" &
                              " WHERE (CD_MATERIAL = " & Cod_Produto & ")" &
                                    " AND (CD_FILIAL = " & Cod_Filial & ")"

                    Case Else
                        ' An unrecognised price kind returns 0 without running any query.
                        Return 0

                End Select

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Rst_Pesquisa, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then

                    ' CDbl raises on a DBNull price, and the Catch then returns 0. Zero or
                    ' negative prices are also reported as 0.
                    If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                        VL_Retorno = .Fields("VL_VENDA").Value

                    Else
                        VL_Retorno = 0

                    End If

                End If

                .Close()

                Rst_Pesquisa = Nothing

            End With

            Return VL_Retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return 0

        End Try

    End Function

#End Region

#Region "Tipo de NFe"

    ''' <summary>
    ''' Maps the NF-e emission-type code (1 to 5) to a label. Any other code, and any error, gives
    ''' "NORMAL".
    ''' </summary>
    Public Function Get_Tipo_NFe(Codigo As Long) As String
        Try

            Select Case Codigo

                Case 1
                    Return "NORMAL"

                Case 2
                    Return "CONTINGÊNCIA - FS"

                Case 3
                    Return "CONTINGÊNCIA - SCAN"

                Case 4
                    Return "CONTINGÊNCIA - DPEC"

                Case 5
                    Return "CONTINGÊNCIA - FS DA"

                Case Else
                    Return "NORMAL"

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return "NORMAL"

        End Try
    End Function

#End Region

#Region "Finalidade da NFe"

    ''' <summary>
    ''' Maps the NF-e purpose code (1 normal, 2 complementary, 3 adjustment) to a label. Unknown
    ''' codes give "NORMAL".
    ''' </summary>
    Public Function Get_Finalidade_NFe(Codigo As Long) As String
        Try

            Select Case Codigo

                Case 1
                    Return "NORMAL"

                Case 2
                    Return "COMPLEMENTAR"

                Case 3
                    Return "AJUSTE"

                Case Else
                    Return "NORMAL"

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return "NORMAL"

        End Try
    End Function

#End Region

#Region "Configurações do Sistema"

    ''' <summary>
    ''' Loads the tax settings for the current company (Codigo_Empresa) into a DataSet table named
    ''' SEL_IMPOSTOS and returns that DataSet. The DataSet is created before the Try, so the Catch
    ''' can still return it, possibly empty, and callers never receive Nothing.
    ''' </summary>
    Public Function Get_Configuracoes_Impostos() As DataSet

        Dim RsDs_Pesquisa As New DataSet
        Dim Rst_Pesquisa As New ADODB.Recordset

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."

            Dim sSql As String = ""

            sSql = "SELECT CD_TRIBUTACAO, PR_CREDITO_SIMPLES_NACIONAL, X_REGRA_PIS_COFINS_CSLL_CUMULATIVA FROM DBO.SEL_IMPOSTOS WHERE CD_EMPRESA = " & Codigo_Empresa

            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Retries the open for as long as Get_DeadLock returns True for the error message. A
            ' successful open leaves the loop at once, and a False answer stops retrying.
            Do
                Try

                    '---> RECORDSET <---'
                    Call Rst_Pesquisa.Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    Exit Do

                Catch ex As Exception
                    If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) Then Exit Do

                End Try
            Loop

            sSql = String.Empty

            Dim Da_Pesquisa As New OleDbDataAdapter

            ' The OleDbDataAdapter.Fill overload that accepts an ADO Recordset copies its rows
            ' into the named DataTable. This lets the ADODB result be used as an ADO.NET DataSet.
            Call Da_Pesquisa.Fill(RsDs_Pesquisa, Rst_Pesquisa, "SEL_IMPOSTOS")

            ' The open state is checked first because, when the retry loop gave up, the recordset
            ' may never have opened.
            If Rst_Pesquisa.State = 1 Then Rst_Pesquisa.Close()
            Rst_Pesquisa = Nothing
            sSql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return RsDs_Pesquisa

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                 "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return RsDs_Pesquisa

        End Try

    End Function

#End Region

#Region "Limite de Venda por Mês"

    ''' <summary>
    ''' Returns True when Nr_Quantidade may be sold to the entity without exceeding the product's
    ''' monthly limit, and False otherwise. It also returns False for a non-numeric product or on
    ''' any error. A CNPJ or CPF decides whether the company or person limits apply. The license
    ''' date on file chooses between the licensed and unlicensed limit. When
    ''' X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF is on and the check passes, the ByRef
    ''' Nr_Tipo_Verificacao_PF is set to 0, 2 or 3 to report which path approved the sale. Otherwise
    ''' it keeps the caller's value, 1 by default.
    ''' </summary>
    Public Function Limite_Venda_Mes(
                                    Cod_Entidade As String,
                                    Cod_Produto As String,
                                    Nr_Quantidade As String,
                                    Dt_Emissao As String,
                                    Optional ByRef Nr_Tipo_Verificacao_PF As Integer = 1
                                    ) As Boolean

        Try

            ' A non-numeric product code blocks the sale before any lookup runs.
            If Not IsNumeric(Cod_Produto) Then Return False

            Dim CPF_CNPJ_Entidade As String = ""
            Dim Dt_Licenca_PF As String = ""
            Dim Nr_Limite_Produto_Venda_Mes As String = ""
            Dim Nr_Limite_Produto_Venda_Mes_Sem_Licenca As String = ""
            Dim Nr_Quantidade_Vendido_Mes As String = ""
            Dim Sql As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando CNPJ/CPF Entidade."

            '<-- PESQUISAR CNPJ/CPF DA ENTIDADE -->
            CPF_CNPJ_Entidade = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "",
                                                   "NR_CPFCNPJ",
                                                   "TBL_ENTIDADES",
                                                   "CD_ENTIDADE = " & Val(Cod_Entidade),
                                                   "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Data Licença PF Entidade."

            '<-- PESQUISAR DATA LICENÇA PF -->
            Dt_Licenca_PF = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "",
                                               "DT_LICENCA_PF",
                                               "TBL_ENTIDADES_DADOS_ADICIONAIS",
                                               "CD_ENTIDADE = " & Val(Cod_Entidade),
                                               "", "", False)

            '<-- BUSCAR QUANTIDADE TOTAL DO PRODUTO VENDIDO -->
            Nr_Quantidade_Vendido_Mes = Busca_Total_Venda_Mes(Cod_Produto, Cod_Entidade, Dt_Emissao)

            Dim Rst_Pesquisa As New ADODB.Recordset

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Limite de Venda Produto."

            Dim bVerificacao As Boolean = True

            '<------------------------------------- PESQUISAR LIMITE DE VENDA -------------------------------------->

            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT NR_LIMITE_VENDA_PJ, NR_LIMITE_VENDA_PF, NR_LIMITE_VENDA_PJ_SEM_LICENCA, NR_LIMITE_VENDA_PF_SEM_LICENCA" &
                      " FROM DBO.TBL_MATERIAIS_DADOS_ADICIONAIS " &
                      "WHERE CD_MATERIAL = " & Cod_Produto

                '<-- RECORDSET -->'
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Rst_Pesquisa, Sql)

                Sql = String.Empty

                ' A product with no row of additional data has no limit, and bVerificacao stays
                ' True.
                If .RecordCount > 0 Then

                    ' A formatted CNPJ (00.000.000/0000-00) has 18 characters and a formatted CPF
                    ' has 14, so the length selects the company or person limits. An empty or
                    ' unformatted number falls to the person limits.
                    If Len(CPF_CNPJ_Entidade) >= 18 Then '<-- CNPJ -->

                        Nr_Limite_Produto_Venda_Mes = .Fields("NR_LIMITE_VENDA_PJ").Value
                        Nr_Limite_Produto_Venda_Mes_Sem_Licenca = .Fields("NR_LIMITE_VENDA_PJ_SEM_LICENCA").Value

                    Else

                        Nr_Limite_Produto_Venda_Mes_Sem_Licenca = .Fields("NR_LIMITE_VENDA_PF_SEM_LICENCA").Value
                        Nr_Limite_Produto_Venda_Mes = .Fields("NR_LIMITE_VENDA_PF").Value
                    End If

                    '<-- ZERAR LICENÇA -> QUANDO HABILITAR A OPÇÃO --> VERIFICAR LIMITE ANTES DA DATA DE VENCIMENTO DA LICENÇA PF -->

                    If X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF Then
                        If IsDate(Dt_Licenca_PF) AndAlso (CDate(Dt_Emissao) > CDate(Dt_Licenca_PF)) Then '<-- VALIDAR DATA VENCIMENTO -->
                            ' Clearing the date makes the entity count as unlicensed whenever the
                            ' emission date is after the license expiry. The unlicensed-limit
                            ' branch below is then taken whenever an unlicensed limit is set.
                            Dt_Licenca_PF = ""
                        End If
                    End If

                    '<-- SE O PRODUTO POSSUIR LIMITE MENSAL SEM LICENÇA -->
                    '<-- VERIFICAR SE CLIENTE POSSUI LICENÇA -->
                    If Nr_Limite_Produto_Venda_Mes_Sem_Licenca > 0 AndAlso Not IsDate(Dt_Licenca_PF) Then

                        '<-- SE CLIENTE PF -->
                        If CDbl(Nr_Quantidade_Vendido_Mes) + CDbl(Nr_Quantidade) > CDbl(Nr_Limite_Produto_Venda_Mes_Sem_Licenca) Then

                            ' This check runs when the product has an unlicensed limit above zero
                            ' and the entity has no valid license date. For example, with a limit
                            ' of 10, 7 already sold this month and 4 requested, the total is 11,
                            ' which exceeds 10, so the sale is refused. A total of exactly 10
                            ' passes.
                            MsgBox("LIMITE DE VENDA MENSAL (SEM LICENÇA) ULTRAPASSADO PARA O CLIENTE ATUAL!" & vbCrLf & vbCrLf &
                                    "Limite Mensal de Venda: " & Nr_Limite_Produto_Venda_Mes_Sem_Licenca & vbCrLf &
                                    "Quantidade Vendida no Mês: " & Nr_Quantidade_Vendido_Mes & vbCrLf &
                                    "Quantidade Solicitada: " & Nr_Quantidade & vbCrLf &
                                    "TOTAL : " & Format(CDbl(Nr_Quantidade_Vendido_Mes) + CDbl(Nr_Quantidade), "Standard"), vbExclamation, My.Application.Info.Title)

                            '<-- RETORNAR FALSO -->
                            bVerificacao = False

                        End If

                        If X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF Then
                            If bVerificacao Then
                                ' Code 0 reports that the sale passed under the unlicensed limit.
                                Nr_Tipo_Verificacao_PF = 0
                                '<-- SE  TIPO PF E BLOQUEAR VENDA IGUAL FALSE -->
                            End If
                        End If

                    Else
                        ' This branch covers an entity with a valid license or a product with no
                        ' unlicensed limit. False here records that the product is not authorized
                        ' for this entity, so the licensed limit was replaced by the unlicensed
                        ' one.
                        Dim b_Verificacao_Limite As Boolean = True

                        '<-- VERIFICAR SE PRODUTO POSSUI AUTORIZAÇÃO DE VENDA MENSAL (NÃO FILTRAR DATA DE VENCIMENTO PF / NÃO ZERAR LIMITE) -->

                        If X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF Then
                            If Not Verifica_Produto_Autorizados_PF(Cod_Entidade, Cod_Produto) Then

                                ' For example, an unlicensed limit of 0 on a product that is not
                                ' authorized makes the limit 0, so any positive request is
                                ' refused.
                                Nr_Limite_Produto_Venda_Mes = Nr_Limite_Produto_Venda_Mes_Sem_Licenca
                                b_Verificacao_Limite = False

                            End If
                        End If

                        '<-- SE A QUANTIDADE VENDIDA NO MÊS MAIS A QUANTIDADE SOLICITADA FOR MAIOR QUE O LIMITE DO CADASTRO DO PRODUTO  -->
                        If CDbl(Nr_Quantidade_Vendido_Mes) + CDbl(Nr_Quantidade) > CDbl(Nr_Limite_Produto_Venda_Mes) Then

                            ' Same comparison as the unlicensed path, but against the licensed
                            ' limit or its replacement. For example, a limit of 50, 45 sold and 5
                            ' requested gives exactly 50, and the sale is allowed.
                            MsgBox("LIMITE DE VENDA MENSAL ULTRAPASSADO PARA O CLIENTE ATUAL!" & vbCrLf & vbCrLf &
                                    "Limite Mensal de Venda: " & Nr_Limite_Produto_Venda_Mes & vbCrLf &
                                    "Quantidade Vendida no Mês: " & Nr_Quantidade_Vendido_Mes & vbCrLf &
                                    "Quantidade Solicitada: " & Nr_Quantidade & vbCrLf &
                                    "TOTAL : " & Format(CDbl(Nr_Quantidade_Vendido_Mes) + CDbl(Nr_Quantidade), "Standard"), vbExclamation, My.Application.Info.Title)

                            '<-- RETORNAR FALSO -->
                            bVerificacao = False

                        End If

                        If X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF Then
                            If bVerificacao Then
                                If b_Verificacao_Limite Then
                                    ' Code 2 reports that the product is authorized and the
                                    ' licensed limit was used.
                                    Nr_Tipo_Verificacao_PF = 2
                                    '<-- SE  TIPO PF --> VERIFICOU A LICENÇA SEM LIMITE POR DATA -->
                                Else
                                    ' Code 3 reports that the product is not authorized and the
                                    ' sale passed under the unlicensed limit.
                                    Nr_Tipo_Verificacao_PF = 3
                                    '<-- TIPO PF E PRODUTO SEM LIMITE POR DATA (VERIFICOU AUTORIZAÇÃO) DE VENDA MENSAL (COM LICENÇA) -->
                                End If
                            End If
                        End If

                    End If

                End If

                .Close()

                Rst_Pesquisa = Nothing

            End With

            frm_Principal.st_Status.Text = "Pronto."

            ' True unless one of the two limit comparisons above refused the quantity.
            Return bVerificacao

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns, as a String, the total quantity of the product on invoices with CD_STATUS = 2 for
    ''' this customer in the same calendar month and year as Dt_Filtro. Dt_Filtro is parsed by Month
    ''' and Year under the current locale. The result is 0 when nothing matches or on an error, so
    ''' Limite_Venda_Mes can always pass it to CDbl.
    ''' </summary>
    Public Function Busca_Total_Venda_Mes(
                                         Cod_Produto As Long,
                                         Cod_Entidade As Long,
                                         Dt_Filtro As String
                                         ) As String
        Try

            If Not IsNumeric(Cod_Produto) Then Return 0

            Dim Nr_Retorno As String = String.Empty
            Dim Rst_Pesquisa As New ADODB.RecordsetClass
            Dim Sql As String = ""

            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            frm_Principal.st_Status.Text = "Aguarde... Buscando Total de Vendas no Mês."

            ' CONVERT style 102 reads DT_EMISSAO as yyyy.mm.dd. The month and year are compared
            ' separately, so a Dt_Filtro in March of a given year counts only March invoices of
            ' that same year.
            Sql = "SELECT SUM(dbo.TBL_NOTAS_FATURAMENTO_ITENS.NR_QUANTIDADE) AS NR_QUANTIDADE" &
                  " FROM dbo.TBL_NOTAS_FATURAMENTO_ITENS" &
                  " INNER JOIN dbo.TBL_NOTAS_FATURAMENTO" &
                  " ON dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO = dbo.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO" &
                  " WHERE (dbo.TBL_NOTAS_FATURAMENTO.CD_STATUS = 2)" &
                        " AND (dbo.TBL_NOTAS_FATURAMENTO.CD_CLIENTE = " & Cod_Entidade & ")" &
                        " AND (dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL = " & Cod_Produto & ")" &
                        " AND (CAST(MONTH(CONVERT(DATETIME, dbo.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, 102)) AS VARCHAR(2)) = " & Month(Dt_Filtro) & ")" &
                        " AND (CAST(YEAR(CONVERT(DATETIME, dbo.TBL_NOTAS_FATURAMENTO.DT_EMISSAO, 102)) AS VARCHAR(4)) = " & Year(Dt_Filtro) & ")"

            ' The same deadlock retry as Get_Configuracoes_Impostos: open again while Get_DeadLock
            ' returns True.
            Do
                Try

                    '---> RECORDSET <---'
                    Call Rst_Pesquisa.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    Exit Do

                Catch ex As Exception
                    If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", ex.Message) Then Exit Do

                End Try
            Loop

            Sql = String.Empty

            With Rst_Pesquisa

                If .RecordCount > 0 Then

                    ' SUM over no matching items still returns one row, holding NULL, so DBNull is
                    ' mapped to 0 here.
                    If Not IsDBNull(.Fields("NR_QUANTIDADE").Value) Then

                        Nr_Retorno = .Fields("NR_QUANTIDADE").Value

                    Else

                        Nr_Retorno = 0

                    End If

                Else

                    Nr_Retorno = 0

                End If

                .Close()

            End With

            Rst_Pesquisa = Nothing

            Return Nr_Retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Return 0

        End Try
    End Function

#End Region

End Module
