' Turns an issued note shown on the form into service orders in the database, using ADO recordsets
' and commands on CnBanco. Gerar_Ordem_Servico copies the note header into one order, copies every
' note item into it as numbered lines, and then opens the order form on the new code.
' Gerar_Ordem_Servico_Individual_Servico instead creates one single-line order for each unit of
' each item's quantity. Both follow the same order of steps: check the form codes and product
' value, refuse when orders already exist for the note, ask for confirmation, read default
' statuses from Get_Configuracoes_OS, and write everything between Transacao_Iniciar and
' Transacao_Finalizar, with Transacao_Cancelar in the Catch. The existing-order check filters
' CD_NOTA by txt_Codigo, while the copied header and items are read by lbl_Cod.
Imports System.Data.SqlClient
Imports Pririro.Fiscal
Imports System.Math
Imports Mivorio.SuporteOnline
Imports Mivorio.Empresarial.Negocios
Imports MRG.Controls.UI
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one service order from the note in lbl_Cod. The header comes from SEL_NOTAS_EMITIDAS
    ''' and the lines from SEL_NOTAS_EMITIDAS_ITENS. When the transaction commits, the method shows
    ''' the new code and opens frm_Ordem_Servico on it.
    ''' </summary>
    Private Sub Gerar_Ordem_Servico()

        Try

            ' Both codes are later concatenated unquoted into SQL text, so each must be numeric.
            ' If either is not, the method returns without a message.
            If Not IsNumeric(lbl_Cod.Text) OrElse Not IsNumeric(txt_Codigo.Text) Then
                Exit Sub
            End If

            Call Formata_Campos()

            ' A product value of zero or less only shows a warning, so nothing is read or written.
            ' ed_VlProdutos goes through CDbl here, so it must hold a number after Formata_Campos.
            If CDbl(ed_VlProdutos.Text) <= 0 Then

                MsgBox("Valor dos Produtos Igual à Zero!" & vbNewLine &
                       "Impossível Gerar Ordem de Serviço.",
                    MsgBoxStyle.Exclamation,
                    My.Application.Info.Title)

            Else

                Dim tb_RS_Possui_OS As New ADODB.Recordset
                Dim SQL As String

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

                Application.DoEvents()

                With tb_RS_Possui_OS

                    .ActiveConnection = CnBanco
                    ' 3 is ADO's client-side cursor location. With it, RecordCount returns the
                    ' real row count, which the test below relies on.
                    .CursorLocation = 3

                End With

                SQL = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE CD_NOTA = " & txt_Codigo.Text

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, tb_RS_Possui_OS, SQL)

                SQL = String.Empty

                ' When one or more orders already point at the note, only the first CD_ORDEM is
                ' shown. The recordset is closed before the method leaves.
                If tb_RS_Possui_OS.RecordCount > 0 Then

                    MsgBox("Atenção! Ordem de Serviço já Gerada com essa Nota!" & vbNewLine & "Código do Lançamento da Ordem de Serviço: " & tb_RS_Possui_OS.Fields("CD_ORDEM").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    tb_RS_Possui_OS.Close()

                    Exit Sub

                End If

                tb_RS_Possui_OS.Close()
                tb_RS_Possui_OS = Nothing

                ' DefaultButton2 makes No the default, so pressing Enter cancels. Cancelling here
                ' happens before any transaction is opened.
                If MsgBox("Confirma Geração da Ordem de Serviço?",
                     MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                     My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                Call Loading_Inicia()

                ' When the transaction cannot be started, the method returns at once and writes
                ' nothing.
                If Transacao_Iniciar(Me) = False Then
                    Exit Sub
                End If

                Dim strAbrirCFe As String = ""
                Dim strLiberarCFe As String = ""
                Dim dt_Dados As New System.Data.DataSet

                ' Only the first row of the first table is used. A missing table or row leaves
                ' both status strings empty.
                dt_Dados = Get_Configuracoes_OS()

                If dt_Dados.Tables.Count > 0 Then

                    If dt_Dados.Tables(0).Rows.Count > 0 Then

                        strAbrirCFe = dt_Dados.Tables(0).Rows(0)("CD_STATUS_PADRAO").ToString
                        strLiberarCFe = dt_Dados.Tables(0).Rows(0)("CD_STATUS_SITUACAO").ToString

                    End If

                End If

                ' These values are placed unquoted in the INSERT, so any non-numeric value falls
                ' back to 1. For example, a DBNull status gives "" through ToString, IsNumeric("")
                ' is False, and CD_STATUS becomes 1.
                If Not IsNumeric(strAbrirCFe) Then
                    strAbrirCFe = "1"
                End If

                If Not IsNumeric(strLiberarCFe) Then
                    strLiberarCFe = "1"
                End If

                frm_Principal.st_Status.Text = "Aguarde Gerando Cabecalho OS."

                Application.DoEvents()

                Dim Codigo_Ordem_Servico As Long

                With CnBanco

                    ' INSERT ... SELECT copies the header straight from the note view. CD_ENTIDADE
                    ' becomes CD_CLIENTE and DS_ENTIDADE becomes DS_CLIENTE. CD_ORIGEM_DADOS is
                    ' fixed at 15, and NR_TELEFONE and VL_COTACAO are fixed at 1. If the view has
                    ' no row for lbl_Cod, the SELECT yields nothing and no header is inserted.
                    .Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO(CD_EMPRESA, CD_FILIAL,     CD_USUARIO,              CD_USUARIOAT,           CD_STATUS,                 CD_STATUS_SITUACAO,      CD_ORIGEM_DADOS, DT_CADASTRO, DT_ATUALIZACAO, CD_CLIENTE,  CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_CLIENTE,  DS_OBS, NR_TELEFONE,      VL_TOTAL, NR_ITENS, CD_NOTA, VL_COTACAO)" & _
                                        "SELECT							   CD_EMPRESA, CD_FILIAL, " & Codigo_Usuario & " , " & Codigo_Usuario & ", " & strAbrirCFe & ", " & strLiberarCFe & ", 15,              GETDATE(),   GETDATE(),      CD_ENTIDADE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_ENTIDADE, DS_OBS, 1 AS NR_TELEFONE, VL_TOTAL, NR_ITENS, CD_NOTA, 1 " & _
                                        "FROM DBO.SEL_NOTAS_EMITIDAS " & _
                                        "WHERE CD_NOTA = " & lbl_Cod.Text)

                    ' The key returned by Busca_Identity links every item line below and appears
                    ' in the final message. This step must come after the insert and before the
                    ' item loop.
                    Codigo_Ordem_Servico = Busca_Identity("TBL_ORDEM_SERVICO")

                    ' The header's GravarMD5 is called here inside the transaction, and again
                    ' after Transacao_Finalizar together with the items table.
                    Call GravarMD5(String.Format("CD_ORDEM = {0}", Codigo_Ordem_Servico), "TBL_ORDEM_SERVICO", "")

                End With

                frm_Principal.st_Status.Text = "Aguarde Gerando Itens da OS."

                Application.DoEvents()

                Dim tb_RS_Itens_Venda2000_Itens As New ADODB.RecordsetClass
                Dim Codigo_Entidade_Empresa As String

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Entidade da Filial."

                Application.DoEvents()

                ' This entity code is written unquoted as CD_TECNICO on every item line. It is
                ' looked up once for the current Codigo_Filial and Codigo_Empresa.
                Codigo_Entidade_Empresa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens Orcamento."

                Application.DoEvents()

                With tb_RS_Itens_Venda2000_Itens

                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                End With

                SQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & lbl_Cod.Text

                ' The recordset is opened directly rather than through Abrir_RecordSet, read-only
                ' and with the client cursor set above. That is why RecordCount is usable in the
                ' test below.
                tb_RS_Itens_Venda2000_Itens.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                SQL = String.Empty

                If tb_RS_Itens_Venda2000_Itens.RecordCount > 0 Then

                    Dim Numero_Sequencia As Long = 1

                    Do Until tb_RS_Itens_Venda2000_Itens.EOF

                        frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"

                        Application.DoEvents()

                        With CnBanco

                            ' Appending "" turns a DBNull text field into an empty string. Single
                            ' quotes are doubled so the text stays inside its SQL literal.
                            ' DS_INFO_ADICIONAL_NFE goes to DS_OBS, or to SQL NULL when it is
                            ' DBNull. Numbers pass through CDbl, and their comma is swapped for a
                            ' dot, so a quantity of 12,5 is written as 12.5.
                            .Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_MATERIAL,                           DS_MATERIAL,                            DS_UNIDADE,                          DS_OBS,                                                                                                                DT_CADASTRO, DT_ATUALIZACAO,     NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                   CD_TECNICO)" & _
                                        "VALUES 						        (" & Codigo_Ordem_Servico & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Numero_Sequencia & ", " & tb_RS_Itens_Venda2000_Itens.Fields("CD_MATERIAL").Value & ", '" & Replace(tb_RS_Itens_Venda2000_Itens.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" &
                                                      Replace(tb_RS_Itens_Venda2000_Itens.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & IIf(IsDBNull(tb_RS_Itens_Venda2000_Itens.Fields("DS_INFO_ADICIONAL_NFE").Value), "NULL", "'" & Replace(tb_RS_Itens_Venda2000_Itens.Fields("DS_INFO_ADICIONAL_NFE").Value & "", "'", "''") & "'") & ", GETDATE(),   GETDATE(),      " & Replace(CDbl(tb_RS_Itens_Venda2000_Itens.Fields("NR_QUANTIDADE").Value), ",", ".") & ", " & Replace(CDbl(tb_RS_Itens_Venda2000_Itens.Fields("VL_UNITARIO").Value), ",", ".") & ", " & Replace(CDbl(tb_RS_Itens_Venda2000_Itens.Fields("VL_TOTAL").Value), ",", ".") & ", " & Codigo_Entidade_Empresa & ")")

                        End With

                        Numero_Sequencia = Numero_Sequencia + 1

                        tb_RS_Itens_Venda2000_Itens.MoveNext()

                    Loop

                End If

                tb_RS_Itens_Venda2000_Itens.Close()
                tb_RS_Itens_Venda2000_Itens = Nothing

                frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

                ' The commit must succeed before the success message or form appear. On failure
                ' the method returns silently.
                If Transacao_Finalizar(Me) = False Then
                    Exit Sub
                End If

                Call Loading_Fim()

                ' These checksums are recorded after the commit, for both the header and all the
                ' lines of the new order.
                Call GravarMD5(String.Format("CD_ORDEM = {0}", Codigo_Ordem_Servico), "TBL_ORDEM_SERVICO", "")
                Call GravarMD5(String.Format("CD_ORDEM = {0}", Codigo_Ordem_Servico), "TBL_ORDEM_SERVICO_ITENS", "")

                MsgBox("ORDEM DE SERVIÇO GERADA COM SUCESSO, CÓDIGO DE LANÇAMENTO: " & Codigo_Ordem_Servico,
                       MsgBoxStyle.Information, My.Application.Info.Title)

                ' Codigo_Pesquisado and frm_Nome are set before the order form is shown. A
                ' still-live default instance of frm_Ordem_Servico is disposed, so the call below
                ' gets a new instance rather than one already open.
                Codigo_Pesquisado = Codigo_Ordem_Servico

                If Codigo_Pesquisado > 0 Then

                    frm_Nome = "CHAMOU_CADASTRO"

                    If Not frm_Ordem_Servico.IsDisposed Then
                        frm_Ordem_Servico.Dispose()
                    End If

                    Call CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 0)

                End If

                Codigo_Ordem_Servico = 0

            End If

        Catch ex As Exception

            ' The rollback has its own Try, so a failure while cancelling does not replace the
            ' original error reported below.
            Try
                Call Transacao_Cancelar(Me)

            Catch ex_In As Exception
            End Try

            ' The report includes the method name from reflection along with the exception
            ' message.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Creates one service order for each unit of each item of the note in lbl_Cod. Each order gets
    ''' a single line, with quantity 1 and the item's unit price. The order numbers created are
    ''' collected into one message shown after the commit.
    ''' </summary>
    Private Sub Gerar_Ordem_Servico_Individual_Servico()

        Try

            ' The same numeric precondition applies as in Gerar_Ordem_Servico, because both codes
            ' are concatenated into SQL.
            If Not IsNumeric(lbl_Cod.Text) OrElse Not IsNumeric(txt_Codigo.Text) Then
                Exit Sub
            End If

            Call Formata_Campos()

            If CDbl(ed_VlProdutos.Text) <= 0 Then

                MsgBox("Valor dos Produtos Igual à Zero!" & vbNewLine &
           "Impossível Gerar Ordem de Serviço.",
        MsgBoxStyle.Exclamation,
        My.Application.Info.Title)

            Else

                Dim tb_RS_Possui_OS As New ADODB.Recordset
                Dim SQL As String = ""
                ' One string serves two purposes. It first lists the orders that already exist;
                ' after being cleared, it lists the orders created.
                Dim st_OS_Geradas As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."

                Application.DoEvents()

                With tb_RS_Possui_OS

                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                End With

                SQL = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE CD_NOTA = " & txt_Codigo.Text

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, tb_RS_Possui_OS, SQL)

                SQL = String.Empty

                ' Unlike Gerar_Ordem_Servico, this version lists every existing order for the
                ' note, not only the first one.
                If tb_RS_Possui_OS.RecordCount > 0 Then
                    st_OS_Geradas = "IMPOSSÍVEL GERAR ORDEM DE SERVIÇO!" & vbNewLine & vbNewLine

                    Do Until tb_RS_Possui_OS.EOF

                        st_OS_Geradas = st_OS_Geradas & "Ordem de Serviço já Gerada no Lançamento Número: " & tb_RS_Possui_OS.Fields("CD_ORDEM").Value & vbNewLine

                        tb_RS_Possui_OS.MoveNext()

                    Loop

                End If

                tb_RS_Possui_OS.Close()
                tb_RS_Possui_OS = Nothing

                ' Any existing order blocks generation. The recordset has already been closed at
                ' this point.
                If Trim(st_OS_Geradas) <> "" Then

                    MsgBox(st_OS_Geradas, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Exit Sub

                End If

                ' The string is cleared here so that the success list below starts empty.
                st_OS_Geradas = ""

                If MsgBox("Confirma Geração da Ordem de Serviço?",
                 MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                 My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                Call Loading_Inicia()

                If Transacao_Iniciar(Me) = False Then
                    Exit Sub
                End If

                Dim strAbrirCFe As String = ""
                Dim strLiberarCFe As String = ""
                Dim dt_Dados As New System.Data.DataSet

                dt_Dados = Get_Configuracoes_OS()

                If dt_Dados.Tables.Count > 0 Then

                    If dt_Dados.Tables(0).Rows.Count > 0 Then

                        strAbrirCFe = dt_Dados.Tables(0).Rows(0)("CD_STATUS_PADRAO").ToString
                        strLiberarCFe = dt_Dados.Tables(0).Rows(0)("CD_STATUS_SITUACAO").ToString

                    End If

                End If

                ' The same fallback to 1 applies to status values that are missing or non-numeric.
                If Not IsNumeric(strAbrirCFe) Then
                    strAbrirCFe = "1"
                End If

                If Not IsNumeric(strLiberarCFe) Then
                    strLiberarCFe = "1"
                End If

                Dim tb_RS_Itens_Venda2000_Itens As New ADODB.RecordsetClass
                Dim Codigo_Ordem_Servico As Long = 0
                ' Every order holds a single line, so Contador_Servico stays at 1 and each line
                ' gets CD_ITEM 1.
                Dim Contador_Servico As Long = 1
                Dim Codigo_Entidade_Empresa As String

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Entidade da Filial."

                Application.DoEvents()

                Codigo_Entidade_Empresa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                Dim tb_RS_Itens_Venda2000_Servico As New ADODB.RecordsetClass

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Servicos Orcamento."

                Application.DoEvents()

                With tb_RS_Itens_Venda2000_Servico

                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                End With

                SQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & lbl_Cod.Text

                ' The item rows are read with the same query and cursor settings as in
                ' Gerar_Ordem_Servico.
                tb_RS_Itens_Venda2000_Servico.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                SQL = String.Empty

                If tb_RS_Itens_Venda2000_Servico.RecordCount > 0 Then

                    Do Until tb_RS_Itens_Venda2000_Servico.EOF

                        ' One pass runs per unit of quantity. A quantity of 3 runs x from 0 to 2
                        ' and creates three orders. A quantity of 0 gives an upper bound of -1, so
                        ' that item creates no order.
                        For x As Integer = 0 To tb_RS_Itens_Venda2000_Servico.Fields("NR_QUANTIDADE").Value - 1
                            frm_Principal.st_Status.Text = "Aguarde Gerando Cabecalho OS."

                            Application.DoEvents()

                            With CnBanco

                                ' Unlike the single-order version, NR_ITENS is not copied. Each
                                ' header gets the item's VL_UNITARIO as VL_TOTAL.
                                .Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO(CD_EMPRESA, CD_FILIAL,     CD_USUARIO,              CD_USUARIOAT,           CD_STATUS,                 CD_STATUS_SITUACAO,      CD_ORIGEM_DADOS, DT_CADASTRO, DT_ATUALIZACAO, CD_CLIENTE,  CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_CLIENTE,  DS_OBS, NR_TELEFONE,      VL_TOTAL, CD_NOTA, VL_COTACAO)" & _
                                         "SELECT							   CD_EMPRESA, CD_FILIAL, " & Codigo_Usuario & " , " & Codigo_Usuario & ", " & strAbrirCFe & ", " & strLiberarCFe & ", 15,              GETDATE(),   GETDATE(),      CD_ENTIDADE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_ENTIDADE, DS_OBS, 1 AS NR_TELEFONE, " & Replace(CDbl(tb_RS_Itens_Venda2000_Servico.Fields("VL_UNITARIO").Value), ",", ".") & " AS VL_TOTAL, CD_NOTA, 1 " & _
                                         "FROM DBO.SEL_NOTAS_EMITIDAS " & _
                                         "WHERE CD_NOTA = " & lbl_Cod.Text)

                                ' Every pass inserts a new header, so the identity is read again
                                ' each time and used for that order's single line.
                                Codigo_Ordem_Servico = Busca_Identity("TBL_ORDEM_SERVICO")

                                Call GravarMD5(String.Format("CD_ORDEM = {0}", Codigo_Ordem_Servico), "TBL_ORDEM_SERVICO", "")

                            End With

                            ' The heading is added only when the first order is created. Later
                            ' passes only append their order numbers.
                            If Trim(st_OS_Geradas) = "" Then
                                st_OS_Geradas = "Ordem de Serviço Gerada com Sucesso!" & vbNewLine & vbNewLine

                            End If

                            st_OS_Geradas = st_OS_Geradas & "Ordem de Serviço Número: " & Codigo_Ordem_Servico & vbNewLine

                            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"

                            Application.DoEvents()

                            With CnBanco

                                ' VL_TOTAL is filled with VL_UNITARIO, since each order stands for
                                ' one unit, and NR_QUANTIDADE is 1. Prices go through CDbl, with the comma
                                ' replaced by a dot.
                                .Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_MATERIAL,                           DS_MATERIAL,                            DS_UNIDADE,                          DS_OBS,                                                              DT_CADASTRO, DT_ATUALIZACAO, NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                      CD_TECNICO)" & _
                                             "VALUES 						        (" & Codigo_Ordem_Servico & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Contador_Servico & ", " & tb_RS_Itens_Venda2000_Servico.Fields("CD_MATERIAL").Value & ", '" & Replace(tb_RS_Itens_Venda2000_Servico.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" &
                                                          Replace(tb_RS_Itens_Venda2000_Servico.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & IIf(IsDBNull(tb_RS_Itens_Venda2000_Servico.Fields("DS_INFO_ADICIONAL_NFE").Value), "NULL", "'" & Replace(tb_RS_Itens_Venda2000_Servico.Fields("DS_INFO_ADICIONAL_NFE").Value & "", "'", "''") & "'") & ", GETDATE(),   GETDATE(),  1, " & Replace(CDbl(tb_RS_Itens_Venda2000_Servico.Fields("VL_UNITARIO").Value), ",", ".") & ", " & Replace(CDbl(tb_RS_Itens_Venda2000_Servico.Fields("VL_UNITARIO").Value), ",", ".") & ", " & Codigo_Entidade_Empresa & ")")

                            End With
                        Next

                        ' The cursor moves to the next item only after all units of the current
                        ' item have been written.
                        tb_RS_Itens_Venda2000_Servico.MoveNext()

                    Loop

                End If

                tb_RS_Itens_Venda2000_Servico.Close()
                tb_RS_Itens_Venda2000_Servico = Nothing

                frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

                ' The collected message is held back until the commit succeeds. If the commit
                ' fails, the method returns without showing it.
                If Transacao_Finalizar(Me) = False Then
                    Exit Sub
                End If

                ' Unlike Gerar_Ordem_Servico, this method records no checksum after the commit and
                ' does not open the order form.
                Call Loading_Fim()

                ' When the note has no items, no order is created and the string stays empty, so
                ' no message appears even though the transaction was committed.
                If Trim(st_OS_Geradas) <> "" Then

                    MsgBox(st_OS_Geradas, MsgBoxStyle.Information, My.Application.Info.Title)

                End If

                Codigo_Ordem_Servico = 0

            End If

        Catch ex As Exception

            ' The same isolated rollback is used as in Gerar_Ordem_Servico, so the first error is
            ' the one reported.
            Try
                Call Transacao_Cancelar(Me)

            Catch ex_In As Exception
            End Try

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
