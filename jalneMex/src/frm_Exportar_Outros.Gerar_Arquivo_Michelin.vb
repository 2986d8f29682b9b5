' Exports the net quantities sold for one company, branch and issue day to a fixed-width ASCII
' text file, grouped by customer and item code, and names the file after the reseller code and
' that day. The routine validates the form and clears the current user's rows from three temporary
' tables. It then fills them with invoice, point-of-sale and return lines chosen by the same
' filter, and nets sales against returns per customer and item. Finally it reads that result
' ordered by customer, writing one address record per customer followed by its item lines. Every
' temporary row is tagged with Codigo_Usuario, so the delete, insert and read steps must use the
' same user code and run in this order.
Imports ADODB
Imports System.IO
Imports System.Reflection
Imports System.EventArgs
Imports nMivorio.TabOrder.CustomTabControl
Imports nMivorio.TabOrder.TabButtonScroller
Imports System.Math
Imports System.Windows.Forms
Imports Mivorio.GeradorArquivoTexto
Imports Mivorio.GeradorArquivoTexto.Arquivo


Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only after a successful run, once the file is closed; the elapsed time shown in the tree
    ''' view is this value minus the run's local start time.
    ''' </summary>
    Private HoraFinal As Date

    ''' <summary>
    ''' None of these checks exits on its own; each one only marks its control, so a single pass
    ''' flags every bad field and the check after them decides whether to stop.
    ''' </summary>
    Private Sub Gerar_Arquivo_Michelin()
        If Not IsDate(txt_DtInicial.Text) Then
            Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If
        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If
        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If
        If Not IsNumeric(txt_Cod_Revenda.Text) Then
            Provider_Erro(ErrorProvider, txt_Cod_Revenda, "O Código da Revenda é Obrigatório.")
        End If
        ' The optional filters take codes separated by semicolons, and every piece must be numeric
        ' because the text is spliced into SQL later; "10;20" passes, while "10;" fails because
        ' Split yields an empty last piece.
        If Trim(txt_Produto.Text) <> "" AndAlso Not Split(txt_Produto.Text, ";").All(Function(Codigo) IsNumeric(Codigo)) Then
            Provider_Erro(ErrorProvider, txt_Produto, "Os Códigos dos Produtos são Inválidos.")
        End If
        If Trim(txt_SubGrupo.Text) <> "" AndAlso Not Split(txt_SubGrupo.Text, ";").All(Function(Codigo) IsNumeric(Codigo)) Then
            Provider_Erro(ErrorProvider, txt_SubGrupo, "Os Códigos dos SubGrupos são Inválidos.")
        End If
        If Trim(txt_Marca.Text) <> "" AndAlso Not Split(txt_Marca.Text, ";").All(Function(Codigo) IsNumeric(Codigo)) Then
            Provider_Erro(ErrorProvider, txt_Marca, "Os Códigos das Marcas são Inválidos.")
        End If
        If Trim(txt_Grupo.Text) <> "" AndAlso Not Split(txt_Grupo.Text, ";").All(Function(Codigo) IsNumeric(Codigo)) Then
            Provider_Erro(ErrorProvider, txt_Grupo, "Os Códigos dos Grupos são Inválidos.")
        End If
        ' Stops before any file or table is touched, so a rejected form leaves the previous output
        ' and temporary data as they were.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Dim HoraInicial As Date = Now

        ' The Mid positions assume the date text is laid out as dd/mm/yyyy, so the name is the
        ' reseller code followed by day, month and year digits with the separators dropped.
        Dim NomeArquivo As String = txt_Cod_Revenda.Text & Mid(txt_DtInicial.Text, 1, 2) & Mid(txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4)
        Dim NomeDoArquivo As String = txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt"

        If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' Opened with append set to False, so a second run for the same reseller and day
        ' overwrites the file. ASCII encoding turns any non-ASCII character, such as accented
        ' letters in names, into "?", and each such character still counts as one column.
        Dim SW As New StreamWriter(NomeDoArquivo, False, System.Text.ASCIIEncoding.ASCII)

        Try
            st_Status.Text = "Aguarde... Limpando Arquivos Temporários."
            ' Lets the form repaint the new status text before the following blocking database
            ' call; the same pattern precedes each long step below.
            System.Windows.Forms.Application.DoEvents()
            ' Removes only this user's leftovers from an earlier run, so the aggregation steps,
            ' which also filter by CD_USUARIO, see just the rows inserted now.
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO            WHERE (CD_USUARIO = " & CStr(Codigo_Usuario) & ")")
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WHERE (CD_USUARIO = " & CStr(Codigo_Usuario) & ")")
            CnBanco.Execute("DELETE FROM DBO.TMP_MICHELIN               WHERE (CD_USUARIO = " & CStr(Codigo_Usuario) & ")")

            Dim WhereFaturamento As String
            WhereFaturamento = " CD_EMPRESA = " & txt_Empresa.Text & " AND CD_FILIAL = " & txt_Filial.Text
            WhereFaturamento = WhereFaturamento & " AND CD_STATUS = 2"
            ' Selects one single issue day, passed as a 'yyyy/mm/dd' literal rebuilt from the
            ' dd/mm/yyyy text, together with status 2 only.
            WhereFaturamento = WhereFaturamento & " AND DT_EMISSAO = '" & Mid(txt_DtInicial.Text, 7, 4) & "/" & Mid(txt_DtInicial.Text, 4, 2) & "/" & Mid(txt_DtInicial.Text, 1, 2) & "'"

            If Trim(txt_Produto.Text) <> "" Then
                ' Turns the semicolon list into an OR group, so "10;20" becomes "(CD_MATERIAL = 10
                ' OR CD_MATERIAL = 20)". The parentheses keep the ORs from escaping the
                ' surrounding ANDs, and the other three filters follow the same pattern.
                WhereFaturamento = WhereFaturamento & " AND (CD_MATERIAL = " & Replace(txt_Produto.Text, ";", " OR CD_MATERIAL = ") & ")"
            End If

            If Trim(txt_SubGrupo.Text) <> "" Then
                WhereFaturamento = WhereFaturamento & " AND (CD_SUBGRUPO = " & Replace(txt_SubGrupo.Text, ";", " OR CD_SUBGRUPO = ") & ")"
            End If

            If Trim(txt_Marca.Text) <> "" Then
                WhereFaturamento = WhereFaturamento & " AND (CD_MARCA = " & Replace(txt_Marca.Text, ";", " OR CD_MARCA = ") & ")"
            End If

            If Trim(txt_Grupo.Text) <> "" Then
                WhereFaturamento = WhereFaturamento & " AND (CD_GRUPO = " & Replace(txt_Grupo.Text, ";", " OR CD_GRUPO = ") & ")"
            End If

            st_Status.Text = "Aguarde... Gerando Dados Notas de Faturamento."
            System.Windows.Forms.Application.DoEvents()
            ' Copies invoice lines tagged 'NFV'. DT_SAIDA fills both the delivery and exit dates,
            ' NR_DOCUMENTO fills both document and receipt numbers, and the weight quantity is
            ' NR_QUANTIDADE multiplied by NR_INDICE.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,      CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_IDENTIFICACAO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_DESCONTO,         VL_DESCONTO_ITEM, PR_DESCONTO_PEDIDO,  VL_FRETE_FOB, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_DESCONTO_FINANCEIRO, X_PROMOCAO, VL_DESCONTO_ITEM_PEDIDO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, CD_ORCAMENTO, CD_ORDEM_SERVICO, CD_CLASSIFICACAO) " &
                            "SELECT 			     " & CStr(Codigo_Usuario) & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_IDENTIFICACAO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                                    "	      DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL, " &
                                    "	       VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, " &
                                    "	    VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, PR_DESCONTO_PEDIDO,  VL_FRETE_FOB, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_DESCONTO_FINANCEIRO, X_PROMOCAO, VL_DESCONTO_ITEM_PEDIDO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'NFV',      CD_ORCAMENTO, CD_ORDEM_SERVICO, CD_CLASSIFICACAO FROM DBO.SRE_REL_FATURAMENTO WHERE (" & WhereFaturamento & ")")

            st_Status.Text = "Aguarde... Gerando Dados Vendas PDV/ECF."
            System.Windows.Forms.Application.DoEvents()
            ' Copies point-of-sale lines tagged 'PDV' into the same table with the same filter.
            ' Here the receipt number fills both number columns, the plate is empty, and freight,
            ' insurance and other charges are written as zero.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_IDENTIFICACAO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, VL_IPI_ACRESCIMO, CD_CLASSIFICACAO) " &
                            "SELECT 				     " & CStr(Codigo_Usuario) & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_IDENTIFICACAO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                                    "	      DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, '',       VL_UNITARIO, VL_TOTAL, " &
                                    "	     VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, " &
                                    "       VL_PIS, VL_COFINS, 0,        0,         0,         VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'PDV',      VL_IPI_ACRESCIMO, CD_CLASSIFICACAO FROM DBO.SRE_REL_FATURAMENTO_PDV WHERE (" & WhereFaturamento & ")")

            st_Status.Text = "Aguarde... Gerando Devoluções - Outras NF."
            System.Windows.Forms.Application.DoEvents()
            ' Copies return lines tagged 'DVO' into a separate table with X_DEVOLUCAO = 1, so they
            ' can be subtracted from the sales in the grouping step.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_IDENTIFICACAO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO,          DS_ORIGEM, CD_CLASSIFICACAO) " &
                            "SELECT 				                " & CStr(Codigo_Usuario) & " , CD_ID,      1,           CD_IDENTIFICACAO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                                    "	      DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, " &
                                    "	      VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO_RATEADO, 'DVO',      CD_CLASSIFICACAO FROM DBO.SRE_REL_OUTRAS_NOTAS_DEVOLUCOES WHERE " & WhereFaturamento)

            st_Status.Text = "Aguarde... Agrupando Resultados."
            System.Windows.Forms.Application.DoEvents()
            ' Sales rows carry their sum in NR_QTD_VENDA with zero returns, and return rows the
            ' opposite, so a customer and item with both become two rows. These are netted when
            ' the file is read, and UNION can only merge them when both sums are zero.
            CnBanco.Execute("INSERT INTO TMP_MICHELIN (CD_USUARIO, CD_CLIENTE, CD_IDENTIFICACAO, NR_QTD_VENDA, NR_QTD_DEVOL)" &
                            "SELECT " & Codigo_Usuario & ", CD_CLIENTE, CD_IDENTIFICACAO, SUM(NR_QUANTIDADE) AS NR_QTD_VENDA, 0 AS NR_QTD_DEVOL FROM DBO.TMP_FATURAMENTO WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_STATUS = 2 GROUP BY CD_CLIENTE, CD_IDENTIFICACAO " &
                            "UNION " &
                            "SELECT " & Codigo_Usuario & ", CD_CLIENTE, CD_IDENTIFICACAO, 0  AS NR_QTD_VENDA, SUM(NR_QUANTIDADE) AS NR_QTD_DEVOL FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_STATUS = 2 GROUP BY CD_CLIENTE, CD_IDENTIFICACAO")

            st_Status.Text = "Aguarde... Gerando Arquivo."
            System.Windows.Forms.Application.DoEvents()

            Dim rst_Saida As New Recordset, rst_Cliente As New Recordset
            Dim Sql As String = String.Empty
            Dim CdCliente As String = String.Empty
            Dim Documento As String = String.Empty
            Dim Resultado As String = String.Empty

            rst_Saida.ActiveConnection = CnBanco
            ' A client-side cursor gives a static snapshot whose RecordCount is exact, which the
            ' progress bar maximum and the empty-result check depend on.
            rst_Saida.CursorLocation = CursorLocationEnum.adUseClient
            rst_Cliente.ActiveConnection = CnBanco
            rst_Cliente.CursorLocation = CursorLocationEnum.adUseClient

            With rst_Saida
                If .State = 1 Then .Close()
                ' Nets sales minus returns per customer and item. Ordering by customer first is
                ' what lets the loop write each customer's address once, just before its items.
                Sql = "SELECT CD_CLIENTE, CD_IDENTIFICACAO, SUM(NR_QTD_VENDA - NR_QTD_DEVOL) AS NR_QUANTIDADE FROM DBO.TMP_MICHELIN  WHERE (CD_USUARIO = " & Codigo_Usuario & ") GROUP BY CD_CLIENTE, CD_IDENTIFICACAO ORDER BY CD_CLIENTE, CD_IDENTIFICACAO"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Sql = String.Empty
                ' With no rows nothing is written, so the file is left empty yet still reported as
                ' generated.
                If .RecordCount > 0 Then

                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    ' Resultado is still empty here, so this writes a line of 470 spaces, which is
                    ' the width of the customer record: 1+14+100+200+50+50+12+30+3+10.
                    SW.Write(Resultado.PadLeft(470, " "))
                    SW.WriteLine()

                    ' Header line: reseller code right-aligned in 8 columns, followed by the day
                    ' as ddmmyyyy.
                    SW.Write(txt_Cod_Revenda.Text.PadLeft(8, " "))
                    SW.Write(Mid(txt_DtInicial.Text, 1, 2) & Mid(txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4))
                    SW.WriteLine()

                    Do While Not .EOF
                        ' A net quantity of zero, where returns cancel sales, writes nothing, but
                        ' the progress bar still advances for that row.
                        If Not (.Fields("NR_QUANTIDADE").Value = 0) Then
                            If Trim(.Fields("CD_CLIENTE").Value) <> CdCliente Then
                                ' CdCliente starts empty, and IsNumeric("") is False, so the "$"
                                ' terminator and blank line are written only between customers,
                                ' never before the first.
                                If IsNumeric(CdCliente) Then
                                    SW.Write("$")
                                    SW.WriteLine()
                                    SW.WriteLine()
                                End If

                                With rst_Cliente
                                    If .State = 1 Then .Close()
                                    Sql = "SELECT * FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & rst_Saida.Fields("CD_CLIENTE").Value
                                    .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                                    Sql = String.Empty
                                    If .RecordCount > 0 Then
                                        Documento = .Fields("NR_CPFCNPJ").Value.ToString.Replace(".", "").Replace("-", "").Replace("/", "")

                                        ' Punctuation is stripped first, so an 11-digit individual
                                        ' number gives "F" and a 14-digit company number gives
                                        ' "J".
                                        SW.Write(IIf(Documento.Length > 11, "J", "F"))
                                        ' PadLeft right-aligns but never truncates, so any value
                                        ' longer than its width widens that record and shifts
                                        ' every later column.
                                        SW.Write(Documento.PadLeft(14, " "))
                                        SW.Write(.Fields("DS_ENTIDADE").Value.ToString.PadLeft(100, " "))

                                        ' A missing street number leaves the address ending in ",
                                        ' ", still padded to 200 columns.
                                        Resultado = IIf(IsDBNull(.Fields("NR_NUMERO").Value), "", .Fields("NR_NUMERO").Value)
                                        SW.Write((.Fields("DS_ENDERECO").Value & ", " & Resultado).ToString.PadLeft(200, " "))
                                        SW.Write(.Fields("DS_BAIRRO").Value.ToString.PadLeft(50, " "))
                                        SW.Write(.Fields("DS_CIDADE").Value.ToString.PadLeft(50, " "))
                                        SW.Write(.Fields("NR_CEP").Value.ToString.PadLeft(12, " "))
                                        SW.Write(.Fields("DS_UF").Value.ToString.PadLeft(30, " "))

                                        Resultado = IIf(IsDBNull(.Fields("NR_DDD").Value), "", .Fields("NR_DDD").Value)
                                        SW.Write(Resultado.PadLeft(3, " "))

                                        ' Defaults to 10 spaces when the phone is null or blank;
                                        ' otherwise hyphens are removed and the number is
                                        ' right-aligned in 10.
                                        Resultado = Space(10)
                                        If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                                            If Trim(.Fields("NR_TELEFONE").Value).Length > 0 Then
                                                Resultado = .Fields("NR_TELEFONE").Value
                                                Resultado = Replace(Resultado, "-", "")
                                                Resultado = Resultado.PadLeft(10, " ")
                                            End If
                                        End If
                                        SW.Write(Resultado)
                                        SW.WriteLine()
                                    End If

                                    CdCliente = rst_Saida.Fields("CD_CLIENTE").Value
                                End With
                            Else
                                ' For a further item of the same customer, this ends the previous
                                ' item line. The first item of a customer instead follows the line
                                ' break written after the address record.
                                SW.WriteLine()
                            End If

                            ' An item with no identification code is written as "000000";
                            ' otherwise the code is right-aligned in 6 columns.
                            Resultado = "000000"
                            If Not IsDBNull(.Fields("CD_IDENTIFICACAO").Value) Then
                                If Trim(.Fields("CD_IDENTIFICACAO").Value).Length > 0 Then
                                    Resultado = .Fields("CD_IDENTIFICACAO").Value.ToString.PadLeft(6, " ")
                                End If
                            End If
                            SW.Write(Resultado)
                            ' CInt rounds halves to even, so 2.5 becomes 2, and a negative net
                            ' such as -2 is written as " -2". Values above three characters widen
                            ' the line.
                            SW.Write(Format(CInt(.Fields("NR_QUANTIDADE").Value), "#0").PadLeft(3, " "))
                        End If

                        ProgressBar.Value += 1
                        .MoveNext()
                    Loop
                    ' Closes the last customer on the same line as its final item, with no
                    ' trailing line break.
                    SW.Write("$")
                End If
            End With
            rst_Saida = Nothing
            rst_Cliente = Nothing

            ' Flushes and closes the file before the result is reported.
            SW.Close()

            HoraFinal = Now
            Dim Resultado_Hora As TimeSpan = HoraFinal.Subtract(HoraInicial)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt")
            ' Both totals express the whole elapsed time in their own unit rather than splitting
            ' it into minutes and seconds, so 90 seconds shows as 1.500000 minutes and 90.000000
            ' seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & Resultado_Hora.TotalMinutes.ToString("0.000000") & " minutos e " & Resultado_Hora.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            Resultado_Hora = Nothing

            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' Releases the file handle whatever step failed; whatever was written up to that point
            ' stays on disk, and the temporary rows are left in place until the next run clears
            ' them.
            SW.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
