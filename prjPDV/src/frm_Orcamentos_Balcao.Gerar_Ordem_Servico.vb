' Turns the loaded counter quote into a service order inside one database transaction, and handles
' focus and keystrokes for the discount box. Gerar_Ordem_Servico stops if the quote already has an
' order, asks for confirmation, then copies the quote header, its material items and its service
' lines into the three order tables and records MD5 marks before committing. The header is written
' first because the order code read back after its insert ties every item and service row and
' every MD5 call to it. After the commit, the new code goes into Codigo_Pesquisado and a
' per-branch setting decides whether the order form is reopened.
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub Gerar_Ordem_Servico()
        Try
            ' With no numeric quote code loaded, the method exits silently; the same check lets
            ' lbl_Cod.Text be placed straight into the SQL statements below.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Dim rst As New ADODB.Recordset
            Dim Cmd_Select As String
            Dim Cd_Status_Padrao As String
            Dim Dt_EntregaBack As String
            Dim Dt_EntregaInsert As String
            Dim ds As DataSet
            Dim Cd_Ordem_Servico As Long
            Dim Cd_Entidade As String
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()
            With rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The lookup uses the loaded quote code, already checked as numeric above.
                Cmd_Select = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, Cmd_Select)
                Cmd_Select = String.Empty
                ' A matching row means this quote was already converted; the existing order code
                ' is shown and the method returns before any transaction is opened.
                If .RecordCount > 0 Then
                    MsgBox("Atenção! Ordem de Serviço já Gerada com essa Nota!" & vbNewLine & "Código do Lançamento da Ordem de Serviço: " & .Fields!CD_ORDEM.Value, vbExclamation + vbOKOnly, My.Application.Info.Title)
                    .Close()
                    Exit Sub
                End If
                .Close()
                rst = Nothing
            End With

            ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the
            ' generation.
            If MsgBox("Confirma Geração da Ordem de Serviço?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then Exit Sub

            Call Loading_Inicia()
            ' The transaction begins only after the duplicate check and the confirmation, so the
            ' earlier exits leave nothing to roll back; if it cannot begin, no rows are written.
            If Not Transacao_Iniciar(Me) Then Exit Sub

            ' The order status comes from the first row of the quote configuration; with no table,
            ' no row or a non-numeric value (an empty one included) it falls back to "1".
            Cd_Status_Padrao = ""
            ds = New DataSet
            ds = Get_Configuracoes_Orcamentos()
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Cd_Status_Padrao = ds.Tables(0).Rows(0).Item("CD_STATUS_PADRAO").ToString
                End If
            End If
            If Not IsNumeric(Cd_Status_Padrao) Then
                Cd_Status_Padrao = "1"
            End If
            frm_Principal.st_Status.Text = "Aguarde Gerando Cabecalho OS."
            Application.DoEvents()
            ' An empty or non-date box gives the server date from Busca_DataHora_Servidor(1);
            ' otherwise the text is parsed as dd/MM/yyyy. Text that IsDate accepts but that does
            ' not match that exact pattern throws, and the Catch cancels the transaction. Both
            ' dates become text here and are read back by CONVERT style 103, which expects
            ' day/month/year.
            Dt_EntregaInsert = CStr(If(String.IsNullOrEmpty(Me.txt_DtEntrega.Text) Or Not IsDate(Me.txt_DtEntrega.Text), Busca_DataHora_Servidor(1), DateTime.ParseExact(Me.txt_DtEntrega.Text, "dd/MM/yyyy", Nothing)))
            Dt_EntregaBack = CStr(Busca_DataHora_Servidor(1))
            With CnBanco
                ' INSERT ... SELECT copies the single SEL_ORCAMENTOS row for this quote:
                ' CD_ENTIDADE and DS_ENTIDADE become the client columns, VL_COTACAO becomes 1 when
                ' null, NR_TELEFONE is fixed at 1, both user columns get the current user,
                ' DT_LANCAMENTO gets the server date and DT_ENTREGA the delivery date.
                .Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO(CD_EMPRESA, CD_FILIAL,     CD_USUARIO,              CD_USUARIOAT,           CD_STATUS,             CD_ORIGEM_DADOS, CD_STATUS_SITUACAO, DT_CADASTRO, DT_ATUALIZACAO,                                   DT_LANCAMENTO,                                       DT_ENTREGA,  CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_CLIENTE,  DS_OBS, NR_TELEFONE,      VL_TOTAL, NR_ITENS, CD_ORCAMENTO, CD_TABELA_PRECO, VL_COTACAO)" &
                         "SELECT" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   CD_EMPRESA, CD_FILIAL, " & Codigo_Usuario & " , " & Codigo_Usuario & ", " & Cd_Status_Padrao & ", 18,              CD_STATUS_SITUACAO, GETDATE(),   GETDATE(),      CONVERT(DATETIME, '" & Dt_EntregaBack & "', 103),     CONVERT(DATETIME, '" & Dt_EntregaInsert & "', 103), CD_ENTIDADE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_ENTIDADE, DS_OBS, 1 AS NR_TELEFONE, VL_TOTAL, NR_ITENS, CD_ORCAMENTO, CD_TABELA_PRECO, ISNULL(VL_COTACAO, 1) FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                ' Busca_Identity returns the key generated for the header just inserted; every
                ' later child insert and MD5 call depends on this value.
                Cd_Ordem_Servico = Busca_Identity("TBL_ORDEM_SERVICO")
            End With

            ' The header's MD5 mark is written here and again after the child tables are filled.
            Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Ordem_Servico), "TBL_ORDEM_SERVICO", "")

            frm_Principal.st_Status.Text = "Aguarde Gerando Itens da OS."
            Application.DoEvents()
            Dim Item_inx As Long

            Dim rst_Itens As New ADODB.Recordset
            Dim Cmd_Filial As String

            Dim Cmd_Select_Itens As String
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Entidade da Filial."
            Application.DoEvents()
            ' Despite its name, Cmd_Filial holds the current branch's CD_ENTIDADE, and that value
            ' is written into CD_TECNICO on every item and service row.
            Cmd_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens Orçamento."
            Application.DoEvents()
            With rst_Itens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Cmd_Select = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_OBS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                ' The client-side cursor set above makes RecordCount available, so an empty quote
                ' skips the loop entirely.
                .Open(Cmd_Select, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Cmd_Select = String.Empty
                If .RecordCount > 0 Then
                    ' Lines are renumbered from 1 in read order rather than taken from the quote's
                    ' CD_ITEM, e.g. three items get CD_ITEM 1, 2 and 3.
                    Item_inx = 1
                    While Not .EOF
                        frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"
                        Application.DoEvents()
                        ' Text fields have single quotes doubled, so O'Ring is written as
                        ' 'O''Ring'; null DS_OBS and department codes become SQL NULL. Numbers
                        ' pass through CDbl and any comma becomes a dot, so 12,5 under a
                        ' comma-decimal culture is written as 12.5. VL_CUSTO_MEDIO comes from a
                        ' subquery on the stock row for this material, branch and company, and is
                        ' NULL when no such row exists.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_MATERIAL,                           DS_MATERIAL,                            DS_UNIDADE,                          DS_OBS,                                                                                      CD_DEPARTAMENTO,                                                                                   CD_SUBDEPARTAMENTO,                                                                                  DT_CADASTRO,  DT_ATUALIZACAO,     NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                   CD_TECNICO,    VL_CUSTO_MEDIO)" &
                                        "VALUES " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "        (" & Cd_Ordem_Servico & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Item_inx & ", " & .Fields!CD_MATERIAL.Value & ", '" & Replace(.Fields!DS_MATERIAL.Value & "", "'", "''") & "', '" & Replace(.Fields!DS_UNIDADE.Value & "", "'", "''") & "', " & IIf(IsDBNull(.Fields!DS_OBS.Value), "NULL", ("'" & Replace(.Fields!DS_OBS.Value & "", "'", "''") & "'")) & ", " & IIf(IsDBNull(.Fields!CD_DEPARTAMENTO.Value), "NULL", (.Fields!CD_DEPARTAMENTO.Value)) & ", " & IIf(IsDBNull(.Fields!CD_SUBDEPARTAMENTO.Value), "NULL", (.Fields!CD_SUBDEPARTAMENTO.Value)) & ", GETDATE(),    GETDATE(),      " & Replace(CStr(CDbl(.Fields!NR_QUANTIDADE.Value)), ",", ".") & ", " & Replace(CStr(CDbl(.Fields!VL_UNITARIO.Value)), ",", ".") & ", " & Replace(CStr(CDbl(.Fields!VL_TOTAL.Value)), ",", ".") & ", " & Cmd_Filial & ", (SELECT VL_CUSTO_MEDIO FROM TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = " & .Fields!CD_MATERIAL.Value & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & "))")
                        Item_inx = Item_inx + 1
                        .MoveNext()
                    End While
                End If
                .Close()
            End With


            Dim rst_Servicos As New ADODB.Recordset
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviços Orçamento."
            Application.DoEvents()
            With rst_Servicos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Cmd_Select = "SELECT CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, DS_OBS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO  FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                .Open(Cmd_Select, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Cmd_Select = String.Empty
                If .RecordCount > 0 Then
                    ' Numbering restarts at 1, so services are numbered independently of the
                    ' material items.
                    Item_inx = 1
                    While Not .EOF
                        frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"
                        Application.DoEvents()
                        ' Same quoting and number formatting as the item insert, but without a
                        ' unit column or an average cost lookup.
                        CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_SERVICOS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_SERVICO,                           DS_SERVICO,                          DS_OBS,                                                                                      CD_DEPARTAMENTO,                                                                                   CD_SUBDEPARTAMENTO,                                                                                  DT_CADASTRO, DT_ATUALIZACAO,     NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                   CD_TECNICO )" &
                                        "VALUES " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "           (" & Cd_Ordem_Servico & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Item_inx & ", " & .Fields!CD_SERVICO.Value & ", '" & Replace(.Fields!DS_SERVICO.Value & "", "'", "''") & "', " & IIf(IsDBNull(.Fields!DS_OBS.Value), "NULL", ("'" & Replace(.Fields!DS_OBS.Value & "", "'", "''") & "'")) & ", " & IIf(IsDBNull(.Fields!CD_DEPARTAMENTO.Value), "NULL", (.Fields!CD_DEPARTAMENTO.Value)) & ", " & IIf(IsDBNull(.Fields!CD_SUBDEPARTAMENTO.Value), "NULL", (.Fields!CD_SUBDEPARTAMENTO.Value)) & ", GETDATE(),   GETDATE(),      " & Replace(CStr(CDbl(.Fields!NR_QUANTIDADE.Value)), ",", ".") & ", " & Replace(CStr(CDbl(.Fields!VL_UNITARIO.Value)), ",", ".") & ", " & Replace(CStr(CDbl(.Fields!VL_TOTAL.Value)), ",", ".") & ", " & Cmd_Filial & ")")
                        Item_inx = Item_inx + 1
                        .MoveNext()
                    End While
                End If
                .Close()
            End With

            ' Once all child rows are written, the MD5 marks are recorded for the header and then
            ' for each child table, all keyed by the new order code.
            Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Ordem_Servico), "TBL_ORDEM_SERVICO", "")

            Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Ordem_Servico), "TBL_ORDEM_SERVICO_ITENS", "")

            Call GravarMD5(String.Format("CD_ORDEM = {0}", Cd_Ordem_Servico), "TBL_ORDEM_SERVICO_SERVICOS", "")

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' If the commit fails, the method returns without the success message or opening the
            ' order form.
            If Not Transacao_Finalizar(Me) Then Exit Sub

            Call Loading_Fim()

            MsgBox("ORDEM DE SERVIÇO GERADA COM SUCESSO, CÓDIGO DE LANÇAMENTO: " & Cd_Ordem_Servico, vbInformation + vbOKOnly, My.Application.Info.Title)
            ' Codigo_Pesquisado and frm_Nome carry the new order code and the "CHAMOU_CADASTRO"
            ' marker out of this method to whatever reads them next.
            Codigo_Pesquisado = Cd_Ordem_Servico
            If Codigo_Pesquisado > 0 Then
                frm_Nome = "CHAMOU_CADASTRO"
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Ordem Serviço Padrão."
                Application.DoEvents()
                ' NR_TELA_ORDEM_SERVICO_ABRIR is read for the current company and branch. A value
                ' of 0, or any non-numeric or empty value, reopens the order form; a value of 1 or
                ' any other number opens nothing.
                Dim Nr_Tela_Abrir As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_ORDEM_SERVICO_ABRIR", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
                If IsNumeric(Nr_Tela_Abrir) Then
                    Select Case Nr_Tela_Abrir
                        Case 0
                            ' An order form that is already open is disposed before CentraMDIFilho
                            ' shows it as a child of frm_Principal.
                            If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                            Call CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                        Case 1
                    End Select
                Else
                    If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                    Call CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                End If
            End If
            Cd_Ordem_Servico = 0

        Catch ex As Exception
            ' Any exception in the method arrives here, including one raised before the
            ' transaction began. An error from the cancel itself is swallowed, so Trata_Erros
            ' always receives the original message and the method name.
            Try
                Call Transacao_Cancelar(Me)
            Catch Err As Exception
            End Try
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As System.Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlDesconto.GotFocus
        ' Entering the box passes its hint text to ComFocus; leaving it is handled by SemFocus
        ' below.
        Call ComFocus(Me.txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        ' Verifica_Itens can block the key first; only when it does not block does
        ' Validar_Desconto_Cabecalho_Item, given Vl_Desconto_Itens, decide.
        e.Handled = Verifica_Itens()
        If e.Handled = False Then
            e.Handled = Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        End If
        ' NumerosD runs even when the key was already marked handled, and the character it
        ' returns, based on the active control's current text, replaces the typed one.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_VlDesconto.LostFocus
        Call SemFocus(Me.txt_VlDesconto, 1)
    End Sub
End Class
