' Loads the item, service and installment rows of issued notes from the CnBanco_Box connection
' into three in-memory lists, one method per table. Each method skips rows flagged by
' X_REGISTRO_EXCLUIDO and reuses the form's TbPesquisa_Dados recordset and status label. Each
' copies only non-null columns into a fresh object per row and stamps that row with the
' NR_OPERACAO of its parent note in Lista_Notas_Emitidas. That list must be filled before any of
' these methods runs, or every row keeps its default NR_OPERACAO. Errors close the recordset and
' go to Procedures.Trata_Erros instead of propagating, so the caller is left with a partly filled
' list.
Imports ADODB
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form



#Region "Carrega Notas Emitidas Itens BOX Mivorio"
    ''' <summary>
    ''' Rebuilds Lista_Notas_Emitidas_Itens from scratch on each call, so earlier contents are
    ''' discarded rather than merged.
    ''' </summary>
    Private Sub Get_Notas_Emitidas_Itens()
        Try

            ' A new object is created for each row, so any column skipped as DBNull keeps the
            ' default of a fresh instance rather than a value carried over from the previous row.
            Dim sw As New Notas_Emitidas_Itens_QE

            Lista_Notas_Emitidas_Itens = New List(Of Notas_Emitidas_Itens_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas Itens - PE."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            'Carrega Notas Emitidas Itens.

            Dim mSql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' A client-side cursor makes ADO fetch the whole result and report an accurate
                ' RecordCount, which the check below depends on. With this location ADO serves the
                ' requested dynamic cursor as a static one.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                mSql = "SELECT * " _
                              & "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " _
                              & "WHERE X_REGISTRO_EXCLUIDO = 0"
                .Open(mSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                mSql = String.Empty

                ' When the filter leaves no rows, the loop is skipped and the list stays empty but
                ' usable.
                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' CD_LANCAMENTO is read without a DBNull check because it is the key used
                        ' to find the parent note below.
                        sw.CD_LANCAMENTO = !CD_LANCAMENTO.Value

                        If Not IsDBNull(!CD_ITEM.Value) Then sw.CD_ITEM = !CD_ITEM.Value
                        If Not IsDBNull(!CD_MATERIAL.Value) Then sw.CD_MATERIAL = !CD_MATERIAL.Value
                        If Not IsDBNull(!CD_NATUREZA.Value) Then sw.CD_NATUREZA = !CD_NATUREZA.Value
                        If Not IsDBNull(!CD_VENDEDOR.Value) Then sw.CD_VENDEDOR = !CD_VENDEDOR.Value
                        If Not IsDBNull(!DS_MATERIAL.Value) Then sw.DS_MATERIAL = !DS_MATERIAL.Value
                        If Not IsDBNull(!DS_UNIDADE.Value) Then sw.DS_UNIDADE = !DS_UNIDADE.Value
                        If Not IsDBNull(!DS_NATUREZA.Value) Then sw.DS_NATUREZA = !DS_NATUREZA.Value
                        If Not IsDBNull(!DS_OBS.Value) Then sw.DS_OBS = !DS_OBS.Value
                        If Not IsDBNull(!NR_QUANTIDADE.Value) Then sw.NR_QUANTIDADE = !NR_QUANTIDADE.Value
                        If Not IsDBNull(!VL_UNITARIO.Value) Then sw.VL_UNITARIO = !VL_UNITARIO.Value
                        If Not IsDBNull(!VL_TOTAL.Value) Then sw.VL_TOTAL = !VL_TOTAL.Value
                        If Not IsDBNull(!AL_ICMS.Value) Then sw.AL_ICMS = !AL_ICMS.Value
                        If Not IsDBNull(!AL_ICMS_SUBST.Value) Then sw.AL_ICMS_SUBST = !AL_ICMS_SUBST.Value
                        If Not IsDBNull(!AL_MARGEM_SUBST.Value) Then sw.AL_MARGEM_SUBST = !AL_MARGEM_SUBST.Value
                        If Not IsDBNull(!AL_IPI.Value) Then sw.AL_IPI = !AL_IPI.Value
                        If Not IsDBNull(!AL_PIS.Value) Then sw.AL_PIS = !AL_PIS.Value
                        If Not IsDBNull(!AL_COFINS.Value) Then sw.AL_COFINS = !AL_COFINS.Value
                        If Not IsDBNull(!PR_REDUCAO.Value) Then sw.PR_REDUCAO = !PR_REDUCAO.Value
                        If Not IsDBNull(!PR_COMISSAO.Value) Then sw.PR_COMISSAO = !PR_COMISSAO.Value
                        If Not IsDBNull(!PR_REDUCAO_ST.Value) Then sw.PR_REDUCAO_ST = !PR_REDUCAO_ST.Value
                        If Not IsDBNull(!PR_DESCONTO.Value) Then sw.PR_DESCONTO = !PR_DESCONTO.Value
                        If Not IsDBNull(!AL_FUNRURAL.Value) Then sw.AL_FUNRURAL = !AL_FUNRURAL.Value

                        Lista_Notas_Emitidas_Itens.Add(sw)

                        'Preenche o Número da Operação do Item.
                        Dim sr = From sp As Notas_Emitidas_QE In Lista_Notas_Emitidas
                                 Where sp.CD_LANCAMENTO = sw.CD_LANCAMENTO
                        ' Scans Lista_Notas_Emitidas linearly for every row. If several notes
                        ' share the key, the first one wins; if none match, NR_OPERACAO stays at
                        ' its default. Example: a note with CD_LANCAMENTO 15 and NR_OPERACAO 3
                        ' gives every item whose CD_LANCAMENTO is 15 the value 3. Count and sr(0)
                        ' each enumerate the query again.
                        If sr.Count > 0 Then sw.NR_OPERACAO = sr(0).NR_OPERACAO


                        sw = New Notas_Emitidas_Itens_QE

                        ' Advancing here is what lets the loop reach EOF; skipping it would repeat
                        ' the same row forever.
                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            ' Dropping the reference leaves the shared field free for the next loader, which
            ' assigns its own new recordset.
            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' State 1 is adStateOpen, so Close is called only on an open recordset and cannot
            ' raise a second error while the first is being reported.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' The message includes the failing method's name, taken by reflection, so reports from
            ' the three loaders can be told apart.
            Call Procedures.Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "Carrega Notas Emitidas Serviços BOX Mivorio"
    ''' <summary>
    ''' Same flow as the item loader, applied to the services table. Its rows carry service codes
    ''' and tax rates such as ISS, IRRF, INSS and CSLL instead of material data.
    ''' </summary>
    Private Sub Get_Notas_Emitidas_Servicos()
        Try

            Dim sw As New Notas_Emitidas_Servicos_QE

            Lista_Notas_Emitidas_Servicos = New List(Of Notas_Emitidas_Servicos_QE)
            ' A new recordset is created on every call because the previous loader set the shared
            ' field to Nothing.
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas Serviços - PE."
            Application.DoEvents()

            'Carrega Notas Emitidas Serviços

            Dim mSql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                mSql = "SELECT * " _
                          & "FROM DBO.TBL_NOTAS_EMITIDAS_SERVICOS " _
                          & "WHERE X_REGISTRO_EXCLUIDO = 0"
                .Open(mSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                mSql = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' Read without a DBNull check, as in the item loader, because it is the
                        ' key matched against the parent notes.
                        sw.CD_LANCAMENTO = !CD_LANCAMENTO.Value

                        If Not IsDBNull(!CD_ITEM.Value) Then sw.CD_ITEM = !CD_ITEM.Value
                        If Not IsDBNull(!CD_NATUREZA.Value) Then sw.CD_NATUREZA = !CD_NATUREZA.Value
                        If Not IsDBNull(!CD_SERVICO.Value) Then sw.CD_SERVICO = !CD_SERVICO.Value
                        If Not IsDBNull(!CD_VENDEDOR.Value) Then sw.CD_VENDEDOR = !CD_VENDEDOR.Value
                        If Not IsDBNull(!DS_NATUREZA.Value) Then sw.DS_NATUREZA = !DS_NATUREZA.Value
                        If Not IsDBNull(!DS_SERVICO.Value) Then sw.DS_SERVICO = !DS_SERVICO.Value
                        If Not IsDBNull(!DS_UNIDADE.Value) Then sw.DS_UNIDADE = !DS_UNIDADE.Value
                        If Not IsDBNull(!NR_QUANTIDADE.Value) Then sw.NR_QUANTIDADE = !NR_QUANTIDADE.Value
                        If Not IsDBNull(!VL_UNITARIO.Value) Then sw.VL_UNITARIO = !VL_UNITARIO.Value
                        If Not IsDBNull(!VL_TOTAL.Value) Then sw.VL_TOTAL = !VL_TOTAL.Value
                        If Not IsDBNull(!PR_COMISSAO.Value) Then sw.PR_COMISSAO = !PR_COMISSAO.Value
                        If Not IsDBNull(!AL_ISS.Value) Then sw.AL_ISS = !AL_ISS.Value
                        If Not IsDBNull(!AL_PIS.Value) Then sw.AL_PIS = !AL_PIS.Value
                        If Not IsDBNull(!AL_COFINS.Value) Then sw.AL_COFINS = !AL_COFINS.Value
                        If Not IsDBNull(!AL_IRRF.Value) Then sw.AL_IRRF = !AL_IRRF.Value
                        If Not IsDBNull(!AL_INSS.Value) Then sw.AL_INSS = !AL_INSS.Value
                        If Not IsDBNull(!AL_CSLL.Value) Then sw.AL_CSLL = !AL_CSLL.Value
                        If Not IsDBNull(!DS_OBS.Value) Then sw.DS_OBS = !DS_OBS.Value

                        'Preenche o Número da Operação do Item.
                        Dim sr = From sp As Notas_Emitidas_QE In Lista_Notas_Emitidas
                                 Where sp.CD_LANCAMENTO = sw.CD_LANCAMENTO
                        ' Same first-match lookup as for items: a service row whose CD_LANCAMENTO
                        ' has no parent note keeps NR_OPERACAO at its default.
                        If sr.Count > 0 Then sw.NR_OPERACAO = sr(0).NR_OPERACAO

                        Lista_Notas_Emitidas_Servicos.Add(sw)

                        ' Replacing the object after Add keeps each list entry tied to its own
                        ' row's values.
                        sw = New Notas_Emitidas_Servicos_QE

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            ' Closes the recordset only when it is still open before reporting the error, as in
            ' the other loaders.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            Call Procedures.Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "Carrega Notas Emitidas Parcelas BOX Mivorio"
    ''' <summary>
    ''' Loads the installments of each note. No ORDER BY is given, so the list follows the
    ''' database's row order, and installments are not grouped by note or by NR_PARCELA.
    ''' </summary>
    Private Sub Get_Notas_Emitidas_Parcelas()
        Try

            Dim sw As New Notas_Emitidas_Parcelas_QE

            Lista_Notas_Emitidas_Parcelas = New List(Of Notas_Emitidas_Parcelas_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas Parcelas - PE."
            Application.DoEvents()

            'Carrega Notas Emitidas Parcelas.

            Dim mSql As String = String.Empty

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                mSql = "SELECT * " _
                          & "FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS " _
                          & "WHERE X_REGISTRO_EXCLUIDO = 0"
                .Open(mSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                mSql = String.Empty

                If .RecordCount > 0 Then

                    Do While Not .EOF

                        ' The note key is copied first so the parent lookup below can match on it.
                        sw.CD_LANCAMENTO = !CD_LANCAMENTO.Value

                        If Not IsDBNull(!NR_PARCELA.Value) Then sw.NR_PARCELA = !NR_PARCELA.Value
                        ' A due date is assigned only when present, so a row without one keeps the
                        ' property's type default.
                        If Not IsDBNull(!DT_VENCIMENTO.Value) Then sw.DT_VENCIMENTO = !DT_VENCIMENTO.Value
                        If Not IsDBNull(!VL_PARCELA.Value) Then sw.VL_PARCELA = !VL_PARCELA.Value
                        If Not IsDBNull(!DS_PARCELA_EXTENSO.Value) Then sw.DS_PARCELA_EXTENSO = !DS_PARCELA_EXTENSO.Value
                        If Not IsDBNull(!DS_INTERVALOS_VENCIMENTOS.Value) Then sw.DS_INTERVALOS_VENCIMENTOS = !DS_INTERVALOS_VENCIMENTOS.Value
                        ' Both VL_PARCELA and VL_PARCELA_MOEDA are kept as stored; nothing here
                        ' converts one into the other.
                        If Not IsDBNull(!VL_PARCELA_MOEDA.Value) Then sw.VL_PARCELA_MOEDA = !VL_PARCELA_MOEDA.Value
                        If Not IsDBNull(!CD_CARTEIRA.Value) Then sw.CD_CARTEIRA = !CD_CARTEIRA.Value

                        'Preenche o Número da Operação do Item.
                        Dim sr = From sp As Notas_Emitidas_QE In Lista_Notas_Emitidas
                                 Where sp.CD_LANCAMENTO = sw.CD_LANCAMENTO
                        ' Links each installment to its note's NR_OPERACAO using the same
                        ' first-match scan. Example: two installments with CD_LANCAMENTO 15 both
                        ' receive 3 when the matching note carries NR_OPERACAO 3.
                        If sr.Count > 0 Then sw.NR_OPERACAO = sr(0).NR_OPERACAO

                        Lista_Notas_Emitidas_Parcelas.Add(sw)

                        sw = New Notas_Emitidas_Parcelas_QE

                        .MoveNext()

                    Loop

                End If

                ' Close releases the client-side copy of the rows before the field is cleared.
                .Close()

            End With

            TbPesquisa_Dados = Nothing

        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = 1 Then TbPesquisa_Dados.Close()
            ' After the error is reported, Lista_Notas_Emitidas_Parcelas keeps only the rows added
            ' before the failure.
            Call Procedures.Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

End Class
