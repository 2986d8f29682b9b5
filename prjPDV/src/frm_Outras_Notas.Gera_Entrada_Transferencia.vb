' Turns an issued transfer note shown on this form into a purchase entry note for the receiving
' branch. It copies the header, items, installments and totals, then runs the follow-up stored
' procedures. Gera_Entrada_Transferencia first validates the note and reads document-type and
' configuration flags. It then does every database write between Transacao_Iniciar and
' Transacao_Finalizar, so any exception reaches the Catch and cancels the batch. Items are copied
' one by one, with tax figures taken either from the issued item or from the tax grid, and each
' insert is followed by its tax procedure. Codigo_Numerico_Sql turns form text into an integer
' literal or NULL for the SQL filters built here.
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works from the form's controls and the TbNotaEmitida recordset. It returns silently on the
    ''' first guards, shows a message box on business refusals, and ends by reloading the note
    ''' through Localizar. It also reads and writes variables declared outside this method
    ''' (X_Utilizar_Grade_Tributaria_Transferencia_Entrada, Ds_UF_Entidade, Ds_Grade_Tributaria,
    ''' Al_PIS, Al_COFINS), so their values from a previous call remain until overwritten here.
    ''' </summary>
    Private Sub Gera_Entrada_Transferencia()

        Try

            ' lbl_Cod.Text is later concatenated unquoted into several SQL statements, so this
            ' check keeps those fragments numeric; a blank label means there is no saved note to
            ' copy.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ' Only a note whose status box reads 2 is copied; any other numeric value ends the
            ' method here without a message.
            If ed_Status.Text <> 2 Then Exit Sub

            ' Each status text plus DoEvents pair lets the main form repaint its status bar before
            ' the next blocking database call; the messages do not affect the logic.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Entrada Vinculada."
            Application.DoEvents()

            ' The new entry stores this note's code in CD_NOTA_EMITIDA, set further down. Finding
            ' a numeric CD_ENTRADA here means an entry already exists, and a second one would
            ' repeat the item, installment and stock steps.
            Dim Codigo_Entrada As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTRADA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA", "CD_NOTA_EMITIDA = " & lbl_Cod.Text, "", "", False)
            If IsNumeric(Codigo_Entrada) Then
                MsgBox("Já Existe uma Lançamento de Entrada por Transferência!" & vbCrLf & "Lançamento de Entrada Nr.: " & Codigo_Entrada, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                frm_Principal.st_Status.Text = "Pronto."
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento é Transferência."
            Application.DoEvents()

            Dim Verifica_Tp_Doc As String
            ' X_TRANSFERENCIA is read as text and compared with True below, and that comparison
            ' decides whether anything else happens. Codigo_Numerico_Sql keeps the filter well
            ' formed even when the type box holds non-digits.
            Verifica_Tp_Doc = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_TRANSFERENCIA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Codigo_Numerico_Sql(txt_TipoDoc.Text), "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Finaliza NF Entrada por Transferência."
            Application.DoEvents()

            ' Per company and branch setting, filtered by the session company and branch in
            ' Variaveis, that controls whether the generated entry is finalized automatically.
            Dim Finaliza_Trf As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_FINALIZA_ENTRADA_POR_TRANSFERENCIA_AUTOMATICA", "TBL_CONFIGURACOES_COMPRAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
            ' A blank setting counts as enabled: the string becomes "True", and the later
            ' comparisons with True convert it back to a Boolean. For example, an empty field
            ' still leads to status 2, accounting and stock recalculation when
            ' X_Finaliza_Entrada_TRF_Usuario also allows it.
            If Trim(Finaliza_Trf) = "" Then
                Finaliza_Trf = True
            End If

            ' Every step that creates data, and the final reload, sits inside this branch. When
            ' the document type is not a transfer, the method ends without a message.
            If Verifica_Tp_Doc = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Filial a ser Informado na Entrada."
                Application.DoEvents()

                ' The note's entity (txt_Entidade) must be registered as a branch; its CD_FILIAL
                ' becomes the branch that receives the entry.
                Dim CodigoFilial As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_ENTIDADE = " & Codigo_Numerico_Sql(txt_Entidade.Text), "", "", False)
                If Not IsNumeric(CodigoFilial) Then
                    MsgBox("A Entidade Informada não está Vinculada a Nenhuma Filial!" & vbCrLf & "A Nota Fiscal de Entrada por Transferência não será Gerada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' Plain text comparison with the current branch box: "3" against "3" refuses. A
                ' note addressed to the issuing branch itself therefore never produces an entry.
                If CodigoFilial = ed_Filial.Text Then
                    MsgBox("A Entidade Informada está Vinculada Filial Atual!" & vbCrLf & "A Nota Fiscal de Entrada por Transferência não será Gerada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' Text-to-number comparison. With the IsNumeric guard above, this keeps zero and
                ' negative codes out of the generation block while still letting them reach the
                ' reload below.
                If lbl_Cod.Text > 0 Then

                    ' CD_CME_Trf and DS_CME_Trf keep the document type's transfer CME for the
                    ' whole run. CD_CME and DS_CME are the per-item working copies that the tax
                    ' grid may overwrite.
                    Dim Tb_Doc As New ADODB.Recordset , Sql As String , CD_CME As Long , DS_CME As String , CD_CME_Trf As Long , DS_CME_Trf As String

                    With Tb_Doc
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes RecordCount available, which the item and
                        ' stock loops below use to skip empty results.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando CME do Tipo de Documento."
                        Application.DoEvents()

                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                        ' Reads the transfer CME and the grid flag from the document-type view in
                        ' one query; Tb_Doc stays on this row until the items query reuses it.
                        Sql = "SELECT CD_CME_TRANSFERENCIA, DS_CME_TRANSFERENCIA, X_UTILIZAR_GRADE_TRIBUTARIA_TRANSFERENCIA_ENTRADA " & _
                                "FROM DBO.SEL_TIPO_DOCUMENTOS " & _
                                "WHERE (CD_TIPODOCUMENTO = " & Codigo_Numerico_Sql(txt_TipoDoc.Text) & ")"
                        Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Doc, Sql)
                        Sql = String.Empty

                        ' DBNull or text in CD_CME_TRANSFERENCIA fails IsNumeric. A type without a
                        ' transfer CME is therefore refused before any transaction starts, so
                        ' nothing needs undoing.
                        If IsNumeric(Tb_Doc.Fields("CD_CME_TRANSFERENCIA").Value) Then
                            CD_CME = Tb_Doc.Fields("CD_CME_TRANSFERENCIA").Value
                            DS_CME = Tb_Doc.Fields("DS_CME_TRANSFERENCIA").Value
                            CD_CME_Trf = CD_CME
                            DS_CME_Trf = DS_CME
                        Else
                            MsgBox("Atenção! Cme Não Informado no Cadastro de Tipo de Documento. Operação Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                            Exit Sub
                        End If

                        ' The transaction starts only after all read-only checks, so earlier exits
                        ' leave nothing behind. From here on, failures are undone by
                        ' Transacao_Cancelar in the payables branch or in the Catch.
                        If Not Transacao_Iniciar(Me) Then Exit Sub

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Código Entidade da Filial."
                        Application.DoEvents()

                        ' The entity linked to the issuing branch. It is written as the supplier
                        ' of the new entry and is also the entity passed to the tax grid.
                        Dim CD_ENTIDADE As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Numerico_Sql(ed_Filial.Text) & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

                        ' The grid flag is copied out here because Tb_Doc is closed and reused for
                        ' the items before the loop needs it. The entity's DS_UF is fetched once
                        ' and reused for every item.
                        If Tb_Doc.Fields("X_UTILIZAR_GRADE_TRIBUTARIA_TRANSFERENCIA_ENTRADA").Value = True Then
                            X_Utilizar_Grade_Tributaria_Transferencia_Entrada = Tb_Doc.Fields("X_UTILIZAR_GRADE_TRIBUTARIA_TRANSFERENCIA_ENTRADA").Value
                            Ds_UF_Entidade = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_UF", "SEL_ENTIDADES", "CD_ENTIDADE = " & CD_ENTIDADE, "", "", False)
                        Else
                            ' Set explicitly so that a True left from an earlier call cannot send
                            ' this run into the grid branch.
                            X_Utilizar_Grade_Tributaria_Transferencia_Entrada = False
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Importando NF para Entrada de Mercadoria - Transferência."
                        Application.DoEvents()

                        Dim TrfParcelas As String
                        TrfParcelas = Busca_DataHora_Servidor(4)

                        ' Starts at 0 and receives the code assigned to the header row after
                        ' Update; every later insert, procedure call and message is keyed on it.
                        Dim CD_ENTRADA As Long = 0

                        Dim TbCompras As New ADODB.Recordset
                        With TbCompras
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                            ' The CD_ENTRADA = 0 filter opens the table's columns for AddNew. The
                            ' dynamic, pessimistic cursor lets Update write the new row directly.
                            Sql = "SELECT * FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA " & _
                                    "WHERE (CD_ENTRADA = 0)"
                            .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                            Sql = String.Empty
                            .AddNew()

                            ' The receiving branch (CodigoFilial) goes into CD_FILIAL and the
                            ' issuing branch's entity into CD_FORNECEDOR, so the transfer is
                            ' recorded from the destination side. Status 1 and origin 15 are the
                            ' fixed values given to rows created here.
                            .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                            .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                            .Fields("CD_FILIAL").Value = CodigoFilial
                            .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                            .Fields("CD_FORNECEDOR").Value = CD_ENTIDADE
                            .Fields("CD_STATUS").Value = 1
                            .Fields("CD_ORIGEM_DADOS").Value = 15

                            ' The transporter is optional: any non-numeric text, blank included,
                            ' is stored as NULL. The carteira, payment form and freight boxes are
                            ' written exactly as typed.
                            If IsNumeric(txt_Transportador.Text) Then
                                .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
                            Else
                                .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
                            End If

                            .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                            .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                            .Fields("CD_FRETE").Value = txt_Frete.Text
                            ' ed_NFE decides three fields together: CD_SINTEGRA ("55" or "1"),
                            ' DS_ESPECIE ("NFE" or "NF") and NR_CHAVE_NFE (the key or NULL). A
                            ' whitespace-only box counts as empty for all three.
                            If Trim(ed_NFE.Text) <> "" Then
                                .Fields("CD_SINTEGRA").Value = "55"
                            Else
                                .Fields("CD_SINTEGRA").Value = "1"
                            End If
                            ' Both dates come from the note's issue date, so the entry, and the
                            ' stock calculation that reads DT_ENTRADA later, use the day the
                            ' transfer was issued.
                            .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
                            .Fields("DT_ENTRADA").Value = txt_DtEmissao.Text
                            If Trim(ed_NFE.Text) <> "" Then
                                .Fields("DS_ESPECIE").Value = "NFE"
                            Else
                                .Fields("DS_ESPECIE").Value = "NF"
                            End If
                            ' Reads the series from TbNotaEmitida, which must already be open on
                            ' the note being copied.
                            .Fields("DS_SERIE").Value = TbNotaEmitida.Fields("NR_SERIE_DANFE").Value

                            ' Blank observations are stored as NULL rather than as an empty
                            ' string.
                            If Trim(txt_OBS.Text) <> "" Then
                                .Fields("DS_OBS").Value = txt_OBS.Text
                            Else
                                .Fields("DS_OBS").Value = DBNull.Value
                            End If

                            .Fields("NR_DOCUMENTO").Value = ed_Documento.Text

                            If Trim(ed_NFE.Text) <> "" Then
                                .Fields("NR_CHAVE_NFE").Value = ed_NFE.Text
                            Else
                                .Fields("NR_CHAVE_NFE").Value = DBNull.Value
                            End If
                            ' CDbl parses these boxes with the current culture. A blank or
                            ' non-numeric box raises an exception, which the Catch turns into a
                            ' cancelled transaction.
                            .Fields("VL_FRETENF").Value = CDbl(txt_VlFrete_FOB.Text)
                            .Fields("VL_SEGURO").Value = CDbl(txt_VlSeguro.Text)
                            .Fields("VL_OUTRAS").Value = CDbl(txt_VlOutras.Text)
                            .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                            ' This link is what the duplicate check at the top of the method
                            ' searches for.
                            .Fields("CD_NOTA_EMITIDA").Value = lbl_Cod.Text


                            .Update()

                            ' Read after Update, once the row carries its assigned code; Close
                            ' then frees the recordset before the items are inserted through the
                            ' connection.
                            CD_ENTRADA = .Fields("CD_ENTRADA").Value
                            .Close()
                        End With : TbCompras = Nothing

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Materiais."
                        Application.DoEvents()

                        ' The document-type row is no longer needed because its grid flag was
                        ' already copied, so Tb_Doc is closed and reopened on the issued note's
                        ' items.
                        If Tb_Doc.State = ADODB.ObjectStateEnum.adStateOpen Then Tb_Doc.Close()

                        Sql = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ICMS, AL_IPI, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, CD_LOTE, CD_ALMOXARIFADO " & _
                                "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                "WHERE (CD_NOTA = " & lbl_Cod.Text & ")"
                        Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Doc, Sql)
                        Sql = String.Empty

                        ' A note without items gets only a header. The item loop and SP_TOTAL are
                        ' skipped, but installments, rounding and the remaining steps still run.
                        If Tb_Doc.RecordCount > 0 Then

                            Dim Codigo_Almox As String = ""

                            frm_Principal.st_Status.Text = "Aguarde... Buscando Almoxarifado Padrão Filial NF Entrada."
                            Application.DoEvents()

                            ' The receiving branch's default warehouse is used for every item.
                            ' When the lookup is blank, each item gets NULL in CD_ALMOXARIFADO.
                            Codigo_Almox = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ALMOXARIFADO_PADRAO", "TBL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & CodigoFilial, "", "", False)

                            frm_Principal.st_Status.Text = "Aguarde... Importando Materiais."
                            Application.DoEvents()

                            ' These hold grid percentages as strings. CDbl results are formatted
                            ' in the current culture, and the insert then swaps commas for points.
                            ' For example, a reduction of 33,33 in a comma culture is kept here as
                            ' "33,33" and written into the SQL as 33.33.
                            Dim ReducaoTMP As String = "0",
                                ReducaoSTTMP As String = "0",
                                MarginemSTTMP As String = "0",
                                ICMSTemp As String = "0",
                                ICMSSubstTemp As String = "0"

                            ' Cleared before the first item so that PIS and COFINS values from a
                            ' previous call cannot reach this note's first grid item.
                            Al_COFINS = 0
                            Al_PIS = 0

                            ' Each pass inserts one entry item from the current Tb_Doc row and
                            ' runs its tax procedure; the MoveNext at the end of the loop is the
                            ' only advance.
                            Do While Not Tb_Doc.EOF

                                ' The tax grid can replace CD_CME and DS_CME with the grid's entry
                                ' CME. These two are reset per item to the document's transfer CME,
                                ' so an item whose grid row has no numeric entry CME uses that one.
                                ' That value also goes to the tax procedure below.
                                CD_CME = CD_CME_Trf
                                DS_CME = DS_CME_Trf
                                ' In the grid branch, rates come from Get_Grade_Tributaria for
                                ' this material, receiving branch, issuing entity and state.
                                ' Otherwise the issued item's own AL_ICMS is copied.
                                If X_Utilizar_Grade_Tributaria_Transferencia_Entrada = True Then

                                    ' The last three arguments are True, 0 and 0 for every item.
                                    ' The returned dataset replaces Ds_Grade_Tributaria on each
                                    ' pass.
                                    Ds_Grade_Tributaria = Funcoes.Get_Grade_Tributaria(Me, CodigoFilial, _
                                                                                              CD_ENTIDADE, _
                                                                                              Tb_Doc.Fields("CD_MATERIAL").Value, _
                                                                                              Ds_UF_Entidade, True, 0, 0)

                                    ' An empty dataset or empty first table leaves every temporary
                                    ' at "0" and the CME at the document's transfer CME. Only the
                                    ' first row of the first table is ever read.
                                    If Ds_Grade_Tributaria.Tables.Count > 0 Then
                                        If Ds_Grade_Tributaria.Tables(0).Rows.Count > 0 Then

                                            If IsNumeric(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_ENTRADA").ToString) Then
                                                CD_CME = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("CD_CME_ENTRADA").ToString
                                                DS_CME = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("DS_CME_ENTRADA").ToString
                                            End If
                                            ' A NULL rate column gives "" from ToString, which
                                            ' makes CDbl throw and ends the whole run through the
                                            ' Catch.
                                            ReducaoTMP = CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString)
                                            ReducaoSTTMP = CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMSST").ToString)
                                            MarginemSTTMP = CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString)
                                            ICMSTemp = CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS").ToString)
                                            ICMSSubstTemp = CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString)

                                            ' PIS and COFINS are taken only when above zero. A
                                            ' zero grid rate leaves the value at 0, which is set
                                            ' before the loop and again after each insert.
                                            If Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString > 0 Then
                                                Al_PIS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_PIS").ToString
                                            End If

                                            If Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString > 0 Then
                                                Al_COFINS = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_COFINS").ToString
                                            End If
                                        End If
                                    End If

                                    ' The column list and the VALUES list must stay in the same
                                    ' order, 27 entries each. The unit price fills both
                                    ' VL_UNITARIO and VL_CUSTO_COMPRA, and the issued VL_FRETE,
                                    ' VL_OUTRAS and VL_DESCONTO_RATEADO land in VL_FRETENF,
                                    ' VL_OUTROS and VL_DESCONTO. Quotes in text are doubled (a'b
                                    ' becomes a''b) and decimal commas become points, so each
                                    ' value is a valid SQL literal.
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (" & _
                                                              "    CD_USUARIO, " & _
                                                              "            CD_USUARIOAT, " & _
                                                              "         CD_ENTRADA, " & _
                                                              "          CD_ITEM, " & _
                                                              "                        CD_CME, " & _
                                                              "         CD_MATERIAL, " & _
                                                              "                         DS_CME, " & _
                                                              "           DS_MATERIAL, " & _
                                                              "                           DS_UNIDADE, " & _
                                                              "                         NR_QUANTIDADE, " & _
                                                              "                                            VL_UNITARIO, " & _
                                                              "                                            VL_CUSTO_COMPRA, " & _
                                                              "                                        VL_TOTAL, " & _
                                                              "                                            AL_ICMS, " & _
                                                              "                            AL_PIS, " & _
                                                              "                              AL_COFINS, " & _
                                                              "                                   AL_ICMS_SUBST, " & _
                                                              "                             AL_MARGEM_SUBST, " & _
                                                              "                           PR_REDUCAO, " & _
                                                              "                           PR_REDUCAO_ST, " & _
                                                              "                           AL_IPI, " & _
                                                              "                                            VL_FRETENF, " & _
                                                              "                                          VL_SEGURO, " & _
                                                              "                                            VL_OUTROS, " & _
                                                              "                                            VL_DESCONTO, " & _
                                                              "                                                    CD_LOTE, " & _
                                                              "                                                                           CD_ALMOXARIFADO) " & _
                                                              "VALUES                                              (" & _
                                                               Variaveis.Codigo_Usuario & ", " & Variaveis.Codigo_Usuario & "," & CD_ENTRADA & ", " &
                                                                                    Tb_Doc.Fields("CD_ITEM").Value & ", " &
                                                                                                         CD_CME & ", " &
                                                                                                         Tb_Doc.Fields("CD_MATERIAL").Value & ", '" &
                                                                                                         Replace(DS_CME, "'", "''") & "', '" &
                                                                                                         Replace(Tb_Doc.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" &
                                                                                                         Replace(Tb_Doc.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " &
                                                                                                         Replace(Tb_Doc.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_UNITARIO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_UNITARIO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_TOTAL").Value, ",", ".") & ", " &
                                                                                                         Replace(ICMSTemp, ",", ".") & ", " &
                                                                                                         Replace(CDbl(Al_PIS), ",", ".") & " , " &
                                                                                                         Replace(CDbl(Al_COFINS), ",", ".") & " , " &
                                                                                                         Replace(ICMSSubstTemp, ",", ".") & ", " &
                                                                                                         Replace(MarginemSTTMP, ",", ".") & ", " &
                                                                                                         Replace(ReducaoTMP, ",", ".") & ", " &
                                                                                                         Replace(ReducaoSTTMP, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("AL_IPI").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_FRETE").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_SEGURO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_OUTRAS").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_DESCONTO_RATEADO").Value, ",", ".") & ", " &
                                                                                                         IIf(IsNumeric(Tb_Doc.Fields("CD_LOTE").Value), Tb_Doc.Fields("CD_LOTE").Value, "NULL") & ", " &
                                                                                                         IIf(Trim(Codigo_Almox) <> "", Codigo_Almox, "NULL") & ")")

                                    ' Every grid-derived value goes back to "0" after the insert,
                                    ' so an item whose grid lookup returns no row does not inherit
                                    ' the previous item's rates.
                                    ReducaoTMP = "0"
                                    ReducaoSTTMP = "0"
                                    MarginemSTTMP = "0"
                                    ICMSTemp = "0"
                                    ICMSSubstTemp = "0"
                                    Al_COFINS = "0"
                                    Al_PIS = "0"
                                Else
                                    ' The same insert without the grid, with 21 columns. AL_ICMS
                                    ' comes from the issued item, and the PIS, COFINS,
                                    ' substitution, margin and reduction columns are omitted,
                                    ' taking whatever the table supplies.
                                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (" & _
                                                              "    CD_USUARIO, " & _
                                                              "            CD_USUARIOAT, " & _
                                                              "         CD_ENTRADA, " & _
                                                              "          CD_ITEM, " & _
                                                              "                        CD_CME, " & _
                                                              "         CD_MATERIAL, " & _
                                                              "                         DS_CME, " & _
                                                              "           DS_MATERIAL, " & _
                                                              "                           DS_UNIDADE, " & _
                                                              "                         NR_QUANTIDADE, " & _
                                                              "                                            VL_UNITARIO, " & _
                                                              "                                            VL_CUSTO_COMPRA, " & _
                                                              "                                        VL_TOTAL, " & _
                                                              "                                            AL_ICMS, " & _
                                                              "                                            AL_IPI, " & _
                                                              "                                            VL_FRETENF, " & _
                                                              "                                          VL_SEGURO, " & _
                                                              "                                            VL_OUTROS, " & _
                                                              "                                            VL_DESCONTO, " & _
                                                              "                                                    CD_LOTE, " & _
                                                              "                                                                           CD_ALMOXARIFADO) " & _
                                                              "VALUES                                              (" & _
                                                               Variaveis.Codigo_Usuario & ", " & Variaveis.Codigo_Usuario & "," & CD_ENTRADA & ", " &
                                                                                    Tb_Doc.Fields("CD_ITEM").Value & ", " &
                                                                                                         CD_CME & ", " &
                                                                                                         Tb_Doc.Fields("CD_MATERIAL").Value & ", '" &
                                                                                                         Replace(DS_CME, "'", "''") & "', '" &
                                                                                                         Replace(Tb_Doc.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" &
                                                                                                         Replace(Tb_Doc.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " &
                                                                                                         Replace(Tb_Doc.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_UNITARIO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_UNITARIO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_TOTAL").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("AL_ICMS").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("AL_IPI").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_FRETE").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_SEGURO").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_OUTRAS").Value, ",", ".") & ", " &
                                                                                                         Replace(Tb_Doc.Fields("VL_DESCONTO_RATEADO").Value, ",", ".") & ", " &
                                                                                                         IIf(IsNumeric(Tb_Doc.Fields("CD_LOTE").Value), Tb_Doc.Fields("CD_LOTE").Value, "NULL") & ", " &
                                                                                                         IIf(Trim(Codigo_Almox) <> "", Codigo_Almox, "NULL") & ")")


                                End If

                                frm_Principal.st_Status.Text = "Aguarde... Calculando Impostos."
                                Application.DoEvents()

                                ' Runs right after each item's insert with the CME actually used
                                ' for that item, so the procedure sees the grid's entry CME
                                ' whenever one was found.
                                ConexaoBd.CnBanco.Execute("SP_CALCULA_IMPOSTOS_COMPRAS_NOTA_ENTRADA " & CD_ENTRADA & "," & Tb_Doc.Fields("CD_ITEM").Value & "," & CD_CME & "," & Tb_Doc.Fields("CD_MATERIAL").Value)


                                Tb_Doc.MoveNext()
                            Loop

                            frm_Principal.st_Status.Text = "Aguarde... Calculando Totais."
                            Application.DoEvents()

                            ' Totals are computed once, after every item and its taxes exist.
                            ConexaoBd.CnBanco.Execute("SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA " & CD_ENTRADA)

                        End If

                        Dim Tb As New ADODB.Recordset
                        With Tb

                            frm_Principal.st_Status.Text = "Aguarde... Verificando Gera CR Tipo Documento."
                            Application.DoEvents()

                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                            ' The document type's X_GERA_FIN_CR decides whether installments and
                            ' payables are created for the entry.
                            Sql = "SELECT X_GERA_FIN_CR FROM dbo.TBL_TIPO_DOCUMENTOS WHERE(CD_TIPODOCUMENTO = " & Codigo_Numerico_Sql(txt_TipoDoc.Text) & ")"
                            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb, Sql)
                            Sql = String.Empty

                            If .Fields("X_GERA_FIN_CR").Value = True Then

                                frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas NF Entrada."
                                Application.DoEvents()

                                ' INSERT ... SELECT copies each installment number, due date and
                                ' value of the issued note, replacing only the entry code and
                                ' users. A note with no installments inserts nothing.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS (" & _
                                                          "CD_ENTRADA, " & _
                                                          "     NR_PARCELA, " & _
                                                          "DT_VENCIMENTO, " & _
                                                          "VL_PARCELA, " & _
                                                          "    CD_USUARIO, " & _
                                                          "            CD_USUARIOAT)" & _
                                                          "SELECT                                               " & _
                                                           CD_ENTRADA & ", " & _
                                                          "NR_PARCELA, " & _
                                                          "DT_VENCIMENTO, " & _
                                                          "VL_PARCELA, " & _
                                                           Variaveis.Codigo_Usuario & ", " & _
                                                           Variaveis.Codigo_Usuario & " FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE CD_NOTA = " & lbl_Cod.Text)

                                ' If payables generation reports failure, the recordset is closed
                                ' and the transaction cancelled, so the header, items and
                                ' installments above are discarded together.
                                If Not Gera_Contas_APagar_NF_Entrada_Transferencia(CD_ENTRADA) Then
                                    .Close()
                                    Call Transacao_Cancelar(Me)
                                    Exit Sub
                                End If
                            End If

                            .Close()
                        End With : Tb = Nothing

                        ' Status 2 requires both the configuration flag (blank counts as on) and
                        ' X_Finaliza_Entrada_TRF_Usuario. Accounting here also requires
                        ' Variaveis.X_Contabilizar.
                        If Finaliza_Trf = True Then
                            If X_Finaliza_Entrada_TRF_Usuario Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status."
                                Application.DoEvents()

                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA SET CD_STATUS = 2 WHERE CD_ENTRADA = " & CD_ENTRADA)

                                If Variaveis.X_Contabilizar = True Then

                                    frm_Principal.st_Status.Text = "Aguarde... Gerando Contabilização do Lançamento."
                                    Application.DoEvents()

                                    ' The branch code goes through CLng and invariant formatting,
                                    ' so the procedure receives a plain integer literal.
                                    ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & CD_ENTRADA & ", 30," & CLng(CodigoFilial).ToString(Globalization.CultureInfo.InvariantCulture) & ", 1, 1")
                                End If
                            End If
                        End If


                        frm_Principal.st_Status.Text = "Aguarde... Rateando Custo Compras."
                        Application.DoEvents()

                        ' Cost apportionment and the four rounding procedures run whether or not
                        ' the entry was finalized, each keyed only on CD_ENTRADA. They come after
                        ' the totals and before the final-cost step that reads the items back.
                        ConexaoBd.CnBanco.Execute(String.Format("SP_RATEIO_CUSTO_COMPRAS_NOTAFISCAL_ENTRADA {0}, -1 ", CD_ENTRADA))

                        frm_Principal.st_Status.Text = "Aguarde... Calculando Arredondamento Descontos."
                        Application.DoEvents()

                        ConexaoBd.CnBanco.Execute("SP_ARREDONDA_TBL_COMPRAS_NOTAFISCAL_ENTRADA_VL_DESCONTO " & CD_ENTRADA)

                        frm_Principal.st_Status.Text = "Aguarde... Calculando Arredondamento Outras."
                        Application.DoEvents()

                        ConexaoBd.CnBanco.Execute("SP_ARREDONDA_TBL_COMPRAS_NOTAFISCAL_ENTRADA_VL_OUTRAS " & CD_ENTRADA)

                        frm_Principal.st_Status.Text = "Aguarde... Calculando Arredondamento Frete."
                        Application.DoEvents()

                        ConexaoBd.CnBanco.Execute("SP_ARREDONDA_TBL_COMPRAS_NOTAFISCAL_ENTRADA_VL_FRETE " & CD_ENTRADA)

                        frm_Principal.st_Status.Text = "Aguarde... Calculando Arredondamento Seguro."
                        Application.DoEvents()

                        ConexaoBd.CnBanco.Execute("SP_ARREDONDA_TBL_COMPRAS_NOTAFISCAL_ENTRADA_VL_SEGURO " & CD_ENTRADA)

                        Dim Tb2 As New ADODB.Recordset
                        With Tb2

                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens Custo Final."
                            Application.DoEvents()

                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                            ' Items are read back through the view because it supplies
                            ' DS_REGRA_CUSTO_FINAL and VL_UNITARIO_CONVERTIDO for each item.
                            Sql = "SELECT CD_ID, CD_ENTRADA, CD_ITEM, CD_MATERIAL, CD_CME, VL_UNITARIO, VL_UNITARIO_CONVERTIDO, DS_REGRA_CUSTO_FINAL, X_ATUALIZA_VALOR_REPOSICAO " & _
                                    "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " & _
                                    "WHERE CD_ENTRADA = " & CD_ENTRADA
                            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb2, Sql)
                            Sql = String.Empty

                            If .RecordCount > 0 Then

                                Do While Not .EOF

                                    ' Only items with a final-cost rule are passed to
                                    ' Atualiza_Custo_Final, together with the item's CD_ID and
                                    ' converted unit price.
                                    If Not IsDBNull(.Fields("DS_REGRA_CUSTO_FINAL").Value) Then

                                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Final"
                                        Application.DoEvents()

                                        Atualiza_Custo_Final(.Fields("DS_REGRA_CUSTO_FINAL").Value, CD_ENTRADA, _
                                                                                        .Fields("CD_MATERIAL").Value, _
                                                                                        .Fields("CD_ID").Value, _
                                                                                        .Fields("VL_UNITARIO_CONVERTIDO").Value, 1)

                                    End If
                                    .MoveNext()

                                Loop
                            End If
                            .Close()

                        End With : Tb2 = Nothing : Tb2 = Nothing

                        ' Stock is recalculated only for finalized entries, under the same two
                        ' flags that govern the status update.
                        If Finaliza_Trf = True AndAlso X_Finaliza_Entrada_TRF_Usuario Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque - Gerando Entrada."
                            Application.DoEvents()

                            If Tb_Doc.State = ADODB.ObjectStateEnum.adStateOpen Then Tb_Doc.Close()

                            ' Joins header and items so each row carries the company, branch,
                            ' entry date, lot and warehouse that the stock procedures need.
                            Sql = "SELECT DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA, DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ID, " & _
                                  "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_LOTE, " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ALMOXARIFADO, " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.DT_ENTRADA, " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_FILIAL, " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_EMPRESA, " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_MATERIAL " & _
                                    "FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA INNER JOIN DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS ON " & _
                                        "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA = DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ENTRADA " & _
                                    "WHERE(DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA = " & CD_ENTRADA & ")"
                            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Doc, Sql)
                            Sql = String.Empty

                            If Tb_Doc.RecordCount > 0 Then

                                Do While Not Tb_Doc.EOF
                                    ' One call per item, identified by CD_ID; the entry date is
                                    ' sent as a quoted six-character yyMMdd string.
                                    ConexaoBd.CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & Tb_Doc.Fields("CD_EMPRESA").Value & ", 1," & Tb_Doc.Fields("CD_ENTRADA").Value & ", " & Tb_Doc.Fields("CD_ID").Value & ", '" & Format(Tb_Doc.Fields("DT_ENTRADA").Value, "yyMMdd") & "', " & Tb_Doc.Fields("CD_FILIAL").Value & ", " & Tb_Doc.Fields("CD_MATERIAL").Value)

                                    ' Lot and warehouse balances are recalculated only when the
                                    ' item has a numeric lot or warehouse; NULL fails IsNumeric
                                    ' and the call is skipped.
                                    If IsNumeric(Tb_Doc.Fields("CD_LOTE").Value) Then
                                        ConexaoBd.CnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & Tb_Doc.Fields("CD_LOTE").Value & ", " & Tb_Doc.Fields("CD_MATERIAL").Value)
                                    End If

                                    If IsNumeric(Tb_Doc.Fields("CD_ALMOXARIFADO").Value) Then
                                        ConexaoBd.CnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & Tb_Doc.Fields("CD_ALMOXARIFADO").Value & ", " & Tb_Doc.Fields("CD_MATERIAL").Value)
                                    End If

                                    Tb_Doc.MoveNext()
                                Loop
                            End If
                        End If

                        ' Independent of the finalization block: when accounting is on and the
                        ' payment form's CD_TIPO_PAGAMENTO compares unequal to 0,
                        ' SP_CONTABIL_CONTABILIZAR is called here with the branch code as text.
                        If Variaveis.X_Contabilizar Then
                            If Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_TIPO_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Numerico_Sql(txt_FrPagto.Text), "", "", False) <> 0 Then
                                ConexaoBd.CnBanco.Execute("SP_CONTABIL_CONTABILIZAR " & CD_ENTRADA & ", 30," & CodigoFilial & ", 1, 1")
                            End If
                        End If

                        ' Tb_Doc may still be open on items or stock rows, depending on the
                        ' branches taken, so it is closed before the commit.
                        If Tb_Doc.State = ADODB.ObjectStateEnum.adStateOpen Then Tb_Doc.Close()

                        ' If the commit reports failure, the method returns without the success
                        ' message or the reload.
                        If Not Transacao_Finalizar(Me) Then Exit Sub

                        ' The message appears only when the entry row can still be found after the
                        ' commit.
                        If Busca_Count("TBL_COMPRAS_NOTAFISCAL_ENTRADA", "CD_ENTRADA = " & CD_ENTRADA) > 0 Then
                            MsgBox("Foi Gerado um Lançamento em Notas Fiscais de Entrada com o Código: " & CD_ENTRADA, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If

                    End With
                End If

                ' With a numeric code, the note is searched again through
                ' Variaveis.Codigo_Pesquisado and Localizar so the form shows current data.
                ' Otherwise, the document-type controls are cleared and focused.
                If Not IsNumeric(lbl_Cod.Text) Then

                    txt_TipoDoc.Text = ""
                    lbl_TipoDoc.Text = ""
                    lbl_Operacao.Text = ""
                    txt_TipoDoc.Focus()

                Else
                    Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                    Localizar()
                End If

            End If

        Catch ex As Exception
            ' Any exception from Transacao_Cancelar is swallowed, so the original error still
            ' reaches Trata_Erros even when the failure happened before a transaction was started.
            Try
                Call Transacao_Cancelar(Me)
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an unquoted integer literal for SQL, parsing the trimmed text with the invariant
    ''' culture and integer style only. " 42 " gives "42" and "-7" gives "-7", while "4.0", "abc",
    ''' "" and values outside Long give "NULL". Spliced into a filter such as CD_TIPODOCUMENTO =
    ''' NULL, the result matches no row under standard SQL comparison.
    ''' </summary>
    Private Function Codigo_Numerico_Sql(ByVal Texto As String) As String
        Dim Valor As Long
        If Long.TryParse(Trim(Texto), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, Valor) Then
            Return Valor.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

End Class
