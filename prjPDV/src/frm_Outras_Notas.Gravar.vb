' Validates the note form's fields, then inserts or updates the matching row of TBL_NOTAS_EMITIDAS
' through the TbNotaEmitida ADODB recordset. Field checks only mark bad controls on
' frm_Principal.ErrorProvider, and one Verifica_ErrorProvider gate acts on all of those marks
' together. The date-limit, period and transfer checks instead end the save at once. After Update,
' the note's code is written back to lbl_Cod and the note is reloaded with Localizar. Additional
' values and tax rules are then recomputed, and GravarMD5 is run for the row. Any exception goes
' to one handler that cancels pending recordset edits and reports through Trata_Erros.
#Region "Imports"

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports ADODB
Imports System.ComponentModel.DataAnnotations
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports System.Drawing.Printing
Imports Mivorio.Tools
Imports nMivorio.Configuracoes
Imports System.Windows.Forms
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial

#End Region

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Rotina de Atualizar Dados"

#Region "Gravar"

    ''' <summary>
    ''' Saves the current note. A numeric code in lbl_Cod means update, and any other text means
    ''' insert. Each status-bar message is followed by Application.DoEvents, so the text is painted
    ''' while the UI thread stays busy with the lookups.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)

        Try

            ' The check sits inside the method, so a disabled save button blocks every caller of
            ' Gravar, not only the button click.
            If Me.btn_Salvar.Enabled = False Then
                Exit Sub
            End If

            ' Queues a TAB keystroke so that focus moves off the control being edited. The
            ' keystroke is processed when messages are pumped, for example by the DoEvents calls
            ' below.
            SendKeys.Send("{TAB}")

            ' Formata_Campos runs before any check, so every test below reads the texts it has
            ' reformatted.
            Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            '-- Verificações Tela Principal

            'TIPO DOCTO
            If Not IsNumeric(txt_TipoDoc.Text) Then
                ' The required-field checks do not exit. Each failure only tags its control on the
                ' shared ErrorProvider, so the user sees every problem at once when the gate
                ' further down runs.
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_TipoDoc, "Código do Tipo de Documento é Obrigatório.")
            End If

            'ENTIDADE

            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Entidade, "Código do Fornecedor é Obrigatório.")
            End If

            'FILIAL
            If Not IsNumeric(ed_Filial.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.ed_Filial, "Código da Filial é Obrigatório.")
            End If

            'CARTEIRA
            If Not IsNumeric(txt_Carteira.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

            'Tipo NFE
            If Not IsNumeric(txt_Tipo_NFe.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Tipo_NFe, "Tipo de NF-e é Obrigatório.")
            End If

            'Finalidade NFE
            If Not IsNumeric(txt_Finalidade_NFe.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Finalidade_NFe, "Finalidade da NF-e é Obrigatório.")
            End If

            'Forma Pagamento
            If Not IsNumeric(txt_FrPagto.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
            End If

            'DATA DE EMISSÃO
            If Not IsDate(txt_DtEmissao.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtEmissao, "A Data de Emissão é Obrigatório.")
            End If

            'FRETE
            If Not IsNumeric(txt_Frete.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Frete, "Código do Frete é Obrigatório.")
            End If

            'Serie
            If Not IsNumeric(txt_SerieNF.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Código da Série da NF é Obrigatório.")
            End If

            ' This runs in addition to the numeric check above. A series that Valida_Serie_Inativa
            ' does not accept is flagged on the same control.
            If Not Valida_Serie_Inativa(txt_SerieNF.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Série Inativa, selecione outra.")
            End If

            'Finalidade NFe x Indicador de Presença

            If (Trim(txt_Finalidade_NFe.Text) = "2" Or Trim(txt_Finalidade_NFe.Text) = "3") And _
              cmb_Nr_Ind_Pres.SelectedIndex <> 0 Or _
              Trim(txt_Finalidade_NFe.Text) <> "2" And Trim(txt_Finalidade_NFe.Text) <> "3" And _
              cmb_Nr_Ind_Pres.SelectedIndex = 0 Then
                ' And binds tighter than Or, so the condition above reads: (purpose 2 or 3 and
                ' indicator index not 0) or (purpose neither 2 nor 3 and index 0). Example:
                ' purpose "1" with index 0 is flagged, purpose "2" with index 0 passes, and
                ' purpose "3" with index 1 is flagged.
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Finalidade_NFe, "Divergência entre Finalidade e Indicador de Presença.")
            End If


            ' This runs only when the emission date parses. If Verifica_Dias_Alterar_Dados returns
            ' False, the save ends here without reaching the error gate or its message.
            If IsDate(Me.txt_DtEmissao.Text) Then
                If Not Verifica_Dias_Alterar_Dados(Me, Me.txt_DtEmissao.Text) Then
                    Exit Sub
                End If
            End If

            ' With Nr_Metodo_Periodo_Contabil equal to 0, the period is checked against the
            ' emission date. Any other value checks it against the launch date. A True result from
            ' Get_Situacao_Periodo_Contabil_Fiscal ends the save immediately.
            If Nr_Metodo_Periodo_Contabil = 0 Then

                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) Then
                    Exit Sub
                End If

            Else

                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtLancamento.Text) Then
                    Exit Sub
                End If

            End If

            ' Both texts are converted to numbers implicitly, so a non-numeric total raises a
            ' conversion error that lands in the Catch. Example: products 100 and discount 150
            ' flags the discount. With products 0, the discount is not compared at all.
            If ed_VlProdutos.Text > 0 Then
                If CDbl(Me.txt_VlDesconto.Text) > CDbl(ed_VlProdutos.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
                End If
            End If

            ' When X_Data_Hora_Saida_NF is set, an empty or invalid exit date or time is filled
            ' from Busca_DataHora_Servidor. The column is therefore not written as null when the
            ' user leaves it blank.
            If X_Data_Hora_Saida_NF = True Then
                If Not IsDate(Me.txt_DtSaida.Text) Then
                    Me.txt_DtSaida.Text = Busca_DataHora_Servidor(1)
                End If

                If Not IsDate(Me.txt_Hora_Saida.Text) Then
                    Me.txt_Hora_Saida.Text = Busca_DataHora_Servidor(3)
                End If
            End If

            ' Both texts must be numeric, because the NF-e type is compared with 3 and the series
            ' code is concatenated into the SQL filter. For type 3, a series whose
            ' X_CONTINGENCIA_SCAN lookup is not true is flagged.
            If IsNumeric(txt_Tipo_NFe.Text) And IsNumeric(txt_SerieNF.Text) Then
                If txt_Tipo_NFe.Text = 3 Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Série Contingência SCAN."
                    Application.DoEvents()
                    If Not Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONTINGENCIA_SCAN", "TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = " & txt_SerieNF.Text, "", "", False) Then
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Código da Série da NF não pode ser Utilizada para Contingêcia SCAN.")
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            Application.DoEvents()

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento [Devolução]."
            Application.DoEvents()

            ' The lookup stays an empty string when the document type is not numeric.
            Dim Cd_Tipo_Devolucao As String = ""
            If IsNumeric(txt_TipoDoc.Text) Then
                Cd_Tipo_Devolucao = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_TIPO_DEVOLUCAO", "TBL_TIPO_DOCUMENTOS", "(CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")", "", "", False)
            End If

            ' A missing or non-numeric return type becomes 0, which the code treats as "not a
            ' return". The transporter rule below then applies, and no Case of the Select Case on
            ' the link columns matches.
            If Not IsNumeric(Cd_Tipo_Devolucao) Then
                Cd_Tipo_Devolucao = 0
            End If

            ' Only for non-return documents, and only when Cod_Tipo_Empresa is 5, do the
            ' transporter and vehicle codes become required.
            If Cd_Tipo_Devolucao <= 0 Then
                If Cod_Tipo_Empresa = 5 Then
                    If Not IsNumeric(txt_Transportador.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Transportador, "Código do Transportador é Obrigatório.")
                    End If

                    If Not IsNumeric(txt_Veiculo.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Veiculo, "Código do Veículo é Obrigatório.")
                    End If
                End If

            End If

            ' Verifica_Ordem_Compra runs before the gate, so any error it marks on the
            ' ErrorProvider is included in that check.
            Verifica_Ordem_Compra()

            ' This is the single gate for the flags set above. If one remains, the user is warned,
            ' focus is moved by Seta_Foco_Erro and nothing is written. The SQL filters below
            ' concatenate the type, entity and branch texts, so they depend on this gate having
            ' stopped non-numeric values.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento é Transferência."
            Application.DoEvents()

            Dim Eh_Transferencia As String

            ' For a transfer document type, the first 10 characters of the entity's NR_CPFCNPJ are
            ' compared with those of the branch's. Here Eh_Transferencia holds the branch's
            ' number. Values that differ only after the 10th character pass. A difference within
            ' the first 10 shows the message and ends the save.
            If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_TRANSFERENCIA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando CNPJ Entidade."
                Application.DoEvents()
                Dim NrCPFCNPJ_Entidade As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "SEL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text, "", "", False)
                frm_Principal.st_Status.Text = "Aguarde... Verificando CNPJ Filial."
                Application.DoEvents()
                Eh_Transferencia = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_FILIAL = " & ed_Filial.Text & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

                If Mid(NrCPFCNPJ_Entidade, 1, 10) <> Mid(Eh_Transferencia, 1, 10) Then
                    MsgBox("TRANSFERÊNCIA SÓ PODE SER FEITA ENTRE FILIAIS DO MESMO GRUPO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento [Simples Remessa]."
            Application.DoEvents()
            Dim X_Simples_Remessa As String

            ' X_Simples_Remessa is kept as a String and converted to Boolean where it is tested
            ' below.
            X_Simples_Remessa = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_SIMPLES_REMESSA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
            Application.DoEvents()
            Loading_Inicia()

            With TbNotaEmitida

                Dim SQL As String = ""

                ' State 1 is adStateOpen. Closing first lets the same recordset object be reopened
                ' for this note.
                If .State = 1 Then
                    .Close()
                End If

                ' Without a code, the filter CD_NOTA = 0 opens the recordset that AddNew then
                ' appends the new row to.
                If IsNumeric(lbl_Cod.Text) Then
                    SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")"
                Else
                    SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = 0)"
                End If

                ' This uses a dynamic cursor with pessimistic locking, so the provider locks the
                ' row once editing starts until Update or CancelUpdate.
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                SQL = String.Empty

                ' Only new rows get the creator in CD_USUARIO and CD_ORIGEM_DADOS 0. CD_USUARIOAT
                ' is overwritten with the current user on every save.
                If Not IsNumeric(lbl_Cod.Text) Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_ORIGEM_DADOS").Value = 0
                End If

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                .Fields("CD_STATUS").Value = ed_Status.Text

                .Fields("CD_EMPRESA").Value = Codigo_Empresa
                .Fields("CD_ENTIDADE").Value = txt_Entidade.Text
                .Fields("CD_FILIAL").Value = ed_Filial.Text
                .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
                .Fields("CD_TIPODOCUMENTO").Value = txt_TipoDoc.Text
                .Fields("CD_SERIE_NF").Value = txt_SerieNF.Text
                ' The optional lookups share one pattern: a numeric code is stored, and anything
                ' else, blank included, writes DBNull. Clearing a field on the form therefore also
                ' clears its column.
                If IsNumeric(txt_Transportador.Text) Then
                    .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
                Else
                    .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
                End If
                If IsNumeric(txt_Transportador_Redespacho.Text) Then
                    .Fields("CD_TRANSPORTADOR_REDESPACHO").Value = txt_Transportador_Redespacho.Text
                Else
                    .Fields("CD_TRANSPORTADOR_REDESPACHO").Value = DBNull.Value
                End If
                If IsNumeric(txt_Veiculo.Text) Then
                    .Fields("CD_VEICULO").Value = txt_Veiculo.Text
                Else
                    .Fields("CD_VEICULO").Value = DBNull.Value
                End If

                If IsNumeric(txt_tomador_Frete.Text) Then
                    .Fields("CD_TOMADOR_FRETE").Value = txt_tomador_Frete.Text
                Else
                    .Fields("CD_TOMADOR_FRETE").Value = DBNull.Value
                End If

                If Trim(Me.txt_NrOrdemCompra.Text) <> "" Then
                    .Fields("NR_ORDEM_COMPRA").Value = Me.txt_NrOrdemCompra.Text
                Else
                    .Fields("NR_ORDEM_COMPRA").Value = DBNull.Value
                End If

                ' Simple-remittance documents store the linked note in
                ' CD_NOTA_FATURAMENTO_IMPORTADA. The Select Case below runs afterwards and can
                ' overwrite that same column.
                If X_Simples_Remessa Then
                    If IsNumeric(ed_Lancamento_Faturamento.Text) Then
                        .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = ed_Lancamento_Faturamento.Text
                    Else
                        .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = DBNull.Value
                    End If
                End If

                ' The return type decides which column receives ed_Lancamento_Faturamento. Types 1
                ' and 2 use the billing-note column, and types 3 and 4 use the entry-note column.
                ' For types 5 and 6 the column depends on Ds_Origem_Nota_Devolucao. Any other
                ' value, 0 included, leaves all link columns untouched.
                Select Case Cd_Tipo_Devolucao
                    Case 1, 2
                        If IsNumeric(ed_Lancamento_Faturamento.Text) Then
                            .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = ed_Lancamento_Faturamento.Text
                        Else
                            .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = DBNull.Value
                        End If
                    Case 3, 4
                        If IsNumeric(ed_Lancamento_Faturamento.Text) Then
                            .Fields("CD_NOTA_ENTRADA_IMPORTADA").Value = ed_Lancamento_Faturamento.Text
                        Else
                            .Fields("CD_NOTA_ENTRADA_IMPORTADA").Value = DBNull.Value
                        End If
                    Case 5, 6
                        ' A blank origin writes nothing. "NFV" goes to
                        ' CD_NOTA_FATURAMENTO_IMPORTADA, and any other origin goes to
                        ' CD_NOTA_IMPORTADA.
                        If Trim(Ds_Origem_Nota_Devolucao) <> "" Then
                            If Ds_Origem_Nota_Devolucao = "NFV" Then
                                If IsNumeric(ed_Lancamento_Faturamento.Text) Then
                                    .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = ed_Lancamento_Faturamento.Text
                                Else
                                    .Fields("CD_NOTA_FATURAMENTO_IMPORTADA").Value = DBNull.Value
                                End If
                            Else
                                If IsNumeric(ed_Lancamento_Faturamento.Text) Then
                                    .Fields("CD_NOTA_IMPORTADA").Value = ed_Lancamento_Faturamento.Text
                                Else
                                    .Fields("CD_NOTA_IMPORTADA").Value = DBNull.Value
                                End If
                            End If
                        End If
                End Select

                ' These columns are assigned directly because their texts passed the
                ' required-field checks above.
                .Fields("CD_FRETE").Value = txt_Frete.Text

                .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text

                If IsDate(txt_DtLancamento.Text) Then
                    .Fields("DT_LANCAMENTO").Value = txt_DtLancamento.Text
                Else
                    .Fields("DT_LANCAMENTO").Value = DBNull.Value
                End If

                If IsDate(txt_Hora_Saida.Text) Then
                    .Fields("HR_SAIDA").Value = txt_Hora_Saida.Text
                Else
                    .Fields("HR_SAIDA").Value = DBNull.Value
                End If

                If IsDate(txt_DtSaida.Text) Then
                    .Fields("DT_SAIDA").Value = txt_DtSaida.Text
                Else
                    .Fields("DT_SAIDA").Value = DBNull.Value
                End If

                If Trim(txt_Especie.Text) <> "" Then
                    .Fields("DS_ESPECIE").Value = txt_Especie.Text
                Else
                    .Fields("DS_ESPECIE").Value = DBNull.Value
                End If

                If Trim(txt_Marca.Text) <> "" Then
                    .Fields("DS_MARCA").Value = txt_Marca.Text
                Else
                    .Fields("DS_MARCA").Value = DBNull.Value
                End If

                If Trim(txt_Local_Embarque.Text) <> "" Then
                    .Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value = txt_Local_Embarque.Text
                Else
                    .Fields("DS_LOCAL_EMBARQUE_EXPORTACAO").Value = DBNull.Value
                End If
                If Trim(txt_UF_Embarque.Text) <> "" Then
                    .Fields("DS_UF_EMBARQUE_EXPORTACAO").Value = txt_UF_Embarque.Text
                Else
                    .Fields("DS_UF_EMBARQUE_EXPORTACAO").Value = DBNull.Value
                End If

                If IsNumeric(txt_OBSSped.Text) Then
                    .Fields("CD_MENSAGEM").Value = txt_OBSSped.Text
                Else
                    .Fields("CD_MENSAGEM").Value = DBNull.Value
                End If

                .Fields("DS_OBS").Value = txt_OBS.Text

                ' CDbl raises an error on blank or non-numeric text. The save then ends in the
                ' Catch, and the pending changes are cancelled.
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_QtdeVolumes.Text)

                .Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)

                .Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)

                .Fields("VL_FRETE_FOB").Value = CDbl(txt_VlFrete_FOB.Text)

                ' The document number and NF-e key are written only under X_Digitacao_Retroativa
                ' and only when numeric. A non-numeric entry leaves the stored value as it is
                ' rather than clearing it.
                If X_Digitacao_Retroativa Then
                    If IsNumeric(Me.ed_Documento.Text) Then
                        .Fields("NR_DOCUMENTO").Value = Me.ed_Documento.Text
                    End If

                    If IsNumeric(Me.ed_NFE.Text) Then
                        .Fields("NR_CHAVE_NFE").Value = Me.ed_NFE.Text
                    End If
                End If

                If Trim(txt_Especie.Text) <> "" Then
                    .Fields("DS_ESPECIE").Value = txt_Especie.Text
                Else
                    .Fields("DS_ESPECIE").Value = DBNull.Value
                End If

                If Trim(txt_Marca.Text) <> "" Then
                    .Fields("DS_MARCA").Value = txt_Marca.Text
                Else
                    .Fields("DS_MARCA").Value = DBNull.Value
                End If

                If Trim(txt_Lacres.Text) <> "" Then
                    .Fields("DS_LACRES").Value = txt_Lacres.Text
                Else
                    .Fields("DS_LACRES").Value = DBNull.Value
                End If

                If Trim(txt_NrVolumes.Text) <> "" Then
                    .Fields("DS_NUMERACAO_VOLUMES").Value = txt_NrVolumes.Text
                Else
                    .Fields("DS_NUMERACAO_VOLUMES").Value = DBNull.Value
                End If

                If Trim(txt_NrOrdemCarregamento.Text) <> "" Then
                    .Fields("NR_ORDEM_CARREGAMENTO").Value = txt_NrOrdemCarregamento.Text
                Else
                    .Fields("NR_ORDEM_CARREGAMENTO").Value = DBNull.Value
                End If

                .Fields("NR_FINALIDADE_NFE").Value = txt_Finalidade_NFe.Text

                .Fields("NR_TIPO_NFE").Value = txt_Tipo_NFe.Text


                ' The first character of each combo's text is stored as its code. An empty combo
                ' text makes Substring throw, which sends the save to the Catch.
                .Fields("NR_IND_PRES").Value = cmb_Nr_Ind_Pres.Text.Substring(0, 1)

                .Fields("NR_DESTINO_OPERACAO").Value = cmb_Nr_Destino_Operacao.Text.Substring(0, 1)

                ' The freight, insurance, other, discount and additional amounts are written only
                ' when X_Alterou_Valores is set. Otherwise these columns are not assigned on this
                ' save.
                If X_Alterou_Valores Then
                    .Fields("VL_FRETEAP").Value = CDbl(txt_VlFrete_Conhecimento.Text)
                    .Fields("VL_FRETE").Value = CDbl(txt_VlFrete_NF.Text)
                    .Fields("VL_SEGURO").Value = CDbl(txt_VlSeguro.Text)
                    .Fields("VL_OUTRAS").Value = CDbl(txt_VlOutras.Text)
                    .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                    .Fields("VL_TOTAL_ADICIONAL_RATEAR").Value = CDbl(txt_VlAdicionalUnitario.Text)
                End If

                If IsNumeric(txt_TabelaContabil.Text) Then
                    .Fields("CD_TABELA_CONTABIL").Value = txt_TabelaContabil.Text
                Else
                    .Fields("CD_TABELA_CONTABIL").Value = DBNull.Value
                End If

                frm_Principal.st_Status.Text = "Aguarde.. Pesquisando se Filial Possui Inscrição ST."
                Application.DoEvents()
                ' NR_IE_ST is recomputed from the entity, company and branch on every save rather
                ' than read from the form.
                .Fields("NR_IE_ST").Value = Get_IE_ST_Entidade(txt_Entidade.Text, Codigo_Empresa, ed_Filial.Text, Me)

                If X_Estoque_Futuro Then
                    .Fields("X_ESTOQUE_FUTURO").Value = 1
                Else
                    .Fields("X_ESTOQUE_FUTURO").Value = 0
                End If

                ' The delivery-address item is written only when it is positive, so 0 leaves the
                ' column unassigned.
                If Nr_Item_Endereco_Entrega_Outras_NF > 0 Then
                    .Fields("NR_ITEM_ENDERECO_ENTREGA_OUTRAS_NF").Value = Nr_Item_Endereco_Entrega_Outras_NF
                End If

                ' DT_ATUALIZACAO takes its timestamp from Busca_DataHora_Servidor rather than from
                ' the local clock.
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                ' Update posts the row. For a new row, the CD_NOTA value is then read back from
                ' this same recordset below.
                .Update()

            End With

            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."
            Application.DoEvents()

            If Not IsNumeric(lbl_Cod.Text) Then

                ' The new code is copied into lbl_Cod and txt_Codigo, so the later steps and the
                ' next save treat this note as an update.
                lbl_Cod.Text = TbNotaEmitida.Fields("CD_NOTA").Value
                txt_Codigo.Text = lbl_Cod.Text
                Codigo_Pesquisado = CLng(lbl_Cod.Text)

                Localizar()

            Else

                Codigo_Pesquisado = CLng(lbl_Cod.Text)

                Localizar()

            End If

            ' The note has just been reloaded by Localizar. The additional unit values and the tax
            ' rules (Verifica_Regra_Impostos with 2) are then applied for lbl_Cod, and the note is
            ' reloaded again so the form shows their results.
            Atualiza_Valor_Unitario_Adicional()

            Verifica_Regra_Impostos(Me, lbl_Cod.Text, 2)

            Codigo_Pesquisado = CLng(lbl_Cod.Text)

            Localizar()

            ' GravarMD5 runs after every write this method makes to the note, using a filter built
            ' from Codigo_Pesquisado.
            GravarMD5(String.Format("CD_NOTA = {0} ", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS", "")

            ' The reset ensures a delivery address chosen for this note is not carried into the
            ' next save. It is skipped when an error occurs.
            Nr_Item_Endereco_Entrega_Outras_NF = 0

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Discards pending field changes on TbNotaEmitida so a failed save does not leave the
            ' row in edit mode. A closed recordset or one with no current row has none.
            If TbNotaEmitida.State = 1 AndAlso Not TbNotaEmitida.EOF Then TbNotaEmitida.CancelUpdate()
            ' If an exception is raised after Update, the row stays saved and only the steps that
            ' follow are skipped. A failure before Update writes nothing.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

#End Region

#End Region

End Class
