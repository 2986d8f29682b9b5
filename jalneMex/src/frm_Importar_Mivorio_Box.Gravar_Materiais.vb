' Imported product records and their item types are written to the database through ADODB
' recordsets, one row per list entry, either updating the matching row or inserting a new one.
' Both procedures use the form-level recordset TbGravar_Dados, the connection CnBanco and the
' status label st_Status. Each procedure reopens the recordset for every item with a query from
' Montar_SQL_Gravar filtered on that item's key, then assigns fields and calls Update.
' Lista_Produtos and Lista_Produtos_Tipo_Item must be filled before these procedures run. On any
' error the message goes to Trata_Erros, and an open recordset has its pending edit cancelled and
' is closed.
#Region "Imports"

Imports ADODB
Imports nMivorio.IntegradorSicca
Imports nMivorio.IntegradorSicca.Conexao
Imports nMivorio.IntegradorSicca.ServicoSicca
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Infra.Importacao.Layouts.SICCA
Imports System.Reflection

#End Region

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Procedimentos"
    ''' <summary>
    ''' Creates or updates one TBL_MATERIAIS row per entry in Lista_Produtos. Most optional columns
    ''' are assigned only when the imported text is non-blank, so re-importing a product with empty
    ''' fields leaves those stored values untouched.
    ''' </summary>
    Private Sub Gravar_Materiais()
        Try
            TbGravar_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Gravando Materiais."
            ' DoEvents lets the status label repaint before the loop keeps the UI thread busy.
            Application.DoEvents()

            Dim sSQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' insert-or-update test below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item In Lista_Produtos

                    ' The same recordset is reused for every item, and ADO will not Open a
                    ' recordset that is already open, so the previous item's query must be closed
                    ' first.
                    If .State = ObjectStateEnum.adStateOpen Then .Close()
                    ' The key is concatenated without quotes, unlike the quoted and escaped key in
                    ' Gravar_Materiais_Tipo_Item.
                    sSQL = Montar_SQL_Gravar("TBL_MATERIAIS", "CD_MATERIAL = " & item.CD_MATERIAL, False)
                    .Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    sSQL = String.Empty

                    ' No matching row means a new record; DT_CADASTRO is set only here, so an
                    ' update keeps the original registration date while DT_ATUALIZACAO is
                    ' refreshed on every import.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Dt_Servidor
                    End If
                    .Fields("CD_MATERIAL").Value = item.CD_MATERIAL
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Dt_Servidor

                    ' When a value is blank after Trim, the column is not assigned at all. For
                    ' example, CD_UNIDADE "  " on an existing row keeps the stored unit instead of
                    ' overwriting it.
                    If Trim(item.CD_UNIDADE) <> "" Then .Fields("CD_UNIDADE").Value = item.CD_UNIDADE
                    If Trim(item.CD_SUBGRUPO) <> "" Then .Fields("CD_SUBGRUPO").Value = item.CD_SUBGRUPO

                    If Trim(item.CD_TIPO_ITEM) <> "" Then .Fields("CD_TIPO_ITEM").Value = item.CD_TIPO_ITEM
                    ' Property and column names differ here: CD_NATUREZA_DUF goes to CD_CME_DUF
                    ' and CD_NATUREZA_FUF to CD_CME_FUF.
                    If Trim(item.CD_NATUREZA_DUF) <> "" Then .Fields("CD_CME_DUF").Value = item.CD_NATUREZA_DUF
                    If Trim(item.CD_NATUREZA_FUF) <> "" Then .Fields("CD_CME_FUF").Value = item.CD_NATUREZA_FUF
                    If Trim(item.CD_CODBARRA) <> "" Then .Fields("CD_CODBARRA").Value = item.CD_CODBARRA
                    If Trim(item.CD_MARCA) <> "" Then .Fields("CD_MARCA").Value = item.CD_MARCA
                    If Trim(item.CD_NCM) <> "" Then .Fields("CD_NCM").Value = item.CD_NCM
                    If Trim(item.CD_NBS) <> "" Then .Fields("CD_NBS").Value = item.CD_NBS
                    If Trim(item.CD_GENERO) <> "" Then .Fields("CD_GENERO").Value = item.CD_GENERO
                    If Trim(item.CD_IDENTIFICACAO) <> "" Then .Fields("CD_IDENTIFICACAO").Value = item.CD_IDENTIFICACAO
                    If Trim(item.CD_ORIGEM) <> "" Then .Fields("CD_ORIGEM").Value = item.CD_ORIGEM
                    If Trim(item.CD_LISTA_SERVICO) <> "" Then .Fields("CD_LISTA_SERVICO").Value = item.CD_LISTA_SERVICO
                    If Trim(item.CD_INTELIGENTE) <> "" Then .Fields("CD_INTELIGENTE").Value = item.CD_INTELIGENTE
                    If Trim(item.CD_MUNICIPIO_SERVICO) <> "" Then .Fields("CD_MUNICIPIO_SERVICO").Value = item.CD_MUNICIPIO_SERVICO

                    ' Both descriptions are written unconditionally, so a blank description does
                    ' overwrite the stored one.
                    .Fields("DS_MATERIAL").Value = item.DS_MATERIAL
                    .Fields("DS_MATERIAL_NF").Value = item.DS_MATERIAL_NF

                    If Trim(item.DS_OBSNF) <> "" Then .Fields("DS_OBSNF").Value = item.DS_OBSNF
                    If Trim(item.DS_OBS) <> "" Then .Fields("DS_OBS").Value = item.DS_OBS
                    If Trim(item.DS_CODIGO_TRIBUTACAO_NFSE) <> "" Then .Fields("DS_CODIGO_TRIBUTACAO_NFSE").Value = item.DS_CODIGO_TRIBUTACAO_NFSE
                    If Trim(item.NR_SITTRIBUTARIA_ECF) <> "" Then .Fields("NR_SITTRIBUTARIA_ECF").Value = item.NR_SITTRIBUTARIA_ECF
                    If Trim(item.NR_INDICADOR_ARREDONDAMENTO) <> "" Then .Fields("NR_INDICADOR_ARREDONDAMENTO").Value = item.NR_INDICADOR_ARREDONDAMENTO
                    If Trim(item.NR_INDICADOR_PRODUCAO) <> "" Then .Fields("NR_INDICADOR_PRODUCAO").Value = item.NR_INDICADOR_PRODUCAO

                    ' CDbl converts using the current culture, so "12,5" becomes 12.5 under a
                    ' comma-decimal culture. Non-numeric text throws, which jumps to the Catch and
                    ' stops all remaining items.
                    If Trim(item.AL_ISS) <> "" Then .Fields("AL_ISS").Value = CDbl(item.AL_ISS)
                    If Trim(item.AL_IPI) <> "" Then .Fields("AL_IPI").Value = CDbl(item.AL_IPI)
                    If Trim(item.AL_ICMS_DENTRO_UF) <> "" Then .Fields("AL_ICMS_DENTRO_UF").Value = CDbl(item.AL_ICMS_DENTRO_UF)
                    If Trim(item.NR_PERCENTUAL_COMISSAO) <> "" Then .Fields("NR_PERCENTUAL_COMISSAO").Value = CDbl(item.NR_PERCENTUAL_COMISSAO)
                    If Trim(item.NR_ESTOQUE_DISPONIVEL) <> "" Then .Fields("NR_ESTOQUE_DISPONIVEL").Value = CDbl(item.NR_ESTOQUE_DISPONIVEL)
                    If Trim(item.NR_ESTOQUE_RESERVADO) <> "" Then .Fields("NR_ESTOQUE_RESERVADO").Value = CDbl(item.NR_ESTOQUE_RESERVADO)
                    If Trim(item.NR_ESTOQUE_MINIMO) <> "" Then .Fields("NR_ESTOQUE_MINIMO").Value = CDbl(item.NR_ESTOQUE_MINIMO)
                    If Trim(item.NR_ESTOQUE_MAXIMO) <> "" Then .Fields("NR_ESTOQUE_MAXIMO").Value = CDbl(item.NR_ESTOQUE_MAXIMO)
                    If Trim(item.NR_DIAS_REPOSICAO) <> "" Then .Fields("NR_DIAS_REPOSICAO").Value = CDbl(item.NR_DIAS_REPOSICAO)
                    If Trim(item.NR_PESO_BRUTO) <> "" Then .Fields("NR_PESO_BRUTO").Value = CDbl(item.NR_PESO_BRUTO)
                    If Trim(item.NR_PESO_LIQUIDO) <> "" Then .Fields("NR_PESO_LIQUIDO").Value = CDbl(item.NR_PESO_LIQUIDO)
                    If Trim(item.NR_MARGEM_SITUACAO_TRIBUTARIA) <> "" Then .Fields("NR_MARGEM_SITUACAO_TRIBUTARIA").Value = CDbl(item.NR_MARGEM_SITUACAO_TRIBUTARIA)
                    If Trim(item.NR_PERCENTUAL_RED_ICMS) <> "" Then .Fields("NR_PERCENTUAL_RED_ICMS").Value = CDbl(item.NR_PERCENTUAL_RED_ICMS)
                    If Trim(item.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES) <> "" Then .Fields("NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES").Value = CDbl(item.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES)
                    If Trim(item.PR_INSS) <> "" Then .Fields("PR_INSS").Value = CDbl(item.PR_INSS)
                    If Trim(item.PR_II) <> "" Then .Fields("PR_II").Value = CDbl(item.PR_II)
                    If Trim(item.PR_IRRF) <> "" Then .Fields("PR_IRRF").Value = CDbl(item.PR_IRRF)
                    If Trim(item.VL_CUSTO_REPOSICAO) <> "" Then .Fields("VL_CUSTO_REPOSICAO").Value = CDbl(item.VL_CUSTO_REPOSICAO)
                    If Trim(item.VL_VENDA) <> "" Then .Fields("VL_VENDA").Value = CDbl(item.VL_VENDA)
                    If Trim(item.VL_MINIMO_VENDA) <> "" Then .Fields("VL_MINIMO_VENDA").Value = CDbl(item.VL_MINIMO_VENDA)
                    If Trim(item.VL_VALOR_PAUTA) <> "" Then .Fields("VL_VALOR_PAUTA").Value = CDbl(item.VL_VALOR_PAUTA)
                    If Trim(item.VL_MINIMO_RETENCAO_INSS) <> "" Then .Fields("VL_MINIMO_RETENCAO_INSS").Value = CDbl(item.VL_MINIMO_RETENCAO_INSS)
                    If Trim(item.VL_MINIMO_RETENCAO_INSS_PF) <> "" Then .Fields("VL_MINIMO_RETENCAO_INSS_PF").Value = CDbl(item.VL_MINIMO_RETENCAO_INSS_PF)
                    If Trim(item.VL_MINIMO_RETENCAO_ISS) <> "" Then .Fields("VL_MINIMO_RETENCAO_ISS").Value = CDbl(item.VL_MINIMO_RETENCAO_ISS)
                    If Trim(item.VL_MINIMO_RETENCAO_ISS_PF) <> "" Then .Fields("VL_MINIMO_RETENCAO_ISS_PF").Value = CDbl(item.VL_MINIMO_RETENCAO_ISS_PF)
                    If Trim(item.VL_MINIMO_RETENCAO_IRRF) <> "" Then .Fields("VL_MINIMO_RETENCAO_IRRF").Value = CDbl(item.VL_MINIMO_RETENCAO_IRRF)

                    If Trim(item.VL_MINIMO_RETENCAO_IRRF_PF) <> "" Then .Fields("VL_MINIMO_RETENCAO_IRRF_PF").Value = CDbl(item.VL_MINIMO_RETENCAO_IRRF_PF)

                    ' These columns are named differently from the properties: AL_TRIBUTOS_NF maps
                    ' to NR_ALIQUOTA_TRIBUTOS_NF, and NR_PERCENTUAL_LUCRO (below) maps to
                    ' NR_LUCRO_ESTIMADO.
                    If Trim(item.AL_TRIBUTOS_NF) <> "" Then .Fields("NR_ALIQUOTA_TRIBUTOS_NF").Value = CDbl(item.AL_TRIBUTOS_NF)
                    If Trim(item.AL_TRIBUTOS_NF_IMPORTACAO) <> "" Then .Fields("NR_ALIQUOTA_TRIBUTOS_NF_IMPORTACAO").Value = CDbl(item.AL_TRIBUTOS_NF_IMPORTACAO)

                    If Trim(item.NR_PERCENTUAL_LUCRO) <> "" Then .Fields("NR_LUCRO_ESTIMADO").Value = CDbl(item.NR_PERCENTUAL_LUCRO)


                    ' The X_ flag columns are always written, with no blank check, so every import
                    ' replaces their stored values.
                    .Fields("X_INCENTIVO_FISCAL").Value = item.X_INCENTIVO_FISCAL
                    .Fields("X_SERVICO").Value = item.X_SERVICO
                    .Fields("X_RETEM_IRRF").Value = item.X_RETEM_IRRF
                    .Fields("X_RETEM_INSS").Value = item.X_RETEM_INSS
                    .Fields("X_RETEM_COFINS").Value = item.X_RETEM_COFINS
                    .Fields("X_RETEM_PIS").Value = item.X_RETEM_PIS
                    .Fields("X_RETEM_CSSL").Value = item.X_RETEM_CSSL
                    .Fields("X_ISENTO_COFINS").Value = item.X_ISENTO_COFINS
                    .Fields("X_ISENTO_PIS").Value = item.X_ISENTO_PIS
                    .Fields("X_RETEM_ISS").Value = item.X_RETEM_ISS
                    .Fields("X_EXIBIR_PDV").Value = item.X_EXIBIR_PDV


                    ' Each item is saved by its own Update. If a later item fails, the rows
                    ' already written are not undone by this procedure.
                    .Update()
                Next

                ' Closes the recordset left open by the last iteration; with an empty list nothing
                ' was opened and the check skips Close.
                If .State = ObjectStateEnum.adStateOpen Then .Close()
                TbGravar_Dados = Nothing
            End With

        Catch ex As Exception
            ' The error text includes the procedure name, taken by reflection, so the log shows
            ' which import step failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
            ' ADO refuses to Close a recordset with an AddNew or edit still pending, so the edit
            ' is cancelled first.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = ObjectStateEnum.adStateOpen Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same insert-or-update pattern for TBL_MATERIAIS_TIPO_ITEM, keyed by the text code
    ''' CD_TIPOITEM. Both columns are always written, and no registration or update dates are kept.
    ''' </summary>
    Private Sub Gravar_Materiais_Tipo_Item()
        Try
            TbGravar_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Gravando Tipo Item Materiais."
            Application.DoEvents()

            Dim sSQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item In Lista_Produtos_Tipo_Item

                    If .State = ObjectStateEnum.adStateOpen Then .Close()
                    ' The key is quoted and any single quote is doubled, so a code such as A'B
                    ' reaches the query as 'A''B'.
                    sSQL = Montar_SQL_Gravar("TBL_MATERIAIS_TIPO_ITEM", "CD_TIPOITEM = '" & Replace(item.CD_TIPOITEM, "'", "''") & "'", False)
                    .Open(sSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    sSQL = String.Empty

                    ' Without a match a new row is added; otherwise the existing row's description
                    ' is replaced.
                    If .RecordCount <= 0 Then .AddNew()
                    .Fields("CD_TIPOITEM").Value = item.CD_TIPOITEM
                    .Fields("DS_TIPOITEM").Value = item.DS_TIPOITEM

                    .Update()
                Next

                If .State = ObjectStateEnum.adStateOpen Then .Close()
                ' Releases the recordset reference so the next import step starts with a new one.
                TbGravar_Dados = Nothing
            End With

        Catch ex As Exception
            ' The value 1 is adStateOpen. Here cleanup runs before Trata_Erros, whereas
            ' Gravar_Materiais reports the error first.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

#End Region

End Class
