' Prints an exchange ticket for a point-of-sale sale. The sale is found by the optional launch
' code or, failing that, by the sale number shown in frm_Principal.st_PDV, and is always limited
' to this terminal's serial number Nr_Fabricacao. Gera_Comprovante_Troca_Mercadoria reads the
' header from SEL_PDV and stops if the first row has status 4. It then asks the operator to
' confirm each header row, reads that row's items from SEL_PDV_ITENS and builds five text blocks
' plus a footer taken from the branch configuration. The blocks go in a fixed order to the
' management report of the printer model chosen by Codigo_Modelo_Impressora. For the Nfce, SatCfe
' and MfeCfe models they go instead to a report layout, through the shared Ds_Formula_Relatorio
' and frm_Chamou values.
Imports ADODB
Imports ADODB.Recordset
Imports prj_PDV.Pririro_ECF
Imports prj_PDV.Daruma_ECF_FrameWork
Imports prj_PDV.Elgin_ECF
Imports prj_PDV.Epson_ECF
Imports prj_PDV.Funcoes
Imports prj_PDV.ConexaoBd
Imports prj_PDV.ECF_ECF

Partial Module Procedures

    ''' <summary>
    ''' When Cod_Lancamento is numeric it selects the sale and takes precedence over
    ''' frm_Principal.st_PDV.Text. It is passed ByVal, so clearing it further down only changes the
    ''' decisions made later in this call, never the caller's variable.
    ''' </summary>
    Public Sub Gera_Comprovante_Troca_Mercadoria(Optional Cod_Lancamento As String = "", Optional Cod_Cupom As String = "")

        ' Both recordsets are declared outside the Try so the Catch block can still reach them and
        ' close whichever one is open when an exception occurs.
        Dim RdStgv As Recordset = Nothing, RdStLc_Itens As Recordset = Nothing

        Try

            Dim Ds_Ob As String = String.Empty
            ' The footer text for the ticket is the DS_OBS_TROCA_MERCADORIA column of the
            ' configuration row for the current branch (Codigo_Filial). It is read once, before
            ' any lookup, and reused for every confirmed header row.
            Ds_Ob = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Gera_Comprovante_Troca_Mercadoria", "DS_OBS_TROCA_MERCADORIA", "DBO.TBL_PDV_CONFIGURACOES", "CD_FILIAL = " & Codigo_Filial, "", "", False)

            Dim Cd_Pre_Venda As Long = 0, Cd_DAV As Long = 0, Cd_DAV_OS As Long = 0

            Dim Ds_Formapagto As String = String.Empty, Cl_Endereco As String = String.Empty, Ds_Empresa As String = String.Empty,
                Nr_CPFCNPJ As String = String.Empty, Ds_Material As String = String.Empty, Cd_Material As String = String.Empty, NR_Cep As String = String.Empty,
                NR_Cupom_Fiscal As String = String.Empty, Cd_Cliente As String = String.Empty, Ds_Cliente As String = String.Empty, Cod_Vendedor As String = String.Empty,
                Ds_Vendedor As String = String.Empty, Ds_Forma_Pagamento As String = String.Empty, Dt_Lancamento As String = String.Empty

            Dim Nr_Cupom As String = 0, Hr_Cupom As String = Busca_DataHora_Servidor(4)

            Dim Ds_Item_Cancelado As String = String.Empty, DsProdutos_1 As String = String.Empty,
                DsProdutos_2 As String = String.Empty, DsProdutos_3 As String = String.Empty,
                DsProdutos_4 As String = String.Empty, DsProdutos_5 As String = String.Empty,
                EndCli As String = String.Empty, ConsideracoesFianis As String = String.Empty,
                Ds_Cidade_Cliente As String = String.Empty, Ds_UF_Cliente As String = String.Empty,
                Ds_Numero_Documento As String = String.Empty

            ' This status text stays on screen during the lookup and the printing. It is reset to
            ' "Pronto." only on the normal end path or on the cancelled-sale exit.
            frm_Principal.st_Status.Text = "AGUARDE... PESQUISANDO DADOS DO LANÇAMENTO [CUPOM FISCAL]."
            ' Both recordsets use a client-side cursor on the shared connection. In ADO this makes
            ' RecordCount return the real row count instead of -1, and the RecordCount > 0 tests
            ' below depend on that.
            RdStgv = New Recordset : RdStLc_Itens = New Recordset
            RdStgv.ActiveConnection = CnBanco : RdStgv.CursorLocation = CursorLocationEnum.adUseClient
            RdStLc_Itens.ActiveConnection = CnBanco : RdStLc_Itens.CursorLocation = CursorLocationEnum.adUseClient

            Dim Sq As String = String.Empty

            Dim exibir As String = String.Empty

            ' The WHERE key depends on the printer model. For example, with Cod_Lancamento "1520"
            ' and ModeloImpressora.Epson, exibir becomes "NR_CONTADOR_CUPOM_FISCAL = 1520", so the
            ' code is read as a fiscal receipt counter. Under Nfce, SatCfe or MfeCfe it becomes
            ' "CD_PDV = 1520", so the same code is read as the sale key.
            If IsNumeric(Cod_Lancamento) Then

                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento
                    Case ModeloImpressora.Schalter
                    Case ModeloImpressora.Daruma
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento
                    Case ModeloImpressora.Urano
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento
                    Case ModeloImpressora.Epson
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento

                    Case ModeloImpressora.ElginX5
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento

                    Case ModeloImpressora.Sweda
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento

                    Case ModeloImpressora.ElginFitPadraoFiscnet
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento

                    Case ModeloImpressora.Nfce
                        exibir = "CD_PDV" & " = " & Cod_Lancamento

                    Case ModeloImpressora.PririroUsb
                        exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & Cod_Lancamento

                    Case ModeloImpressora.SatCfe
                        exibir = "CD_PDV" & " = " & Cod_Lancamento

                    Case ModeloImpressora.MfeCfe
                        exibir = "CD_PDV" & " = " & Cod_Lancamento
                End Select

            End If

            With RdStgv

                If IsNumeric(Cod_Lancamento) Then
                    ' Header query for a given launch code. exibir supplies the model-specific
                    ' key, and the serial-number literal has its single quotes doubled so a quote
                    ' inside Nr_Fabricacao cannot end the string early.
                    Sq = "SELECT CD_PDV, CD_DAV, CD_PRE_VENDA, CD_DAV_OS, CD_FORMA_PAGAMENTO, DS_EMPRESA, DS_FILIAL, NR_CEP, CD_STATUS, NR_CONTADOR_CUPOM_FISCAL, " &
                          "NR_CPFCNPJ_ENTIDADE, CD_CLIENTE, DS_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, CD_VENDEDOR, DS_VENDEDOR, VL_TOTAL_CUPOM, " &
                          "DS_CIDADE_CLIENTE, DS_UF_CLIENTE, DS_FORMA_PAGAMENTO, DT_LANCAMENTO, NR_CUPOM_FISCAL FROM DBO.SEL_PDV WHERE " & exibir & " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'"
                ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                    ' Fallback when no numeric launch code was passed: the sale number currently
                    ' shown in the main form's PDV status field is used directly as CD_PDV,
                    ' together with the same serial filter.
                    Sq = "SELECT CD_PDV, CD_DAV, CD_PRE_VENDA, CD_DAV_OS, CD_FORMA_PAGAMENTO, DS_EMPRESA, DS_FILIAL, NR_CEP, CD_STATUS, NR_CONTADOR_CUPOM_FISCAL, " &
                          "NR_CPFCNPJ_ENTIDADE, CD_CLIENTE, DS_ENTIDADE, DS_ENDERECO_ENTIDADE_PDV, CD_VENDEDOR, DS_VENDEDOR, VL_TOTAL_CUPOM, " &
                          "DS_CIDADE_CLIENTE, DS_UF_CLIENTE, DS_FORMA_PAGAMENTO, DT_LANCAMENTO, NR_CUPOM_FISCAL FROM DBO.SEL_PDV WHERE CD_PDV = " & frm_Principal.st_PDV.Text & " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'"
                End If

                ' Sq stays empty only when neither Cod_Lancamento nor st_PDV.Text is numeric. In
                ' that case no query runs and the Else branch at the end decides whether to warn
                ' the operator.
                If Trim$(Sq) <> "" Then
                    ' After the header rows are open, Sq is cleared so it can be rebuilt for the
                    ' items query, and EndCli is cleared once before the row loop.
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RdStgv, Sq)
                    Sq = "" : EndCli = ""
                    If .RecordCount > 0 Then
                        ' The cancelled-status check looks only at the row the cursor is on, which
                        ' is the first header row. On status 4 the method closes RdStgv and
                        ' returns at once, so the final cleanup and the Grava_Demais_Documentos
                        ' call are not run.
                        If Not IsDBNull(.Fields("CD_STATUS").Value) Then
                            If .Fields("CD_STATUS").Value = 4 Then
                                MsgBox("O CUPOM FISCAL NÚMERO: " & .Fields("NR_CONTADOR_CUPOM_FISCAL").Value & vbCrLf & vbCrLf & " NÃO PODE SER IMPRESSO POIS ESTA CANCELADO NO SISTEMA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                frm_Principal.st_Status.Text = "Pronto."
                                frm_Principal.lbl_Produto.Text = "Pronto."
                                .Close()
                                Exit Sub
                            End If
                        End If

                        ' Each header row gets its own confirmation prompt and, if confirmed, its
                        ' own items query and printed ticket. Usually the key plus the serial
                        ' filter yields one row.
                        While Not .EOF

                            ' The dialog offers Yes, No and Cancel, but only Yes prints. No and
                            ' Cancel both fall through to MoveNext and go on to the next header
                            ' row; Cancel does not end the loop.
                            If MsgBox("CONFIRMA IMPRESSÃO DO COMPROVANTE DE TROCA DE MERCADORIA?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, My.Application.Info.Title) = MsgBoxResult.Yes Then

                                ' NR_Cupom_Fiscal is assigned again a few lines below from
                                ' NR_CUPOM_FISCAL. The later value is the one printed, so the
                                ' counter read here never reaches the ticket.
                                NR_Cupom_Fiscal = .Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                ' A null CPF/CNPJ and a blank or whitespace-only one are treated
                                ' alike: both print "Não Informado".
                                If Not IsDBNull(.Fields("NR_CPFCNPJ_ENTIDADE").Value) Then
                                    If Trim(.Fields("NR_CPFCNPJ_ENTIDADE").Value) <> "" Then
                                        Nr_CPFCNPJ = .Fields("NR_CPFCNPJ_ENTIDADE").Value
                                    Else
                                        Nr_CPFCNPJ = "Não Informado"
                                    End If
                                Else
                                    Nr_CPFCNPJ = "Não Informado"
                                End If

                                ' Unlike CPF/CNPJ and the address, these columns are copied
                                ' without a DBNull check. A null in any of them fails the
                                ' conversion to String, and control passes to the Catch, so
                                ' nothing is printed for that sale.
                                Ds_Formapagto = .Fields("CD_FORMA_PAGAMENTO").Value
                                Cd_Cliente = .Fields("CD_CLIENTE").Value
                                Ds_Cliente = .Fields("DS_ENTIDADE").Value
                                If Not IsDBNull(.Fields("DS_ENDERECO_ENTIDADE_PDV").Value) Then
                                    EndCli = .Fields("DS_ENDERECO_ENTIDADE_PDV").Value
                                End If
                                Cod_Vendedor = .Fields("CD_VENDEDOR").Value
                                Ds_Vendedor = .Fields("DS_VENDEDOR").Value
                                Nr_Cupom = .Fields("VL_TOTAL_CUPOM").Value
                                Ds_Cidade_Cliente = .Fields("DS_CIDADE_CLIENTE").Value
                                Ds_UF_Cliente = .Fields("DS_UF_CLIENTE").Value
                                Ds_Forma_Pagamento = .Fields("DS_FORMA_PAGAMENTO").Value
                                Dt_Lancamento = .Fields("DT_LANCAMENTO").Value
                                NR_Cep = .Fields("NR_CEP").Value
                                NR_Cupom_Fiscal = .Fields("NR_CUPOM_FISCAL").Value

                                Cd_Pre_Venda = 0 : Cd_DAV = 0 : Cd_DAV_OS = 0 : Ds_Numero_Documento = ""
                                If IsNumeric(RdStgv.Fields("CD_PRE_VENDA").Value) Then Cd_Pre_Venda = RdStgv.Fields("CD_PRE_VENDA").Value
                                If IsNumeric(RdStgv.Fields("CD_DAV").Value) Then Cd_DAV = RdStgv.Fields("CD_DAV").Value
                                If IsNumeric(RdStgv.Fields("CD_DAV_OS").Value) Then Cd_DAV_OS = RdStgv.Fields("CD_DAV_OS").Value

                                If Cd_Pre_Venda > 0 Then Ds_Numero_Documento = "NUMERO PRE-VENDA.: " & Format(CDbl(.Fields("CD_PRE_VENDA").Value), "000000000")
                                If Cd_DAV > 0 Then Ds_Numero_Documento = "NUMERO DAV.....: " & Format(CDbl(.Fields("CD_DAV").Value), "000000000")
                                If Cd_DAV_OS > 0 Then Ds_Numero_Documento = "NUMERO DAV-OS..: " & Format(CDbl(.Fields("CD_DAV_OS").Value), "000000000")
                                If Cd_Pre_Venda = 0 And Cd_DAV = 0 And Cd_DAV_OS = 0 Then
                                    If IsNumeric(Cod_Lancamento) Then
                                        Ds_Numero_Documento = "NUMERO LANCAMENTO..: " & Format(CDbl(Cod_Lancamento), "000000000")
                                    Else
                                        Ds_Numero_Documento = "NUMERO PDV.....: " & Format(CDbl(frm_Principal.st_PDV.Text), "000000000")
                                    End If
                                End If

                                ' The items recordset is reused for every confirmed header row.
                                ' State 1 means open, so a recordset left open by the previous row
                                ' is closed before it is reopened with the new query.
                                With RdStLc_Itens
                                    If .State = 1 Then .Close()
                                    ' The items key is rebuilt from the header row that was
                                    ' actually found, not from Cod_Lancamento. It therefore uses
                                    ' that row's NR_CONTADOR_CUPOM_FISCAL or CD_PDV, following the
                                    ' same model mapping as the header lookup.
                                    If IsNumeric(Cod_Lancamento) Then
                                        exibir = String.Empty

                                        Select Case Codigo_Modelo_Impressora
                                            Case ModeloImpressora.Pririro
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value
                                            Case ModeloImpressora.Schalter
                                            Case ModeloImpressora.Daruma
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value
                                            Case ModeloImpressora.Urano
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value
                                            Case ModeloImpressora.Epson
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                            Case ModeloImpressora.ElginX5
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                            Case ModeloImpressora.Sweda
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                            Case ModeloImpressora.ElginFitPadraoFiscnet
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                            Case ModeloImpressora.Nfce
                                                exibir = "CD_PDV" & " = " & RdStgv.Fields("CD_PDV").Value

                                            Case ModeloImpressora.PririroUsb
                                                exibir = "NR_CONTADOR_CUPOM_FISCAL" & " = " & RdStgv.Fields("NR_CONTADOR_CUPOM_FISCAL").Value

                                            Case ModeloImpressora.SatCfe
                                                exibir = "CD_PDV" & " = " & RdStgv.Fields("CD_PDV").Value

                                            Case ModeloImpressora.MfeCfe
                                                exibir = "CD_PDV" & " = " & RdStgv.Fields("CD_PDV").Value
                                        End Select

                                        ' Items are selected with the same model-specific key and
                                        ' serial filter as the header, so the item lines match the
                                        ' confirmed sale.
                                        Sq = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO FROM DBO.SEL_PDV_ITENS " &
                                             "WHERE " & exibir & " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'"
                                    ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                                        ' Without a launch code the items are taken by the PDV
                                        ' number in the status field, the same way the header was
                                        ' found.
                                        Sq = "SELECT CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, DS_UNIDADE, VL_UNITARIO, VL_TOTAL_CUPOM, X_CANCELADO FROM DBO.SEL_PDV_ITENS " &
                                             "WHERE CD_PDV = " & frm_Principal.st_PDV.Text & " AND NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'"
                                    End If

                                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RdStLc_Itens, Sq)
                                    Sq = ""
                                    ' If the sale has no item rows, the text blocks are not built
                                    ' and no printer call is made for this header row. The loop
                                    ' then simply moves on.
                                    If .RecordCount > 0 Then

                                        ' All text blocks are emptied here, for each header row,
                                        ' because the lines below only append. Without this reset
                                        ' a second confirmed row would print the first row's
                                        ' content again.
                                        DsProdutos_1 = "" : DsProdutos_2 = "" : DsProdutos_3 = "" : DsProdutos_4 = "" : DsProdutos_5 = "" : ConsideracoesFianis = ""
                                        ' DsProdutos_1 is the framed title. Each block ends its
                                        ' lines with vbCrLf, so every block can be sent to the
                                        ' printer as one multi-line text call.
                                        DsProdutos_1 = DsProdutos_1 & "+----------------------------------------------+" & vbCrLf
                                        DsProdutos_1 = DsProdutos_1 & "|       Ticket Para Troca de Mercadoria        |" & vbCrLf
                                        DsProdutos_1 = DsProdutos_1 & "+----------------------------------------------+" & vbCrLf

                                        ' NR_Cupom_Fiscal is padded to at least three digits: 45
                                        ' prints as "045", while 1234 stays "1234". The value must
                                        ' be numeric, otherwise CDbl throws and the Catch handles
                                        ' it.
                                        DsProdutos_2 = DsProdutos_2 & "Cupom Fiscal: " & Format(CDbl(NR_Cupom_Fiscal), "000") & vbCrLf
                                        ' The code is padded to nine digits and the name is cut to
                                        ' 19 characters and left-aligned to exactly 19. For
                                        ' example, seller 12 named "BALCAO CENTRAL LOJA 01" prints
                                        ' as "Vendedor: 000000012/BALCAO CENTRAL LOJA" with no
                                        ' trailing shift.
                                        DsProdutos_2 = DsProdutos_2 & "Vendedor: " & Format(CDbl(Cod_Vendedor), "000000000") & "/" & String.Format("{0,-19}", Mid(Ds_Vendedor, 1, 19)) & vbCrLf
                                        DsProdutos_2 = DsProdutos_2 & "Cliente: " & Format(CDbl(Cd_Cliente), "000000000") & "/" & String.Format("{0,-19}", Mid(Ds_Cliente, 1, 19)) & vbCrLf
                                        ' The CPF/CNPJ, or the "Não Informado" fallback, is cut to
                                        ' 29 characters and padded right to a fixed width of 29.
                                        DsProdutos_2 = DsProdutos_2 & "CPF/CNPJ: " & String.Format("{0,-29}", Mid(Nr_CPFCNPJ, 1, 29)) & vbCrLf
                                        ' The payment line shows the CD_FORMA_PAGAMENTO code, a
                                        ' slash, and then the description cut or padded to 29
                                        ' characters.
                                        DsProdutos_2 = DsProdutos_2 & "Forma de Pagto: " & Ds_Formapagto & "/" & String.Format("{0,-29}", Mid(Ds_Forma_Pagamento, 1, 29)) & vbCrLf
                                        ' DT_LANCAMENTO was copied as a string, so CDate parses it
                                        ' back under the current culture before reformatting it as
                                        ' dd/MM/yyyy. A value that does not parse as a date raises
                                        ' an error into the Catch.
                                        DsProdutos_2 = DsProdutos_2 & "Data: " & String.Format("{0,-29}", Mid(Format(CDate(Dt_Lancamento), "dd/MM/yyyy"), 1, 29)) & vbCrLf

                                        ' DsProdutos_3 frames the products section, adds one blank
                                        ' line and then the "PRODUTO / QTDE" column heading.
                                        DsProdutos_3 = DsProdutos_3 & "+----------------------------------------------+" & vbCrLf
                                        DsProdutos_3 = DsProdutos_3 & "|                   Produtos                   |" & vbCrLf
                                        DsProdutos_3 = DsProdutos_3 & "+----------------------------------------------+" & vbCrLf & vbCrLf
                                        DsProdutos_3 = DsProdutos_3 & "|PRODUTO / QTDE|" & vbCrLf

                                        ' Each item is appended as one segment ending in " ;". For
                                        ' example, code 34, "FEIJAO CARIOCA 1KG" and quantity 2
                                        ' give "00000034  FEIJAO CARIOCA 1KG   / 2.000 ;". The
                                        ' quantity has three decimals, and its separators follow
                                        ' the current culture.
                                        While Not .EOF
                                            DsProdutos_4 = DsProdutos_4 & Format(CDbl(RdStLc_Itens.Fields("CD_MATERIAL").Value), "00000000") & "  " & Mid$(RdStLc_Itens.Fields("DS_MATERIAL").Value, 1, 28)
                                            DsProdutos_4 = DsProdutos_4 & "   / " & Format(CDbl(RdStLc_Itens.Fields("NR_QUANTIDADE").Value), "#,###0.000") & " ;"
                                            ' A cancelled item adds its own " ;"-terminated
                                            ' segment. After splitting, the "Item Cancelado" note
                                            ' therefore prints on a separate line just below that
                                            ' item.
                                            If RdStLc_Itens.Fields("X_CANCELADO").Value = True Then
                                                DsProdutos_4 = DsProdutos_4 & "  " & "Item Cancelado" & "   ;"
                                            End If
                                            .MoveNext()
                                        End While

                                        DsProdutos_5 = DsProdutos_5 & "+----------------------------------------------+" & vbCrLf
                                        ConsideracoesFianis = ConsideracoesFianis & "|" & Ds_Ob & vbCrLf

                                        ' The footer is split on the literal text " & vbCrLf & "
                                        ' stored in the configuration value, not on real line
                                        ' breaks. A value without that sequence gives a
                                        ' one-element array, and each element is printed as its
                                        ' own line.
                                        Dim vetMsg_Confirmacao() As String = Split(Ds_Ob, " & vbCrLf & ")

                                        ' Every branch follows the same order: open a management
                                        ' report, print blocks 1 to 3, print each item segment,
                                        ' print block 5, print each footer piece, and close the
                                        ' report. Only the printer API calls and the return-code
                                        ' conventions differ.
                                        Select Case Codigo_Modelo_Impressora
                                            Case ModeloImpressora.Pririro 'PRIRIRO_MP20
                                                ' The Pririro library object is created once per
                                                ' printed ticket through its Construir factory. All
                                                ' calls below go through its OperacaoNaoFiscal
                                                ' member.
                                                Dim ECF As Pririro.Fiscal.ECF.ImpressoraFiscal
                                                ECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()

                                                With RdStLc_Itens
                                                    ' The build loop above left the items cursor at EOF.
                                                    ' This branch, like the others, rewinds it, although
                                                    ' the printing below uses only the strings already
                                                    ' built.
                                                    .MoveFirst()

                                                    ' A management report still open from an earlier run
                                                    ' is closed first, so AbrirGerencial starts a fresh
                                                    ' report.
                                                    If ECF.OperacaoNaoFiscal.Status.GerencialAberto Then
                                                        ECF.OperacaoNaoFiscal.Relatorio.Fechar()
                                                    End If

                                                    ECF.OperacaoNaoFiscal.AbrirGerencial()
                                                    ECF.OperacaoNaoFiscal.Relatorio.Imprimir(DsProdutos_1)
                                                    ECF.OperacaoNaoFiscal.Relatorio.Imprimir(DsProdutos_2)
                                                    ECF.OperacaoNaoFiscal.Relatorio.Imprimir(DsProdutos_3)

                                                    ' Splitting on " ;" gives one element per item or
                                                    ' "Item Cancelado" note, plus a final empty element
                                                    ' after the last separator. That empty element
                                                    ' prints as a blank line. Each element gets vbCrLf
                                                    ' back because the split removed the line ends.
                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")
                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf)
                                                    Next

                                                    ECF.OperacaoNaoFiscal.Relatorio.Imprimir(DsProdutos_5)

                                                    ' Each footer piece gets its own line ending here,
                                                    ' because splitting the configuration text removed
                                                    ' the line breaks between the pieces.
                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        ECF.OperacaoNaoFiscal.Relatorio.Imprimir(vetMsg_Confirmacao(i_Vet_Msg_Confir) & vbCrLf)
                                                    Next

                                                    ' Closing the report is what finishes the document
                                                    ' on this model. It runs even when no check has been
                                                    ' made on the individual print calls.
                                                    ECF.OperacaoNaoFiscal.Relatorio.Fechar()

                                                End With

                                            ' In this branch 1 means success. Only the value left
                                            ' by the last footer print is checked, so an earlier
                                            ' failed print call goes unreported unless the last
                                            ' call also fails.
                                            Case ModeloImpressora.Daruma 'DARUMA_FS600 
                                                With RdStLc_Itens
                                                    .MoveFirst()

                                                    Dim Texto As String
                                                    Texto = "REL. GERENCIAL"
                                                    ' The report is opened under the name "REL.
                                                    ' GERENCIAL", the same name used by the
                                                    ' Urano/ElginFitPadraoFiscnet and PririroUsb
                                                    ' branches.
                                                    iRetorno = iRGAbrir_ECF_Daruma(Texto)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DsProdutos_1)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DsProdutos_2)
                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DsProdutos_3)

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")

                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        Texto = vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)
                                                    Next

                                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DsProdutos_5)

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        Texto = vetMsg_Confirmacao(i_Vet_Msg_Confir) & vbCrLf
                                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)
                                                    Next

                                                    ' A non-1 return is handed to
                                                    ' DarumaFramework_Mostrar_Retorno_ECF before
                                                    ' closing. The report is still closed afterwards.
                                                    If iRetorno <> 1 Then
                                                        Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                    End If

                                                    ' The close result is checked separately, so a
                                                    ' failure to close is reported even if every print
                                                    ' call succeeded.
                                                    iRetorno = iRGFechar_ECF_Daruma()

                                                    If iRetorno <> 1 Then
                                                        Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                    End If

                                                End With

                                            ' This driver works by command and parameter. A
                                            ' parameter is added, the named command is executed,
                                            ' and FiscNet_Limpa_Parametros is called before the
                                            ' next parameter is added, so each ImprimeTexto
                                            ' receives only its own TextoLivre.
                                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'DARUMA_FS2100 / G2
                                                With RdStLc_Itens
                                                    .MoveFirst()
                                                    Call FiscNet_Limpa_Parametros()
                                                    ' The report name is passed as the NomeGerencial
                                                    ' parameter before AbreGerencial. The open is then
                                                    ' checked at once, with True as the second argument,
                                                    ' before any text is printed.
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                                                    Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: AbreGerencial", True)
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DsProdutos_1, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    Call FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DsProdutos_2, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    Call FiscNet_Limpa_Parametros()
                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DsProdutos_3, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    Call FiscNet_Limpa_Parametros()

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")
                                                    ' Each item segment is sent as a separate
                                                    ' ImprimeTexto command, without vbCrLf added. The
                                                    ' parameter list is cleared after every command so
                                                    ' the next segment is not sent together with the
                                                    ' previous one.
                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", vetDs_Material(i_Cont_Vet_DS_Material), 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                        Call FiscNet_Limpa_Parametros()
                                                    Next

                                                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DsProdutos_5, 7)
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                    Call FiscNet_Limpa_Parametros()

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", vetMsg_Confirmacao(i_Vet_Msg_Confir), 7)
                                                        DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                        Call FiscNet_Limpa_Parametros()
                                                    Next

                                                    ' The print commands are checked only once, after
                                                    ' all of them, so the driver status seen here
                                                    ' reflects the last ImprimeTexto executed.
                                                    Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                    ' EncerraDocumento closes the management report, and
                                                    ' its result gets its own check.
                                                    DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")

                                                    Call FiscNet_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - DLLG2_IniciaDriver: EncerraDocumento", True)

                                                End With

                                            ' This branch treats 0 as success, unlike the branches
                                            ' that expect 1. A nonzero code is passed to
                                            ' Epson_Verifica_iRetorno_Impressora.
                                            Case ModeloImpressora.Epson 'EPSON_TM_T20
                                                With RdStLc_Itens
                                                    .MoveFirst()

                                                    Dim Texto As String
                                                    Texto = "1"
                                                    ' The open call takes the string "1" as its
                                                    ' argument, and its result is checked before any
                                                    ' line is printed.
                                                    iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Texto)

                                                    If iRetorno <> 0 Then
                                                        Call Epson_ECF.Epson_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                    End If

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DsProdutos_1)
                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DsProdutos_2)
                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DsProdutos_3)

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")

                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        Texto = vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)
                                                    Next

                                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DsProdutos_5)

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        ' Here, as in the ElginX5, Sweda and PririroUsb
                                                        ' branches, footer pieces are sent without an added
                                                        ' vbCrLf, while item segments do get one.
                                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(vetMsg_Confirmacao(i_Vet_Msg_Confir))
                                                    Next

                                                    If iRetorno <> 0 Then
                                                        Call Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                    End If

                                                    ' The close call receives True. Its return code is
                                                    ' checked on its own after the check on the last
                                                    ' printed line.
                                                    iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                                                    If iRetorno <> 0 Then
                                                        Call Epson_ECF.Epson_Verifica_iRetorno_Impressora("GERA COMPROVANTE ENTREGA - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                    End If

                                                End With

                                            ' In this branch 1 means success. The open, the last
                                            ' print call and the close are each checked through
                                            ' Elgin_Verifica_iRetorno_Impressora.
                                            Case ModeloImpressora.ElginX5 'Elgin I9 TECPRINT_SOFTWARE
                                                With RdStLc_Itens

                                                    .MoveFirst()
                                                    ' The report is opened with no name argument, so the
                                                    ' printed blocks begin directly after the open.
                                                    iRetorno = Elgin_AbreRelatorioGerencial()

                                                    If iRetorno <> 1 Then
                                                        Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_AbreRelatorioGerencial")
                                                    End If

                                                    iRetorno = Elgin_RelatorioGerencial(DsProdutos_1)
                                                    iRetorno = Elgin_RelatorioGerencial(DsProdutos_2)
                                                    iRetorno = Elgin_RelatorioGerencial(DsProdutos_3)

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")

                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        iRetorno = Elgin_RelatorioGerencial(vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf)
                                                    Next

                                                    iRetorno = Elgin_RelatorioGerencial(DsProdutos_5)

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        iRetorno = Elgin_RelatorioGerencial(vetMsg_Confirmacao(i_Vet_Msg_Confir))
                                                    Next

                                                    ' Only the return of the final footer print is
                                                    ' examined. Earlier Elgin_RelatorioGerencial results
                                                    ' are overwritten in iRetorno without being checked.
                                                    If iRetorno <> 1 Then
                                                        Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_RelatorioGerencial")
                                                    End If

                                                    iRetorno = Elgin_FechaRelatorioGerencial()

                                                    If iRetorno <> 1 Then
                                                        Call Elgin_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Elgin_FechaRelatorioGerencial")
                                                    End If
                                                End With

                                            ' In this branch 1 means success. Every text block,
                                            ' item segment and footer piece goes through
                                            ' ECF_UsaRelatorioGerencialMFDTEF between the open and
                                            ' the close calls.
                                            Case ModeloImpressora.Sweda 'SWEDA_620_IFS
                                                With RdStLc_Itens
                                                    .MoveFirst()

                                                    ' The open result is checked before printing, but
                                                    ' printing continues after a failed open once the
                                                    ' check routine returns.
                                                    iRetorno = ECF_AbreRelatorioGerencial()

                                                    If iRetorno <> 1 Then
                                                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_AbreRelatorioGerencial")
                                                    End If

                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(DsProdutos_1)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(DsProdutos_2)
                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(DsProdutos_3)

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")

                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf)
                                                    Next

                                                    iRetorno = ECF_UsaRelatorioGerencialMFDTEF(DsProdutos_5)

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        iRetorno = ECF_UsaRelatorioGerencialMFDTEF(vetMsg_Confirmacao(i_Vet_Msg_Confir))
                                                    Next

                                                    If iRetorno <> 1 Then
                                                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_UsaRelatorioGerencialMFDTEF")
                                                    End If

                                                    iRetorno = ECF_FechaRelatorioGerencial()

                                                    If iRetorno <> 1 Then
                                                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - ECF_FechaRelatorioGerencial")
                                                    End If
                                                End With

                                            ' These models do not print through a device call
                                            ' here. Instead, the shared form and formula state is
                                            ' set, and a report layout prints the ticket from the
                                            ' database, so the text blocks built above are not
                                            ' used.
                                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                                'RITTER_IDT_7000_USB, GERTEC_MP800FI, EPSON_LX
                                                frm_Principal.st_Status.Text = "Aguarde... Imprimindo Relatório."
                                                ' frm_Configuracoes_Impressao is shown centred.
                                                ' frm_Chamou tells other code which document is
                                                ' being printed, and Ds_Formula_Relatorio filters
                                                ' the layout's SEL_PDV rows.
                                                Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
                                                frm_Chamou = "frm_Comprovante_Troca_Mercadoria"
                                                If IsNumeric(Cod_Lancamento) Then
                                                    ' The filter always uses CD_PDV, even when
                                                    ' Cod_Lancamento is given. Under these three models
                                                    ' the launch code was already matched against CD_PDV
                                                    ' in the header lookup, so both point to the same
                                                    ' sale.
                                                    Ds_Formula_Relatorio = "{SEL_PDV.CD_PDV} = " & Cod_Lancamento & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao & "'"
                                                ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                                                    Ds_Formula_Relatorio = "{SEL_PDV.CD_PDV} = " & frm_Principal.st_PDV.Text & " AND {SEL_PDV.NR_SERIE} = '" & Nr_Fabricacao & "'"
                                                End If

                                                ' The layout file name, window titles, the True flag
                                                ' and 0 are passed to Centra_Relatorio, which prints
                                                ' the comprovante using the global formula set just
                                                ' above.
                                                Call Centra_Relatorio("rel_Comprovante_Troca_Mercadoria_PDV.lay", "Comprovante Troca Mercadoria.", "Comprovante Troca Mercadoria", True, 0)

                                            ' In this branch 1 means success. Each check passes
                                            ' False as the second argument to
                                            ' Pririro_Verifica_iRetorno_Impressora, unlike the
                                            ' FiscNet checks, which pass True.
                                            Case ModeloImpressora.PririroUsb
                                                'Pririro_MP4200TH_FI_LOJA
                                                With RdStLc_Itens
                                                    .MoveFirst()

                                                    Dim Texto_Comprovante As String = "0"
                                                    ' The Pririro FI driver opens the report by the
                                                    ' value Get_Relatorio returns for "REL. GERENCIAL",
                                                    ' not by that name directly.
                                                    Texto_Comprovante = Get_Relatorio("REL. GERENCIAL")
                                                    ' The report opens with the value returned by
                                                    ' Get_Relatorio, and the open is checked at once
                                                    ' before any text is sent.
                                                    iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(Texto_Comprovante)

                                                    If iRetorno <> 1 Then
                                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                    End If

                                                    iRetorno = Pririro_FI_RelatorioGerencial(DsProdutos_1)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(DsProdutos_2)
                                                    iRetorno = Pririro_FI_RelatorioGerencial(DsProdutos_3)

                                                    Dim vetDs_Material() As String = Split(DsProdutos_4, " ;")

                                                    For i_Cont_Vet_DS_Material As Long = 0 To vetDs_Material.Length - 1
                                                        iRetorno = Pririro_FI_RelatorioGerencial(vetDs_Material(i_Cont_Vet_DS_Material) & vbCrLf)
                                                    Next

                                                    iRetorno = Pririro_FI_RelatorioGerencial(DsProdutos_5)

                                                    For i_Vet_Msg_Confir As Long = 0 To vetMsg_Confirmacao.Length - 1
                                                        iRetorno = Pririro_FI_RelatorioGerencial(vetMsg_Confirmacao(i_Vet_Msg_Confir))
                                                    Next

                                                    If iRetorno <> 1 Then
                                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_RelatorioGerencial", False)
                                                    End If

                                                    iRetorno = Pririro_FI_FechaRelatorioGerencial()

                                                    If iRetorno <> 1 Then
                                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Gera Comprovante Entrega - Pririro_FI_FechaRelatorioGerencial", False)
                                                    End If
                                                End With
                                        End Select

                                    End If

                                End With
                            End If

                            ' The cursor advances whatever the operator answered, so declining one
                            ' header row still lets the next one be offered.
                            .MoveNext()

                        End While
                    Else
                        ' Reached when the query ran but returned no rows. Clearing Cod_Lancamento
                        ' here makes it non-numeric, so the Grava_Demais_Documentos condition
                        ' after cleanup becomes true for this call.
                        If IsNumeric(Cod_Lancamento) = True Or IsNumeric(frm_Principal.st_PDV.Text) = True Then
                            MsgBox("Lançamento Não Localizado Para Emissão do Comprovante de Entrega!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Cod_Lancamento = ""
                            Nr_CPFCNPJ = ""
                        End If
                    End If
                Else
                    ' Reached when no query was built. Because the message requires one of the two
                    ' sources to be numeric, and no query means neither was, this message does not
                    ' appear on this path.
                    If IsNumeric(Cod_Lancamento) = True Or IsNumeric(frm_Principal.st_PDV.Text) = True Then
                        MsgBox("Lançamento Não Localizado Para Emissão do Comprovante de Entrega!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cod_Lancamento = ""
                        Nr_CPFCNPJ = ""
                    End If
                End If

            End With

            ' State 1 means open. Each recordset is closed only if it is open, then released,
            ' since either one may never have been opened on the paths above.
            If RdStgv.State = 1 Then RdStgv.Close()
            RdStgv = Nothing

            If RdStLc_Itens.State = 1 Then RdStLc_Itens.Close()
            RdStLc_Itens = Nothing

            ' Grava_Demais_Documentos("RG", ...) runs whenever the launch code or the status-field
            ' PDV number is not numeric. That includes the not-found case, where Cod_Lancamento
            ' was just cleared to an empty string.
            If Not IsNumeric(Cod_Lancamento) = True Or Not IsNumeric(frm_Principal.st_PDV.Text) Then Call frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

            ' The status bar and product label return to "Pronto." only on this normal path and on
            ' the cancelled-sale exit. After an exception they keep the text they had.
            Cod_Lancamento = ""
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch Exception As System.Exception
            ' Any failure in the lookup, formatting or printing lands here. The status reset above
            ' is then not run; open recordsets are closed here.
            If RdStgv IsNot Nothing AndAlso RdStgv.State = 1 Then RdStgv.Close()
            If RdStLc_Itens IsNot Nothing AndAlso RdStLc_Itens.State = 1 Then RdStLc_Itens.Close()
            ' The message passed to Trata_Erros carries the exception text plus this method's
            ' name, taken by reflection, as "Natureza do Evento". The exception is handled there
            ' and not thrown again.
            Trata_Erros(Exception.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try

    End Sub

End Module
