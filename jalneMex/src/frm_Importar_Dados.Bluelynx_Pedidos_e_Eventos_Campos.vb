' Copies orders and their items from the SGV staging tables into TBL_PEDIDOS and
' TBL_PEDIDOS_ITENS, and handles the input events of the form's sub-group, output nature and
' company fields. Importar_Bluelynx_Pedidos walks each staging order and inserts a header. It
' finds the new row's CD_PEDIDO again by the staging number it stored in DS_OBS_INTERNA and passes
' it to Importar_Bluelynx_Pedidos_Itens, then deletes the order from the three staging tables.
' Both routines take company and branch from txt_Empresa and txt_Filial, resolve codes through
' Busca_Campo_Tabela lookups with values quoted by Texto_Sql, and use the shared connection
' Variaveis.CnBanco. Errors go to Trata_Erros and are rethrown, so a failure in the item import
' also ends the order loop.
Imports System.ComponentModel
Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient
Imports nMivorio.Utils

Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bluelynx TBL_PEDIDOS
    ''' </summary>
    Public Sub Importar_Bluelynx_Pedidos()

        ' Rst and Rst_Aux become the same recordset object at the assignment below. Reads through
        ' Rst.Fields inside the loop therefore see the row that Rst_Aux is positioned on.
        Dim Rst As New ADODB.Recordset, Rst_Aux As ADODB.Recordset
        ' Rst_Itens is a second recordset, reopened for every order, used only to append one
        ' TBL_PEDIDOS row at a time.
        Dim Rst_Itens As ADODB.Recordset = Nothing

        Try

            Dim Sql As String = String.Empty

            Rst_Aux = Rst

            ' DoEvents lets the status bar repaint before the long-running queries start.
            Variaveis.st_Status.Text = "Aguarde... Carregando Pedidos."
            Application.DoEvents()

            With Rst
                .ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' check below depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            If Rst_Aux.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst_Aux.Close()
            End If

            Sql = "SELECT * FROM dbo.SGV_PEDIDO"

            Rst_Aux.Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            Sql = String.Empty

            ' With no staging orders, the loop and the Rst_Itens setup are skipped and only the
            ' reader is closed.
            If Rst_Aux.RecordCount > 0 Then

                Dim formataVariaveis As String = String.Empty
                Dim codigo_entidade As Long = 0
                Dim cd_pedido As String = String.Empty
                Dim cd_carteira As String = String.Empty
                Dim cd_cond_pagto As String = String.Empty
                Rst_Itens = New ADODB.Recordset

                With Rst_Itens
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Rst_Aux.MoveFirst()

                Do While Not Rst_Aux.EOF

                    ' The client document is padded to CNPJ or CPF length according to TP_CLIE and
                    ' then formatted. Only then can it be compared with NR_CPFCNPJ, which the
                    ' lookup matches as formatted text.
                    formataVariaveis = CStr(Rst.Fields("IDENT_CLIE").Value)
                    Call AdicionaZeros(formataVariaveis, CInt(Rst.Fields("TP_CLIE").Value))
                    formataVariaveis = Formata_CNPJ_CPF(Me, formataVariaveis)

                    ' The lookup result must convert with CLng. A result that is not a number
                    ' raises an exception, which reaches the Catch block and stops the whole
                    ' import.
                    codigo_entidade = CLng(Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "NR_CPFCNPJ = " & Texto_Sql(formataVariaveis), ""))

                    With Rst_Itens
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If

                        ' The filter on CD_PEDIDO = 0 only gives an updatable recordset with the
                        ' table's columns, so that AddNew can append the new header row.
                        Sql = "SELECT * FROM DBO.TBL_PEDIDOS WHERE (CD_PEDIDO = 0)"

                        .Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                        Sql = String.Empty

                        .AddNew()
                        .Fields("CD_EMPRESA").Value = txt_Empresa.Text
                        .Fields("CD_FILIAL").Value = txt_Filial.Text

                        ' The salesperson is the entity linked to the TBL_USUARIOS row whose
                        ' CD_CODUSUARIO equals the staging LOGIN.
                        .Fields("CD_VENDEDOR").Value = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_USUARIOS", "CD_CODUSUARIO = " & Texto_Sql(Rst.Fields("LOGIN").Value), "")

                        .Fields("CD_CLIENTE").Value = codigo_entidade

                        ' The staging order number is kept in DS_OBS_INTERNA. The lookup after
                        ' Update uses it to find this header again.
                        .Fields("DS_OBS_INTERNA").Value = Rst.Fields("NRO_PEDIDO").Value

                        .Fields("DT_EMISSAO").Value = Rst.Fields("DT_PEDIDO").Value

                        .Fields("DT_ENTREGA").Value = Rst.Fields("DT_ENTREGA").Value

                        .Fields("DS_OBS").Value = Rst.Fields("OBS").Value

                        ' A null freight type falls back to 1. Any other value is copied
                        ' unchanged.
                        .Fields("CD_FRETE").Value = IIf(IsDBNull(Rst.Fields("TP_FRETE").Value), 1, Rst.Fields("TP_FRETE").Value)

                        Dim codigoTransportador As String

                        ' The transporter is set only when the staging row carries a CNPJ and a
                        ' TBL_ENTIDADES row with X_TRANSPORTADOR = 1 matches it with a numeric
                        ' code. Otherwise CD_TRANSPORTADOR is not assigned.
                        If Not IsDBNull(Rst.Fields("CNPJ_TRANSP").Value) Then
                            formataVariaveis = Formata_CNPJ_CPF(Me, CStr(Rst.Fields("CNPJ_TRANSP").Value))
                            codigoTransportador = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "NR_CPFCNPJ = " & Texto_Sql(formataVariaveis) & " AND X_TRANSPORTADOR = 1", "")

                            If IsNumeric(codigoTransportador) Then
                                .Fields("CD_TRANSPORTADOR").Value = codigoTransportador
                            End If
                        End If

                        ' The wallet comes from the client entity first. If that result is not
                        ' numeric, it comes from the per company and branch order settings.
                        cd_carteira = Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA", "TBL_ENTIDADES", "CD_ENTIDADE = " & codigo_entidade, "")
                        If Not IsNumeric(cd_carteira) Then
                            cd_carteira = Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA", "TBL_CONFIGURACOES_PEDIDOS", "CD_EMPRESA = " & Texto_Sql(txt_Empresa.Text) & " AND CD_FILIAL = " & Texto_Sql(txt_Filial.Text), "")
                        End If

                        .Fields("CD_CARTEIRA").Value = cd_carteira

                        ' The payment condition follows the same fallback: the staging CD_COND_PAG
                        ' for this order, otherwise CD_FORMA_PAGAMENTO from the order settings.
                        cd_cond_pagto = Busca_Campo_Tabela(Me.Name, "CD_COND_PAG", "SGV_COND_PAG_PED", "NRO_PEDIDO = " & Texto_Sql(Rst.Fields("NRO_PEDIDO").Value), "")
                        If Not IsNumeric(cd_cond_pagto) Then
                            cd_cond_pagto = Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO", "TBL_CONFIGURACOES_PEDIDOS", "CD_EMPRESA = " & Texto_Sql(txt_Empresa.Text) & " AND CD_FILIAL = " & Texto_Sql(txt_Filial.Text), "")
                        End If

                        .Fields("CD_FORMA_PAGAMENTO").Value = cd_cond_pagto

                        .Fields("CD_STATUS").Value = 1
                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                        ' Update sends the new header row to the database before the CD_PEDIDO
                        ' lookup below runs.
                        .Update(Missing.Value, Missing.Value)

                    End With

                    ' CD_PEDIDO is not read back from the recordset. It is found by company,
                    ' branch, client and the staging number in DS_OBS_INTERNA. Two staging orders
                    ' with the same number for the same client would match the same lookup.
                    cd_pedido = Busca_Campo_Tabela(Me.Name, "CD_PEDIDO", "TBL_PEDIDOS", "CD_EMPRESA = " & Texto_Sql(txt_Empresa.Text) & " AND CD_FILIAL = " & Texto_Sql(txt_Filial.Text) &
                                                   " AND CD_CLIENTE = " & codigo_entidade & " AND DS_OBS_INTERNA = " & Texto_Sql(Rst.Fields("NRO_PEDIDO").Value), "")

                    ' Items must be imported before the deletes below, because the item import
                    ' reads SGV_ITEM_PED for this order. It reports its own errors and throws them
                    ' on, so an item that fails leaves this order's staging rows in place.
                    Importar_Bluelynx_Pedidos_Itens(cd_pedido, Rst.Fields("NRO_PEDIDO").Value)

                    ' Executa_Comando binds NRO_PEDIDO to the ? placeholder. Items and payment
                    ' conditions are removed before the order row itself.
                    Executa_Comando("DELETE FROM dbo.SGV_ITEM_PED WHERE NRO_PEDIDO = ?", Rst_Aux.Fields("NRO_PEDIDO").Value)
                    Executa_Comando("DELETE FROM dbo.SGV_COND_PAG_PED WHERE NRO_PEDIDO = ?", Rst_Aux.Fields("NRO_PEDIDO").Value)
                    Executa_Comando("DELETE FROM dbo.SGV_PEDIDO WHERE NRO_PEDIDO = ?", Rst_Aux.Fields("NRO_PEDIDO").Value)

                    Rst_Aux.MoveNext()

                Loop

                ' On the normal path Rst_Itens is closed and set to Nothing here, so the Finally
                ' block skips it.
                With Rst_Itens
                    .Close()
                End With

                Rst_Itens = Nothing

            End If

            With Rst

                .Close()

            End With

            Rst = Nothing
            Rst_Aux = Nothing

        Catch ex As Exception

            ' The error is logged with the method name and rethrown, so a caller such as the order
            ' loop also stops.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Throw

        Finally

            ' The Finally block closes recordsets left open when an exception interrupts the loop.
            ' On the normal path they are already closed or set to Nothing.
            If Rst_Itens IsNot Nothing AndAlso Rst_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst_Itens.Close()
            End If

            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst.Close()
            End If

        End Try

    End Sub


    ''' <summary>
    ''' nrPedidoEmp is the TBL_PEDIDOS code written to each item. nrPedidoSgv selects the item rows
    ''' in SGV_ITEM_PED.
    ''' </summary>
    Public Sub Importar_Bluelynx_Pedidos_Itens(ByRef nrPedidoEmp As Object, ByVal nrPedidoSgv As Object)

        Dim Rst As New ADODB.Recordset, Rst_Aux As ADODB.Recordset
        Dim Rst_Itens As ADODB.Recordset = Nothing

        Try

            Dim Sql As String = String.Empty

            ' As in the order import, Rst and Rst_Aux point to one recordset, so Rst.Fields reads
            ' the current item row.
            Rst_Aux = Rst


            Variaveis.st_Status.Text = "Aguarde... Carregando Itens."
            Application.DoEvents()

            With Rst
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            If Rst_Aux.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst_Aux.Close()
            End If

            Sql = "SELECT * FROM dbo.SGV_ITEM_PED WHERE NRO_PEDIDO = " & Texto_Sql(nrPedidoSgv)

            Rst_Aux.Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            Sql = String.Empty

            ' With no staging items, the order header stays without items and no tax procedure is
            ' called.
            If Rst_Aux.RecordCount > 0 Then

                ' contador restarts at 0 on each call, so item numbers in an order run 1, 2, 3 in
                ' the order rows are read.
                Dim contador As Integer = 0
                Dim codigoUnidade As String = String.Empty
                Rst_Itens = New ADODB.Recordset

                With Rst_Itens
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Rst_Aux.MoveFirst()

                Do While Not Rst_Aux.EOF

                    With Rst_Itens
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If

                        Sql = "SELECT * FROM dbo.TBL_PEDIDOS_ITENS WHERE CD_PEDIDO = 0"

                        .Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                        Sql = String.Empty

                        .AddNew()
                        .Fields("CD_PEDIDO").Value = nrPedidoEmp

                        contador = contador + 1
                        .Fields("CD_ITEM").Value = contador

                        ' CD_PRODUTO from the staging row is used directly as the material code,
                        ' both here and in the description and unit lookups.
                        .Fields("CD_MATERIAL").Value = Rst.Fields("CD_PRODUTO").Value

                        .Fields("DS_MATERIAL").Value = Busca_Campo_Tabela(Me.Name, "DS_MATERIAL", "TBL_MATERIAIS", "CD_MATERIAL = " & Texto_Sql(Rst.Fields("CD_PRODUTO").Value), "")

                        .Fields("CD_TABELA_PRECO").Value = Rst.Fields("CD_TABPRECO").Value

                        .Fields("NR_QUANTIDADE").Value = Rst.Fields("QTDE_ITEM").Value

                        .Fields("VL_UNITARIO").Value = Rst.Fields("VLR_ITEM").Value

                        ' The total is quantity times unit price, before discount. For example, 3
                        ' × 12.50 gives 37.50, and VLR_DCA is stored separately in VL_DESCONTO.
                        .Fields("VL_TOTAL").Value = Rst.Fields("QTDE_ITEM").Value * Rst.Fields("VLR_ITEM").Value

                        .Fields("VL_DESCONTO").Value = Rst.Fields("VLR_DCA").Value

                        .Fields("DS_OBS").Value = Rst.Fields("OBS").Value

                        ' The unit abbreviation takes two lookups: the material's CD_UNIDADE, then
                        ' DS_ABREVIATURA for that unit.
                        codigoUnidade = Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS", "CD_MATERIAL = " & Texto_Sql(Rst.Fields("CD_PRODUTO").Value), "")
                        .Fields("DS_UNIDADE").Value = Busca_Campo_Tabela(Me.Name, "DS_ABREVIATURA", "TBL_MATERIAIS_UNIDADE", "CD_UNIDADE = " & Texto_Sql(codigoUnidade), "")

                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                        .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                        .Update(Missing.Value, Missing.Value)

                    End With

                    ' The tax procedure runs after Update, so the item row with this order code
                    ' and item number already exists when it is called.
                    Executa_Comando("EXEC SP_PEDIDOS_ITENS_CALCULO_IMPOSTO_GRADE ?, ?, ?", nrPedidoEmp, contador, Rst.Fields("CD_PRODUTO").Value)

                    Rst_Aux.MoveNext()

                Loop

                With Rst_Itens
                    .Close()
                End With

                Rst_Itens = Nothing

            End If

            With Rst

                .Close()

            End With

            Rst = Nothing
            Rst_Aux = Nothing

        Catch ex As Exception

            ' The error is rethrown after logging, which makes Importar_Bluelynx_Pedidos stop
            ' before deleting this order's staging rows.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            Throw

        Finally

            If Rst_Itens IsNot Nothing AndAlso Rst_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst_Itens.Close()
            End If

            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Wraps a value in single quotes and doubles any quote inside it. For example, O'Neil becomes
    ''' 'O''Neil'. Nothing or DBNull becomes '' because Convert.ToString returns an empty string for
    ''' both.
    ''' </summary>
    Private Shared Function Texto_Sql(ByVal valor As Object) As String
        Return "'" & Convert.ToString(valor).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Runs a non-query command whose ? placeholders are filled, in order, from the ParamArray
    ''' values. adExecuteNoRecords tells ADO that no recordset is returned.
    ''' </summary>
    Private Shared Sub Executa_Comando(ByVal comando As String, ByVal ParamArray valores() As Object)
        Dim Cmd As New ADODB.Command
        Dim Afetados As Object = Nothing
        Dim Parametros As Object = valores
        Cmd.ActiveConnection = Variaveis.CnBanco
        Cmd.CommandText = comando
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        Cmd.Execute(Afetados, Parametros, CInt(ADODB.CommandTypeEnum.adCmdText) Or CInt(ADODB.ExecuteOptionEnum.adExecuteNoRecords))
    End Sub

    ''' <summary>
    ''' Left-pads the document in place through ByRef: tipo 1 pads to 14 digits, any other tipo to
    ''' 11. For example, "12345678901" with tipo 1 becomes "00012345678901". A longer string is left
    ''' unchanged.
    ''' </summary>
    Public Sub AdicionaZeros(ByRef nrCpfCnpj As String, ByVal tipo As Integer)

        If tipo = 1 Then
            If nrCpfCnpj.Length < 14 Then
                While nrCpfCnpj.Length < 14
                    nrCpfCnpj = "0" & nrCpfCnpj
                End While
            End If
        Else
            If nrCpfCnpj.Length < 11 Then
                While nrCpfCnpj.Length < 11
                    nrCpfCnpj = "0" & nrCpfCnpj
                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the field and its hint text to ComFocus when the field gains focus.
    ''' </summary>
    Private Sub txt_SubGrupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.GotFocus
        Call ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    Private Sub txt_SubGrupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.LostFocus
        Call SemFocus(txt_SubGrupo, 1)
    End Sub

    Private Sub txt_SubGrupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        ' The typed character is replaced by the character whose code NumerosP returns for the
        ' typed code.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubGrupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubGrupo.KeyDown

        Try

            ' When the key equals the configured search key Variaveis.Cd_Campo_Pesq, the key opens
            ' the same search as the button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_SubGrupo_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_SubGrupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating

        Dim Rst As New ADODB.Recordset

        Try

            ' When the text equals Variaveis.txt_DescCampo, validation is skipped and the label
            ' and error are left as they are.
            If txt_SubGrupo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text is queried, and it is concatenated into the SQL as a number.
            ' Non-numeric or empty text clears the label and the error instead.
            If IsNumeric(txt_SubGrupo.Text) Then

                Dim Sql As String

                Variaveis.st_Status.Text = "Aguarde... Pesquisando SubGrupo."

                Application.DoEvents()

                With Rst

                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                End With

                'Montando o SQL
                Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO" & _
                      " WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text

                Rst.Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                If Rst.RecordCount = 0 Then

                    Call Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                    ' Cancel keeps focus in the field until a code that exists is entered or the
                    ' text is cleared.
                    e.Cancel = True

                Else

                    lbl_SubGrupo.Text = Rst.Fields("DS_SUBGRUPO").Value
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")

                End If

                With Rst
                    .Close()
                End With

                'Destruindo o Objeto
                Rst = Nothing

            Else

                lbl_SubGrupo.Text = ""
                Call Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")

            End If

        Catch ex As Exception
            ' A failed query or read closes the recordset and reports the error without
            ' rethrowing, so focus handling continues.
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_SubGrupo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SubGrupo.Click

        Try

            ' Variaveis.frm_Nome is set before the search form opens. The sub-group and nature
            ' buttons use different suffixes, so the value tells the two searches apart.
            Variaveis.frm_Nome = Me.Name & "_Importar"

            Call Centra_Pesquisa(My.Forms.frm_PesqMateriais_SubGrupo, "frm_Importar_Pedido", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Natureza_Saida_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza_Saida.GotFocus
        Call ComFocus(txt_Natureza_Saida, "Código da Natureza de Saída.", 1)
    End Sub

    Private Sub txt_Natureza_Saida_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza_Saida.LostFocus
        Call SemFocus(txt_Natureza_Saida, 1)
    End Sub

    Private Sub txt_Natureza_Saida_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Natureza_Saida.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Natureza_Saida_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Natureza_Saida.KeyDown

        Try

            ' The search key gives the same result as clicking the nature search button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Natureza_Saida_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Natureza_Saida_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza_Saida.Validating

        Dim Rst As New ADODB.Recordset

        Try

            ' Text equal to Variaveis.txt_DescCampo skips the lookup, the same as in the sub-group
            ' field.
            If txt_Natureza_Saida.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Natureza_Saida.Text) Then

                Dim Sql As String

                Variaveis.st_Status.Text = "Aguarde... Pesquisando Natureza."

                Application.DoEvents()

                With Rst

                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                End With

                'Montando o SQL
                Sql = "SELECT CD_CME, DS_CME, CD_TRANSACAO FROM DBO.TBL_CME" & _
                      " WHERE CD_CME = " & txt_Natureza_Saida.Text & " AND CD_TRANSACAO = 2"

                Rst.Open(Sql, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                Sql = String.Empty

                If Rst.RecordCount = 0 Then

                    Call Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "Nenhuma Natureza com este Código.")
                    ' Cancel keeps focus in the nature field until the code is valid or the field
                    ' is no longer numeric.
                    e.Cancel = True

                Else

                    lbl_Natureza_Saida.Text = Rst.Fields("DS_CME").Value
                    Call Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "")

                End If

                With Rst
                    .Close()
                End With

                'Destruindo o Objeto
                Rst = Nothing

            Else

                lbl_Natureza_Saida.Text = ""
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_Saida, "")

            End If

        Catch ex As Exception
            ' The recordset is closed if it is still open, and the error is reported without
            ' rethrowing.
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Natureza_Saida_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Natureza_Saida.Click

        Try

            ' The suffix differs from the sub-group button's, so Variaveis.frm_Nome shows that the
            ' search was opened for the output nature field.
            Variaveis.frm_Nome = Me.Name & "_Importar_Natureza_Saida"

            Call Centra_Pesquisa(My.Forms.frm_PesqCME, "frm_Importar_Pedido", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' Company codes pass through the same NumerosP character filter as the other code fields.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
