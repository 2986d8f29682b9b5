' Writes automatic cost-split records into DBO.TBL_CUSTOS_DESDOBRADOS for one billing launch, and
' only when the company and branch have NR_REGIME_APURACAO_CUSTOS equal to 1 and the caller passes
' Comando 0. One ADODB recordset, rsCustos, is reused for three grouped queries in turn: product
' items, service items, and taxes retained on services. Each query is closed before the next one
' opens. For every qualifying group, a second recordset opened on the target table takes a new row
' through AddNew and Update. A single counter seeded from Funcoes.Busca_MaxItem supplies CD_ITEM
' across all three sections, so their order fixes the item numbers. Failures while filling a
' record are reported through Procedures.Trata_Erros and the work goes on, while other failures
' reach the outer handler and end the call.
#Region "Imports"


Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine

Imports TalneTix.Negocios.Contabilidade
Imports TalneTix
Imports TalneTix.Entities.Contabilidade

#End Region

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Rotinas do Formulário"

    ''' <summary>
    ''' Comando picks the kind of split, and only 0 has a branch. Cod_Lancamento is the launch key:
    ''' it is pasted into every query and stored in CD_LANCAMENTO. The routine also reads
    ''' Codigo_Filial, Codigo_Empresa and Codigo_Usuario, which are not declared here, and writes
    ''' progress into Variaveis.st_Status, so these must be ready before the call. It returns
    ''' nothing; its result exists only as rows in DBO.TBL_CUSTOS_DESDOBRADOS.
    ''' </summary>
    Public Sub Gera_Desdobramento_Custos_Automatico(Comando As Long, Cod_Lancamento As String)

        ' This outer Try catches whatever the inner handlers do not, such as a failed query open
        ' or a failed cast outside an inner Try. Control then jumps to the final Catch, skipping
        ' every later section and the closing status text.
        Try

            ' Cod_Lancamento is concatenated straight into every SQL text below. A value that
            ' IsNumeric rejects, including an empty string or Nothing, ends the call before any
            ' query and leaves the status label as it was.
            If Not IsNumeric(Cod_Lancamento) Then
                Exit Sub
            End If

            Variaveis.st_Status.Text = "Aguarde... Verificando se Empresa usa Desdobramento de Custos."
            ' DoEvents lets the form repaint the status label while this long routine keeps the UI
            ' thread busy; the same pairing recurs before each slow step.
            Call Application.DoEvents()

            'VERIFICA SE A EMPRESA USA DESDOBRAMENTO DE CUSTOS
            Select Case Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "NR_REGIME_APURACAO_CUSTOS", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "")
                ' Only a result equal to 1 does any work. Any other value of
                ' NR_REGIME_APURACAO_CUSTOS for this branch and company falls through to the
                ' closing status text without writing a record.
                Case 1

                    Dim rsCustos As New Recordset
                    Dim Commando As String = ""
                    ' ItemDesdobramento is shared by all three sections: product records take the
                    ' first CD_ITEM numbers, then service records, then retained-tax records.
                    Dim ItemDesdobramento As Long

                    ' Only Comando 0 has a branch; any other value writes nothing and still ends
                    ' with the closing status text.
                    Select Case Comando
                        Case 0 'DESDOBRAMENTO DE CUSTOS DE PRODUTOS (TBL_NOTAS_FATURAMENTO_ITENS)

                            '*******************************************************************
                            'GERA DESDOBRAMENTO DE CUSTOS DE PRODUTOS
                            '*******************************************************************

                            'Obtem o proximo item a gravar em desdobramento de custo
                            ItemDesdobramento = Funcoes.Busca_MaxItem("CD_ITEM", "DBO.TBL_CUSTOS_DESDOBRADOS", "CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_ORIGEM = 2")

                            Variaveis.st_Status.Text = "Aguarde... Buscando Dados para Desdobramento Automático."
                            Call Application.DoEvents()

                            'BUSCA DADOS PARA PREENCHIMENTO DA ROTINA
                            With rsCustos
                                ' rsCustos carries every source query in turn, first products,
                                ' then services, then retained taxes. Each must be closed before
                                ' the next Open, which the State checks handle.
                                .ActiveConnection = Variaveis.CnBanco
                                ' A client-side cursor makes RecordCount report the real row count
                                ' right after Open, which the RecordCount tests below rely on.
                                ' With it, ADO returns a static cursor whatever cursor type is
                                ' requested.
                                .CursorLocation = CursorLocationEnum.adUseClient
                                ' State 1 is adStateOpen; ADO raises an error when Open is called
                                ' on a recordset that is already open.
                                If .State = 1 Then .Close()
                                ' Rows are grouped by management account, sale cost centre,
                                ' emission date and the two note totals, so each group yields one
                                ' record. VL_TOTAL is summed within a group, while VL_TOTAL_NF is
                                ' built from grouped columns and so is not summed. For example,
                                ' items of 100 and 150 on the same account and centre, in a note
                                ' worth 1000, form one group with VL_TOTAL 250 and VL_TOTAL_NF
                                ' 1000. Items without a sale cost centre never reach the loop.
                                Commando = "SELECT CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, DT_EMISSAO, (VL_PRODUTOS + VL_SERVICOS) AS VL_TOTAL_NF, " & _
                                                         "SUM(VL_TOTAL) AS VL_TOTAL " & _
                                                         "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Cod_Lancamento & " AND CD_CENTRO_CUSTO_VENDA IS NOT NULL " & _
                                                         "GROUP BY CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_VENDA, DT_EMISSAO, VL_PRODUTOS, VL_SERVICOS"
                                ' Open gets no connection argument, so it runs on the
                                ' ActiveConnection set above.
                                .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                Commando = String.Empty

                                ' With no grouped rows, this section writes nothing and the code
                                ' goes straight on to services.
                                If .RecordCount > 0 Then
                                    'Prepara consulta e dados para gravação
                                    Dim rsCommandoCusto As New Recordset
                                    ' rsCommandoCusto is created once here and reopened for each
                                    ' group inside the loop.
                                    rsCommandoCusto.ActiveConnection = CnBanco
                                    rsCommandoCusto.CursorLocation = CursorLocationEnum.adUseClient
                                    ' The server time is read once before the loop, so every
                                    ' record this loop writes carries the same DT_ATUALIZACAO.
                                    Dim DataHoraAtual As String = Funcoes.Busca_DataHora_Servidor(4)

                                    ' One record is written per grouped row; the loop ends when
                                    ' rsCustos passes its last row.
                                    Do While Not .EOF
                                        Variaveis.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Produtos."
                                        Call Application.DoEvents()

                                        'INCLUÍ UM NOVO REGISTRO
                                        With rsCommandoCusto
                                            ' The Try covers both reopening and writing, so any
                                            ' failure here is reported and the loop goes on with
                                            ' the next group.
                                            Try
                                                If .State = 1 Then .Close()
                                                ' The filter CD_LANCAMENTO = 0 limits the result to
                                                ' rows of launch 0. The recordset therefore acts as
                                                ' an updatable target with the table's columns for
                                                ' AddNew, not as a read of this launch's rows.
                                                Commando = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                                                .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                                Commando = String.Empty
                                                .AddNew()
                                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                ' CD_LANCAMENTO and CD_EMPRESA tie the record to
                                                ' this launch and company, while CD_USUARIO and
                                                ' CD_USUARIOAT both get the current user.
                                                .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                ' DT_COMPETENCIA keeps only the month and year of
                                                ' the emission date, as text: two-digit month, a
                                                ' slash, then four-digit year. The day is dropped.
                                                .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                ' CD_ITEM comes from the shared counter, not from
                                                ' the source row.
                                                .Fields("CD_ITEM").Value = ItemDesdobramento
                                                ' Every record in all three sections is written with
                                                ' CD_ORIGEM 2, the same value used in the
                                                ' Busca_MaxItem filter. This keeps the counter's
                                                ' starting point in line with the records of this
                                                ' origin for this launch.
                                                .Fields("CD_ORIGEM").Value = 2 'CUSTOS DE PRODUTOS (TBL_NOTAS_FATURAMENTO_ITENS)
                                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                ' All three sections write this same form name,
                                                ' whichever form calls the routine.
                                                .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                ' VL_CUSTO is the group total itself, not a share of
                                                ' it.
                                                .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_TOTAL").Value)
                                                ' The share is VL_TOTAL over VL_TOTAL_NF times 100,
                                                ' formatted with the Standard pattern, which rounds
                                                ' to two decimals, then turned back into a number
                                                ' with CDbl. With 250 over 1000 that is 25, stored
                                                ' as 25; with 1 over 3 it is 33.333..., stored as
                                                ' 33.33.
                                                .Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(rsCustos.Fields("VL_TOTAL").Value / rsCustos.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                                ' The query already drops rows with a null sale cost
                                                ' centre, so this test only checks that the value is
                                                ' numeric. When it is not, CD_CENTRO_CUSTO keeps
                                                ' whatever AddNew gave it.
                                                If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_VENDA").Value) Then
                                                    .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_VENDA").Value 'CENTRO DE CUSTO
                                                End If
                                                ' Unlike the cost centre, a non-numeric or null
                                                ' account is written explicitly as DBNull.
                                                If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                                    .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA").Value 'CONTA GERENCIAL
                                                Else
                                                    .Fields("CD_CONTA_GERENCIAL").Value = DBNull.Value 'CONTA GERENCIAL
                                                End If
                                                .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                ' Update commits the row; an exception here or in
                                                ' any field assignment above lands in the Catch
                                                ' below.
                                                .Update()
                                                ItemDesdobramento += 1
                                            Catch ex As Exception
                                                ' CancelUpdate discards the half-filled row when the
                                                ' failure came after AddNew, so the recordset leaves
                                                ' edit mode. ADO refuses to Close a recordset that
                                                ' is still in edit mode, and the next pass begins
                                                ' with Close.
                                                If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                ' The error is reported with the launch code and
                                                ' this method's name, and the loop carries on with
                                                ' the next group.
                                                Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                            End Try

                                        End With

                                        ' The counter moves only after a successful Update, so a
                                        ' failed row leaves no gap in CD_ITEM.
                                        ' After End With this dot refers to rsCustos again, so the
                                        ' source query advances. rsCommandoCusto is simply
                                        ' reopened on the next pass.
                                        .MoveNext()
                                    Loop
                                End If

                                ' rsCustos is closed here whether or not the product query
                                ' returned rows, so it can be reopened for the services query.
                                If .State = 1 Then .Close()

                                '*******************************************************************
                                'GERA DESDOBRAMENTO DE CUSTOS DE SERVIÇOS
                                '*******************************************************************

                                'BUSCA DADOS PARA PREENCHIMENTO DA ROTINA
                                Commando = "SELECT CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO, CD_CENTRO_CUSTO_SAIDA_SUBGRUPO, " & _
                                                                "CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_SAIDA, CD_CONTA_GERENCIAL, CD_CENTRO_CUSTO, " & _
                                                                "DT_EMISSAO, (VL_PRODUTOS + VL_SERVICOS) AS VL_TOTAL_NF, SUM(VL_TOTAL) AS VL_TOTAL " & _
                                                         "FROM DBO.SEL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Cod_Lancamento & _
                                                         " GROUP BY CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO, CD_CENTRO_CUSTO_SAIDA_SUBGRUPO, " & _
                                                                  "CD_CONTA_GERENCIAL_SAIDA, CD_CENTRO_CUSTO_SAIDA, CD_CONTA_GERENCIAL, CD_CENTRO_CUSTO, " & _
                                                                  "DT_EMISSAO, VL_PRODUTOS, VL_SERVICOS"
                                ' Service rows are grouped by three pairs of account and
                                ' cost-centre columns (subgroup, outbound and plain), plus
                                ' emission date and note totals, with VL_TOTAL summed per group as
                                ' in the products query. Unlike that query, this one has no null
                                ' filter; rows lacking every cost centre are dropped inside the
                                ' loop instead.
                                .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                Commando = String.Empty

                                If .RecordCount > 0 Then
                                    ' Each row of the services result is tested in the loop below,
                                    ' and rows with all three cost-centre columns null are skipped.
                                    If .EOF Then
                                        If .State = 1 Then .Close()
                                    Else
                                        'Prepara consulta e dados para gravação
                                        Dim rsCommandoCusto As New Recordset
                                        ' A fresh rsCommandoCusto is declared here, separate from
                                        ' the products one, and reused for each service group.
                                        rsCommandoCusto.ActiveConnection = CnBanco
                                        rsCommandoCusto.CursorLocation = CursorLocationEnum.adUseClient
                                        ' Each section reads its own server time, so products,
                                        ' services and retained taxes can carry different
                                        ' DT_ATUALIZACAO values.
                                        Dim DataHoraAtual As String = Funcoes.Busca_DataHora_Servidor(4)

                                        Do While Not .EOF
                                            ' VB's And evaluates all three IsDBNull calls. A row
                                            ' is skipped only when all three cost-centre columns
                                            ' are null, so one non-null centre of any kind is
                                            ' enough for the row to be written.
                                            If IsDBNull(.Fields("CD_CENTRO_CUSTO_SAIDA").Value) And IsDBNull(.Fields("CD_CENTRO_CUSTO").Value) And IsDBNull(.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value) Then
                                                ' MoveNext must come before Continue Do; otherwise
                                                ' the loop would test the same row again forever.
                                                .MoveNext()
                                                Continue Do
                                            End If
                                            Variaveis.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Serviços."
                                            Call Application.DoEvents()

                                            'INCLUÍ UM NOVO REGISTRO
                                            With rsCommandoCusto
                                                ' Unlike the products loop, the reopening of the
                                                ' target recordset sits outside the inner Try. A
                                                ' failure here reaches the outer Catch and ends the
                                                ' call, skipping the retained-tax section.
                                                If .State = 1 Then .Close()
                                                Commando = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                                                .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                                Commando = String.Empty
                                                Try
                                                    .AddNew()
                                                    ' The fixed fields match the products section: user,
                                                    ' company, launch, CD_ORIGEM 2 and the same form
                                                    ' name.
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    ' Dates and value are taken from the current
                                                    ' services group exactly as in the products section.
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_TOTAL").Value)
                                                    ' The share is computed as in the products section:
                                                    ' group total over note total times 100, rounded to
                                                    ' two decimals by the Standard format.
                                                    .Fields("NR_PERCENTUAL").Value = CDbl(Format(CDbl(rsCustos.Fields("VL_TOTAL").Value / rsCustos.Fields("VL_TOTAL_NF").Value) * 100, "Standard"))
                                                    ' The three cost-centre assignments run in order,
                                                    ' and each later numeric value overwrites the
                                                    ' earlier one. So CD_CENTRO_CUSTO wins over
                                                    ' CD_CENTRO_CUSTO_SAIDA, which wins over the
                                                    ' subgroup column. For example, subgroup 10,
                                                    ' outbound 20 and a null CD_CENTRO_CUSTO give 20.
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_SAIDA_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_SAIDA").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_SAIDA").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    ' Accounts follow the same precedence:
                                                    ' CD_CONTA_GERENCIAL first, then the outbound
                                                    ' account, then the subgroup account. When none is
                                                    ' numeric, the field is left as AddNew set it,
                                                    ' whereas the products section writes DBNull.
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_SAIDA").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                Catch ex As Exception
                                                    ' As in the products loop, CancelUpdate drops a
                                                    ' half-filled row so the next pass can Close the
                                                    ' recordset.
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try

                                            End With

                                            ' Rows dropped by the null cost-centre test never
                                            ' reach this line, so they use no CD_ITEM number.
                                            ItemDesdobramento += 1
                                            ' This MoveNext acts on rsCustos, since the With block
                                            ' on rsCommandoCusto has ended.
                                            .MoveNext()
                                        Loop

                                    End If
                                End If

                                ' rsCustos is closed again so the retained-tax query can reuse it.
                                If .State = 1 Then .Close()

                                '*******************************************************************
                                'GERA DESDOBRAMENTO DE CUSTOS DE IMPOSTOS RETIDOS
                                '*******************************************************************

                                'BUSCA DADOS PARA PREENCHIMENTO DA ROTINA
                                Commando = "SELECT CD_CONTA_GERENCIAL_PIS_RETIDO, CD_CONTA_GERENCIAL_COFINS_RETIDO, " & _
                                                                "CD_CONTA_GERENCIAL_IRRF_RETIDO, CD_CONTA_GERENCIAL_INSS_RETIDO, " & _
                                                                "CD_CONTA_GERENCIAL_CSLL_RETIDO, CD_CONTA_GERENCIAL_ISS_RETIDO, " & _
                                                                "CD_CENTRO_CUSTO_PIS_RETIDO, CD_CENTRO_CUSTO_COFINS_RETIDO, CD_CENTRO_CUSTO_IRRF_RETIDO, " & _
                                                                "CD_CENTRO_CUSTO_INSS_RETIDO, CD_CENTRO_CUSTO_CSLL_RETIDO, CD_CENTRO_CUSTO_ISS_RETIDO, " & _
                                                                "CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO, " & _
                                                                "CD_CONTA_GERENCIAL_IRRF_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_INSS_RETIDO_SUBGRUPO, " & _
                                                                "CD_CONTA_GERENCIAL_CSLL_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_ISS_RETIDO_SUBGRUPO, " & _
                                                                "CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO, " & _
                                                                "CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO, " & _
                                                                "DT_EMISSAO, SUM(VL_ISS_RETIDO) AS VL_ISS_RETIDO, SUM(VL_INSS_RETIDO) AS VL_INSS_RETIDO, " & _
                                                                "SUM(VL_CSLL_RETIDO) AS VL_CSLL_RETIDO, SUM(VL_PIS_RETIDO) AS VL_PIS_RETIDO, SUM(VL_COFINS_RETIDO) AS VL_COFINS_RETIDO, " & _
                                                                "SUM(VL_IRRF_RETIDO) AS VL_IRRF_RETIDO " & _
                                                         "FROM DBO.SEL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & Cod_Lancamento & _
                                                         " GROUP BY CD_CONTA_GERENCIAL_PIS_RETIDO, CD_CONTA_GERENCIAL_COFINS_RETIDO, " & _
                                                                  "CD_CONTA_GERENCIAL_IRRF_RETIDO, CD_CONTA_GERENCIAL_INSS_RETIDO, " & _
                                                                  "CD_CONTA_GERENCIAL_CSLL_RETIDO, CD_CONTA_GERENCIAL_ISS_RETIDO, " & _
                                                                  "CD_CENTRO_CUSTO_PIS_RETIDO, CD_CENTRO_CUSTO_COFINS_RETIDO, CD_CENTRO_CUSTO_IRRF_RETIDO, " & _
                                                                  "CD_CENTRO_CUSTO_INSS_RETIDO, CD_CENTRO_CUSTO_CSLL_RETIDO, CD_CENTRO_CUSTO_ISS_RETIDO, " & _
                                                                  "CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO, " & _
                                                                  "CD_CONTA_GERENCIAL_IRRF_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_INSS_RETIDO_SUBGRUPO, " & _
                                                                  "CD_CONTA_GERENCIAL_CSLL_RETIDO_SUBGRUPO, CD_CONTA_GERENCIAL_ISS_RETIDO_SUBGRUPO, " & _
                                                                  "CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO, " & _
                                                                  "CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO, CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO, " & _
                                                                  "DT_EMISSAO, VL_ISS_RETIDO, " & _
                                                                  "VL_INSS_RETIDO, VL_CSLL_RETIDO, VL_PIS_RETIDO, VL_COFINS_RETIDO, VL_IRRF_RETIDO"
                                ' Every retained-tax column, including the six tax values
                                ' themselves, is in the GROUP BY, so each SUM adds only rows with
                                ' the same value. With everything else equal, two service lines
                                ' each retaining 5 of PIS form one group with VL_PIS_RETIDO 10,
                                ' while lines retaining 5 and 6 form two groups.
                                .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                Commando = String.Empty

                                ' With no rows, nothing is written; this is the last section, so
                                ' the call then ends with the closing status text.
                                If .RecordCount > 0 Then

                                    'Prepara consulta e dados para gravação
                                    Dim rsCommandoCustosImpostosRetidos As New Recordset
                                    ' This third target recordset is used only by the retained-tax
                                    ' loop.
                                    rsCommandoCustosImpostosRetidos.ActiveConnection = CnBanco
                                    rsCommandoCustosImpostosRetidos.CursorLocation = CursorLocationEnum.adUseClient
                                    Dim DataHoraAtual As String = Funcoes.Busca_DataHora_Servidor(4)

                                    ' Each grouped row can produce from zero to six records, one
                                    ' per tax. The taxes are tested in the fixed order PIS,
                                    ' COFINS, IRRF, INSS, CSLL, ISS, which is also the order of
                                    ' their CD_ITEM numbers.
                                    Do While Not .EOF

                                        Variaveis.st_Status.Text = "Aguarde... Gravando Desdobramento de Custo Automático - Serviços."
                                        Call Application.DoEvents()

                                        With rsCommandoCustosImpostosRetidos 'TBL_CUSTOS_DESDOBRADOS

                                            ' The target recordset is reopened once per source
                                            ' row, outside any Try, so all the taxes of a row are
                                            ' added to the same open recordset. A failure here
                                            ' goes to the outer Catch.
                                            If .State = 1 Then .Close()
                                            Commando = "SELECT * FROM DBO.TBL_CUSTOS_DESDOBRADOS WHERE (CD_LANCAMENTO = 0)"
                                            .Open(Commando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                            Commando = String.Empty

                                            'PIS RETIDO
                                            If CDbl(rsCustos.Fields("VL_PIS_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    ' AddNew on the recordset that already holds this
                                                    ' row's earlier tax records starts another new row;
                                                    ' each Update commits one record.
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    ' The retained amount is stored negated, so a PIS
                                                    ' sum of 15.5 becomes a VL_CUSTO of -15.5.
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_PIS_RETIDO").Value) * -1
                                                    ' A retained-tax record always carries the whole
                                                    ' amount, so its share is fixed at 100 rather than
                                                    ' computed.
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    ' The subgroup centre is written first, and the
                                                    ' tax's own centre overwrites it when numeric; with
                                                    ' subgroup 7 and own centre 9, the record gets 9.
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_PIS_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    ' Accounts use the same order, own account over
                                                    ' subgroup account. If neither is numeric, the field
                                                    ' keeps what AddNew set, since the entry test checks
                                                    ' only cost centres.
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_PIS_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_PIS_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_PIS_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    ' Update commits the PIS record before the next tax
                                                    ' block runs.
                                                    .Update()
                                                    ' Here the counter moves only after a successful
                                                    ' Update, as in the products loop and unlike the
                                                    ' services loop, so a failed tax record leaves no
                                                    ' gap in CD_ITEM.
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    ' CancelUpdate drops the half-filled PIS row, so the
                                                    ' recordset leaves edit mode before the next tax's
                                                    ' AddNew and the later Close.
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    ' A failed tax is reported, and the remaining taxes
                                                    ' of the same row are still tried.
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                            'COFINS RETIDO
                                            If CDbl(rsCustos.Fields("VL_COFINS_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_COFINS_RETIDO").Value) * -1
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_COFINS_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_COFINS_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_COFINS_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_COFINS_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                            'IRRF RETIDO
                                            If CDbl(rsCustos.Fields("VL_IRRF_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_IRRF_RETIDO").Value) * -1
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_IRRF_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_IRRF_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_IRRF_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_IRRF_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_IRRF_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                            'INSS RETIDO
                                            If CDbl(rsCustos.Fields("VL_INSS_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_INSS_RETIDO").Value) * -1
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_INSS_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_INSS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_INSS_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_INSS_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_INSS_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                            'CSLL RETIDO
                                            If CDbl(rsCustos.Fields("VL_CSLL_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_CSLL_RETIDO").Value) * -1
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_CSLL_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_CSLL_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_CSLL_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_CSLL_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_CSLL_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                            'ISS RETIDO
                                            If CDbl(rsCustos.Fields("VL_ISS_RETIDO").Value) > 0 AndAlso (IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO").Value) Or IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO").Value)) Then
                                                Try
                                                    .AddNew()
                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                    .Fields("CD_EMPRESA").Value = Codigo_Empresa
                                                    .Fields("CD_LANCAMENTO").Value = Cod_Lancamento
                                                    .Fields("DT_LANCAMENTO").Value = rsCustos.Fields("DT_EMISSAO").Value
                                                    .Fields("DT_COMPETENCIA").Value = Format(CDate(rsCustos.Fields("DT_EMISSAO").Value), "MM/yyyy")
                                                    .Fields("CD_ITEM").Value = ItemDesdobramento
                                                    .Fields("CD_ORIGEM").Value = 2
                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                    .Fields("DS_NOME_FORMULARIO").Value = "frm_Notas_Faturamento"
                                                    .Fields("VL_CUSTO").Value = CDbl(rsCustos.Fields("VL_ISS_RETIDO").Value) * -1
                                                    .Fields("NR_PERCENTUAL").Value = 100
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO_SUBGRUPO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO").Value) Then
                                                        .Fields("CD_CENTRO_CUSTO").Value = rsCustos.Fields("CD_CENTRO_CUSTO_ISS_RETIDO").Value 'CENTRO DE CUSTO
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_ISS_RETIDO_SUBGRUPO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_ISS_RETIDO_SUBGRUPO").Value 'CONTA GERENCIAL
                                                    End If
                                                    If IsNumeric(rsCustos.Fields("CD_CONTA_GERENCIAL_ISS_RETIDO").Value) Then
                                                        .Fields("CD_CONTA_GERENCIAL").Value = rsCustos.Fields("CD_CONTA_GERENCIAL_ISS_RETIDO").Value 'CONTA GERENCIAL
                                                    End If
                                                    .Fields("DT_ATUALIZACAO").Value = DataHoraAtual
                                                    .Update()
                                                    ItemDesdobramento += 1
                                                Catch ex As Exception
                                                    If .EditMode = EditModeEnum.adEditAdd Then .CancelUpdate()
                                                    Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                                                End Try
                                            End If

                                        End With

                                        ' After End With, this MoveNext again applies to rsCustos
                                        ' and moves to the next retained-tax group.
                                        .MoveNext()
                                    Loop
                                End If
                            End With

                    End Select

            End Select

            ' The status shows Pronto. only on runs that reach this line. After an exception
            ' caught below, it keeps the last progress message, and the early exit for a
            ' non-numeric launch leaves it unchanged.
            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any failure outside the inner handlers is reported with the launch code and the
            ' method name. The exception is not rethrown, so the call returns normally and records
            ' already committed stay in the table.
            Call Procedures.Trata_Erros("Lançamento: " & Cod_Lancamento & ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

#End Region

End Class
