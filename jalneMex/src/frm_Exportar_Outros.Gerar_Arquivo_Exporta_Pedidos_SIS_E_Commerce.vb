' Exports the orders whose DT_CADASTRO falls in the form's date range to text files in a key=value
' layout, one file per order. A client-side ADO query over DBO.SEL_PEDIDOS on the shared
' connection CnBanco selects the orders. For each order, a second recordset is opened on
' DBO.SEL_PEDIDOS_ITENS to append that order's items, then closed before the next order. Progress
' bar, status text and a TreeView log are updated as the loop runs, between Loading_Inicia and
' Loading_Fim. Any exception closes the open writer and recordsets, ends the loading display and
' hands the message to Trata_Erros.
Imports System.Text
Imports System.IO
Imports FirebirdSql
Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.OleDb
Imports ADODB

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the dates from txt_DtInicial and txt_DtFinal and the output folder from
    ''' txt_Caminho_Arquivo. It takes no arguments and returns nothing; its results are the files
    ''' and the messages in the form.
    ''' </summary>
    Private Sub Gerar_Arquivo_Exporta_Pedidos_SIS_E_Commerce()

        Dim ln_NR_DOC As String = String.Empty

        ' The writer and both recordsets are declared outside the Try so the Catch block can still
        ' reach them and close whatever is open.
        Dim rs_Origem As New ADODB.Recordset
        Dim rs_Origem_Itens As New ADODB.Recordset
        Dim wr_Arquivo As IO.StreamWriter = Nothing

        Try

            ' The start time is set at the start of each run and reset after each file, so each
            ' file is timed from its own start.
            Dim dt_ini As DateTime = Now
            ' Being Static, dt_Fim keeps its value between calls, but it is always set again
            ' before it is read, so no value carries over into a run.
            Static dt_Fim As DateTime

            Dim ln_SQL As String
            Dim ln_Where As String
            Dim ln_NR_CPFCNPJ As String
            Dim ts_Dif As TimeSpan
            Dim ln_Arquivo As String = String.Empty

            ' A client-side cursor makes ADO fetch the whole result, so RecordCount holds the real
            ' row count that the empty check and the progress bar rely on. With this cursor
            ' location the dynamic cursor type asked for in Open is served as a static one.
            rs_Origem.ActiveConnection = CnBanco
            rs_Origem.CursorLocation = CursorLocationEnum.adUseClient
            rs_Origem_Itens.ActiveConnection = CnBanco
            rs_Origem_Itens.CursorLocation = CursorLocationEnum.adUseClient

            With rs_Origem
                'Verifica Periodo
                ln_Where = "(NR_CPFCNPJ <> '000.000.000-00') AND (X_CLIENTE = 1)"
                ' CONVERT style 102 reads the text as an ANSI date, and the yyyy-MM-dd format
                ' keeps that independent of the machine's regional settings. CDate throws on text
                ' that is not a date, which lands in the Catch block. BETWEEN includes both end
                ' dates.
                ln_Where = ln_Where & " AND (DT_CADASTRO BETWEEN " & _
                            "CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                            "AND " & _
                            "CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)" & _
                            ")"

                'Pedidos
                ln_SQL = "SELECT " & _
                                "CD_PEDIDO, CD_STATUS, DS_STATUS, DT_EMISSAO, CD_CLIENTE, DS_EMAIL_ENTIDADE, DS_CLIENTE, " & _
                                "DS_ENDERECO_ENTIDADE, NR_NUMERO_ENTIDADE, DS_COMPLEMENTO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, NR_CEP_ENTIDADE, NR_TELEFONE_ENTIDADE, NR_CELULAR_ENTIDADE, " & _
                                "NR_CPFCNPJ, NR_IE_ENTIDADE, NR_RG_ENTIDADE, CD_FRETE, DS_FRETE, VL_FRETE, VL_FRETE, VL_PESO_BRUTO, DT_ENTREGA, CD_FORMA_PAGAMENTO, " & _
                                "DS_FORMA_PAGAMENTO, VL_TOTAL, VL_TOTAL_PRODUTOS, VL_DESCONTO, VL_OUTRAS, VL_FRETE, VL_TOTAL, DS_OBS, DS_OBS_INTERNA, CD_VENDEDOR, " & _
                                "NR_ITENS " & _
                        "FROM  " & _
                                "DBO.SEL_PEDIDOS " & _
                        "WHERE " & _
                                "(" & ln_Where & ")"
                ' The recordset is opened read-only; rows are only read here.
                .Open(ln_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ln_SQL = String.Empty
                ' With no orders, the method returns before Loading_Inicia, so there is no loading
                ' display to end.
                If .RecordCount = 0 Then
                    MsgBox("Nenhum Pedido Encontrado. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    .Close()
                    Exit Sub
                End If

                Call Loading_Inicia()
                If .RecordCount > 0 Then
                    st_Status.Text = "Aguarde... Gerando Arquivos."
                    System.Windows.Forms.Application.DoEvents()
                    Me.ProgressBar.Visible = True
                    Me.ProgressBar.Value = 0
                    ' The maximum equals the order count and the value rises by one per order, so
                    ' the bar is full after the last file.
                    Me.ProgressBar.Maximum = .RecordCount
                    Do While Not .EOF

                        'Monta Arquivo
                        ln_NR_DOC = "PEDIDOS_" & .Fields("CD_PEDIDO").Value
                        ' For example, CD_PEDIDO 123 gives the file "PEDIDOS_123.txt" inside the
                        ' chosen folder.
                        ln_Arquivo = Me.txt_Caminho_Arquivo.Text & "\" & ln_NR_DOC & ".txt"
                        ' The folder is created on the first order if it is missing; later orders
                        ' find it in place.
                        If Not Directory.Exists(Me.txt_Caminho_Arquivo.Text) Then Directory.CreateDirectory(Me.txt_Caminho_Arquivo.Text)
                        ' Encoding.Default writes the accented letters, including those in the
                        ' literal values below, with the system code page. Passing False replaces any
                        ' earlier file for the same order.
                        wr_Arquivo = New IO.StreamWriter(ln_Arquivo, False, System.Text.Encoding.Default)
                        ' Strips the mask so only digits remain. For example, "000.000.000-00"
                        ' becomes "00000000000".
                        ln_NR_CPFCNPJ = Replace(.Fields("NR_CPFCNPJ").Value, ".", "", 1, -1, CompareMethod.Binary)
                        ln_NR_CPFCNPJ = Replace(ln_NR_CPFCNPJ, "-", "", 1, -1, CompareMethod.Binary)
                        ln_NR_CPFCNPJ = Replace(ln_NR_CPFCNPJ, "/", "", 1, -1, CompareMethod.Binary)

                        'Pedidos
                        wr_Arquivo.WriteLine("pedido_codigo=" & .Fields("CD_PEDIDO").Value) 'pedido_codigo, 
                        ' Each key=value pair of the order and of its items takes a line of its
                        ' own, and a "--fim--" line ends the order.
                        wr_Arquivo.WriteLine("pedido_status_codigo=" & .Fields("CD_STATUS").Value) 'pedido_status_codigo,1
                        wr_Arquivo.WriteLine("pedido_status=" & .Fields("DS_STATUS").Value) 'pedido_status
                        wr_Arquivo.WriteLine("pedido_data_hora=" & .Fields("DT_EMISSAO").Value) 'pedido_data_hora
                        ' The sales channel code is written as the constant 1 for every order.
                        wr_Arquivo.WriteLine("pedido_canal_venda_codigo=1")
                        wr_Arquivo.WriteLine("cliente_codigo=" & .Fields("CD_CLIENTE").Value) 'cliente_codigo

                        ' The key is always written, and it is left empty when the email is null
                        ' or blank, so every file has the same set of keys.
                        If Not IsDBNull(.Fields("DS_EMAIL_ENTIDADE").Value) AndAlso Trim(.Fields("DS_EMAIL_ENTIDADE").Value) <> "" Then
                            wr_Arquivo.WriteLine("cliente_email=" & .Fields("DS_EMAIL_ENTIDADE").Value) 'cliente_email
                        Else
                            wr_Arquivo.WriteLine("cliente_email=")
                        End If

                        wr_Arquivo.WriteLine("cliente_nome=" & .Fields("DS_CLIENTE").Value) 'cliente_nome
                        wr_Arquivo.WriteLine("cliente_endereco=" & .Fields("DS_ENDERECO_ENTIDADE").Value) 'cliente_endereco
                        wr_Arquivo.WriteLine("cliente_numero=" & .Fields("NR_NUMERO_ENTIDADE").Value) 'cliente_numero
                        wr_Arquivo.WriteLine("cliente_complemento=" & .Fields("DS_COMPLEMENTO_ENTIDADE").Value) 'cliente_complemento
                        wr_Arquivo.WriteLine("cliente_bairro=" & .Fields("DS_BAIRRO_ENTIDADE").Value) 'cliente_bairro
                        wr_Arquivo.WriteLine("cliente_cidade=" & .Fields("DS_CIDADE_ENTIDADE").Value) 'cliente_cidade
                        wr_Arquivo.WriteLine("cliente_estado=" & .Fields("DS_UF_ENTIDADE").Value) 'cliente_estado
                        wr_Arquivo.WriteLine("cliente_cep=" & .Fields("NR_CEP_ENTIDADE").Value) 'cliente_cep
                        wr_Arquivo.WriteLine("cliente_telefone_1=" & .Fields("NR_TELEFONE_ENTIDADE").Value) 'cliente_telefone_1
                        wr_Arquivo.WriteLine("cliente_telefone_2=" & .Fields("NR_CELULAR_ENTIDADE").Value) 'cliente_telefone_2
                        wr_Arquivo.WriteLine("cliente_apelido=") 'cliente_apelido

                        ' The length is taken from the masked value, not from the stripped one. A
                        ' 14-character value such as "000.000.000-00" is written as a CPF
                        ' individual. Anything longer, such as an 18-character masked CNPJ, is
                        ' written as a legal entity.
                        If Len(Trim(.Fields("NR_CPFCNPJ").Value)) > 14 Then
                            wr_Arquivo.WriteLine("cliente_tipo=" & "PESSOA JURÍDICA") 'cliente_tipo
                            wr_Arquivo.WriteLine("cliente_tipo_documento=" & "CNPJ") 'cliente_tipo_documento,
                        Else
                            wr_Arquivo.WriteLine("cliente_tipo=" & "PESSOA FÍSICA") 'cliente_tipo
                            wr_Arquivo.WriteLine("cliente_tipo_documento=" & "CPF") 'cliente_tipo_documento,
                        End If
                        wr_Arquivo.WriteLine("cliente_documento=" & ln_NR_CPFCNPJ) 'cliente_documento

                        ' A null IE, or any IE other than "ISENTO", is written as IE with its
                        ' value, which may be empty. Only "ISENTO" switches the record to the RG
                        ' number.
                        If IsDBNull(.Fields("NR_IE_ENTIDADE").Value) OrElse .Fields("NR_IE_ENTIDADE").Value <> "ISENTO" Then
                            wr_Arquivo.WriteLine("cliente_ie_rg=" & "IE") 'cliente_ie_rg,
                            wr_Arquivo.WriteLine("cliente_ie_rg_documento=" & .Fields("NR_IE_ENTIDADE").Value) 'cliente_ie_rg_documento
                        Else
                            wr_Arquivo.WriteLine("cliente_ie_rg=" & "RG") 'cliente_ie_rg,
                            ' A null RG is written as "0", so the key still has a value.
                            If Not IsDBNull(.Fields("NR_RG_ENTIDADE").Value) Then
                                wr_Arquivo.WriteLine("cliente_ie_rg_documento=" & .Fields("NR_RG_ENTIDADE").Value) 'cliente_ie_rg_documento
                            Else
                                wr_Arquivo.WriteLine("cliente_ie_rg_documento=" & "0") 'cliente_ie_rg_documento
                            End If
                        End If

                        wr_Arquivo.WriteLine("pedido_frete_codigo=" & .Fields("CD_FRETE").Value) 'pedido_frete_codigo
                        wr_Arquivo.WriteLine("pedido_frete_forma=" & .Fields("DS_FRETE").Value) 'pedido_frete_forma
                        wr_Arquivo.WriteLine("pedido_frete_valor=" & .Fields("VL_FRETE").Value) 'pedido_frete_valor,
                        wr_Arquivo.WriteLine("pedido_frete_valor_real=" & .Fields("VL_FRETE").Value) 'pedido_frete_valor_real
                        wr_Arquivo.WriteLine("pedido_frete_peso=" & .Fields("VL_PESO_BRUTO").Value) 'pedido_frete_peso
                        wr_Arquivo.WriteLine("pedido_frete_peso_cubico=" & "0") 'pedido_frete_peso_cubico
                        wr_Arquivo.WriteLine("pedido_frete_data_envio=" & .Fields("DT_ENTREGA").Value) 'pedido_frete_data_envio
                        wr_Arquivo.WriteLine("pedido_frete_codigo_rastreamento=") 'pedido_frete_codigo_rastreamento,

                        wr_Arquivo.WriteLine("pedido_pagamento_codigo=" & .Fields("CD_FORMA_PAGAMENTO").Value) 'pedido_pagamento_codigo
                        wr_Arquivo.WriteLine("pedido_pagamento_forma=" & .Fields("DS_FORMA_PAGAMENTO").Value) 'pedido_pagamento_forma
                        wr_Arquivo.WriteLine("pedido_pagamento_valor=" & .Fields("VL_TOTAL").Value) 'pedido_pagamento_valor

                        wr_Arquivo.WriteLine("pedido_total_produto=" & .Fields("VL_TOTAL_PRODUTOS").Value) 'pedido_total_produto

                        ' Discount takes priority over the surcharge. For example, VL_DESCONTO 5
                        ' and VL_OUTRAS 3 give DESCONTO with 5. When neither value is above zero,
                        ' both keys are omitted from the file.
                        If .Fields("VL_DESCONTO").Value > 0 Then
                            wr_Arquivo.WriteLine("pedido_total_desconto_acrescimo=" & "DESCONTO") 'pedido_total_desconto_acrescimo
                            wr_Arquivo.WriteLine("pedido_total_desconto_acrescimo_valor=" & .Fields("VL_DESCONTO").Value) 'pedido_total_desconto_acrescimo_valor
                        ElseIf .Fields("VL_OUTRAS").Value > 0 Then
                            wr_Arquivo.WriteLine("pedido_total_desconto_acrescimo=" & "ACRESCIMO") 'pedido_total_desconto_acrescimo
                            wr_Arquivo.WriteLine("pedido_total_desconto_acrescimo_valor=" & .Fields("VL_OUTRAS").Value) 'pedido_total_desconto_acrescimo_valor
                        End If
                        wr_Arquivo.WriteLine("pedido_total_frete=" & .Fields("VL_FRETE").Value) 'pedido_total_frete
                        ' This key carries VL_OUTRAS whatever branch was taken above, including a
                        ' zero value.
                        wr_Arquivo.WriteLine("pedido_total_acrescimo_adicional_valor=" & .Fields("VL_OUTRAS").Value) 'pedido_total_acrescimo_adicional_valor
                        wr_Arquivo.WriteLine("pedido_total_sub_total=" & .Fields("VL_TOTAL").Value) 'pedido_total_sub_total

                        wr_Arquivo.WriteLine("pedido_info_obs_cliente=" & .Fields("DS_OBS").Value) 'pedido_info_obs_cliente
                        wr_Arquivo.WriteLine("pedido_info_obs_loja=" & .Fields("DS_OBS_INTERNA").Value) 'pedido_info_obs_loja
                        wr_Arquivo.WriteLine("pedido_info_adicional_1=") 'pedido_info_adicional_1
                        wr_Arquivo.WriteLine("pedido_info_adicional_2=") 'pedido_info_adicional_2
                        wr_Arquivo.WriteLine("pedido_info_cupom_codigo=") 'pedido_info_cupom_codigo
                        wr_Arquivo.WriteLine("pedido_info_parceiro_codigo=" & .Fields("CD_VENDEDOR").Value) 'pedido_info_parceiro_codigo,
                        wr_Arquivo.WriteLine("pedido_info_quantidade_produtos=" & "0") 'pedido_info_quantidade_produtos
                        wr_Arquivo.WriteLine("pedido_info_quantidade_itens=" & .Fields("NR_ITENS").Value) 'pedido_info_quantidade_itens

                        'Itens do Pedido
                        With rs_Origem_Itens
                            ' The current order's CD_PEDIDO is placed straight into the text as a
                            ' number, so the item query is rebuilt for every order.
                            ln_SQL = "SELECT " & _
                                            "CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_CUSTO_FINAL, VL_TOTAL, CD_IDENTIFICACAO " & _
                                     "FROM  " & _
                                            "DBO.SEL_PEDIDOS_ITENS " & _
                                     "WHERE ( " & _
                                            "CD_PEDIDO = " & rs_Origem.Fields("CD_PEDIDO").Value & " " & _
                                             " )"
                            .Open(ln_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            ln_SQL = String.Empty

                            ' With no items, no product lines are written and the order still ends
                            ' with its closing line.
                            If .RecordCount > 0 Then
                                System.Windows.Forms.Application.DoEvents()
                                Do While Not .EOF

                                    ' A "produto_" line opens each item's block, followed by that
                                    ' item's keys.
                                    wr_Arquivo.WriteLine("produto_") 'produto_codigo,
                                    wr_Arquivo.WriteLine("produto_codigo=" & .Fields("CD_MATERIAL").Value) 'produto_codigo,
                                    wr_Arquivo.WriteLine("produto_nome=" & .Fields("DS_MATERIAL").Value) 'produto_nome,
                                    wr_Arquivo.WriteLine("produto_quantidade=" & .Fields("NR_QUANTIDADE").Value) 'produto_quantidade,
                                    wr_Arquivo.WriteLine("produto_preco=" & .Fields("VL_UNITARIO").Value) 'produto_preco,
                                    wr_Arquivo.WriteLine("produto_preco_custo=" & .Fields("VL_CUSTO_FINAL").Value) 'produto_preco_custo
                                    wr_Arquivo.WriteLine("produto_preco_total=" & .Fields("VL_TOTAL").Value) 'produto_preco_total
                                    wr_Arquivo.WriteLine("produto_codigo_variacao=") 'produto_codigo_variacao,
                                    wr_Arquivo.WriteLine("produto_variacao_informacao=") 'produto_variacao_informacao,
                                    wr_Arquivo.WriteLine("produto_referencia=" & .Fields("CD_IDENTIFICACAO").Value) 'produto_referencia,

                                    .MoveNext()
                                Loop
                            End If
                            ' The item recordset is closed so it can be opened again for the next
                            ' order; Open on a recordset that is already open raises an error.
                            If .State = ObjectStateEnum.adStateOpen Then .Close()
                        End With
                        ' The "--fim--" line closes the order's record.
                        wr_Arquivo.Write("--fim--")
                        wr_Arquivo.WriteLine()

                        ' The bar moves only after an order's file is fully written.
                        Me.ProgressBar.Value = Me.ProgressBar.Value + 1

                        'Rotina para exibir o tempo gasto da execução do calculo no campo deste loop
                        dt_Fim = Now
                        ' The span covers the time since the previous file ended, or since the run
                        ' began for the first file. Both totals describe the same span: for
                        ' example, 1.5 seconds is shown as "0.025000 minutos e 1.500000 segundos".
                        ts_Dif = dt_Fim.Subtract(dt_ini)
                        ' Each file adds five nodes to the log, ending with an empty node that
                        ' separates it from the next file.
                        Me.TreeView.Nodes.Add("Informações Arquivo.")
                        Me.TreeView.Nodes.Add("Arquivo Gerado: " & Me.txt_Caminho_Arquivo.Text & "\" & ln_NR_DOC & ".txt")
                        Me.TreeView.Nodes.Add("Tempo decorrido: " & ts_Dif.TotalMinutes.ToString("0.000000") & " minutos e " & ts_Dif.TotalSeconds.ToString("0.000000") & " segundos")
                        Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                        Me.TreeView.Nodes.Add("")

                        'Zera data inicial para calculo do tempo da próxima pesquisa
                        dt_ini = Now
                        ' ts_Dif is cleared; the next iteration works it out again from the new
                        ' dt_ini.
                        ts_Dif = dt_ini.Subtract(dt_ini)
                        ts_Dif = Nothing

                        'Zerar as variáveis para o próximo arquivo
                        ln_NR_DOC = String.Empty
                        ln_Arquivo = String.Empty

                        'Fecha Arquivo
                        wr_Arquivo.Close()
                        ' Moves to the next order; at EOF the loop ends and cleanup follows.
                        .MoveNext()
                    Loop
                End If
            End With
            ' Both recordsets are closed only when open and then released, since either may
            ' already be closed at this point.
            If rs_Origem_Itens.State = ObjectStateEnum.adStateOpen Then rs_Origem_Itens.Close()
            rs_Origem_Itens = Nothing
            If rs_Origem.State = ObjectStateEnum.adStateOpen Then rs_Origem.Close()
            rs_Origem = Nothing

            ln_SQL = String.Empty
            ln_Where = String.Empty
            ln_NR_CPFCNPJ = String.Empty

            ' Restores the form to idle: hides the bar, ends the loading display and resets the
            ' status text. DoEvents repaints the form at once.
            Me.ProgressBar.Visible = False
            Call Loading_Fim()
            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' A file that was being written when the error occurred is closed as it stands,
            ' without its "--fim--" line. Files for earlier orders are already complete.
            If wr_Arquivo IsNot Nothing Then wr_Arquivo.Close()
            ' The Nothing checks matter because the error may occur before or after the recordsets
            ' are released.
            If rs_Origem_Itens IsNot Nothing AndAlso rs_Origem_Itens.State = ObjectStateEnum.adStateOpen Then rs_Origem_Itens.Close()
            If rs_Origem IsNot Nothing AndAlso rs_Origem.State = ObjectStateEnum.adStateOpen Then rs_Origem.Close()
            Call Loading_Fim()
            ' The error text carries this method's name, taken by reflection, together with the
            ' form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

End Class
