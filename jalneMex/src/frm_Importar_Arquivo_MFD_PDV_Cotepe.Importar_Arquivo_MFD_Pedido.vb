' Imports one fiscal-printer memory file as sales orders (pedidos) and their items, reading the
' file's lines in three passes. The first pass only checks that E14 coupon, E15 item and E21
' payment records are present, and counts lines for the progress bar. A file missing any of these
' is listed as invalid in the TreeView and passed to Copia_Arquivo_Invalido. The second pass reads
' the ECF series (E01) and the file date (E12), and inserts any E15 material that TBL_MATERIAIS
' lacks. The third pass writes a TBL_PEDIDOS row for each E14 coupon not yet stored, using its
' matching E21 lines, and then a TBL_PEDIDOS_ITENS row for each new E15 line of a stored coupon.
' It relies on values from the second pass and expects E14 lines to come before E15 lines.
Imports ADODB
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Repositorio
Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CaminhoArquivo is read in full several times. Progress, status and results go to the form's
    ''' ProgressBar, st_Status and TreeView, and the timing fields t_inicioArquivo and t_fimTotal
    ''' are shared with the rest of the form.
    ''' </summary>
    Private Sub Importar_Arquivo_MFD_Pedido(ByVal CaminhoArquivo As String)
        Dim tPedidosItens As DataView, tEntidades As DataView
        Dim new_node As TreeNode = New TreeNode
        ' c_CD_ITEM is the item number written for E15 lines. It restarts for each new coupon
        ' number and never drops below the item number given in the file.
        Dim c_CD_ITEM As Long, c_Nro_Regs_Lidos_Total As Long, c_Nro_Movto_Total As Long, c_Nro_Movto As Long, c_Nro_Regs_Lidos As Long
        Dim VL_NOTA_FISCAL As String = "0", VL_DESCONTO_ECF_Total As String = "0", VL_Total_Itens As String = "0"
        Dim VL_DESC_DESP_ECF As String = "0", c_VL_ICMS_Normal As String = "0"
        Dim c_Nro_COO As String = "0", c_NR_CCF As String = "0"
        Dim l_Cliente_CPF_CNPJ As String = "", CD_MATERIAL As String = "", COO_ANTERIOR As String = ""
        Dim encontrouE14 As Boolean = False
        Dim encontrouE15 As Boolean = False
        Dim encontrouE21 As Boolean = False
        ' Per-file start time, used only in the success message. t_inicioTotal is only read here,
        ' to report the time elapsed for the whole batch.
        t_inicioArquivo = Now
        Dim SQL_INVALID As IO.StreamWriter = Nothing
        ' tr_Aux and th_Aux are declared outside the Try so the Catch block can cancel pending
        ' edits and close them. tr_Aux is reused for each pedido and th_Aux for each item.
        Dim tr_Aux As ADODB.Recordset = Nothing, th_Aux As ADODB.Recordset = Nothing

        Try
            Dim rst_Aux As New ADODB.Recordset
            rst_Aux.CursorLocation = CursorLocationEnum.adUseClient
            rst_Aux.ActiveConnection = CnBanco

            tr_Aux = New ADODB.Recordset
            tr_Aux.CursorLocation = CursorLocationEnum.adUseClient
            tr_Aux.ActiveConnection = CnBanco

            th_Aux = New ADODB.Recordset
            th_Aux.CursorLocation = CursorLocationEnum.adUseClient
            th_Aux.ActiveConnection = CnBanco

            Dim i_Serie_ECF_MASTER As String = "", Linha As String = "", Cd_Unidade As String = ""
            Dim l_2D2_Aliquota_Unitaria As String = "", l_NR_SITTRIBUTARIA_ECF As String = ""
            Dim l_Leiaute As String = "", c_Cd_Forma_Pagamento As String = "", c_Cd_Carteira As String = "", CD_ITEM_ECF As String = ""
            Dim VL_TAXA1_ECF As String = "", VL_ICMS1_ECF As String = "", l_VL_TOTAL_ITEM As String = ""
            Dim c_Nro_Tabelas_Pedidos As String = "0", c_CD_ITEM_IMPORTACAO_ANTERIOR As String = "0"
            Dim Data_Emissao2 As String = "", DataEmissao As String = "", c_Cd_Pedido As String = ""
            Dim c_Data_Hora_Servidor As String = Busca_DataHora_Servidor(4)
            Dim Cd_Entidade As String = "", Reg As String = ""
            Dim VL_BASE_ICMS1_ECF As String
            Dim VL_NOTA_ENTRADA_ECF As String
            Dim vResultadoString As String = ""

            ' DoEvents lets the window repaint during the long synchronous import. It is called
            ' the same way throughout the method.
            Me.Text = "Importar Arquivo [" & CaminhoArquivo & "]" : Application.DoEvents()

            Dim vTemp() As String
            ' Material list used to resolve E15 product codes. It is reloaded after each insert so
            ' later lines see new materials.
            Dim tProduto As DataView = Get_Materiais().Tables("TBL_MATERIAIS").DefaultView
            Dim DsNF_Saida As DataSet = New DataSet
            Dim tNF_Saida As DataView, tFormaPagamento As DataView
            Dim DsEntidades As New DataSet
            Dim l_Chave As String = ""
            ' Opening the writer creates or truncates the file. It is closed before the early
            ' return, after validation, and when the import fails.
            SQL_INVALID = New IO.StreamWriter("C:\nMivorioEmp\ArquivoInconsistencias_ImportacaoMFD_Pedido.txt")
            Dim i_data_arquivo_entrada As String = ""
            Dim l_CD_IDENT_FABRICANTE As String = String.Empty
            ' i counts lines plus one. For a 100-line file it ends at 101 and becomes the
            ' ProgressBar maximum.
            Dim i As String = 1
            Dim arc_Integridade As String(), arc_Formas_Pagamento As String()
            Dim c_Nro_Registros_Arquivo As Long
            Dim arc_MFD As String()

            ' First pass, a validity check only. Mid is 1-based, so Mid(line, 1, 3) is the record
            ' type in the first three characters.
            For Each linha_Validacao As String In System.IO.File.ReadAllLines(CaminhoArquivo)
                Dim Linha_Bloco As String = linha_Validacao.ToString
                i = i + 1
                Select Case Mid(Linha_Bloco, 1, 3)
                    Case "E14"
                        encontrouE14 = True
                    Case "E15"
                        encontrouE15 = True
                    Case "E21"
                        encontrouE21 = True
                End Select
            Next

            Libera_Memoria()

            ' Incremented before validation, so invalid files also advance the "[current - total]"
            ' counter shown in the TreeView.
            Nr_Arquivos_Corrente = Nr_Arquivos_Corrente + 1

            ' Each missing block adds a message ending in "]". If all three are missing, three
            ' messages are joined with no separator.
            If Not encontrouE14 Then vResultadoString += "Bloco E14 não Localizado [CUPOM FISCAL]"
            If Not encontrouE15 Then vResultadoString += "Bloco E15 não Localizado [ITENS DO CUPOM FISCAL]"
            If Not encontrouE21 Then vResultadoString += "Bloco E21 não Localizado [FORMAS DA PAGAMENTOS UTILIZADAS NO CUPOM FISCAL]"

            If Not Trim(vResultadoString) = "" Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

                ' A blank node separates this file's entries from the previous file's entries in
                ' the TreeView.
                Me.TreeView.Nodes.Add("")
                new_node = Me.TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] -  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] Inválido! - [Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos]")
                TreeView.SelectedNode = new_node
                ' Every message ends with "]", so splitting on it gives one node per message, with
                ' the "]" put back, plus an empty last piece, which is skipped.
                vTemp = Split(vResultadoString, "]")
                For x As Integer = 0 To vTemp.Length - 2
                    new_node = Me.TreeView.Nodes.Add(vTemp(x) & "]")
                    Me.TreeView.SelectedNode = new_node
                Next
                SQL_INVALID.Close()
                Copia_Arquivo_Invalido(CaminhoArquivo)
                Return
            End If

            ' The third pass adds one per line, so with Maximum = lines + 1 the bar stays in
            ' range.
            ProgressBar.Value = 0 : ProgressBar.Maximum = CInt(i)
            st_Status.Text = "Aguarde... Validando Entidades no arquivo " & CaminhoArquivo : Application.DoEvents()
            ' Second pass. It captures the ECF series and the file date, and creates any material
            ' that E15 lines refer to but TBL_MATERIAIS lacks.
            For Each linha_Integridade As String In System.IO.File.ReadAllLines(CaminhoArquivo)
                Linha = linha_Integridade.ToString

                If Mid(Linha, 1, 3) = "E01" Then
                    ' The E01 series is 20 characters from position 4. It ends up in
                    ' DS_OBS_INTERNA of each pedido.
                    i_Serie_ECF_MASTER = Mid(Linha, 4, 20)
                End If
                If Mid(Linha, 1, 3) = "E12" Then
                    ' The E12 date is 8 characters from position 65. Later queries use it to load
                    ' the pedidos of this date.
                    i_data_arquivo_entrada = Mid(Linha, 65, 8)
                End If
                If Mid(Linha, 1, 3) = "E15" Then
                    st_Status.Text = "Aguarde... Pesquisando Material - " & Trim(Mid(Linha, 62, 14)) : Application.DoEvents()

                    ' The product code is 14 characters at position 62. After trimming, more than
                    ' 10 characters is treated as a barcode (CD_CODBARRA). Anything shorter is a
                    ' numeric CD_MATERIAL, and CLng throws on a non-numeric short code, which ends
                    ' in the Catch block.
                    If Len(Trim(Mid(Linha, 62, 14))) > 10 Then
                        tProduto.RowFilter = "CD_CODBARRA = '" & Replace(Trim(Mid(Linha, 62, 14)), "'", "''") & "'"
                    Else
                        tProduto.RowFilter = " CD_MATERIAL = " & CLng(Trim(Mid(Linha, 62, 14)))
                    End If
                    ' Count is compared through Trim as text. A zero count means the material is
                    ' missing and gets inserted.
                    If Trim(tProduto.Count) <= 0 Then
                        st_Status.Text = "Aguarde... Pesquisando Unidade - " & Mid(Linha, 183, 3) : Application.DoEvents()
                        ' The unit abbreviation is 3 characters at position 183. If no unit
                        ' matches, CD_UNIDADE falls back to 1.
                        Cd_Unidade = Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "DS_ABREVIATURA = '" & Replace(Mid(Linha, 183, 3), "'", "''") & "'", "")
                        If Cd_Unidade = "" Then Cd_Unidade = 1

                        l_NR_SITTRIBUTARIA_ECF = "N"
                        l_2D2_Aliquota_Unitaria = Mid(Linha, 224, 7)
                        If Mid(l_2D2_Aliquota_Unitaria, 3, 1) = "T" Then
                            l_NR_SITTRIBUTARIA_ECF = "T"
                        End If
                        If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "F" Then
                            l_NR_SITTRIBUTARIA_ECF = "F"
                        End If
                        If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "I" Then
                            l_NR_SITTRIBUTARIA_ECF = "I"
                        End If
                        If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "N" Then
                            l_NR_SITTRIBUTARIA_ECF = "N"
                        End If

                        st_Status.Text = "Aguarde... Gravando Material - " & Trim(Mid(Linha, 62, 14)) : Application.DoEvents()

                        Dim cmd_Material As New ADODB.Command
                        Dim l_Valores As String()
                        cmd_Material.ActiveConnection = CnBanco

                        If Len(Trim(Mid(Linha, 62, 14))) > 10 Then

                            ' Barcode materials get a new CD_MATERIAL from Busca_MaxItem. Short
                            ' codes use the file's code itself as CD_MATERIAL.
                            l_CD_IDENT_FABRICANTE = Busca_MaxItem("CD_MATERIAL", "TBL_MATERIAIS", "")

                            cmd_Material.CommandText = "INSERT INTO DBO.TBL_MATERIAIS " &
                                        "(CD_MATERIAL, " &
                                        " CD_USUARIO, " &
                                        " CD_USUARIOAT, " &
                                        " CD_UNIDADE, " &
                                        " DS_MATERIAL, " &
                                        " DS_MATERIAL_NF, " &
                                        " CD_SUBGRUPO, " &
                                        " CD_TIPO_ITEM, " &
                                        " CD_GENERO, " &
                                        " DT_ATUALIZACAO, " &
                                        " NR_SITTRIBUTARIA_ECF, " &
                                        " CD_IMPORTACAO, " &
                                        " CD_CODBARRA) " &
                                        "VALUES " &
                                        "(?, ?, ?, ?, ?, ?, ?, ?, '99', GETDATE(), ?, ?, ?)"
                            ' Eleven values fill the eleven "?" placeholders in order, since
                            ' CD_GENERO and DT_ATUALIZACAO are SQL literals. The raw 14-character
                            ' field is stored as both CD_IMPORTACAO and CD_CODBARRA.
                            l_Valores = New String() {l_CD_IDENT_FABRICANTE, CStr(Codigo_Usuario), CStr(Codigo_Usuario), Cd_Unidade,
                                        Trim(Mid(Linha, 76, 100)), Trim(Mid(Linha, 76, 100)), txt_SubGrupo.Text, txt_Tipo_Item.Text,
                                        l_NR_SITTRIBUTARIA_ECF, Mid(Linha, 62, 14), Mid(Linha, 62, 14)}

                        Else
                            cmd_Material.CommandText = "INSERT INTO DBO.TBL_MATERIAIS " &
                                        "(CD_MATERIAL, " &
                                        " CD_USUARIO, " &
                                        " CD_USUARIOAT, " &
                                        " CD_UNIDADE, " &
                                        " DS_MATERIAL, " &
                                        " DS_MATERIAL_NF, " &
                                        " CD_SUBGRUPO, " &
                                        " CD_TIPO_ITEM, " &
                                        " CD_GENERO, " &
                                        " DT_ATUALIZACAO, " &
                                        " NR_SITTRIBUTARIA_ECF, " &
                                        " CD_IMPORTACAO) " &
                                        "VALUES " &
                                        "(?, ?, ?, ?, ?, ?, ?, ?, '99', GETDATE(), ?, ?)"
                            ' Ten values for ten placeholders. The untrimmed code field is used as
                            ' CD_MATERIAL and as CD_IMPORTACAO.
                            l_Valores = New String() {Mid(Linha, 62, 14), CStr(Codigo_Usuario), CStr(Codigo_Usuario), Cd_Unidade,
                                        Trim(Mid(Linha, 76, 100)), Trim(Mid(Linha, 76, 100)), txt_SubGrupo.Text, txt_Tipo_Item.Text,
                                        l_NR_SITTRIBUTARIA_ECF, Mid(Linha, 62, 14)}
                        End If

                        For Each l_Valor As String In l_Valores
                            ' Parameters are unnamed and bound by position. The size is at least
                            ' 1, so an empty value (such as a blank SubGrupo box) still gets a
                            ' positive length.
                            cmd_Material.Parameters.Append(cmd_Material.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(Len(l_Valor), 1), l_Valor))
                        Next
                        cmd_Material.Execute()

                        ' Reloading here stops a second E15 line for the same product from
                        ' inserting it again.
                        tProduto = Get_Materiais().Tables("TBL_MATERIAIS").DefaultView
                    End If
                End If
            Next
            SQL_INVALID.Close()


            st_Status.Text = "Validação do arquivo " & CaminhoArquivo & " concluída." : Application.DoEvents()
            Libera_Memoria()

            ' Payment forms are loaded once. Each E14 coupon narrows this view by description.
            tFormaPagamento = Get_Forma_Pagamento().Tables("TBL_FINANCEIRO_FORMAS_PAGAMENTO").DefaultView

            ' DsEntidades is a fresh DataSet, so this branch runs on every call and tEntidades is
            ' always set before the third pass.
            If DsEntidades.Tables.Count <= 0 Then
                DsEntidades = Get_Entidades()
                tEntidades = DsEntidades.Tables("TBL_ENTIDADES").DefaultView
            End If

            ' arc_Integridade is searched for E21 lines for each coupon, while arc_MFD drives the
            ' main loop.
            arc_Integridade = System.IO.File.ReadAllLines(CaminhoArquivo)
            arc_MFD = System.IO.File.ReadAllLines(CaminhoArquivo)
            ' New String(15) has 16 slots, 0 to 15, which matches the limit of
            ' c_Nro_Registros_Arquivo <= 15 below.
            arc_Formas_Pagamento = New String(15) {}
            c_Nro_Registros_Arquivo = 0

            st_Status.Text = "Aguarde... Carregando Pedidos" : Application.DoEvents()
            ' Loads pedidos of the E12 date that already have CD_INTEGRACAO. The yyyymmdd text
            ' from E12 goes straight into CONVERT with style 102.
            DsNF_Saida = Get_Pedido("(CD_INTEGRACAO IS NOT NULL) AND (DT_EMISSAO = CONVERT(DATETIME, '" & Replace(i_data_arquivo_entrada, "'", "''") & "', 102))")
            tNF_Saida = DsNF_Saida.Tables("SEL_PEDIDOS").DefaultView
            ' If the query returns no table, the whole E14 branch is skipped and no pedidos are
            ' created.
            c_Nro_Tabelas_Pedidos = DsNF_Saida.Tables.Count

            ' Third pass, in file order. E14 lines create pedidos and E15 lines create items for
            ' pedidos already stored.
            For Each linha_MFD As String In arc_MFD
                Linha = linha_MFD.ToString

                ProgressBar.Value = ProgressBar.Value + 1

                Select Case Mid(Linha, 1, 3)
                    Case "E14"   ' Pedidos
                        st_Status.Text = "Aguarde... Pesquisando Pedido - " & Mid(Linha, 53, 6) : Application.DoEvents()

                        c_Nro_Movto_Total = c_Nro_Movto_Total + 1

                        ' The date is 8 characters at 59 in YYYYMMDD form. DataEmissao keeps it
                        ' raw for Excluir_Movimentos_Pedidos. Data_Emissao2 is rearranged to
                        ' DD/MM/YYYY for CDate and the recordset fields.
                        DataEmissao = Mid(Linha, 59, 8)
                        Data_Emissao2 = Mid(Linha, 59, 8)
                        Data_Emissao2 = Mid(Data_Emissao2, 7, 2) & "/" & Mid(Data_Emissao2, 5, 2) & "/" & Mid(Data_Emissao2, 1, 4)

                        ' Verificar pedidos ja importados e nfs de entrada
                        If c_Nro_Tabelas_Pedidos > 0 Then

                            ' A zero count means no stored pedido matches the view's current
                            ' filter. Before any E15 line that filter covers every pedido of the
                            ' file date, so a file whose date already has imported pedidos takes
                            ' the Else branch.
                            If tNF_Saida.Count <= 0 Then
                                Dim rst_Busca As Recordset = tr_Aux
                                If rst_Busca.State = 1 Then rst_Busca.Close()
                                ' The coupon number is 6 characters at 53. CLng drops its leading
                                ' zeros to match the stored CD_INTEGRACAO, so "000123" is searched
                                ' as 123.
                                SqlPesq = "SELECT * FROM DBO.TBL_PEDIDOS WHERE (CD_INTEGRACAO = " & CLng(Mid(Linha, 53, 6)) & ") AND (DT_EMISSAO = CONVERT(DATETIME , '" & Format(CDate(Data_Emissao2), "yyyy-MM-dd") & "', 102))"
                                rst_Busca.Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                ' The row is added only if this coupon and date are not already
                                ' stored, which keeps a re-read coupon from being duplicated.
                                If rst_Busca.RecordCount <= 0 Then
                                    st_Status.Text = "Aguarde... Gravando Pedido - " & Mid(Linha, 53, 6) : Application.DoEvents()
                                    rst_Busca.AddNew()
                                    Data_Emissao2 = Mid(Linha, 59, 8)
                                    Data_Emissao2 = Mid(Data_Emissao2, 7, 2) & "/" & Mid(Data_Emissao2, 5, 2) & "/" & Mid(Data_Emissao2, 1, 4)

                                    rst_Busca.Fields("DT_EMISSAO").Value = Data_Emissao2
                                    ' COO (position 53) and CCF (position 47) go through CDbl to
                                    ' drop leading zeros, so "000123" is kept as "123".
                                    c_Nro_COO = (CDbl(Mid(Linha, 53, 6))) ' CD_INTEGRACAO
                                    c_NR_CCF = (CDbl(Mid(Linha, 47, 6)))

                                    ' The total is 12 integer digits at 109 plus 2 decimals at
                                    ' 121. "000000001234" and "56" give "000000001234.56" for the
                                    ' field. The comma form is what CDbl parses when the culture
                                    ' uses a comma as the decimal separator.
                                    rst_Busca.Fields("VL_TOTAL").Value = Mid(Linha, 109, 12) & "." & Mid(Linha, 121, 2)
                                    VL_NOTA_ENTRADA_ECF = (CDbl(Mid(Linha, 109, 12) & "," & Mid(Linha, 121, 2)))

                                    ' The discount is 11 integer digits at 81 plus 2 decimals at
                                    ' 92.
                                    rst_Busca.Fields("VL_DESCONTO").Value = Mid(Linha, 81, 11) & "." & Mid(Linha, 92, 2)

                                    ' The one-character flag at 123 picks CD_STATUS 4 when it is
                                    ' "S" and 2 otherwise. Only "S" coupons add their total to
                                    ' VL_DESC_DESP_ECF.
                                    If Mid(Linha, 123, 1) = "S" Then
                                        rst_Busca.Fields("CD_STATUS").Value = 4
                                        VL_DESC_DESP_ECF = VL_DESC_DESP_ECF + CDbl(Mid(Linha, 109, 12) & "," & Mid(Linha, 121, 2))
                                    Else
                                        rst_Busca.Fields("CD_STATUS").Value = 2
                                    End If

                                    'VERIFICAR SE O CLIENTE CONSUMIDOR É PESSOA JURÍDICA OU FÍSICA PARA ENCONTRAR CORRETAMENTE SEU CÓDIGO
                                    l_Cliente_CPF_CNPJ = "000.000.000-00"
                                    ' The buyer document is 14 characters at 178. CDbl removes
                                    ' leading zeros, so "00012345678901" becomes "12345678901".
                                    ' With 11 or fewer digits it is padded to 11 and masked as
                                    ' "123.456.789-01". Longer values are padded to 14 and masked
                                    ' as ##.###.###/####-##. A non-numeric field keeps the
                                    ' all-zero CPF.
                                    If IsNumeric(Mid(Linha, 178, 14)) Then

                                        l_Cliente_CPF_CNPJ = CDbl(Mid(Linha, 178, 14))

                                        If Len(l_Cliente_CPF_CNPJ) <= 11 Then
                                            l_Cliente_CPF_CNPJ = l_Cliente_CPF_CNPJ.PadLeft(11, "0")
                                            l_Cliente_CPF_CNPJ = Mid(l_Cliente_CPF_CNPJ, 1, 3) & "." & Mid(l_Cliente_CPF_CNPJ, 4, 3) & "." & Mid(l_Cliente_CPF_CNPJ, 7, 3) & "-" & Mid(l_Cliente_CPF_CNPJ, 10, 2)
                                        Else
                                            l_Cliente_CPF_CNPJ = CDbl(Mid(Linha, 178, 14))
                                            l_Cliente_CPF_CNPJ = l_Cliente_CPF_CNPJ.PadLeft(14, "0")
                                            l_Cliente_CPF_CNPJ = Mid(l_Cliente_CPF_CNPJ, 1, 2) & "." & Mid(l_Cliente_CPF_CNPJ, 3, 3) & "." & Mid(l_Cliente_CPF_CNPJ, 6, 3) & "/" & Mid(l_Cliente_CPF_CNPJ, 9, 4) & "-" & Mid(l_Cliente_CPF_CNPJ, 13, 2)
                                        End If

                                    End If

                                    ' With no buyer document, the customer is the one typed in
                                    ' txt_Entidade, or 1. Its stored CPF/CNPJ, without the mask,
                                    ' becomes the text placed in the order's notes.
                                    If l_Cliente_CPF_CNPJ = "000.000.000-00" Or l_Cliente_CPF_CNPJ = "00.000.000/0000-00" Then
                                        ' Buscar o cliente pelo codigo informado na tela de importacao
                                        If IsNumeric(txt_Entidade.Text) Then
                                            Cd_Entidade = txt_Entidade.Text
                                        Else
                                            Cd_Entidade = "1"
                                        End If

                                        st_Status.Text = "Aguarde... Pesquisando Código do Cliente." : Application.DoEvents()
                                        l_Chave = Busca_Campo_Tabela(Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cd_Entidade, "")
                                        If Trim(l_Chave) = "" Then l_Chave = "000.000.000-00"
                                        ' Limpa Mascara
                                        l_Chave = Replace(l_Chave, ".", "") : l_Chave = Replace(l_Chave, "/", "") : l_Chave = Replace(l_Chave, "-", "")
                                        tEntidades.RowFilter = "NR_CPFCNPJ = '" & Replace(l_Chave, "'", "''") & "'"
                                        l_Cliente_CPF_CNPJ = l_Chave
                                    Else
                                        st_Status.Text = "Aguarde... Pesquisando Código do Cliente." : Application.DoEvents()
                                        l_Chave = Replace(l_Cliente_CPF_CNPJ, ".", "") : l_Chave = Replace(l_Chave, "/", "") : l_Chave = Replace(l_Chave, "-", "")
                                        tEntidades.RowFilter = "NR_CPFCNPJ = '" & Replace(l_Chave, "'", "''") & "'"

                                        ' Entity codes are matched on the unmasked document
                                        ' through DBO.LIMPAR_CNPJ_ALFANUMERICO. No match leaves
                                        ' Cd_Entidade empty, which the check below replaces.
                                        Cd_Entidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "(DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Replace(l_Chave, "'", "''") & "')", "")
                                    End If

                                    ' The fallback is the same as for a missing document: the
                                    ' txt_Entidade value if it is numeric, otherwise 1.
                                    If Not IsNumeric(Cd_Entidade) Then
                                        If IsNumeric(txt_Entidade.Text) Then
                                            Cd_Entidade = txt_Entidade.Text
                                        Else
                                            Cd_Entidade = "1"
                                        End If
                                    End If

                                    rst_Busca.Fields("CD_CLIENTE").Value = Cd_Entidade ' CLIENTE FINAL DO CUPOM FISCAL

                                    ' These are reset for each coupon, so payment data from one
                                    ' coupon does not carry into the next.
                                    c_Nro_Registros_Arquivo = 0 : c_VL_ICMS_Normal = "0" : l_Leiaute = ""

                                    ' Scans every E21 line for ones whose coupon number (position
                                    ' 47) equals this E14 coupon (position 53) and whose flag at
                                    ' 93 is "N". The description at 65 (15 characters) of the last
                                    ' such line decides the payment form. The amounts at 80 and 91
                                    ' are summed into c_VL_ICMS_Normal.
                                    For Each linha_Integridade As String In arc_Integridade
                                        Reg = linha_Integridade.ToString
                                        If Mid(Reg, 1, 3) = "E21" Then

                                            If Mid(Linha, 53, 6) = Mid(Reg, 47, 6) Then
                                                If Trim(Mid(Reg, 93, 1)) = "N" Then

                                                    l_Leiaute = Trim(Mid(Reg, 65, 15))

                                                    ' Only the first 16 matching payment lines are
                                                    ' stored and summed. Later ones still update
                                                    ' l_Leiaute.
                                                    If c_Nro_Registros_Arquivo <= 15 Then
                                                        arc_Formas_Pagamento(CInt(c_Nro_Registros_Arquivo)) = l_Leiaute
                                                        c_Nro_Registros_Arquivo = c_Nro_Registros_Arquivo + 1

                                                        'buscar totais dos meios de pagamento
                                                        c_VL_ICMS_Normal = c_VL_ICMS_Normal + CDbl(Trim(Mid(Reg, 80, 11)) & "," & Trim(Mid(Reg, 91, 2)))
                                                    End If

                                                End If
                                            End If
                                        End If
                                    Next


                                    st_Status.Text = "Aguarde... Pesquisando Código Forma de Pagamento." : Application.DoEvents()

                                    ' A non-empty description must exist in the payment-form view.
                                    ' Otherwise tFormaPagamento(0) throws, and the Catch block
                                    ' marks the file invalid.
                                    If Trim(l_Leiaute) <> "" Then
                                        tFormaPagamento.RowFilter = "DS_FORMA_PAGAMENTO = '" & Replace(Trim(l_Leiaute.ToUpper), "'", "''") & "'"
                                        c_Cd_Forma_Pagamento = tFormaPagamento(0).Row("CD_FORMA_PAGAMENTO").ToString
                                    Else
                                        c_Cd_Forma_Pagamento = Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "UPPER(DS_FORMA_PAGAMENTO) = '" & Replace(Trim(l_Leiaute.ToUpper), "'", "''") & "'", "")
                                    End If


                                    ' The portfolio (carteira) comes from the chosen payment
                                    ' form's CD_CARTEIRA_PDV. A missing or non-numeric value
                                    ' becomes 1.
                                    c_Cd_Carteira = Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA_PDV", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & c_Cd_Forma_Pagamento, "")

                                    If Not IsNumeric(c_Cd_Carteira) Then
                                        c_Cd_Carteira = "1"
                                    End If

                                    st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & Mid(Linha, 53, 6) : Application.DoEvents()
                                    rst_Busca.Fields("CD_FORMA_PAGAMENTO").Value = c_Cd_Forma_Pagamento ' CD_FORMA_PAGAMENTO
                                    rst_Busca.Fields("CD_CARTEIRA").Value = c_Cd_Carteira ' CD_CARTEIRA
                                    rst_Busca.Fields("CD_VENDEDOR").Value = 1
                                    rst_Busca.Fields("CD_EMPRESA").Value = Codigo_Empresa
                                    rst_Busca.Fields("CD_FILIAL").Value = Codigo_Filial
                                    rst_Busca.Fields("CD_FRETE").Value = 1
                                    rst_Busca.Fields("CD_INTEGRACAO").Value = c_Nro_COO
                                    rst_Busca.Fields("CD_USUARIO").Value = Codigo_Usuario
                                    rst_Busca.Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                    ' Series, coupon and CCF numbers are kept only in this text
                                    ' field. CD_INTEGRACAO holds the coupon number used for
                                    ' matching.
                                    rst_Busca.Fields("DS_OBS_INTERNA").Value = "Pedido Gerado Através de Importação do Arquivo CAT/MFD" & vbNewLine & "Cliente CPF/CNPJ: " & l_Cliente_CPF_CNPJ & vbNewLine & "CUPOM FISCAL NRO: " & c_Nro_COO & " CCF: " & c_NR_CCF & vbNewLine & "Número Série ECF: " & i_Serie_ECF_MASTER

                                    rst_Busca.Fields("DT_ENTREGA").Value = Data_Emissao2
                                    rst_Busca.Fields("CD_ORIGEM_DADOS").Value = 44

                                    c_Nro_Movto = c_Nro_Movto + 1
                                    ' After Update, the new CD_PEDIDO is read from the same row.
                                    ' It is then added to the shared Lista_Pedidos.
                                    rst_Busca.Update()

                                    'ATUALIZA LISTA DE PEDIDOS
                                    c_Cd_Pedido = rst_Busca.Fields("CD_PEDIDO").Value
                                    Lista_Pedidos.Add(CInt(c_Cd_Pedido))
                                End If

                                ' Clearing rst_Busca only drops the local alias. tr_Aux keeps the
                                ' closed recordset for the next coupon.
                                If rst_Busca.State = 1 Then rst_Busca.Close()
                                rst_Busca = Nothing
                            Else
                                System.Windows.Forms.Application.DoEvents()
                                ' The warning is shown, movements for the raw YYYYMMDD date are
                                ' deleted, and the method returns without importing anything from
                                ' this file.
                                MsgBox("IMPORTAÇÃO NÃO EFETUADA!" & vbNewLine & vbNewLine & "ESTE ARQUIVO CONTÉM UMA IMPORTAÇÃO PARCIAL." & vbNewLine & vbNewLine & "PARA IMPORTAR ESTE ARQUIVO, SERÁ EXCLUÍDA A IMPORTAÇÃO ANTERIOR!", MsgBoxStyle.Critical, My.Application.Info.Title)
                                Excluir_Movimentos_Pedidos(DataEmissao)
                                Exit Sub
                            End If
                        End If

                    Case "E15"
                        ' Item lines carry the coupon number at 47 (6 characters) and the item
                        ' number at 59 (3 characters).
                        st_Status.Text = "Aguarde... Pesquisando Itens do Pedido - " & Mid(Linha, 47, 6) & " - Item " & CDbl(Mid(Linha, 59, 3)) : Application.DoEvents()
                        Dim rst_ItemPedido As Recordset = th_Aux

                        ' The counter starts at "0", so the first E15 line reloads pedidos (now
                        ' including those created from E14 lines), pedido items and materials.
                        ' Storing the table count then skips this reload on later lines.
                        If CDbl(c_CD_ITEM_IMPORTACAO_ANTERIOR) <= 0 Then
                            DsNF_Saida = Get_Pedido("(DT_EMISSAO = CONVERT(DATETIME ,'" & Replace(i_data_arquivo_entrada, "'", "''") & "', 102)) AND CD_INTEGRACAO IS NOT NULL")
                            tNF_Saida = DsNF_Saida.Tables("SEL_PEDIDOS").DefaultView
                            tPedidosItens = Get_Pedido_Item("(DT_EMISSAO = CONVERT(DATETIME ,'" & Replace(i_data_arquivo_entrada, "'", "''") & "', 102)) AND CD_INTEGRACAO IS NOT NULL").Tables("SEL_PEDIDOS_ITENS").DefaultView

                            c_CD_ITEM_IMPORTACAO_ANTERIOR = DsNF_Saida.Tables.Count
                            tProduto = Get_Materiais().Tables("TBL_MATERIAIS").DefaultView

                        End If
                        ' Narrows the pedidos to this item's coupon. Lines whose coupon was never
                        ' stored are skipped below.
                        tNF_Saida.RowFilter = "CD_INTEGRACAO = " & CLng(Mid(Linha, 47, 6))

                        c_Nro_Regs_Lidos_Total = c_Nro_Regs_Lidos_Total + 1

                        ' Both running sums add the item total, 12 digits at 210 plus 2 decimals
                        ' at 222.
                        VL_NOTA_FISCAL = CDbl(Mid(Linha, 210, 12) & "," & Mid(Linha, 222, 2)) + VL_NOTA_FISCAL

                        VL_Total_Itens = VL_Total_Itens + CDbl(Mid(Linha, 210, 12) & "," & Mid(Linha, 222, 2))

                        'localiza NF ja importada
                        If tNF_Saida.Count > 0 Then
                            CD_ITEM_ECF = tNF_Saida(0).Row("CD_PEDIDO").ToString
                            ' An item already stored under this pedido with the file's item number
                            ' is skipped, so re-reading a file does not duplicate items.
                            tPedidosItens.RowFilter = "CD_PEDIDO = " & CD_ITEM_ECF & " AND CD_ITEM = " & CLng(Mid(Linha, 59, 3))

                            If CDbl(Trim(tPedidosItens.Count)) <= 0 Then
                                ' The variable named CD_MATERIAL holds the coupon number here. A
                                ' change of coupon resets the item counter.
                                CD_MATERIAL = Mid(Linha, 47, 6)
                                If Trim(CD_MATERIAL) <> Trim(COO_ANTERIOR) Then
                                    COO_ANTERIOR = CD_MATERIAL
                                    c_CD_ITEM = 0
                                End If

                                ' The counter goes up by one and is raised to the file's item
                                ' number if that is larger. For a new coupon whose first line says
                                ' item 3, the counter goes 0, then 1, then 3. A file item number
                                ' of 0 leaves the plain sequence.
                                c_CD_ITEM = c_CD_ITEM + 1
                                If CDbl(Mid(Linha, 59, 3)) > 0 Then
                                    If c_CD_ITEM < CDbl(Mid(Linha, 59, 3)) Then
                                        c_CD_ITEM = CDbl(Mid(Linha, 59, 3))
                                    End If
                                End If

                                If rst_ItemPedido.State = 1 Then rst_ItemPedido.Close()
                                SqlPesq = "SELECT CD_PEDIDO, " &
                                                           "CD_ITEM, " &
                                                           "CD_MATERIAL, " &
                                                           "CD_CME, " &
                                                           "DS_MATERIAL, " &
                                                           "DS_UNIDADE, " &
                                                           "DS_CME, " &
                                                           "NR_QUANTIDADE, " &
                                                           "VL_UNITARIO, " &
                                                           "VL_TOTAL, " &
                                                           "AL_ICMS, " &
                                                           "VL_BASE_ICMS, " &
                                                           "VL_ICMS, " &
                                                           "VL_DESCONTO_ITEM, " &
                                                           "VL_DESCONTO_RATEADO, " &
                                                           "CD_USUARIO, " &
                                                           "CD_USUARIOAT, " &
                                                           "CD_VENDEDOR, " &
                                                           "DT_CADASTRO, " &
                                                           "DT_ATUALIZACAO " &
                                           "FROM DBO.TBL_PEDIDOS_ITENS " &
                                           "WHERE (CD_PEDIDO = " & CD_ITEM_ECF & ") AND (CD_ITEM = " & c_CD_ITEM & ")"

                                ' Opens the (normally empty) set for this key so AddNew has the
                                ' item table's columns to fill.
                                rst_ItemPedido.Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                SqlPesq = String.Empty
                                ' Grava Item
                                st_Status.Text = "Aguarde... Gravando Itens do Pedido - " & Mid(Linha, 47, 6) & " - Item " & CDbl(Mid(Linha, 59, 3)) : Application.DoEvents()
                                rst_ItemPedido.AddNew()

                                rst_ItemPedido.Fields("CD_PEDIDO").Value = CD_ITEM_ECF
                                rst_ItemPedido.Fields("CD_ITEM").Value = c_CD_ITEM

                                ' Barcode items take CD_MATERIAL from the material view, which
                                ' includes materials created in the second pass. A missing barcode
                                ' makes tProduto(0) throw.
                                If Len(Trim(Mid(Linha, 62, 14))) > 10 Then
                                    tProduto.RowFilter = "CD_CODBARRA = '" & Replace(Trim(Mid(Linha, 62, 14)), "'", "''") & "'"
                                    rst_ItemPedido.Fields("CD_MATERIAL").Value = tProduto(0).Row("CD_MATERIAL").ToString
                                Else
                                    rst_ItemPedido.Fields("CD_MATERIAL").Value = Trim(Mid(Linha, 62, 14))
                                End If

                                rst_ItemPedido.Fields("DS_MATERIAL").Value = Tira_CaracteresEspeciais(Mid(Linha, 76, 100)) ' NOME

                                If Trim(Mid(Linha, 183, 3)) <> "" Then
                                    rst_ItemPedido.Fields("DS_UNIDADE").Value = Mid(Linha, 183, 3) ' UNIDADE
                                Else
                                    rst_ItemPedido.Fields("DS_UNIDADE").Value = "UN"
                                End If

                                ' Quantity is 7 digits at 176, and the digit at 266 gives the
                                ' number of decimals. "0001500" with 3 decimals keeps 4 integer
                                ' digits, giving "0001" & "." & "500".
                                l_VL_TOTAL_ITEM = 7 - Mid(Linha, 266, 1)
                                rst_ItemPedido.Fields("NR_QUANTIDADE").Value = ((Mid(Linha, 176, l_VL_TOTAL_ITEM)) & "." & Microsoft.VisualBasic.Right(Mid(Linha, 176, 7), 7 - l_VL_TOTAL_ITEM))

                                ' Unit price is 8 digits at 186, with the number of decimals at
                                ' 267. "00001250" with 2 decimals gives "000012.50".
                                l_VL_TOTAL_ITEM = 8 - Mid(Linha, 267, 1)
                                rst_ItemPedido.Fields("VL_UNITARIO").Value = ((Mid(Linha, 186, l_VL_TOTAL_ITEM)) & "." & Microsoft.VisualBasic.Right(Mid(Linha, 186, 8), 8 - l_VL_TOTAL_ITEM))

                                rst_ItemPedido.Fields("VL_TOTAL").Value = Mid(Linha, 210, 12) & "." & Mid(Linha, 222, 2)

                                VL_BASE_ICMS1_ECF = Mid(Linha, 210, 12) & "," & Mid(Linha, 222, 2)

                                ' LAYOUT RELATIVO A 24 ALIQUOTAS
                                l_2D2_Aliquota_Unitaria = Mid(Linha, 224, 7)
                                If Mid(l_2D2_Aliquota_Unitaria, 3, 1) = "T" Then
                                    VL_TAXA1_ECF = Mid(l_2D2_Aliquota_Unitaria, 4, 2) & "," & Mid(l_2D2_Aliquota_Unitaria, 6, 2)
                                    If CDbl(VL_TAXA1_ECF) > 0 Then
                                        VL_ICMS1_ECF = (CDbl(VL_BASE_ICMS1_ECF) * CDbl(VL_TAXA1_ECF)) / 100
                                    Else
                                        VL_ICMS1_ECF = "0"
                                    End If

                                    ' An "S" at 231 zeroes both rate and ICMS. The base keeps the
                                    ' item total.
                                    If Mid(Linha, 231, 1) = "S" Then
                                        VL_TAXA1_ECF = 0
                                    End If
                                    ' cancelado
                                    If Mid(Linha, 231, 1) = "S" Then
                                        VL_ICMS1_ECF = 0
                                    End If

                                    ' The values are switched to dot decimals for the recordset
                                    ' fields, after the comma forms have been used with CDbl.
                                    VL_BASE_ICMS1_ECF = Replace((VL_BASE_ICMS1_ECF), ",", ".")
                                    VL_TAXA1_ECF = Replace((VL_TAXA1_ECF), ",", ".")


                                    ' ICMS NO ITEM COTEPE 2.0 FORMA DE ARMAZENAR E REALIZAR OS CALCULOS 3 CASAS DECIMAIS
                                    If cmb_Decimais_ICMS.SelectedIndex = 1 Then
                                        VL_ICMS1_ECF = Replace(Format(CDbl(VL_ICMS1_ECF), "0.000"), ",", ".")
                                    Else
                                        VL_ICMS1_ECF = Replace(Format(CDbl(VL_ICMS1_ECF), "0.00"), ",", ".")
                                    End If

                                    ' Only "T" items get AL_ICMS, VL_BASE_ICMS and VL_ICMS. Other
                                    ' rate codes leave these fields unset.
                                    rst_ItemPedido.Fields("AL_ICMS").Value = VL_TAXA1_ECF
                                    rst_ItemPedido.Fields("VL_BASE_ICMS").Value = VL_BASE_ICMS1_ECF
                                    rst_ItemPedido.Fields("VL_ICMS").Value = VL_ICMS1_ECF

                                    rst_ItemPedido.Fields("CD_CME").Value = txt_Natureza.Text
                                    rst_ItemPedido.Fields("DS_CME").Value = lbl_Natureza.Text

                                End If

                                ' Rates starting with "F", or blank, use the ST nature fields.
                                ' Rates starting with "I" or "N" use the normal nature, as "T"
                                ' does.
                                If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "F" Or Trim(Mid(l_2D2_Aliquota_Unitaria, 1, 1)) = "" Then
                                    rst_ItemPedido.Fields("CD_CME").Value = txt_Natureza_ST.Text
                                    rst_ItemPedido.Fields("DS_CME").Value = lbl_Natureza_ST.Text
                                End If

                                If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "I" Then
                                    rst_ItemPedido.Fields("CD_CME").Value = txt_Natureza.Text
                                    rst_ItemPedido.Fields("DS_CME").Value = lbl_Natureza.Text
                                End If

                                If Mid(l_2D2_Aliquota_Unitaria, 1, 1) = "N" Then
                                    rst_ItemPedido.Fields("CD_CME").Value = txt_Natureza.Text
                                    rst_ItemPedido.Fields("DS_CME").Value = lbl_Natureza.Text
                                End If

                                ' The item discount is 6 integer digits at 194 plus 2 decimals at
                                ' 200.
                                rst_ItemPedido.Fields("VL_DESCONTO_ITEM").Value = Mid(Linha, 194, 6) & "." & Mid(Linha, 200, 2)

                                rst_ItemPedido.Fields("CD_USUARIO").Value = Codigo_Usuario
                                rst_ItemPedido.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                rst_ItemPedido.Fields("CD_VENDEDOR").Value = 1
                                ' The server time is fetched once for each of the two fields.
                                rst_ItemPedido.Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
                                rst_ItemPedido.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                                c_Nro_Regs_Lidos = c_Nro_Regs_Lidos + 1
                                VL_DESCONTO_ECF_Total = CDbl(Mid(Linha, 210, 12) & "," & Mid(Linha, 222, 2)) + VL_DESCONTO_ECF_Total

                                rst_ItemPedido.Update()

                            End If
                        End If

                        ' The recordset is closed on every E15 line, including skipped ones.
                        ' th_Aux is reused for the next item.
                        If rst_ItemPedido.State = 1 Then rst_ItemPedido.Close()
                        rst_ItemPedido = Nothing
                End Select

            Next


            DsNF_Saida = Nothing

            If rst_Aux.State = 1 Then rst_Aux.Close()
            rst_Aux = Nothing

            If tr_Aux.State = 1 Then tr_Aux.Close()
            tr_Aux = Nothing
            If th_Aux.State = 1 Then th_Aux.Close()
            th_Aux = Nothing


            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)

            t_fimTotal = Now
            t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

            ' The shared flag X_Gerar_Requisicao_Pedido decides whether requisitions are generated
            ' after a successful import.
            If X_Gerar_Requisicao_Pedido = True Then
                Gerar_Requisicao()
            End If

            ' Only files that complete the third pass reach Copia_Arquivo_Importado. Failures and
            ' partial-import aborts do not.
            Copia_Arquivo_Importado(CaminhoArquivo)

            new_node = Me.TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Tempo de Importação do Arquivo: " & t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos" & " - " & "[ Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos]")
            TreeView.SelectedNode = new_node
            new_node = Me.TreeView.Nodes.Add("")
            Me.TreeView.SelectedNode = new_node

            ' Setting the value to i fills the bar, since i is its maximum.
            ProgressBar.Value = i : st_Status.Text = "Pronto." : Application.DoEvents()


        Catch ex As Exception
            If SQL_INVALID IsNot Nothing Then SQL_INVALID.Close()
            ' A recordset left in AddNew by the failure has its edit cancelled before closing,
            ' because ADO raises an error when closing with an edit pending.
            For Each rst As ADODB.Recordset In {tr_Aux, th_Aux}
                If rst IsNot Nothing AndAlso rst.State = 1 Then
                    If rst.EditMode <> EditModeEnum.adEditNone Then rst.CancelUpdate()
                    rst.Close()
                End If
            Next
            ' Any exception, including a missing payment form or material lookup, routes the file
            ' to Copia_Arquivo_Invalido.
            Copia_Arquivo_Invalido(CaminhoArquivo)

            t_fimTotal = Now
            t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

            new_node = Me.TreeView.Nodes.Add("")
            TreeView.SelectedNode = new_node

            new_node = Me.TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & " - " & ex.Message)
            TreeView.SelectedNode = new_node

            ' GetCurrentMethod reports this method's name, which shows which import routine
            ' failed.
            new_node = Me.TreeView.Nodes.Add("Arquivo Não Importado - Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
            TreeView.SelectedNode = new_node
            new_node = Me.TreeView.Nodes.Add("Arquivo Não Importado - [Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos]")
            TreeView.SelectedNode = new_node
            new_node = Me.TreeView.Nodes.Add("")
            TreeView.SelectedNode = new_node
        End Try
    End Sub

End Class
