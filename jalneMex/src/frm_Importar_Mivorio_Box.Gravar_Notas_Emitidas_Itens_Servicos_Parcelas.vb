' Upserts three imported lists (note items, note services and note installments) into the database
' one record at a time, through the form-level ADODB recordset TbGravar_Dados and the connection
' Variaveis.CnBanco. For each record the code asks Montar_SQL_Gravar for a query filtered on the
' record's key and opens it with a client cursor and pessimistic locking. It adds a row when
' nothing matched, stamps the audit columns, copies the non-blank values and calls Update.
' NR_OPERACAO "1" sends a record to the TBL_NOTAS_FATURAMENTO_* tables keyed by CD_LANCAMENTO, and
' other values send it to TBL_NOTAS_EMITIDAS_* keyed by CD_NOTA, except that services are written
' only for "1". Errors go to Trata_Erros and are not rethrown, so a failure stops the rest of that
' list without stopping the caller.
Imports System.Data.SqlClient
Imports ADODB
Imports nMivorio.Tools

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region " Declarações Globais "

#End Region


#Region " Funções e Procedimentos "

#Region " Gravar Notas "

#Region " Nota Emitida Itens QE "

    ''' <summary>
    ''' Inserts or updates one item row per entry of Lista_Notas_Emitidas_Items, matched on launch
    ''' or note code plus item code. Columns whose source text is blank are left as they are on
    ''' existing rows.
    ''' </summary>
    Private Sub Gravar_Notas_Emitidas_Itens()

        Try

            ' A fresh recordset is created on each call, but the field is shared with the services
            ' and installments methods, so these methods must run one after another and never
            ' overlap.
            TbGravar_Dados = New ADODB.RecordsetClass

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas Itens."
            ' DoEvents lets the status label repaint before the loop. While the loop runs, the
            ' form also processes other queued UI events.
            Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                ' A client cursor makes RecordCount an actual row count, and the <= 0 test below
                ' relies on it to decide between insert and update.
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each Registro In Lista_Notas_Emitidas_Itens

                    ' One recordset object is reused for every record, and ADO raises an error
                    ' when Open is called on a recordset that is already open, so the previous
                    ' record's result is closed first.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If

                    ' The comparison is an exact string match. "1" picks
                    ' TBL_NOTAS_FATURAMENTO_ITENS and CD_LANCAMENTO, while "2", "" or " 1" pick
                    ' TBL_NOTAS_EMITIDAS_ITENS and CD_NOTA.
                    If Registro.NR_OPERACAO = "1" Then
                        ' Keys pass through Valor_Chave_Numerica, so CD_LANCAMENTO " 0012 " and
                        ' CD_ITEM "3" become "CD_LANCAMENTO = 12 AND CD_ITEM = 3". A non-numeric
                        ' key throws here, before any row is touched.
                        SQL = Montar_SQL_Gravar("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Valor_Chave_Numerica(Registro.CD_LANCAMENTO) & " AND CD_ITEM = " & Valor_Chave_Numerica(Registro.CD_ITEM), False)
                    Else
                        SQL = Montar_SQL_Gravar("TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA = " & Valor_Chave_Numerica(Registro.CD_LANCAMENTO) & " AND CD_ITEM = " & Valor_Chave_Numerica(Registro.CD_ITEM), False)
                    End If


                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    SQL = String.Empty

                    ' When no row matched, a new one is added and DT_CADASTRO is set only then, so
                    ' existing rows keep their creation date. When several rows matched, only the
                    ' first (the current record after Open) is written.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If


                    ' Every import write sets both user codes to 0 and DT_ATUALIZACAO to the
                    ' server date, on updated rows as well as new ones.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor

                    If Registro.NR_OPERACAO = "1" Then
                        ' The key column is written from the raw record text rather than the
                        ' normalised key, which fills it on new rows and rewrites it on matched
                        ' ones.
                        .Fields("CD_LANCAMENTO").Value = Registro.CD_LANCAMENTO
                    Else
                        .Fields("CD_NOTA").Value = Registro.CD_LANCAMENTO
                    End If

                    ' The VB Trim returns "" for Nothing, so both missing and all-space values
                    ' count as blank and leave the column untouched.
                    If Trim(Registro.CD_ITEM) <> "" Then
                        .Fields("CD_ITEM").Value = Registro.CD_ITEM
                    End If

                    If Trim(Registro.CD_MATERIAL) <> "" Then
                        .Fields("CD_MATERIAL").Value = Registro.CD_MATERIAL
                    End If

                    If Trim(Registro.CD_NATUREZA) <> "" Then
                        ' The natura code is stored in the CD_CME column, and its description goes
                        ' to DS_CME further down.
                        .Fields("CD_CME").Value = Registro.CD_NATUREZA
                    End If

                    If Trim(Registro.CD_VENDEDOR) <> "" Then
                        .Fields("CD_VENDEDOR").Value = Registro.CD_VENDEDOR
                    End If

                    If Trim(Registro.DS_MATERIAL) <> "" Then
                        .Fields("DS_MATERIAL").Value = Registro.DS_MATERIAL
                    End If

                    ' Unlike its neighbours, DS_UNIDADE is assigned without a blank check, so an
                    ' empty unit overwrites the stored one.
                    .Fields("DS_UNIDADE").Value = Registro.DS_UNIDADE

                    If Trim(Registro.DS_NATUREZA) <> "" Then
                        .Fields("DS_CME").Value = Registro.DS_NATUREZA
                    End If

                    If Trim(Registro.DS_OBS) <> "" Then
                        .Fields("DS_INFO_ADICIONAL_NFE").Value = Registro.DS_OBS
                    End If

                    If Trim(Registro.NR_QUANTIDADE) <> "" Then
                        ' CDbl parses with the current culture, so "1,5" reads as 1.5 under a
                        ' comma-decimal locale. Text that is not a number throws, ending the loop
                        ' for the remaining items.
                        .Fields("NR_QUANTIDADE").Value = CDbl(Registro.NR_QUANTIDADE)
                    End If

                    If Trim(Registro.VL_UNITARIO) <> "" Then
                        .Fields("VL_UNITARIO").Value = CDbl(Registro.VL_UNITARIO)
                    End If

                    If Trim(Registro.VL_TOTAL) <> "" Then
                        .Fields("VL_TOTAL").Value = CDbl(Registro.VL_TOTAL)
                    End If

                    If Trim(Registro.AL_ICMS) <> "" Then
                        .Fields("AL_ICMS").Value = CDbl(Registro.AL_ICMS)
                    End If
                    If Trim(Registro.AL_ICMS_SUBST) <> "" Then

                        .Fields("AL_ICMS_SUBST").Value = CDbl(Registro.AL_ICMS_SUBST)
                    End If

                    If Trim(Registro.AL_MARGEM_SUBST) <> "" Then
                        .Fields("AL_MARGEM_SUBST").Value = CDbl(Registro.AL_MARGEM_SUBST)
                    End If
                    If Trim(Registro.AL_IPI) <> "" Then
                        .Fields("AL_IPI").Value = CDbl(Registro.AL_IPI)
                    End If
                    If Trim(Registro.AL_PIS) <> "" Then
                        .Fields("AL_PIS").Value = CDbl(Registro.AL_PIS)
                    End If
                    If Trim(Registro.AL_COFINS) <> "" Then
                        .Fields("AL_COFINS").Value = CDbl(Registro.AL_COFINS)
                    End If
                    If Trim(Registro.PR_REDUCAO) <> "" Then
                        .Fields("PR_REDUCAO").Value = CDbl(Registro.PR_REDUCAO)
                    End If
                    If Trim(Registro.PR_COMISSAO) <> "" Then
                        .Fields("PR_COMISSAO").Value = CDbl(Registro.PR_COMISSAO)
                    End If
                    If Trim(Registro.PR_REDUCAO_ST) <> "" Then
                        .Fields("PR_REDUCAO_ST").Value = CDbl(Registro.PR_REDUCAO_ST)
                    End If

                    ' Each Update commits its record at once, with no enclosing transaction, so
                    ' records written before a later failure remain saved.
                    .Update()
                Next
                ' When the list is empty the recordset was never opened, so this close is skipped.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' The error is reported first and the recordset is cleaned up afterwards. The
            ' exception is swallowed, so the caller carries on with the next step.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then
                ' CancelUpdate discards a half-filled new or edited row, because ADO refuses to
                ' Close while an edit is pending.
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then
                    TbGravar_Dados.CancelUpdate()
                End If
                TbGravar_Dados.Close()
            End If
        End Try


    End Sub

#End Region

#Region " Notas Emitidas Servicos QE "

    ''' <summary>
    ''' Writes service rows for entries of Lista_Notas_Emitidas_Servicos whose NR_OPERACAO is "1",
    ''' matched on CD_LANCAMENTO plus CD_ITEM in TBL_NOTAS_FATURAMENTO_SERVICOS. Other entries are
    ''' skipped without opening anything.
    ''' </summary>
    Private Sub Gravar_Notas_Emitidas_Servicos()

        Try

            TbGravar_Dados = New ADODB.RecordsetClass

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas Serviços."
            Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient


                For Each Registro In Lista_Notas_Emitidas_Servicos

                    ' The previous result is closed inside this branch, so a skipped record leaves
                    ' the last opened recordset open until the next "1" record or the final close.
                    If Registro.NR_OPERACAO = "1" Then

                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If

                        ' As with items, CD_LANCAMENTO and CD_ITEM are normalised by
                        ' Valor_Chave_Numerica before being placed in the filter.
                        SQL = Montar_SQL_Gravar("TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Valor_Chave_Numerica(Registro.CD_LANCAMENTO) & " AND CD_ITEM = " & Valor_Chave_Numerica(Registro.CD_ITEM), False)

                        .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                        SQL = String.Empty

                        ' The upsert rule matches the items method: an empty result gets a new row
                        ' with DT_CADASTRO, and otherwise the first matched row is updated.
                        If .RecordCount <= 0 Then
                            .AddNew()
                            .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                        End If


                        .Fields("CD_USUARIO").Value = 0
                        .Fields("CD_USUARIOAT").Value = 0
                        .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor

                        If Registro.NR_OPERACAO = "1" Then
                            .Fields("CD_LANCAMENTO").Value = Registro.CD_LANCAMENTO
                        Else
                            .Fields("CD_NOTA").Value = Registro.CD_LANCAMENTO
                        End If

                        If Trim(Registro.CD_ITEM) <> "" Then
                            .Fields("CD_ITEM").Value = Registro.CD_ITEM
                        End If


                        If Trim(Registro.CD_NATUREZA) <> "" Then
                            .Fields("CD_CME").Value = Registro.CD_NATUREZA
                        End If
                        ' CD_SERVICO and DS_SERVICO take the place that material code and
                        ' description hold in the items method.
                        If Trim(Registro.CD_SERVICO) <> "" Then
                            .Fields("CD_SERVICO").Value = Registro.CD_SERVICO
                        End If

                        If Trim(Registro.CD_VENDEDOR) <> "" Then
                            .Fields("CD_VENDEDOR").Value = Registro.CD_VENDEDOR
                        End If

                        If Trim(Registro.DS_NATUREZA) <> "" Then
                            .Fields("DS_CME").Value = Registro.DS_NATUREZA
                        End If
                        If Trim(Registro.DS_SERVICO) <> "" Then
                            .Fields("DS_SERVICO").Value = Registro.DS_SERVICO
                        End If

                        ' DS_UNIDADE is copied even when blank, just as in the items method.
                        .Fields("DS_UNIDADE").Value = Registro.DS_UNIDADE

                        If Trim(Registro.DS_OBS) <> "" Then
                            .Fields("DS_INFO_ADICIONAL_NFE").Value = Registro.DS_OBS
                        End If

                        If Trim(Registro.NR_QUANTIDADE) <> "" Then
                            .Fields("NR_QUANTIDADE").Value = CDbl(Registro.NR_QUANTIDADE)
                        End If

                        If Trim(Registro.VL_UNITARIO) <> "" Then
                            .Fields("VL_UNITARIO").Value = CDbl(Registro.VL_UNITARIO)
                        End If

                        If Trim(Registro.VL_TOTAL) <> "" Then
                            .Fields("VL_TOTAL").Value = CDbl(Registro.VL_TOTAL)
                        End If

                        If Trim(Registro.PR_COMISSAO) <> "" Then
                            .Fields("PR_COMISSAO").Value = CDbl(Registro.PR_COMISSAO)
                        End If

                        ' ISS, IRRF, INSS and CSLL rates apply only to services, and each is
                        ' converted with the culture-sensitive CDbl.
                        If Trim(Registro.AL_ISS) <> "" Then
                            .Fields("AL_ISS").Value = CDbl(Registro.AL_ISS)
                        End If

                        If Trim(Registro.AL_PIS) <> "" Then
                            .Fields("AL_PIS").Value = CDbl(Registro.AL_PIS)
                        End If
                        If Trim(Registro.AL_COFINS) <> "" Then
                            .Fields("AL_COFINS").Value = CDbl(Registro.AL_COFINS)
                        End If

                        If Trim(Registro.AL_IRRF) <> "" Then
                            .Fields("AL_IRRF").Value = CDbl(Registro.AL_IRRF)
                        End If

                        If Trim(Registro.AL_INSS) <> "" Then
                            .Fields("AL_INSS").Value = CDbl(Registro.AL_INSS)
                        End If

                        If Trim(Registro.AL_CSLL) <> "" Then
                            .Fields("AL_CSLL").Value = CDbl(Registro.AL_CSLL)
                        End If

                        ' Each service row is committed on its own Update.
                        .Update()
                    End If
                Next
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' A State of 1 is the value of adStateOpen. Here cleanup runs before the error is
            ' reported.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try


    End Sub

#End Region

#Region " Notas Emitidas Parcelas QE "

    ''' <summary>
    ''' Upserts one installment row per entry of Lista_Notas_Emitidas_Parcelas, matched on launch or
    ''' note code plus installment number, using the same table routing on NR_OPERACAO as the items
    ''' method.
    ''' </summary>
    Private Sub Gravar_Notas_Emitidas_Parcelas()

        Try

            TbGravar_Dados = New ADODB.RecordsetClass

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas Parcelas."
            Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each Registro In Lista_Notas_Emitidas_Parcelas
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If

                    If Registro.NR_OPERACAO = "1" Then
                        ' For "1" the filter is CD_LANCAMENTO plus NR_PARCELA. For example,
                        ' CD_LANCAMENTO "45" and NR_PARCELA "02" become "CD_LANCAMENTO = 45 AND
                        ' NR_PARCELA = 2".
                        SQL = Montar_SQL_Gravar("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & Valor_Chave_Numerica(Registro.CD_LANCAMENTO) & " AND NR_PARCELA = " & Valor_Chave_Numerica(Registro.NR_PARCELA), False)
                    Else
                        SQL = Montar_SQL_Gravar("TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & Valor_Chave_Numerica(Registro.CD_LANCAMENTO) & " AND NR_PARCELA = " & Valor_Chave_Numerica(Registro.NR_PARCELA), False)
                    End If

                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    SQL = String.Empty

                    ' A missing installment gets a new row with DT_CADASTRO, and an existing one
                    ' keeps its creation date.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If


                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor

                    ' CD_CARTEIRA and VL_PARCELA_MOEDA are written only to the faturamento table,
                    ' and each keeps the blank-skip rule.
                    If Registro.NR_OPERACAO = "1" Then
                        .Fields("CD_LANCAMENTO").Value = Registro.CD_LANCAMENTO
                        If Trim(Registro.CD_CARTEIRA) <> "" Then
                            .Fields("CD_CARTEIRA").Value = Registro.CD_CARTEIRA
                        End If

                        If Trim(Registro.VL_PARCELA_MOEDA) <> "" Then
                            .Fields("VL_PARCELA_MOEDA").Value = CDbl(Registro.VL_PARCELA_MOEDA)
                        End If

                    Else
                        .Fields("CD_NOTA").Value = Registro.CD_LANCAMENTO
                    End If

                    If Trim(Registro.NR_PARCELA) <> "" Then
                        ' NR_PARCELA is stored from the raw text, while the lookup used its
                        ' normalised numeric form.
                        .Fields("NR_PARCELA").Value = Registro.NR_PARCELA
                    End If
                    If Trim(Registro.DT_VENCIMENTO) <> "" Then
                        ' The due date is assigned as text, so turning it into a date is left to
                        ' ADO and the provider.
                        .Fields("DT_VENCIMENTO").Value = Registro.DT_VENCIMENTO
                    End If
                    If Trim(Registro.DS_PARCELA_EXTENSO) <> "" Then
                        .Fields("DS_PARCELA_EXTENSO").Value = Registro.DS_PARCELA_EXTENSO
                    End If
                    If Trim(Registro.DS_INTERVALOS_VENCIMENTOS) <> "" Then
                        .Fields("DS_INTERVALOS_VENCIMENTOS").Value = Registro.DS_INTERVALOS_VENCIMENTOS
                    End If
                    If Trim(Registro.VL_PARCELA) <> "" Then
                        ' VL_PARCELA goes through CDbl, so its decimal separator must match the
                        ' current culture.
                        .Fields("VL_PARCELA").Value = CDbl(Registro.VL_PARCELA)
                    End If

                    .Update()
                Next

                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Turns key text into a canonical numeric literal for the WHERE clauses. Surrounding spaces
    ''' are trimmed, and the value is parsed as Decimal with invariant culture, an optional leading
    ''' sign and a dot decimal point. For example, " 007 " gives "7" and "-3.50" gives "-3.50".
    ''' "1,000", "1e3" and blank or Nothing input throw, which the callers' Catch blocks report.
    ''' </summary>
    Private Function Valor_Chave_Numerica(ByVal Valor As String) As String
        Dim Numero As Decimal = Decimal.Parse(Trim(Valor), _
                                              System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, _
                                              System.Globalization.CultureInfo.InvariantCulture)
        ' The invariant culture keeps a dot as the separator whatever the machine locale, so the
        ' SQL text is the same on every system.
        Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

#End Region

#End Region


End Class
