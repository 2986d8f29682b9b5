Imports System.ComponentModel
Imports System.IO
Imports ADODB
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD

Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the full path of one file. CnBanco must already be an open ADO connection, because
    ''' every recordset and Execute call uses it. The method exits early, with the reason listed in
    ''' the TreeView and the file passed to Copia_Arquivo_Invalido, when a block is missing, a
    ''' customer is not registered, or a printer or branch setting is not numeric. Any exception
    ''' reaches the Catch, which reports it. This method begins no transaction of its own, so rows
    ''' saved before a failure are not undone here.
    ''' </summary>
    Private Sub Importar_Arquivo_MFD(ByVal CaminhoArquivo As String)
        ' Formatted CPF/CNPJ written to each new coupon row. It is declared at method level, so it
        ' keeps its last value from one E14 line to the next.
        Dim St_Cpfcnpj As String = ""
        Dim nTreeNode As New TreeNode
        ' Coupon numbers of the current and the previous saved item line. When they differ, the
        ' per-coupon item counter Contador_Itens_2 starts again from zero.
        Dim cd_Compara_Cupom As String = ""
        Dim cd_Compara_Cupom_1 As String = ""
        ' Item number written to CD_ITEM. It counts saved items within one coupon and jumps
        ' forward to the item number read from the file whenever that number is higher.
        Dim Contador_Itens_2 As Long = 0
        ' Contador_Itens counts every E15 line met in the main scan, while Contador_Linhas_Itens
        ' counts only the items actually inserted. Both appear in the final summary, so a gap
        ' between them shows items that were already stored.
        Dim Contador_Itens As Long = 0
        ' Contador_Cupons counts every E14 line in the main scan and Contador_Cupons_Gravados only
        ' the coupons inserted. Comparing the two in the summary shows how many coupons were
        ' already present.
        Dim Contador_Cupons As Long = 0
        Dim Contador_Cupons_Gravados As Long = 0
        Dim Contador_Linhas_Itens As Long = 0
        ' Money totals are kept in String variables and updated through VB implicit conversion:
        ' each addition parses the text as a number and stores the result back as text in the
        ' current culture's format. Cd_TotalItens_Bruto sums the gross total of every E15 line and
        ' is compared with the Z gross total at the end.
        Dim Cd_TotalItens_Bruto As String = "0"
        ' Sums the gross totals of the item lines actually inserted, so it differs from
        ' Cd_TotalItens_Bruto when some items already existed.
        Dim St_Valor_Bruto_Calculado_Item_Anterior As String = "0"
        ' Sum of the item totals whose cancel flag is S, reported in the summary.
        Dim Valor_Total_Cancelado As String = "0"
        Dim St_Valor_Bruto_Calculado As String = "0"
        Dim Valor_Total_Cupons_Cancelados As String = "0"
        ' Sum of the counted E21 payments of the coupon being saved. It is reset to 0 before each
        ' coupon's scan, so change can be computed from it.
        Dim St_Valor_Pagamentos_Cupom As String = "0"
        Dim St_Valor_Total_Cupom As String = "0"
        ' Change of the current coupon, that is payments minus coupon total. Each cash or
        ' receivable entry that consumes it subtracts it once and then sets it back to 0.
        Dim St_Valor_Troco As String = "0"
        ' Running sum of change over all coupons in the file. The E18 DINHEIRO total is reduced by
        ' it when change is considered. Example: coupons with change 10,00 and 5,50 make it 15,5.
        Dim St_Valor_Troco_Anterior As String = "0"
        ' Amount of the E18 line being handled, used for the title and for its single parcel.
        Dim St_Valor_Redz As String = "0"
        ' Coupon number as a number, written to NR_DOCUMENTO of the cash and receivable rows. CDbl
        ' drops leading zeros, so 000123 becomes 123.
        Dim St_Nr_Documento As String = "0"
        ' Cash account, history and running cash amount for the optional automatic transfer. The
        ' account and the history come from the branch settings, and St_Valor_Pagamento_Caixa
        ' grows with every cash-diary entry written.
        Dim St_Conta_Corrente_Caixa As String = "0"
        Dim St_Historico_Caixa As String = "0"
        Dim St_Valor_Pagamento_Caixa As String = "0"

        ' Presence flags for the eight record types, set by the first scan. Any one still False
        ' rejects the file before anything is written to the database.
        Dim Fl_Registro_E01 As Boolean = False
        Dim Fl_Registro_E11 As Boolean = False
        Dim Fl_Registro_E12 As Boolean = False
        Dim Fl_Registro_E13 As Boolean = False
        Dim Fl_Registro_E14 As Boolean = False
        Dim Fl_Registro_E15 As Boolean = False
        Dim Fl_Registro_E18 As Boolean = False
        Dim Fl_Registro_E21 As Boolean = False

        ' Per-file start time. The end-of-file messages subtract it from t_fimArquivo, while the
        ' total elapsed time uses t_inicioTotal, which is set outside this method.
        t_inicioArquivo = Now

        ' True only while this call has the item trigger disabled, so Finally turns the trigger
        ' back on after an exception or an early Exit Sub.
        Dim Fl_Trigger_Desabilitada As Boolean = False
        ' Writer for the report of customers whose CPF/CNPJ is not registered. It comes from
        ' CriarArquivo, is closed after the validation scan and is closed again in Finally.
        Dim ArquivoInconsistencias_ImportacaoMFD As StreamWriter = Nothing
        ' One ADO recordset per target table, so the open cursor on one table is not disturbed
        ' when another is written. All of them share CnBanco and are closed in Finally if still
        ' open.
        Dim Rst_Pesquisa As New ADODB.Recordset
        Dim Rst_Pesquisa_2 As New ADODB.Recordset
        Dim Rst_Grava_PDV_Reducao_Z_ICMS As New ADODB.Recordset
        Dim Rst_Grava_PDV As New ADODB.Recordset
        Dim Rst_Grava_PDV_Itens As New ADODB.Recordset
        Dim Rst_Grava_PDV_Reducao_Z_ISSQN As New ADODB.Recordset
        Dim Rst_Grava_PDV_Financeiro As New ADODB.Recordset
        Dim Rst_Grava_PDV_Demais_Documentos As New ADODB.Recordset
        Dim Rst_Grava_PDV_Titulos_AReceber_Parcelas As New ADODB.Recordset
        Dim Rst_Grava_PDV_Formas_Pagamentos_Multiplas As New ADODB.Recordset
        Dim Rst_Grava_PDV_Transferencia_Conta_Corrente As New ADODB.Recordset

        Try

            ' With a client-side cursor ADO returns a real RecordCount and treats the cursor as
            ' static. The many RecordCount <= 0 existence checks below rely on this; a server
            ' forward-only cursor would report -1, which those checks would read as no match.
            Rst_Pesquisa.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Pesquisa.ActiveConnection = CnBanco

            Rst_Pesquisa_2.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Pesquisa_2.ActiveConnection = CnBanco

            Rst_Grava_PDV_Reducao_Z_ICMS.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Reducao_Z_ICMS.ActiveConnection = CnBanco

            Rst_Grava_PDV.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV.ActiveConnection = CnBanco

            Rst_Grava_PDV_Itens.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Itens.ActiveConnection = CnBanco

            Rst_Grava_PDV_Reducao_Z_ISSQN.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Reducao_Z_ISSQN.ActiveConnection = CnBanco

            Rst_Grava_PDV_Financeiro.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Financeiro.ActiveConnection = CnBanco

            Rst_Grava_PDV_Demais_Documentos.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Demais_Documentos.ActiveConnection = CnBanco

            Rst_Grava_PDV_Titulos_AReceber_Parcelas.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Titulos_AReceber_Parcelas.ActiveConnection = CnBanco

            Rst_Grava_PDV_Formas_Pagamentos_Multiplas.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Formas_Pagamentos_Multiplas.ActiveConnection = CnBanco

            Rst_Grava_PDV_Transferencia_Conta_Corrente.CursorLocation = CursorLocationEnum.adUseClient
            Rst_Grava_PDV_Transferencia_Conta_Corrente.ActiveConnection = CnBanco

            ' Key of the last receivable title saved, read right after Update so its parcel row
            ' can point to it.
            Dim Cd_Lancamento As String = ""
            ' Printer serial: the 20 characters from position 4 of the E01 line. It finds the
            ' printer and is stored in NR_SERIE of the Z, tax-rate, coupon and item rows.
            Dim Cd_Identificador_Linha_E01 As String = ""
            Dim st_Codigo_Impressora As String = ""
            Dim Linha As String = ""
            Dim Cd_Identificador_Linha_E11 As String = ""
            Dim Cd_Indicador_Linha_E14 As String = ""
            Dim St_OpeSemDoc As String = ""
            Dim St_CooInic As String = ""
            Dim Cd_GrandeTotal As String = ""
            Dim st_Codigo_Unidade As String = ""
            Dim st_sittributaria As String = ""
            Dim St_Codigo_ST_ICMS_ECF_ERP As String = ""
            Dim St_Ds_Forma_Pagamento As String = ""
            Dim St_Codigo_Forma_Pagamento As String = ""
            Dim St_CD_Carteira_Vendas As String = ""
            Dim St_Codigo_Pdv_Item As String = ""
            Dim St_Valor_Total_ICMS_Calculado_Aliq As String = ""
            Dim St_Valor_Total_ICMS_Calculado_Item As String = ""
            ' Number of integer digits in an item's quantity or unit value, worked out from the
            ' decimal-count digits at positions 266 and 267.
            Dim Qtd_Itens_Arquivo_MFD As String = ""
            Dim Nr_Linhas As String = "0"
            Dim Nr_Linhas_Itens As String = "0"
            Dim St_Valor_Bruto_Calculado_Item As String
            Dim St_Mensagem As String = ""

            Dim St_Dados_Arquivos_Selecionados(0) As String

            ' Shows the path in the window title. DoEvents lets the form repaint and handle input
            ' during this long method; the same pattern follows every status text below.
            Me.Text = "Importar Arquivo [" & CaminhoArquivo & "]"
            Application.DoEvents()

            ' Materials cache, filtered by code or barcode for each E15 line. It is reloaded
            ' whenever a material is inserted, so later lines find the new one.
            Dim Ds_Materiais As DataSet = Get_Materiais()
            Dim Dv_Materiais As New DataView
            Dv_Materiais = Ds_Materiais.Tables("TBL_MATERIAIS").DefaultView

            ' Holds the coupons already stored for this printer and movement date, loaded before
            ' the main scan so repeated coupons can be skipped without a query.
            Dim Ds_Retorno_Pesq_PDV As New DataSet
            Dim Dv_Retorno_Pesq_PDV As New DataView
            Dim Ds_Retorno_Pesq_PDV_Itens As New DataSet
            Dim Dv_Retorno_Pesq_PDV_Itens As New DataView
            ' Payment-form and entity caches, filled after the printer checks and searched through
            ' DataView RowFilter.
            Dim Ds_Formas_Pagamentos As New DataSet
            Dim Dv_Formas_Pagamentos As New DataView
            Dim Ds_Entidades As New DataSet
            Dim Dv_Entidades As New DataView

            Dim St_CF_CNPJ_Verifica As String = ""
            ' Count of E14 lines whose CPF/CNPJ is not in TBL_ENTIDADES. Any value above zero
            ' rejects the file after the validation scan.
            Dim Contador_Arquivo_Inconsistente As String = "0"
            Dim St_Cnt_Operacao As String = ""
            ' First and last operation numbers (position 53 of E14) seen in the validation scan,
            ' stored as NR_DOCUMENTO_INICIAL and NR_DOCUMENTO_FINAL of the Z row.
            Dim St_Nr_Cupom_Fiscal_Inicial As String = ""
            Dim St_Nr_Cupom_Fiscal_Final As String = ""
            ' Key of the Z row for the latest E12 line. It stays empty until an E12 line is
            ' handled, so coupons met earlier get no CD_REDUCAO_Z.
            Dim Cd_Ultima_Reducao_Z As String = ""
            Dim St_Valor_Liquido_Calculado As String = "0"
            ' Totals of the Can-T and DT lines of E13. They are summed in the validation scan so
            ' the net sale can be computed when the E12 line is saved in the main scan.
            Dim St_Codigo_Total_Cancelado_ICMS As String = "0"
            Dim St_Codigo_Total_Desconto_ICMS As String = "0"
            Dim St_DtaInic As String = ""
            Dim St_RazaoSocial As String = ""
            Dim St_Mensagem_Arquivo As String = ""
            ArquivoInconsistencias_ImportacaoMFD = CriarArquivo()
            Dim St_CFCNPJ As String = ""
            Dim St_cpfcnpj_Anterior As String = ""
            ' Masks used only to print a CNPJ or CPF in the report. A accepts a letter or digit, 9
            ' only a digit, and the escaped characters are literals.
            Dim mskdCnpj As New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
            Dim mskdCpf As New MaskedTextProvider("999\.999\.999\-99")
            Dim St_Codigo_Empresa As String = ""
            Dim St_Codigo_Filial As String = ""
            Dim St_Movimento_Data_Arquivo As String = ""
            Dim st_Cd_Material As String = String.Empty
            ' Starts at 1 and gains one per line, so a file of 3 lines ends with 4. It sizes the
            ' progress bar of the main scan.
            Dim St_Total_Linhas As String = CStr(1)
            Dim St_Valor_Bruto_Calculado_Anterior As String = "0"
            Dim I_Valida_Produtos As Integer = cmb_ValidaProdutos.SelectedIndex

            Dim DT_Leitura_Data_Hora_Inicial As String
            Dim HR_Leitura_Data_Hora_Inicial As String
            Dim St_Cnt_EmiDocNFis As String
            Dim St_Cnt_EmiNFisOF As String
            Dim st_RedZ As String
            Dim St_Codigo_Material As String
            Dim St_Codigo_Entidade As String
            Dim St_Valor_Liquido_Calculado_Anterior As String
            Dim St_Valor_Total_Cancelado_Redz As String
            Dim St_Valor_Total_Desconto_Redz As String
            Dim St_Codigo_Natureza As String
            Dim St_Codigo_Natureza_ST As String

            ' First scan: reads the whole file into memory and only notes which record types
            ' occur, by the first three characters of each line.
            For Each Linha_Arquivo As String In File.ReadAllLines(CaminhoArquivo)
                Dim St_Arquivo_Linha As String = Linha_Arquivo.ToString()
                ' String plus number: VB converts the text to a number, adds 1 and stores the
                ' result as text again.
                St_Total_Linhas = St_Total_Linhas + 1

                Select Case Strings.Mid(St_Arquivo_Linha, 1, 3)
                    Case "E01"
                        Fl_Registro_E01 = True
                    Case "E11"
                        Fl_Registro_E11 = True
                    Case "E12"
                        Fl_Registro_E12 = True
                    Case "E13"
                        Fl_Registro_E13 = True
                    Case "E14"
                        Fl_Registro_E14 = True
                    Case "E15"
                        Fl_Registro_E15 = True
                    Case "E18"
                        Fl_Registro_E18 = True
                    Case "E21"
                        Fl_Registro_E21 = True
                End Select
            Next

            ' CD_PDV keys of coupons saved with a discount or surcharge. After the main scan their
            ' item ICMS is recomputed.
            Dim Arrpdv As New List(Of String)

            Libera_Memoria()

            ' Form-level counter of files handled, shown with Nr_Arquivos as "current - total" in
            ' the messages.
            Nr_Arquivos_Corrente = Nr_Arquivos_Corrente + 1

            ' Each missing-block message ends with "]", so the combined text can be split into one
            ' TreeView line per block below.
            If Fl_Registro_E01 = False Then
                St_Mensagem = St_Mensagem & "Bloco E01 não Localizado [IDENTIFICAÇÃO IMPRESSORA]"
            End If

            If Fl_Registro_E11 = False Then
                St_Mensagem = St_Mensagem & "Bloco E11 não Localizado [POSIÇÃO TOTALIZADOR IMPRESSORA]"
            End If

            If Fl_Registro_E12 = False Then
                St_Mensagem = St_Mensagem & "Bloco E12 não Localizado [REDUÇÃO Z]"
            End If

            If Fl_Registro_E13 = False Then
                St_Mensagem = St_Mensagem & "Bloco E13 não Localizado [REDUÇÃO Z DETALHAMENTO]"
            End If

            If Fl_Registro_E14 = False Then
                St_Mensagem = St_Mensagem & "Bloco E14 não Localizado [CUPOM FISCAL]"
            End If

            If Fl_Registro_E15 = False Then
                St_Mensagem = St_Mensagem & "Bloco E15 não Localizado [ITENS DO CUPOM FISCAL]"
            End If

            If Fl_Registro_E18 = False Then
                St_Mensagem = St_Mensagem & "Bloco E18 não Localizado [REDUÇÃO Z - MEIOS DE PAGAMENTOS CADASTRADOS NA IMPRESSORA]"
            End If

            If Fl_Registro_E21 = False Then
                St_Mensagem = St_Mensagem & "Bloco E21 não Localizado [FORMAS DA PAGAMENTOS UTILIZADAS NO CUPOM FISCAL]"
            End If

            ' At least one block is missing: the file is reported and the method stops before any
            ' database write.
            If Trim(St_Mensagem) <> "" Then

                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

                TreeView.Nodes.Add("")
                nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] -  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] Inválido! - [" & "Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode

                ' Splitting on "]" removes the bracket, so it is added back, and the piece after
                ' the last "]" is empty. Example: the text "A [X]B [Y]" gives the lines "A [X]",
                ' "B [Y]" and a final "]".
                Dim arr() As String = Strings.Split(St_Mensagem, "]")
                For nContador As Int32 = 0 To arr.Length - 1 Step 1
                    nTreeNode = TreeView.Nodes.Add(arr(nContador) & "]")
                    TreeView.SelectedNode = nTreeNode
                Next nContador

                ' The report is closed here because Exit Sub skips the later Close; closing a
                ' StreamWriter again in Finally does not throw.
                ArquivoInconsistencias_ImportacaoMFD.Close()
                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub

            End If

            Dim St_Linhas_Criticar(St_Total_Linhas * 3) As String

            ProgressBar.Value = 0
            ' The main scan advances the bar once per line, and St_Total_Linhas is one above the
            ' line count, so the value never passes Maximum.
            ProgressBar.Maximum = St_Total_Linhas

            ' Option 1 disables the item insert trigger for the whole import. Setting the flag
            ' makes Finally re-enable it on every later exit, including the early exits below and
            ' any exception.
            If cmb_DesabiltarTrigger_PDV.SelectedIndex = 1 Then
                CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                Fl_Trigger_Desabilitada = True
            End If

            st_Status.Text = "Aguarde... Validando Entidades no arquivo " & CaminhoArquivo
            Application.DoEvents()

            ' Header of the report, with column widths 6, 6, 8, 40 and 18. The {0,-n} format pads
            ' on the right, so the data rows written later line up with it.
            St_Mensagem_Arquivo = "|" & String.Format("{0,-6}", "CCF") & "|" &
                                  String.Format("{0,-6}", "COO") & "|" &
                                  String.Format("{0,-8}", "EMISSAO") & "|" &
                                  String.Format("{0,-40}", "NOME") & "|" &
                                  String.Format("{0,-18}", "CPFCNPJ") & "|"
            ArquivoInconsistencias_ImportacaoMFD.WriteLine(St_Mensagem_Arquivo)

            ' Validation scan: reads the printer and Z data needed later, sums the E13 cancel and
            ' discount totals, checks customers and creates missing materials and payment forms.
            ' Inserts made here stay in the database even when the file is rejected afterwards.
            For Each Linha_Validacao As String In File.ReadAllLines(CaminhoArquivo)

                Linha = Linha_Validacao.ToString()

                If Strings.Mid(Linha, 1, 3) = "E01" Then
                    ' Positions 4 to 23 hold the printer serial used for every printer lookup
                    ' below.
                    Cd_Identificador_Linha_E01 = Strings.Mid(Linha, 4, 20)

                    'Data/Hora da Inicialização nos dados recebidos do ECF
                    DT_Leitura_Data_Hora_Inicial = Strings.Mid(Linha, 116, 6)
                    HR_Leitura_Data_Hora_Inicial = Strings.Mid(Linha, 122, 6)
                End If

                If Strings.Mid(Linha, 1, 3) = "E11" Then
                    ' E11 values become Z counters: position 63 goes to
                    ' NR_CONTADOR_CUPOM_NAO_FISCAL, 87 to NR_CONTADOR_RELATORIO_GERENCIAL, 99 to
                    ' NR_CONTADOR_FITA_DETALHE, and the 18 digits at 105 to VL_TOTAL_GERAL. If
                    ' several E11 lines exist, the last one wins.
                    Cd_Identificador_Linha_E11 = Strings.Mid(Linha, 63, 6)
                    St_Cnt_EmiDocNFis = Strings.Mid(Linha, 75, 6)
                    St_Cnt_EmiNFisOF = Strings.Mid(Linha, 81, 6)
                    St_OpeSemDoc = Strings.Mid(Linha, 87, 6)
                    st_RedZ = Strings.Mid(Linha, 93, 6)
                    St_CooInic = Strings.Mid(Linha, 99, 6)
                    Cd_GrandeTotal = Strings.Mid(Linha, 105, 18)
                End If

                'REDUÇÃO Z
                If Strings.Mid(Linha, 1, 3) = "E12" Then
                    ' Raw movement date, 8 characters from position 65, kept as text for the
                    ' CONVERT(..., 102) filters that load the stored coupons and items.
                    St_Movimento_Data_Arquivo = Strings.Mid(Linha, 65, 8)
                End If

                'Sittributarias Cupom
                If Strings.Mid(Linha, 1, 3) = "E13" Then
                    ' Thirteen digits with two implied decimals are split for CDbl. Example:
                    ' 0000001234567 becomes 00000012345,67, which CDbl reads as 12345.67 under a
                    ' culture whose decimal separator is the comma.
                    St_Valor_Liquido_Calculado = Strings.Mid(Linha, 60, 13)
                    St_Valor_Liquido_Calculado = Strings.Mid(St_Valor_Liquido_Calculado, 1, 11) & "," & Strings.Mid(St_Valor_Liquido_Calculado, 12, 2)
                    ' The totalizer code is the 7 characters at position 53; its first letters
                    ' decide which sum the amount joins.
                    st_sittributaria = Strings.Mid(Linha, 53, 7)

                    'Valor Total de Descontos
                    If Strings.Mid(st_sittributaria, 1, 2) = "DT" Then
                        ' Sums every totalizer whose code starts with DT; the total is later
                        ' subtracted from the Z gross total.
                        St_Codigo_Total_Desconto_ICMS = CDbl(St_Codigo_Total_Desconto_ICMS) + CDbl(St_Valor_Liquido_Calculado)
                    End If

                    'Valor Total Cancelado
                    If Strings.Mid(st_sittributaria, 1, 5) = "Can-T" Then
                        ' Sums every Can-T totalizer, which is also subtracted from the Z gross
                        ' total.
                        St_Codigo_Total_Cancelado_ICMS = CDbl(St_Codigo_Total_Cancelado_ICMS) + CDbl(St_Valor_Liquido_Calculado)
                    End If

                End If

                If Strings.Mid(Linha, 1, 3) = "E14" Then
                    ' E14 fields: counter at 47, operation number at 53, date at 59, name at 138
                    ' (40 characters) and CPF/CNPJ at 178 (14 characters).
                    Cd_Indicador_Linha_E14 = Strings.Mid(Linha, 47, 6)
                    St_Cnt_Operacao = Strings.Mid(Linha, 53, 6)
                    St_DtaInic = Strings.Mid(Linha, 59, 8)
                    St_RazaoSocial = Strings.Trim(Strings.Mid(Linha, 138, 40))
                    St_CFCNPJ = Strings.Mid(Linha, 178, 14)

                    ' Only the first E14 sets the initial number, while every E14 overwrites the
                    ' final one, so the range follows file order.
                    If Trim(St_Nr_Cupom_Fiscal_Inicial) = "" Then
                        St_Nr_Cupom_Fiscal_Inicial = St_Cnt_Operacao
                    End If

                    St_Nr_Cupom_Fiscal_Final = St_Cnt_Operacao

                    ' Option 0 requires each coupon's CPF/CNPJ to be registered; with any other
                    ' option the counter is forced to zero and no customer is checked.
                    If cmb_Entidades_COTEPE.SelectedIndex = 0 Then

                        st_Status.Text = "Aguarde... Validando Entidade " & St_CFCNPJ
                        Application.DoEvents()

                        ' A query runs only when the value differs from the previous E14 line, so
                        ' a run of coupons for the same customer costs one query; repeats that are
                        ' not consecutive are checked again.
                        If Trim(St_cpfcnpj_Anterior) <> Trim(St_CFCNPJ) Then
                            With Rst_Pesquisa
                                st_Status.Text = "Aguarde... Pesquisando Entidade - " & St_CFCNPJ
                                Application.DoEvents()

                                If .State = 1 Then .Close()

                                ' Compares the raw 14-character field with
                                ' LIMPAR_CNPJ_ALFANUMERICO applied to the stored value. Quotes are
                                ' doubled so the value stays inside the SQL literal.
                                SqlPesq = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & St_CFCNPJ.Replace("'", "''") & "')"
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                SqlPesq = String.Empty

                                ' Mid returns 14 characters whenever the line reaches position
                                ' 191, so the CNPJ mask is used then and the CPF mask only for a
                                ' shorter value. The masked text goes only to the report.
                                If Trim(Len(St_CFCNPJ)) = 14 Then
                                    mskdCnpj.Set(Strings.Trim(St_CFCNPJ))
                                    St_CFCNPJ = mskdCnpj.ToString
                                Else
                                    mskdCpf.Set(St_CFCNPJ)
                                    St_CFCNPJ = mskdCpf.ToString
                                End If

                                ' Not registered: the counter grows and one report row is written
                                ' with counter, operation number, date, name and masked CPF/CNPJ.
                                If .RecordCount <= 0 Then
                                    Contador_Arquivo_Inconsistente = Contador_Arquivo_Inconsistente + 1

                                    St_Mensagem_Arquivo = "|" & String.Format("{0,-6}", Cd_Indicador_Linha_E14) & "|" &
                                                          String.Format("{0,-6}", St_Cnt_Operacao) & "|" &
                                                          String.Format("{0,-8}", St_DtaInic) & "|" &
                                                          String.Format("{0,-40}", St_RazaoSocial) & "|" &
                                                          String.Format("{0,-18}", St_CFCNPJ) & "|"

                                    ArquivoInconsistencias_ImportacaoMFD.WriteLine(St_Mensagem_Arquivo)
                                End If
                            End With
                        End If

                        ' Stores the raw field again, because St_CFCNPJ now holds the masked text,
                        ' which would never equal the next raw value.
                        St_cpfcnpj_Anterior = Strings.Mid(Linha, 178, 14)
                    Else
                        ' With customer checking off, the counter is reset on each E14 line, so
                        ' the rejection after this scan cannot trigger.
                        Contador_Arquivo_Inconsistente = 0
                    End If
                End If

                If Strings.Mid(Linha, 1, 3) = "E15" Then

                    ' Item code: the 14 characters at position 62, trimmed.
                    Dim St_CodigoMaterial As String = Strings.Trim(Strings.Mid(Linha, 62, 14))
                    st_Status.Text = $"Aguarde... Pesquisando Material - {St_CodigoMaterial}"
                    Application.DoEvents()

                    ' A numeric code may be either a material key or a barcode, so both columns
                    ' are tried. A non-numeric code can only be a barcode and is quoted with its
                    ' apostrophes doubled.
                    If IsNumeric(St_CodigoMaterial) Then
                        Dv_Materiais.RowFilter = $" CD_MATERIAL = {St_CodigoMaterial} OR CD_CODBARRA = '{St_CodigoMaterial}'"
                    Else
                        Dv_Materiais.RowFilter = $" CD_CODBARRA = '{St_CodigoMaterial.Replace("'", "''")}'"
                    End If

                    ' No cached material matches, so one is created from the item line.
                    If Trim(Dv_Materiais.Count) <= 0 Then

                        st_Status.Text = "Aguarde... Pesquisando Unidade - " & Strings.Mid(Linha, 183, 3)
                        Application.DoEvents()

                        ' Finds the unit by the 3-character abbreviation at position 183; an
                        ' unknown abbreviation falls back to unit 1.
                        st_Codigo_Unidade = Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "DS_ABREVIATURA = '" & Strings.Mid(Linha, 183, 3).Replace("'", "''") & "'", "")
                        If st_Codigo_Unidade = "" Then
                            st_Codigo_Unidade = 1
                        End If

                        St_Codigo_ST_ICMS_ECF_ERP = "N"
                        st_sittributaria = Strings.Mid(Linha, 224, 7)
                        If Strings.Mid(st_sittributaria, 3, 1) = "T" Then
                            St_Codigo_ST_ICMS_ECF_ERP = "T"
                        End If
                        If Strings.Mid(st_sittributaria, 1, 1) = "F" Then
                            St_Codigo_ST_ICMS_ECF_ERP = "F"
                        End If
                        If Strings.Mid(st_sittributaria, 1, 1) = "I" Then
                            St_Codigo_ST_ICMS_ECF_ERP = "I"
                        End If
                        If Strings.Mid(st_sittributaria, 1, 1) = "N" Then
                            St_Codigo_ST_ICMS_ECF_ERP = "N"
                        End If

                        st_Status.Text = "Aguarde... Gravando Material - " & Strings.Mid(Linha, 62, 14)
                        Application.DoEvents()

                        ' Candidate key for the new material, as returned by Busca_MaxItem for
                        ' CD_MATERIAL.
                        st_Cd_Material = Busca_MaxItem("CD_MATERIAL", "TBL_MATERIAIS", "")

                        ' When ValidaGTIN accepts the code, or the code is a number of 11 or more,
                        ' the new material gets the key from Busca_MaxItem and keeps the file code
                        ' as barcode and import code. OrElse makes CDbl run only when ValidaGTIN
                        ' rejects the code, so a code that is neither accepted nor numeric throws
                        ' there and the Catch rejects the file.
                        If nMivorio.Tools.Utilidades.ValidaGTIN(St_CodigoMaterial) OrElse CDbl(St_CodigoMaterial) >= 11 Then
                            CnBanco.Execute("INSERT INTO DBO.TBL_MATERIAIS (           CD_MATERIAL,      CD_USUARIO,    CD_USUARIOAT,  CD_UNIDADE,                          DS_MATERIAL,                       DS_MATERIAL_NF,        CD_SUBGRUPO,          CD_TIPO_ITEM, CD_GENERO,  DT_ATUALIZACAO,    NR_SITTRIBUTARIA_ECF,                 CD_IMPORTACAO,                   CD_CODBARRA)" &
                            String.Format("VALUES                       ({0},{1},{2},{3},'{4}','{5}',{6},'{7}',      '99',       GETDATE(),'{8}','{9}','{10}')" _
                                          , st_Cd_Material _
                                          , Codigo_Usuario _
                                          , Codigo_Usuario _
                                          , st_Codigo_Unidade _
                                          , Trim(Strings.Mid(Linha, 76, 100)).Replace("'", "''") _
                                          , Trim(Strings.Mid(Linha, 76, 100)).Replace("'", "''") _
                                          , txt_SubGrupo.Text _
                                          , txt_Tipo_Item.Text _
                                          , St_Codigo_ST_ICMS_ECF_ERP _
                                          , St_CodigoMaterial.Replace("'", "''") _
                                          , St_CodigoMaterial.Replace("'", "''"))
                            )
                        Else
                            ' Smaller numeric codes become the material key itself through
                            ' Valor_Sql, with no barcode. Example: code 7, rejected by ValidaGTIN,
                            ' is stored as CD_MATERIAL 7 and found later by the CD_MATERIAL part
                            ' of the filter.
                            CnBanco.Execute("INSERT INTO DBO.TBL_MATERIAIS (                 CD_MATERIAL, CD_USUARIO, CD_USUARIOAT, Cd_Unidade, Ds_Material, DS_MATERIAL_NF, CD_SUBGRUPO, CD_TIPO_ITEM, CD_GENERO, DT_ATUALIZACAO, Nr_Sittributaria_ECF, CD_IMPORTACAO)" &
                            String.Format("VALUES                       ({0},{1},{2},{3},'{4}','{5}',{6},'{7}',      '99',      GETDATE(), '{8}','{9}')" _
                                          , Valor_Sql(St_CodigoMaterial) _
                                          , Codigo_Usuario _
                                          , Codigo_Usuario _
                                          , st_Codigo_Unidade _
                                          , Trim(Strings.Mid(Linha, 76, 100)).Replace("'", "''") _
                                          , Trim(Strings.Mid(Linha, 76, 100)).Replace("'", "''") _
                                          , txt_SubGrupo.Text.Trim _
                                          , txt_Tipo_Item.Text _
                                          , St_Codigo_ST_ICMS_ECF_ERP _
                                          , St_CodigoMaterial.Replace("'", "''"))
                            )
                        End If

                        St_Codigo_Material = Strings.Trim(Strings.Mid(Linha, 62, 14))
                        ' Reloads the cache so the next E15 line with the same code finds the new
                        ' material instead of inserting it twice.
                        Dv_Materiais = Get_Materiais().Tables("TBL_MATERIAIS").DefaultView

                    End If
                End If

                ' E18 lines name the printer's payment forms; each one missing from the table is
                ' created so the later lookups by description find it.
                If Strings.Mid(Linha, 1, 3) = "E18" Then
                    st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento - " & Strings.Trim(Strings.Mid(Linha, 53, 15))
                    Application.DoEvents()

                    St_Ds_Forma_Pagamento = Strings.Trim(Strings.Mid(Linha, 53, 15))

                    ' Compares in upper case on both sides, so letter case in the file does not
                    ' create duplicate forms.
                    St_Codigo_Forma_Pagamento =
                        Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO",
                            "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                            "UPPER(DS_FORMA_PAGAMENTO) = '" & St_Ds_Forma_Pagamento.ToUpper().Replace("'", "''") & "'", "")

                    If St_Codigo_Forma_Pagamento = "" Then

                        st_Status.Text = "Aguarde... Gravando Forma de Pagamento - " & Strings.Trim(Strings.Mid(Linha, 53, 15))
                        Application.DoEvents()

                        ' A new form stores the upper-case description in both description
                        ' columns, with X_PDV set to 1 and the current user as creator and
                        ' updater.
                        CnBanco.Execute(
                            "INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO (" &
                            "     DS_FORMA_PAGAMENTO   ," &
                            "                           DS_FORMA_PAGAMENTO_ECF," &
                            "        X_PDV, " &
                            "CD_USUARIO," &
                            "            CD_USUARIOAT," &
                            "           DT_ATUALIZACAO)" &
                                        "VALUES                                          ('" &
                                        Strings.Trim(St_Ds_Forma_Pagamento.ToUpper()).Replace("'", "''") & "','" &
                                        Strings.Trim(St_Ds_Forma_Pagamento.ToUpper()).Replace("'", "''") & "', 1, " &
                                        Codigo_Usuario & "," &
                                        Codigo_Usuario & ", GETDATE())")

                    End If
                End If
            Next
            ' The report is complete once the scan ends; Finally closes it again without error.
            ArquivoInconsistencias_ImportacaoMFD.Close()

            st_Status.Text = "Validação do arquivo " & CaminhoArquivo & " concluída."
            Application.DoEvents()

            ' Any unregistered customer rejects the file before coupons are written, and the
            ' report lists each of them.
            If Contador_Arquivo_Inconsistente > 0 Then

                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

                TreeView.Nodes.Add("")
                nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode

                TreeView.Nodes.Add("Verifique o arquivo [C:\nMivorioEmp\ArquivoInconsistencias_ImportacaoMFD.txt]")
                TreeView.SelectedNode = nTreeNode

                TreeView.Nodes.Add("Atenção, foram encontradas inconsistências no cadastro das entidades!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Existem entidades não cadastradas com o CPF/CNPJ informados em um dos Cupons")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub

            End If

            ' The printer must be registered under its serial; its key, company and branch must
            ' all be numeric or the file is rejected.
            st_Codigo_Impressora = Busca_Campo_Tabela(Me.Name, "CD_IMPRESSORA", "TBL_PDV_IMPRESSORAS", "(NR_SERIE ='" & Strings.Trim(Cd_Identificador_Linha_E01).Replace("'", "''") & "')", "")

            If IsNumeric(st_Codigo_Impressora) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " &
                                               t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " &
                                               t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub
            End If

            ' Company of the printer, written to the Z, coupon and financial rows.
            St_Codigo_Empresa = Busca_Campo_Tabela(Me.Name, "CD_EMPRESA", "TBL_PDV_IMPRESSORAS", "(NR_SERIE ='" & Strings.Trim(Cd_Identificador_Linha_E01).Replace("'", "''") & "')", "")

            If IsNumeric(St_Codigo_Empresa) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " &
                                               t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " &
                                               t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("A EMPRESA da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ]- A EMPRESA da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub
            End If

            ' Branch of the printer, also used to read the cash-transfer settings below.
            St_Codigo_Filial = Busca_Campo_Tabela(Me.Name, "CD_FILIAL", "TBL_PDV_IMPRESSORAS", "(NR_SERIE ='" & Strings.Trim(Cd_Identificador_Linha_E01).Replace("'", "''") & "')", "")

            If IsNumeric(St_Codigo_Filial) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " &
                                               t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " &
                                               t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("A FILIAL da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - A FILIAL da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub
            End If

            'CONFERIR SE A TRANSFERENCIA AUTOMATICA ENTRE CONTAS ESTA CONFIGURADA OU NÃO.
            If cmb_GeraTransferencia_Caixa.SelectedIndex = 1 Then
                St_Conta_Corrente_Caixa = Busca_Campo_Tabela(Me.Name, "CD_CONTA_CORRENTE_CAIXA", "TBL_EMPRESAS_FILIAIS", "(CD_FILIAL =" & St_Codigo_Filial & ")", "")
                St_Historico_Caixa = Busca_Campo_Tabela(Me.Name, "CD_HISTORICO_RECEITAS", "TBL_EMPRESAS_FILIAIS", "(CD_FILIAL =" & St_Codigo_Filial & ")", "")
                St_Codigo_Entidade = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "(CD_FILIAL =" & St_Codigo_Filial & ")", "")

                If IsNumeric(St_Conta_Corrente_Caixa) = False Then
                    t_fimTotal = Now
                    t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                    TreeView.Nodes.Add("")
                    nTreeNode = TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " &
                                                   t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " &
                                                   t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                    TreeView.SelectedNode = nTreeNode
                    TreeView.Nodes.Add("A Conta Caixa de Recebimento Não foi Informada!")
                    TreeView.SelectedNode = nTreeNode
                    TreeView.Nodes.Add("Verifique o Cadastro de Filiais.")
                    TreeView.SelectedNode = nTreeNode
                    TreeView.Nodes.Add("[Menu / Gerenciador de Empresas / Cadastro de Filial / Conta Caixa (Recebimento)]")
                    TreeView.SelectedNode = nTreeNode
                    TreeView.Nodes.Add("")
                    t_fimArquivo = Now
                    t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                    nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - A FILIAL da Impressora do Arquivo não foi Localizada no Sistema!")
                    TreeView.SelectedNode = nTreeNode

                    Copia_Arquivo_Invalido(CaminhoArquivo)

                    Exit Sub
                End If
            End If

            Dim St_Linha As String = ""
            Dim St_Movimento_Data As String = ""
            Dim St_Movimento_Redz_Data As String = ""
            Dim St_Movimento_Redz_Hora As String = ""
            Dim St_Valor_Liquido_Aliquota As String = ""
            Dim St_Valor_Liquido_Reducao_Z As String = ""
            Dim Cd_Reducao_Z_Aliquota As String = ""
            Dim St_Aliquota_Reducao_Z As String = ""
            Dim Cd_Item_Reducao_Z As Long = 0
            Dim St_Movimento_Hora As String = ""
            Dim St_Codigo_Pdv As String = ""
            ' Server date and time used as DT_CADASTRO and DT_ATUALIZACAO of the financial rows
            ' written in this run.
            Dim Data_Saida As String = Busca_DataHora_Servidor(4)
            Dim St_Codigo_Cliente As String = ""
            Dim Dt_Cupom_Fiscal As Date
            Dim St_Data_Corrente As String = ""

            ' Accounting account, bank account and history of the printer. All three must be
            ' numeric because they are written to the cash and receivable rows.
            Dim St_Codigo_Conta_Contabil As String = Busca_Campo_Tabela(Me.Name, "CD_CONTA_CONTABIL", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & st_Codigo_Impressora, "")
            Dim St_Conta_Corrente As String = Busca_Campo_Tabela(Me.Name, "CD_CONTA_CORRENTE", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & st_Codigo_Impressora, "")
            Dim St_Codigo_Historico As String = Busca_Campo_Tabela(Me.Name, "CD_HISTORICO", "TBL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & st_Codigo_Impressora, "")

            If IsNumeric(St_Codigo_Conta_Contabil) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode =
                    TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Conta Contábil da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - Conta Contábil da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub
            End If

            If IsNumeric(St_Conta_Corrente) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode =
                    TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Conta Corrente da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - Conta Corrente da Impressora do Arquivo não foi Localizada no Sistema!")

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub
            End If

            If IsNumeric(St_Codigo_Historico) = False Then
                t_fimTotal = Now
                t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
                TreeView.Nodes.Add("")
                nTreeNode =
                    TreeView.Nodes.Add("Arquivo Cotepe [" & CaminhoArquivo & "] Inválido! - [" & "Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Histórico Contábil da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("Verifique o Cadastro de Impressoras PDV.")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("[Menu / Faturamentos / Cadastros / Impressoras PDV]")
                TreeView.SelectedNode = nTreeNode
                TreeView.Nodes.Add("")
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & "  [ " & Nr_Arquivos_Corrente & " - " & Nr_Arquivos & " ] - Histórico Contábil da Impressora do Arquivo não foi Localizada no Sistema!")
                TreeView.SelectedNode = nTreeNode

                Copia_Arquivo_Invalido(CaminhoArquivo)

                Exit Sub

            End If

            ' Loads the payment forms after the validation scan has created any missing ones, so
            ' the DataView lookups below can see them.
            If Ds_Formas_Pagamentos.Tables.Count <= 0 Then
                Ds_Formas_Pagamentos = Get_Forma_Pagamento()
                Dv_Formas_Pagamentos = Ds_Formas_Pagamentos.Tables("TBL_FINANCEIRO_FORMAS_PAGAMENTO").DefaultView
            End If
            ' The entities cache is needed only when customers are taken from the CPF/CNPJ field.
            If cmb_Entidades_COTEPE.SelectedIndex = 0 Then
                If Ds_Entidades.Tables.Count <= 0 Then
                    Ds_Entidades = Get_Entidades()
                    Dv_Entidades = Ds_Entidades.Tables("TBL_ENTIDADES").DefaultView
                End If
            End If

            ' Arr_St_Linhas drives the main scan, while Arr_St_Linhas_Lista is rescanned for the
            ' E21 lines of each inserted coupon, so the work grows with coupons times lines.
            Dim Arr_St_Linhas_Lista As String() = File.ReadAllLines(CaminhoArquivo)
            Dim Arr_St_Linhas As String() = File.ReadAllLines(CaminhoArquivo)
            ' Sixteen slots, 0 to 15, for one coupon's payment descriptions; the counter check
            ' before each write keeps the index in range.
            Dim Arr_St_Forma_Pagamento_Multiplas_VB6(15) As String
            Dim I_Contador_Formas_Pagamento As Long = 0
            Dim Fl_Grava_Formas_Multiplas As Boolean = False

            Libera_Memoria()

            st_Status.Text = "Aguarde... Pesquisando Cupons da Impressora - " & st_Codigo_Impressora
            Application.DoEvents()

            ' Coupons already stored for this printer on the file's movement date, so the main
            ' scan can skip them without a query.
            Ds_Retorno_Pesq_PDV =
                Get_PDV(
                    "(CD_IMPRESSORA  = " & st_Codigo_Impressora & ") AND (DT_MOVIMENTO = CONVERT(DATETIME, '" & St_Movimento_Data_Arquivo.Replace("'", "''") & "', 102))")

            Dv_Retorno_Pesq_PDV = Ds_Retorno_Pesq_PDV.Tables("SEL_PDV").DefaultView
            ' Counts tables, not rows: 1 when the SEL_PDV table came back, and the coupon cache is
            ' consulted only then.
            Nr_Linhas = Ds_Retorno_Pesq_PDV.Tables.Count

            ' Main scan: each line is handled by its record type, and values set by one record,
            ' such as the Z key, movement date and change totals, are used by later ones, so file
            ' order matters.
            For Each Linhas_MFD As String In Arr_St_Linhas
                Linha = Linhas_MFD.ToString()

                ' One step per line, matching the Maximum set before the validation scan.
                ProgressBar.Value = ProgressBar.Value + 1
                Select Case Strings.Mid(Linha, 1, 3)

                    'REDUÇÃO Z
                    Case "E12"

                        'verifica se já gravado
                        With Rst_Pesquisa_2
                            ' Rebuilds the YYYYMMDD field at 65 as DD/MM/YYYY for CDate and the
                            ' date fields; CDate reads that text by the current culture.
                            St_Movimento_Data = Strings.Mid(Linha, 65, 8)
                            St_Movimento_Data = Strings.Mid(St_Movimento_Data, 7, 2) & "/" & Strings.Mid(St_Movimento_Data, 5, 2) & "/" & Strings.Mid(St_Movimento_Data, 1, 4)
                            ' Copy used by cash-diary entries when
                            ' cmb_Considera_Caixa_Movimento_ReducaoZ is not 0. St_Movimento_Data
                            ' itself also feeds the E13 key lookups, the E18 titles and the
                            ' transfer date.
                            St_Data_Corrente = St_Movimento_Data
                            st_Status.Text = "Aguarde... Pesquisando Movimento da Redução Z do dia " & St_Movimento_Data
                            Application.DoEvents()

                            If .State = 1 Then .Close()

                            ' Looks for a Z row of this printer and date; a new one is written
                            ' only when none exists, so importing the same file twice does not
                            ' duplicate it.
                            SqlPesq =
                                "SELECT * FROM DBO.TBL_PDV_REDUCAO_Z WHERE (CD_IMPRESSORA = " & st_Codigo_Impressora &
                                ") AND (DT_MOVIMENTO = CONVERT(DATETIME , '" &
                                Format(CDate(St_Movimento_Data), "yyMMdd") & "', 102))"
                            .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                            SqlPesq = String.Empty

                            'Se o registro não existir, insere
                            If .RecordCount <= 0 Then
                                st_Status.Text = "Aguarde... Gravando Movimento da Redução Z do dia " & St_Movimento_Data
                                Application.DoEvents()
                                ' New Z row: counters from positions 47, 53 and 59 of E12, the
                                ' coupon range from the validation scan and the printer data found
                                ' earlier.
                                .AddNew()

                                .Fields("CD_IMPRESSORA").Value = st_Codigo_Impressora
                                .Fields("DT_MOVIMENTO").Value = St_Movimento_Data

                                .Fields("NR_SERIE").Value = Cd_Identificador_Linha_E01
                                .Fields("NR_CONTADOR_REDUCAO_Z").Value = Strings.Mid(Linha, 47, 6)
                                .Fields("NR_CONTADOR_ORDEM_OPERACAO").Value = Strings.Mid(Linha, 53, 6)
                                .Fields("NR_CONTADOR_REINICIO").Value = Strings.Mid(Linha, 59, 6)
                                .Fields("NR_DOCUMENTO_INICIAL").Value = St_Nr_Cupom_Fiscal_Inicial
                                .Fields("NR_DOCUMENTO_FINAL").Value = St_Nr_Cupom_Fiscal_Final

                                ' The Z date at 73 and the time at 81 (HHMMSS) are rebuilt as
                                ' DD/MM/YYYY and HH:MM:SS, and HR_REDUCAO_Z gets both joined by a
                                ' space.
                                St_Movimento_Redz_Data = Strings.Mid(Linha, 73, 8)
                                St_Movimento_Redz_Data = Strings.Mid(St_Movimento_Redz_Data, 7, 2) & "/" &
                                                         Strings.Mid(St_Movimento_Redz_Data, 5, 2) & "/" &
                                                         Strings.Mid(St_Movimento_Redz_Data, 1, 4)

                                .Fields("DT_REDUCAO_Z").Value = St_Movimento_Redz_Data

                                St_Movimento_Redz_Hora = Strings.Mid(Linha, 81, 6)
                                St_Movimento_Redz_Hora = Strings.Mid(St_Movimento_Redz_Hora, 1, 2) & ":" &
                                                         Strings.Mid(St_Movimento_Redz_Hora, 3, 2) & ":" &
                                                         Strings.Mid(St_Movimento_Redz_Hora, 5, 2)

                                .Fields("HR_REDUCAO_Z").Value = St_Movimento_Redz_Data & " " & St_Movimento_Redz_Hora
                                ' Gross total: 12 integer digits at 87 and 2 decimals at 99,
                                ' joined with a point for the field.
                                .Fields("VL_TOTAL_BRUTO").Value = Strings.Mid(Linha, 87, 12) & "." &
                                                                  Strings.Mid(Linha, 99, 2)

                                ' Net sale is the gross total minus the Can-T and DT totals of the
                                ' validation scan. Example: gross 1000,00 with cancels 50 and
                                ' discounts 20 gives 930, written as 930 after any comma is
                                ' changed to a point.
                                St_Valor_Liquido_Reducao_Z =
                                    CDbl(Strings.Mid(Linha, 87, 12) & "," & Strings.Mid(Linha, 99, 2)) -
                                    CDbl(St_Codigo_Total_Cancelado_ICMS) - CDbl(St_Codigo_Total_Desconto_ICMS)
                                .Fields("VL_VENDA_LIQUIDA").Value = Replace(St_Valor_Liquido_Reducao_Z, ",", ".")
                                .Fields("VL_ICMS_CANCELADO").Value =
                                    Replace(St_Codigo_Total_Cancelado_ICMS, ",", ".")
                                .Fields("VL_ICMS_DESCONTO").Value =
                                    Replace(St_Codigo_Total_Desconto_ICMS, ",", ".")
                                ' Non-numeric counters are stored as 0. Cd_Indicador_Linha_E14
                                ' holds the counter of the last E14 line of the validation scan.
                                If IsNumeric(St_CooInic) Then
                                    .Fields("NR_CONTADOR_FITA_DETALHE").Value = St_CooInic
                                Else
                                    .Fields("NR_CONTADOR_FITA_DETALHE").Value = 0
                                End If
                                If IsNumeric(Cd_Indicador_Linha_E14) Then
                                    .Fields("NR_CONTADOR_CUPOM_FISCAL").Value = Cd_Indicador_Linha_E14
                                Else
                                    .Fields("NR_CONTADOR_CUPOM_FISCAL").Value = 0
                                End If
                                .Fields("NR_CONTADOR_RELATORIO_GERENCIAL").Value = St_OpeSemDoc
                                .Fields("NR_CONTADOR_CUPOM_NAO_FISCAL").Value = Cd_Identificador_Linha_E11

                                ' The 18-digit grand total has 2 implied decimals: the first 16
                                ' digits, a point, then the last 2.
                                .Fields("VL_TOTAL_GERAL").Value =
                                    Strings.Mid(Cd_GrandeTotal, 1, 16) & "." & Strings.Mid(Cd_GrandeTotal, 17, 2)

                                .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                .Fields("CD_FILIAL").Value = St_Codigo_Filial
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                                .Update()

                                ' Key of the Z row just saved, fetched by Busca_Identity for
                                ' TBL_PDV_REDUCAO_Z; coupons and E13 rows link to it.
                                Cd_Ultima_Reducao_Z = Busca_Identity("TBL_PDV_REDUCAO_Z")

                                ' Lists the saved Z data; these lines appear only when a new Z row
                                ' was written.
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Dados Redução Z Impressora: " & Cd_Identificador_Linha_E01 & " - Numero Cupom Inicial: " & St_Nr_Cupom_Fiscal_Inicial & " Numero Cupom Final: " & St_Nr_Cupom_Fiscal_Final)
                                TreeView.SelectedNode = nTreeNode
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Data Movimento: " & St_Movimento_Data)
                                TreeView.SelectedNode = nTreeNode
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Bruto: " & CDbl(Strings.Mid(Linha, 87, 12) & "," & Strings.Mid(Linha, 99, 2)))
                                TreeView.SelectedNode = nTreeNode
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Liquido: " & St_Valor_Liquido_Reducao_Z)
                                TreeView.SelectedNode = nTreeNode
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Total Cancelado: " & St_Codigo_Total_Cancelado_ICMS)
                                TreeView.SelectedNode = nTreeNode
                                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Total Descontos: " & St_Codigo_Total_Desconto_ICMS)
                                TreeView.SelectedNode = nTreeNode

                                ' Keeps the Z values; St_Valor_Bruto_Calculado_Anterior is
                                ' compared with the item gross total at the end.
                                St_Valor_Liquido_Calculado_Anterior = CDbl(St_Valor_Liquido_Reducao_Z)
                                St_Valor_Total_Cancelado_Redz = CDbl(St_Codigo_Total_Cancelado_ICMS)
                                St_Valor_Total_Desconto_Redz = CDbl(St_Codigo_Total_Desconto_ICMS)
                                St_Valor_Bruto_Calculado_Anterior = CDbl(Strings.Mid(Linha, 87, 12) & "," & Strings.Mid(Linha, 99, 2))

                            Else

                                st_Status.Text = "Aguarde... Buscando Código Redução Z " & St_Movimento_Data
                                Application.DoEvents()
                                ' Z already stored: its key is reused so coupons still link to it,
                                ' and its gross total from the file is kept for the final
                                ' comparison.
                                Cd_Ultima_Reducao_Z = Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_PDV_REDUCAO_Z", "(CD_IMPRESSORA = " & st_Codigo_Impressora & ") AND (DT_MOVIMENTO = CONVERT(DATETIME , '" & Format(CDate(St_Movimento_Data), "yyyy-MM-dd") & "', 102))", "")
                                St_Valor_Bruto_Calculado_Anterior = CDbl(Strings.Mid(Linha, 87, 12) & "," & Strings.Mid(Linha, 99, 2))

                            End If
                            ' Closing after each use lets the next E12 line reopen the recordset
                            ' with a new query.
                            If .State = 1 Then .Close()
                        End With

                    ' Each E13 line is one totalizer: a T code adds an ICMS rate row, an S code an
                    ' ISSQN rate row, and other codes update a single Z column.
                    Case "E13"

                        ' Same 11 plus 2 split as in the validation scan, but joined with a point,
                        ' because this text goes to fields and to Valor_Sql.
                        St_Valor_Liquido_Aliquota = Strings.Mid(Linha, 60, 13)
                        St_Valor_Liquido_Aliquota = Strings.Mid(St_Valor_Liquido_Aliquota, 1, 11) & "." & Strings.Mid(St_Valor_Liquido_Aliquota, 12, 2)

                        ' Z key for the latest E12 date; this relies on an E12 line having set
                        ' St_Movimento_Data before the first E13 line.
                        Cd_Reducao_Z_Aliquota = Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_PDV_REDUCAO_Z", "(CD_IMPRESSORA = " & st_Codigo_Impressora & ") AND (DT_MOVIMENTO = CONVERT(DATETIME , '" & Format(CDate(St_Movimento_Data), "yyyy-MM-dd") & "', 102))", "")

                        st_sittributaria = Strings.Mid(Linha, 53, 7)

                        'Valor Total Sittributaria Tipo T
                        If Strings.Mid(st_sittributaria, 3, 1) = "T" Then

                            st_Status.Text = "Aguarde... Gravando Movimento do ICMS da Redução Z do dia " & St_Movimento_Data
                            Application.DoEvents()

                            With Rst_Grava_PDV_Reducao_Z_ICMS
                                Cd_Reducao_Z_Aliquota = Busca_Campo_Tabela(Me.Name, "CD_LANCAMENTO", "TBL_PDV_REDUCAO_Z", "(CD_IMPRESSORA = " & st_Codigo_Impressora & ") AND (DT_MOVIMENTO = CONVERT(DATETIME , '" & Format(CDate(St_Movimento_Data), "yyyy-MM-dd") & "', 102))", "")
                                ' Example: a code such as 01T1800 gives rate 18.00, and its first
                                ' two characters, 01, become NR_INDICE_ECF.
                                St_Aliquota_Reducao_Z = Strings.Mid(st_sittributaria, 4, 2) & "." & Strings.Mid(st_sittributaria, 6, 2)

                                If .State = 1 Then .Close()
                                ' One row per Z key, printer index and rate; Valor_Sql turns the
                                ' index and rate into plain numbers for the SQL text.
                                SqlPesq = "SELECT * FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE (CD_LANCAMENTO = " & Cd_Reducao_Z_Aliquota & ") AND (NR_INDICE_ECF = " & Valor_Sql(Strings.Mid(st_sittributaria, 1, 2)) & ") AND (NR_ALIQUOTA = " & Valor_Sql(St_Aliquota_Reducao_Z) & ")"
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                SqlPesq = String.Empty

                                ' The item number grows on every T line, whether or not a row is
                                ' inserted, so stored numbers can skip.
                                Cd_Item_Reducao_Z = Cd_Item_Reducao_Z + 1

                                If .RecordCount <= 0 Then
                                    .AddNew()
                                    .Fields("CD_LANCAMENTO").Value = Cd_Reducao_Z_Aliquota
                                    .Fields("CD_ITEM").Value = Cd_Item_Reducao_Z
                                    .Fields("NR_ALIQUOTA").Value = St_Aliquota_Reducao_Z
                                    .Fields("VL_BASE_ICMS").Value = St_Valor_Liquido_Aliquota
                                    ' ICMS equals rate times base divided by 100, after the points
                                    ' are changed to commas for CDbl. Example: rate 18.00 on base
                                    ' 1000.00 gives 180.
                                    .Fields("VL_ICMS").Value =
                                        (CDbl(Replace(St_Aliquota_Reducao_Z, ".", ",")) *
                                         CDbl(Replace(St_Valor_Liquido_Aliquota, ".", ","))) / 100
                                    .Fields("NR_INDICE_ECF").Value = Strings.Mid(st_sittributaria, 1, 2)

                                    '20 DIGITOS IDENTIFICADOR LINHA E01
                                    .Fields("NR_SERIE").Value = Cd_Identificador_Linha_E01

                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                    .Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                                    .Update()

                                End If
                                If .State = 1 Then .Close()
                            End With

                        End If

                        'Valor Total Sittributaria Tipo S
                        If Strings.Mid(st_sittributaria, 3, 1) = "S" Then

                            st_Status.Text = "Aguarde... Gravando Movimento do ISSSQN da Redução Z do dia " & St_Movimento_Data
                            Application.DoEvents()
                            With Rst_Grava_PDV_Reducao_Z_ICMS

                                St_Aliquota_Reducao_Z = Strings.Mid(st_sittributaria, 4, 2) & "." & Strings.Mid(st_sittributaria, 6, 2)

                                ' The ISSQN item number comes from Busca_MaxItem for this Z key,
                                ' unlike the running counter used for ICMS rows.
                                Cd_Item_Reducao_Z = Busca_MaxItem("CD_ITEM", "TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN", "(CD_LANCAMENTO = " & Cd_Reducao_Z_Aliquota & ")")

                                If .State = 1 Then .Close()
                                SqlPesq = "SELECT * FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN WHERE (CD_LANCAMENTO = " & Cd_Reducao_Z_Aliquota & ") AND (NR_INDICE_ECF = " & Valor_Sql(Strings.Mid(st_sittributaria, 1, 2)) & ") AND (NR_ALIQUOTA = " & Valor_Sql(St_Aliquota_Reducao_Z) & ")"
                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                SqlPesq = String.Empty

                                ' ISSQN rows store the totalizer amount in VL_ISSQN, with no tax
                                ' computed.
                                If .RecordCount <= 0 Then
                                    .AddNew()
                                    .Fields("CD_LANCAMENTO").Value = Cd_Reducao_Z_Aliquota
                                    .Fields("CD_ITEM").Value = Cd_Item_Reducao_Z

                                    .Fields("NR_ALIQUOTA").Value = St_Aliquota_Reducao_Z
                                    .Fields("VL_ISSQN").Value = St_Valor_Liquido_Aliquota
                                    .Fields("NR_INDICE_ECF").Value = Strings.Mid(st_sittributaria, 1, 2)

                                    '20 DIGITOS IDENTIFICADOR LINHA E01
                                    .Fields("NR_SERIE").Value = Cd_Identificador_Linha_E01

                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                    .Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                                    .Update()

                                End If
                                If .State = 1 Then .Close()
                            End With

                        End If

                        ' Only non-zero amounts update the Z row. CDbl reads this point-separated
                        ' text by the current culture, so the test only tells zero from non-zero.
                        If CDbl(St_Valor_Liquido_Aliquota) > 0 Then

                            'Valor Total Aliquota Tipo F, Fora da substituicao Tributaria
                            If Strings.Mid(st_sittributaria, 1, 1) = "F" And Strings.Mid(st_sittributaria, 1, 2) <> "FS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_SUBSTITUICAO_TRIBUTARIA= " & Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" & Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total Aliquota Tipo I, Fora da substituicao Tributaria
                            If Strings.Mid(st_sittributaria, 1, 1) = "I" And Strings.Mid(st_sittributaria, 1, 2) <> "IS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_ISENTO= " & Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" & Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total Aliquota Tipo N, Fora da substituicao Tributaria
                            If Strings.Mid(st_sittributaria, 1, 1) = "N" And Strings.Mid(st_sittributaria, 1, 2) <> "NS" Then
                                CnBanco.Execute(
                                    "UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_NAO_INCIDENCIA = " &
                                    Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" & Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ISSQN Aliquota Tipo FS
                            If Strings.Mid(st_sittributaria, 1, 2) = "FS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ISSQN_SUBSTITUICAO_TRIBUTARIA = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ISSQN Aliquota Tipo IS
                            If Strings.Mid(st_sittributaria, 1, 2) = "IS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ISSQN_ISENTO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ISSQN Aliquota Tipo NS
                            If Strings.Mid(st_sittributaria, 1, 2) = "NS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ISSQN_NAO_ICIDENCIA = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ICMS Desconto Aliquota Tipo DT
                            If Strings.Mid(st_sittributaria, 1, 2) = "DT" Then
                                ' Overwrites VL_ICMS_DESCONTO, which a newly saved Z row took from
                                ' the DT sum of the validation scan, with the amount of this DT
                                ' line.
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_DESCONTO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ISSQN Desconto Aliquota Tipo DS
                            If Strings.Mid(st_sittributaria, 1, 2) = "DS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ISSQN_DESCONTO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ICMS Acrescimo Aliquota Tipo AT
                            If Strings.Mid(st_sittributaria, 1, 2) = "AT" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_ACRESCIMO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ISSQN Acrescimo Aliquota Tipo AS
                            If Strings.Mid(st_sittributaria, 1, 2) = "AS" Then
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ISSQN_ACRESCIMO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total Operações Não Fiscais Tipo OPNF
                            If Strings.Mid(st_sittributaria, 1, 4) = "OPNF" Then
                                ' Codes starting with OPNF store the non-fiscal operations total.
                                CnBanco.Execute(
                                    "UPDATE TBL_PDV_REDUCAO_Z SET VL_TOTAL_OPERACAO_NAO_FISCAIS = " &
                                    Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" & Cd_Reducao_Z_Aliquota & ")")
                            End If

                            'Valor Total ICMS Cancelado Tipo Can-T
                            If Strings.Mid(st_sittributaria, 1, 5) = "Can-T" Then
                                ' Overwrites VL_ICMS_CANCELADO, first filled from the Can-T sum of
                                ' the validation scan, with the amount of this line.
                                CnBanco.Execute("UPDATE TBL_PDV_REDUCAO_Z SET VL_ICMS_CANCELADO = " &
                                                Valor_Sql(St_Valor_Liquido_Aliquota) & " WHERE (CD_LANCAMENTO =" &
                                                Cd_Reducao_Z_Aliquota & ")")
                            End If

                        End If

                    ' An E14 line is a coupon: skipped if already cached, otherwise saved with its
                    ' payments, its financial entries and its link to the current Z.
                    Case "E14"
                        st_Status.Text =
                            "Aguarde... Pesquisando Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                        Application.DoEvents()

                        ' Counts every coupon line, saved or not, for the summary.
                        Contador_Cupons = Contador_Cupons + 1

                        ' Despite the name, this is the coupon date (position 59, YYYYMMDD) turned
                        ' into DD/MM/YYYY; no time is read.
                        St_Movimento_Hora = Strings.Mid(Linha, 59, 8)
                        St_Movimento_Hora = Strings.Mid(St_Movimento_Hora, 7, 2) & "/" &
                                            Strings.Mid(St_Movimento_Hora, 5, 2) & "/" &
                                            Strings.Mid(St_Movimento_Hora, 1, 4)

                        ' The cached coupons are searched first; when the cache table is missing,
                        ' nothing is done for this coupon.
                        If Nr_Linhas > 0 Then

                            If IsNumeric(Cd_Ultima_Reducao_Z) Then
                                ' Matches coupon number, printer and, when known, Z key, within
                                ' one day before and after the coupon date. Example: a coupon
                                ' dated D is found if it is stored between D-1 and D+1.
                                Dv_Retorno_Pesq_PDV.RowFilter =
                                    "NR_CUPOM_FISCAL = " & Strings.Mid(Linha, 53, 6) & " AND CD_IMPRESSORA = " &
                                    st_Codigo_Impressora & " AND CD_REDUCAO_Z = " & Cd_Ultima_Reducao_Z &
                                    " AND DT_CUPOM_FISCAL >= ('" &
                                    Format(CDate(St_Movimento_Hora).AddDays(-1), "yyyy-MM-dd") &
                                    "') AND DT_CUPOM_FISCAL <=  ('" &
                                    Format(CDate(St_Movimento_Hora).AddDays(1), "yyyy-MM-dd") & "')"
                            Else

                                Dv_Retorno_Pesq_PDV.RowFilter =
                                    "NR_CUPOM_FISCAL = " & Strings.Mid(Linha, 53, 6) & " AND CD_IMPRESSORA = " &
                                    st_Codigo_Impressora & " AND (DT_CUPOM_FISCAL >= '" &
                                    Format(CDate(St_Movimento_Hora).AddDays(-1), "yyyy-MM-dd") &
                                    "') AND (DT_CUPOM_FISCAL <= '" & Format(CDate(St_Movimento_Hora).AddDays(1), "yyyy-MM-dd") & "')"
                            End If

                            ' Not in the cache, which holds no coupons saved during this run, so
                            ' the database is asked with the same conditions.
                            If Dv_Retorno_Pesq_PDV.Count <= 0 Then

                                With Rst_Grava_PDV

                                    If .State = 1 Then .Close()

                                    If IsNumeric(Cd_Ultima_Reducao_Z) Then
                                        SqlPesq =
                                            "SELECT * FROM DBO.TBL_PDV WHERE (NR_CUPOM_FISCAL = " &
                                            Valor_Sql(Strings.Mid(Linha, 53, 6)) & ") AND (CD_IMPRESSORA = " & st_Codigo_Impressora &
                                            ") AND (CD_REDUCAO_Z =" & Cd_Ultima_Reducao_Z &
                                            ") AND (DT_CUPOM_FISCAL BETWEEN CONVERT(DATETIME , '" &
                                            Format(CDate(St_Movimento_Hora).AddDays(-1), "yyyy-MM-dd") &
                                            "', 102) AND CONVERT(DATETIME , '" &
                                            Format(CDate(St_Movimento_Hora).AddDays(1), "yyyy-MM-dd") & "', 102))"
                                    Else
                                        SqlPesq =
                                            "SELECT * FROM DBO.TBL_PDV WHERE (NR_CUPOM_FISCAL = " &
                                            Valor_Sql(Strings.Mid(Linha, 53, 6)) & ") AND (CD_IMPRESSORA = " & st_Codigo_Impressora &
                                            ") AND (DT_CUPOM_FISCAL BETWEEN CONVERT(DATETIME , '" &
                                            Format(CDate(St_Movimento_Hora).AddDays(-1), "yyyy-MM-dd") &
                                            "', 102) AND CONVERT(DATETIME , '" &
                                            Format(CDate(St_Movimento_Hora).AddDays(1), "yyyy-MM-dd") & "', 102))"
                                    End If

                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                    ' No match: the coupon is inserted. Otherwise the Else branch
                                    ' only relinks it to the current Z.
                                    If .RecordCount <= 0 Then

                                        st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                        Application.DoEvents()

                                        .AddNew()
                                        .Fields("CD_IMPRESSORA").Value = st_Codigo_Impressora
                                        St_Movimento_Hora = Strings.Mid(Linha, 59, 8)
                                        St_Movimento_Hora = Strings.Mid(St_Movimento_Hora, 7, 2) & "/" &
                                                            Strings.Mid(St_Movimento_Hora, 5, 2) & "/" &
                                                            Strings.Mid(St_Movimento_Hora, 1, 4)

                                        ' The same date text fills the launch and coupon date and
                                        ' time fields.
                                        .Fields("DT_LANCAMENTO").Value = St_Movimento_Hora
                                        .Fields("HR_LANCAMENTO").Value = St_Movimento_Hora
                                        .Fields("DT_CUPOM_FISCAL").Value = St_Movimento_Hora
                                        .Fields("HR_CUPOM_FISCAL").Value = St_Movimento_Hora
                                        .Fields("NR_CUPOM_FISCAL").Value = Strings.Mid(Linha, 53, 6)
                                        St_Nr_Documento = CDbl(Strings.Mid(Linha, 53, 6))
                                        .Fields("NR_CONTADOR_CUPOM_FISCAL").Value = Strings.Mid(Linha, 47, 6)
                                        ' Total at 109, 12 plus 2 digits; it is also kept as a
                                        ' number for the change calculation.
                                        .Fields("VL_TOTAL_CUPOM").Value =
                                            Strings.Mid(Linha, 109, 12) & "." & Strings.Mid(Linha, 121, 2)
                                        St_Valor_Total_Cupom = CDbl(Strings.Mid(Linha, 109, 12) & "," & Strings.Mid(Linha, 121, 2))

                                        ' Discount at 81 and surcharge at 95, each 11 plus 2
                                        ' digits followed by a one-letter type at 94 and 108.
                                        .Fields("VL_DESCONTO").Value =
                                            Strings.Mid(Linha, 81, 11) & "." & Strings.Mid(Linha, 92, 2)
                                        .Fields("VL_ACRESCIMO").Value =
                                            Strings.Mid(Linha, 95, 11) & "." & Strings.Mid(Linha, 106, 2)

                                        If IsNumeric(Cd_Ultima_Reducao_Z) Then
                                            .Fields("CD_REDUCAO_Z").Value = Cd_Ultima_Reducao_Z
                                        End If

                                        ' The type flags are set only when the amount is non-zero:
                                        ' P gives 0 and any other letter gives 1.
                                        If (CDbl(Strings.Mid(Linha, 81, 13))) > 0 Then

                                            If Strings.Mid(Linha, 94, 1) = "P" Then
                                                .Fields("X_DESCONTO").Value = 0
                                            Else
                                                .Fields("X_DESCONTO").Value = 1
                                            End If
                                        End If

                                        .Fields("NR_SERIE").Value = Cd_Identificador_Linha_E01

                                        If CDbl(Strings.Mid(Linha, 95, 13)) > 0 Then
                                            If Strings.Mid(Linha, 108, 1) = "P" Then
                                                .Fields("X_ACRESCIMO").Value = 0
                                            Else
                                                .Fields("X_ACRESCIMO").Value = 1
                                            End If
                                        End If

                                        ' S at position 123 saves the coupon with status 4 and
                                        ' adds its total to the cancelled sum; any other letter
                                        ' gives status 2. The financial part below runs only for
                                        ' N.
                                        If Strings.Mid(Linha, 123, 1) = "S" Then
                                            .Fields("CD_STATUS").Value = 4
                                            'CANCELADO
                                            Valor_Total_Cupons_Cancelados = CDbl(Valor_Total_Cupons_Cancelados) + (CDbl((Strings.Mid(Linha, 109, 12) & "," & Strings.Mid(Linha, 121, 2))))
                                        Else
                                            .Fields("CD_STATUS").Value = 2
                                        End If

                                        ' Customer key: from the entities cache when the field is
                                        ' numeric, from a database lookup when it is not, or from
                                        ' txt_Entidade when customers are not taken from the file.
                                        If cmb_Entidades_COTEPE.SelectedIndex = 0 Then
                                            st_Status.Text = "Aguarde... Pesquisando Código do Cliente."
                                            Application.DoEvents()
                                            If IsNumeric(Strings.Mid(Linha, 178, 14)) Then
                                                ' Removes dots, slash and dash before matching
                                                ' NR_CPFCNPJ. Dv_Entidades(0) expects a matching
                                                ' row; with none, the indexer throws and the Catch
                                                ' rejects the file.
                                                St_CF_CNPJ_Verifica = Replace(Strings.Mid(Linha, 178, 14), ".", "")
                                                St_CF_CNPJ_Verifica = Replace(St_CF_CNPJ_Verifica, "/", "")
                                                St_CF_CNPJ_Verifica = Replace(St_CF_CNPJ_Verifica, "-", "")

                                                Dv_Entidades.RowFilter = "NR_CPFCNPJ = '" & St_CF_CNPJ_Verifica & "'"
                                                St_Codigo_Cliente = Dv_Entidades(0).Row.Item("CD_ENTIDADE").ToString()
                                            Else
                                                St_Codigo_Cliente = Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "(DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Strings.Mid(Linha, 178, 14).Replace("'", "''") & "')", "")
                                            End If
                                        Else
                                            St_Codigo_Cliente = txt_Entidade.Text
                                        End If

                                        .Fields("CD_CLIENTE").Value = St_Codigo_Cliente

                                        ' CDbl drops leading zeros and the length then picks the
                                        ' layout. Example: 00012345678901 becomes 12345678901, 11
                                        ' digits, written as 123.456.789-01, while 12345678000195
                                        ' keeps 14 digits and becomes 12.345.678/0001-95.
                                        If IsNumeric(Strings.Mid(Linha, 178, 14)) Then
                                            St_Cpfcnpj = CDbl(Strings.Mid(Linha, 178, 14))
                                            If Len(St_Cpfcnpj) <= 11 Then
                                                St_Cpfcnpj = St_Cpfcnpj.PadLeft(11, "0"c)
                                                St_Cpfcnpj = Strings.Mid(St_Cpfcnpj, 1, 3) & "." & Strings.Mid(St_Cpfcnpj, 4, 3) & "." & Strings.Mid(St_Cpfcnpj, 7, 3) & "-" & Strings.Mid(St_Cpfcnpj, 10, 2)
                                            Else
                                                St_Cpfcnpj = CDbl(Strings.Mid(Linha, 178, 14))
                                                St_Cpfcnpj = Strings.Mid(St_Cpfcnpj, 1, 2) & "." & Strings.Mid(St_Cpfcnpj, 3, 3) & "." & Strings.Mid(St_Cpfcnpj, 6, 3) & "/" & Strings.Mid(St_Cpfcnpj, 9, 4) & "-" & Strings.Mid(St_Cpfcnpj, 13, 2)
                                            End If
                                        End If

                                        .Fields("NR_CPFCNPJ").Value = St_Cpfcnpj

                                        ' Resets the per-coupon payment count and sum before the
                                        ' E21 scan.
                                        I_Contador_Formas_Pagamento = 0
                                        Fl_Grava_Formas_Multiplas = True
                                        St_Valor_Pagamentos_Cupom = "0"

                                        ' First E21 scan: finds lines whose number at 47 equals
                                        ' this coupon's number at 53 and whose flag at 93 is N,
                                        ' collecting descriptions and summing amounts taken from
                                        ' position 80 (11 plus 2 digits).
                                        For Each Linha_Array As String In Arr_St_Linhas_Lista
                                            St_Linha = Linha_Array.ToString()

                                            If Strings.Mid(St_Linha, 1, 3) = "E21" Then
                                                If Strings.Mid(Linha, 53, 6) = Strings.Mid(St_Linha, 47, 6) Then
                                                    If Strings.Trim(Strings.Mid(St_Linha, 93, 1)) = "N" Then

                                                        St_Ds_Forma_Pagamento = Strings.Trim(Strings.Mid(St_Linha, 65, 15))

                                                        ' At most 16 forms are counted; any further ones are
                                                        ' neither stored in the array nor added to the sum.
                                                        If I_Contador_Formas_Pagamento <= 15 Then

                                                            Arr_St_Forma_Pagamento_Multiplas_VB6(I_Contador_Formas_Pagamento) = St_Ds_Forma_Pagamento
                                                            I_Contador_Formas_Pagamento = I_Contador_Formas_Pagamento + 1

                                                            St_Valor_Pagamentos_Cupom = CDbl(St_Valor_Pagamentos_Cupom) + (CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))))

                                                        End If

                                                    End If
                                                End If
                                            End If

                                        Next
                                        ' Option 1 computes change as payments minus coupon total
                                        ' when payments are higher. Example: total 50,00 and
                                        ' payments 60,00 put 10 in VL_TROCO and add 10 to the
                                        ' file-wide change.
                                        If cmb_Considera_Troco.SelectedIndex = 1 Then

                                            St_Valor_Troco = "0"

                                            If CDbl(St_Valor_Pagamentos_Cupom) > CDbl(St_Valor_Total_Cupom) Then

                                                St_Valor_Troco = CDbl(St_Valor_Pagamentos_Cupom) - CDbl(St_Valor_Total_Cupom)
                                                St_Valor_Troco_Anterior = CDbl(St_Valor_Troco_Anterior) + CDbl(St_Valor_Troco)

                                                .Fields("VL_TROCO").Value = CDbl(St_Valor_Troco)

                                            End If
                                        End If

                                        ' Every inserted coupon is marked with X_GERADO_MULTIPLO
                                        ' 1.
                                        .Fields("X_GERADO_MULTIPLO").Value = 1

                                        st_Status.Text = "Aguarde... Pesquisando Código Forma de Pagamento."
                                        Application.DoEvents()

                                        ' St_Ds_Forma_Pagamento now holds the last counted
                                        ' description, or its previous value when none was
                                        ' counted. Its code comes from the cache, where row 0 must
                                        ' exist.
                                        If Trim(St_Ds_Forma_Pagamento) <> "" Then
                                            Dv_Formas_Pagamentos.RowFilter = "DS_FORMA_PAGAMENTO = '" &
                                                                             Strings.Trim(
                                                                                 St_Ds_Forma_Pagamento.ToUpper).Replace("'", "''") & "'"
                                            St_Codigo_Forma_Pagamento =
                                                Dv_Formas_Pagamentos(0).Row.Item("CD_FORMA_PAGAMENTO").ToString()

                                        Else
                                            St_Codigo_Forma_Pagamento =
                                                Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO",
                                                                   "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                   "UPPER(DS_FORMA_PAGAMENTO) = '" &
                                                                   Strings.Trim(St_Ds_Forma_Pagamento.ToUpper).Replace("'", "''") & "'", "")
                                        End If

                                        st_Status.Text = "Aguarde... Gravando Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                        Application.DoEvents()

                                        ' The vendor is fixed at 1; company, branch and user come
                                        ' from the printer and the session.
                                        .Fields("CD_FORMA_PAGAMENTO").Value = St_Codigo_Forma_Pagamento
                                        .Fields("CD_VENDEDOR").Value = 1
                                        .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                        .Fields("CD_FILIAL").Value = St_Codigo_Filial

                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                                        Contador_Cupons_Gravados = Contador_Cupons_Gravados + 1

                                        ' After AddNew and Update the recordset stays on the new
                                        ' row, so CD_PDV is read from it for the payment and
                                        ' financial rows.
                                        .Update()

                                        St_Codigo_Pdv = .Fields("CD_PDV").Value

                                        ' Coupons with a discount, or failing that a surcharge,
                                        ' above zero are listed once for the ICMS recalculation
                                        ' after the main scan.
                                        If CDbl(Strings.Mid(Linha, 81, 11) & "," & Strings.Mid(Linha, 92, 2)) > 0 Then
                                            Arrpdv.Add(St_Codigo_Pdv)
                                        Else
                                            If CDbl(Strings.Mid(Linha, 95, 11) & "," & Strings.Mid(Linha, 106, 2)) > 0 Then
                                                Arrpdv.Add(St_Codigo_Pdv)
                                            End If
                                        End If

                                        ' Always True at this point, so the second E21 scan runs
                                        ' for every inserted coupon.
                                        If Fl_Grava_Formas_Multiplas Then
                                            st_Status.Text = "Aguarde... Gravando Forma de Pagamento Múltipla do Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                            Application.DoEvents()

                                            ' Second E21 scan, with the same match rules as the
                                            ' first, writes one TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS
                                            ' row per form.
                                            For Each Linha_Multipla As String In Arr_St_Linhas_Lista
                                                St_Linha = Linha_Multipla.ToString()

                                                If Strings.Mid(St_Linha, 1, 3) = "E21" Then
                                                    If Strings.Mid(Linha, 53, 6) = Strings.Mid(St_Linha, 47, 6) Then
                                                        If Strings.Trim(Strings.Mid(St_Linha, 93, 1)) = "N" Then

                                                            St_Ds_Forma_Pagamento = Strings.Trim(Strings.Mid(St_Linha, 65, 15))

                                                            ' This test reads the count left by the first scan:
                                                            ' with 15 or fewer counted forms every one is
                                                            ' written, while a coupon that filled all 16 slots
                                                            ' writes none here.
                                                            If I_Contador_Formas_Pagamento <= 15 Then
                                                                With Rst_Grava_PDV_Formas_Pagamentos_Multiplas

                                                                    If Trim(St_Ds_Forma_Pagamento) <> "" Then
                                                                        Dv_Formas_Pagamentos.RowFilter =
                                                                            "DS_FORMA_PAGAMENTO = '" &
                                                                            Strings.Trim(
                                                                                St_Ds_Forma_Pagamento.ToUpper).Replace("'", "''") & "'"
                                                                        St_Codigo_Forma_Pagamento =
                                                                            Dv_Formas_Pagamentos(0).Row.Item(
                                                                                "CD_FORMA_PAGAMENTO").ToString()

                                                                    Else
                                                                        St_Codigo_Forma_Pagamento =
                                                                            Busca_Campo_Tabela(Me.Name,
                                                                                               "CD_FORMA_PAGAMENTO",
                                                                                               "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                                               "UPPER(DS_FORMA_PAGAMENTO) = '" &
                                                                                               Strings.Trim(
                                                                                                   St_Ds_Forma_Pagamento.
                                                                                                       ToUpper()).Replace("'", "''") & "'", "")
                                                                    End If

                                                                    ' Wallet of the form from CD_CARTEIRA_PDV; when it
                                                                    ' is not numeric, wallet 1 is written.
                                                                    St_CD_Carteira_Vendas =
                                                                        Busca_Campo_Tabela(Me.Name, "CD_CARTEIRA_PDV",
                                                                                           "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                                           "CD_FORMA_PAGAMENTO = " &
                                                                                           St_Codigo_Forma_Pagamento, "")

                                                                    st_Status.Text =
                                                                        "Aguarde... Pesquisando Formas de Pagamento do Cupom-Fiscal - " &
                                                                        Strings.Mid(Linha, 53, 6)
                                                                    Application.DoEvents()

                                                                    If .State = 1 Then .Close()
                                                                    ' One row per coupon and form: a second line with
                                                                    ' the same form in the same coupon is not written,
                                                                    ' so its amount is not stored separately.
                                                                    SqlPesq =
                                                                        "SELECT * FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE (CD_PDV = " &
                                                                        St_Codigo_Pdv &
                                                                        " AND CD_FORMA_PAGAMENTO = " &
                                                                        St_Codigo_Forma_Pagamento & ")"
                                                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                                    If (.RecordCount <= 0) Then
                                                                        st_Status.Text =
                                                                            "Aguarde... Gravando Formas de Pagamento do Cupom-Fiscal - " &
                                                                            Strings.Mid(Linha, 53, 6)
                                                                        Application.DoEvents()

                                                                        .AddNew()

                                                                        .Fields("CD_PDV").Value = St_Codigo_Pdv

                                                                        If IsNumeric(St_CD_Carteira_Vendas) Then
                                                                            .Fields("CD_CARTEIRA").Value =
                                                                                St_CD_Carteira_Vendas
                                                                        Else
                                                                            .Fields("CD_CARTEIRA").Value = 1
                                                                        End If

                                                                        .Fields("CD_FORMA_PAGAMENTO").Value =
                                                                            St_Codigo_Forma_Pagamento
                                                                        ' The amount is written with a point, from the
                                                                        ' trimmed 11-digit and 2-digit pieces at 80 and 91.
                                                                        .Fields("VL_PAGAMENTO").Value =
                                                                            Strings.Trim(Strings.Mid(St_Linha, 80, 11)) &
                                                                            "." &
                                                                            Strings.Trim(Strings.Mid(St_Linha, 91, 2))
                                                                        .Update()
                                                                    End If

                                                                End With
                                                            End If

                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If

                                        ' Financial rows are made only when option 0 of
                                        ' cmb_GeraFinanceiro is chosen, the coupon is not
                                        ' cancelled (N at 123) and at least one form was counted.
                                        If cmb_GeraFinanceiro.SelectedIndex = 0 And Strings.Mid(Linha, 123, 1) = "N" AndAlso I_Contador_Formas_Pagamento > 0 Then

                                            st_Status.Text = "Aguarde... Gerando Financeiro do Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                            Application.DoEvents()

                                            ' Third E21 scan. Unlike the first two it does not
                                            ' test the flag at 93, so every E21 line of the coupon
                                            ' gets financial handling.
                                            For Each Linha_Financeiro As String In Arr_St_Linhas_Lista
                                                St_Linha = Linha_Financeiro.ToString()

                                                If Strings.Mid(St_Linha, 1, 3) = "E21" Then
                                                    If Strings.Mid(Linha, 53, 6) = Strings.Mid(St_Linha, 47, 6) Then

                                                        St_Ds_Forma_Pagamento = Strings.Trim(Strings.Mid(St_Linha, 65, 15))

                                                        ' Option 1 sends meal-voucher payments to the cash
                                                        ' diary; the description must equal one of the two
                                                        ' spellings after trimming and upper-casing.
                                                        If cmb_GeraValenoCaixa.SelectedIndex = 1 And (Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "V. REFEICAO" Or Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "VALE REFEICAO") Then

                                                            st_Status.Text = "Aguarde... Pesquisando Caixa Diário do Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                                            Application.DoEvents()

                                                            With Rst_Grava_PDV_Financeiro

                                                                If .State = 1 Then .Close()

                                                                ' A CD_PDV of -1 is expected to match no row, so the
                                                                ' recordset opens empty with the table's columns for
                                                                ' AddNew; the RecordCount check skips the insert if
                                                                ' a row does match.
                                                                SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_PDV = -1)"

                                                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                                st_Status.Text = "Aguarde... Gravando Caixa Diário do Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                                                Application.DoEvents()

                                                                If .RecordCount <= 0 Then
                                                                    .AddNew()

                                                                    .Fields("CD_ENTIDADE").Value = St_Codigo_Cliente
                                                                    .Fields("CD_CONTA_ENTRADA").Value = St_Codigo_Conta_Contabil
                                                                    .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                                                    .Fields("CD_FILIAL").Value = St_Codigo_Filial
                                                                    .Fields("CD_CONTA_CORRENTE").Value = St_Conta_Corrente
                                                                    .Fields("CD_PDV").Value = St_Codigo_Pdv
                                                                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                                    .Fields("CD_HISTORICO").Value = St_Codigo_Historico

                                                                    ' Option 0 dates the entry on the coupon date;
                                                                    ' otherwise it uses the date of the latest E12 line.
                                                                    If (cmb_Considera_Caixa_Movimento_ReducaoZ.SelectedIndex = 0) Then
                                                                        .Fields("DT_LANCAMENTO").Value = St_Movimento_Hora
                                                                        .Fields("DT_CONTABIL").Value = St_Movimento_Hora
                                                                    Else
                                                                        .Fields("DT_LANCAMENTO").Value = St_Data_Corrente
                                                                        .Fields("DT_CONTABIL").Value = St_Data_Corrente
                                                                    End If

                                                                    .Fields("DT_CADASTRO").Value = Data_Saida
                                                                    .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                                                    .Fields("DS_REFERENTE").Value = St_Ds_Forma_Pagamento.ToUpper() & " -  Importação Dados via Ato/Cotepe 17/04 - " & Strings.Trim(Strings.Mid(St_Linha, 65, 15))
                                                                    .Fields("NR_DOCUMENTO").Value = St_Nr_Documento

                                                                    ' With change considered, the entry is net of the
                                                                    ' change, which is then cleared so the coupon's
                                                                    ' other forms are not reduced again; the net amount
                                                                    ' also feeds the transfer total.
                                                                    If cmb_Considera_Troco.SelectedIndex = 1 Then
                                                                        .Fields("VL_ENTRADA").Value = (CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))) - CDbl(St_Valor_Troco))

                                                                        ' Format groups thousands and the Replace then drops
                                                                        ' the "." characters. Example under a culture with
                                                                        ' "." grouping and "," decimals: 1234,5 becomes
                                                                        ' 1.234,50 and then 1234,50.
                                                                        .Fields("DS_OBS").Value = St_Ds_Forma_Pagamento.ToUpper() & " - Troco de R$ " & Replace(Format(CDbl(St_Valor_Troco), "#,##0.00"), ".", "") & " - Importação Dados via Ato/Cotepe 17/04"

                                                                        ' String plus number: the running cash total is
                                                                        ' parsed, increased and stored as text again.
                                                                        St_Valor_Pagamento_Caixa = St_Valor_Pagamento_Caixa + (CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))) - CDbl(St_Valor_Troco))
                                                                        St_Valor_Troco = "0"
                                                                    Else
                                                                        .Fields("DS_OBS").Value = St_Ds_Forma_Pagamento.ToUpper() & " - Importação Dados via Ato/Cotepe 17/04"
                                                                        .Fields("VL_ENTRADA").Value = (Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "." & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))

                                                                        St_Valor_Pagamento_Caixa = St_Valor_Pagamento_Caixa + (CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))))
                                                                    End If

                                                                    .Fields("VL_SAIDA").Value = 0
                                                                    ' The species text is the first 10 characters of the
                                                                    ' form description.
                                                                    .Fields("DS_ESPECIE").Value = Strings.Mid(Strings.Trim(Strings.Mid(St_Linha, 65, 15)), 1, 10)
                                                                    .Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0

                                                                    .Update()
                                                                End If

                                                                If .State = 1 Then .Close()
                                                            End With

                                                        Else

                                                            ' Non-cash forms become receivables; DINHEIRO goes
                                                            ' to the cash diary in the Else branch.
                                                            If Not (Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) =
                                                                    "DINHEIRO") Then

                                                                ' With option 0 of cmb_GeraFinanceiro_TEF every
                                                                ' non-cash form creates a receivable; with another
                                                                ' option the four card forms are left out and create
                                                                ' nothing here.
                                                                If cmb_GeraFinanceiro_TEF.SelectedIndex = 0 Or
                                                                        Not (Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) =
                                                                                "TEF CREDITO" Or Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) =
                                                                                "TEF DEBITO" Or
                                                                                Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) =
                                                                                "CARTAO BANCARIO" Or
                                                                                Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) =
                                                                                "CARTAO CREDITO") Then
                                                                    st_Status.Text =
                                                                        "Aguarde... Pesquisando Contas à Receber do Cupom-Fiscal - " &
                                                                        Strings.Mid(Linha, 53, 6)
                                                                    Application.DoEvents()

                                                                    With Rst_Grava_PDV_Financeiro

                                                                        If .State = 1 Then .Close()

                                                                        ' CD_PDV "-1" is expected to match no title, giving
                                                                        ' an empty recordset for the new title.
                                                                        SqlPesq =
                                                                            "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_PDV = '-1')"
                                                                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                                        st_Status.Text =
                                                                            "Aguarde... Gravando Contas à Receber do Cupom-Fiscal - " &
                                                                            Strings.Mid(Linha, 53, 6)
                                                                        Application.DoEvents()

                                                                        If .RecordCount <= 0 Then
                                                                            .AddNew()

                                                                            .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                                                            .Fields("CD_FILIAL").Value = St_Codigo_Filial
                                                                            .Fields("CD_CLIENTE").Value = St_Codigo_Cliente
                                                                            .Fields("CD_CARTEIRA").Value = 1
                                                                            .Fields("CD_FORMA_PAGAMENTO").Value =
                                                                                St_Codigo_Forma_Pagamento
                                                                            .Fields("CD_PDV").Value = St_Codigo_Pdv
                                                                            .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                                            .Fields("DT_EMISSAO").Value = St_Movimento_Hora
                                                                            .Fields("DT_CADASTRO").Value = Data_Saida
                                                                            .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                                                            .Fields("DS_REFERENTE").Value =
                                                                                Strings.Trim(
                                                                                    Strings.Mid(St_Linha, 65, 15))
                                                                            .Fields("NR_PARCELAS").Value = 1
                                                                            .Fields("CD_CONTA_CREDITO").Value =
                                                                                St_Codigo_Conta_Contabil

                                                                            ' Coupon date as a Date for the launch-date
                                                                            ' arithmetic below.
                                                                            Dt_Cupom_Fiscal = CDate(St_Movimento_Hora)

                                                                            ' The form decides amounts and launch date: credit
                                                                            ' forms get the coupon date plus 30 days, debit
                                                                            ' forms plus 1 day, and other forms the coupon date,
                                                                            ' with the change taken off when it is considered.
                                                                            Select Case Strings.Trim(St_Ds_Forma_Pagamento.ToUpper)
                                                                                Case "TEF CREDITO", "CARTAO CREDITO"
                                                                                    .Fields("VL_TITULO").Value =
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 80, 11)) &
                                                                                        "." &
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 91, 2))
                                                                                    .Fields("VL_CARTAO_CREDITO").Value =
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 80, 11)) &
                                                                                        "." &
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 91, 2))
                                                                                    ' Example: a credit-card payment on a coupon dated D
                                                                                    ' gets DT_LANCAMENTO D+30, while VL_TITULO and
                                                                                    ' VL_CARTAO_CREDITO both hold the full amount.
                                                                                    .Fields("DT_LANCAMENTO").Value =
                                                                                        DateAdd(DateInterval.Day, 30, Dt_Cupom_Fiscal)

                                                                                    Dim St_Data_Financeiro As String = DateAdd(DateInterval.Day, 30, Dt_Cupom_Fiscal)
                                                                                    .Fields("DS_OBS").Value = "Importação Dados via Ato/Cotepe 17/04"

                                                                                Case "TEF DEBITO", "CARTAO BANCARIO"
                                                                                    .Fields("VL_TITULO").Value =
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 80, 11)) &
                                                                                        "." &
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 91, 2))
                                                                                    .Fields("VL_CARTAO_DEBITO").Value =
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 80, 11)) &
                                                                                        "." &
                                                                                        Strings.Trim(
                                                                                            Strings.Mid(St_Linha, 91, 2))
                                                                                    ' Debit forms are launched one day after the coupon
                                                                                    ' date, with VL_TITULO and VL_CARTAO_DEBITO holding
                                                                                    ' the full amount.
                                                                                    .Fields("DT_LANCAMENTO").Value =
                                                                                        DateAdd(DateInterval.Day, 1, Dt_Cupom_Fiscal)

                                                                                    Dim St_Data_Financeiro As String = DateAdd(DateInterval.Day, 1, Dt_Cupom_Fiscal)
                                                                                    .Fields("DS_OBS").Value = "Importação Dados via Ato/Cotepe 17/04"

                                                                                Case Else

                                                                                    ' The title is the amount minus the change. Example:
                                                                                    ' 60,00 paid with 10 change gives 50; the change is
                                                                                    ' cleared only after the parcel below has used it
                                                                                    ' too, so title and parcel match.
                                                                                    If cmb_Considera_Troco.SelectedIndex = 1 Then
                                                                                        .Fields("VL_TITULO").Value =
                                                                                            CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," &
                                                                                                  Strings.Trim(Strings.Mid(St_Linha, 91, 2)))) - CDbl(St_Valor_Troco)
                                                                                        .Fields("DS_OBS").Value =
                                                                                            "Importação Dados via Ato/Cotepe 17/04  Troco de R$ " &
                                                                                            Replace(Format(CDbl(St_Valor_Troco),
                                                                                                "#,##0.00"), ".", "")
                                                                                    Else
                                                                                        .Fields("DS_OBS").Value = "Importação Dados via Ato/Cotepe 17/04"
                                                                                        .Fields("VL_TITULO").Value =
                                                                                            Strings.Trim(Strings.Mid(St_Linha, 80, 11)) &
                                                                                            "." &
                                                                                            Strings.Trim(Strings.Mid(St_Linha, 91, 2))
                                                                                    End If

                                                                                    .Fields("DT_LANCAMENTO").Value =
                                                                                        St_Movimento_Hora
                                                                            End Select

                                                                            .Fields("NR_DOCUMENTO").Value =
                                                                                St_Nr_Documento
                                                                            .Fields("X_GEROU_PARCELAS").Value = 0
                                                                            .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                                                            .Fields("VL_COTACAO").Value = 0
                                                                            .Fields("VL_TITULO_MOEDA").Value = 0
                                                                            .Fields("X_BOLETO_AGRUPADO").Value = 0

                                                                            .Update()

                                                                            'Numero do CODLAN gravado
                                                                            Cd_Lancamento = .Fields("CD_LANCAMENTO").Value

                                                                            'GRAVA AS PARCELAS DE CONTAS A RECEBER
                                                                            st_Status.Text =
                                                                                "Aguarde... Pesquisando Parcelas do Contas à Receber do Cupom-Fiscal - " &
                                                                                Strings.Mid(Linha, 53, 6)
                                                                            Application.DoEvents()

                                                                            With Rst_Grava_PDV_Titulos_AReceber_Parcelas
                                                                                If .State = 1 Then .Close()
                                                                                ' Parcel 1 of the title just saved, looked up first
                                                                                ' so it is not written twice.
                                                                                SqlPesq =
                                                                                    "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" &
                                                                                    Cd_Lancamento & "') AND (NR_PARCELA=1)"
                                                                                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                                                st_Status.Text =
                                                                                    "Aguarde... Gravando Parcelas do Contas à Receber do Cupom-Fiscal - " &
                                                                                    Strings.Mid(Linha, 53, 6)
                                                                                Application.DoEvents()

                                                                                If .RecordCount <= 0 Then
                                                                                    .AddNew()
                                                                                    .Fields("CD_LANCAMENTO").Value =
                                                                                        Cd_Lancamento
                                                                                    .Fields("NR_PARCELA").Value = 1
                                                                                    .Fields("CD_USUARIO").Value =
                                                                                        Codigo_Usuario
                                                                                    .Fields("CD_USUARIOAT").Value =
                                                                                        Codigo_Usuario
                                                                                    ' The parcel falls due on the coupon date for every
                                                                                    ' form, even when the title's launch date is moved.
                                                                                    .Fields("DT_VENCIMENTO").Value =
                                                                                        St_Movimento_Hora

                                                                                    ' Same subtraction as the title, then the change is
                                                                                    ' cleared so later forms of the coupon keep their
                                                                                    ' full amounts.
                                                                                    If cmb_Considera_Troco.SelectedIndex = 1 Then

                                                                                        .Fields("VL_PARCELA").Value =
                                                                                            CDbl((Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," &
                                                                                                 Strings.Trim(Strings.Mid(St_Linha, 91, 2)))) - CDbl(St_Valor_Troco)
                                                                                        St_Valor_Troco = "0"
                                                                                    Else
                                                                                        .Fields("VL_PARCELA").Value =
                                                                                            Strings.Trim(Strings.Mid(St_Linha, 80, 11)) &
                                                                                            "." &
                                                                                            Strings.Trim(Strings.Mid(St_Linha, 91, 2))
                                                                                    End If

                                                                                    ' The new parcel is written with zero balance, zero
                                                                                    ' delay and zero foreign-currency value.
                                                                                    .Fields("VL_SALDO").Value = 0
                                                                                    .Fields("NR_ATRASO").Value = 0
                                                                                    .Fields("DT_CADASTRO").Value = Data_Saida
                                                                                    .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                                                                    .Fields("VL_PARCELA_MOEDA").Value = 0

                                                                                    .Update()
                                                                                End If
                                                                                If .State = 1 Then .Close()
                                                                            End With

                                                                        End If
                                                                        If .State = 1 Then .Close()

                                                                    End With
                                                                End If
                                                            Else

                                                                ' DINHEIRO payments go to the cash diary with the
                                                                ' same fields and change handling as the
                                                                ' meal-voucher branch.
                                                                st_Status.Text =
                                                                    "Aguarde... Pesquisando Caixa Diário do Cupom-Fiscal - " &
                                                                    Strings.Mid(Linha, 53, 6)
                                                                Application.DoEvents()

                                                                With Rst_Grava_PDV_Financeiro

                                                                    If .State = 1 Then .Close()

                                                                    SqlPesq =
                                                                        "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_PDV = -1)"

                                                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                                    st_Status.Text =
                                                                        "Aguarde... Gravando Caixa Diário do Cupom-Fiscal - " &
                                                                        Strings.Mid(Linha, 53, 6)
                                                                    Application.DoEvents()

                                                                    If .RecordCount <= 0 Then

                                                                        .AddNew()

                                                                        .Fields("CD_ENTIDADE").Value = St_Codigo_Cliente
                                                                        .Fields("CD_CONTA_ENTRADA").Value = St_Codigo_Conta_Contabil
                                                                        .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                                                        .Fields("CD_FILIAL").Value = St_Codigo_Filial
                                                                        .Fields("CD_CONTA_CORRENTE").Value = St_Conta_Corrente
                                                                        .Fields("CD_PDV").Value = St_Codigo_Pdv
                                                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                                        .Fields("CD_HISTORICO").Value = St_Codigo_Historico

                                                                        If (cmb_Considera_Caixa_Movimento_ReducaoZ.SelectedIndex = 0) Then
                                                                            .Fields("DT_LANCAMENTO").Value = St_Movimento_Hora
                                                                            .Fields("DT_CONTABIL").Value = St_Movimento_Hora
                                                                        Else
                                                                            .Fields("DT_LANCAMENTO").Value = St_Data_Corrente
                                                                            .Fields("DT_CONTABIL").Value = St_Data_Corrente
                                                                        End If

                                                                        .Fields("DT_CADASTRO").Value = Data_Saida
                                                                        .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                                                        .Fields("DS_REFERENTE").Value = St_Ds_Forma_Pagamento.ToUpper() & " -  Importação Dados via Ato/Cotepe 17/04 - " & Strings.Trim(Strings.Mid(St_Linha, 65, 15))
                                                                        .Fields("NR_DOCUMENTO").Value = St_Nr_Documento

                                                                        If cmb_Considera_Troco.SelectedIndex = 1 Then

                                                                            .Fields("VL_ENTRADA").Value = (CDbl(Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2))) - CDbl(St_Valor_Troco))

                                                                            .Fields("DS_OBS").Value = St_Ds_Forma_Pagamento.ToUpper() & " - Troco de R$ " & Replace(Format(CDbl(St_Valor_Troco), "#,##0.00"), ".", "") & " - Importação Dados via Ato/Cotepe 17/04"

                                                                            St_Valor_Pagamento_Caixa = St_Valor_Pagamento_Caixa + CDbl(Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2))) - CDbl(St_Valor_Troco)
                                                                            St_Valor_Troco = "0"
                                                                        Else
                                                                            .Fields("DS_OBS").Value = St_Ds_Forma_Pagamento.ToUpper() & " - Importação Dados via Ato/Cotepe 17/04"
                                                                            .Fields("VL_ENTRADA").Value = Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "." & Strings.Trim(Strings.Mid(St_Linha, 91, 2))

                                                                            St_Valor_Pagamento_Caixa = St_Valor_Pagamento_Caixa + CDbl(Strings.Trim(Strings.Mid(St_Linha, 80, 11)) & "," & Strings.Trim(Strings.Mid(St_Linha, 91, 2)))
                                                                        End If

                                                                        .Fields("VL_SAIDA").Value = 0
                                                                        .Fields("DS_ESPECIE").Value = Strings.Mid(Strings.Trim(Strings.Mid(St_Linha, 65, 15)), 1, 10)
                                                                        .Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0

                                                                        .Update()

                                                                    End If
                                                                    If .State = 1 Then .Close()
                                                                End With
                                                            End If
                                                        End If

                                                        st_Status.Text =
                                                            "Aguarde... Gerando Demais Documentos do Cupom-Fiscal - " &
                                                            Strings.Mid(Linha, 53, 6)
                                                        Application.DoEvents()
                                                        'GRAVA NA TABELA TBL_PDV_DEMAIS_DOCUMENTOS
                                                        With Rst_Grava_PDV_Demais_Documentos
                                                            ' For every matching E21 line a
                                                            ' TBL_PDV_DEMAIS_DOCUMENTOS row is added unless one
                                                            ' exists with the same COO (E21 position 47) and
                                                            ' serial (E21 positions 4 to 23).
                                                            If .State = 1 Then .Close()
                                                            SqlPesq =
                                                                "SELECT * FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE NR_COO = '" &
                                                                Strings.Trim(Strings.Mid(St_Linha, 47, 6)).Replace("'", "''") &
                                                                "' AND NR_SERIE='" &
                                                                Strings.Trim(Strings.Mid(St_Linha, 4, 20)).Replace("'", "''") & "'"
                                                            .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                                            st_Status.Text =
                                                                "Aguarde... Gravando Demais Documentos do Cupom-Fiscal - " &
                                                                Strings.Mid(Linha, 53, 6)
                                                            Application.DoEvents()

                                                            If .RecordCount <= 0 Then
                                                                .AddNew()
                                                                ' Fixed values: origin RG, final time 00:00:00 and
                                                                ' zero-filled GRG and CDC counters; the final date
                                                                ' is the coupon date as yyyy-MM-dd.
                                                                .Fields("DS_ORIGEM").Value = "RG"
                                                                .Fields("DT_FINAL").Value =
                                                                    Replace(Format(CDate(St_Movimento_Hora), "yyyy-MM-dd"), "/", "-")
                                                                .Fields("HR_FINAL").Value = "00:00:00"
                                                                .Fields("NR_COO").Value =
                                                                    Strings.Trim(Strings.Mid(St_Linha, 47, 6))
                                                                .Fields("NR_GNF").Value =
                                                                    Strings.Trim(Strings.Mid(St_Linha, 59, 6))
                                                                .Fields("NR_GRG").Value = "0000000"
                                                                .Fields("NR_CDC").Value = "000000"
                                                                .Fields("NR_SERIE").Value =
                                                                    Strings.Trim(Strings.Mid(St_Linha, 4, 20))
                                                                .Fields("NR_CONTADOR_CUPOM_FISCAL").Value =
                                                                    Strings.Mid(Linha, 47, 6)
                                                                .Fields("NR_CUPOM_FISCAL").Value =
                                                                    Strings.Mid(Linha, 53, 6)
                                                                .Fields("X_ALTEROU_DADO_BANCO").Value = 0
                                                                .Update()
                                                            End If
                                                            If .State = 1 Then .Close()

                                                        End With
                                                    End If
                                                End If

                                            Next

                                        End If

                                    Else
                                        Dim listacontas As New List(Of String)
                                        ' Coupon already stored: its CD_REDUCAO_Z is set to the
                                        ' current Z key when empty or different, matching by
                                        ' coupon number and printer serial.
                                        If Not IsDBNull(.Fields("CD_REDUCAO_Z").Value) Then
                                            If Cd_Ultima_Reducao_Z <> .Fields("CD_REDUCAO_Z").Value Then
                                                st_Status.Text = "Aguarde... Atualizando Código Redução Z Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                                Application.DoEvents()

                                                CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_REDUCAO_Z = " & Cd_Ultima_Reducao_Z & " WHERE (NR_CUPOM_FISCAL = " & Valor_Sql(Strings.Mid(Linha, 53, 6)) & ") AND (NR_SERIE = '" & Cd_Identificador_Linha_E01.Replace("'", "''") & "')")

                                            End If
                                        Else
                                            st_Status.Text = "Aguarde... Atualizando Código Redução Z Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                            Application.DoEvents()

                                            CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_REDUCAO_Z = " & Cd_Ultima_Reducao_Z & " WHERE (NR_CUPOM_FISCAL = " & Valor_Sql(Strings.Mid(Linha, 53, 6)) & ") AND (NR_SERIE = '" & Cd_Identificador_Linha_E01.Replace("'", "''") & "')")

                                        End If
                                    End If
                                    If .State = 1 Then .Close()
                                End With
                            End If
                        End If

                    ' An E15 line is an item, saved under its coupon unless that coupon already
                    ' has the item number.
                    Case "E15"

                        st_Status.Text = "Aguarde... Pesquisando Itens do Cupom-Fiscal - " & Strings.Mid(Linha, 47, 6) & " - Item " & CDbl(Strings.Mid(Linha, 59, 3))
                        Application.DoEvents()

                        With Rst_Grava_PDV_Itens

                            ' On the first E15 line the coupon, item and material caches are
                            ' reloaded, so coupons inserted by earlier E14 lines are found.
                            ' Nr_Linhas_Itens then becomes the table count, 1, so later items
                            ' reuse these caches and a coupon first saved after this point is not
                            ' in them.
                            If CDbl(Nr_Linhas_Itens) <= 0 Then
                                Ds_Retorno_Pesq_PDV =
                                    Get_PDV(
                                        "(CD_IMPRESSORA  = " & st_Codigo_Impressora &
                                        ") AND (DT_MOVIMENTO = CONVERT(DATETIME ,'" & St_Movimento_Data_Arquivo.Replace("'", "''") & "', 102))")

                                Dv_Retorno_Pesq_PDV = Ds_Retorno_Pesq_PDV.Tables("SEL_PDV").DefaultView

                                Dv_Retorno_Pesq_PDV_Itens =
                                        Get_PDV_Item(
                                            "(CD_IMPRESSORA  = " & st_Codigo_Impressora &
                                            ") AND (DT_MOVIMENTO = CONVERT(DATETIME ,'" & St_Movimento_Data_Arquivo.Replace("'", "''") &
                                            "', 102))").Tables("SEL_PDV_ITENS").DefaultView

                                Nr_Linhas_Itens = Ds_Retorno_Pesq_PDV.Tables.Count

                                Dv_Materiais = Get_Materiais().Tables("TBL_MATERIAIS").DefaultView
                            End If

                            ' Selects the item's coupon by number (E15 position 47) and printer.
                            Dv_Retorno_Pesq_PDV.RowFilter = "NR_CUPOM_FISCAL = " & Strings.Mid(Linha, 47, 6) & " AND CD_IMPRESSORA = " & st_Codigo_Impressora

                            Contador_Itens = Contador_Itens + 1

                            ' Both sums add the gross total at 210 (12 plus 2 digits) for every
                            ' E15 line, saved or not.
                            Cd_TotalItens_Bruto = (CDbl(Strings.Mid(Linha, 210, 12) & "," & Strings.Mid(Linha, 222, 2))) + CDbl(Cd_TotalItens_Bruto)
                            St_Valor_Bruto_Calculado = St_Valor_Bruto_Calculado + CDbl(Strings.Mid(Linha, 210, 12) & "," & Strings.Mid(Linha, 222, 2))

                            ' Checks that the loaded table has rows; view row 0 must still match
                            ' the filter above, otherwise the indexer throws and the Catch rejects
                            ' the file.
                            If Ds_Retorno_Pesq_PDV.Tables(0).Rows.Count > 0 Then
                                St_Codigo_Pdv_Item = Dv_Retorno_Pesq_PDV(0).Row.Item("CD_PDV").ToString()

                                'verifica se já foi gravado este item... neste caso não grava o item para o Cupom
                                Dv_Retorno_Pesq_PDV_Itens.RowFilter = "CD_PDV = " & St_Codigo_Pdv_Item & " AND CD_ITEM = " & Strings.Mid(Linha, 59, 3)

                                ' No stored item with this coupon and item number (position 59, 3
                                ' digits), so the item is inserted.
                                If Trim(Dv_Retorno_Pesq_PDV_Itens.Count) <= 0 Then

                                    cd_Compara_Cupom = Strings.Mid(Linha, 47, 6)

                                    ' Item numbering restarts at each new coupon and never falls
                                    ' behind the file's number. Example: items 1, 2 and 5 of one
                                    ' coupon get CD_ITEM 1, 2 and 5, while items numbered 0 get 1,
                                    ' 2, 3 in order.
                                    If Strings.Trim(cd_Compara_Cupom) <> Strings.Trim(cd_Compara_Cupom_1) Then
                                        cd_Compara_Cupom_1 = cd_Compara_Cupom
                                        Contador_Itens_2 = 0
                                    End If

                                    Contador_Itens_2 = Contador_Itens_2 + 1
                                    If CDbl(Strings.Mid(Linha, 59, 3)) > 0 Then
                                        If Contador_Itens_2 < CDbl(Strings.Mid(Linha, 59, 3)) Then
                                            Contador_Itens_2 = CDbl(Strings.Mid(Linha, 59, 3))
                                        End If
                                    End If

                                    If .State = 1 Then .Close()

                                    ' The rows returned are not examined; the query only opens an
                                    ' updatable recordset with the item columns for AddNew.
                                    SqlPesq = "SELECT CD_PDV, CD_ITEM, CD_MATERIAL, CD_CME, DS_MATERIAL, DS_UNIDADE, DS_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, DS_CME, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, X_CANCELADO, NR_CONTADOR_CUPOM_FISCAL, NR_CUPOM_FISCAL, Al_ICMS, VL_BASE_ICMS, VL_ICMS, NR_SITTRIBUTARIA_ECF, NR_SERIE, VL_DESCONTO_ITEM, VL_ACRESCIMO_ITEM, VL_DESCONTO_RATEADO, VL_ACRESCIMO_RATEADO  FROM DBO.TBL_PDV_ITENS WHERE (CD_PDV = " & St_Codigo_Pdv_Item & ") AND (CD_ITEM = " & Contador_Itens_2 & ")"
                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                                    SqlPesq = String.Empty

                                    st_Status.Text = "Aguarde... Gravando Itens do Cupom-Fiscal - " & Strings.Mid(Linha, 47, 6) & " - Item " & CDbl(Strings.Mid(Linha, 59, 3))
                                    Application.DoEvents()

                                    .AddNew()
                                    .Fields("CD_PDV").Value = St_Codigo_Pdv_Item
                                    .Fields("CD_ITEM").Value = Contador_Itens_2

                                    ' Same lookup as in the validation scan: numeric codes match
                                    ' barcode or key, others only the barcode.
                                    If IsNumeric(Strings.Trim(Strings.Mid(Linha, 62, 14))) Then
                                        Dv_Materiais.RowFilter = $" CD_CODBARRA = '{Strings.Trim(Strings.Mid(Linha, 62, 14))}' OR CD_MATERIAL = {Strings.Trim(Strings.Mid(Linha, 62, 14))}"
                                    Else
                                        Dv_Materiais.RowFilter = $" CD_CODBARRA = '{Strings.Trim(Strings.Mid(Linha, 62, 14)).Replace("'", "''")}'"
                                    End If

                                    If Dv_Materiais.Count > 0 Then
                                        .Fields("CD_MATERIAL").Value = Dv_Materiais(0).Row.Item("CD_MATERIAL").ToString()
                                    Else
                                        ' A missing material stops the whole import through the
                                        ' Catch; the validation scan normally creates it
                                        ' beforehand.
                                        Throw New Exception($"Material não encontrado: {Strings.Trim(Strings.Mid(Linha, 62, 14))}")
                                    End If

                                    ' The description is the 100 characters at 76, passed through
                                    ' Funcoes.Tira_CaracteresEspeciais and trimmed.
                                    Dim cdXprodSemCodigoUn As String = Funcoes.Tira_CaracteresEspeciais(Strings.Mid(Linha, 76, 100))
                                    .Fields("DS_MATERIAL").Value = Strings.Trim(cdXprodSemCodigoUn)

                                    ' A blank unit text is written as UN.
                                    If Not Strings.Trim(Strings.Mid(Linha, 183, 3)) = "" Then
                                        .Fields("DS_UNIDADE").Value = Strings.Mid(Linha, 183, 3)
                                    Else
                                        .Fields("DS_UNIDADE").Value = "UN"
                                    End If

                                    ' The digit at 266 is the number of quantity decimals, so the
                                    ' 7-digit field at 176 splits into 7 minus d integer digits
                                    ' and d decimals. Example: 0001500 with d = 3 becomes
                                    ' 0001.500.
                                    Qtd_Itens_Arquivo_MFD = 7 - Strings.Mid(Linha, 266, 1)
                                    .Fields("NR_QUANTIDADE").Value = CStr(Strings.Mid(Linha, 176, Qtd_Itens_Arquivo_MFD) & "." & Strings.Right(Strings.Mid(Linha, 176, 7), 7 - Qtd_Itens_Arquivo_MFD))

                                    Qtd_Itens_Arquivo_MFD = 8 - Strings.Mid(Linha, 267, 1)
                                    ' The unit value uses the digit at 267 on the 8-digit field at
                                    ' 186. Example: 00001990 with 2 decimals becomes 000019.90.
                                    .Fields("VL_UNITARIO").Value = CStr(Strings.Mid(Linha, 186, Qtd_Itens_Arquivo_MFD) & "." & Strings.Right(Strings.Mid(Linha, 186, 8), 8 - Qtd_Itens_Arquivo_MFD))
                                    .Fields("VL_TOTAL").Value = Strings.Mid(Linha, 210, 12) & "." & Strings.Mid(Linha, 222, 2)

                                    ' S at 231 marks the item cancelled, and its total joins the
                                    ' cancelled sum.
                                    If Strings.Mid(Linha, 231, 1) = "S" Then
                                        .Fields("X_CANCELADO").Value = 1
                                        'CANCELADO
                                        Valor_Total_Cancelado = CDbl(Valor_Total_Cancelado) + (CDbl((Strings.Mid(Linha, 210, 12) & "," & Strings.Mid(Linha, 222, 2))))
                                    Else
                                        .Fields("X_CANCELADO").Value = 0
                                    End If

                                    ' In E15 the coupon number is at 47 and the counter at 53.
                                    .Fields("NR_CONTADOR_CUPOM_FISCAL").Value = Strings.Mid(Linha, 53, 6)
                                    .Fields("NR_CUPOM_FISCAL").Value = Strings.Mid(Linha, 47, 6)

                                    ' Gross total with a comma, parsed by CDbl for the ICMS
                                    ' calculation.
                                    St_Valor_Bruto_Calculado_Item = Strings.Mid(Linha, 210, 12) & "," & Strings.Mid(Linha, 222, 2)

                                    st_sittributaria = Strings.Mid(Linha, 224, 7)

                                    ' Taxed item: ICMS is total times rate divided by 100, with
                                    ' the rate from characters 4 to 7 of the totalizer. Example:
                                    ' total 10,00 at rate 18,00 gives 1,8.
                                    If Strings.Mid(st_sittributaria, 3, 1) = "T" Then
                                        .Fields("NR_SITTRIBUTARIA_ECF").Value = "T"

                                        St_Valor_Total_ICMS_Calculado_Aliq = Strings.Mid(st_sittributaria, 4, 2) & "," & Strings.Mid(st_sittributaria, 6, 2)
                                        If CDbl(St_Valor_Total_ICMS_Calculado_Aliq) > 0 Then
                                            St_Valor_Total_ICMS_Calculado_Item = CDbl(St_Valor_Bruto_Calculado_Item) * CDbl(St_Valor_Total_ICMS_Calculado_Aliq) / 100
                                        Else
                                            St_Valor_Total_ICMS_Calculado_Item = "0"
                                        End If

                                        ' Cancelled items keep their base but get rate and ICMS 0.
                                        If Strings.Mid(Linha, 231, 1) = "S" Then
                                            St_Valor_Total_ICMS_Calculado_Aliq = 0
                                        End If

                                        If Strings.Mid(Linha, 231, 1) = "S" Then
                                            St_Valor_Total_ICMS_Calculado_Item = 0
                                        End If

                                        ' Commas become points for the fields.
                                        St_Valor_Bruto_Calculado_Item = Replace(St_Valor_Bruto_Calculado_Item, ",", ".")
                                        St_Valor_Total_ICMS_Calculado_Aliq = Replace(St_Valor_Total_ICMS_Calculado_Aliq, ",", ".")

                                        ' Option 1 keeps 3 decimals, any other 2. FormatNumber
                                        ' groups thousands by culture, so "." characters are
                                        ' dropped and "," becomes the point. Example with "."
                                        ' grouping: 1234,5 gives 1.234,50, then 1234.50.
                                        If cmb_Decimais_ICMS.SelectedIndex = 1 Then
                                            St_Valor_Total_ICMS_Calculado_Item = Replace(Replace(FormatNumber(CDbl(St_Valor_Total_ICMS_Calculado_Item), 3), ".", ""), ",", ".")
                                        Else
                                            St_Valor_Total_ICMS_Calculado_Item = Replace(Replace(FormatNumber(CDbl(St_Valor_Total_ICMS_Calculado_Item), 2), ".", ""), ",", ".")
                                        End If

                                        .Fields("Al_ICMS").Value = St_Valor_Total_ICMS_Calculado_Aliq
                                        .Fields("VL_BASE_ICMS").Value = St_Valor_Bruto_Calculado_Item
                                        .Fields("VL_ICMS").Value = St_Valor_Total_ICMS_Calculado_Item
                                        ' Taxed items get the fixed CFOP 5.102 and code 000, with
                                        ' the nature from txt_Natureza and lbl_Natureza.
                                        .Fields("DS_CFOP").Value = "5.102"
                                        .Fields("DS_SITTRIBUTARIA").Value = "000"

                                        .Fields("CD_CME").Value = txt_Natureza.Text
                                        .Fields("DS_NATUREZA").Value = lbl_Natureza.Text
                                        .Fields("DS_CME").Value = lbl_Natureza.Text
                                        St_Codigo_Natureza = txt_Natureza.Text

                                    End If

                                    ' Codes starting with F, or blank, become substitution items
                                    ' with CFOP 5.405, code 060 and the ST nature fields; this
                                    ' test comes after the T test, so it overrides it.
                                    If Strings.Mid(st_sittributaria, 1, 1) = "F" Or (Strings.Trim(Strings.Mid(st_sittributaria, 1, 1)) = "") Then
                                        .Fields("NR_SITTRIBUTARIA_ECF").Value = "F"
                                        .Fields("DS_CFOP").Value = "5.405"
                                        .Fields("DS_SITTRIBUTARIA").Value = "060"
                                        .Fields("CD_CME").Value = txt_Natureza_ST.Text
                                        .Fields("DS_NATUREZA").Value = lbl_Natureza_ST.Text
                                        .Fields("DS_CME").Value = lbl_Natureza_ST.Text
                                        St_Codigo_Natureza_ST = txt_Natureza_ST.Text
                                    End If

                                    If Strings.Mid(st_sittributaria, 1, 1) = "I" Then
                                        .Fields("NR_SITTRIBUTARIA_ECF").Value = "I"
                                        .Fields("CD_CME").Value = txt_Natureza.Text
                                        .Fields("DS_NATUREZA").Value = lbl_Natureza.Text
                                        .Fields("DS_CME").Value = lbl_Natureza.Text
                                        St_Codigo_Natureza = txt_Natureza.Text
                                        .Fields("DS_CFOP").Value = "5.102"
                                        .Fields("DS_SITTRIBUTARIA").Value = "000"
                                    End If

                                    If Strings.Mid(st_sittributaria, 1, 1) = "N" Then
                                        .Fields("NR_SITTRIBUTARIA_ECF").Value = "N"
                                        .Fields("CD_CME").Value = txt_Natureza.Text
                                        .Fields("DS_NATUREZA").Value = lbl_Natureza.Text
                                        .Fields("DS_CME").Value = lbl_Natureza.Text
                                        St_Codigo_Natureza = txt_Natureza.Text
                                        .Fields("DS_CFOP").Value = "5.102"
                                        .Fields("DS_SITTRIBUTARIA").Value = "000"
                                    End If

                                    .Fields("NR_SERIE").Value = Cd_Identificador_Linha_E01
                                    ' Item discount at 194 and surcharge at 202, each 6 plus 2
                                    ' digits.
                                    .Fields("VL_DESCONTO_ITEM").Value =
                                        Strings.Mid(Linha, 194, 6) & "." & Strings.Mid(Linha, 200, 2)
                                    .Fields("VL_ACRESCIMO_ITEM").Value =
                                        Strings.Mid(Linha, 202, 6) & "." & Strings.Mid(Linha, 208, 2)

                                    Contador_Linhas_Itens = Contador_Linhas_Itens + 1

                                    ' Running total of inserted item amounts, shown in the summary
                                    ' as the saved gross total.
                                    St_Valor_Bruto_Calculado_Item_Anterior = CDbl((Strings.Mid(Linha, 210, 12) & "," & Strings.Mid(Linha, 222, 2))) + CDbl(St_Valor_Bruto_Calculado_Item_Anterior)

                                    .Update()

                                End If

                                If .State = 1 Then .Close()
                            End If

                        End With
                    ' E18 lines hold one total per payment form of the Z; with option 1 of
                    ' cmb_Financeiro_E18 each eligible total becomes one receivable.
                    Case "E18"
                        St_Ds_Forma_Pagamento = Strings.Trim(Strings.Mid(Linha, 53, 15))

                        ' TROCO and the four card forms are skipped; every other form, with option
                        ' 1, becomes a title.
                        If cmb_Financeiro_E18.SelectedIndex = 1 And Not ((Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "TROCO") Or (Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "TEF CREDITO" Or Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "TEF DEBITO" Or Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "CARTAO BANCARIO" Or Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "CARTAO CREDITO")) Then

                            If Strings.Trim(St_Ds_Forma_Pagamento.ToUpper) = "DINHEIRO" Then
                                If cmb_Considera_Troco.SelectedIndex = 1 Then
                                    ' For DINHEIRO with change considered, the file-wide change
                                    ' from the coupons is taken off, so the coupons must come
                                    ' before this line. Example: cash total 500,00 and change
                                    ' 15,50 give 484,5.
                                    St_Valor_Redz = CDbl(Strings.Trim(Strings.Mid(Linha, 68, 11)) & "," & Strings.Trim(Strings.Mid(Linha, 79, 2))) - CDbl(St_Valor_Troco_Anterior)
                                Else
                                    St_Valor_Redz = CDbl(Strings.Trim(Strings.Mid(Linha, 68, 11)) & "," & Strings.Trim(Strings.Mid(Linha, 79, 2)))
                                End If
                            Else
                                St_Valor_Redz = CDbl(Strings.Trim(Strings.Mid(Linha, 68, 11)) & "," & Strings.Trim(Strings.Mid(Linha, 79, 2)))
                            End If

                            ' Zero or negative amounts create no title.
                            If CDbl(St_Valor_Redz) > 0 Then
                                With Rst_Grava_PDV_Financeiro
                                    If .State = 1 Then .Close()

                                    ' CD_LANCAMENTO 0 is expected to match no title, so the
                                    ' recordset opens empty for AddNew.
                                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_LANCAMENTO = 0)"
                                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                    st_Status.Text = "Aguarde... Gravando Contas à Receber da Redução - " & St_Ds_Forma_Pagamento
                                    Application.DoEvents()

                                    St_Codigo_Forma_Pagamento = Busca_Campo_Tabela(Me.Name, "CD_FORMA_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "UPPER(DS_FORMA_PAGAMENTO) = '" & St_Ds_Forma_Pagamento.ToUpper().Replace("'", "''") & "'", "")

                                    If .RecordCount <= 0 Then
                                        .AddNew()
                                        .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                                        .Fields("CD_FILIAL").Value = St_Codigo_Filial
                                        ' Titles from E18 belong to the customer in txt_Entidade
                                        ' and are dated on the movement date of the latest E12.
                                        .Fields("CD_CLIENTE").Value = txt_Entidade.Text
                                        .Fields("CD_CARTEIRA").Value = 1
                                        .Fields("CD_FORMA_PAGAMENTO").Value = St_Codigo_Forma_Pagamento
                                        .Fields("CD_USUARIO").Value = Codigo_Usuario
                                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                        .Fields("DT_EMISSAO").Value = St_Movimento_Data
                                        .Fields("DT_CADASTRO").Value = Data_Saida
                                        .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                        .Fields("DS_REFERENTE").Value = Trim(St_Ds_Forma_Pagamento)
                                        .Fields("NR_PARCELAS").Value = 1
                                        .Fields("CD_CONTA_CREDITO").Value = St_Codigo_Conta_Contabil
                                        .Fields("DS_OBS").Value = "Importação Dados via Ato/Cotepe 17/04 - Somente E18"
                                        .Fields("VL_TITULO").Value = Replace(St_Valor_Redz, ",", ".")
                                        .Fields("DT_LANCAMENTO").Value = St_Movimento_Data
                                        ' The current Z key serves as document number.
                                        .Fields("NR_DOCUMENTO").Value = Cd_Ultima_Reducao_Z
                                        .Fields("X_GEROU_PARCELAS").Value = 0
                                        .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = 0
                                        .Fields("VL_COTACAO").Value = 0
                                        .Fields("VL_TITULO_MOEDA").Value = 0
                                        .Fields("X_BOLETO_AGRUPADO").Value = 0
                                        .Update()

                                        'Numero do CODLAN gravado
                                        Cd_Lancamento = .Fields("CD_LANCAMENTO").Value

                                        'GRAVA AS PARCELAS DE CONTAS A RECEBER
                                        st_Status.Text = "Aguarde... Pesquisando Parcelas do Contas à Receber do Cupom-Fiscal - " & Strings.Mid(Linha, 53, 6)
                                        Application.DoEvents()
                                        With Rst_Grava_PDV_Titulos_AReceber_Parcelas
                                            If .State = 1 Then .Close()
                                            ' Parcel 1 of the new title, with the same amount and
                                            ' due on the movement date.
                                            SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO = '" & Cd_Lancamento & "') AND (NR_PARCELA=1)"
                                            .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                                            st_Status.Text = "Aguarde... Gravando Parcelas do Contas à Receber da Redução"
                                            Application.DoEvents()

                                            If .RecordCount <= 0 Then
                                                .AddNew()
                                                .Fields("CD_LANCAMENTO").Value = Cd_Lancamento
                                                .Fields("NR_PARCELA").Value = 1
                                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                                                .Fields("DT_VENCIMENTO").Value = St_Movimento_Data

                                                .Fields("VL_PARCELA").Value = Replace(St_Valor_Redz, ",", ".")

                                                .Fields("VL_SALDO").Value = 0
                                                .Fields("NR_ATRASO").Value = 0
                                                .Fields("DT_CADASTRO").Value = Data_Saida
                                                .Fields("DT_ATUALIZACAO").Value = Data_Saida
                                                .Fields("VL_PARCELA_MOEDA").Value = 0
                                                .Update()
                                            End If
                                            If .State = 1 Then .Close()
                                        End With
                                    End If
                                    If .State = 1 Then .Close()
                                End With
                            End If
                        End If

                End Select

            Next

            ' Post-pass for coupons with a discount or surcharge: SP_RATEIO_DESCONTOS_PVD runs on
            ' each one, and then its taxed items get a new ICMS base.
            If Arrpdv.Count > 0 Then
                For l As Int32 = 0 To Arrpdv.Count - 1 Step 1
                    With Rst_Grava_PDV_Itens
                        If .State = 1 Then .Close()

                        SqlPesq = "SELECT CD_PDV, VL_TOTAL, Al_ICMS, VL_ICMS, VL_BASE_ICMS, VL_DESCONTO_ITEM, VL_ACRESCIMO_ITEM, VL_DESCONTO_RATEADO, VL_ACRESCIMO_RATEADO, NR_SITTRIBUTARIA_ECF FROM DBO.TBL_PDV_ITENS WHERE (CD_PDV = " & Arrpdv(l) & ")"
                        .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        SqlPesq = String.Empty

                        If .RecordCount > 0 Then

                            ' Requery reloads the rows after the procedure, so the loop reads any
                            ' rateio values it changed.
                            CnBanco.Execute("SP_RATEIO_DESCONTOS_PVD " & Arrpdv(l))
                            .Requery()
                            While Not .EOF
                                If .Fields("NR_SITTRIBUTARIA_ECF").Value = "T" Then
                                    ' Base equals total minus spread discount minus item discount
                                    ' plus spread surcharge plus item surcharge, and ICMS is base
                                    ' times rate divided by 100. Example: total 100, spread
                                    ' discount 5, rate 18 give base 95 and ICMS 17.1.
                                    St_Valor_Bruto_Calculado_Item = CDbl(.Fields("VL_TOTAL").Value) - CDbl(.Fields("VL_DESCONTO_RATEADO").Value) - CDbl(.Fields("VL_DESCONTO_ITEM").Value) + CDbl(.Fields("VL_ACRESCIMO_RATEADO").Value) + CDbl(.Fields("VL_ACRESCIMO_ITEM").Value)

                                    St_Valor_Total_ICMS_Calculado_Aliq = CDbl(.Fields("AL_ICMS").Value)
                                    If CDbl(St_Valor_Total_ICMS_Calculado_Aliq) > 0 Then
                                        St_Valor_Total_ICMS_Calculado_Item = CDbl(St_Valor_Bruto_Calculado_Item) * CDbl(St_Valor_Total_ICMS_Calculado_Aliq) / 100
                                    Else
                                        St_Valor_Total_ICMS_Calculado_Item = "0"
                                    End If

                                    .Fields("VL_BASE_ICMS").Value = CDbl(St_Valor_Bruto_Calculado_Item)
                                    .Fields("VL_ICMS").Value = CDbl(St_Valor_Total_ICMS_Calculado_Item)
                                    .Update()
                                End If
                                .MoveNext()
                            End While
                        End If

                    End With
                Next
            End If

            'GRAVAR DADOS PARA A TRANSFERENCIA AUTOMATICA
            If CDbl(St_Valor_Pagamento_Caixa) > 0 And cmb_GeraTransferencia_Caixa.SelectedIndex = 1 Then
                ' Runs only with option 1 and a positive cash total: one transfer moves the sum of
                ' the cash-diary entries from the printer's account to the branch cash account.
                st_Status.Text = "Aguarde... Gerando Transferência Automática Entre Contas "
                Application.DoEvents()
                With Rst_Grava_PDV_Transferencia_Conta_Corrente

                    If .State = 1 Then .Close()

                    ' CD_TRANSFERENCIA 0 is expected to match no row, so AddNew starts from an
                    ' empty recordset; no existence check is made, so each run adds a transfer.
                    SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE (CD_TRANSFERENCIA = 0)"
                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SqlPesq = String.Empty

                    .AddNew()
                    .Fields("CD_ORIGEM_DADOS").Value = 0
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    .Fields("CD_EMPRESA").Value = St_Codigo_Empresa
                    .Fields("CD_ENTIDADE").Value = txt_Entidade.Text
                    .Fields("CD_FILIAL").Value = St_Codigo_Filial
                    .Fields("CD_CONTA_CORRENTE_SAIDA").Value = St_Conta_Corrente
                    .Fields("CD_CONTA_CORRENTE_ENTRADA").Value = St_Conta_Corrente_Caixa
                    .Fields("CD_HISTORICO").Value = St_Historico_Caixa
                    .Fields("CD_OPERACAO").Value = 1
                    ' Dated on the movement date of the latest E12 line, with document number
                    ' 9999999 and no cheque.
                    .Fields("DT_TRANSFERENCIA").Value = St_Movimento_Data
                    .Fields("DS_REFERENTE").Value = "Trans. Automática Entre Caixas"
                    .Fields("NR_DOCUMENTO").Value = "9999999"
                    .Fields("NR_CHEQUE").Value = DBNull.Value
                    .Fields("DS_OBS").Value = "Transf. Aut. Entre Caixas - Importação Ato Cotepe 17/04"
                    ' The Double is turned into text by the current culture and any comma replaced
                    ' with a point.
                    .Fields("VL_TRANSFERENCIA").Value = Replace(CDbl(St_Valor_Pagamento_Caixa), ",", ".")
                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                    .Update()
                End With

            End If

            ' Recordsets are closed and set to Nothing, so the Finally loop finds nothing left to
            ' close on success.
            Libera_Memoria()
            Ds_Retorno_Pesq_PDV = Nothing

            If Rst_Pesquisa.State = 1 Then Rst_Pesquisa.Close()
            Rst_Pesquisa = Nothing

            If Rst_Pesquisa_2.State = 1 Then Rst_Pesquisa_2.Close()
            Rst_Pesquisa_2 = Nothing

            If Rst_Grava_PDV_Reducao_Z_ICMS.State = 1 Then Rst_Grava_PDV_Reducao_Z_ICMS.Close()
            Rst_Grava_PDV_Reducao_Z_ICMS = Nothing

            If Rst_Grava_PDV.State = 1 Then Rst_Grava_PDV.Close()
            Rst_Grava_PDV = Nothing

            If Rst_Grava_PDV_Itens.State = 1 Then Rst_Grava_PDV_Itens.Close()
            Rst_Grava_PDV_Itens = Nothing

            If Rst_Grava_PDV_Reducao_Z_ISSQN.State = 1 Then Rst_Grava_PDV_Reducao_Z_ISSQN.Close()
            Rst_Grava_PDV_Reducao_Z_ISSQN = Nothing

            If Rst_Grava_PDV_Financeiro.State = 1 Then Rst_Grava_PDV_Financeiro.Close()
            Rst_Grava_PDV_Financeiro = Nothing

            If Rst_Grava_PDV_Demais_Documentos.State = 1 Then Rst_Grava_PDV_Demais_Documentos.Close()
            Rst_Grava_PDV_Demais_Documentos = Nothing

            If Rst_Grava_PDV_Titulos_AReceber_Parcelas.State = 1 Then Rst_Grava_PDV_Titulos_AReceber_Parcelas.Close()
            Rst_Grava_PDV_Titulos_AReceber_Parcelas = Nothing

            If Rst_Grava_PDV_Formas_Pagamentos_Multiplas.State = 1 Then Rst_Grava_PDV_Formas_Pagamentos_Multiplas.Close()
            Rst_Grava_PDV_Formas_Pagamentos_Multiplas = Nothing

            If Rst_Grava_PDV_Transferencia_Conta_Corrente.State = 1 Then Rst_Grava_PDV_Transferencia_Conta_Corrente.Close()
            Rst_Grava_PDV_Transferencia_Conta_Corrente = Nothing

            ' Elapsed times used by the summary lines.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            t_fimTotal = Now
            t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)

            ' The file counts as imported at this point and is handed to Copia_Arquivo_Importado.
            Copia_Arquivo_Importado(CaminhoArquivo)

            ' Summary lines compare lines met with rows saved for coupons, items and gross totals.
            nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Nro de Cupons do Arquivo: " & Contador_Cupons & " Nro de Cupons Gravados: " & Contador_Cupons_Gravados)
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Nro de Itens dos Cupons do Arquivo: " & Contador_Itens & " Nro Linhas de Itens dos Cupons Gravados: " & Contador_Linhas_Itens)
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Total Bruto dos Itens dos Cupons do Arquivo: " & Cd_TotalItens_Bruto & " Valor Total Bruto dos Itens dos Cupons Gravados: " & St_Valor_Bruto_Calculado_Item_Anterior)
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Valor Total dos Itens Cancelados: " & Valor_Total_Cancelado)
            TreeView.SelectedNode = nTreeNode

            ' Warns when the item gross total of the file differs from the gross total of the last
            ' E12 line; equal values add no line.
            If Not CDbl(Cd_TotalItens_Bruto) = CDbl(St_Valor_Bruto_Calculado_Anterior) Then
                nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Atenção! O Valor Total Bruto da Redução: " & St_Valor_Bruto_Calculado_Anterior & " está diferente do Valor Total Bruto dos Itens: " & Cd_TotalItens_Bruto)
                TreeView.SelectedNode = nTreeNode
            End If

            nTreeNode = TreeView.Nodes.Add("Arquivo Importado: " & CaminhoArquivo & "  [ " & Trim(Nr_Arquivos_Corrente) & " - " & Trim(Nr_Arquivos) & " ] - Tempo de Importação do Arquivo: " & t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos" & " - [ Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
            TreeView.SelectedNode = nTreeNode

            nTreeNode = TreeView.Nodes.Add("")
            TreeView.SelectedNode = nTreeNode

            ' Fills the bar; St_Total_Linhas equals Maximum.
            ProgressBar.Value = St_Total_Linhas

            ' Re-enables the trigger when option 1 disabled it and clears the flag, so Finally
            ' does not run the command again.
            If cmb_DesabiltarTrigger_PDV.SelectedIndex = 1 Then
                CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
                Fl_Trigger_Desabilitada = False
            End If

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' Any exception marks the file invalid and lists its message, the method name and the
            ' elapsed time. This method begins no transaction, so rows already saved are not
            ' undone here.
            Copia_Arquivo_Invalido(CaminhoArquivo)
            t_fimTotal = Now
            t_diferencaTotal = t_fimTotal.Subtract(t_inicioTotal)
            nTreeNode = TreeView.Nodes.Add("")
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado: " & CaminhoArquivo & " - " & ex.Message)
            TreeView.SelectedNode = nTreeNode
            ' GetCurrentMethod gives the name of this method for the error line.
            nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado - Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("Arquivo Não Importado - [Tempo Total Decorrido: " & t_diferencaTotal.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaTotal.TotalSeconds.ToString("0.000000") & " segundos" & "]")
            TreeView.SelectedNode = nTreeNode
            nTreeNode = TreeView.Nodes.Add("")
            TreeView.SelectedNode = nTreeNode
        Finally
            ' Runs on every exit: closes the report writer, then each recordset still open.
            If ArquivoInconsistencias_ImportacaoMFD IsNot Nothing Then ArquivoInconsistencias_ImportacaoMFD.Close()
            For Each Rst As ADODB.Recordset In {Rst_Pesquisa, Rst_Pesquisa_2, Rst_Grava_PDV_Reducao_Z_ICMS, Rst_Grava_PDV, Rst_Grava_PDV_Itens, Rst_Grava_PDV_Reducao_Z_ISSQN, Rst_Grava_PDV_Financeiro, Rst_Grava_PDV_Demais_Documentos, Rst_Grava_PDV_Titulos_AReceber_Parcelas, Rst_Grava_PDV_Formas_Pagamentos_Multiplas, Rst_Grava_PDV_Transferencia_Conta_Corrente}
                If Rst IsNot Nothing AndAlso Rst.State = 1 Then
                    ' ADO raises an error when a recordset with a pending AddNew or edit is
                    ' closed, so the pending change is cancelled first.
                    If Rst.EditMode <> EditModeEnum.adEditNone Then Rst.CancelUpdate()
                    Rst.Close()
                End If
            Next
            ' Turns the trigger back on when an early exit or exception happened while it was
            ' disabled.
            If Fl_Trigger_Desabilitada Then
                CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGINSERIR")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns a number read from the file into plain invariant text for SQL. Spaces are trimmed, a
    ''' leading sign and one decimal point are allowed, and anything else, such as a comma, grouping
    ''' or letters, throws FormatException.
    ''' </summary>
    Private Shared Function Valor_Sql(ByVal Valor As String) As String
        ' Decimal keeps the written decimals and drops leading zeros. Example: 00000012345.67
        ' becomes 12345.67 and 000123 becomes 123.
        Return Decimal.Parse(Strings.Trim(Valor), System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
