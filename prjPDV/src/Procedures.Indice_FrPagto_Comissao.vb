' Supports sales: it reads and applies a payment method's sales index, looks up commission by
' discount bracket, warns about a client's open advance balance, checks a discount against the
' product brand's limit, loads the branch's ST state registrations, and stores form controls in a
' configuration table. Most routines follow the same pattern: they set the status text on
' frm_Principal, build SQL by concatenation, open an ADODB recordset on ConexaoBd.CnBanco with a
' client-side cursor, read fields, close it, and send any exception to Trata_Erros. Results mostly
' come back through ByRef strings. Get_Indice_FrPagto outputs an index and a method code in the
' same form that Calcula_Venda_Indice_FrPagto takes as input.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Tools
Imports Mivorio.Empresarial.BD
Imports Pririro
Imports System.Text
Imports Mivorio.Empresarial.ViewModels
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.ATOS
Imports Mivorio.Empresarial.BD.DADOS
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities

Partial Module Procedures

    ''' <summary>
    ''' Applies a percentage index to a sale value. Each argument that is not numeric is set to 0,
    ''' and the ByRef ones carry that back to the caller. Method 0 always changes Vl_Venda: 200 with
    ''' index 5 gives 210, and with index -5 gives 190. Method 1 treats a positive index the same
    ''' way. A negative index leaves Vl_Venda unchanged and reports the reduction as a discount
    ''' instead: 200 with -5 gives Vl_Desconto 10 and Pr_Desconto 5. Any other method value changes
    ''' nothing.
    ''' </summary>
    Public Sub Calcula_Venda_Indice_FrPagto(ByVal Formulario As Form, ByRef Vl_Venda As String, ByVal Pr_Indice As String, Optional ByRef Nr_Metodo As String = "0", Optional ByRef Nr_Quantidade As String = "0", Optional ByRef Vl_Desconto As String = "0", Optional ByRef Pr_Desconto As String = "0")

        Try

            If Not IsNumeric(Vl_Venda) Then
                Vl_Venda = 0
            End If

            If Not IsNumeric(Pr_Indice) Then
                Pr_Indice = 0
            End If

            If Not IsNumeric(Nr_Metodo) Then
                Nr_Metodo = 0
            End If

            If Not IsNumeric(Nr_Quantidade) Then
                Nr_Quantidade = 0
            End If

            If Not IsNumeric(Vl_Desconto) Then
                Vl_Desconto = 0
            End If

            If Not IsNumeric(Pr_Desconto) Then
                Pr_Desconto = 0
            End If

            ' A zero or negative sale, or a zero index, returns before the status bar is touched
            ' and leaves every output as sanitized.
            If CDbl(Vl_Venda) <= 0 Then Exit Sub
            If CDbl(Pr_Indice) = 0 Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Calculando Valor Índice Forma Pagamento."

            ' Nr_Metodo is a string compared against numeric cases, so only values that convert to
            ' 0 or 1 select a branch.
            Select Case Nr_Metodo
                Case 0

                    ' Vl_Venda is a String, so the Double result is stored in its text form using
                    ' the current culture.
                    Vl_Venda = CDbl(Vl_Venda) + (CDbl(Vl_Venda) * (CDbl(Pr_Indice) / 100))

                Case 1

                    If CDbl(Pr_Indice) > 0 Then

                        Vl_Venda = CDbl(Vl_Venda) + (CDbl(Vl_Venda) * (CDbl(Pr_Indice) / 100))

                    Else


                        ' The index is negative here, so multiplying by -1 turns the reduction
                        ' into a positive discount amount and percentage.
                        Vl_Desconto = CStr((CDbl(Vl_Venda) * (CDbl(Pr_Indice) / 100)) * -1)

                        Pr_Desconto = CStr((CDbl(Pr_Indice) / 1) * -1)

                    End If

            End Select

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the sales index and calculation method of a payment method. Pr_Indice is reset to
    ''' "0" before the Try, so a non-numeric code, a missing row or an error all yield "0".
    ''' Nr_Metodo_Calculo_Indice is not reset and keeps the caller's value in those cases.
    ''' </summary>
    Public Sub Get_Indice_FrPagto(ByVal Formulario As Form, ByRef Pr_Indice As String, ByRef Nr_Metodo_Calculo_Indice As String, ByVal Cod_FrPagto As String)

        Pr_Indice = "0"

        Try

            ' This guard ensures that only a numeric code is concatenated into the WHERE clause.
            If Not IsNumeric(Cod_FrPagto) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Buscando Índice Venda Forma Pagamento."

            Dim Rst_Tabela As New ADODB.Recordset
            Dim Sql As String = ""

            With Rst_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Sql = "SELECT PR_INDICE_VENDA, NR_METODO_INDICE_VENDA " & _
                  "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " & _
                  "WHERE (CD_FORMA_PAGAMENTO = " & Cod_FrPagto & ")"

            ' 2 and 1 are the ADO values for a dynamic cursor and read-only locking. With the
            ' client cursor location set above, ADO uses a static cursor, so RecordCount is
            ' reliable.
            Rst_Tabela.Open(Sql, System.Reflection.Missing.Value, 2, 1)

            Sql = String.Empty

            If Rst_Tabela.RecordCount > 0 Then

                Pr_Indice = Rst_Tabela.Fields("PR_INDICE_VENDA").Value
                Nr_Metodo_Calculo_Indice = Rst_Tabela.Fields("NR_METODO_INDICE_VENDA").Value

            End If

            Rst_Tabela.Close()
            Rst_Tabela = Nothing

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the commission percentage for a material at a given discount. It first resolves the
    ''' material's subgroup, then that subgroup's group, and searches the commission targets by
    ''' group. If no group row is found, it retries by subgroup. Pr_Comissao is left untouched when
    ''' neither search finds a row.
    ''' </summary>
    Public Sub Get_Comissao_Metas(ByVal Formulario As Form, ByVal Cod_Material As Integer, ByRef Pr_Comissao As String, ByVal Pr_Desconto As String)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Buscando SubGrupo Material - " & Cod_Material

            ' This lookup has to run first, because its result is the key for the group lookup
            ' below.
            Dim Cod_Sub_Grupo As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & Cod_Material, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Grupo Material - " & Cod_Material

            Dim Cod_Grupo As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "CD_GRUPO", "TBL_MATERIAIS_SUBGRUPO", "CD_SUBGRUPO = " & Cod_Sub_Grupo, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

            Dim Rst_Tabela As New ADODB.Recordset
            Dim Sql As String = ""

            With Rst_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' TOP 1 with ascending order picks the smallest bracket at or above the discount. With
            ' brackets 5, 10 and 20 and a discount of 7, the commission comes from bracket 10.
            ' CStr follows the culture's decimal comma, so it is replaced with a dot for SQL. A
            ' non-numeric Pr_Desconto makes CDbl throw, and the error goes to Trata_Erros.
            Sql = "SELECT TOP 1 PR_COMISSAO " & _
                  "FROM DBO.TBL_EMPRESAS_FILIAIS_METAS_COMISSAO " & _
                  "WHERE PR_DESCONTO BETWEEN " & Replace(CStr(CDbl(Pr_Desconto)), ",", ".") & " AND 100 " & _
                  "AND CD_GRUPO = " & Cod_Grupo & " " & _
                  "ORDER BY PR_DESCONTO"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Tabela, Sql)

            Sql = String.Empty

            If Rst_Tabela.RecordCount > 0 Then

                Pr_Comissao = Rst_Tabela.Fields("PR_COMISSAO").Value

            Else

                ' State 1 means the recordset is open. The same object is reused for the second
                ' query, so it must be closed before it is reopened.
                If Rst_Tabela.State = 1 Then
                    Rst_Tabela.Close()
                End If

                Sql = "SELECT TOP 1 PR_COMISSAO " & _
                                  "FROM DBO.TBL_EMPRESAS_FILIAIS_METAS_COMISSAO " & _
                                  "WHERE PR_DESCONTO BETWEEN " & Replace(CStr(CDbl(Pr_Desconto)), ",", ".") & " AND 100 " & _
                                  "AND CD_SUBGRUPO = " & Cod_Sub_Grupo & " " & _
                                  "ORDER BY PR_DESCONTO"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Tabela, Sql)

                Sql = String.Empty

                If Rst_Tabela.RecordCount > 0 Then

                    Pr_Comissao = Rst_Tabela.Fields("PR_COMISSAO").Value

                End If

            End If

            Rst_Tabela.Close()
            Rst_Tabela = Nothing

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a warning when a client has a positive advance balance. Both queries group rows by
    ''' account, entity and flag and keep only this client's rows with X_ADTO_CLIENTE = 1. That can
    ''' return one row per account, so each loop adds up every row. The balance is total incoming
    ''' minus total outgoing.
    ''' </summary>
    Public Sub Verifica_Valor_Adiantamento(ByVal Cod_Cliente As Integer)

        Try

            Dim Vl_Adiantamento_Saida As String = 0
            Dim Vl_Adiantamento_Entrada As String = 0
            Dim Vl_Adiantamento As String = 0

            frm_Principal.st_Status.Text = "Aguarde... Verificando se o Cliente Atual tem Adiantamentos."

            Dim Rst_Tabela As New ADODB.Recordset
            Dim Sql As String = ""

            With Rst_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' When this flag is True, the queries also filter by the current branch. When it is
            ' False, they cover every branch of the company.
            If Variaveis.X_Exibir_Adiantamentos_Todas_Filiais = True Then

                Sql = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, " & _
                      "CD_CONTA_CORRENTE_SAIDA " & _
                      "FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " & _
                       "WHERE (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") " & _
                       "AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ") " & _
                       "GROUP BY CD_CONTA_CORRENTE_SAIDA, " & _
                       "CD_ENTIDADE, " & _
                       "X_ADTO_CLIENTE " & _
                       "HAVING CD_ENTIDADE = " & Cod_Cliente & " AND X_ADTO_CLIENTE = 1 "

            Else

                Sql = "SELECT ISNULL(SUM(VL_SAIDA),0) AS VL_SAIDA, " & _
                      "CD_CONTA_CORRENTE_SAIDA " & _
                      "FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " & _
                       "WHERE (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") " & _
                       "GROUP BY CD_CONTA_CORRENTE_SAIDA, " & _
                       "CD_ENTIDADE, " & _
                       "X_ADTO_CLIENTE " & _
                       "HAVING CD_ENTIDADE = " & Cod_Cliente & " AND X_ADTO_CLIENTE = 1 "

            End If

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Tabela, Sql)

            Sql = String.Empty

            Do Until Rst_Tabela.EOF
                ' The running total is kept as a String and converted back to a number on each
                ' pass.
                Vl_Adiantamento_Saida = CDbl(Vl_Adiantamento_Saida) + CDbl(Rst_Tabela.Fields("VL_SAIDA").Value)
                Rst_Tabela.MoveNext()
            Loop

            ' The recordset has to be closed before the incoming query reuses it.
            If Rst_Tabela.State = 1 Then
                Rst_Tabela.Close()
            End If

            If Variaveis.X_Exibir_Adiantamentos_Todas_Filiais = True Then

                Sql = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, " & _
                      "CD_CONTA_CORRENTE_SAIDA " & _
                      "FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " & _
                       "WHERE (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") " & _
                       "AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ") " & _
                       "GROUP BY CD_CONTA_CORRENTE_SAIDA, " & _
                       "CD_ENTIDADE, " & _
                       "X_ADTO_CLIENTE " & _
                       "HAVING CD_ENTIDADE = " & Cod_Cliente & " AND X_ADTO_CLIENTE = 1"

            Else

                Sql = "SELECT ISNULL(SUM(VL_ENTRADA),0) AS VL_ENTRADA, " & _
                      "CD_CONTA_CORRENTE_SAIDA " & _
                      "FROM dbo.TBL_ENTIDADES_ADIANTAMENTOS " & _
                       "WHERE (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") " & _
                       "GROUP BY CD_CONTA_CORRENTE_SAIDA, " & _
                       "CD_ENTIDADE, " & _
                       "X_ADTO_CLIENTE " & _
                       "HAVING CD_ENTIDADE = " & Cod_Cliente & " AND X_ADTO_CLIENTE = 1"

            End If

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Tabela, Sql)

            Sql = String.Empty

            Do Until Rst_Tabela.EOF
                Vl_Adiantamento_Entrada = CDbl(Vl_Adiantamento_Entrada) + CDbl(Rst_Tabela.Fields("VL_ENTRADA").Value)
                Rst_Tabela.MoveNext()
            Loop

            ' For example, incoming 500 and outgoing 320 give a balance of 180, which displays as
            ' 180.00.
            Vl_Adiantamento = CDbl(Vl_Adiantamento_Entrada) - CDbl(Vl_Adiantamento_Saida)

            ' The "Standard" format adds two decimals and culture-specific thousands separators.
            ' The IsNumeric check below resets the value to "0" if it can no longer be read as a
            ' number.
            Vl_Adiantamento = Format(Vl_Adiantamento, "Standard")

            If Not IsNumeric(Vl_Adiantamento) Then
                Vl_Adiantamento = "0"
            End If

            ' A zero or negative balance shows nothing. Only a positive open balance triggers the
            ' message.
            If CDbl(Vl_Adiantamento) <> 0 Then
                If CDbl(Vl_Adiantamento) > 0 Then
                    MsgBox("Atenção!" & vbNewLine & vbNewLine & "O Cliente Atual Possui Adiantamento em Aberto." & vbNewLine & _
                           "Saldo de Adiantamentos em Aberto R$: " & Vl_Adiantamento, vbExclamation, My.Application.Info.Title)
                End If
            End If

            If Rst_Tabela.State = 1 Then
                Rst_Tabela.Close()
            End If

            Rst_Tabela = Nothing

            ' This status is set only when the routine completes without an exception.
            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False and shows a message when a discount exceeds the brand's maximum for the
    ''' payment type. The result starts as True, so disabled validation, a non-numeric product or
    ''' payment code, and no brand row all allow the discount. An exception inside the Try keeps the
    ''' value reached so far.
    ''' </summary>
    Public Function Get_Desconto_Marca(ByVal Formulario As Form, ByVal Pr_Desconto As String, ByVal Cod_Forma_Pagamento As String, ByVal Cod_Produto As String) As Boolean

        Get_Desconto_Marca = True

        If Variaveis.X_Validar_Desconto_Marca = False Then Exit Function
        If Not IsNumeric(Pr_Desconto) Then Pr_Desconto = "0"
        If Not IsNumeric(Cod_Produto) Then Exit Function
        If Not IsNumeric(Cod_Forma_Pagamento) Then Exit Function

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Fr. Pagto - Desc. Marca."

            Dim Cd_Tipo_Pagto As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_TIPO_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False)

            ' A payment method with no readable type is treated as type "0", so the cash limit
            ' applies.
            If Not IsNumeric(Cd_Tipo_Pagto) Then Cd_Tipo_Pagto = "0"

            Dim Rst_Tabela As New ADODB.Recordset
            Dim Sql As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando % Desconto por Marca."

            With Rst_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            If Rst_Tabela.State = 1 Then
                Rst_Tabela.Close()
            End If

            Sql = "SELECT dbo.TBL_MATERIAIS.CD_MATERIAL, dbo.TBL_MATERIAIS.DS_MATERIAL_NF, dbo.TBL_MATERIAIS_MARCA.PR_MAXIMO_DESCONTO_AVISTA, dbo.TBL_MATERIAIS_MARCA.PR_MAXIMO_DESCONTO_APRAZO " & _
                   "FROM dbo.TBL_MATERIAIS INNER JOIN dbo.TBL_MATERIAIS_MARCA ON dbo.TBL_MATERIAIS.CD_MARCA = dbo.TBL_MATERIAIS_MARCA.CD_MARCA " & _
                   "WHERE (dbo.TBL_MATERIAIS.CD_MATERIAL = " & Cod_Produto & ")"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Tabela, Sql)

            Sql = String.Empty

            If Rst_Tabela.RecordCount > 0 Then
                ' Type "0" is checked against the cash maximum and type "1" against the credit
                ' maximum. A maximum of 0 means there is no limit. Other types are never checked.
                ' For example, a cash maximum of 10 with a discount of 12 returns False.
                Select Case Cd_Tipo_Pagto
                    Case "0"
                        If CDbl(Rst_Tabela.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value) > 0 Then
                            If CDbl(Pr_Desconto) > CDbl(Rst_Tabela.Fields("PR_MAXIMO_DESCONTO_AVISTA").Value) Then
                                Get_Desconto_Marca = False
                            End If
                        End If
                    Case "1"
                        If CDbl(Rst_Tabela.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value) > 0 Then
                            If CDbl(Pr_Desconto) > CDbl(Rst_Tabela.Fields("PR_MAXIMO_DESCONTO_APRAZO").Value) Then
                                Get_Desconto_Marca = False
                            End If
                        End If
                End Select


            End If

            Rst_Tabela.Close()
            Rst_Tabela = Nothing

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

        ' The message is shown outside the Try, so it appears even if closing the recordset failed
        ' after the check.
        If Get_Desconto_Marca = False Then

            Dim Mensagem As String
            Mensagem = "DESCONTO SUPERIOR AO PERMITIDO PARA MARCA DO PRODUTO!"
            MsgBox(Mensagem, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If

    End Function

    ''' <summary>
    ''' Loads the current company and branch's ST state registrations into the shared list in
    ''' Variaveis. The list is replaced before the query runs, so a failure leaves it empty rather
    ''' than holding the previous branch's entries.
    ''' </summary>
    Public Sub Carrega_Inscricao_Estadual_ST_Filial()

        Try
            Variaveis.Lista_Inscricao_Substituto_Tributario_Filial = New System.Collections.Generic.List(Of Mivorio.Empresarial.Entities.Inscricao_Substituto_Tributario_Filial)

            frm_Principal.st_Status.Text = "Aguarde... Verificando Inscrições ST da Filial."

            ' Rows come back as untyped objects. The member accesses below are late-bound and must
            ' match the view's column names exactly.
            Dim lista As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT * FROM DBO.SEL_EMPRESAS_FILIAIS_SUBSTITUTO_TRIBUTARIO WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)

            lista.ForEach(Sub(x)
                              Variaveis.Lista_Inscricao_Substituto_Tributario_Filial.Add(New Mivorio.Empresarial.Entities.Inscricao_Substituto_Tributario_Filial With {
                                                                                          .Cd_Empresa = x.CD_EMPRESA,
                                                                                          .Cd_Filial = x.CD_FILIAL,
                                                                                          .Cd_Estado = x.CD_ESTADO,
                                                                                          .Cd_Item = x.CD_ITEM,
                                                                                          .Ds_UF = x.DS_UF,
                                                                                          .Nr_IE = x.NR_IE
                                                                                          })

                          End Sub)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Stores one row per control in TBL_CONFIGURACOES_CAMPOS. It records the type, trimmed text,
    ''' name, tag, visibility as X_ENABLE and tab index. It also writes the same total control count
    ''' and version on every row.
    ''' </summary>
    Private Sub GravarCampos(ByVal NomeFormulario As String, ByVal ControlesDoFormulario As IList(Of Control), ByVal DtAtualizacao As DateTime, ByVal Versao As String)
        Dim Comando = New StringBuilder()
        Dim X_Enable As Byte = 1
        Dim TotalCampos As UInteger = ControlesDoFormulario.Count

        Try

            frm_Principal.st_Status.Text = "Aguarde... Gravando Campos Configuráveis."

            ' Each INSERT is appended to a single batch, so rows are written only after every
            ' control has been processed. If any control throws, for example through Tag.ToString
            ' when Tag is Nothing, no rows are written.
            For Each CT In ControlesDoFormulario.ToList

                X_Enable = If(CT.Visible = True, 1, 0)

                ' Single quotes in the form name, text, name, tag and version are doubled so they
                ' stay inside the SQL string literals.
                Comando.AppendLine("INSERT INTO DBO.TBL_CONFIGURACOES_CAMPOS " & _
                                   "(CD_EMPRESA, DS_FORM_PESQUISA, DS_TIPO_CAMPO, DS_CAMPO_TEXT, DS_CAMPO_NAME, DS_TAG_CAMPO, X_ENABLE, NR_CAMPOS, NR_TABINDEX, NR_VERSAO, DT_ATUALIZACAO) " & _
                                   "VALUES (" & Variaveis.Codigo_Empresa & ", '" & Replace(NomeFormulario, "'", "''") & "', '" & TypeName(CT) & "', '" & Replace(Trim(CT.Text), "'", "''") & "', '" & Replace(CT.Name.ToString, "'", "''") & "', '" & Replace(CT.Tag.ToString, "'", "''") & "', " & _
                                   "" & X_Enable & ", " & TotalCampos & ", " & CT.TabIndex & ", '" & Replace(Versao, "'", "''") & "', GETDATE()" & ")")

            Next

            ' An empty control list produces an empty batch, so no query is sent.
            If Not String.IsNullOrEmpty(Comando.ToString()) Then
                RepositorioBaseEmpresarial.ObterInstancia.Query(Comando.ToString())
            End If

            frm_Principal.st_Status.Text = "Campos Gravados com Sucesso."

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub


End Module
