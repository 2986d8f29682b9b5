' Checks whether stock covers the items of the note whose code is in lbl_Cod. Item quantities are
' summed per CME, material, lot and warehouse, and each group whose CME moves stock is compared
' with a balance for the branch in ed_Filial. That balance comes from the lot kardex view when the
' group has a lot, and from the material kardex view when it has none. When that lookup returns no
' row and warehouse control is on, the warehouse kardex view is used instead. Shortfalls are
' appended as text to txt_DescCampo and written to TMP_VALIDACAO_ESTOQUE for the current user, and
' the status bar in frm_Principal reports each step.
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Design.ViewModels

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region "Metodos e Funções Gerais"

#Region "Metodos Gerais"

    ''' <summary>
    ''' Reads the summed item groups, clears this user's earlier validation rows, and then checks
    ''' the groups one at a time. For each group with a shortfall, or with no balance found, it adds
    ''' a block of text to txt_DescCampo and inserts one row into TMP_VALIDACAO_ESTOQUE.
    ''' txt_DescCampo is only appended to here and never reset, so anything it held before the call
    ''' stays in front of this run's text. Any exception ends the loop at the current group and is
    ''' passed to Trata_Erros.
    ''' </summary>
    Private Function Verifica_Estoque_Itens_NF() As Boolean
        Try
            Dim int_Cme As Long = 0
            Dim int_Material As Long = 0
            Dim int_Filial As Long = 0
            ' Quantity, lot and warehouse are kept as strings holding numeric text. They are
            ' converted with CDbl wherever a number is needed, and "0" stands for a missing value.
            Dim str_Qtde As String = "0"
            Dim str_Lote As String = "0"
            Dim str_Almoxarifado As String = "0"
            Dim str_MsgEstoque As String = ""
            Dim bit_FoundEstoque As Boolean = False

            ' CDbl followed by the implicit conversion to Long rounds a fractional branch code.
            ' Non-numeric text in ed_Filial throws at this point, before any query or delete runs,
            ' and the Catch below handles it.
            int_Filial = CDbl(ed_Filial.Text)

            Dim rst_Itens As New ADODB.Recordset
            Dim ssql As String = ""

            With rst_Itens
                .ActiveConnection = CnBanco
                ' A value of 3 is adUseClient. A client-side cursor gives a real RecordCount, and
                ' both RecordCount > 0 tests in this method depend on that. A server-side
                ' forward-only cursor would report -1 instead.
                .CursorLocation = 3

                ' Quantities are summed per group, so two lines of the same material and lot (3
                ' and 4 units) are checked as one request of 7. GROUP BY uses the same ISNULL forms
                ' for lot and warehouse, so NULL and 0 fall into one group. Each group is checked on
                ' its own.
                ssql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0) AS CD_LOTE, ISNULL(CD_ALMOXARIFADO, 0) AS CD_ALMOXARIFADO " &
                       "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " &
                       "WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " " &
                       "GROUP BY CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0), ISNULL(CD_ALMOXARIFADO, 0)"

                ' Opens the grouped item query through the shared helper. rst_Itens then holds one
                ' row per distinct CME, material, lot and warehouse of the note.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rst_Itens, ssql)
                ssql = String.Empty

                ' If the note has no item groups, nothing is deleted or inserted. Any rows this
                ' user left in TMP_VALIDACAO_ESTOQUE from an earlier run stay as they are.
                If rst_Itens.RecordCount > 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Limpando Dados Temporários."
                    ' DoEvents lets the status label repaint while the loop runs on the UI thread.
                    ' It also handles any other pending window messages at that moment.
                    Application.DoEvents()

                    ' The temporary table is shared and keyed by CD_USUARIO. Deleting only this
                    ' user's rows, before any insert, leaves the table holding just this run's
                    ' results for this user. Rows of other users are not touched.
                    CnBanco.Execute("DELETE FROM DBO.TMP_VALIDACAO_ESTOQUE WHERE CD_USUARIO = " & Codigo_Usuario)

                    While Not rst_Itens.EOF
                        ' A NULL or non-numeric CME becomes 0. The stock-flag test further down
                        ' treats 0 as a CME that controls stock.
                        If Not IsNumeric(rst_Itens.Fields("CD_CME").Value) Then
                            int_Cme = "0"
                        Else
                            int_Cme = CLng(rst_Itens.Fields("CD_CME").Value)
                        End If
                        If Not IsNumeric(rst_Itens.Fields("CD_MATERIAL").Value) Then
                            int_Material = 0
                        Else
                            int_Material = CLng(rst_Itens.Fields("CD_MATERIAL").Value)
                        End If
                        ' NR_QUANTIDADE is the SUM over the group. A NULL sum becomes "0". A
                        ' request of 0 never fails the later "<" test unless the balance is
                        ' negative: with 0 available, 0 < 0 is false and nothing is recorded.
                        If Not IsNumeric(rst_Itens.Fields("NR_QUANTIDADE").Value) Then
                            str_Qtde = "0"
                        Else
                            str_Qtde = rst_Itens.Fields("NR_QUANTIDADE").Value
                        End If
                        ' The query's ISNULL already turns a missing lot into 0. This check also
                        ' maps any non-numeric value to "0", so CDbl(str_Lote) further down cannot
                        ' fail.
                        If Not IsNumeric(rst_Itens.Fields("CD_LOTE").Value) Then
                            str_Lote = "0"
                        Else
                            str_Lote = rst_Itens.Fields("CD_LOTE").Value
                        End If
                        If Not IsNumeric(rst_Itens.Fields("CD_ALMOXARIFADO").Value) Then
                            str_Almoxarifado = "0"
                        Else
                            str_Almoxarifado = rst_Itens.Fields("CD_ALMOXARIFADO").Value
                        End If

                        If IsNumeric(str_Lote) = False Then
                            str_Lote = "0"
                        End If

                        If IsNumeric(str_Almoxarifado) = False Then
                            str_Almoxarifado = "0"
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Natureza Processa Estoque."
                        Application.DoEvents()

                        Dim bit_Aux_X_Estoque As Boolean = False

                        ' For a real CME, the X_ESTOQUE column of TBL_CME decides whether the
                        ' group is checked at all. CBool turns any nonzero value into True. Groups
                        ' whose flag is False skip straight to MoveNext and leave no text and no
                        ' row.
                        If int_Cme > 0 Then
                            bit_Aux_X_Estoque = CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "X_ESTOQUE", "TBL_CME", "CD_CME = " & CStr(int_Cme), "", "", False))
                        Else
                            ' With no CME on the group, the stock check runs anyway.
                            bit_Aux_X_Estoque = True
                        End If

                        If bit_Aux_X_Estoque = True Then
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Disponível."
                            Application.DoEvents()

                            Dim rst_Estoque_Analitico As New ADODB.Recordset

                            With rst_Estoque_Analitico
                                .ActiveConnection = CnBanco
                                ' The balance recordset also uses a client-side cursor, because
                                ' its RecordCount is tested below as well.
                                .CursorLocation = 3

                                ' A lot of 0 or less means the group has no lot. The balance is
                                ' then the material's NR_ESTOQUE for the branch. For example, lot
                                ' "0" takes this query and lot "15" takes the lot query below.
                                If CDbl(str_Lote) <= 0 Then
                                    ssql = "SELECT CD_MATERIAL, DS_MATERIAL, " &
                                                        "NR_ESTOQUE AS NR_ESTOQUE_DISPONIVEL " &
                                                   "FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX " &
                                                   "WHERE CD_MATERIAL = " & rst_Itens.Fields("CD_MATERIAL").Value & " " &
                                                     "AND CD_FILIAL = " & int_Filial

                                Else
                                    ' The lot balance is the sum of entries minus the sum of exits
                                    ' for this material, lot, branch and company. For example,
                                    ' entries of 10 and 5 with an exit of 8 give 15 - 8 = 7
                                    ' available. Grouping by lot and material returns at most one
                                    ' row per description pair.
                                    ssql = "SELECT CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL, " &
                                                    "SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " &
                                           "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES " &
                                           "WHERE (CD_MATERIAL = " & rst_Itens.Fields("CD_MATERIAL").Value & ") " &
                                             "AND (CD_LOTE = " & str_Lote & ") " &
                                             "AND (CD_FILIAL = " & int_Filial & ") " &
                                             "AND (CD_EMPRESA = " & Codigo_Empresa & ") " &
                                           "GROUP BY CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL"
                                End If

                                ' The same recordset object is reused for every query in this
                                ' group. This is why it is closed before the warehouse query below
                                ' and again at the end of the group.
                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", rst_Estoque_Analitico, ssql)
                                ssql = String.Empty

                                ' A row was found, so the available balance is compared with the
                                ' summed request. Which of the two branches below runs depends
                                ' only on whether the group has a lot.
                                If .RecordCount > 0 Then
                                    If CDbl(str_Lote) <= 0 Then
                                        ' The Double balance is compared with the string quantity,
                                        ' and VB converts the string to a number for this. For
                                        ' example, 5 available against "7" requested gives 5 < 7,
                                        ' which is recorded as a shortfall. With 7 against "7" the
                                        ' test is false and the group passes.
                                        If CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value) < str_Qtde Then
                                            If bit_FoundEstoque = True Then
                                                If Trim(str_MsgEstoque) <> "" Then
                                                    str_MsgEstoque = str_MsgEstoque & vbNewLine & vbNewLine &
                                                        "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                        "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                        "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value
                                                Else
                                                    str_MsgEstoque = "Quantidade Solicitada Indisponível no Estoque." & vbNewLine & vbNewLine &
                                                         "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                         "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                         "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value
                                                End If
                                            Else
                                                ' Each shortfall adds a product line and a line with
                                                ' both quantities to txt_DescCampo. The blocks are
                                                ' appended in the order of the item groups.
                                                txt_DescCampo = txt_DescCampo &
                                                    "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                    "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & str_Qtde & vbNewLine

                                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                                Application.DoEvents()

                                                ' Single quotes in DS_MATERIAL are doubled so the
                                                ' text stays inside its SQL literal; for example,
                                                ' D'AGUA is written as D''AGUA. Both quantities go
                                                ' through CDbl and CStr, and any comma is then
                                                ' replaced with a point, so a value of 2,5 under a
                                                ' comma-decimal culture becomes the SQL number 2.5.
                                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO, " &
                                                                                              "CD_MATERIAL, " &
                                                                                              "DS_MATERIAL, " &
                                                                                              "NR_QUANTIDADE_DISPONIVEL, " &
                                                                                              "NR_QUANTIDADE_SOLICITADA) " &
                                                                              "VALUES " &
                                                                                           "(" & Codigo_Usuario & ", " &
                                                                                            rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & ", '" &
                                                                                            Replace(rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " &
                                                                                            Replace(CStr(CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value)), ",", ".") & ", " &
                                                                                            Replace(CStr(CDbl(str_Qtde)), ",", ".") & ")")
                                            End If
                                        End If
                                    Else
                                        ' Same test as the no-lot case, applied to the lot balance
                                        ' from the query above. For example, 7 available in the
                                        ' lot against "9" requested gives a shortfall.
                                        If CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value) < str_Qtde Then
                                            If bit_FoundEstoque = True Then
                                                If Trim(str_MsgEstoque) <> "" Then
                                                    str_MsgEstoque = str_MsgEstoque & vbNewLine & vbNewLine &
                                                        "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                        "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                        "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                        "LOTE: " & rst_Estoque_Analitico.Fields("CD_LOTE").Value & " - " & rst_Estoque_Analitico.Fields("DS_LOTE").Value
                                                Else
                                                    str_MsgEstoque = "Quantidade Solicitada Indisponível no Lote." & vbNewLine & vbNewLine &
                                                         "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                         "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                         "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                         "LOTE: " & rst_Estoque_Analitico.Fields("CD_LOTE").Value & " - " & rst_Estoque_Analitico.Fields("DS_LOTE").Value
                                                End If
                                            Else
                                                ' Lot shortfalls add a LOTE line, with code and
                                                ' description, between the product line and the
                                                ' quantity line.
                                                txt_DescCampo = txt_DescCampo &
                                                    "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                    "LOTE: " & rst_Estoque_Analitico.Fields("CD_LOTE").Value & " - " & rst_Estoque_Analitico.Fields("DS_LOTE").Value & vbNewLine &
                                                    "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & str_Qtde & vbNewLine

                                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                                Application.DoEvents()

                                                ' Unlike the no-lot insert, this row also fills
                                                ' CD_LOTE and DS_LOTE. The same quote doubling and
                                                ' decimal-point conversion are applied.
                                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO, " &
                                                                                              "CD_MATERIAL, " &
                                                                                              "DS_MATERIAL, " &
                                                                                              "CD_LOTE, " &
                                                                                              "DS_LOTE, " &
                                                                                              "NR_QUANTIDADE_DISPONIVEL, " &
                                                                                              "NR_QUANTIDADE_SOLICITADA) " &
                                                                              "VALUES " &
                                                                                           "(" & Codigo_Usuario & ", " &
                                                                                            rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & ", '" &
                                                                                            Replace(rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " &
                                                                                            rst_Estoque_Analitico.Fields("CD_LOTE").Value & ", '" &
                                                                                            Replace(rst_Estoque_Analitico.Fields("DS_LOTE").Value & "", "'", "''") & "', " &
                                                                                            Replace(CStr(CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value)), ",", ".") & ", " &
                                                                                            Replace(CStr(CDbl(str_Qtde)), ",", ".") & ")")
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The first lookup returned no row. This happens when the
                                    ' material has no balance at the branch or, for a lot group,
                                    ' when the lot has no movements. What is recorded next depends
                                    ' on the global warehouse-control setting.
                                    If Variaveis.X_Controle_por_Almoxarifado = 1 Then
                                        ' With warehouse control on but no warehouse on the group
                                        ' (str_Almoxarifado "0"), no text is added and no row is
                                        ' written for this group.
                                        If CDbl(str_Almoxarifado) > 0 Then
                                            ' ADO cannot open a recordset that is already open, so
                                            ' the empty result of the first query is closed before
                                            ' the object is reused.
                                            If .State = 1 Then .Close()
                                            ' The warehouse balance is entries minus exits for the
                                            ' material, warehouse, branch and company. This query
                                            ' runs for lot groups and no-lot groups alike,
                                            ' whenever the first lookup came back empty.
                                            ssql = "SELECT CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL, " &
                                                                "SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " &
                                                           "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO " &
                                                           "WHERE (CD_MATERIAL = " & rst_Itens.Fields("CD_MATERIAL").Value & ") " &
                                                             "AND (CD_ALMOXARIFADO = " & str_Almoxarifado & ") " &
                                                             "AND (CD_FILIAL = " & int_Filial & ") " &
                                                             "AND (CD_EMPRESA = " & Codigo_Empresa & ") " &
                                                           "GROUP BY CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL"

                                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", rst_Estoque_Analitico, ssql)
                                            ssql = String.Empty

                                            If .RecordCount > 0 Then
                                                ' The warehouse balance is compared with the request
                                                ' the same way as above. For example, 3 available
                                                ' against "4" requested is recorded as a warehouse
                                                ' shortfall.
                                                If CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value) < str_Qtde Then
                                                    If bit_FoundEstoque = True Then
                                                        If Trim(str_MsgEstoque) <> "" Then
                                                            str_MsgEstoque = str_MsgEstoque & vbNewLine & vbNewLine &
                                                                "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                                "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                                "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                                "ALMOXARIFADO: " & rst_Estoque_Analitico.Fields("CD_ALMOXARIFADO").Value & " - " & rst_Estoque_Analitico.Fields("DS_ALMOXARIFADO").Value
                                                        Else
                                                            str_MsgEstoque = "Quantidade Solicitada Indisponível no Almoxarifado." & vbNewLine & vbNewLine &
                                                                 "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                                 "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                                 "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                                 "ALMOXARIFADO: " & rst_Estoque_Analitico.Fields("CD_ALMOXARIFADO").Value & " - " & rst_Estoque_Analitico.Fields("DS_ALMOXARIFADO").Value
                                                        End If
                                                    Else
                                                        ' Warehouse shortfalls add an ALMOXARIFADO line,
                                                        ' with code and description, to the text block.
                                                        txt_DescCampo = txt_DescCampo &
                                                            "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                            "ALMOXARIFADO: " & rst_Estoque_Analitico.Fields("CD_ALMOXARIFADO").Value & " - " & rst_Estoque_Analitico.Fields("DS_ALMOXARIFADO").Value & vbNewLine &
                                                            "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & "     Quantidade Solicitada: " & str_Qtde & vbNewLine

                                                        frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                                        Application.DoEvents()

                                                        ' This row fills CD_ALMOXARIFADO and DS_ALMOXARIFADO
                                                        ' instead of the lot columns.
                                                        CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO, " &
                                                                                                      "CD_MATERIAL, " &
                                                                                                      "DS_MATERIAL, " &
                                                                                                      "CD_ALMOXARIFADO, " &
                                                                                                      "DS_ALMOXARIFADO, " &
                                                                                                      "NR_QUANTIDADE_DISPONIVEL, " &
                                                                                                      "NR_QUANTIDADE_SOLICITADA) " &
                                                                                      "VALUES " &
                                                                                                   "(" & Codigo_Usuario & ", " &
                                                                                                    rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & ", '" &
                                                                                                    Replace(rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & "", "'", "''") & "', " &
                                                                                                    rst_Estoque_Analitico.Fields("CD_ALMOXARIFADO").Value & ", '" &
                                                                                                    Replace(rst_Estoque_Analitico.Fields("DS_ALMOXARIFADO").Value & "", "'", "''") & "', " &
                                                                                                    Replace(CStr(CDbl(rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value)), ",", ".") & ", " &
                                                                                                    Replace(CStr(CDbl(str_Qtde)), ",", ".") & ")")
                                                    End If
                                                End If
                                            Else
                                                If bit_FoundEstoque = True Then
                                                    If Trim(str_MsgEstoque) <> "" Then
                                                        str_MsgEstoque = str_MsgEstoque & vbNewLine & vbNewLine &
                                                                "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                                "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                                "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                                "ALMOXARIFADO: " & rst_Estoque_Analitico.Fields("CD_ALMOXARIFADO").Value & " - " & rst_Estoque_Analitico.Fields("DS_ALMOXARIFADO").Value
                                                    Else
                                                        str_MsgEstoque = "Não Existe Estoque para o Almoxarifado Solicitado." & vbNewLine & vbNewLine &
                                                            "Estoque Disponível: " & "0,00" & vbNewLine &
                                                            "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                            "PRODUTO: " & int_Material & vbNewLine &
                                                            "ALMOXARIFADO: " & str_Almoxarifado
                                                    End If

                                                Else
                                                    ' No warehouse row exists, so there is no
                                                    ' description to read. The text uses the raw
                                                    ' material and warehouse codes from the item group
                                                    ' and shows 0,00 as available.
                                                    txt_DescCampo = txt_DescCampo &
                                                        "PRODUTO: " & int_Material & vbNewLine &
                                                        "ALMOXARIFADO: " & str_Almoxarifado & vbNewLine &
                                                        "Estoque Disponível: " & "0,00" & "     Quantidade Solicitada: " & str_Qtde & vbNewLine

                                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                                    Application.DoEvents()

                                                    ' The row is written with 0 available and the fixed
                                                    ' text NAO ENCONTRADO NO ESTOQUE in both description
                                                    ' columns. The material and warehouse codes come
                                                    ' from the item group, not from a stock row.
                                                    CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO, " &
                                                                                                  "CD_MATERIAL, " &
                                                                                                  "DS_MATERIAL, " &
                                                                                                  "CD_ALMOXARIFADO, " &
                                                                                                  "DS_ALMOXARIFADO, " &
                                                                                                  "NR_QUANTIDADE_DISPONIVEL, " &
                                                                                                  "NR_QUANTIDADE_SOLICITADA) " &
                                                                                  "VALUES " &
                                                                                               "(" & Codigo_Usuario & ", " &
                                                                                                int_Material & ", " &
                                                                                                "'" & "NAO ENCONTRADO NO ESTOQUE', " &
                                                                                                str_Almoxarifado & ", " &
                                                                                                "'" & "NAO ENCONTRADO NO ESTOQUE', " &
                                                                                                "0, " &
                                                                                                Replace(CStr(CDbl(str_Qtde)), ",", ".") & ")")
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' str_Lote is always numeric here because of the
                                        ' normalisation at the top of the loop. This branch
                                        ' therefore covers every group with no first-lookup row
                                        ' whenever warehouse control is not 1.
                                        If IsNumeric(str_Lote) = True Then
                                            If bit_FoundEstoque = True Then
                                                If Trim(str_MsgEstoque) <> "" Then
                                                    str_MsgEstoque = str_MsgEstoque & vbNewLine & vbNewLine &
                                                        "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                        "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                        "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                        "LOTE: " & str_Lote
                                                Else
                                                    str_MsgEstoque = "Não Existe Estoque para o Lote Solicitado." & vbNewLine & vbNewLine &
                                                        "Estoque Disponível: " & rst_Estoque_Analitico.Fields("NR_ESTOQUE_DISPONIVEL").Value & vbNewLine &
                                                        "Quantidade Solicitada: " & str_Qtde & vbNewLine &
                                                        "PRODUTO: " & rst_Estoque_Analitico.Fields("CD_MATERIAL").Value & " - " & rst_Estoque_Analitico.Fields("DS_MATERIAL").Value & vbNewLine &
                                                        "LOTE: " & str_Lote
                                                End If
                                            Else
                                                ' The not-found text uses the raw codes and 0,00 as
                                                ' available. A no-lot group that reaches this point
                                                ' is shown with LOTE: 0.
                                                txt_DescCampo = txt_DescCampo &
                                                    "PRODUTO: " & int_Material & vbNewLine &
                                                    "LOTE: " & str_Lote & vbNewLine &
                                                    "Estoque Disponível: " & "0,00" & "     Quantidade Solicitada: " & str_Qtde & vbNewLine

                                                frm_Principal.st_Status.Text = "Aguarde... Gravando Dados Validação Estoque."
                                                Application.DoEvents()

                                                ' The row records 0 available and the fixed
                                                ' not-found text for both descriptions. CD_LOTE
                                                ' receives str_Lote, so a no-lot group is stored
                                                ' with lot 0.
                                                CnBanco.Execute("INSERT INTO DBO.TMP_VALIDACAO_ESTOQUE (    CD_USUARIO, " &
                                                                                              "CD_MATERIAL, " &
                                                                                              "DS_MATERIAL, " &
                                                                                              "CD_LOTE, " &
                                                                                              "DS_LOTE, " &
                                                                                              "NR_QUANTIDADE_DISPONIVEL, " &
                                                                                              "NR_QUANTIDADE_SOLICITADA) " &
                                                                              "VALUES " &
                                                                                           "(" & Codigo_Usuario & ", " &
                                                                                            int_Material & ", " &
                                                                                            "'" & "NAO ENCONTRADO NO ESTOQUE', " &
                                                                                            str_Lote & ", " &
                                                                                            "'" & "NAO ENCONTRADO NO ESTOQUE', " &
                                                                                            "0, " &
                                                                                            Replace(CStr(CDbl(str_Qtde)), ",", ".") & ")")
                                            End If
                                        End If
                                    End If
                                End If

                                ' Closes whichever query last opened on this object: the first
                                ' lookup, or the warehouse query that replaced it.
                                .Close()
                                rst_Estoque_Analitico = Nothing
                            End With

                            frm_Chamou = ""

                            ' The status bar returns to "Pronto." after each checked group. The
                            ' next checked group overwrites it with its own "Aguarde..." messages.
                            frm_Principal.st_Status.Text = "Pronto."
                        End If

                        ' The inner With has already ended, so this advances rst_Itens. It runs
                        ' for every group, including those skipped by the CME stock flag.
                        .MoveNext()
                    End While
                End If
                ' Closes the item recordset whether or not it returned any groups.
                .Close()
                rst_Itens = Nothing
            End With

            If Trim(str_MsgEstoque) <> "" Then
                MsgBox(str_MsgEstoque, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            ' The message carries the exception text and the name of this method. Inserts already
            ' executed for earlier groups are not undone here, and the status bar keeps the last
            ' message set before the failure.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Function

#End Region

#End Region

End Class
