' Turns the current user's pending service lines into one sales order with one service item per
' line, and marks the source service orders as processed. Gera_Pedidos_Servicos drives the flow:
' it discards non-service rows, renumbers the rest with Ajusta_NrItens, and inserts the order
' header through Executa_Comando. It then reads back the new order key and walks the remaining
' rows. For each service row it picks a stock nature by comparing client and branch states
' (Busca_UF_Cliente_Pedidos, Busca_UF_Filial_Pedidos), then writes the item and runs the tax
' procedure. Shared state is the user's rows in TMP_IMPORTAR_LANCAMENTOS, the global
' Codigo_Pesquisado and the Aliquota_* retention variables.
Imports nMivorio.Funcoes_Gerais.Funcoes
Imports nMivorio.Funcoes_Gerais.Variaveis
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when the label holds no numeric service order, when a service lacks a numeric
    ''' stock nature, or when any exception is handled by Trata_Erros, since the result is then
    ''' never assigned. Returns True with Codigo_Pesquisado = 0 when there is nothing to import, and
    ''' True with Codigo_Pesquisado set to the new order key on success.
    ''' </summary>
    Private Function Gera_Pedidos_Servicos() As Boolean
        Try

            'Verifica se é Pedido de Serviço nrOrdem Mencionado.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gera_Pedidos_Servicos = False
                Exit Function
            End If

            ' Each status update is followed by DoEvents so the main form repaints during the long
            ' run of database calls.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            Application.DoEvents()

            'Verifica se Existe Itens de Serviços.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                ' Zero tells the caller that no order was created, as distinct from the False
                ' returned on failure.
                Codigo_Pesquisado = 0
                Gera_Pedidos_Servicos = True
                Exit Function
            End If

            Dim _Gera_Pedido As String = 0
            Dim Codigo_Cliente As String = 0
            Dim CodFilial As String = 0

            Dim Cd_CME_DUF, DsCmeDUF, Msg As String

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            'Limpa Tabela para Início de Importação
            CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)
            ' Renumbering must happen before the item loop, because each service insert selects
            ' its source row by CD_USUARIO plus CD_ITEM and relies on that pair matching exactly
            ' one row.
            Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Pedido - Serviços."
            Application.DoEvents()

            If Not IsDate(txt_DtEntrega.Text) Then
                ' Guarantees CDate below gets a parseable value; otherwise the header insert would
                ' throw and fall into the Catch block.
                txt_DtEntrega.Text = Busca_DataHora_Servidor(1)
            End If

            ' Each ? is bound by position to the trailing arguments: client, portfolio, payment
            ' form, seller, then observation. DT_EMISSAO comes from CONVERT style 112, which gives
            ' 8 characters (yyyymmdd), so SUBSTRING up to 10 keeps them all. DT_ENTREGA is sent as
            ' a quoted yyMMdd literal. The observation ends with the order-number caption, and the
            ' loop later appends each service-order number to it.
            Executa_Comando("INSERT INTO DBO.TBL_PEDIDOS (    CD_EMPRESA,             CD_FILIAL,             CD_CLIENTE,                   CD_STATUS,                 CD_ORDEM_SERVICO,        CD_CARTEIRA,                  CD_FORMA_PAGAMENTO,      CD_FRETE,    CD_VENDEDOR,                  CD_USUARIO,             CD_USUARIOAT,       DT_EMISSAO,                                              DT_ENTREGA,                                          DT_CADASTRO, DT_ATUALIZACAO,      DS_OBS)" & _
                            "VALUES                      (" & Codigo_Empresa & ", " & _
                                             Codigo_Filial & ", ?,  " & _
                                             Cod_Status_Pedido & ", " & _
                                             lbl_Cod.Text & ", ?, ?, 1,       ?, " & _
                                             Codigo_Usuario & ", " & _
                                             Codigo_Usuario & ", SUBSTRING(CONVERT(VARCHAR, GETDATE(), 112), 1, 10), '" & _
                                             Format(CDate(txt_DtEntrega.Text), "yyMMdd") & "', GETDATE(),   GETDATE(),      ?)", _
                                             txt_Cliente.Text, txt_Carteira.Text, txt_FrPagto.Text, txt_Vendedor.Text, _
                                             txt_OBS.Text & " - Ordem de Serviço Nr. ")

            ' The item loop runs only when this returns a numeric key. The value is still copied
            ' into Codigo_Pesquisado at the end either way.
            Dim Codigo_Pedido As String = Busca_Identity("TBL_PEDIDOS")
            Dim OperacaoAtual As String = ""

            If IsNumeric(Codigo_Pedido) Then

                Dim rs_Pedidos_Servicos As ADODB.Recordset = New ADODB.Recordset
                Dim rs_Materiais_Servicos, rs_Importacoes As ADODB.Recordset
                Dim Sql, _UF, _UF_Emitente As String
                Dim CountItemServico As Integer

                rs_Materiais_Servicos = New ADODB.Recordset
                With rs_Materiais_Servicos
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' rs_Importacoes and rs_Pedidos_Servicos point to the same Recordset object. Field
                ' reads through either name see the current row, and MoveNext through one advances
                ' both.
                rs_Importacoes = rs_Pedidos_Servicos
                With rs_Importacoes
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Ordering by CD_IMPORTACAO keeps all rows of one service order contiguous. The
                ' change check on OperacaoAtual further down depends on this to handle each
                ' service order only once.
                Sql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_IMPORTACAO, CD_ITEM"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_Pedidos_Servicos, Sql)
                Sql = String.Empty

                If rs_Importacoes.RecordCount > 0 Then

                    ' Numbers the order's service items 1, 2, 3… in loop order, independent of the
                    ' CD_ITEM values in the temporary table.
                    CountItemServico = 1
                    rs_Importacoes.MoveFirst()

                    Dim _Cd_CME_DUF As String = ""
                    Dim _DsCmeDUF As String = ""
                    Dim _UF_Cliente, _UF_Filial As String

                    ' Both states are fetched once per order, because the header already fixes
                    ' client and branch. If both lookups fail they return "", compare equal, and
                    ' the in-state columns are used.
                    _UF_Cliente = Busca_UF_Cliente_Pedidos(Codigo_Pedido)
                    _UF_Filial = Busca_UF_Filial_Pedidos(Codigo_Pedido)

                    ' _Cd_CME_DUF and _DsCmeDUF are declared outside the loop and keep their last
                    ' values between rows; each service row overwrites them before use.
                    Do Until rs_Importacoes.EOF

                        ''Verifico se é Linha de Serviço e Já Obtenho a CME.
                        If rs_Pedidos_Servicos.Fields("X_SERVICO").Value = True Then
                            With rs_Materiais_Servicos
                                If .State = 1 Then .Close()

                                ' The material is looked up by its numeric code concatenated into
                                ' the SQL. Reading Fields assumes the view returns a row for that
                                ' material.
                                Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & rs_Pedidos_Servicos.Fields("CD_MATERIAL").Value & ")"
                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_Materiais_Servicos, Sql)
                                Sql = String.Empty

                                ' Same state for client and branch selects the DUF stock nature
                                ' columns; different states select FUF. Both results go into the
                                ' same pair of variables, so code below does not need to know
                                ' which case applied.
                                If _UF_Cliente = _UF_Filial Then
                                    ' Pega a CME do Estado.
                                    If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then
                                        _Cd_CME_DUF = .Fields("CD_CME_DUF").Value
                                    Else
                                        _Cd_CME_DUF = ""
                                    End If

                                    If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then
                                        _DsCmeDUF = .Fields("DS_CME_DUF").Value
                                    Else
                                        _DsCmeDUF = ""
                                    End If
                                Else
                                    ' Pega a CME de Fora do Estado.
                                    If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then
                                        _Cd_CME_DUF = .Fields("CD_CME_FUF").Value
                                    Else
                                        _Cd_CME_DUF = ""
                                    End If

                                    If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then
                                        _DsCmeDUF = .Fields("DS_CME_FUF").Value
                                    Else
                                        _DsCmeDUF = ""
                                    End If
                                End If

                                .Close()
                            End With

                            ' A NULL nature was turned into "" above, and IsNumeric("") is False,
                            ' so a missing configuration stops the whole import here. Rows already
                            ' inserted for this order are left as they are.
                            If Not IsNumeric(_Cd_CME_DUF) Then
                                MsgBox("Natureza do Estoque do Serviço: " & rs_Importacoes.Fields("DS_MATERIAL").Value & _
                                       " não está Configurado no Cadastro de Serviços!" & vbCrLf & _
                                       "Favor Verificar Configurações.", MsgBoxStyle.Exclamation, _
                                       My.Application.Info.Title)

                                ' Closing through one name closes the shared recordset for both
                                ' names before leaving.
                                rs_Importacoes.Close()
                                rs_Pedidos_Servicos = Nothing

                                Gera_Pedidos_Servicos = False
                                Exit Function
                            End If
                        End If

                        'Zero os Aliquotas da Retencao que seram do Fornecedor depois.
                        If IsNumeric(rs_Importacoes.Fields("CD_IMPORTACAO").Value) Then

                            Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & rs_Importacoes.Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & rs_Pedidos_Servicos.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                            ' All three retention rates are reset to "0,00" for every row,
                            ' whichever branch runs, before the service's own rates are fetched.
                            Aliquota_INSS = "0,00"
                            Aliquota_IRRF = "0,00"
                            Aliquota_CSLL = "0,00"

                        Else

                            Aliquota_INSS = "0,00"
                            Aliquota_IRRF = "0,00"
                            Aliquota_CSLL = "0,00"

                        End If

                        'Verifico se é Linha de Serviço.
                        If rs_Pedidos_Servicos.Fields("X_SERVICO").Value = True Then

                            ' Pegar Impostos de Serviço
                            Get_Aliquota_Impostos(_Cd_CME_DUF, rs_Pedidos_Servicos.Fields("CD_MATERIAL").Value)

                            frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                            Application.DoEvents()

                            ' INSERT…SELECT copies quantity, prices, ISS rate, description, unit,
                            ' commission and notes straight from the temporary row. VL_TOTAL also
                            ' serves as VL_BASE_ISS. The two ? take seller and nature description
                            ' in that order. Each rate goes through CDbl and then has its comma
                            ' replaced by a dot so SQL gets a decimal literal: under a
                            ' comma-decimal culture "2,50" becomes 2.5, printed "2,5", sent as
                            ' 2.5.
                            Executa_Comando("INSERT INTO DBO.TBL_PEDIDOS_SERVICOS (CD_PEDIDO,              CD_ITEM,                 CD_VENDEDOR,              CD_SERVICO,      CD_USUARIO,             CD_USUARIOAT,           CD_CME,           DS_CME,      NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ISS, AL_ISS,     AL_IRRF,                                        AL_INSS,                                        AL_CSLL,                                    DS_SERVICO,  DS_UNIDADE, PR_COMISSAO, DS_INFO_ADICIONAL_NFE, DT_ATUALIZACAO)" & _
                                                     "SELECT                            " & Codigo_Pedido & ", " & _
                                                              CountItemServico & ", " & _
                                                              "?, " & _
                                                                     "CD_MATERIAL, " & _
                                                                     Codigo_Usuario & ", " & _
                                                                     Codigo_Usuario & ", " & _
                                                                     _Cd_CME_DUF & ", " & _
                                                                     "?, " & _
                                                                     "NR_QUANTIDADE, " & _
                                                                     "VL_UNITARIO, " & _
                                                                     "VL_TOTAL, " & _
                                                                     "VL_TOTAL,    " & _
                                                                     "AL_ISS, " & _
                                                                     Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & _
                                                                     Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & _
                                                                     Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " & _
                                                                     "DS_MATERIAL, " & _
                                                                     "DS_UNIDADE, " & _
                                                                     "PR_COMISSAO, " & _
                                                                     "DS_OBS,                " & _
                                                                     "GETDATE() " & _
                            "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & rs_Pedidos_Servicos.Fields("CD_ITEM").Value & "", _
                                                     txt_Vendedor.Text, _DsCmeDUF)


                            ' Incremented right after the insert, so the procedure call below must
                            ' subtract one to target the item just written. Example: the first
                            ' service is inserted as item 1, the counter becomes 2, and the
                            ' procedure receives 1.
                            CountItemServico = CountItemServico + 1

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                            Application.DoEvents()

                            CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_PEDIDOS_SERVICOS " & Codigo_Pedido & ", " & (CountItemServico - 1) & ", " & _
                                            _Cd_CME_DUF & ", " & rs_Pedidos_Servicos.Fields("CD_MATERIAL").Value)

                        End If

                        ' Non-numeric import codes skip the status and observation updates
                        ' entirely.
                        If IsNumeric(rs_Importacoes.Fields("CD_IMPORTACAO").Value) Then
                            ' Fires once per distinct service order thanks to the sort order.
                            ' Example: import codes 15, 15, 17 trigger the update for 15 and for
                            ' 17 only. OperacaoAtual starts as "", so the first numeric code
                            ' always triggers it.
                            If OperacaoAtual <> rs_Importacoes.Fields("CD_IMPORTACAO").Value.ToString Then

                                OperacaoAtual = rs_Importacoes.Fields("CD_IMPORTACAO").Value

                                frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                Application.DoEvents()

                                'Atualiza o Status da Ordem de Serviço.
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & OperacaoAtual)
                                ' Called right after the status change, for the same CD_ORDEM
                                ' filter on the same table.
                                GravarMD5(String.Format("CD_ORDEM = {0}", OperacaoAtual), "TBL_ORDEM_SERVICO", "")

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                Application.DoEvents()
                                ' Appends the number wrapped in spaces. With orders 15 and 17 the
                                ' observation ends "… Nr.  15  17 ".
                                CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET DS_OBS = DS_OBS + ' " & OperacaoAtual & " ' WHERE CD_PEDIDO = " & Codigo_Pedido)
                            End If
                        End If

                        Application.DoEvents()

                        rs_Importacoes.MoveNext()

                    Loop

                End If
                ' Runs only after the numeric-key check passed, so the shared recordset was opened
                ' and is closed once here.
                rs_Importacoes.Close()
                rs_Pedidos_Servicos = Nothing

                rs_Materiais_Servicos = Nothing

                rs_Importacoes = Nothing

            End If

            ' Hands the new order key to the rest of the form through the shared variable.
            Codigo_Pesquisado = Codigo_Pedido

            Gera_Pedidos_Servicos = True

        Catch ex As Exception
            ' The trace is rebuilt from the exception so that frame 0 is where the error was
            ' raised, giving a meaningful line number in the message.
            Dim trace As New System.Diagnostics.StackTrace(True)
            trace = New StackTrace(ex, True)
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & _
                             vbCrLf & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString(), Me.GetType.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Runs a text command whose ? placeholders are filled, in order, by the values passed. Every
    ''' value is sent as a Unicode variable string, so the database converts numeric or date columns
    ''' itself. Size is kept at least 1 so an empty string still has a valid parameter length.
    ''' </summary>
    Private Sub Executa_Comando(ByVal Sql As String, ByVal ParamArray Valores() As String)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = ConexaoBd.CnBanco
        cmd.CommandType = CommandTypeEnum.adCmdText
        cmd.CommandText = Sql
        For Each Valor As String In Valores
            cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Valor)), Valor))
        Next
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' Rewrites CD_ITEM for all the current user's temporary rows as 1..n in their existing CD_ITEM
    ''' order, keyed by CD_ID. Example: items 3, 7, 9 become 1, 2, 3. Rows sharing the same CD_ITEM
    ''' get distinct numbers, in whatever order the query returns them. Also resets
    ''' Codigo_Pesquisado to 0 and ends with the status bar set to "Pronto.".
    ''' </summary>
    Private Sub Ajusta_NrItens()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Ajustando Itens."
            Application.DoEvents()

            Dim rs_Pedidos_Itens As ADODB.Recordset
            Dim Sql, Msg As String

            Dim _Item As Long

            rs_Pedidos_Itens = New ADODB.Recordset
            With rs_Pedidos_Itens
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Sql = "SELECT * FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_ITEM"
            ' The recordset is read-only; each change is a separate UPDATE by CD_ID, so the rows
            ' being read are not edited through the cursor.
            rs_Pedidos_Itens.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            Codigo_Pesquisado = 0
            Sql = String.Empty

            If rs_Pedidos_Itens.RecordCount > 0 Then
                rs_Pedidos_Itens.MoveFirst()

                _Item = 1

                Do Until rs_Pedidos_Itens.EOF

                    CnBanco.Execute("UPDATE DBO.TMP_IMPORTAR_LANCAMENTOS SET CD_ITEM = " & _Item & " WHERE CD_ID = " & rs_Pedidos_Itens.Fields("CD_ID").Value)
                    _Item = _Item + 1

                    rs_Pedidos_Itens.MoveNext()
                Loop
            End If

            rs_Pedidos_Itens.Close()
            rs_Pedidos_Itens = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors are reported and swallowed, so the caller continues even if the renumbering
            ' stopped partway.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the client state for an invoicing entry from the first row of the view. An empty
    ''' result or a NULL value raises an error, which is caught and turned into "".
    ''' </summary>
    Private Function Busca_UF_Cliente(ByVal Cd_Lancamento As Long) As String
        Try

            Dim rs_PesqUFCliente As ADODB.Recordset
            Dim Sql As String = ""

            rs_PesqUFCliente = New ADODB.Recordset
            With rs_PesqUFCliente
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_CLIENTE_NOTA_FATURAMENTO WHERE (CD_LANCAMENTO = " & Cd_Lancamento & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_PesqUFCliente, Sql)
                Sql = String.Empty

                Busca_UF_Cliente = .Fields("DS_UF").Value
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Busca_UF_Cliente = ""
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as Busca_UF_Cliente, reading the branch state for an invoicing entry, with ""
    ''' on any error.
    ''' </summary>
    Private Function Busca_UF_Filial(ByVal Cd_Lancamento As Long) As String
        Try

            Dim rs_PesqUFFilial As ADODB.Recordset
            Dim Sql As String = ""

            rs_PesqUFFilial = New ADODB.Recordset
            With rs_PesqUFFilial
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_FILIAL_NOTA_FATURAMENTO WHERE (CD_LANCAMENTO = " & Cd_Lancamento & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_PesqUFFilial, Sql)
                Sql = String.Empty

                Busca_UF_Filial = .Fields("DS_UF").Value
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Busca_UF_Filial = ""
        End Try
    End Function

    ''' <summary>
    ''' Client state keyed by order number, used by the service-item loop to choose between DUF and
    ''' FUF stock natures. Any failure yields "".
    ''' </summary>
    Private Function Busca_UF_Cliente_Pedidos(ByVal Cd_Lancamento As Long) As String
        Try

            Dim rs_PesqUFCliente As ADODB.Recordset
            Dim Sql As String = ""

            rs_PesqUFCliente = New ADODB.Recordset
            With rs_PesqUFCliente
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_CLIENTE_PEDIDOS WHERE (CD_PEDIDO = " & Cd_Lancamento & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_PesqUFCliente, Sql)
                Sql = String.Empty

                Busca_UF_Cliente_Pedidos = .Fields("DS_UF").Value
                .Close()
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Busca_UF_Cliente_Pedidos = ""
        End Try
    End Function

    ''' <summary>
    ''' Branch state keyed by order number, the counterpart of Busca_UF_Cliente_Pedidos. On failure
    ''' it returns "", the same value the client lookup returns on failure.
    ''' </summary>
    Private Function Busca_UF_Filial_Pedidos(ByVal Cd_Lancamento As Long) As String
        Try

            Dim rs_PesqUFFilial As ADODB.Recordset
            Dim Sql As String = ""

            rs_PesqUFFilial = New ADODB.Recordset
            With rs_PesqUFFilial
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT DS_UF FROM DBO.SEL_PESQUISA_UF_FILIAL_PEDIDOS WHERE (CD_PEDIDO = " & Cd_Lancamento & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rs_PesqUFFilial, Sql)
                Sql = String.Empty

                Busca_UF_Filial_Pedidos = .Fields("DS_UF").Value
                .Close()
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Busca_UF_Filial_Pedidos = ""
        End Try
    End Function
End Class
