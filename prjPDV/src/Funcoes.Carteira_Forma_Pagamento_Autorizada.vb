' Reads branch-level configuration and per-material or per-entity settings from the database, and
' checks whether a carteira or a payment method is authorized for an entity or a product. Each
' function concatenates its numeric key into a SELECT against a dbo view or table. The
' configuration sets are loaded through Set_Data_Pesquisa; the other lookups open a client-side
' ADODB Recordset and read the few fields they need. Every function writes a progress message to
' frm_Principal's status bar once past its input checks, and hands any exception to Trata_Erros
' with the method name instead of letting it propagate. The authorization lookups share one rule:
' an entity or material with no rows in its authorization view is unrestricted, while one with
' rows accepts only the codes in that list.
Imports System.Data.OleDb
Imports ADODB

Imports Mivorio.SuporteOnline
Imports Mivorio.Empresarial.Entities.Produto
Imports Mivorio.Empresarial.Entities
Imports System.Management
Imports Mivorio.Empresarial.Negocios.Enumeradores

Imports Mivorio.Empresarial.Entities.Extensions
Imports nMivorio.Tools.Windows

Partial Module Funcoes

    ''' <summary>
    ''' Loads the Orcamentos configuration columns for the branch and company held in the
    ''' module-level Codigo_Filial and Codigo_Empresa. Set_Data_Pesquisa receives the query, the
    ''' target DataSet and the table name SEL_CONFIGURACOES_ORCAMENTOS. The same DataSet object is
    ''' returned on success and on error, so callers should check that the table and a row exist
    ''' before reading columns.
    ''' </summary>
    Public Function Get_Configuracoes_Orcamentos() As DataSet

        Dim Tbl_Config As New DataSet

        Dim Rst_Config As New ADODB.Recordset

        Dim Sql_Config As String = ""

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações dos Orçamentos."

            ' Callers read these columns by name from the returned table, so removing or renaming
            ' one here breaks any caller that indexes it.
            Set_Data_Pesquisa("SELECT " & _
                              "X_VALIDAR_ESTOQUE_GERAR_PEDIDO, " & _
                              "X_HABILITAR_COMISSAO, " & _
                              "X_UTILIZAR_VL_CUSTO_DIGITADO, " & _
                              "CD_CARTEIRA, " & _
                              "CD_FORMA_PAGAMENTO, " & _
                              "X_ATUALIZA_REGRA_OBS_GERAR_NF, " & _
                              "X_FATURAMENTO_RAPIDO, " & _
                              "DS_IMPOSTOS_PADRAO, " & _
                              "X_ATUALIZA_VALOR_ORCAMENTO_VENCIMENTO, " & _
                              "X_STATUS_SITUACAO_FATURAMENTO_LIMITE_CREDITO_DISPONIVEL, " & _
                              "X_EXPORTAR_OBS_ITEM, " & _
                              "NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS, " & _
                              "X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF, " & _
                              "X_HABILITAR_DESCONTO_JANELA_GRAVAR_ITENS, " & _
                              "X_VALIDAR_DESCONTO_VL_MINIMO_VENDA, " & _
                              "X_VALIDAR_COMISSAO_TABELA_PRECO, " & _
                              "X_VALIDAR_VENDAS_APRAZO, " & _
                              "X_ATUALIZAR_VALORES_FATURAR_ORCAMENTO_VENCIDO, " & _
                              "NR_DIAS_PADRAO_VENCIMENTO, " & _
                              "X_VALIDAR_VENCIMENTO, " & _
                              "CD_STATUS_SITUACAO, " & _
                              "DS_STATUS_SITUACAO, " & _
                              "CD_STATUS_PADRAO, " & _
                              "DS_STATUS_PADRAO, " & _
                              "DS_VALIDADE_PADRAO, " & _
                              "VL_SERVICOS_AVISTA, " & _
                              "X_FINALIZAR_ORCAMENTO_GERAR_PEDIDO, " & _
                              "X_ATUALIZAR_VALORES_TABELA_PRECO_ALTERAR_FR_PAGTO, " & _
                              "X_VALIDAR_CARTEIRA_FORMA_PAGAMENTO, " & _
                              "NR_RELATORIO_PADRAO, " & _
                              "X_EMITIR_SOM_ALERTA_ORCAMENTO_PENDENTE, " & _
                              "X_VALIDA_ESTOQUE, " & _
                              "X_GRAVAR_ITENS_PESQUISA, " & _
                              "X_OBS_CARTEIRA_NF, " & _
                              "X_OBS_FORMA_PAGAMENTO_NF, " & _
                              "X_OBS_VENDEDOR_NF, " & _
                              "X_OBRIGAR_INFORMAR_SITUACAO, " & _
                              "X_EXIBIR_ITENS_PESQUISA, " & _
                              "X_SUGERIR_OBS_NF_PRODUTO, " & _
                              "X_FINALIZAR_AUTORIZAR, " & _
                              "VL_FRETE, " & _
                              "X_OBRIGATORIO_INFORMAR_TIPO_ORCAMENTO, " & _
                              "CD_TIPO_ORCAMENTO_PADRAO, " & _
                              "DS_TIPO_ORCAMENTO_PADRAO, " & _
                              "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO, " & _
                              "Vl_FRETE_TIPO_ORCAMENTO, " & _
                              "X_GERAR_NF_TRANSFERENCIA_AUTOMATICA, " & _
                              "X_METODO_CALCULO_MARGEM, " & _
                              "CD_FRETE, " & _
                              "X_CANCELAR_NOTA_FISCAL_VINCULADA, " & _
                              "X_OBRIGAR_INDICADOR_VENDA, " & _
                              "X_EXIBIR_ADIANTAMENTO_CLIENTE " & _
                              "FROM DBO.SEL_CONFIGURACOES_ORCAMENTOS WHERE CD_FILIAL = " & _
                              Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, Tbl_Config, "SEL_CONFIGURACOES_ORCAMENTOS", 0L)

            Sql_Config = String.Empty

            ' The status bar is reset to "Pronto." only on the success path; after an exception it
            ' keeps the waiting message.
            frm_Principal.st_Status.Text = "Pronto."

            Return Tbl_Config

        Catch ex As Exception
            ' The method name comes from reflection at run time. Control then returns the DataSet
            ' in whatever state it was left.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return Tbl_Config
        End Try


    End Function

    ''' <summary>
    ''' Same pattern as Get_Configuracoes_Orcamentos, for the Ordem de Servico settings. The rows
    ''' are filtered by the same module-level branch and company codes and stored under the table
    ''' name SEL_CONFIGURACOES_ORDEM_SERVICO.
    ''' </summary>
    Public Function Get_Configuracoes_OS() As DataSet

        Dim Tbl_Config_Os As New DataSet
        Dim Rst_Config_Os As New ADODB.Recordset
        Dim Sql_Config_Os As String = ""

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Ordem de Serviço."

            Set_Data_Pesquisa("SELECT X_VALIDA_ESTOQUE_MATERIA_PRIMA, " & _
                              "X_ATUALIZA_REGRA_OBS_GERAR_NF, " & _
                              "X_PERMITE_DETALHAR_SERVICOS, " & _
                              "X_TECNICO_VENDEDOR, " & _
                              "X_FINALIZAR_ORDEM_SERVICO_GERAR_ORCAMENTO, " & _
                              "CD_CARTEIRA, " & _
                              "CD_FORMA_PAGAMENTO, " & _
                              "DS_CARTEIRA, " & _
                              "DS_FORMA_PAGAMENTO, " & _
                              "CD_TIPO_DOCUMENTO_ENTRADA, " & _
                              "CD_TIPO_DOCUMENTO_SAIDA, " & _
                              "CD_TIPO_DOCUMENTO_DEVOLUCAO, " & _
                              "NR_FORMA_EXPORTACAO_ORCAMENTO, " & _
                              " X_CLIENTE_OBRIGATORIO, " & _
                              "X_VALIDAR_PENDENCIA_FINANCEIRA, " & _
                              "CD_STATUS_PADRAO, " & _
                              "DS_STATUS_PADRAO, " & _
                              "CD_STATUS_SITUACAO, " & _
                              "DS_STATUS_SITUACAO, " & _
                              "X_PERMITIR_ALTERAR_OBS_TRANSPORTE_OS_FATURADA, " & _
                              " X_VALIDA_ESTOQUE, " & _
                              "X_EXIBIR_OS_CANCELADA, " & _
                              "X_DESATIVAR_SITUACAO, " & _
                              "X_GRAVA_OBS_CADASTRO_CLIENTE_NA_OBS_DA_OS, " & _
                              "X_GERAR_PARCELAS_DT_ENTREGA, " & _
                              "X_GERAR_ANOTACAO_AGENDA_COMPROMISSO_INDIVIDUAL_PRODUTO_DATA_ENTREGA, " & _
                              "X_GERAR_ORDEM_PRODUCAO_SOMENTE_PRODUTOS, " & _
                              "X_GERAR_VEICULO_OS_AGRUPADA " & _
                              " FROM DBO.SEL_CONFIGURACOES_ORDEM_SERVICO WHERE CD_FILIAL = " & _
                              Codigo_Filial & " And CD_EMPRESA = " & Codigo_Empresa, Tbl_Config_Os, "SEL_CONFIGURACOES_ORDEM_SERVICO", 0L)

            Sql_Config_Os = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Tbl_Config_Os

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return Tbl_Config_Os
        End Try

    End Function

    ''' <summary>
    ''' Reads the tax observation rule and the PR_INSS and PR_IRRF percentages of one material.
    ''' Unlike the configuration loaders, it opens its own recordset with a deadlock retry loop and
    ''' copies the rows into a DataSet table named SEL_MATERIAIS.
    ''' </summary>
    Public Function Get_Configuracoes_Materiais_Servicos(ByVal Cod_Material As String) As DataSet

        Dim Tbl_Material As New DataSet

        Dim Rst_Material As New ADODB.Recordset

        Dim Sql_Material As String = ""


        Try

            ' A non-numeric or empty code returns the new, empty DataSet before the status text
            ' changes or any query is built.
            If Not IsNumeric(Cod_Material) Then Return Tbl_Material

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Ordem de Serviço."

            Sql_Material = "SELECT " &
                                   "DS_REGRA_OBS_IMPOSTOS_SERVICOS, " &
                                   "PR_INSS, " &
                                   "PR_IRRF " &
                                   "FROM DBO.SEL_MATERIAIS " &
                                   "WHERE CD_MATERIAL = " & Cod_Material

            Rst_Material.ActiveConnection = ConexaoBd.CnBanco
            ' 3 is adUseClient. A client-side cursor holds the whole result locally, which the
            ' OleDbDataAdapter fill here and the RecordCount and Filter checks in the other
            ' functions depend on.
            Rst_Material.CursorLocation = 3

            ' Each failed Open asks Get_DeadLock, passing the method name and the error message.
            ' The loop retries only while that call returns True; otherwise it stops retrying and
            ' execution continues with the recordset as it stands.
            While True

                Try

                    ' 2 is adOpenDynamic and 1 is adLockReadOnly. With a client-side cursor, ADO
                    ' supplies a static cursor whatever type is requested.
                    Rst_Material.Open(Sql_Material, , 2, 1) ' ReadOnly

                    Exit While

                Catch ex As Exception

                    If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", ex.Message) Then

                        Exit While

                    End If

                End Try

            End While

            Sql_Material = String.Empty

            Dim dae As New OleDbDataAdapter

            ' This OleDbDataAdapter.Fill overload takes an ADO Recordset as Object and copies its
            ' rows into the named DataTable. No OleDb connection is involved, because the data
            ' comes from the recordset.
            dae.Fill(Tbl_Material, CType(Rst_Material, Object), "SEL_MATERIAIS")

            ' 1 is adStateOpen. The check avoids calling Close on a recordset that is not open,
            ' which ADO would reject with an error.
            If Rst_Material.State = 1 Then Rst_Material.Close()

            Rst_Material = Nothing

            Rst_Material = Nothing

            Sql_Material = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Tbl_Material

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return Tbl_Material
        End Try

    End Function

    ''' <summary>
    ''' Returns the X_INTEIRA flag of a material from SEL_MATERIAIS_PESQUISA. A non-numeric code, a
    ''' code with no row, or an exception all yield False, the Boolean default for a function that
    ''' ends without Return.
    ''' </summary>
    Public Function Get_Unidade_Inteira(ByVal Cd_Material As String) As Boolean

        Try

            If Not IsNumeric(Cd_Material) Then Exit Function

            Dim Bln_Inteira As Boolean = False

            Dim Rst_Produto As New ADODB.Recordset

            Dim Sql_Produto As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Unidade é Inteira."

            Rst_Produto.ActiveConnection = ConexaoBd.CnBanco
            Rst_Produto.CursorLocation = 3


            Sql_Produto = "SELECT " & _
                          "X_INTEIRA " & _
                          "FROM DBO.SEL_MATERIAIS_PESQUISA " & _
                          "WHERE " & _
                          "(CD_MATERIAL = " & Cd_Material & ")"


            ' Abrir_RecordSet is given the method name, the recordset and the SQL. The code after
            ' it reads RecordCount and calls Close unconditionally, so it assumes the recordset
            ' comes back open.
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Produto, Sql_Produto)

            Sql_Produto = String.Empty

            If Rst_Produto.RecordCount > 0 Then

                ' The field value is converted implicitly to Boolean. If several rows match, only
                ' the first one is read.
                Bln_Inteira = Rst_Produto.Fields("X_INTEIRA").Value

            Else

                Bln_Inteira = False

            End If

            Rst_Produto.Close()

            Rst_Produto = Nothing

            Rst_Produto = Nothing

            Return Bln_Inteira

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns the entity's X_PRECO_VENDA_CUSTO_MEDIO flag from TBL_ENTIDADES. A non-numeric code,
    ''' a missing entity or an exception all give False.
    ''' </summary>
    Public Function Get_Vender_Preco_Custo_Medio_Entidade(ByVal Cd_Entidade As String) As Boolean

        Try

            If Not IsNumeric(Cd_Entidade) Then Return False

            Dim Bln_Preco_Venda_Custo_Medio As Boolean = False

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações da Entidade."

            Dim Rst_Entidade As New ADODB.Recordset

            Dim Sql_Entidade As String = ""

            Rst_Entidade.ActiveConnection = ConexaoBd.CnBanco
            Rst_Entidade.CursorLocation = 3


            Sql_Entidade = "SELECT " & _
                           "X_PRECO_VENDA_CUSTO_MEDIO " & _
                           "FROM DBO.TBL_ENTIDADES " & _
                           "WHERE CD_ENTIDADE = " & Cd_Entidade

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst_Entidade, Sql_Entidade)

            Sql_Entidade = String.Empty

            If Rst_Entidade.RecordCount > 0 Then

                ' The field is converted implicitly to Boolean, and only the first row is read.
                Bln_Preco_Venda_Custo_Medio = Rst_Entidade.Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value

            Else

                Bln_Preco_Venda_Custo_Medio = False

            End If

            Rst_Entidade.Close()

            Rst_Entidade = Nothing

            Rst_Entidade = Nothing

            Return Bln_Preco_Venda_Custo_Medio

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns a material's VL_CUSTO_MEDIO at the given branch as a String. A non-numeric code or
    ''' an exception returns "0", because the Integer 0 is converted to String. With no row the
    ''' result is an empty string. A cost of zero or less gives "0". A positive cost such as 12.5 is
    ''' returned as its string form, which the current culture formats.
    ''' </summary>
    Public Function Busca_CustoMedio(ByVal Cod_Produto As String, ByVal Cod_Filial As Long) As String

        Try

            If Not IsNumeric(Cod_Produto) Then Return 0

            Dim Valor As String = String.Empty

            Dim Rst_Custo As New ADODB.Recordset

            Dim Sql_Custo As String

            Rst_Custo.ActiveConnection = ConexaoBd.CnBanco
            Rst_Custo.CursorLocation = 3

            frm_Principal.st_Status.Text = "Aguarde... Buscando Custo Médio."

            ' The branch comes from the Cod_Filial parameter, not the module's Codigo_Filial, so
            ' callers can query any branch.
            Sql_Custo = "SELECT " & _
                        "VL_CUSTO_MEDIO " & _
                        "FROM DBO.SEL_MATERIAIS_ESTOQUE " & _
                        "WHERE (CD_MATERIAL = " & Cod_Produto & ") AND (CD_FILIAL = " & Cod_Filial & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst_Custo, Sql_Custo)

            Sql_Custo = String.Empty

            If Rst_Custo.RecordCount > 0 Then

                ' The value is compared as a Double, but it is converted to String when it is
                ' stored in Valor.
                If CDbl(Rst_Custo.Fields("VL_CUSTO_MEDIO").Value) > 0 Then

                    Valor = Rst_Custo.Fields("VL_CUSTO_MEDIO").Value

                Else

                    Valor = 0

                End If

            End If

            Rst_Custo.Close()

            Rst_Custo = Nothing

            Rst_Custo = Nothing

            Return Valor

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Checks the carteira code typed in Campo_Carteira against the entity's authorized list and
    ''' returns the description to show. For example, suppose entity 15 is authorized for carteiras
    ''' 1 and 3. Typing 3 returns the DS_CARTEIRA of 3. Typing 2 flags and clears the control and
    ''' returns "". If entity 15 had no rows at all, the passed Ds_Carteira would come back
    ''' unchanged.
    ''' </summary>
    Public Function Get_Carteira_Autorizada(ByVal Campo_Carteira As Control, _
                                            ByVal Ds_Carteira As String, _
                                            ByVal Cod_Entidade As String) As String

        Dim Rst As ADODB.Recordset
        Dim SQL As String
        Dim str_ret As String = ""

        Try

            ' A non-numeric carteira or entity code returns "" before any query runs, and the
            ' control is left as typed.
            If Not IsNumeric(Campo_Carteira.Text) Then

                Return ""

            End If

            If Not IsNumeric(Cod_Entidade) Then

                Return ""

            End If

            Dim str_dsc_Carteira As String = String.Empty

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira Autorizada."

            Rst = New ADODB.Recordset

            Rst.ActiveConnection = ConexaoBd.CnBanco

            Rst.CursorLocation = 3

            ' All authorized carteiras of the entity are loaded at once; the typed code is then
            ' matched locally with Filter.
            SQL = "SELECT CD_CARTEIRA, DS_CARTEIRA FROM DBO.SEL_ENTIDADES_CARTEIRA_AUTORIZADAS WHERE CD_ENTIDADE  = " & Cod_Entidade

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst, SQL)

            SQL = String.Empty

            If Rst.RecordCount > 0 Then

                ' On a client-side recordset, Filter hides the rows that don't match, and
                ' RecordCount then counts only the visible ones. That count tells the code whether
                ' the typed code is in the list.
                Rst.Filter = "CD_CARTEIRA = " & Campo_Carteira.Text

                If Rst.RecordCount > 0 Then

                    str_dsc_Carteira = Rst.Fields("DS_CARTEIRA").Value

                Else

                    ' The error is attached to the control through frm_Principal.ErrorProvider.
                    ' The text is cleared so the rejected code cannot stay in the field.
                    Provider_Erro(frm_Principal.ErrorProvider, Campo_Carteira, "Carteira não Autorizada para a Entidade Atual!")

                    Campo_Carteira.Text = ""

                    str_dsc_Carteira = ""

                End If

            Else

                ' No rows means the entity has no restriction, so the caller's description is
                ' returned as is and the control is not touched.
                Rst.Close()

                Return Ds_Carteira

            End If

            Rst.Close()

            Rst = Nothing

            Rst = Nothing

            Return str_dsc_Carteira

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Builds a filter expression that limits a carteira search to the entity's authorized codes.
    ''' For example, with authorized codes 1 and 3 the result is "(CD_CARTEIRA &gt; 0) AND
    ''' (CD_CARTEIRA = 1 OR CD_CARTEIRA = 3)".
    ''' </summary>
    Public Function Get_Carteira_Autorizada_Pesquisa(ByVal Cod_Entidade As String) As String

        Dim Rst As ADODB.Recordset
        Dim SQL As String
        ' This base clause is the result when the entity has no authorized rows, and also after an
        ' exception.
        Dim str_ret As String = "(CD_CARTEIRA > 0)"

        Try

            ' A non-numeric entity returns "" rather than the base clause, so callers receive an
            ' empty filter in this case.
            If Not IsNumeric(Cod_Entidade) Then

                Return ""

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira Autorizada."

            Rst = New ADODB.Recordset

            Rst.ActiveConnection = ConexaoBd.CnBanco

            Rst.CursorLocation = 3

            SQL = "SELECT CD_CARTEIRA, DS_CARTEIRA FROM DBO.SEL_ENTIDADES_CARTEIRA_AUTORIZADAS WHERE CD_ENTIDADE  = " & Cod_Entidade

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst, SQL)

            SQL = String.Empty

            If Rst.RecordCount > 0 Then

                str_ret = str_ret & " AND ("

                While Rst.EOF = False

                    str_ret = str_ret & "CD_CARTEIRA = " & Rst.Fields("CD_CARTEIRA").Value & " OR "

                    Rst.MoveNext()

                End While

                ' Each loop pass appends " OR ", so the last 4 characters are cut before the
                ' parenthesis is closed. For example, "... (CD_CARTEIRA = 1 OR CD_CARTEIRA = 3 OR
                ' " becomes "... (CD_CARTEIRA = 1 OR CD_CARTEIRA = 3)".
                str_ret = Mid(str_ret, 1, Len(str_ret) - 4) & ")"

            End If

            Rst.Close()

            Rst = Nothing

            Rst = Nothing

            Return str_ret

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return "(CD_CARTEIRA > 0)"
        End Try

    End Function

    ''' <summary>
    ''' Validates or fills the payment-method code in Campo_FrPagto against the entity's authorized
    ''' list. An authorized code returns its description. An unauthorized code is flagged, cleared
    ''' and returns "". An empty or non-numeric field is filled with the first authorized code. An
    ''' entity with no rows returns the passed Ds_FrPagto unchanged.
    ''' </summary>
    Public Function Get_Forma_Pagamento_Autorizada(ByVal Campo_FrPagto As Control, _
                                                   ByVal Ds_FrPagto As String, _
                                                   ByVal Cod_Entidade As String) As String

        Try

            If Not IsNumeric(Cod_Entidade) Then

                Return ""

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Autorizada."

            Dim Rst_FrPagto As New ADODB.Recordset

            Dim Sql_FrPagto As String

            Rst_FrPagto.ActiveConnection = ConexaoBd.CnBanco

            Rst_FrPagto.CursorLocation = 3

            Sql_FrPagto = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_ENTIDADES_FORMA_PAGAMENTO_AUTORIZADAS WHERE CD_ENTIDADE  = " & Cod_Entidade

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst_FrPagto, Sql_FrPagto)

            Sql_FrPagto = String.Empty

            If Rst_FrPagto.RecordCount > 0 Then

                ' Unlike Get_Carteira_Autorizada, a non-numeric field is not rejected up front;
                ' the Else branch below fills it instead.
                If IsNumeric(Campo_FrPagto.Text) Then

                    Rst_FrPagto.Filter = "CD_FORMA_PAGAMENTO = " & Campo_FrPagto.Text

                    If Rst_FrPagto.RecordCount > 0 Then

                        Ds_FrPagto = Rst_FrPagto.Fields("DS_FORMA_PAGAMENTO").Value

                        Rst_FrPagto.Close()

                        Return Ds_FrPagto

                    Else

                        Provider_Erro(frm_Principal.ErrorProvider, Campo_FrPagto, "Forma de Pagamento não Autorizada para a Entidade Atual!")

                        Campo_FrPagto.Text = ""

                        Rst_FrPagto.Close()

                        Return ""

                    End If

                Else

                    ' The first row of the unordered query supplies the code, so which authorized
                    ' method is chosen depends on the order the view returns.
                    Campo_FrPagto.Text = Rst_FrPagto.Fields("CD_FORMA_PAGAMENTO").Value

                    Ds_FrPagto = Rst_FrPagto.Fields("DS_FORMA_PAGAMENTO").Value


                    ' Writes the module-level txt_DescCampo. Its effect depends on the code that
                    ' reads that variable.
                    txt_DescCampo = "CD_FORMA_PAGAMENTO"

                End If

            Else

                ' No rows means no restriction. Because Ds_FrPagto is ByVal, the assignments above
                ' change only the returned value and never the caller's variable.
                Rst_FrPagto.Close()

                Return Ds_FrPagto

            End If

            Rst_FrPagto.Close()

            Rst_FrPagto = Nothing

            Rst_FrPagto = Nothing

            Return Ds_FrPagto

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Payment-method counterpart of Get_Carteira_Autorizada_Pesquisa. For example, authorized
    ''' codes 2 and 5 yield "(CD_FORMA_PAGAMENTO &gt; 0) AND (CD_FORMA_PAGAMENTO = 2 OR
    ''' CD_FORMA_PAGAMENTO = 5)". A non-numeric entity yields "".
    ''' </summary>
    Public Function Get_Forma_Pagamento_Autorizada_Pesquisa(ByVal Cod_Entidade As String) As String

        Dim Rst As ADODB.Recordset
        Dim SQL As String
        Dim str_ret As String = "(CD_FORMA_PAGAMENTO > 0)"

        Try

            If Not IsNumeric(Cod_Entidade) Then

                Return ""

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Autorizada."

            Rst = New ADODB.Recordset

            Rst.ActiveConnection = ConexaoBd.CnBanco

            Rst.CursorLocation = 3

            SQL = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_ENTIDADES_FORMA_PAGAMENTO_AUTORIZADAS WHERE CD_ENTIDADE  = " & Cod_Entidade

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst, SQL)

            SQL = String.Empty

            If Rst.RecordCount > 0 Then

                str_ret = str_ret & " AND ("

                While Rst.EOF = False

                    str_ret = str_ret & "CD_FORMA_PAGAMENTO = " & Rst.Fields("CD_FORMA_PAGAMENTO").Value & " OR "

                    Rst.MoveNext()

                End While

                ' Cuts the trailing " OR " (4 characters) left by the loop, then closes the group.
                str_ret = Mid(str_ret, 1, Len(str_ret) - 4) & ")"

            End If

            Rst.Close()

            Rst = Nothing

            Rst = Nothing

            Return str_ret

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Return "(CD_FORMA_PAGAMENTO > 0)"
        End Try

    End Function

    ''' <summary>
    ''' Checks whether Cod_Carteira is authorized for the product typed in Campo_Produto. The only
    ''' outcome is an ErrorProvider mark on the product control. The text is not cleared and nothing
    ''' is returned, so callers cannot read the result from the call.
    ''' </summary>
    Public Sub Get_Carteira_Autorizada_Material(ByVal Campo_Produto As Control, _
                                                 ByVal Cod_Carteira As String)

        Try

            If Not IsNumeric(Campo_Produto.Text) Then

                Exit Sub

            End If

            If Not IsNumeric(Cod_Carteira) Then

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Carteira Autorizada."

            Dim Rst_Carteira_Autorizada As New ADODB.Recordset

            Dim Sql_Carteira_Autorizada As String

            Rst_Carteira_Autorizada.ActiveConnection = ConexaoBd.CnBanco

            Rst_Carteira_Autorizada.CursorLocation = 3

            ' The material code is taken from the control text, which has already passed
            ' IsNumeric.
            Sql_Carteira_Autorizada = "SELECT CD_CARTEIRA, DS_CARTEIRA FROM DBO.SEL_MATERIAIS_CARTEIRA_AUTORIZADAS WHERE CD_MATERIAL  = " & Campo_Produto.Text

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst_Carteira_Autorizada, Sql_Carteira_Autorizada)

            Sql_Carteira_Autorizada = String.Empty

            If Rst_Carteira_Autorizada.RecordCount > 0 Then

                ' A product with no rows is unrestricted and skips this check. Otherwise the
                ' filtered RecordCount tells whether the carteira is in the product's list.
                Rst_Carteira_Autorizada.Filter = "CD_CARTEIRA = " & Cod_Carteira

                If Rst_Carteira_Autorizada.RecordCount <= 0 Then

                    Provider_Erro(frm_Principal.ErrorProvider, Campo_Produto, "Carteira não Autorizada para o Produto Atual!")

                End If

            End If

            Rst_Carteira_Autorizada.Close()

            Rst_Carteira_Autorizada = Nothing

            Rst_Carteira_Autorizada = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Payment-method counterpart of Get_Carteira_Autorizada_Material. An unauthorized code only
    ''' marks Campo_Produto through the ErrorProvider and leaves its text in place.
    ''' </summary>
    Public Sub Get_Forma_Pagamento_Autorizada_Material(ByVal Campo_Produto As Control, _
                                                       ByVal Cod_FrPagto As String)

        Try

            If Not IsNumeric(Campo_Produto.Text) Then

                Exit Sub

            End If

            If Not IsNumeric(Cod_FrPagto) Then

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento Autorizada."

            Dim Rst_FormaPag_Autorizada As New ADODB.Recordset

            Dim Sql_FormaPag_Autorizada As String

            Rst_FormaPag_Autorizada.ActiveConnection = ConexaoBd.CnBanco

            Rst_FormaPag_Autorizada.CursorLocation = 3

            Sql_FormaPag_Autorizada = "SELECT CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO FROM DBO.SEL_MATERIAIS_FORMA_PAGAMENTO_AUTORIZADAS WHERE CD_MATERIAL  = " & Campo_Produto.Text

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst_FormaPag_Autorizada, Sql_FormaPag_Autorizada)

            Sql_FormaPag_Autorizada = String.Empty

            If Rst_FormaPag_Autorizada.RecordCount > 0 Then

                ' This check runs only when the product has authorized rows. Filtering to the
                ' given code leaves no rows exactly when the code is not in the list.
                Rst_FormaPag_Autorizada.Filter = "CD_FORMA_PAGAMENTO = " & Cod_FrPagto

                If Rst_FormaPag_Autorizada.RecordCount <= 0 Then

                    Provider_Erro(frm_Principal.ErrorProvider, Campo_Produto, "Forma de Pagamento não Autorizada para o Produto Atual!")

                End If

            End If

            Rst_FormaPag_Autorizada.Close()

            Rst_FormaPag_Autorizada = Nothing

            Rst_FormaPag_Autorizada = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

End Module
