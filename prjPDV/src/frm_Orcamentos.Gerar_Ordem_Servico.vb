' Turns a saved quote into a single service order, with one header row plus copies of the quote's
' material and service lines. It first refuses if any order already points at this quote, then
' asks for confirmation and starts a transaction. Inside the transaction it inserts the header
' from SEL_ORCAMENTOS and reads the new order key. Each material and service row is then written
' under that key, and GravarMD5 runs for each table touched. After the commit, the configured
' screen may open the new order. Any exception goes to the Catch, which cancels the transaction,
' so nothing is kept half written.
Imports ADODB

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs from btn_Gerar_Ordem_Servico_Menu_Click. Unlike Gerar_Ordem_Servico_Individual_Servico,
    ''' it makes exactly one order for the whole quote, whatever the item quantities are.
    ''' </summary>
    Private Sub Gerar_Ordem_Servico()
        Try
            ''VERIFICAR SE TEM MATERIAL OU SERVICO, POIS CASO CONTRARIO NAO TEM PARAMETRO PARA GERAR ORCAMENTO
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Dim Rst As New Recordset
            Dim Sql As String

            ' DoEvents lets the status bar repaint before the blocking database calls that follow.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The duplicate check is keyed on txt_Codigo, not lbl_Cod. Long.Parse throws on a
                ' non-numeric box, which sends control to the Catch.
                Sql = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORCAMENTO = " & Long.Parse(txt_Codigo.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty
                ' Only the first matching CD_ORDEM is reported, even when several orders reference
                ' the quote.
                If .RecordCount > 0 Then
                    MsgBox("Atenção! Ordem de Serviço já Gerada com essa Nota!" & vbNewLine & "Código do Lançamento da Ordem de Serviço: " & .Fields("CD_ORDEM").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    .Close()
                    Exit Sub
                End If
                .Close()
                Rst = Nothing
            End With

            ' DefaultButton2 makes No the default, so pressing Enter does not generate the order.
            If MsgBox("Confirma Geração da Ordem de Serviço?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            Loading_Inicia()

            ' Everything from here to Transacao_Finalizar must succeed together. A failed insert
            ' reaches the Catch and is rolled back.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            Dim Cd_Status_Orcamento As String = ""
            Dim Rst_Config As New DataSet
            ' When the configuration has no table or no row, Cd_Status_Orcamento stays empty and
            ' falls back to 1 below.
            Rst_Config = Get_Configuracoes_Orcamentos()
            If Rst_Config.Tables.Count > 0 Then
                If Rst_Config.Tables(0).Rows.Count > 0 Then
                    Cd_Status_Orcamento = Rst_Config.Tables(0).Rows(0)("CD_STATUS_PADRAO").ToString()
                End If
            End If
            ' The status is joined unquoted into the INSERT text, so any non-numeric value is
            ' replaced by 1.
            If Not IsNumeric(Cd_Status_Orcamento) Then
                Cd_Status_Orcamento = "1" 'Aguardando Cliente
            End If

            Dim Dt_Entrega As String

            frm_Principal.st_Status.Text = "Aguarde Gerando Cabecalho OS."
            Application.DoEvents()

            ' An empty or non-date delivery box uses the server date. Otherwise the text is parsed
            ' as day/month/year. Both values go into CONVERT style 103, which reads day-first
            ' text.
            Dt_Entrega = If(String.IsNullOrEmpty(txt_DtEntrega.Text) Or Not IsDate(txt_DtEntrega.Text), Busca_DataHora_Servidor(1), Date.ParseExact(txt_DtEntrega.Text, "dd/MM/yyyy", Nothing))
            Dim Dt_Lancamento As String = Busca_DataHora_Servidor(1)

            ' The header is copied with INSERT…SELECT from the quote view. Origin is 18, the
            ' current user is creator and updater, NR_TELEFONE is 1, and VL_COTACAO becomes 1 when
            ' the quote has none.
            CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO(CD_EMPRESA, CD_FILIAL,     CD_USUARIO,              CD_USUARIOAT,           CD_STATUS,             CD_ORIGEM_DADOS, CD_STATUS_SITUACAO, DT_CADASTRO, DT_ATUALIZACAO,                                   " &
                           "DT_LANCAMENTO,                                       DT_ENTREGA,   CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_CLIENTE,  DS_OBS, NR_TELEFONE,      VL_TOTAL, NR_ITENS, CD_ORCAMENTO, CD_TABELA_PRECO, VL_COTACAO)" &
                           "SELECT							   CD_EMPRESA, CD_FILIAL, " & Codigo_Usuario & " , " & Codigo_Usuario & ", " & Cd_Status_Orcamento & ", 18,              CD_STATUS_SITUACAO, GETDATE(),   GETDATE(),      CONVERT(DATETIME, '" & Dt_Lancamento & "', 103),     CONVERT(DATETIME, '" & Dt_Entrega & "', 103)" &
                           ",  CD_ENTIDADE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DT_EMISSAO, DS_ENTIDADE, DS_OBS, 1 AS NR_TELEFONE, " &
                           "VL_TOTAL, NR_ITENS, CD_ORCAMENTO, CD_TABELA_PRECO, ISNULL(VL_COTACAO, 1) FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
            ' The key must be read before any child insert, because every item and service row
            ' below is stored under it.
            Dim Identity As Long = Busca_Identity("TBL_ORDEM_SERVICO")

            GravarMD5(String.Format("CD_ORDEM = {0}", Identity), "TBL_ORDEM_SERVICO", "")

            frm_Principal.st_Status.Text = "Aguarde Gerando Itens da OS."
            Application.DoEvents()

            Dim Rst_Itens As New Recordset
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Entidade da Filial."
            Application.DoEvents()
            ''PESQUISO A ENTIDADE DA FILIAL PARA SALVAR O NUMERO DA ENTIDADE REFERENTE AO CID E NAO O DA MATRIZ CASO FILIAL DIFERENTE DA MATRIZ
            Dim Cd_Entidade_Filial As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens Orcamento."
            Application.DoEvents()
            With Rst_Itens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Sql = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, DS_OBS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
            ' Open takes no connection argument, so it uses the ActiveConnection set above. With a
            ' client cursor, ADO opens it as static whatever type is requested.
            Rst_Itens.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Sql = String.Empty
            Dim I As Long
            ' An empty item list skips both the inserts and the items GravarMD5.
            If Rst_Itens.RecordCount > 0 Then
                ' Items are renumbered from 1 in the order the view returns them. The quote's own
                ' CD_ITEM is selected but not used, so rows 4, 7 and 9 are stored as 1, 2 and 3.
                I = 1
                Do While Not Rst_Itens.EOF
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"
                    Application.DoEvents()
                    ' Text values have single quotes doubled, and DBNull fields become SQL NULL.
                    ' Numbers pass through CDbl, and any comma becomes a dot, so 12,5 is written
                    ' as 12.5. The branch entity goes into CD_TECNICO. VL_CUSTO_MEDIO comes from
                    ' this branch's stock row and is NULL when none exists.
                    CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_ITENS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_MATERIAL,                           DS_MATERIAL,                            DS_UNIDADE,                          DS_OBS,                                                                                      " &
                                    "CD_DEPARTAMENTO,                                                                                   CD_SUBDEPARTAMENTO,                                                                                  DT_CADASTRO,  DT_ATUALIZACAO,     NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                   CD_TECNICO,            VL_CUSTO_MEDIO)" &
                                    "VALUES 						        (" & Identity & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & I & ", " & Rst_Itens.Fields("CD_MATERIAL").Value &
                                    ", '" & Replace(Rst_Itens.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & Replace(Rst_Itens.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & IIf(IsDBNull(Rst_Itens.Fields("DS_OBS").Value), "NULL", "'" & Replace(Rst_Itens.Fields("DS_OBS").Value & "", "'", "''") & "'") &
                                    ", " & IIf(IsDBNull(Rst_Itens.Fields("CD_DEPARTAMENTO").Value), "NULL", Rst_Itens.Fields("CD_DEPARTAMENTO").Value) &
                                    ", " & IIf(IsDBNull(Rst_Itens.Fields("CD_SUBDEPARTAMENTO").Value), "NULL", Rst_Itens.Fields("CD_SUBDEPARTAMENTO").Value) &
                                    ", GETDATE(),    GETDATE(),      " & Replace(CDbl(Rst_Itens.Fields("NR_QUANTIDADE").Value), ",", ".") &
                                    ", " & Replace(CDbl(Rst_Itens.Fields("VL_UNITARIO").Value), ",", ".") &
                                    ", " & Replace(CDbl(Rst_Itens.Fields("VL_TOTAL").Value), ",", ".") &
                                    ", " & Cd_Entidade_Filial &
                                    ", (SELECT VL_CUSTO_MEDIO FROM TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = " & Rst_Itens.Fields("CD_MATERIAL").Value & " AND CD_FILIAL = " & Codigo_Filial &
                                             " AND CD_EMPRESA = " & Codigo_Empresa & ") )")
                    I += 1
                    Rst_Itens.MoveNext()
                Loop
                GravarMD5(String.Format("CD_ORDEM = {0}", Identity), "TBL_ORDEM_SERVICO_ITENS", "")
            End If
            Rst_Itens.Close()

            Dim Rst_Servico As New Recordset
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviços Orçamento."
            Application.DoEvents()
            With Rst_Servico
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Sql = "SELECT CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, DS_OBS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, CD_DEPARTAMENTO, CD_SUBDEPARTAMENTO FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
            Rst_Servico.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Sql = String.Empty
            If Rst_Servico.RecordCount > 0 Then
                ' The counter restarts, so service lines are numbered 1..n independently of the
                ' material lines.
                I = 1
                Do While Not Rst_Servico.EOF
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"
                    Application.DoEvents()
                    ' This follows the same quoting and number rules as the item insert, but has
                    ' no unit column and no average cost.
                    CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_SERVICOS(    CD_ORDEM,             CD_USUARIO,             CD_USUARIOAT,           CD_ITEM,           CD_SERVICO,                           DS_SERVICO,                          DS_OBS,                                                                                      " &
                                    "CD_DEPARTAMENTO,                                                                                   CD_SUBDEPARTAMENTO,                                                                                  DT_CADASTRO, DT_ATUALIZACAO,     NR_QUANTIDADE,                                                   VL_UNITARIO,                                                   VL_TOTAL,                                                   CD_TECNICO)" &
                                    "VALUES 						           (" & Identity & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & I & ", " & Rst_Servico.Fields("CD_SERVICO").Value &
                                    ", '" & Replace(Rst_Servico.Fields("DS_SERVICO").Value & "", "'", "''") & "', " & IIf(IsDBNull(Rst_Servico.Fields("DS_OBS").Value), "NULL", "'" & Replace(Rst_Servico.Fields("DS_OBS").Value & "", "'", "''") & "'") &
                                    ", " & IIf(IsDBNull(Rst_Servico.Fields("CD_DEPARTAMENTO").Value), "NULL", Rst_Servico.Fields("CD_DEPARTAMENTO").Value) &
                                    ", " & IIf(IsDBNull(Rst_Servico.Fields("CD_SUBDEPARTAMENTO").Value), "NULL", Rst_Servico.Fields("CD_SUBDEPARTAMENTO").Value) &
                                    ", GETDATE(),   GETDATE(),      " & Replace(CDbl(Rst_Servico.Fields("NR_QUANTIDADE").Value), ",", ".") &
                                    ", " & Replace(CDbl(Rst_Servico.Fields("VL_UNITARIO").Value), ",", ".") &
                                    ", " & Replace(CDbl(Rst_Servico.Fields("VL_TOTAL").Value), ",", ".") &
                                    ", " & Cd_Entidade_Filial & ")")
                    I += 1
                    Rst_Servico.MoveNext()
                Loop
                GravarMD5(String.Format("CD_ORDEM = {0}", Identity), "TBL_ORDEM_SERVICO_SERVICOS", "")
            End If
            Rst_Servico.Close()

            GravarMD5(String.Format("CD_ORDEM = {0}", Identity), "TBL_ORDEM_SERVICO", "")

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' The commit happens before the success message and before navigation, so a reopened
            ' order screen reads committed rows.
            If Transacao_Finalizar(Me) = False Then Exit Sub
            Loading_Fim()
            MsgBox("ORDEM DE SERVIÇO GERADA COM SUCESSO, CÓDIGO DE LANÇAMENTO: " & Identity, MsgBoxStyle.Information, My.Application.Info.Title)

            ' Codigo_Pesquisado and frm_Nome are set before frm_Ordem_Servico is shown.
            Codigo_Pesquisado = Identity
            If Codigo_Pesquisado > 0 Then
                frm_Nome = "CHAMOU_CADASTRO"
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Ordem Serviço Padrão."
                Application.DoEvents()
                ' The per-branch setting decides what happens next. 0 opens the order screen, and
                ' 1 only keeps the message already shown. A non-numeric or empty value also opens
                ' the screen, and any other number does nothing.
                Dim Abrir_Form As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_ORDEM_SERVICO_ABRIR", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
                If IsNumeric(Abrir_Form) Then
                    Select Case Abrir_Form
                        ' The String value is compared to the numbers by VB conversion, so "0"
                        ' matches Case 0.
                        Case 0
                            ' A live default instance is disposed first, so the default instance
                            ' is created fresh when CentraMDIFilho next uses it.
                            If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                            CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                        Case 1
                            'Mostra Msg Com Num da OS Criada
                    End Select
                Else
                    If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                    CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                End If
            End If
            Identity = 0
        Catch ex As Exception
            ' The rollback has its own Try, so a failure while cancelling cannot replace the
            ' original error.
            Try
                Call Transacao_Cancelar(Me)
            Catch E As Exception

            End Try
            ' The method name is added to the message so the error can be traced to this routine.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
