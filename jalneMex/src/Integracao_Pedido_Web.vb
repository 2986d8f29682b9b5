' Copies stock movements and payment-form links from the local database (Variaveis.CnBanco) into
' the remote Pedido Web database (Variaveis.CnBanco_PedidosWeb). Conectar_Pedido_Web must run
' first. It opens the remote connection and sets Variaveis.Cod_Empresa_Pedido_Web, the remote
' company code that the other public methods use both to find and to stamp the rows they write.
' Each of those methods reads source rows locally with a read-only recordset. For each source row
' it reopens one shared remote recordset on the matching key and either adds a row or overwrites
' the one found. Every method reports progress through Variaveis.st_Status and passes any
' exception to Trata_Erros, so an error ends the method without reaching the caller.
Imports ADODB

Public Class Integracao_Pedido_Web

#Region "Variaveis"

    ''' <summary>
    ''' Server date and time captured by the connecting constructor through
    ''' Busca_DataHora_Servidor(4); it stays empty when the parameterless constructor is used or
    ''' when connecting or the lookup fails.
    ''' </summary>
    Private Dt_Atual As String = ""

#End Region

#Region "Construtores"

    'Construtor Padrão.
    Public Sub New()

    End Sub

    'Construtor que Busca a Data Atual do Servidor.
    Sub New(_Conexao As Conexao)
        Try
            'Abrindo a Conexão com o Banco...
            _Conexao.Conectar(True)

            ' Setting the status text and then calling Application.DoEvents lets the form repaint
            ' the label before the next blocking database call; the same pair precedes each slow
            ' step in this class.
            Variaveis.st_Status.Text = "Aguarde... Buscando Data Atual do Servidor."
            Application.DoEvents()

            Dt_Atual = Busca_DataHora_Servidor(4)

        Catch ex As Exception
            ' The error is reported with the method name appended, and construction still
            ' completes, so the caller receives an instance even when connecting failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Conectar Banco Pedido Web"

    ''' <summary>
    ''' Opens the remote connection, then looks for the remote company whose NR_CNPJ equals the
    ''' local company's CPF/CNPJ without punctuation, storing its CD_EMPRESA in
    ''' Variaveis.Cod_Empresa_Pedido_Web; Cod_Empresa is the local company code.
    ''' </summary>
    Public Sub Conectar_Pedido_Web(Cod_Empresa As Integer)
        Try
            Dim Cnn As String = ""
            Dim BuscarLO As New Cryptografia

            Dim Ls_SQL As String = ""
            Dim Rs_Licenca_Web As ADODB.Recordset

            Dim Cnpj_CpfEmp As String = vbNullString

            Dim CodEntidade_Web As String = ""

            ' Fixed connection to the Pedido_Web catalog through the SQLOLEDB provider; the string
            ' is cleared right after Open.
            Cnn = "Provider=SQLOLEDB.1;Password=<SENHA_PEDIDO_WEB>;Persist Security Info = True; User ID = Pedido_Web;Initial Catalog=Pedido_Web;Data Source = pedidoweb-servidor.example,391"

            ' State 1 is the ADO open state; an open connection is closed first because ADO does
            ' not allow ConnectionString to change while it is open, which matters when this
            ' method is called a second time.
            If CnBanco_PedidosWeb.State = 1 Then
                CnBanco_PedidosWeb.Close()
            End If

            ' Both timeouts are in seconds, giving the remote server two minutes to connect and
            ' two minutes per command before ADO raises an error.
            CnBanco_PedidosWeb.ConnectionTimeout = 120
            CnBanco_PedidosWeb.CommandTimeout = 120
            ' With a client-side cursor ADO fetches the whole result, so RecordCount returns the
            ' real row count that the RecordCount > 0 checks throughout this class rely on.
            CnBanco_PedidosWeb.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            CnBanco_PedidosWeb.ConnectionString = Cnn

            CnBanco_PedidosWeb.Open()

            Cnn = String.Empty

            Variaveis.st_Status.Text = "Aguarde... Verificando Licença Pedido Web."
            Application.DoEvents()

            'Buscando CNPJ da Entidade
            Ls_SQL = String.Empty
            Rs_Licenca_Web = New ADODB.RecordsetClass
            Rs_Licenca_Web.ActiveConnection = CnBanco_PedidosWeb
            Rs_Licenca_Web.CursorLocation = CursorLocationEnum.adUseClient

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Empresa Local."
            Application.DoEvents()

            ' Two lookups through the shared Busca_Campo_Tabela helper: first the entity code
            ' linked to the local company, then that entity's CPF/CNPJ.
            CodEntidade_Web = Busca_Campo_Tabela("", "CD_ENTIDADE", "TBL_EMPRESAS", "CD_EMPRESA = " & Cod_Empresa, "")

            Variaveis.st_Status.Text = "Aguarde... Entidade da Empresa."
            Application.DoEvents()

            Cnpj_CpfEmp = Busca_Campo_Tabela("", "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & CodEntidade_Web, "")

            Variaveis.st_Status.Text = "Aguarde... Entidade da Empresa Encontrada: " & Cnpj_CpfEmp
            Application.DoEvents()

            'Tirando Pontos.
            Cnpj_CpfEmp = Replace(Replace(Replace(Cnpj_CpfEmp, "-", ""), "/", ""), ".", "")

            With Rs_Licenca_Web
                If .State = 1 Then
                    .Close()
                End If

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Licença."
                Application.DoEvents()

                ' Single quotes are doubled so the value stays inside the SQL string literal.
                Ls_SQL = "SELECT CD_EMPRESA FROM DBO.TBL_EMPRESAS WHERE NR_CNPJ = '" & Replace(Cnpj_CpfEmp, "'", "''") & "'"

                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                Ls_SQL = String.Empty

                ' If several remote companies share the CNPJ, only the first is used. When none
                ' matches, the code becomes 0, and the later methods then search and write remote
                ' rows with CD_EMPRESA = 0.
                If .RecordCount > 0 Then
                    Variaveis.st_Status.Text = "Aguarde... Licença Encontrada."
                    Application.DoEvents()

                    Variaveis.Cod_Empresa_Pedido_Web = .Fields("CD_EMPRESA").Value
                Else
                    Variaveis.Cod_Empresa_Pedido_Web = 0
                End If
            End With

        Catch ex As Exception
            ' On an error, Cod_Empresa_Pedido_Web keeps whatever value it had before this call.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try

    End Sub

#End Region

#Region "Integrar Notas Compra"

    ''' <summary>
    ''' Mirrors the items of local purchase entry Cod_Lancamento into remote
    ''' TBL_MOVIMENTACAO_ESTOQUE as stock entries with origin 'COM', considering only items whose
    ''' CME has X_INTEGRAR_PEDIDO_WEB = 1. Ds_Operacao "INCLUIR" inserts or refreshes each item's
    ''' row, and any other value deletes it.
    ''' </summary>
    Public Sub Integrar_NotasCompra(Cod_Lancamento As Integer, Ds_Operacao As String)
        Try
            Dim Ls_SQL As String = String.Empty
            Dim Rs_Notas_Compra As New Recordset
            Dim Rs_Temp As New Recordset

            Rs_Notas_Compra.ActiveConnection = Variaveis.CnBanco
            Rs_Notas_Compra.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Temp.ActiveConnection = Variaveis.CnBanco_PedidosWeb
            Rs_Temp.CursorLocation = CursorLocationEnum.adUseClient

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Notas de Compras para Integração."
            Application.DoEvents()

            With Rs_Notas_Compra
                If .State = 1 Then
                    .Close()
                End If

                ' The CME join supplies the integration flag, and the header join supplies
                ' DT_ENTRADA, which becomes the movement date.
                Ls_SQL = "SELECT ITEM.CD_ENTRADA, ITEM.CD_ID, ITEM.CD_MATERIAL, ITEM.NR_QUANTIDADE, CME.X_INTEGRAR_PEDIDO_WEB, CAB.DT_ENTRADA FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS ITEM INNER JOIN TBL_CME CME ON CME.CD_CME = ITEM.CD_CME " &
                    " INNER JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA CAB ON ITEM.CD_ENTRADA = CAB.CD_ENTRADA WHERE CAB.CD_ENTRADA = " & Cod_Lancamento & " AND X_INTEGRAR_PEDIDO_WEB = 1"

                ' Under a client cursor ADO opens a static snapshot even though adOpenDynamic is
                ' requested, so the loop walks a fixed set of rows.
                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Ls_SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False

                        With Rs_Temp
                            Variaveis.st_Status.Text = "Aguarde... Gravando Movimentação das Notas de Compra."
                            Application.DoEvents()

                            ' Rs_Temp is reused for every item, so the previous item's query must
                            ' be closed before Open is called again.
                            If .State = 1 Then
                                .Close()
                            End If

                            ' A remote movement is identified by company, source entry, origin
                            ' 'COM' and item ID. For example, entry 50 item 2 looks for
                            ' CD_LANCAMENTO_QE = 50 AND CD_ID_QE = 2, so reprocessing the same
                            ' entry updates its rows instead of duplicating them.
                            Ls_SQL = "SELECT * FROM TBL_MOVIMENTACAO_ESTOQUE WHERE CD_EMPRESA = " & Cod_Empresa_Pedido_Web & " AND CD_LANCAMENTO_QE = " & Rs_Notas_Compra.Fields("CD_ENTRADA").Value & " " & " AND DS_ORIGEM_QE = 'COM' AND CD_ID_QE = " & Rs_Notas_Compra.Fields("CD_ID").Value

                            .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Ls_SQL = String.Empty

                            If Ds_Operacao = "INCLUIR" Then
                                ' AddNew is called only when nothing matched; otherwise the
                                ' assignments below overwrite the first matched row, making the
                                ' write an upsert.
                                If .RecordCount <= 0 Then
                                    .AddNew()
                                End If

                                .Fields("CD_EMPRESA").Value = Cod_Empresa_Pedido_Web
                                .Fields("CD_PRODUTO").Value = Rs_Notas_Compra.Fields("CD_MATERIAL").Value
                                .Fields("DT_MOVIMENTACAO").Value = Rs_Notas_Compra.Fields("DT_ENTRADA").Value
                                .Fields("NR_OPERACAO").Value = 1 'Caso seja Compra ou Saldo =1 Entrada Estoque
                                .Fields("NR_QUANTIDADE").Value = Rs_Notas_Compra.Fields("NR_QUANTIDADE").Value
                                .Fields("CD_LANCAMENTO_QE").Value = Rs_Notas_Compra.Fields("CD_ENTRADA").Value
                                .Fields("DS_ORIGEM_QE").Value = "COM"
                                .Fields("CD_ID_QE").Value = Rs_Notas_Compra.Fields("CD_ID").Value
                                ' Update writes the row to the remote table at once, with no
                                ' enclosing transaction, so an error on a later item leaves the
                                ' earlier items already written.
                                .Update()
                            Else
                                ' Any operation other than "INCLUIR" removes the matched row; if
                                ' several rows share the key, only the current, first one is
                                ' deleted.
                                If .RecordCount > 0 Then
                                    .Delete(ADODB.AffectEnum.adAffectCurrent)
                                End If
                            End If
                        End With

                        ' This line is outside the inner With block, so it advances the local item
                        ' recordset, not Rs_Temp.
                        .MoveNext()
                    End While
                End If
            End With

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Integrar Outas Entradas"

    ''' <summary>
    ''' Follows the same flow as Integrar_NotasCompra, but for issued notes in TBL_NOTAS_EMITIDAS,
    ''' using CD_NOTA as the source code and writing origin 'OUE'. DT_EMISSAO is aliased to
    ''' DT_ENTRADA so the copy below reads the same column name as the purchase version.
    ''' </summary>
    Public Sub Integrar_OutrasEntradas(Cod_Lancamento As Integer, Ds_Operacao As String)
        Try
            Dim Ls_SQL As String = String.Empty
            Dim Rs_Notas_Compra As New Recordset
            Dim Rs_Temp As New Recordset

            Rs_Notas_Compra.ActiveConnection = Variaveis.CnBanco
            Rs_Notas_Compra.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Temp.ActiveConnection = Variaveis.CnBanco_PedidosWeb
            Rs_Temp.CursorLocation = CursorLocationEnum.adUseClient

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Movimentação de Outras NF/Entradas para Integração."
            Application.DoEvents()

            With Rs_Notas_Compra

                If .State = 1 Then
                    .Close()
                End If

                'Como cada nota possuirá somente um item,
                'não é preciso criar um cursor dinâmico de ItensNotaFiscal...
                Ls_SQL = "SELECT ITEM.CD_NOTA, ITEM.CD_ID, ITEM.CD_MATERIAL, ITEM.NR_QUANTIDADE, CME.X_INTEGRAR_PEDIDO_WEB, CAB.DT_EMISSAO AS DT_ENTRADA FROM DBO.TBL_NOTAS_EMITIDAS_ITENS ITEM" & _
                    " INNER JOIN DBO.TBL_CME CME ON CME.CD_CME = ITEM.CD_CME" & _
                    " INNER JOIN DBO.TBL_NOTAS_EMITIDAS CAB ON ITEM.CD_NOTA = CAB.CD_NOTA" & _
                    " WHERE CAB.CD_NOTA = " & Cod_Lancamento & "AND X_INTEGRAR_PEDIDO_WEB = 1"

                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Ls_SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False

                        With Rs_Temp

                            If .State = 1 Then
                                .Close()
                            End If

                            Variaveis.st_Status.Text = "Aguarde... Gravando Movimentação das Outras NF/Entradas."
                            Application.DoEvents()

                            ' Because the key uses origin 'OUE', a note and a purchase entry with
                            ' the same number and item ID map to different remote rows.
                            Ls_SQL = "SELECT * FROM TBL_MOVIMENTACAO_ESTOQUE WHERE CD_EMPRESA = " & Cod_Empresa_Pedido_Web &
                                " AND CD_LANCAMENTO_QE = " & Rs_Notas_Compra.Fields("CD_NOTA").Value &
                                " AND DS_ORIGEM_QE = 'OUE'" &
                                " AND CD_ID_QE = " & Rs_Notas_Compra.Fields("CD_ID").Value

                            .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Ls_SQL = String.Empty

                            ' Same rule as for purchases: "INCLUIR" adds or overwrites the row,
                            ' and anything else deletes the first match.
                            If Ds_Operacao = "INCLUIR" Then
                                If .RecordCount <= 0 Then
                                    .AddNew()
                                End If

                                .Fields("CD_EMPRESA").Value = Cod_Empresa_Pedido_Web
                                .Fields("CD_PRODUTO").Value = Rs_Notas_Compra.Fields("CD_MATERIAL").Value
                                .Fields("DT_MOVIMENTACAO").Value = Rs_Notas_Compra.Fields("DT_ENTRADA").Value
                                .Fields("NR_OPERACAO").Value = 1 'Caso seja Compra ou Saldo =1 Entrada Estoque
                                .Fields("NR_QUANTIDADE").Value = Rs_Notas_Compra.Fields("NR_QUANTIDADE").Value
                                .Fields("CD_LANCAMENTO_QE").Value = Rs_Notas_Compra.Fields("CD_NOTA").Value
                                .Fields("DS_ORIGEM_QE").Value = "OUE"
                                .Fields("CD_ID_QE").Value = Rs_Notas_Compra.Fields("CD_ID").Value
                                .Update()
                            Else
                                If .RecordCount > 0 Then
                                    .Delete(ADODB.AffectEnum.adAffectCurrent)
                                End If
                            End If
                        End With

                        ' Advances the local note-item recordset, the target of the outer With.
                        .MoveNext()
                    End While
                End If
            End With

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Integração Carteiras Forma de Pagamento Vinculado"

    ''' <summary>
    ''' Pushes each payment form linked to carteira Cod_Carteira with X_INTEGRACAO_PEDIDO_WEB = 1
    ''' into remote TBL_CARTEIRAS_FORMA_PAGAMENTO_VINCULADA. Rows are keyed by remote company,
    ''' carteira and form, and each one records Ds_Usuario_Integracao. Nothing is removed here;
    ''' forms that are no longer flagged are handled afterwards by
    ''' Validar_Carteiras_Forma_Pagamento_Excluidas.
    ''' </summary>
    Public Sub Integrar_Carteira_Forma_Pagamento_Vinculado(Cod_Carteira As Integer, Ds_Usuario_Integracao As String)
        Try
            Dim Ls_SQL As String = String.Empty
            Dim Rs_Carteiras_Forma_Pagamento_Vinculadas As New Recordset
            Dim Rs_Temp As New Recordset

            Rs_Carteiras_Forma_Pagamento_Vinculadas.ActiveConnection = Variaveis.CnBanco
            Rs_Carteiras_Forma_Pagamento_Vinculadas.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Temp.ActiveConnection = Variaveis.CnBanco_PedidosWeb
            Rs_Temp.CursorLocation = CursorLocationEnum.adUseClient

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Formas de Pagamento Vinculadas à Carteira."
            Application.DoEvents()

            With Rs_Carteiras_Forma_Pagamento_Vinculadas
                If .State = 1 Then
                    .Close()
                End If

                ' The local view calls the form column CD_FORMA_PAGAMENTO, while the remote table
                ' calls it CD_FORMAPAGTO; the code below maps one to the other.
                Ls_SQL = "SELECT * FROM SEL_FINANCEIRO_CARTEIRA_FORMAS_PAGAMENTO_VINCULADA WHERE X_INTEGRACAO_PEDIDO_WEB = 1 AND CD_CARTEIRA = " & Cod_Carteira

                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Ls_SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False

                        With Rs_Temp

                            If .State = 1 Then
                                .Close()
                            End If

                            Variaveis.st_Status.Text = "Aguarde... Gravando Formas de Pagamento Vinculadas à Carteira."
                            Application.DoEvents()

                            Ls_SQL = "SELECT * FROM TBL_CARTEIRAS_FORMA_PAGAMENTO_VINCULADA WHERE CD_EMPRESA = " & Cod_Empresa_Pedido_Web & " AND CD_CARTEIRA = " & Rs_Carteiras_Forma_Pagamento_Vinculadas.Fields("CD_CARTEIRA").Value & " AND CD_FORMAPAGTO = " & Rs_Carteiras_Forma_Pagamento_Vinculadas.Fields("CD_FORMA_PAGAMENTO").Value

                            .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Ls_SQL = String.Empty

                            ' Adds a row only when the key is missing; otherwise the first match
                            ' is overwritten.
                            If .RecordCount <= 0 Then
                                .AddNew()
                            End If

                            .Fields("CD_EMPRESA").Value = Cod_Empresa_Pedido_Web
                            .Fields("CD_CARTEIRA").Value = Rs_Carteiras_Forma_Pagamento_Vinculadas.Fields("CD_CARTEIRA").Value
                            .Fields("CD_FORMAPAGTO").Value = Rs_Carteiras_Forma_Pagamento_Vinculadas.Fields("CD_FORMA_PAGAMENTO").Value
                            .Fields("CD_ITEM").Value = Rs_Carteiras_Forma_Pagamento_Vinculadas.Fields("CD_ITEM").Value
                            .Fields("DS_USUARIO_INTEGRACAO_QE").Value = Ds_Usuario_Integracao
                            ' Writing 0 on every refresh also clears a deletion mark that an
                            ' earlier validation set, once the form is flagged for integration
                            ' again.
                            .Fields("X_EXCLUIDO_QE").Value = 0 'ZERO quer dizer, ainda não está excluído, ação que será feita em um outro momento...
                            .Update()
                        End With

                        ' Advances the local view recordset, the target of the outer With.
                        .MoveNext()
                    End While
                End If
            End With

            'Validando as Excluidas
            Validar_Carteiras_Forma_Pagamento_Excluidas(Cod_Carteira)

        Catch Ex As Exception
            ' An error inside the loop jumps here, so the validation call above is skipped for
            ' that run.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Validar Carteiras Forma de Pagamento Vinculado Excluidas"

    ''' <summary>
    ''' Marks remote links as deleted instead of removing them. For each remote row of this carteira
    ''' and remote company, it asks the local view whether the same form exists there with
    ''' X_INTEGRACAO_PEDIDO_WEB = 0, and if so it sets X_EXCLUIDO_QE = 1. The outer loop runs over
    ''' remote rows and the inner query is local, the reverse of the other methods.
    ''' </summary>
    Private Sub Validar_Carteiras_Forma_Pagamento_Excluidas(Cod_Carteira As Integer)
        Try
            Dim Rs_Carteiras_Forma_Pagamento_Vinculadas As New Recordset
            Dim Rs_Carteiras_Forma_Pagamento_Notificacao As New Recordset

            Dim Ls_SQL As String = String.Empty

            Rs_Carteiras_Forma_Pagamento_Vinculadas.ActiveConnection = Variaveis.CnBanco
            Rs_Carteiras_Forma_Pagamento_Vinculadas.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Carteiras_Forma_Pagamento_Notificacao.ActiveConnection = Variaveis.CnBanco_PedidosWeb
            Rs_Carteiras_Forma_Pagamento_Notificacao.CursorLocation = CursorLocationEnum.adUseClient

            With Rs_Carteiras_Forma_Pagamento_Notificacao
                If .State = 1 Then
                    .Close()
                End If

                Variaveis.st_Status.Text = "Aguarde... Verificando Formas de Pagamento do Pedido Web."
                Application.DoEvents()

                'Criando cursor para verificar se no cliente local existem formas de pagamento excluídas que precisam ser marcadas aqui também.
                Ls_SQL = "SELECT CD_FORMAPAGTO, X_EXCLUIDO_QE FROM DBO.TBL_CARTEIRAS_FORMA_PAGAMENTO_VINCULADA WHERE CD_CARTEIRA =" & Cod_Carteira & " AND CD_EMPRESA = " & Cod_Empresa_Pedido_Web

                ' Opened with pessimistic locking because X_EXCLUIDO_QE is written back through
                ' this same recordset.
                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                Ls_SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False

                        With Rs_Carteiras_Forma_Pagamento_Vinculadas

                            If .State = 1 Then
                                .Close()
                            End If

                            Variaveis.st_Status.Text = "Aguarde... Verificando Formas de Pagamento Excluídas."
                            Application.DoEvents()

                            ' Searches for the current remote form among the local links that are
                            ' not flagged for integration.
                            Ls_SQL = "SELECT CD_FORMA_PAGAMENTO FROM DBO.SEL_FINANCEIRO_CARTEIRA_FORMAS_PAGAMENTO_VINCULADA WHERE CD_FORMA_PAGAMENTO = " & Rs_Carteiras_Forma_Pagamento_Notificacao.Fields("CD_FORMAPAGTO").Value & " AND X_INTEGRACAO_PEDIDO_WEB = 0 AND CD_CARTEIRA = " & Cod_Carteira

                            .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                            Ls_SQL = String.Empty

                            ' Exactly one local match is required. For example, a form with one
                            ' unflagged local row gets 1, while a form absent locally, or one with
                            ' two unflagged rows, keeps its current X_EXCLUIDO_QE.
                            If .RecordCount = 1 Then

                                Rs_Carteiras_Forma_Pagamento_Notificacao.Fields("X_EXCLUIDO_QE").Value = 1
                                Rs_Carteiras_Forma_Pagamento_Notificacao.Update()

                            End If
                        End With

                        ' Advances the remote recordset, which here is the target of the outer
                        ' With.
                        .MoveNext()
                    End While
                End If
            End With

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Gerar Saldo Inicial Estoque para Primeira Integração"

    ''' <summary>
    ''' Writes the opening stock balance of one material to the remote database as a single 'SLD'
    ''' movement. NR_SALDO comes from the latest kardex row for the local company, filial and
    ''' material. The remote row is keyed only by remote company, product and origin, so a later
    ''' call for the same material, even from another filial, overwrites it.
    ''' </summary>
    Public Sub Gravar_Saldo_Estoque_Movimentacao(Cod_Material As Integer, Cod_Empresa As Integer, Cod_Filial As Integer)
        Try
            Dim Ls_SQL As String = String.Empty
            Dim Rs_Movimentacao_Estoque As New ADODB.Recordset
            Dim Rs_Temp As New ADODB.Recordset

            Rs_Movimentacao_Estoque.ActiveConnection = Variaveis.CnBanco
            Rs_Movimentacao_Estoque.CursorLocation = CursorLocationEnum.adUseClient

            Rs_Temp.ActiveConnection = Variaveis.CnBanco_PedidosWeb
            Rs_Temp.CursorLocation = CursorLocationEnum.adUseClient

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Formas de Pagamento Vinculadas à Carteira."
            Application.DoEvents()

            With Rs_Movimentacao_Estoque

                ' TOP 1 with ORDER BY DT_LANCAMENTO DESC picks the most recent kardex entry, so
                ' the loop below runs at most once.
                Ls_SQL = "SELECT TOP 1 * FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE WHERE CD_EMPRESA = " & Cod_Empresa & " AND CD_FILIAL = " & Cod_Filial & " AND CD_MATERIAL = " & Cod_Material & "  ORDER BY DT_LANCAMENTO DESC"
                .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Ls_SQL = String.Empty

                If .RecordCount > 0 Then
                    While .EOF = False
                        With Rs_Temp

                            If .State = 1 Then
                                .Close()
                            End If

                            Variaveis.st_Status.Text = "Aguarde... Gravando Movimentação Saldo Inicial."
                            Application.DoEvents()

                            ' Lancamento 0 together with origin 'SLD' identifies the balance row,
                            ' keeping it apart from 'COM' and 'OUE' rows, which carry real source
                            ' codes.
                            Ls_SQL = "SELECT * FROM DBO.TBL_MOVIMENTACAO_ESTOQUE WHERE CD_EMPRESA = " & Cod_Empresa_Pedido_Web & " AND CD_LANCAMENTO_QE = 0 AND DS_ORIGEM_QE = 'SLD' AND CD_PRODUTO = " & Rs_Movimentacao_Estoque.Fields("CD_MATERIAL").Value & ""
                            .Open(Ls_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Ls_SQL = String.Empty

                            If .RecordCount <= 0 Then
                                .AddNew()
                            End If

                            .Fields("CD_EMPRESA").Value = Cod_Empresa_Pedido_Web
                            .Fields("CD_PRODUTO").Value = Rs_Movimentacao_Estoque.Fields("CD_MATERIAL").Value
                            ' The movement is dated with the server's current time rather than the
                            ' kardex date, using the same argument 4 as the constructor.
                            .Fields("DT_MOVIMENTACAO").Value = Busca_DataHora_Servidor(4)
                            .Fields("NR_OPERACAO").Value = 1 'Caso seja Compra ou Saldo =1 Entrada Estoque
                            ' The kardex balance is copied unchanged as the quantity of an entry;
                            ' a balance of 25 gives a 25-unit entry, and a negative balance is
                            ' written negative.
                            .Fields("NR_QUANTIDADE").Value = Rs_Movimentacao_Estoque.Fields("NR_SALDO").Value
                            .Fields("CD_LANCAMENTO_QE").Value = 0 'Caso seja Compra é codigo da compra refente aquele ID
                            .Fields("DS_ORIGEM_QE").Value = "SLD" '"COM" Compra "OUE" Outras Entradas, "SLD" Saldo Inicial
                            .Fields("CD_ID_QE").Value = 0 'Caso seja a opção SLD, o ID dessa origem irá 0(ZERO) para Saldo Inicial.
                            .Update()
                        End With

                        ' Advances the kardex recordset, the target of the outer With.
                        .MoveNext()
                    End While
                End If
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Exit Sub
        End Try
    End Sub


#End Region


End Class
