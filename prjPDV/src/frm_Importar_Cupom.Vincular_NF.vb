' Turns the receipts ticked in the dgv_Cupom grid into one new outgoing note. It checks the form's
' code fields and each ticked receipt, writes a note header, copies every receipt item into note
' items, records which receipts the note references, and stores the summed discounts and
' additions. The writes from the header onward run inside one transaction opened with
' Transacao_Iniciar and committed with Transacao_Finalizar. Each early exit between the two calls
' Transacao_Cancelar, and so does the catch block. The document type comes from
' frm_Outras_Notas.txt_TipoDoc. After the commit, stored procedures recompute cost apportionment
' and totals, and the new note code is left in Variaveis.Codigo_Pesquisado before the form closes.
Imports prj_Pdv.Funcoes
Imports prj_Pdv.Componentes
Imports prj_Pdv.Conexoes
Imports prj_Pdv.Procedures
Imports prj_Pdv.Variaveis
Imports prj_Pdv.ConexaoBd

Partial Public Class frm_Importar_Cupom
    Inherits Form


    Public Sub Vincular_NF()
        Try

            ' Each of the four checks only flags its control; the decision comes afterwards in
            ' Verifica_ErrorProvider, so the user sees every missing code at once instead of one
            ' per attempt.
            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "O Código do Cliente é Obrigatório.")
            End If

            If Not IsNumeric(txt_Carteira.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "O Código da Carteira é Obrigatório.")
            End If

            If Not IsNumeric(txt_FrPagto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "O Código da Forma de Pagamento é Obrigatório.")
            End If

            If Not IsNumeric(txt_Vendedor.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "O Código do Vendedor é Obrigatório.")
            End If


            ' Stops while any control on the form still carries an error-provider message, and
            ' moves the focus to a flagged control through Seta_Foco_Erro.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Dim X As Long = 0
            Dim TbAux As New ADODB.Recordset
            Dim Programacao_Sql As String = String.Empty
            Dim coAchou As Boolean = False
            Dim DS_CFOP As String = String.Empty

            ' Ds_Observacoes is not declared in this method, so it keeps its value between calls;
            ' clearing it here stops text from an earlier import from being prefixed to the new
            ' note's observation.
            Ds_Observacoes = String.Empty

            ' CLng throws when the other form's document type box is not numeric, which sends
            ' control to the catch block before anything is written.
            Dim Cd_TipoDocumento As Long = CLng(frm_Outras_Notas.txt_TipoDoc.Text)

            ' DoEvents lets the status bar repaint during long synchronous work; the same pattern
            ' comes before each slow step below.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Cód. Natureza Estoque Cupom Referenciado."
            Application.DoEvents()

            ' When this code is numeric, it replaces the nature of every non-return item and also
            ' enables the tax summary offered below; its description is applied together with it.
            Dim CD_CME_CUPOM_REFERENCIADO = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CME_CUPOM_REFERENCIADO", "SEL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDocumento, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Desc. Natureza Estoque Cupom Referenciado."
            Application.DoEvents()

            Dim DS_CME_CUPOM_REFERENCIADO = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CME_CUPOM_REFERENCIADO", "SEL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDocumento, "", "", False)

            ' Verifica se Há Cupom a Ser Referenciado.
            For X = 0 To dgv_Cupom.RowCount - 1
                ' This loop only looks for at least one ticked row, so an empty selection is
                ' refused before the progress indicator starts or any query runs.
                If dgv_Cupom.Rows(X).Cells("X_GERAR").Value = True Then
                    coAchou = True
                End If
            Next

            If coAchou = False Then
                MsgBox("Nenhum Cupom foi Selecionado para Importação.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' Verifica se Algum Cupom Já Está Referenciado a Outro Documento.
            With TbAux
                ' A client-side cursor is used so RecordCount returns the real row count after
                ' each Open, which the duplicate check below depends on.
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Inicia Contador Progressbar
            Loading_Inicia()

            For X = 0 To dgv_Cupom.RowCount - 1
                If dgv_Cupom.Rows(X).Cells("X_GERAR").Value = True Then

                    With TbAux
                        ' Looks for notes with status 2 that already reference this receipt
                        ' number; the match is on the receipt number alone, without the printer or
                        ' cash register.
                        Programacao_Sql = "SELECT dbo.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS.CD_NOTA, dbo.TBL_NOTAS_EMITIDAS.CD_STATUS, " & _
                                      " dbo.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS.NR_CUPOM FROM dbo.TBL_NOTAS_EMITIDAS INNER JOIN " & _
                                      " dbo.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS ON dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = " & _
                                      " dbo.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS.CD_NOTA WHERE (dbo.TBL_NOTAS_EMITIDAS.CD_STATUS = 2) AND " & _
                                      " (dbo.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS.NR_CUPOM = " & dgv_Cupom.Rows(X).Cells("NR_CUPOM_FISCAL").Value & ")"

                        .Open(Programacao_Sql, , 2, 2)
                    End With

                    Programacao_Sql = String.Empty
                    Dim FG_REGISTROS As Long = 0

                    FG_REGISTROS = TbAux.RecordCount
                    Dim CD_NOTA_REF As String = String.Empty
                    ' The first matching note code is captured before Close because the message
                    ' below is shown after the recordset is closed; concatenating the empty string
                    ' turns a null code into text.
                    If FG_REGISTROS > 0 Then CD_NOTA_REF = TbAux.Fields("CD_NOTA").Value & ""
                    TbAux.Close()

                    ' A single duplicate aborts the whole import; no transaction exists yet, so
                    ' only the progress indicator needs stopping.
                    If FG_REGISTROS > 0 Then
                        Loading_Fim()
                        MsgBox("O Cupom Número " & dgv_Cupom.Rows(X).Cells("NR_CUPOM_FISCAL").Value & " Já Está Referenciado a Outra Nota Fiscal." & vbCrLf &
                               "Código do Lançamento da Nota : " & CD_NOTA_REF, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If

                    ' Example: receipt 123 on printer 4 with series AB adds " 123 ECF: 4 - AB, ",
                    ' while a receipt with no printer adds only " 123" with no trailing comma.
                    If IsDBNull(dgv_Cupom.Rows(X).Cells("CD_IMPRESSORA").Value) = False Then
                        Ds_Observacoes = Ds_Observacoes & " " & dgv_Cupom.Rows(X).Cells("NR_CUPOM_FISCAL").Value & " ECF: " & dgv_Cupom.Rows(X).Cells("CD_IMPRESSORA").Value & " - " & dgv_Cupom.Rows(X).Cells("NR_SERIE").Value & ", "
                    Else
                        Ds_Observacoes = Ds_Observacoes & " " & dgv_Cupom.Rows(X).Cells("NR_CUPOM_FISCAL").Value
                    End If

                    ' Sql Para Pesquisar Impostos
                    If IsNumeric(CD_CME_CUPOM_REFERENCIADO) Then
                        ' Builds an OR filter over the ticked receipts. For CD_PDV 5 and 9 it
                        ' becomes "(CD_PDV = 5 OR " and then "(CD_PDV = 5 OR CD_PDV = 9 OR ", and
                        ' the dangling " OR " is cut later. It stays empty, and the tax question
                        ' is skipped, when the referenced-coupon nature code is not numeric.
                        If Trim(DS_CFOP) = "" Then
                            DS_CFOP = "(CD_PDV = " & dgv_Cupom.Rows(X).Cells("CD_PDV").Value & " OR "
                        Else
                            DS_CFOP = DS_CFOP & "CD_PDV = " & dgv_Cupom.Rows(X).Cells("CD_PDV").Value & " OR "
                        End If
                    End If

                End If
            Next

            ' Trimming first makes the trailing ", " end in a bare comma, so only that last
            ' separator is removed: " 123 ECF: 4 - AB, " becomes "123 ECF: 4 - AB".
            Ds_Observacoes = Trim(Ds_Observacoes)
            If Ds_Observacoes.EndsWith(",") Then
                Ds_Observacoes = Mid(Ds_Observacoes, 1, Len(Ds_Observacoes) - 1)
            End If

            ' Declining here leaves the database untouched because the transaction has not been
            ' opened yet.
            If MsgBox("Confirmar Importar Cupons?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
                Loading_Fim()
                Exit Sub
            End If

            If Trim(DS_CFOP) <> "" Then
                If MsgBox("Exibir Impostos nas Observações?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                    ' Drops the last four characters, the trailing " OR ", and closes the
                    ' parenthesis, so "(CD_PDV = 5 OR CD_PDV = 9 OR " becomes "(CD_PDV = 5 OR
                    ' CD_PDV = 9)".
                    DS_CFOP = Mid(DS_CFOP, 1, Len(DS_CFOP) - 4) & ")"

                    Dim TbTotal As New ADODB.Recordset
                    With TbTotal
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    Programacao_Sql = "SELECT " & _
                                      "SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, " & _
                                      "SUM(VL_ICMS) AS VL_ICMS, " & _
                                      "SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, " & _
                                      "SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST " & _
                                      "FROM DBO.TBL_PDV WHERE " & DS_CFOP
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbTotal, Programacao_Sql)

                    Programacao_Sql = String.Empty

                    ' The four ICMS sums across all ticked receipts are appended as text after the
                    ' receipt list.
                    If TbTotal.RecordCount > 0 Then
                        Ds_Observacoes = Ds_Observacoes & " Base ICMS: " & TbTotal.Fields("VL_BASE_ICMS").Value & " Vl. ICMS: " & TbTotal.Fields("VL_ICMS").Value & " Base ICMS ST: " & TbTotal.Fields("VL_BASE_ICMS_SUBST").Value & " Vl. ICMS ST: " & TbTotal.Fields("VL_ICMS_SUBST").Value
                    End If

                    ' Destruir Objetos
                    TbTotal.Close()
                    TbTotal = Nothing
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho."
            Application.DoEvents()

            ' Everything before this point only reads; from here on, the header, items, references
            ' and value updates belong to one transaction.
            If Transacao_Iniciar(Me) = False Then
                Exit Sub
            End If

            ' Gerar Cabeçalho da Nota Fiscal
            With TbCabNF_Fat
                ' The filter on code 0 opens an empty recordset with the table's columns, which
                ' gives AddNew a row to fill without loading existing notes.
                If .State = 1 Then .Close()
                ' Parte SQL
                Programacao_Sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = 0)"
                .Open(Programacao_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                Programacao_Sql = String.Empty
                ' Incluinndo Novo Registro na Tabela
                .AddNew()

                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_TIPODOCUMENTO").Value = frm_Outras_Notas.txt_TipoDoc.Text
                ' The note window's series, whose model the referenced receipts take below.
                If IsNumeric(frm_Outras_Notas.txt_SerieNF.Text) Then .Fields("CD_SERIE_NF").Value = frm_Outras_Notas.txt_SerieNF.Text
                .Fields("CD_FILIAL").Value = Codigo_Filial
                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_ENTIDADE").Value = txt_Entidade.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Fields("CD_STATUS").Value = 1
                .Fields("CD_FRETE").Value = 1
                ' The emission, posting, registration and update dates all take the server's date
                ' and time through Busca_DataHora_Servidor, not the workstation clock.
                .Fields("DT_EMISSAO").Value = Busca_DataHora_Servidor(1)
                .Fields("DT_LANCAMENTO").Value = Busca_DataHora_Servidor(1)
                .Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(1)
                .Fields("CD_FRETE").Value = 1
                ' The receipt list built earlier, possibly followed by the tax sums, is stored
                ' here after a fixed prefix.
                .Fields("DS_OBS").Value = "NF. Ref. Cupons Fiscais Nr.: " & Ds_Observacoes
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(1)

                ' After Update, Busca_Identity on the notes table supplies the new note's code,
                ' which every later insert and update uses as CD_NOTA.
                .Update()
            End With

            ' Localizando o Último Código Cadastrado
            Dim CodigoImportacao As Long = Busca_Identity("TBL_NOTAS_EMITIDAS")

            Dim TbImporta As New ADODB.Recordset
            Dim TbNatureza_PDV As New ADODB.Recordset
            ' FG_CME is the item number written to CD_ITEM. It starts at 1 and is never reset per
            ' receipt, so items from all receipts are numbered consecutively within one note; for
            ' example, receipts with 3 and 2 items give items 1 to 5.
            Dim FG_CME As Long = 1
            Dim CD_CME As Long = 0
            Dim DS_CME As String = ""
            ' The totals are kept as strings; each addition below turns the sum into a number and
            ' stores it back as text, which CDbl reads again before the updates.
            Dim vl_desconto As String = "0"
            Dim vl_acrescimo As String = "0"

            frm_Principal.st_Status.Text = "Aguarde... Buscando Modelo Sintegra."
            Application.DoEvents()

            ' Reads the series just stored on the new header, then that series's Sintegra code;
            ' when the lookups yield nothing numeric, the model defaults to 1, and it is written
            ' into every receipt reference row.
            Dim CD_MODELO As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SINTEGRA", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & Val(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SERIE_NF", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & CodigoImportacao, "", "", False)), "", "", False)

            If Not IsNumeric(CD_MODELO) Then
                CD_MODELO = 1
            End If

            ' Cabeçalho Cupom
            With TbImporta
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Itens Cupom
            With TbNatureza_PDV
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Gerar Itens da Nota Fiscal
            For X = 0 To dgv_Cupom.RowCount - 1

                ' Each ticked receipt is handled fully, its items and then its reference row,
                ' before the next one; a receipt without items cancels the whole transaction,
                ' including receipts already copied.
                If dgv_Cupom.Rows(X).Cells("X_GERAR").Value = True Then

                    With TbImporta
                        ' Each row from SRE_GERA_CUPOM_REFERENCIADOS_ITENS is one receipt item and
                        ' also carries the receipt number, printer, register and date used for the
                        ' reference row.
                        Programacao_Sql = "SELECT * FROM DBO.SRE_GERA_CUPOM_REFERENCIADOS_ITENS WHERE CD_PDV = " & dgv_Cupom.Rows(X).Cells("CD_PDV").Value
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbImporta, Programacao_Sql)

                        Programacao_Sql = String.Empty
                    End With

                    If TbImporta.RecordCount > 0 Then

                        TbImporta.MoveFirst()

                        frm_Principal.st_Status.Text = "Aguarde... Gerando Itens. Cupom Nr.: " & TbImporta.Fields("NR_CUPOM_FISCAL").Value
                        Application.DoEvents()

                        ' Reset for each receipt and then filled from the document type, together
                        ' with its nature; CD_CME and DS_CME keep the type's values unless an item
                        ' or the referenced-coupon code replaces them.
                        Dim CD_TIPO_DEVOLUCAO As Long = 0

                        ' Pesquisar CME Pelo Tipo de Documento
                        Dim TbTipoDocumento As New ADODB.Recordset
                        With TbTipoDocumento
                            .ActiveConnection = CnBanco
                            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        End With

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza do Estoque."
                        Application.DoEvents()

                        Programacao_Sql = "SELECT CD_TIPO_DEVOLUCAO, CD_CME, DS_CME FROM DBO.SEL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & Cd_TipoDocumento & ")"
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbTipoDocumento, Programacao_Sql)

                        Programacao_Sql = String.Empty

                        If TbTipoDocumento.RecordCount > 0 Then

                            ' The IsNumeric and IsDBNull guards keep a null column from
                            ' overwriting the current values.
                            If IsNumeric(TbTipoDocumento.Fields("CD_CME").Value) Then
                                CD_CME = TbTipoDocumento.Fields("CD_CME").Value
                            End If

                            If Not IsDBNull(TbTipoDocumento.Fields("DS_CME").Value) Then
                                DS_CME = TbTipoDocumento.Fields("DS_CME").Value
                            End If

                            ' Tipo da Devolução
                            If IsNumeric(TbTipoDocumento.Fields("CD_TIPO_DEVOLUCAO").Value) Then
                                CD_TIPO_DEVOLUCAO = TbTipoDocumento.Fields("CD_TIPO_DEVOLUCAO").Value
                            End If
                        End If

                        TbTipoDocumento.Close()
                        TbTipoDocumento = Nothing

                        While TbImporta.EOF = False

                            ' Verificando se é Devolução de Cupons
                            If CD_TIPO_DEVOLUCAO = 7 Then

                                ' On the return path, the nature must come from the document type,
                                ' so a zero there aborts; item natures are not read on this path.
                                If CD_CME = 0 Then
                                    If TbImporta.State = 1 Then TbImporta.Close()
                                    Loading_Fim()
                                    Transacao_Cancelar(Me)
                                    MsgBox("Natureza do Estoque não Configurado no Tipo de Documento!Verifique as Configurações [Menu / Faturamento / Cadastros / Tipo de Documento].", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                    Exit Sub
                                End If

                                ' Preciso Verificar a Qtde. de Cupons para Devolução.
                                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Quantidade Cupons a Devolver."
                                Application.DoEvents()

                                ' Pesquisando se a Qtde. de Cupons a Devolver é somente um. Devoluções só poderão ter um cupom por vez.
                                If Busca_Count("TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS", "X_GERAR = 1 AND CD_USUARIO = " & Codigo_Usuario) > 1 Then
                                    ' The one-receipt limit is counted in
                                    ' TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS for the current
                                    ' user, not in the grid, and the check repeats for every item
                                    ' of the receipt.
                                    If TbImporta.State = 1 Then TbImporta.Close()
                                    Loading_Fim()
                                    Transacao_Cancelar(Me)
                                    MsgBox("Não é Possível Gerar Devolução de Vários Cupons para a uma Nota Fiscal!" & vbCrLf &
                                           "Importação não pode ser Realizada.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                    frm_Principal.st_Status.Text = "Pronto."
                                    Exit Sub
                                End If

                            Else

                                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza do Estoque."
                                Application.DoEvents()

                                Programacao_Sql = "SELECT CD_CME, DS_CME FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & TbImporta.Fields("CD_PDV").Value & " AND CD_ITEM = " & TbImporta.Fields("CD_ITEM").Value
                                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbNatureza_PDV, Programacao_Sql)

                                Programacao_Sql = String.Empty

                                ' Verifica se encontrou CME no PDV
                                If TbNatureza_PDV.RecordCount > 0 Then

                                    ' A numeric nature on the item's row takes precedence over the
                                    ' document type's, and a non-numeric one aborts; when the item
                                    ' has no row, the previous value stays, which may be the
                                    ' previous item's.
                                    If IsNumeric(TbNatureza_PDV.Fields("CD_CME").Value) Then
                                        CD_CME = TbNatureza_PDV.Fields("CD_CME").Value
                                        DS_CME = TbNatureza_PDV.Fields("DS_CME").Value
                                    Else
                                        Loading_Fim()
                                        Transacao_Cancelar(Me)
                                        MsgBox("Natureza do Estoque não Configurado! Verifique as Configurações.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                        TbNatureza_PDV.Close()
                                        TbNatureza_PDV = Nothing
                                        If TbImporta.State = 1 Then TbImporta.Close()
                                        Exit Sub
                                    End If

                                End If

                                TbNatureza_PDV.Close()

                                ' Applied after the item lookup, so a numeric referenced-coupon
                                ' code from the document type overrides every item's own nature on
                                ' the non-return path.
                                If IsNumeric(CD_CME_CUPOM_REFERENCIADO) Then
                                    CD_CME = CD_CME_CUPOM_REFERENCIADO
                                    DS_CME = DS_CME_CUPOM_REFERENCIADO
                                End If
                            End If

                            ' Verificar CFOP ECF
                            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_ECF", "TBL_CME", "CD_CME = " & CD_CME, "", "", False) = String.Empty Then
                                ' The item's nature, whichever path chose it, needs a CFOP ECF in
                                ' TBL_CME; an empty value rolls back the whole import.
                                If TbImporta.State = 1 Then TbImporta.Close()
                                Loading_Fim()
                                Transacao_Cancelar(Me)
                                MsgBox("CFOP ECF da Natureza não está Configurado! Verifique as Configurações.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Exit Sub
                            End If

                            ' Numeric fields are inserted unquoted with commas swapped for dots,
                            ' so a value shown as 12,50 is written as 12.50. Apostrophes are
                            ' dropped from the material description and doubled in the unit and
                            ' nature texts, so each quoted literal stays closed.
                            Programacao_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                              "(" & _
                                              "    CD_NOTA, " & _
                                              "    CD_ITEM, " & _
                                              "    CD_MATERIAL, " & _
                                              "    CD_CME, " & _
                                              "    CD_VENDEDOR, " & _
                                              "    CD_USUARIO, " & _
                                              "    CD_USUARIOAT, " & _
                                              "    NR_CUPOM_REF, " & _
                                              "    DS_MATERIAL, " & _
                                              "    DS_UNIDADE, " & _
                                              "    DS_CME, " & _
                                              "    AL_ICMS, " & _
                                              "    VL_DESCONTO_ITEM, " & _
                                              "    PR_DESCONTO, " & _
                                              "    NR_QUANTIDADE, " & _
                                              "    VL_UNITARIO, " & _
                                              "    VL_TOTAL" & _
                                              ")" & _
                                              "VALUES " & _
                                              "" & _
                                              "(" & CodigoImportacao & ", " & FG_CME & ", " & TbImporta.Fields("CD_MATERIAL").Value & ", " & _
                                              "" & CD_CME & ", " & _
                                              "" & CLng(txt_Vendedor.Text) & ", " & _
                                              "" & Codigo_Usuario & ", " & _
                                              "" & Codigo_Usuario & ", " & _
                                              "" & TbImporta.Fields("NR_CUPOM_FISCAL").Value & ", '" & _
                                              "" & Replace(TbImporta.Fields("DS_MATERIAL").Value, "'", "") & "', '" & _
                                              "" & Replace(TbImporta.Fields("DS_UNIDADE").Value & "", "'", "''") & "', '" & _
                                              "" & Replace(DS_CME, "'", "''") & "', " & _
                                              "" & Replace(TbImporta.Fields("AL_ICMS").Value, ",", ".") & ", " & _
                                              "" & Replace(TbImporta.Fields("VL_DESCONTO_ITEM").Value, ",", ".") & ", " & _
                                              "" & Replace(TbImporta.Fields("PR_DESCONTO").Value, ",", ".") & ", " & _
                                              "" & Replace(TbImporta.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " & _
                                              "" & Replace(TbImporta.Fields("VL_UNITARIO").Value, ",", ".") & ", " & _
                                              "" & Replace(TbImporta.Fields("VL_TOTAL").Value, ",", ".") & ")"

                            Dim Ds_Resultado_Item As Object = Reflection.Missing.Value
                            CnBanco.Execute(Programacao_Sql, Ds_Resultado_Item)

                            ' MD5 CAPA E ITENS
                            GravarMD5(String.Format("CD_NOTA = {0} AND CD_ITEM = {1}", CodigoImportacao, FG_CME), "TBL_NOTAS_EMITIDAS_ITENS", "")

                            ' The counter advances only after the item and its MD5 are written, so
                            ' CD_ITEM values have no gaps.
                            FG_CME = FG_CME + 1
                            TbImporta.MoveNext()

                        End While

                        ' Gerar Cupons Referenciados da Nota Fiscal
                        TbImporta.MoveFirst()

                        ' The cursor goes back to the first row because the reference row takes
                        ' the receipt data from there; one reference row is written per receipt,
                        ' not per item.
                        frm_Principal.st_Status.Text = "Aguarde... Referenciando Cupom Nr.: " & TbImporta.Fields("NR_CUPOM_FISCAL").Value
                        Application.DoEvents()

                        ' The receipt date is inserted unquoted as six digits, two each for the
                        ' year, month and day, and the model comes from the series lookup made
                        ' once for the whole note.
                        Programacao_Sql = "INSERT INTO DBO.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS " & _
                                          "(" & _
                                          "    CD_NOTA, " & _
                                          "    CD_PDV, " & _
                                          "    CD_USUARIO, " & _
                                          "    CD_USUARIOAT, " & _
                                          "    CD_MODELO, " & _
                                          "    CD_IMPRESSORA, " & _
                                          "    NR_CAIXA, " & _
                                          "    NR_CUPOM, " & _
                                          "    DT_EMISSAO_CUPOM" & _
                                          ")" & _
                                          "VALUES" & _
                                          "(" & CodigoImportacao & ", " & _
                                          "" & TbImporta.Fields("CD_PDV").Value & ", " & _
                                          "" & Codigo_Usuario & ", " & _
                                          "" & Codigo_Usuario & ", " & _
                                          "" & CD_MODELO & ", " & _
                                          "" & TbImporta.Fields("CD_IMPRESSORA").Value & ", " & _
                                          "" & TbImporta.Fields("NR_CAIXA").Value & ", " & _
                                          "" & TbImporta.Fields("NR_CUPOM_FISCAL").Value & ", " & _
                                          "" & Format(TbImporta.Fields("DT_CUPOM_FISCAL").Value, "yyMMdd") & ") "

                        Dim Ds_Resultado As Object = Reflection.Missing.Value
                        CnBanco.Execute(Programacao_Sql, Ds_Resultado)

                    Else
                        ' Cancelling here undoes the header and any earlier receipts' items, and
                        ' each open recordset is closed before leaving.
                        Transacao_Cancelar(Me)
                        MsgBox("Cupom Fiscal não Possui Itens!" & vbCrLf &
                               "Cupom Nr.: " & dgv_Cupom.Rows(X).Cells("NR_CUPOM_FISCAL").Value, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                        If TbImporta.State = 1 Then TbImporta.Close()
                        TbImporta = Nothing

                        If TbNatureza_PDV.State = 1 Then TbNatureza_PDV.Close()
                        TbNatureza_PDV = Nothing

                        If TbAux.State = 1 Then TbAux.Close()
                        TbAux = Nothing

                        Loading_Fim()

                        Exit Sub
                    End If

                    TbImporta.Close()

                    ' Only ticked receipts reach this sum, so the note's discount and additions
                    ' are the totals of the grid values for those receipts.
                    vl_desconto = vl_desconto + CDbl(dgv_Cupom.Rows(X).Cells("VL_DESCONTO").Value)
                    vl_acrescimo = vl_acrescimo + CDbl(dgv_Cupom.Rows(X).Cells("VL_ACRESCIMO").Value)

                End If
            Next

            ' These guards replace a non-numeric sum with 0 before the CDbl calls below.
            If Not IsNumeric(vl_desconto) Then
                vl_desconto = 0
            End If

            If Not IsNumeric(vl_acrescimo) Then
                vl_acrescimo = 0
            End If

            ' Desconto
            If CDbl(vl_desconto) > 0 Then

                ' The discount and other-values fields are set only when the totals are positive;
                ' a zero total leaves the header as it was inserted.
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Descontos."
                Application.DoEvents()

                Programacao_Sql = "UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = " & Replace(CDbl(vl_desconto), ",", ".") & " WHERE CD_NOTA = " & CodigoImportacao
                Dim Ds_Resultado As Object = Reflection.Missing.Value
                CnBanco.Execute(Programacao_Sql, Ds_Resultado)
            End If

            ' Acrescimo
            If CDbl(vl_acrescimo) > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Outros Valores."
                Application.DoEvents()

                Programacao_Sql = "UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_OUTRAS = " & Replace(CDbl(vl_acrescimo), ",", ".") & " WHERE CD_NOTA = " & CodigoImportacao
                Dim Ds_Resultado As Object = Reflection.Missing.Value
                CnBanco.Execute(Programacao_Sql, Ds_Resultado)
            End If

            ' Finalizando Contador ProcessBar
            Loading_Fim()

            ' The commit must succeed before the stored procedures run; they then run outside the
            ' transaction, on the committed note.
            If Transacao_Finalizar(Me) = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            Application.DoEvents()

            ' Cost apportionment runs first and then the note totals, both keyed on the new note's
            ' code.
            Programacao_Sql = "EXEC SP_RATEIO_CUSTO_NOTAS_EMITIDAS " & CodigoImportacao
            Dim Ds_Resultado_02 As Object = Reflection.Missing.Value
            CnBanco.Execute(Programacao_Sql, Ds_Resultado_02)

            Programacao_Sql = "EXEC SP_TOTAL_NOTAS_EMITIDAS " & CodigoImportacao
            Dim Ds_Resultado_05 As Object = Reflection.Missing.Value
            CnBanco.Execute(Programacao_Sql, Ds_Resultado_05)

            ' MD5 CAPA
            GravarMD5(String.Format("CD_NOTA = {0}", CodigoImportacao), "TBL_NOTAS_EMITIDAS", "")

            ' Encerrar
            MsgBox("IMPORTAÇÃO GERADA COM SUCESSO!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)

            ' Destruir Objetos
            TbImporta = Nothing
            TbNatureza_PDV = Nothing
            TbAux = Nothing

            ' Fechar Formulário
            Variaveis.Codigo_Pesquisado = CodigoImportacao
            ' The new note's code is stored in Codigo_Pesquisado before closing, so other code can
            ' read it after the form is gone.
            Me.Close()

        Catch ex As Exception
            ' The cancel is wrapped in its own Try so that an error while cancelling does not
            ' prevent Trata_Erros from reporting the original error.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


End Class
