' Fills the counter quote form's header with a client's defaults once txt_Cliente holds a numeric
' code. A query on SEL_CLIENTES sets price table, notes, wallet, payment form, quote type,
' carrier, seller and freight, with extra lookups for the carrier and seller names and a call to
' the freight validation handler. A DataSet from Get_Configuracoes_Padrao_Entidade is applied
' next, so its numeric codes override the client values. Payment form and wallet then go through
' the authorization helpers, the delivery address is loaded, and discount mode is chosen by
' whether the payment form has discount rows.
Imports ADODB
Imports MRG.Controls.UI
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.ModuloNFe.ACBr
Imports Mivorio.Empresarial.ModuloNFe
Imports Mivorio.Empresarial.Validations
Imports Mivorio.Empresarial.ModuloNFe.Excecoes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports nMivorio_NFe.Pos
Imports nMivorio_NFe.Modelos
Imports nMivorio_NFe.ModeloPos
Imports Mivorio.Empresarial.Enumeradores
Imports Mivorio.Empresarial.Utilitarios
Imports System.ComponentModel
Imports nMivorio.Tools.Reflection
Imports Mivorio.Impostos.Impostos

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Definicoes"

#Region "Campos"
#End Region

#Region "Controles"
#End Region

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Exits without any message when the client text is not numeric. Form fields
    ''' Cod_Tipo_Orcamento_Padrao, Cod_Frete_Padrao and Codigo_Usuario_Vendedor act as fallbacks
    ''' when the client row lacks a code.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Cliente()
        ' Declared outside the Try so the Catch block can still close it.
        Dim Consulta As New ADODB.Recordset
        Try
            '###Busca Mensagem de aviso e dados padrão

            If Not IsNumeric(Me.txt_Cliente.Text) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            ' Lets the status bar repaint before the blocking database calls start.
            Application.DoEvents()

            Dim Sql As String
            With Consulta
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' checks below depend on.
                .CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, DS_OBS_NF, DS_OBS, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_TIPO_ORCAMENTO, DS_TIPO_ORCAMENTO, PR_MAXIMO_DESCONTO, CD_MOEDA, CD_TABELA_PRECO, DS_MOEDA, CD_TRANSPORTADOR, CD_TRANSPORTADOR_REDESPACHO, CD_VENDEDOR, X_PRECO_VENDA_CUSTO_MEDIO " & _
                      "FROM DBO.SEL_CLIENTES " & _
                      "WHERE CD_ENTIDADE  = " & Me.txt_Cliente.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Consulta, Sql)
                Sql = String.Empty

                ' With no client row only this block is skipped; the entity defaults,
                ' authorization checks, address and discount steps below still run.
                If .RecordCount > 0 Then
                    'Codigo Tabela de Preco.
                    If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then
                        Me.txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                    End If

                    ' Left untouched when null, so the field keeps whatever value it already had.
                    If Not IsDBNull(.Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value) Then
                        Me.X_Preco_Venda_Custo_Medio = .Fields("X_PRECO_VENDA_CUSTO_MEDIO").Value
                    End If

                    ' The note meant for the invoice fills txt_OBS, while DS_OBS is shown as a
                    ' pop-up message further down.
                    If Not IsDBNull(.Fields("DS_OBS_NF").Value) Then
                        Me.txt_OBS.Text = .Fields("DS_OBS_NF").Value
                    End If

                    'Carteira Padrao
                    If IsNumeric(.Fields("CD_CARTEIRA").Value) Then
                        ' IsNumeric is False for DBNull, so a null wallet code leaves the current
                        ' text in place.
                        Me.txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Carteira, "")
                    End If

                    'Forma de pagamento padrao
                    If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        Me.txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_FrPagto, "")
                    End If

                    'Tipo de pedido padrao
                    If IsNumeric(.Fields("CD_TIPO_ORCAMENTO").Value) Then
                        Me.txt_Tipo_Orcamento.Text = .Fields("CD_TIPO_ORCAMENTO").Value
                        Me.lbl_Tipo_Orcamento.Text = .Fields("DS_TIPO_ORCAMENTO").Value
                    ElseIf IsNumeric(Me.Cod_Tipo_Orcamento_Padrao) Then
                        Me.txt_Tipo_Orcamento.Text = Me.Cod_Tipo_Orcamento_Padrao
                        Me.lbl_Tipo_Orcamento.Text = Me.Ds_Tipo_Orcamento_Padrao
                    Else
                        Me.txt_Tipo_Orcamento.Text = ""
                        Me.lbl_Tipo_Orcamento.Text = ""
                    End If

                    If IsNumeric(.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) Then
                        Cd_Transportador_Redespacho = .Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                    Else
                        ' Reset to empty so a previous client's redispatch carrier does not carry
                        ' over.
                        Cd_Transportador_Redespacho = String.Empty
                    End If

                    If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) Then
                        Me.txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Transportador, "")
                    Else
                        ' Cleared here so the name lookup below only runs for this client's own
                        ' carrier.
                        Me.txt_Transportador.Text = ""
                    End If

                    If IsNumeric(Me.txt_Transportador.Text) Then
                        Dim Rst_Transportador As New ADODB.Recordset
                        With Rst_Transportador
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            ' Uses the client row's carrier code, which equals the text just set;
                            ' X_TRANSPORTADOR = 1 limits the match to entities flagged as
                            ' carriers, else the label is blanked.
                            Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & Consulta.Fields("CD_TRANSPORTADOR").Value & ")" & " AND (X_TRANSPORTADOR = 1)"
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Transportador, Sql)
                            Sql = String.Empty

                            If .RecordCount > 0 AndAlso Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                                Me.lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                            Else
                                Me.lbl_Transportador.Text = ""
                            End If
                            .Close()
                            Rst_Transportador = Nothing
                        End With
                    End If

                    If IsNumeric(.Fields("CD_VENDEDOR").Value) Then
                        Me.txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                    End If

                    ' The text is not cleared when the client has no seller, so a value already
                    ' typed stays; if it is still non-numeric, the user's seller code is used when
                    ' above zero. Example: null client seller, empty box, user code 7 gives 7.
                    If Not IsNumeric(Me.txt_Vendedor.Text) Then
                        If Codigo_Usuario_Vendedor > 0 Then
                            Me.txt_Vendedor.Text = Codigo_Usuario_Vendedor
                        End If
                    End If

                    If IsNumeric(Me.txt_Vendedor.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Vendedor, "")
                        Dim Rst_Vendedor As New ADODB.Recordset
                        With Rst_Vendedor
                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                            Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Me.txt_Vendedor.Text
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Vendedor, Sql)
                            Sql = String.Empty

                            ' Unlike the carrier lookup, the name is read without a DBNull check.
                            If Rst_Vendedor.RecordCount > 0 Then Me.lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value Else Me.lbl_Vendedor.Text = ""
                            .Close()
                            Rst_Vendedor = Nothing
                        End With
                    End If

                    'Mensagem de Aviso Cadastrada
                    If Not IsDBNull(.Fields("DS_OBS").Value) Then
                        ' Modal; processing stops until the user closes the warning, before the
                        ' freight is set.
                        MsgBox(.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                    'Carteira Padrao
                    If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then
                        Me.lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                    End If

                    'Forma de pagamento padrao
                    If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then
                        Me.lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                    End If

                    'Forma de Frete.
                    If IsNumeric(.Fields("CD_FRETE").Value) Then
                        ' Example: client freight null and Cod_Frete_Padrao "3" gives 3; if both
                        ' are non-numeric the text becomes 1.
                        Me.txt_Frete.Text = .Fields("CD_FRETE").Value
                    ElseIf IsNumeric(Cod_Frete_Padrao) Then
                        Me.txt_Frete.Text = Cod_Frete_Padrao
                    Else
                        Me.txt_Frete.Text = 1 'Sem Frete
                    End If

                    ' Cleared before the freight handler runs; the later check against
                    ' "CD_FORMA_PAGAMENTO" reacts only if it is set again in between.
                    txt_DescCampo = ""
                    frm_Principal.st_Status.Text = "Definindo Tipo de Frete."
                    Dim e As New System.ComponentModel.CancelEventArgs()
                    ' A fresh CancelEventArgs is passed and never read afterward, so a cancel from
                    ' the handler has no effect here.
                    txt_Frete_Validating(Me, e)
                End If
                .Close()
                ' Set to Nothing after closing so the Catch block's IsNot Nothing test skips it.
                Consulta = Nothing
            End With

            '###Dados padroes da Entidades
            Dim Ds_Padrao_Entidade As New DataSet
            ' Applied after the client row, so each numeric code here overwrites the earlier
            ' value; labels use ToString, turning DBNull into an empty string.
            Ds_Padrao_Entidade = Get_Configuracoes_Padrao_Entidade(Me.txt_Cliente.Text)
            ' Guards against a result with no table or no rows, in which case the client-row
            ' values stand.
            If Ds_Padrao_Entidade.Tables.Count > 0 AndAlso Ds_Padrao_Entidade.Tables(0).Rows.Count > 0 Then
                If IsNumeric(Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_CARTEIRA").ToString) Then
                    Me.txt_Carteira.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_CARTEIRA").ToString
                    Me.lbl_Carteira.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("DS_CARTEIRA").ToString
                End If

                If IsNumeric(Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString) Then
                    Me.txt_FrPagto.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString
                    Me.lbl_FrPagto.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("DS_FORMA_PAGAMENTO").ToString
                End If

                If IsNumeric(Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_FRETE").ToString) Then
                    ' The freight validation handler is not run again for this override; only the
                    ' text and label change.
                    Me.txt_Frete.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_FRETE").ToString
                    Me.lbl_Frete.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("DS_FRETE").ToString
                End If

                If IsNumeric(Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString) Then
                    Me.txt_Transportador.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString
                    Me.lbl_Transportador.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("DS_TRANSPORTADOR").ToString
                End If

                If IsNumeric(Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_VENDEDOR").ToString) Then
                    Me.txt_Vendedor.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("CD_VENDEDOR").ToString
                    Me.lbl_Vendedor.Text = Ds_Padrao_Entidade.Tables(0).Rows(0)("DS_VENDEDOR").ToString
                End If
            End If
            Ds_Padrao_Entidade = Nothing

            '###Valida a forma de pagamento - Vinculo de Autorização do cliente, e mostra carteira.
            Me.lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(Me.txt_FrPagto, Me.lbl_FrPagto.Text, Me.txt_Cliente.Text)
            ' Reruns the payment form validation only when txt_DescCampo names that column.
            If txt_DescCampo = "CD_FORMA_PAGAMENTO" Then
                Dim e As New System.ComponentModel.CancelEventArgs()
                txt_FrPagto_Validating(Me, e)
            End If

            ' Label becomes whatever the wallet helper returns for the current wallet code and
            ' client.
            Me.lbl_Carteira.Text = Get_Carteira_Autorizada(Me.txt_Carteira, Me.lbl_Carteira.Text, Me.txt_Cliente.Text)

            ' Receives the form itself along with the client code.
            Get_Endereco_Entrega(Me.txt_Cliente.Text, Me)

            ' Non-numeric payment form leaves X_Usa_Desconto_Valor as it was and skips the
            ' discount call.
            If IsNumeric(Me.txt_FrPagto.Text) Then
                ' Any discount row for the payment form sets the flag;
                ' Usar_Desconto_Vinculado_Forma_Pagamento is called in both branches after the
                ' flag is set.
                If Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & Me.txt_FrPagto.Text) > 0 Then
                    X_Usa_Desconto_Valor = True
                    Usar_Desconto_Vinculado_Forma_Pagamento()
                Else
                    X_Usa_Desconto_Valor = False
                    Usar_Desconto_Vinculado_Forma_Pagamento()
                End If
            End If

        Catch ex As Exception
            ' The message carries this method's name; the error is handed to Trata_Erros instead
            ' of being rethrown.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' Closes the main recordset only when its state has the open bit; the carrier and
            ' seller recordsets are not closed here.
            If Consulta IsNot Nothing AndAlso (Consulta.State And ObjectStateEnum.adStateOpen) <> 0 Then Consulta.Close()
        End Try
    End Sub

#End Region

End Class
