' Writes imported vehicles, users, Carteiras, payment methods and payment-method intervals into
' the database, one row per list item. Each method inserts the row when its key is not found and
' otherwise updates the existing row. All five methods share the form's TbGravar_Dados recordset
' and the connection Variaveis.CnBanco, reopening the recordset for each item with a query from
' Montar_SQL_Gravar filtered on that item's key. Progress is shown in Variaveis.st_Status, and an
' exception ends the method's loop, closes the recordset and goes to Trata_Erros.
Imports jalneMex.Procedures
Imports jalneMex.Variaveis
Imports ADODB

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Método usado para gravar informações relativas a Veículos
    ''' </summary>
    Private Sub Gravar_Veiculos()

        Try
            ' A fresh Recordset is created on each call. The field is set back to Nothing on
            ' success, and the catch block checks for Nothing before cleaning up.
            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Veículos."
            ' DoEvents lets the status label repaint before the loop, which otherwise holds the UI
            ' thread until every row is written.
            Application.DoEvents()

            Dim sSQL As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                ' 3 is adUseClient, so the result set is fetched locally and RecordCount is an
                ' exact count that the insert-or-update test below can rely on.
                .CursorLocation = 3


                For Each Veiculos As Veiculos_QE In Me.Lista_Veiculos

                    ' State 1 is adStateOpen. The previous item's recordset must be closed before
                    ' Open can run again on the same object.
                    If .State = 1 Then .Close()

                    ' The vehicle code goes straight into the WHERE text, so only rows with that
                    ' code come back. True is passed for each table here that later gets
                    ' IDENTITY_INSERT switched off.
                    sSQL = Montar_SQL_Gravar("TBL_ENTIDADES_VEICULOS", "CD_VEICULO = " & Veiculos.CD_VEICULO, True)
                    ' CursorType 2 (adOpenDynamic) and LockType 2 (adLockPessimistic) make the
                    ' rows editable; with a client cursor, ADO serves them as a static set.
                    .Open(sSQL, , 2, 2)

                    sSQL = String.Empty
                    ' With no match, a new row is added carrying the imported key and the server
                    ' date as its creation date. With a match, the row is edited in place and
                    ' keeps its original DT_CADASTRO.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_VEICULO").Value = Veiculos.CD_VEICULO
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If
                    ' Both user columns are written as 0 on every insert and every update.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_VEICULO").Value = Veiculos.DS_VEICULO

                    ' Blank optional fields are skipped rather than written. For example, an
                    ' NR_PLACA of "  " trims to empty, so an existing row keeps its stored plate
                    ' and a new row gets the column's default.
                    If Trim(Veiculos.CD_TRANSPORTADOR) <> "" Then .Fields("CD_TRANSPORTADOR").Value = Veiculos.CD_TRANSPORTADOR
                    If Trim(Veiculos.DS_MOTORISTA) <> "" Then .Fields("DS_MOTORISTA").Value = Veiculos.DS_MOTORISTA
                    If Trim(Veiculos.NR_PLACA) <> "" Then .Fields("NR_PLACA").Value = Veiculos.NR_PLACA
                    If Trim(Veiculos.CD_UF_PLACA) <> "" Then .Fields("CD_UF_PLACA").Value = Veiculos.CD_UF_PLACA
                    If Trim(Veiculos.NR_ANTT) <> "" Then .Fields("NR_ANTT").Value = Veiculos.NR_ANTT

                    ' Each Update is sent row by row. If a later item throws, the rows already
                    ' written stay in the database, since nothing here rolls them back.
                    .Update()

                Next

                ' This runs once after all vehicles and clears any IDENTITY_INSERT ON for this
                ' table on the shared connection. SQL Server allows IDENTITY_INSERT on for only
                ' one table per session at a time.
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_ENTIDADES_VEICULOS OFF")

                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing
        Catch ex As Exception
            ' The inner Try swallows cleanup errors so that Trata_Erros is always reached.
            ' CancelUpdate discards a half-filled AddNew or edit before Close, and IDENTITY_INSERT
            ' is switched off here as well.
            Try
                If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                    If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                    TbGravar_Dados.Close()
                End If
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_ENTIDADES_VEICULOS OFF")
            Catch
            End Try
            ' GetCurrentMethod.Name yields "Gravar_Veiculos", which tags the message with the step
            ' that failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Método usado para gravar informações relativas a Usuários
    ''' </summary>
    Private Sub Gravar_Usuarios()

        Try
            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Usuários."
            Application.DoEvents()

            Dim sSQL As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3


                ' This uses the same insert-or-update loop as the vehicles, keyed on
                ' CD_CODUSUARIO.
                For Each Usuario As Usuarios_QE In Lista_Usuarios

                    If .State = 1 Then .Close()

                    sSQL = Montar_SQL_Gravar("TBL_USUARIOS", "CD_CODUSUARIO = " & Usuario.CD_CODUSUARIO, True)
                    .Open(sSQL, , 2, 2)

                    sSQL = String.Empty
                    ' New users get only their code set here; unlike the other tables, no
                    ' DT_CADASTRO is written.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CODUSUARIO").Value = Usuario.CD_CODUSUARIO
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    ' Login, name and DS_SENHA are copied from the import item, and on update they
                    ' overwrite the stored values.
                    .Fields("DS_LOGIN").Value = Usuario.DS_LOGIN
                    .Fields("DS_USUARIO").Value = Usuario.DS_USUARIO
                    .Fields("DS_SENHA").Value = Usuario.DS_SENHA

                    .Update()

                Next

                ' IDENTITY_INSERT is switched off for TBL_USUARIOS after the loop, and the catch
                ' block does the same.
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_USUARIOS OFF")

                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing
        Catch ex As Exception
            Try
                If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                    If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                    TbGravar_Dados.Close()
                End If
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_USUARIOS OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Writes each Lista_Carteiras item into TBL_FINANCEIRO_CARTEIRA with the same insert-or-update
    ''' pattern, keyed on CD_CARTEIRA.
    ''' </summary>
    Private Sub Gravar_Carteiras()

        Try
            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Usuários."
            Application.DoEvents()

            Dim sSQL As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3


                For Each Carteira As Carteiras_QE In Lista_Carteiras

                    If .State = 1 Then .Close()

                    sSQL = Montar_SQL_Gravar("TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & Carteira.CD_CARTEIRA, True)
                    .Open(sSQL, , 2, 2)

                    sSQL = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CARTEIRA").Value = Carteira.CD_CARTEIRA
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_CARTEIRA").Value = Carteira.DS_CARTEIRA
                    .Fields("DS_ABREVIACAO").Value = Carteira.DS_ABREVIACAO
                    ' CD_CONVENIO is written only when IsNumeric accepts it. An empty value, for
                    ' example, leaves the stored CD_CONVENIO unchanged.
                    If IsNumeric(Carteira.CD_CONVENIO) Then .Fields("CD_CONVENIO").Value = Carteira.CD_CONVENIO
                    ' CDbl converts the minimum order value. A value it cannot parse throws, which
                    ' ends the loop, and the catch block cancels the current row.
                    .Fields("VL_MINIMO_PEDIDOS").Value = CDbl(Carteira.VL_MINIMO_PEDIDOS)
                    ' The X_ flags are copied without checks, on both insert and update.
                    .Fields("X_REMESSA_BOLETOS").Value = Carteira.X_REMESSA_BOLETOS
                    .Fields("X_SOMENTE_VENDA").Value = Carteira.X_SOMENTE_VENDA
                    .Fields("X_SOMENTE_COMPRA").Value = Carteira.X_SOMENTE_COMPRA
                    .Fields("X_IMPRIME_BOLETO").Value = Carteira.X_IMPRIME_BOLETO
                    .Fields("X_DUPLICATA").Value = Carteira.X_DUPLICATA

                    .Update()

                Next

                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_FINANCEIRO_CARTEIRA OFF")

                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing
        Catch ex As Exception
            Try
                If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                    If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                    TbGravar_Dados.Close()
                End If
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_FINANCEIRO_CARTEIRA OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Writes Lista_Forma_Pagamento into TBL_FINANCEIRO_FORMAS_PAGAMENTO, keyed on
    ''' CD_FORMA_PAGAMENTO. The intervals for these codes are written separately by
    ''' Gravar_Forma_Pagamento_Intervalos.
    ''' </summary>
    Private Sub Gravar_Forma_Pagamento()

        Try
            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Forma de Pagamentos."
            Application.DoEvents()

            Dim sSQL As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3


                For Each FormaPagamento As Forma_Pagamento_QE In Lista_Forma_Pagamento

                    If .State = 1 Then .Close()

                    sSQL = Montar_SQL_Gravar("TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & FormaPagamento.CD_FORMA_PAGAMENTO, True)
                    .Open(sSQL, , 2, 2)

                    sSQL = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_FORMA_PAGAMENTO").Value = FormaPagamento.CD_FORMA_PAGAMENTO
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_FORMA_PAGAMENTO").Value = FormaPagamento.DS_FORMA_PAGAMENTO
                    .Fields("DS_ABREVIACAO").Value = FormaPagamento.DS_ABREVIACAO
                    .Fields("CD_TIPO_PAGAMENTO").Value = FormaPagamento.CD_TIPO_PAGAMENTO
                    .Fields("X_DESCONTA_RETENCAO_PARCELAS").Value = FormaPagamento.X_DESCONTA_RETENCAO_PARCELAS
                    .Fields("X_PDV").Value = FormaPagamento.X_PDV
                    .Fields("X_PDV_CONSULTA_CHEQUE").Value = FormaPagamento.X_PDV_CONSULTA_CHEQUE
                    .Fields("X_TEF").Value = FormaPagamento.X_TEF
                    .Fields("X_COPIA_CUPOM").Value = FormaPagamento.X_COPIA_CUPOM
                    .Fields("X_ABRE_GAVETA_PDV").Value = FormaPagamento.X_ABRE_GAVETA_PDV
                    .Fields("X_CARNE").Value = FormaPagamento.X_CARNE

                    ' The PDV Carteira and TEF entity codes are set only when numeric, and the ECF
                    ' description only when not blank. Missing values therefore leave existing
                    ' columns untouched and give new rows the column defaults.
                    If IsNumeric(FormaPagamento.CD_CARTEIRA_PDV) Then .Fields("CD_CARTEIRA_PDV").Value = FormaPagamento.CD_CARTEIRA_PDV
                    If IsNumeric(FormaPagamento.CD_ENTIDADE_TEF) Then .Fields("CD_ENTIDADE_TEF").Value = FormaPagamento.CD_ENTIDADE_TEF

                    If Trim(FormaPagamento.DS_FORMA_PAGAMENTO_ECF) <> "" Then .Fields("DS_FORMA_PAGAMENTO_ECF").Value = FormaPagamento.DS_FORMA_PAGAMENTO_ECF

                    .Update()

                Next

                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO OFF")

                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing
        Catch ex As Exception
            Try
                If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                    If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                    TbGravar_Dados.Close()
                End If
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Writes each interval item into TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS, matched on the pair
    ''' CD_FORMA_PAGAMENTO and CD_ITEM.
    ''' </summary>
    Private Sub Gravar_Forma_Pagamento_Intervalos()

        Try
            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Forma de Pagamentos - Intervalos."
            Application.DoEvents()

            Dim sSQL As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3


                For Each FormaPagamento As Forma_Pagamento_Intervalos_QE In Lista_Forma_Pagamento_Intervalos

                    If .State = 1 Then .Close()

                    ' Because the filter uses both columns, payment form 5 with item 2 matches
                    ' only that exact row. False is passed here, and no IDENTITY_INSERT statement
                    ' follows this loop.
                    sSQL = Montar_SQL_Gravar("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS", "CD_FORMA_PAGAMENTO = " & FormaPagamento.CD_FORMA_PAGAMENTO & " AND CD_ITEM = " & FormaPagamento.CD_ITEM, False)
                    .Open(sSQL, , 2, 2)

                    sSQL = String.Empty
                    ' Key columns are written on both paths, and on update they receive the same
                    ' values. No DT_CADASTRO is set for this table.
                    If .RecordCount <= 0 Then .AddNew()
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("CD_FORMA_PAGAMENTO").Value = FormaPagamento.CD_FORMA_PAGAMENTO
                    .Fields("CD_ITEM").Value = FormaPagamento.CD_ITEM
                    .Fields("NR_DIAS").Value = FormaPagamento.NR_DIAS
                    .Fields("NR_DIAS_LIMITE").Value = FormaPagamento.NR_DIAS_LIMITE

                    .Update()

                Next

                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing
        Catch ex As Exception
            ' Cancels any pending edit and closes the recordset before reporting. Unlike the other
            ' methods, this cleanup has no inner Try and no IDENTITY_INSERT statement.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        Finally

        End Try

    End Sub

End Class
