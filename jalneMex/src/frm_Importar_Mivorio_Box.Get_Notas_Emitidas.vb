' Loads every row of DBO.TBL_NOTAS_EMITIDAS through the CnBanco_Box connection into the form's
' Lista_Notas_Emitidas as Notas_Emitidas_QE objects. Each object is stamped with the form's
' Codigo_Empresa and Codigo_Filial instead of values from the row. Reading goes through an ADODB
' client-side recordset kept in the shared field TbPesquisa_Dados. Before querying, the method
' writes a status message and pumps the message loop. Columns holding DBNull are skipped, so the
' property keeps the default of a newly created object. Any exception closes the recordset if it
' is still open and is passed to Trata_Erros along with the method name.
#Region "Imports"

Imports ADODB
Imports System.Data.SqlClient

Imports QAssinador.nMivorioAssinador
Imports QAssinador.nMivorioAssinador.Cls_Assinador


Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio_NFe
Imports Mivorio.SATCFe.Entidades
Imports Mivorio.SATCFe.Repositorio
Imports Mivorio.Empresarial.Negocios
Imports nMivorio.Utils.Util
Imports Mivorio.GeradorArquivoTexto

Imports nMivorio.Entities.Operacoes
Imports nMivorio.Entities
Imports nMivorio.Repositorio

#End Region

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Replaces Lista_Notas_Emitidas with one entry per table row, in recordset order; relies on
    ''' CnBanco_Box being usable as the recordset's connection when called.
    ''' </summary>
    Private Sub Get_Notas_Emitidas()
        Try

            ' Created before the loop and renewed after each Add, so each list entry is its own
            ' object holding only its own row's values.
            Dim Notas_Emitidas_QE_ As New Notas_Emitidas_QE

            ' Earlier list contents are discarded on every call; if an exception occurs mid-loop,
            ' the list keeps the rows already added.
            Lista_Notas_Emitidas = New List(Of Notas_Emitidas_QE)
            TbPesquisa_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas - PE."
            ' Lets the form repaint the status text before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Dim SQL As String = ""

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box 'configura a propriedade ActiveConnection do Recordset
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' guard below depends on; a server-side cursor can report -1 there.
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS"
                .Open(SQL, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                ' Clearing SQL here has no effect on the open recordset, which already holds its
                ' results.
                SQL = String.Empty

                ' With zero rows the loop is skipped, the recordset is still closed, and the list
                ' stays empty.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' CD_LANCAMENTO is read without a DBNull check, unlike the other columns,
                        ' so a null here goes to the Catch instead of being skipped.
                        Notas_Emitidas_QE_.CD_LANCAMENTO = (.Fields("CD_LANCAMENTO").Value)
                        ' Company and branch come from the form's current values, not the row, so
                        ' every entry from one call shares the same pair.
                        Notas_Emitidas_QE_.CD_EMPRESA = (Codigo_Empresa)
                        Notas_Emitidas_QE_.CD_FILIAL = (Codigo_Filial)

                        ' Each optional column follows the same pattern: a DBNull value leaves the
                        ' property untouched, and any other value is assigned with VB's implicit
                        ' conversion to the property's type; a value that cannot convert throws
                        ' and ends the load.
                        If Not IsDBNull(.Fields("NR_OPERACAO").Value) Then Notas_Emitidas_QE_.NR_OPERACAO = (.Fields("NR_OPERACAO").Value)

                        If Not IsDBNull(.Fields("CD_ENTIDADE").Value) Then Notas_Emitidas_QE_.CD_ENTIDADE = (.Fields("CD_ENTIDADE").Value)
                        If Not IsDBNull(.Fields("CD_TRANSPORTADOR").Value) Then Notas_Emitidas_QE_.CD_TRANSPORTADOR = (.Fields("CD_TRANSPORTADOR").Value)
                        If Not IsDBNull(.Fields("CD_CARTEIRA").Value) Then Notas_Emitidas_QE_.CD_CARTEIRA = (.Fields("CD_CARTEIRA").Value)
                        If Not IsDBNull(.Fields("CD_FORMA_PAGAMENTO").Value) Then Notas_Emitidas_QE_.CD_FORMA_PAGAMENTO = (.Fields("CD_FORMA_PAGAMENTO").Value)
                        If Not IsDBNull(.Fields("CD_FRETE").Value) Then Notas_Emitidas_QE_.CD_FRETE = (.Fields("CD_FRETE").Value)
                        If Not IsDBNull(.Fields("CD_STATUS").Value) Then Notas_Emitidas_QE_.CD_STATUS = (.Fields("CD_STATUS").Value)
                        If Not IsDBNull(.Fields("CD_STATUS_NFE_RETORNO").Value) Then Notas_Emitidas_QE_.CD_STATUS_NFE_RETORNO = (.Fields("CD_STATUS_NFE_RETORNO").Value)
                        If Not IsDBNull(.Fields("CD_SERIE_NF").Value) Then Notas_Emitidas_QE_.CD_SERIE_NF = (.Fields("CD_SERIE_NF").Value)

                        ' Date and time columns are copied as-is, with no formatting or time-zone
                        ' handling.
                        If Not IsDBNull(.Fields("DT_EMISSAO").Value) Then Notas_Emitidas_QE_.DT_EMISSAO = (.Fields("DT_EMISSAO").Value)
                        If Not IsDBNull(.Fields("DT_SAIDA").Value) Then Notas_Emitidas_QE_.DT_SAIDA = (.Fields("DT_SAIDA").Value)
                        If Not IsDBNull(.Fields("HR_SAIDA").Value) Then Notas_Emitidas_QE_.HR_SAIDA = (.Fields("HR_SAIDA").Value)


                        If Not IsDBNull(.Fields("DS_ESPECIE").Value) Then Notas_Emitidas_QE_.DS_ESPECIE = (.Fields("DS_ESPECIE").Value)
                        If Not IsDBNull(.Fields("DS_MARCA").Value) Then Notas_Emitidas_QE_.DS_MARCA = (.Fields("DS_MARCA").Value)
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Notas_Emitidas_QE_.DS_OBS = (.Fields("DS_OBS").Value)
                        If Not IsDBNull(.Fields("DS_STATUS_RETORNO_NFE").Value) Then Notas_Emitidas_QE_.DS_STATUS_RETORNO_NFE = (.Fields("DS_STATUS_RETORNO_NFE").Value)
                        If Not IsDBNull(.Fields("DS_DIGEST_VALUE_NFE").Value) Then Notas_Emitidas_QE_.DS_DIGEST_VALUE_NFE = (.Fields("DS_DIGEST_VALUE_NFE").Value)
                        If Not IsDBNull(.Fields("DT_GERACAO_NSU").Value) Then Notas_Emitidas_QE_.DT_GERACAO_NSU = (.Fields("DT_GERACAO_NSU").Value)

                        If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then Notas_Emitidas_QE_.NR_DOCUMENTO = (.Fields("NR_DOCUMENTO").Value)
                        If Not IsDBNull(.Fields("NR_COMPOE_CHAVE_NFE").Value) Then Notas_Emitidas_QE_.NR_COMPOE_CHAVE_NFE = (.Fields("NR_COMPOE_CHAVE_NFE").Value)
                        If Not IsDBNull(.Fields("NR_NSU").Value) Then Notas_Emitidas_QE_.NR_NSU = (.Fields("NR_NSU").Value)
                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then Notas_Emitidas_QE_.NR_PLACA = (.Fields("NR_PLACA").Value)
                        If Not IsDBNull(.Fields("NR_QUANTIDADE").Value) Then Notas_Emitidas_QE_.NR_QUANTIDADE = (.Fields("NR_QUANTIDADE").Value)
                        If Not IsDBNull(.Fields("NR_PESO_BRUTO").Value) Then Notas_Emitidas_QE_.NR_PESO_BRUTO = (.Fields("NR_PESO_BRUTO").Value)
                        If Not IsDBNull(.Fields("NR_PESO_LIQUIDO").Value) Then Notas_Emitidas_QE_.NR_PESO_LIQUIDO = (.Fields("NR_PESO_LIQUIDO").Value)
                        If Not IsDBNull(.Fields("NR_LOTE_NFE").Value) Then Notas_Emitidas_QE_.NR_LOTE_NFE = (.Fields("NR_LOTE_NFE").Value)
                        If Not IsDBNull(.Fields("NR_RECIBO_NFE").Value) Then Notas_Emitidas_QE_.NR_RECIBO_NFE = (.Fields("NR_RECIBO_NFE").Value)
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then Notas_Emitidas_QE_.NR_CHAVE_NFE = (.Fields("NR_CHAVE_NFE").Value)
                        If Not IsDBNull(.Fields("NR_PROTOCOLO_NFE").Value) Then Notas_Emitidas_QE_.NR_PROTOCOLO_NFE = (.Fields("NR_PROTOCOLO_NFE").Value)

                        ' Monetary columns are copied straight across; a null leaves the
                        ' property's default, which for a numeric type is zero rather than
                        ' "missing".
                        If Not IsDBNull(.Fields("VL_FRETE").Value) Then Notas_Emitidas_QE_.VL_FRETE = (.Fields("VL_FRETE").Value)
                        If Not IsDBNull(.Fields("VL_SEGURO").Value) Then Notas_Emitidas_QE_.VL_SEGURO = (.Fields("VL_SEGURO").Value)
                        If Not IsDBNull(.Fields("VL_OUTRAS").Value) Then Notas_Emitidas_QE_.VL_OUTRAS = (.Fields("VL_OUTRAS").Value)
                        If Not IsDBNull(.Fields("VL_DESCONTO").Value) Then Notas_Emitidas_QE_.VL_DESCONTO = (.Fields("VL_DESCONTO").Value)


                        If Not IsDBNull(.Fields("CD_VEICULO").Value) Then Notas_Emitidas_QE_.CD_VEICULO = (.Fields("CD_VEICULO").Value)

                        If Not IsDBNull(.Fields("NR_FINALIDADE_NFE").Value) Then Notas_Emitidas_QE_.NR_FINALIDADE_NFE = (.Fields("NR_FINALIDADE_NFE").Value)
                        If Not IsDBNull(.Fields("NR_TIPO_NFE").Value) Then Notas_Emitidas_QE_.NR_TIPO_NFE = (.Fields("NR_TIPO_NFE").Value)

                        If Not IsDBNull(.Fields("DT_PROTOCOLO_NFE").Value) Then Notas_Emitidas_QE_.DT_PROTOCOLO_NFE = (.Fields("DT_PROTOCOLO_NFE").Value)
                        If Not IsDBNull(.Fields("NR_AMBIENTE_NFE").Value) Then Notas_Emitidas_QE_.NR_AMBIENTE_NFE = (.Fields("NR_AMBIENTE_NFE").Value)
                        If Not IsDBNull(.Fields("DS_VERSAO_NFE").Value) Then Notas_Emitidas_QE_.DS_VERSAO_NFE = (.Fields("DS_VERSAO_NFE").Value)
                        If Not IsDBNull(.Fields("DS_MOTIVO_CANCELAMENTO").Value) Then Notas_Emitidas_QE_.DS_MOTIVO_CANCELAMENTO = (.Fields("DS_MOTIVO_CANCELAMENTO").Value)

                        ' The NFS-e columns are read for every row, whatever the value of
                        ' NR_TIPO_NFE or NR_FINALIDADE_NFE.
                        If Not IsDBNull(.Fields("NR_PROTOCOLO_NFSE").Value) Then Notas_Emitidas_QE_.NR_PROTOCOLO_NFSE = (.Fields("NR_PROTOCOLO_NFSE").Value)
                        If Not IsDBNull(.Fields("DT_PROTOCOLO_NFSE").Value) Then Notas_Emitidas_QE_.DT_PROTOCOLO_NFSE = (.Fields("DT_PROTOCOLO_NFSE").Value)
                        If Not IsDBNull(.Fields("CD_STATUS_NFSE").Value) Then Notas_Emitidas_QE_.CD_STATUS_NFSE = (.Fields("CD_STATUS_NFSE").Value)
                        If Not IsDBNull(.Fields("DS_VERIFICACAO_NFSE").Value) Then Notas_Emitidas_QE_.DS_VERIFICACAO_NFSE = (.Fields("DS_VERIFICACAO_NFSE").Value)
                        If Not IsDBNull(.Fields("DT_EMISSAO_NFSE").Value) Then Notas_Emitidas_QE_.DT_EMISSAO_NFSE = (.Fields("DT_EMISSAO_NFSE").Value)
                        If Not IsDBNull(.Fields("NR_NUMERO_NFSE").Value) Then Notas_Emitidas_QE_.NR_NUMERO_NFSE = (.Fields("NR_NUMERO_NFSE").Value)
                        If Not IsDBNull(.Fields("X_CANCELAMENTO_NFSE").Value) Then Notas_Emitidas_QE_.X_CANCELAMENTO_NFSE = (.Fields("X_CANCELAMENTO_NFSE").Value)
                        If Not IsDBNull(.Fields("DT_CANCELAMENTO_NFSE").Value) Then Notas_Emitidas_QE_.DT_CANCELAMENTO_NFSE = (.Fields("DT_CANCELAMENTO_NFSE").Value)
                        If Not IsDBNull(.Fields("NR_LOTE_NFSE").Value) Then Notas_Emitidas_QE_.NR_LOTE_NFSE = (.Fields("NR_LOTE_NFSE").Value)

                        ' Cancellation protocol data is copied only when present; rows without a
                        ' cancellation keep the defaults for these three properties.
                        If Not IsDBNull(.Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value) Then Notas_Emitidas_QE_.NR_PROTOCOLO_NFE_CANCELAMENTO = (.Fields("NR_PROTOCOLO_NFE_CANCELAMENTO").Value)
                        If Not IsDBNull(.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value) Then Notas_Emitidas_QE_.DT_PROTOCOLO_NFE_CANCELAMENTO = (.Fields("DT_PROTOCOLO_NFE_CANCELAMENTO").Value)
                        If Not IsDBNull(.Fields("DS_VERSAO_NFE_CANCELAMENTO").Value) Then Notas_Emitidas_QE_.DS_VERSAO_NFE_CANCELAMENTO = (.Fields("DS_VERSAO_NFE_CANCELAMENTO").Value)

                        ' The current object is added first and only then replaced; swapping these
                        ' two lines would add the blank new object instead of the filled one.
                        Lista_Notas_Emitidas.Add(Notas_Emitidas_QE_)
                        ' Without this fresh instance, every list entry would point to the same
                        ' object and end up with the last row's values.
                        Notas_Emitidas_QE_ = New Notas_Emitidas_QE

                        ' Advancing the cursor is what eventually sets EOF; without it the loop
                        ' would rebuild the same row forever.
                        .MoveNext()

                    Loop

                End If

                ' Closing here runs on the normal path whether or not rows were found.
                .Close()

                ' The recordset reference is cleared only on the success path.
                TbPesquisa_Dados = Nothing

            End With

        Catch ex As Exception
            ' The State check avoids calling Close on a recordset that was never opened or is
            ' already closed, which would throw again inside the handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            ' The error text combines the exception message with the current method's name,
            ' obtained by reflection, and the form name is passed along for context.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
