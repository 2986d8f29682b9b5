' Turns every order code in Lista_Pedidos into a stock requisition, skipping orders that already
' have one or no longer exist. For each order it copies the order row into a requisition header
' and reads back the new key with Busca_Identity. It then copies the order items, or lets
' Gerar_Produtos_Ficha_Tecnica_Faturar write them, runs SP_TOTAL_REQUISICAO, and finally
' recalculates stock for each requisition item. Lista_Pedidos is read here and never changed, so
' it must already hold the orders before this runs. Four recordsets on CnBanco are reused for
' every order, each closed before it is reopened.
Imports System.Reflection
Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns at once, before any recordset is created, when Lista_Pedidos is empty.
    ''' </summary>
    Private Sub Gerar_Requisicao()
        Try
            'Declarações Dos Objetos Recordset
            If Lista_Pedidos.Count <= 0 Then Exit Sub
            ' Used once per order to see whether a requisition already points at that order.
            Dim Rst_Busca_Requisicao As New ADODB.Recordset
            Rst_Busca_Requisicao.ActiveConnection = CnBanco
            ' A client-side cursor lets RecordCount give the real row count, which every
            ' RecordCount check below relies on.
            Rst_Busca_Requisicao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Reads the items of the current order so they can be copied into the new requisition.
            Dim Rst_Busca_Itens As New ADODB.Recordset
            Rst_Busca_Itens.ActiveConnection = CnBanco
            Rst_Busca_Itens.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Reads back every item of the new requisition, joined to its header, to drive the
            ' stock procedures.
            Dim Rst_Calculo_Estoque As New ADODB.Recordset
            Rst_Calculo_Estoque.ActiveConnection = CnBanco
            Rst_Calculo_Estoque.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Confirms that the order row still exists before a header is built from it.
            Dim Rst_Busca_Pedido As New ADODB.Recordset
            Rst_Busca_Pedido.ActiveConnection = CnBanco
            Rst_Busca_Pedido.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim strBusca As String = ""
            ' Codigo_Requisicao holds the key of the header just inserted. Item is the line number
            ' inside that requisition and restarts at 1 for each one.
            Dim Codigo_Requisicao, Item As Long

            ' Requisitions are generated only when at least one operation code above zero exists.
            ' Otherwise nothing is written and the user is warned.
            If Funcoes.Busca_Count("TBL_REQUISICAO_TIPO_OPERACAO", "(CD_OPERACAO > 0)") <> 0 Then
                'Gera Requisições Existentes
                With Rst_Busca_Requisicao
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                    ' DoEvents lets the status bar repaint during this long, single-threaded run.
                    System.Windows.Forms.Application.DoEvents()

                    ' Each order is handled on its own. The shared recordsets are closed and
                    ' reopened per order, so they only ever hold rows of the current order.
                    For j = 0 To Lista_Pedidos.Count - 1
                        'Verifica Se Já Existe a Requisição Para este Pedido
                        If .State = 1 Then .Close()
                        ' The order code is concatenated without quotes, so each entry of
                        ' Lista_Pedidos must be numeric text for the query to parse.
                        strBusca = "SELECT CD_REQUISICAO FROM DBO.TBL_REQUISICAO WHERE CD_PEDIDO = " & Lista_Pedidos(j)
                        ' The arguments 2 and 1 are ADO's dynamic cursor type and read-only lock.
                        ' Only RecordCount is needed here.
                        .Open(strBusca, , 2, 1)
                        strBusca = String.Empty

                        ' Orders that already have a requisition are skipped, so running the
                        ' import again does not duplicate requisitions.
                        If .RecordCount <= 0 Then
                            'Monta Cabeçalho da Requisição
                            With Rst_Busca_Pedido
                                If .State = 1 Then .Close()
                                ' A missing order gives RecordCount 0, and the If below then
                                ' leaves that order untouched.
                                strBusca = "SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_PEDIDO = " & Lista_Pedidos(j)
                                .Open(strBusca, , 2, 1)
                                strBusca = String.Empty

                                ' If the order no longer exists, no header, items or stock changes
                                ' are made for it.
                                If .RecordCount > 0 Then
                                    frm_Principal.st_Status.Text = "Aguarde Gerando Cabeçalho Requisição."
                                    ' The header is filled by INSERT ... SELECT from the order row
                                    ' itself. CD_CLIENTE goes into CD_ENTIDADE, emission and
                                    ' delivery dates, notes and CD_PEDIDO are copied, and
                                    ' CD_STATUS is fixed at 2. The current user code fills both
                                    ' user columns, and the login text, with its quotes doubled,
                                    ' becomes DS_REQUISITANTE.
                                    System.Windows.Forms.Application.DoEvents()
                                    'Importa Cabeçalho Pedido
                                    CnBanco.Execute("INSERT INTO DBO.TBL_REQUISICAO(CD_ENTIDADE, CD_EMPRESA, CD_FILIAL, " & _
                                                    "    CD_USUARIO,              CD_USUARIOAT,       CD_STATUS, DT_EMISSAO, DT_ENTREGA, " & _
                                                    "DT_CADASTRO, DT_ATUALIZACAO,      DS_REQUISITANTE,                    DS_OBS, CD_PEDIDO)" & _
                                                     "SELECT" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "CD_CLIENTE,  CD_EMPRESA, CD_FILIAL, " & _
                                                    Codigo_Usuario & " , " & Codigo_Usuario & ", 2,         DT_EMISSAO, DT_ENTREGA, " & _
                                                    "GETDATE(),   GETDATE(),      '" & Replace(frm_Principal.st_Usuario.Text, "'", "''") & "', DS_OBS, CD_PEDIDO " & _
                                                    "FROM DBO.TBL_PEDIDOS WHERE CD_PEDIDO = " & _
                                                    Lista_Pedidos(j))

                                    frm_Principal.st_Status.Text = "Aguarde Gerando Itens da OS."
                                    System.Windows.Forms.Application.DoEvents()


                                    ' This must run after the header insert and before the items,
                                    ' since every item row, the totals and the stock pass use this
                                    ' value.
                                    Codigo_Requisicao = Funcoes.Busca_Identity("TBL_REQUISICAO")

                                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produtos da Ordem de Serviço."
                                    System.Windows.Forms.Application.DoEvents()

                                    With Rst_Busca_Itens
                                        If .State = 1 Then .Close()
                                        ' CD_ITEM is selected, but the new item rows take their
                                        ' number from the Item counter instead of from the order.
                                        strBusca = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, " & _
                                        "DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, PR_DESCONTO," & _
                                        " VL_DESCONTO" & _
                                        " FROM DBO.TBL_PEDIDOS_ITENS" & _
                                        " WHERE CD_PEDIDO = " & Lista_Pedidos(j)
                                        .Open(strBusca, , 2, 2)
                                        strBusca = String.Empty

                                        ' An order without items still keeps its header. The
                                        ' totals and stock passes below still run for it, and the
                                        ' stock query then returns no rows.
                                        If Rst_Busca_Itens.RecordCount > 0 Then
                                            ' Item numbers only rows inserted by this loop. For
                                            ' items A, B and C where B is covered by a technical
                                            ' sheet, A gets 1 and C gets 2.
                                            Item = 1

                                            While Not Rst_Busca_Itens.EOF
                                                ' Reset for every item, so one item's
                                                ' technical-sheet result never carries over to the
                                                ' next.
                                                Dim Requisicao As Boolean = False

                                                ' A True result means the technical sheet handled
                                                ' the material, so the plain copy of the order item
                                                ' is skipped.
                                                Requisicao = Gerar_Produtos_Ficha_Tecnica_Faturar(Codigo_Requisicao, Rst_Busca_Itens.Fields("CD_MATERIAL").Value, Rst_Busca_Itens.Fields("NR_QUANTIDADE").Value, Item)

                                                ' Only items the technical sheet did not handle are
                                                ' copied field for field from the order item.
                                                If Requisicao = False Then

                                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da Requisição"
                                                    System.Windows.Forms.Application.DoEvents()

                                                    ' Text fields are appended to "" so that a Null
                                                    ' becomes an empty string, and their quotes are
                                                    ' doubled. Numbers go through CDbl and then have ","
                                                    ' replaced by ".", so a value shown as 1,5 under a
                                                    ' comma-decimal culture reaches SQL as 1.5. A Null
                                                    ' numeric field makes CDbl throw, which ends the run
                                                    ' through the Catch.
                                                    CnBanco.Execute("INSERT INTO DBO.TBL_REQUISICAO_ITENS " _
                                                        & "(" _
                                                        & "    CD_REQUISICAO," _
                                                        & "        CD_USUARIO," _
                                                        & "             CD_USUARIOAT," _
                                                        & "           CD_ITEM," _
                                                        & "           CD_MATERIAL," _
                                                        & "                                          DS_MATERIAL," _
                                                        & "                                          DS_UNIDADE," _
                                                        & "                                      DT_CADASTRO," _
                                                        & " DT_ATUALIZACAO," _
                                                        & "     NR_QUANTIDADE," _
                                                        & "                                                                  VL_UNITARIO," _
                                                        & "                                                                  VL_TOTAL," _
                                                        & "                                                                  PR_DESCONTO," _
                                                        & "                                                                  VL_DESCONTO)" _
                                                        & "VALUES " _
                                                        & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab _
                                                        & "      (" & Codigo_Requisicao _
                                                        & ",  " & Codigo_Usuario _
                                                        & ", " & Codigo_Usuario _
                                                        & ", " & Item _
                                                        & ", " _
                                                        & Rst_Busca_Itens.Fields("CD_MATERIAL").Value _
                                                        & ", '" & Replace(Rst_Busca_Itens.Fields("DS_MATERIAL").Value & "", "'", "''") _
                                                        & "', '" & Replace(Rst_Busca_Itens.Fields("DS_UNIDADE").Value & "", "'", "''") _
                                                        & "', GETDATE(),   GETDATE(),      " _
                                                        & Replace(CDbl(Rst_Busca_Itens.Fields("NR_QUANTIDADE").Value), ",", ".") _
                                                        & ", " & Replace(CDbl(Rst_Busca_Itens.Fields("VL_UNITARIO").Value), ",", ".") _
                                                        & ", " & Replace(CDbl(Rst_Busca_Itens.Fields("VL_TOTAL").Value), ",", ".") _
                                                        & ", " & Replace(CDbl(Rst_Busca_Itens.Fields("PR_DESCONTO").Value), ",", ".") _
                                                        & ", " & Replace(CDbl(Rst_Busca_Itens.Fields("VL_DESCONTO").Value), ",", ".") _
                                                        & ")")

                                                    ' Advanced only after a plain insert, which keeps
                                                    ' copied items numbered without gaps.
                                                    Item = Item + 1
                                                End If

                                                ' Runs on both branches, so every order item is
                                                ' visited exactly once.
                                                Rst_Busca_Itens.MoveNext()
                                            End While
                                        End If
                                    End With

                                    ' The totals are computed only after all items exist, so they
                                    ' include both copied rows and rows written by the technical
                                    ' sheet.
                                    frm_Principal.st_Status.Text = "Aguarde... Calculando Totais."
                                    System.Windows.Forms.Application.DoEvents()
                                    'Atualiza Totais da Requisição
                                    CnBanco.Execute("SP_TOTAL_REQUISICAO " & Codigo_Requisicao)

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque - Gerando Entrada."
                                    System.Windows.Forms.Application.DoEvents()
                                    ' Stock is recalculated after the totals, from the requisition
                                    ' items as stored rather than from the order items.
                                    With Rst_Calculo_Estoque
                                        If .State = 1 Then .Close()
                                        ' This reads every item of the requisition, whichever path
                                        ' inserted it, and stock is recalculated once per item
                                        ' row.
                                        strBusca = "SELECT DBO.TBL_REQUISICAO.CD_REQUISICAO, " & _
                                        "DBO.TBL_REQUISICAO_ITENS.CD_ID, " & _
                                        "DBO.TBL_REQUISICAO_ITENS.CD_ALMOXARIFADO, " & _
                                        "DBO.TBL_REQUISICAO_ITENS.CD_LOTE, " & _
                                "DBO.TBL_REQUISICAO.DT_EMISSAO, " & _
                                "DBO.TBL_REQUISICAO.CD_FILIAL, " & _
                                "DBO.TBL_REQUISICAO.CD_EMPRESA, " & _
                                "DBO.TBL_REQUISICAO_ITENS.CD_MATERIAL " & _
                                "FROM DBO.TBL_REQUISICAO INNER " & _
                                "JOIN DBO.TBL_REQUISICAO_ITENS ON DBO.TBL_REQUISICAO.CD_REQUISICAO " & _
                                "= DBO.TBL_REQUISICAO_ITENS.CD_REQUISICAO " & _
                                "WHERE(DBO.TBL_REQUISICAO.CD_REQUISICAO = " & Codigo_Requisicao & ")"
                                        ' Opened read-only, because this recordset is only read
                                        ' and the stock changes are made by stored procedures.
                                        .Open(strBusca, , 2, 1)
                                        strBusca = String.Empty
                                        If Rst_Calculo_Estoque.RecordCount > 0 Then
                                            ' The procedures run once per requisition item.
                                            ' Company stock is recalculated first, then batch and
                                            ' warehouse stock when those fields are filled. A
                                            ' requisition with many items therefore makes up to
                                            ' three procedure calls per item.
                                            While Not Rst_Calculo_Estoque.EOF
                                                ' The date is passed as two-digit year, month and
                                                ' day text in single quotes.
                                                CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & Rst_Calculo_Estoque.Fields("CD_EMPRESA").Value & ", 42," & Rst_Calculo_Estoque.Fields("CD_REQUISICAO").Value & ", " & Rst_Calculo_Estoque.Fields("CD_ID").Value & ", '" & Format(Rst_Calculo_Estoque.Fields("DT_EMISSAO").Value, "yyMMdd") & "', " & Rst_Calculo_Estoque.Fields("CD_FILIAL").Value & ", " & Rst_Calculo_Estoque.Fields("CD_MATERIAL").Value)
                                                ' Batch and warehouse may be empty on an item. Their
                                                ' stock is recalculated only when the field holds a
                                                ' number, and company stock is always recalculated.
                                                If IsNumeric(Rst_Calculo_Estoque.Fields("CD_LOTE").Value) Then
                                                    ' The batch code and the material code are
                                                    ' concatenated as bare numbers, which the IsNumeric
                                                    ' test above guarantees for the batch.
                                                    CnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & Rst_Calculo_Estoque.Fields("CD_LOTE").Value & ", " & Rst_Calculo_Estoque.Fields("CD_MATERIAL").Value)
                                                End If
                                                If IsNumeric(Rst_Calculo_Estoque.Fields("CD_ALMOXARIFADO").Value) Then
                                                    ' Called the same way as the batch call, for the
                                                    ' warehouse recorded on the item.
                                                    CnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & Rst_Calculo_Estoque.Fields("CD_ALMOXARIFADO").Value & ", " & Rst_Calculo_Estoque.Fields("CD_MATERIAL").Value)
                                                End If
                                                Rst_Calculo_Estoque.MoveNext()
                                            End While
                                        End If
                                    End With

                                End If
                            End With

                        End If
                    Next

                End With

            Else
                ' Shown when Busca_Count finds no operation code above zero. In that case no order
                ' is touched at all.
                MsgBox("NÃO FORAM GERADAS REQUISIÇÃO!" & vbNewLine & vbNewLine & _
          "NÃO EXISTE CÓDIGO DE OPERAÇÃO VINCULADO A OPERAÇÃO." & vbNewLine & vbNewLine & _
          "VERIFIQUE!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            'Descarrega Objetos Recordset
            If Rst_Calculo_Estoque.State = 1 Then Rst_Calculo_Estoque.Close()
            ' These recordsets are closed and released only on the normal path. On an exception
            ' control jumps straight to the Catch.
            Rst_Calculo_Estoque = Nothing
            If Rst_Busca_Itens.State = 1 Then Rst_Busca_Itens.Close()
            Rst_Busca_Itens = Nothing
            If Rst_Busca_Requisicao.State = 1 Then Rst_Busca_Requisicao.Close()
            Rst_Busca_Requisicao = Nothing
            If Rst_Busca_Pedido.State = 1 Then Rst_Busca_Pedido.Close()
            Rst_Busca_Pedido = Nothing

        Catch ex As Exception

            ' Any failure stops the remaining orders and is reported with this method's name.
            Call Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

End Class
