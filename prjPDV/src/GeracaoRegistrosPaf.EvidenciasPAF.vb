' Collects, for one run of PAF register generation, a result per table from
' Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela, then reports which of
' those results hold entries. BuscarEvidenciasPAF first either clears earlier evidence or,
' optionally, builds partial stock, and then issues one check per table. Most of those checks are
' scoped to the _dataInicial/_dataFinal period, and the fiscal coupon and Z reduction checks are
' also scoped to the current ECF printer. Each result is kept in a class field. ExibirEvidencias
' reads those fields together with _integridadeDadosPaf and shows a single message box naming the
' affected lists and their register codes, so it has to run after BuscarEvidenciasPAF.
Partial Public Class GeracaoRegistrosPaf

#Region "DECLARAÇÕES"

#End Region

    ''' <summary>
    ''' Fills every _evidencias* field that ExibirEvidencias later reads. Each call passes three
    ''' things: the name of the key column, a SELECT whose rows are checked, and the shared
    ''' connection ConexaoBd.CnBanco. The generic argument matches the key column's type, which is
    ''' Integer for the code columns and Date for DT_LANCAMENTO. The table checks do not depend on
    ''' one another, so their order only matters relative to the clearing or stock step at the top.
    ''' </summary>
    Private Sub BuscarEvidenciasPAF()

        ' Clearing and partial stock generation exclude each other. When _limparEvidencias is set,
        ' Get_Estoque_Parcial is skipped even if _gerarEstoqueParcial is also set. Whichever step
        ' runs finishes before any table below is queried.
        If _limparEvidencias Then
            LimparEvidenciasRegistrosPAF()
        Else
            If _gerarEstoqueParcial Then
                Get_Estoque_Parcial()
            End If
        End If

        ' ECFs and materials are checked across the whole table, regardless of the period. The > 0
        ' filter leaves out rows whose code is zero or negative.
        _evidenciasECFs = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_IMPRESSORA", "Select * FROM TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA > 0", ConexaoBd.CnBanco)

        _evidenciasMateriais = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_MATERIAL", "Select * FROM TBL_MATERIAIS WHERE CD_MATERIAL > 0", ConexaoBd.CnBanco)

        ' Stock is limited to the current branch and company taken from Variaveis, not by date,
        ' and is keyed by CD_MATERIAL.
        _evidenciasEstoque = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_MATERIAL" _
                                                                                        , String.Format("SELECT TBL_MATERIAIS_ESTOQUE.* FROM TBL_MATERIAIS_ESTOQUE WHERE CD_FILIAL = {0} AND CD_EMPRESA = {1}", Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa) _
                                                                                        , ConexaoBd.CnBanco)

        ' From here on, both period bounds are rendered with a fixed yyyy-MM-dd pattern, so the
        ' SQL text does not depend on the workstation's culture. CONVERT(Date, ...) drops the time
        ' of day from the column, and BETWEEN is inclusive. As a result, a row stamped at 23:59 on
        ' the final day still matches, while one from the day before the start does not.
        _evidenciasOrcamento = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ORCAMENTO" _
                                                                                        , String.Format("Select TBL_ORCAMENTOS.* FROM TBL_ORCAMENTOS WHERE CONVERT(Date, DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Item rows are joined to their budget header so that the period filter applies to the
        ' header's DT_EMISSAO. Selecting only TBL_ORCAMENTOS_ITENS.* keeps the returned columns,
        ' including the CD_ID key, from the item table alone.
        _evidenciasItensOrcamento = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_ORCAMENTOS_ITENS.* FROM TBL_ORCAMENTOS_ITENS INNER JOIN TBL_ORCAMENTOS ON TBL_ORCAMENTOS.CD_ORCAMENTO = TBL_ORCAMENTOS_ITENS.CD_ORCAMENTO WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Services attached to a budget use the same header-date join as the budget items.
        _evidenciasServicosOrcamento = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_ORCAMENTOS_SERVICOS.* FROM TBL_ORCAMENTOS_SERVICOS INNER JOIN TBL_ORCAMENTOS ON TBL_ORCAMENTOS.CD_ORCAMENTO = TBL_ORCAMENTOS_SERVICOS.CD_ORCAMENTO WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Service order items follow the same pattern, joined to their header on CD_ORDEM.
        _evidenciasItensOrdensServico = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_ORDEM_SERVICO_ITENS.* FROM TBL_ORDEM_SERVICO_ITENS INNER JOIN TBL_ORDEM_SERVICO ON TBL_ORDEM_SERVICO.CD_ORDEM = TBL_ORDEM_SERVICO_ITENS.CD_ORDEM  WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Service order headers are filtered directly on their own DT_EMISSAO and keyed by
        ' CD_ORDEM.
        _evidenciasOrdensServico = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ORDEM" _
                                                                                        , String.Format("SELECT * FROM TBL_ORDEM_SERVICO WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Services of each service order are scoped through the CD_ORDEM join, just like the order
        ' items.
        _evidenciasServicosOrdensServico = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_ORDEM_SERVICO_SERVICOS.* FROM TBL_ORDEM_SERVICO_SERVICOS INNER JOIN TBL_ORDEM_SERVICO ON TBL_ORDEM_SERVICO.CD_ORDEM = TBL_ORDEM_SERVICO_SERVICOS.CD_ORDEM  WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Coupons are narrowed three ways: status 2 or 4 only, the printer in _impressoraECF, and
        ' DT_CUPOM_FISCAL within the period. The printer code takes placeholder {0}, which moves
        ' the dates to {1} and {2}.
        _evidenciasCupom = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_PDV" _
                                                                                        , String.Format("SELECT * FROM TBL_PDV WHERE (CD_STATUS = 2 OR CD_STATUS = 4) AND CD_IMPRESSORA = {0} AND CONVERT(DATE, DT_CUPOM_FISCAL) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)", _impressoraECF.Codigo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                        , ConexaoBd.CnBanco)

        ' Coupon items repeat the header filters through the join. An item is therefore checked
        ' only when its coupon would also be selected by the query above.
        _evidenciasItensCupom = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_PDV_ITENS.* FROM TBL_PDV_ITENS INNER JOIN TBL_PDV ON TBL_PDV.CD_PDV = TBL_PDV_ITENS.CD_PDV WHERE (CD_STATUS = 2 OR CD_STATUS = 4) AND CD_IMPRESSORA = {0} AND CONVERT(DATE, DT_CUPOM_FISCAL) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)", _impressoraECF.Codigo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)


        ' Z reductions are selected by printer and by DT_MOVIMENTO, not by an emission date.
        _evidenciasReducaoZ = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_LANCAMENTO" _
                                                                                        , String.Format("SELECT * FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {0} And CONVERT(DATE,DT_MOVIMENTO) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)", _impressoraECF.Codigo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' ICMS rate rows are reached through their Z reduction header, so they inherit its printer
        ' and DT_MOVIMENTO filters. The key passed here is CD_LANCAMENTO.
        _evidenciaICMSReducaoZ = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_LANCAMENTO" _
                                                                                        , String.Format("select TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS.* from TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS INNER JOIN TBL_PDV_REDUCAO_Z ON TBL_PDV_REDUCAO_Z.CD_LANCAMENTO = TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS.CD_LANCAMENTO WHERE CD_IMPRESSORA = {0} AND CONVERT(DATE,DT_MOVIMENTO) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)", _impressoraECF.Codigo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' ISSQN rate rows use the same Z reduction join and filters, keyed by CD_ID.
        _evidenciaISSReducaoZ = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("select TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN.* from TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN INNER JOIN TBL_PDV_REDUCAO_Z ON TBL_PDV_REDUCAO_Z.CD_LANCAMENTO = TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN.CD_LANCAMENTO WHERE CD_IMPRESSORA = {0} AND CONVERT(DATE,DT_MOVIMENTO) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)", _impressoraECF.Codigo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Other documents are dated by DT_FINAL, so the period is tested against that column.
        _evidenciasDemaisDocumentos = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_LANCAMENTO" _
                                                                                        , String.Format("SELECT * FROM TBL_PDV_DEMAIS_DOCUMENTOS WHERE CONVERT(DATE, DT_FINAL) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Payment means use Date as the generic argument because their key column, DT_LANCAMENTO,
        ' is a date. The same column also drives the period filter.
        _evidenciasMeiosPagamento = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Date)("DT_LANCAMENTO" _
                                                                                        , String.Format("SELECT TBL_PDV_MEIO_PAGAMENTO.* FROM TBL_PDV_MEIO_PAGAMENTO WHERE CONVERT(DATE,DT_LANCAMENTO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Invoices convert the bounds with CONVERT(DATE, ...) instead of DATETIME. Because the
        ' column side is also cast to DATE, the comparison is still made on whole days.
        _evidenciasNotas = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_LANCAMENTO" _
                                                                                        , String.Format("SELECT TBL_NOTAS_FATURAMENTO.* FROM TBL_NOTAS_FATURAMENTO WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATE, '{0}', 102) AND CONVERT(DATE, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Invoice items are joined on CD_LANCAMENTO so the invoice header's DT_EMISSAO decides
        ' whether they fall in the period.
        _evidenciasItensNotas = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_NOTAS_FATURAMENTO_ITENS.* FROM TBL_NOTAS_FATURAMENTO_ITENS INNER JOIN TBL_NOTAS_FATURAMENTO ON TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO  WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATE, '{0}', 102) AND CONVERT(DATE, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Other issued notes are keyed by CD_NOTA and filtered by their own DT_EMISSAO.
        _evidenciasOutrasNotas = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_NOTA" _
                                                                                        , String.Format("SELECT TBL_NOTAS_EMITIDAS.* FROM TBL_NOTAS_EMITIDAS WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Their items are joined on CD_NOTA and follow the note header's issue date.
        _evidenciasItensOutrasNotas = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_NOTAS_EMITIDAS_ITENS.* FROM TBL_NOTAS_EMITIDAS_ITENS INNER JOIN TBL_NOTAS_EMITIDAS ON TBL_NOTAS_EMITIDAS.CD_NOTA = TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA  WHERE CONVERT(DATE,DT_EMISSAO) BETWEEN CONVERT(DATETIME, '{0}', 102) AND CONVERT(DATETIME, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)

        ' Budget item log rows carry their own DT_LANCAMENTO, so no join is needed to apply the
        ' period.
        _evidenciasItensOrcamentoLOG = Mivorio.Empresarial.CriptografiaRegistrosPaf.VerificarAlteracoesTabela(Of Integer)("CD_ID" _
                                                                                        , String.Format("SELECT TBL_ORCAMENTOS_ITENS_LOG.* FROM TBL_ORCAMENTOS_ITENS_LOG WHERE CONVERT(DATE,DT_LANCAMENTO) BETWEEN CONVERT(DATE, '{0}', 102) AND CONVERT(DATE, '{1}', 102)", Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd")) _
                                                                                            , ConexaoBd.CnBanco)
    End Sub

    ''' <summary>
    ''' Builds one line for each result that has entries, written as the label, a tab, and the
    ''' register codes. All lines are then shown together in one box. For example, if
    ''' _integridadeDadosPaf is True and only _evidenciasCupom and _evidenciasNotas hold entries,
    ''' the box shows the EVIDÊNCIAS: header followed by the Lista_Registros_Cupom line and then the
    ''' Lista_Registros_Notas line.
    ''' </summary>
    Private Sub ExibirEvidencias()
      ' Starts empty so the check at the end can tell whether any line was added.
      Dim strEvidencias As String = String.Empty

      ' A failed integrity flag is reported with its own U1 line, independently of the table
      ' results.
      If Not _integridadeDadosPaf Then
         strEvidencias &= String.Format("iIntegridadeDadosPaf {0} U1 {1}", vbTab, vbNewLine)
      End If
      ' Each block appends a line only when its result has at least one entry. Lines appear in the
      ' order of these checks, not in the order in which the queries ran.
      If _evidenciasECFs.Count > 0 Then
         strEvidencias &= String.Format("Lista_ECFsAlteradas {0} Todos registros {1}", vbTab, vbNewLine)
      End If
      If _evidenciasCupom.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Cupom {0} D2, H2, R04, R05 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasReducaoZ.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_RZ {0} R02, R03 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasNotas.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Notas {0} J1, J2 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasOrcamento.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Dav {0} D2 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasEstoque.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Estoque {0} E2, E3 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasOrdensServico.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_OS {0} D2 {1}", vbTab, vbNewLine)
      End If
      'EVIDÊNCIAS EXTRAS___________________________
      If _evidenciaISSReducaoZ.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_RZ_Iss {0} R03 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasMateriais.Count > 0 Then
         ' This line has no space before the newline, unlike the others; only the spacing of the
         ' displayed text differs.
         strEvidencias &= String.Format("Lista_Registros_Material {0} P2, E2, E3{1}", vbTab, vbNewLine)
      End If
      If _evidenciaICMSReducaoZ.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_RZ_Icms {0} R03 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensCupom.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Cupom_Item {0} R05 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensNotas.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Notas_Item {0} J2 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensOrcamento.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Dav_Item {0} D3 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasOutrasNotas.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Outras_Notas {0} J1 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensOrdensServico.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_OS_Item {0} D3 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasMeiosPagamento.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Meios_Pagto {0} A2 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasDemaisDocumentos.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Demais_Doc {0} R06, R07 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasServicosOrcamento.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Dav_Servico {0} D3 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasServicosOrdensServico.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_OS_Servico {0} D3 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensOutrasNotas.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Outras_Notas_Item {0} J2 {1}", vbTab, vbNewLine)
      End If
      If _evidenciasItensOrcamentoLOG.Count > 0 Then
         strEvidencias &= String.Format("Lista_Registros_Orcamento_Itens_LOG {0} D4 {1}", vbTab, vbNewLine)
      End If

      ' When every result is empty and the integrity flag holds, no line is added and no dialog
      ' appears.
      If Not String.IsNullOrEmpty(strEvidencias) Then
         ' The header and every collected line go into a single box, so all findings are shown at
         ' once instead of one dialog per table.
         MessageBox.Show("EVIDÊNCIAS:" & vbNewLine & strEvidencias & vbNewLine)
      End If
   End Sub


End Class
