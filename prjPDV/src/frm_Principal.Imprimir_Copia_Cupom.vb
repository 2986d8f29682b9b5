' Prints a copy of an earlier sale's receipt for the sale code given to Imprimir_Copia_Cupom, the
' one Sub in this part of frm_Principal. It may first hand the job to ImprimirStone. Otherwise it
' checks whether the sale's payment form allows copies, then loads the header fields from SEL_PDV
' and the item rows from TBL_PDV_ITENS. It then branches on Codigo_Modelo_Impressora. Device
' branches read counters, open a managerial report, print header, items, totals, payment, customer
' and footer lines, and close it. The NfCe, SatCfe and MfeCfe branches run Relatorio_DANFE_NFCe
' once the stored status passes. st_Status shows progress, and exceptions go to Trata_Erros.
Imports Mivorio.Empresarial.Utilitarios
Imports prj_PDV.Formularios.Ordem_de_Serviço
Imports prj_PDV.Classes.Configuracao
Imports Mivorio.Tef.Entidades
Imports Mivorio.Empresarial.BD
Imports nMivorio.Configuracoes
Imports nMivorio.Configuracoes.Base
Imports nMivorio.Configuracoes.Impressora
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports Caliburn.Micro
Imports nMivorio.Tools

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Cod_Lancamento is the sale code as text, and the result is printed output or a report rather
    ''' than a return value. Several values used here are not declared in this Sub:
    ''' Codigo_Modelo_Impressora, ImpressoraECF, Urano_ECF, iRetorno, iRetorno_FiscNet,
    ''' Ds_Msg_Promocional, Ds_MD5_PAF and frm_Chamou. Any branch that changes one of them changes
    ''' it for the rest of the form.
    ''' </summary>
    Private Sub Imprimir_Copia_Cupom(ByVal Cod_Lancamento As String)
        Try
            ' ImprimirStone runs only when all four nested checks pass: a configuration object
            ' exists, ImprimirNfce is set, CodigoChaveStone is not empty and TefPos is set on
            ' _formaPagamento. In that case Cod_Lancamento is never read and the Sub returns at
            ' once. _formaPagamento is touched only after the first three pass, so a Nothing there
            ' raises an exception that reaches the Catch.
            If _configuracaoFaturamento IsNot Nothing Then
                If _configuracaoFaturamento.ImprimirNfce Then
                    If Not String.IsNullOrEmpty(_configuracaoFaturamento.CodigoChaveStone) Then
                        If _formaPagamento.TefPos Then
                            ImprimirStone()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' IsNumeric guards the CLng below. A code such as "A12", or an empty string, ends the
            ' Sub with no message and no change to st_Status. Cod_Lancamento is also joined as
            ' text into the first lookup's filter, so only numeric text reaches that query.
            If Not IsNumeric(Cod_Lancamento) Then
                Exit Sub
            Else
                st_Status.Text = "Aguarde... Buscando Código PDV Contas À Receber."
                Dim _CD_PDV As Long = CLng(Cod_Lancamento)

                st_Status.Text = "Aguarde... Buscando Código Da Forma De Pagamento."
                ' Busca_Campo_Tabela is called with the current method name and the form's Name,
                ' then the column, table and filter. Every lookup in this Sub uses that same
                ' argument order. This call reads the payment form code stored on the sale's
                ' TBL_PDV row, and the next lookup uses that code in
                ' TBL_FINANCEIRO_FORMAS_PAGAMENTO. The result is assigned to a Long, so text that
                ' does not convert raises an exception.
                Dim _CD_FORMA_PAGAMENTO As Long = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_FORMA_PAGAMENTO", "TBL_PDV", "CD_PDV = " & Cod_Lancamento, "", "", False)

                st_Status.Text = "Aguarde... Verificando Se Imprime Cópia De Cupom."
                ' _X_COPIA_CUPOM is a String that is later tested directly with If, so Visual
                ' Basic converts it to Boolean at run time. "True", "False" and numeric text
                ' convert, and any non-zero number counts as True. Any other text raises an
                ' InvalidCastException that the Catch reports, and no copy is printed.
                Dim _X_COPIA_CUPOM As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_COPIA_CUPOM", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & _CD_FORMA_PAGAMENTO, "", "", False)

                Dim stSql As String = ""

                ' These header strings are filled only when SEL_PDV returns a row, and each
                ' already carries its label, such as "Cliente  : ". The branches print them as
                ' they are. The three money values are kept as text and turned into numbers by
                ' CDbl or by implicit comparison where used. With no header row they stay empty,
                ' and the first numeric use raises an exception that ends in the Catch.
                Dim DS_CLIENTE As String = String.Empty
                Dim NR_CPFCNPJ_ENTIDADE As String = String.Empty
                Dim DS_ENDERECO As String = String.Empty
                Dim DS_VENDEDOR As String = String.Empty
                Dim VL_TOTAL_CUPOM As String = String.Empty
                Dim VL_DESCONTO As String = String.Empty
                Dim VL_ACRESCIMO As String = String.Empty

                ' Running sums of the item-level discounts and additions. Only item values above
                ' zero are added, and the SUBTOTAL and TOTAL lines subtract or add these sums.
                ' They start at zero, and exactly one Case branch runs per call, so nothing
                ' carries over between printer layouts.
                Dim VL_DESCONTO_ITEM As Decimal = 0
                Dim VL_ACRESCIMO_ITEM As Decimal = 0

                If _X_COPIA_CUPOM Then

                    Dim RsPdv As New ADODB.Recordset

                    With RsPdv
                        .ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes RecordCount return the real row count. ADO
                        ' can report -1 for a forward-only server cursor, and the RecordCount > 0
                        ' tests in this Sub would then never pass.
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' Reads the sale header by CD_PDV. The fields are read where the cursor
                        ' lands after opening, so if the view returned several rows, only the
                        ' first would be used.
                        stSql = "SELECT DS_ENTIDADE, NR_CPFCNPJ_ENTIDADE, NR_NUMERO, DS_ENDERECO, CD_VENDEDOR, DS_VENDEDOR, VL_TOTAL_CUPOM, VL_DESCONTO, VL_ACRESCIMO FROM DBO.SEL_PDV WHERE CD_PDV = " & _CD_PDV

                        ' Abrir_RecordSet is passed the same caller and form names as the lookups,
                        ' plus the recordset and the SQL text. stSql is cleared right after each
                        ' open, so it only ever holds the query being opened.
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, RsPdv, stSql)

                        stSql = String.Empty

                        If .RecordCount > 0 Then

                            DS_CLIENTE = "Cliente  : " & !DS_ENTIDADE.Value
                            NR_CPFCNPJ_ENTIDADE = "CPF/CNPJ : " & !NR_CPFCNPJ_ENTIDADE.Value
                            ' The house number is added only when NR_NUMERO is numeric. For 120
                            ' the address line ends in ", 120". For NULL or "S/N" the comma and
                            ' number are left off, and the line carries the street alone after
                            ' "End. :".
                            If IsNumeric(!NR_NUMERO.Value) Then
                                DS_ENDERECO = "End. :" & !DS_ENDERECO.Value & ", " & !NR_NUMERO.Value
                            Else
                                DS_ENDERECO = "End. :" & !DS_ENDERECO.Value
                            End If

                            ' The seller line joins code and name with " - ". For code 7 it reads
                            ' "Vendedor :7 - " followed by the seller name.
                            DS_VENDEDOR = "Vendedor :" & !CD_VENDEDOR.Value & " - " & !DS_VENDEDOR.Value

                            ' CStr fails on a NULL field. A header row with NULL money values
                            ' therefore sends the call to the Catch before any device call is
                            ' made.
                            VL_TOTAL_CUPOM = CStr(!VL_TOTAL_CUPOM.Value)
                            VL_DESCONTO = CStr(!VL_DESCONTO.Value)
                            VL_ACRESCIMO = CStr(!VL_ACRESCIMO.Value)

                        End If

                        ' In ADO, State 1 is adStateOpen, so Close runs only if Abrir_RecordSet
                        ' left the recordset open. The reference is then released.
                        If .State = 1 Then
                            .Close()
                        End If

                    End With

                    RsPdv = Nothing

                    st_Status.Text = "Aguarde... Pesquisando Lançamento PDV - Cópia."

                    ' Rst1 stays open through the whole Select Case. Each printing branch walks it
                    ' from the first row to EOF. It is closed at the end of the With block, or in
                    ' the early exits that close it themselves before leaving the Sub.
                    Dim Rst1 As New ADODB.Recordset

                    Dim RsDESCONTO_ACRESCIMO As New ADODB.Recordset

                    With Rst1
                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' Every item of the sale is read, cancelled ones included, because
                        ' X_CANCELADO is not filtered in the query. A cancelled item prints its
                        ' normal line plus a "Cancelado" note, and its discount and addition above
                        ' zero still go into the running sums.
                        stSql = " SELECT CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, VL_ACRESCIMO_ITEM, X_CANCELADO " & _
                                         "FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & _CD_PDV

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst1, stSql)

                        stSql = String.Empty

                        ' The whole Select Case sits inside this test. A sale with no item rows
                        ' therefore prints nothing, and for the NfCe, SatCfe and MfeCfe models it
                        ' does not even reach the document status check.
                        If .RecordCount > 0 Then

                            st_Status.Text = "Aguarde... Impressão Cópia Do Cupom."

                            ' MoveFirst puts the cursor on the first item. Each branch then reads
                            ' until EOF and never rewinds, so the rows are consumed once per call.
                            .MoveFirst()

                            ' Linha_MATERIAL holds the description column of each item line. The
                            ' wide layouts pad or cut it to exactly 15 characters. The narrow
                            ' layouts cut it to 15 and add one space, so a short name makes the
                            ' rest of that line start earlier.
                            Dim Linha_MATERIAL As String = String.Empty

                            ' Exactly one Case runs. A model value with no matching Case prints
                            ' nothing, but the code still falls through to the Close of Rst1
                            ' below.
                            Select Case Codigo_Modelo_Impressora
                                Case Is = ModeloImpressora.Pririro

                                    ' Msg_Cabecalho collects the header block and Msg_ECF the
                                    ' closing block, and each is printed as one group through
                                    ' ImpressoraECF.OperacaoNaoFiscal.Relatorio.
                                    ' Msg_Descontos_Acrescimos is declared here but created anew
                                    ' for each item, so each item line is printed by itself.
                                    Dim Msg_Cabecalho As New Pririro.Texto.Mensagens, Msg_ECF As New Pririro.Texto.Mensagens

                                    ' COO, CCF and the date and time are read from ImpressoraECF
                                    ' before AbrirGerencial. They therefore describe the last
                                    ' document issued, not the report about to be opened.
                                    Dim COO As String = ImpressoraECF.Cupom.Numero
                                    Dim CCF As String = ImpressoraECF.Informacao.NumeroCuponsEmitidos
                                    Dim Data_Hora As String = ImpressoraECF.Informacao.DataHoraUltimoDocumento

                                    Dim Msg_Descontos_Acrescimos As Pririro.Texto.Mensagens

                                    ' AbrirGerencial must come before any Relatorio.Imprimir call,
                                    ' and Relatorio.Fechar ends the report after the closing
                                    ' block. No return value is read in this branch, so a device
                                    ' problem shows only if a call throws.
                                    ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()

                                    ' The first header line looks like "<date time> CCF:<ccf>
                                    ' COO:<coo>" in small type. The title is normal size, expanded
                                    ' and centred. The column heading and dashed rule use small
                                    ' type.
                                    Msg_Cabecalho.Adicionar(New Pririro.Texto.TextoFormatado(Data_Hora & " CCF:" & CCF & "   COO:" & COO & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_Cabecalho.Adicionar(New Pririro.Texto.TextoFormatado("CUPOM FISCAL" & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Normal, Pririro.Texto.TextoFormatado.FormatoCaracter.Expandido, Pririro.Texto.TextoFormatado.TipoAlinhamento.Centralizado))
                                    Msg_Cabecalho.Adicionar(New Pririro.Texto.TextoFormatado("ITEM CODIGO         DESCRICAO       QTDE  UNIT  R$" & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_Cabecalho.Adicionar(New Pririro.Texto.TextoFormatado("-------------------------------------------------------" & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Msg_Cabecalho)

                                    Do While Not .EOF

                                        ' Names shorter than 15 characters are padded with spaces
                                        ' up to 15, and longer names are cut to 15, so the
                                        ' quantity column starts at the same place on every line.
                                        ' A 5-character name gets 10 spaces, and a 20-character
                                        ' name loses its last 5.
                                        If Len(.Fields("DS_MATERIAL").Value) < 15 Then
                                            Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(15 - Len(.Fields("DS_MATERIAL").Value))
                                        Else
                                            Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15)
                                        End If

                                        Msg_Descontos_Acrescimos = New Pririro.Texto.Mensagens()

                                        ' An item line is built as follows. CD_ITEM comes first,
                                        ' then three spaces and the material code padded to 13
                                        ' digits, so 789 becomes 0000000000789. After three more
                                        ' spaces come the 15-character name and the quantity with
                                        ' three decimals. Unit price and line total follow in
                                        ' Standard format, with thousands separators and two
                                        ' decimals. CDbl of a NULL field throws here.
                                        Msg_Descontos_Acrescimos.Adicionar(
                                            New Pririro.Texto.TextoFormatado(.Fields("CD_ITEM").Value & Space(3) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") & Space(3) & Linha_MATERIAL & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & Space(2) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & Space(2) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard") & vbNewLine,
                                                Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then

                                            ' In this branch, the discount, addition and cancel
                                            ' notes go into Msg_ECF, not into the per-item
                                            ' message. They are printed after all item lines, just
                                            ' ahead of SUBTOTAL, rather than under their own item.
                                            ' The value is printed as stored, without the
                                            ' two-decimal formatting used by the other layouts.
                                            Msg_ECF.Adicionar(
                                                New Pririro.Texto.TextoFormatado("Desconto Item: " & .Fields("VL_DESCONTO_ITEM").Value & vbNewLine,
                                                Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                            ' The field value, read late-bound, is added to the
                                            ' Decimal running total. Only values above zero reach
                                            ' this line.
                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then

                                            Msg_ECF.Adicionar(
                                                New Pririro.Texto.TextoFormatado("Acrescimo Item: " & .Fields("VL_ACRESCIMO_ITEM").Value & vbNewLine,
                                                Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        ' A cancelled row adds a note such as "Item 3 Cancelado"
                                        ' using the row's CD_ITEM. A row that is not cancelled
                                        ' adds nothing.
                                        If .Fields("X_CANCELADO").Value = True Then
                                            Msg_ECF.Adicionar(
                                                New Pririro.Texto.TextoFormatado("Item " & .Fields("CD_ITEM").Value & " Cancelado" & vbNewLine,
                                                Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                        End If


                                        ' Each item line is printed as soon as it is built. The
                                        ' notes held in Msg_ECF are printed after the loop.
                                        ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Msg_Descontos_Acrescimos)

                                        .MoveNext()

                                    Loop


                                    ' In this branch SUBTOTAL is the stored VL_TOTAL_CUPOM with
                                    ' three decimals, left unadjusted. The other layouts print
                                    ' VL_TOTAL_CUPOM minus item discounts plus item additions,
                                    ' with two decimals.
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM), "#,###0.000") & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    ' VL_DESCONTO is a String compared with 0, so it is converted
                                    ' to a number at run time. "0" skips the line, any positive
                                    ' amount prints it, and an empty string from a missing header
                                    ' row throws.
                                    If VL_DESCONTO > 0 Then
                                        Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("DESCONTO " & Format(CDbl(VL_DESCONTO), "#,###0.000") & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("ACRESCIMO " & Format(CDbl(VL_ACRESCIMO), "#,###0.000") & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    End If

                                    ' TOTAL adds the header addition and subtracts the header
                                    ' discount, then subtracts the summed item discounts and adds
                                    ' the summed item additions. Example: total 100, header
                                    ' discount 5, header addition 0 and one item discount of 2
                                    ' give 100 + 0 - 5 - 2 + 0, printed as 93.00.
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("TOTAL R$ " &
                                                      Format(
                                                        (CDbl(VL_TOTAL_CUPOM) +
                                                         CDbl(VL_ACRESCIMO) -
                                                         CDbl(VL_DESCONTO)) -
                                                           VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM,
                                                         "#,##0.00") & vbNewLine,
                                                         Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    ' The payment description is looked up by _CD_PDV, the code
                                    ' of the sale being copied. All printer
                                    ' models use this same lookup.
                                    Msg_ECF.Adicionar(
                                                      New Pririro.Texto.TextoFormatado(
                                                      Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False) & vbNewLine,
                                                      Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    ' Customer, document, address and seller lines print even when
                                    ' the header row was missing, and they then come out as blank
                                    ' lines. Ds_Msg_Promocional and the MD-5 text are printed as
                                    ' they stand.
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado(DS_CLIENTE & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado(NR_CPFCNPJ_ENTIDADE & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado(DS_ENDERECO & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado(DS_VENDEDOR & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado(Ds_Msg_Promocional & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))
                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("MD-5:" & Ds_MD5_PAF & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    Msg_ECF.Adicionar(New Pririro.Texto.TextoFormatado("OBRIGADO VOLTE SEMPRE" & vbNewLine, Pririro.Texto.TextoFormatado.TamanhoCaracter.Pequeno))

                                    ' Msg_ECF is printed once, after the loop. The item notes,
                                    ' totals, payment, customer data and footer therefore come out
                                    ' as one block.
                                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Msg_ECF)

                                    ' Fechar closes the managerial report opened by
                                    ' AbrirGerencial. It is reached only if nothing above threw.
                                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()

                                Case Is = ModeloImpressora.Daruma

                                    ' The three buffers are pre-sized with spaces and then passed
                                    ' to rRetornarInformacao_ECF_Daruma, which fills them. Their
                                    ' lengths are 6, 14 and 6 characters.
                                    Dim Data_Movimento As String = Space(6)
                                    Dim Hora_Movimento As String = Space(14)
                                    Dim NumOperCancel As String = Space(6)
                                    Dim Texto As String = ""

                                    ' Texto is reused throughout this branch. It first holds the
                                    ' number handed to each information read, stored as text.
                                    ' Later it holds the report name and then each printed line. A
                                    ' failed read is only shown through
                                    ' DarumaFramework_Mostrar_Retorno_ECF, and printing goes on.
                                    Texto = 26
                                    iRetorno = rRetornarInformacao_ECF_Daruma(Texto, Data_Movimento)
                                    If iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                    Texto = 66
                                    iRetorno = rRetornarInformacao_ECF_Daruma(Texto, Hora_Movimento)
                                    ' The 14-character value is split into groups of 2, 2 and 4
                                    ' characters, then 2, 2 and 2. "12345678901234" becomes
                                    ' "12/34/5678 90:12:34". The split runs before the return
                                    ' check, so a failed read turns the blank buffer into slashes
                                    ' and colons.
                                    Hora_Movimento = Mid(Hora_Movimento, 1, 2) & "/" & Mid(Hora_Movimento, 3, 2) & "/" & Mid(Hora_Movimento, 5, 4) & " " & Mid(Hora_Movimento, 9, 2) & ":" & Mid(Hora_Movimento, 11, 2) & ":" & Mid(Hora_Movimento, 13, 2)
                                    If iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                    Texto = 30
                                    iRetorno = rRetornarInformacao_ECF_Daruma(Texto, NumOperCancel)
                                    If iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                    Texto = "REL. GERENCIAL"

                                    ' The return of iRGAbrir_ECF_Daruma is not checked. Each later
                                    ' iRGImprimirTexto_ECF_Daruma result overwrites iRetorno in
                                    ' turn.
                                    iRetorno = iRGAbrir_ECF_Daruma(Texto)

                                    ' The reformatted second read leads the header line. The third
                                    ' read prints after "CCF:", and the first read after "COO:".
                                    Texto = Hora_Movimento & " CCF:" & NumOperCancel & "   COO:" & Data_Movimento

                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    Texto = "CUPOM FISCAL"
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    Texto = "ITEM CODIGO   DESCRIÇÃO  QTDE UNIT R$"
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    Texto = "------------------------------------------"
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    Do While Not .EOF

                                        ' The name is cut to 15 characters and followed by one
                                        ' space, with no padding. A 5-character name therefore
                                        ' takes 6 columns, and the numbers after it shift left.
                                        Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(1)

                                        ' This uses the same fields as the wide layout, with
                                        ' single spaces between columns. For item 1, material 789,
                                        ' quantity 2, unit price 3.5 and total 7, the line reads
                                        ' like "1 0000000000789 <name> 2.000 3.50 7.00" where the
                                        ' decimal separator is a dot.
                                        Texto = .Fields("CD_ITEM").Value & Space(1) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") & Space(1) & Linha_MATERIAL & Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") & Space(1) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") & Space(1) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard")



                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                        ' Each item discount or addition above zero prints its own
                                        ' two-decimal note right under its item, and it is added
                                        ' to the sum used by SUBTOTAL and TOTAL.
                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            Texto = "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00")
                                            iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            Texto = "Acréscimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00")
                                            iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            Texto = "Item " & .Fields("CD_ITEM").Value & " Cancelado"
                                            iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)
                                        End If

                                        .MoveNext()

                                    Loop

                                    ' SUBTOTAL is the stored total minus the item discounts plus
                                    ' the item additions. Example: 100 with item discounts 2 and
                                    ' 1.5 and no additions prints 96.50.
                                    Texto = "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    If VL_DESCONTO > 0 Then
                                        Texto = "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00")
                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Texto = "ACRÉSCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00")
                                        iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)
                                    End If

                                    ' Continuing that example with a header discount of 5 and no
                                    ' additions: 100 - 5 + 0 - 3.5 + 0 prints as 91.50.
                                    Texto = "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    ' The payment description is looked up for this sale and
                                    ' printed as one line, exactly as the lookup returns it.
                                    Texto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False)
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DS_CLIENTE)
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(NR_CPFCNPJ_ENTIDADE)
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DS_ENDERECO)
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(DS_VENDEDOR)
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Ds_Msg_Promocional)
                                    Texto = "MD-5:" & Ds_MD5_PAF
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    Texto = "OBRIGADO VOLTE SEMPRE"
                                    iRetorno = iRGImprimirTexto_ECF_Daruma(Texto)

                                    ' Only the return of the last line, the thank-you text, is
                                    ' tested. Earlier text results have already been overwritten
                                    ' in iRetorno.
                                    If iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                    ' A return of 1 from iRGFechar_ECF_Daruma needs no action. Any
                                    ' other value is shown to the operator.
                                    iRetorno = iRGFechar_ECF_Daruma()

                                    If iRetorno = 1 Then

                                    Else
                                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                    End If

                                Case Is = ModeloImpressora.Urano, Is = ModeloImpressora.ElginFitPadraoFiscnet

                                    ' FiscNet_Obtem_Retornos fills four strings: flags gets the
                                    ' COO, LeData and LeHora get the last document's date and
                                    ' time, and CCF gets the coupon counter. Each read names the
                                    ' command, the reader and the field as strings and passes the
                                    ' same trailing arguments.
                                    Dim flags = String.Empty

                                    Urano_ECF.FiscNet_Obtem_Retornos(flags, "Abrir Cupom", "LeInteiro", "NomeInteiro", "COO", 7, True)

                                    Dim LeData = String.Empty

                                    Urano_ECF.FiscNet_Obtem_Retornos(LeData, "Abrir Cupom", "LeData", "NomeData", "DataUltimoDoc", 7, True)

                                    Dim LeHora = String.Empty

                                    Urano_ECF.FiscNet_Obtem_Retornos(LeHora, "Abrir Cupom", "LeHora", "NomeHora", "HoraUltimoDoc", 7, True)

                                    ' The date and time are joined with one space and printed as
                                    ' returned. Unlike the other layouts, no character slicing is
                                    ' done.
                                    Dim Data_Hora As String = LeData + " " + LeHora

                                    Dim CCF As String = Space(6)

                                    Urano_ECF.FiscNet_Obtem_Retornos(CCF, "Abrir Cupom", "LeInteiro", "NomeInteiro", "CCF", 7, True)

                                    Dim Texto As String = String.Empty

                                    ' FiscNet_Limpa_Parametros runs before each AdicionaParam and
                                    ' ExecutaComando pair. The NomeGerencial or TextoLivre value
                                    ' added next is then the only parameter queued for that
                                    ' command.
                                    Call Urano_ECF.FiscNet_Limpa_Parametros()

                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)

                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")

                                    ' The only checked step in this branch. If AbreGerencial
                                    ' fails, the method returns before any text is sent, closing
                                    ' Rst1 first. Later ImprimeTexto and EncerraDocumento results
                                    ' are not checked.
                                    If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Imprimir Cópia Cupom - DLLG2_ExecutaComando: AbreGerencial", True) Then
                                        .Close()
                                        Exit Sub
                                    End If

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()

                                    ' The first report line places CCF after "CCF:" and the COO
                                    ' text held in flags after "COO:".
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Data_Hora & " CCF:" & CCF & "   COO:" & flags, 7)

                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()

                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "CUPOM FISCAL", 7)

                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()

                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "ITEM CODIGO   DESCRICAO  QTDE UNIT R$", 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()

                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "------------------------------------------", 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")


                                    Do While Not .EOF

                                        ' This is the narrow layout again: the name is cut to 15
                                        ' characters plus one space, with single spaces between
                                        ' columns.
                                        Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(1)

                                        Texto = .Fields("CD_ITEM").Value &
                              Space(1) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") &
                              Space(1) & Linha_MATERIAL &
                              Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") &
                              Space(1) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") &
                              Space(1) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard")

                                        Call Urano_ECF.FiscNet_Limpa_Parametros()
                                        Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Texto, 7)
                                        Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00"), 7)
                                            Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                            ' The running sum grows only for values above zero,
                                            ' and each such value also prints its own note.
                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "Acrescimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00"), 7)
                                            Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            Call Urano_ECF.FiscNet_Limpa_Parametros()
                                            Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "Item " & .Fields("CD_ITEM").Value & " Cancelado", 7)
                                            Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                        End If


                                        .MoveNext()

                                    Loop


                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    ' Same SUBTOTAL rule as the other narrow layouts: stored total
                                    ' minus item discounts plus item additions, with two decimals.
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00"), 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    If VL_DESCONTO > 0 Then
                                        Call Urano_ECF.FiscNet_Limpa_Parametros()
                                        Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00"), 7)
                                        Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Call Urano_ECF.FiscNet_Limpa_Parametros()
                                        Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "ACRESCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00"), 7)
                                        Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                    End If

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00"), 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    ' The payment description lookup is passed straight in as the
                                    ' TextoLivre value and printed on its own line.
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False), 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DS_CLIENTE, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", NR_CPFCNPJ_ENTIDADE, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DS_ENDERECO, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", DS_VENDEDOR, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Ds_Msg_Promocional, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "MD-5:" & Ds_MD5_PAF, 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", "OBRIGADO VOLTE SEMPRE", 7)
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                    Call Urano_ECF.FiscNet_Limpa_Parametros()
                                    ' EncerraDocumento is sent after a parameter clear, and it
                                    ' closes the report opened by AbreGerencial.
                                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")


                                Case Is = ModeloImpressora.Epson

                                    ' The 84-character buffer receives the counter text. Its first
                                    ' six characters go into Data_Movimento and characters 43 to
                                    ' 48 into Hora_Movimento. The buffer is then reset to 30
                                    ' spaces for the next read.
                                    Dim RetornoECF_Parcial_Analitico As String = Space(84)
                                    Dim Data_Movimento As String = ""
                                    Dim Hora_Movimento As String = ""
                                    Dim Texto As String = ""

                                    iRetorno = EPSON_Obter_Contadores(RetornoECF_Parcial_Analitico)
                                    ' Epson calls return 0 on success, unlike the 1 used by
                                    ' Daruma, Elgin, the ECF_ calls and Pririro_FI. The check
                                    ' only reports and does not stop the printing.
                                    If iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Copia Cupom - EPSON_Obter_Contadores")
                                    End If

                                    Data_Movimento = Mid(RetornoECF_Parcial_Analitico, 1, 6)
                                    Hora_Movimento = Mid(RetornoECF_Parcial_Analitico, 43, 6)

                                    RetornoECF_Parcial_Analitico = Space(30)

                                    iRetorno = EPSON_Obter_Informacao_Ultimo_Documento(RetornoECF_Parcial_Analitico)
                                    If iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Copia Cupom - EPSON_Obter_Informacao_Ultimo_Documento")
                                    End If

                                    ' Characters 3 to 16 of the last-document text become the date
                                    ' and time, and the first two characters are dropped.
                                    ' "xx12345678901234" becomes "12/34/5678 90:12:34".
                                    RetornoECF_Parcial_Analitico = Mid(RetornoECF_Parcial_Analitico, 3, 2) & "/" & Mid(RetornoECF_Parcial_Analitico, 5, 2) & "/" & Mid(RetornoECF_Parcial_Analitico, 7, 4) & " " & Mid(RetornoECF_Parcial_Analitico, 11, 2) & ":" & Mid(RetornoECF_Parcial_Analitico, 13, 2) & ":" & Mid(RetornoECF_Parcial_Analitico, 15, 2)

                                    Texto = "1"

                                    iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Texto)
                                    If iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Copia Cupom - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                    End If

                                    ' The six characters taken from position 43 print after
                                    ' "CCF:", and the first six characters print after "COO:".
                                    Texto = RetornoECF_Parcial_Analitico & " CCF:" & Hora_Movimento & "   COO:" & Data_Movimento

                                    ' The text-line returns are not checked one by one. Only the
                                    ' value left after the thank-you line is tested, further down.
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Texto = "CUPOM FISCAL"
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Texto = "ITEM CODIGO         DESCRIÇÃO       QTDE  UNIT  R$"
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Texto = "-------------------------------------------------------"
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Do While Not .EOF

                                        ' This branch uses the wide layout, with 15-character
                                        ' padding and three- and two-space gaps, matching the
                                        ' ImpressoraECF branch.
                                        If Len(.Fields("DS_MATERIAL").Value) < 15 Then

                                            Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(15 - Len(.Fields("DS_MATERIAL").Value))

                                        Else

                                            Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15)

                                        End If

                                        Texto = .Fields("CD_ITEM").Value &
                                Space(3) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") &
                                Space(3) & Linha_MATERIAL &
                                Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") &
                                Space(2) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") &
                                Space(2) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard")

                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            Texto = "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00")
                                            iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            Texto = "Acréscimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00")
                                            iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            Texto = "Item " & .Fields("CD_ITEM").Value & " Cancelado"
                                            iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)
                                        End If


                                        .MoveNext()

                                    Loop

                                    Texto = "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    If VL_DESCONTO > 0 Then
                                        Texto = "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00")
                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Texto = "ACRÉSCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00")
                                        iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)
                                    End If

                                    Texto = "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Texto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False)
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DS_CLIENTE)
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(NR_CPFCNPJ_ENTIDADE)
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DS_ENDERECO)
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(DS_VENDEDOR)
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Msg_Promocional)
                                    Texto = "MD-5:" & Ds_MD5_PAF
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    Texto = "OBRIGADO VOLTE SEMPRE"
                                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Texto)

                                    If iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Copia Cupom - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                    End If

                                    ' The close result is judged by 0, like every other call in
                                    ' this branch. A failure is reported but does not stop the
                                    ' Sub.
                                    iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                                    If iRetorno = 0 Then

                                    Else
                                        Epson_Verifica_iRetorno_Impressora("Copia Cupom - EPSON_NaoFiscal_Fechar_Relatorio_Gerencial")
                                    End If

                                Case Is = ModeloImpressora.ElginX5

                                    ' The number and the last-document date and time are read into
                                    ' buffers of 6 and 12 spaces. CCF starts as an empty string
                                    ' rather than a sized buffer.
                                    Dim Numero_cupom_fiscal_mfd As String = Space(6)

                                    iRetorno = ELGIN_NumeroCupom(Numero_cupom_fiscal_mfd)
                                    If iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_NumeroCupom")
                                    End If

                                    Dim Data_Hora_Impressora_MFD As String = Space(12)

                                    iRetorno = Elgin_DataHoraUltimoDocumentoMFD(Data_Hora_Impressora_MFD)
                                    If iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_DataHoraUltimoDocumentoMFD")
                                    End If

                                    ' The 12 characters are split into pairs, so "123456789012"
                                    ' becomes "12/34/56 78:90:12". That gives a two-digit year,
                                    ' unlike the 14-character splits.
                                    Data_Hora_Impressora_MFD = Mid(Data_Hora_Impressora_MFD, 1, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 3, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 5, 2) & " " & Mid(Data_Hora_Impressora_MFD, 7, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 9, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 11, 2)

                                    Dim CCF As String = String.Empty

                                    iRetorno = Elgin_ContadorCupomFiscalMFD(CCF)
                                    If iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_ContadorCupomFiscalMFD")
                                    End If

                                    ' Each failed step is reported through
                                    ' Elgin_Verifica_iRetorno_Impressora with a label naming the
                                    ' call, and printing continues whatever the result.
                                    iRetorno = Elgin_AbreRelatorioGerencial()

                                    If iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_AbreRelatorioGerencial")
                                    End If

                                    Dim Texto As String = ""

                                    Texto = Data_Hora_Impressora_MFD & " CCF:" & CCF & "   COO:" & Numero_cupom_fiscal_mfd

                                    ' After Elgin_AbreRelatorioGerencial, each line is sent with
                                    ' its own Elgin_UsaComprovanteNaoFiscalVinculado call. The
                                    ' block ends with Elgin_FechaComprovanteNaoFiscalVinculado.
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "CUPOM FISCAL"

                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "ITEM CODIGO   DESCRICAO  QTDE UNIT R$"
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "------------------------------------------"
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Do While Not .EOF

                                        Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(1)

                                        Texto = .Fields("CD_ITEM").Value &
                        Space(1) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") &
                        Space(1) & Linha_MATERIAL &
                        Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") &
                        Space(1) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") &
                        Space(1) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard")

                                        iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            Texto = "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00")
                                            iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            Texto = "Acrescimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00")
                                            iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            Texto = "Item " & .Fields("CD_ITEM").Value & " Cancelado"
                                            iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)
                                        End If


                                        .MoveNext()

                                    Loop


                                    ' The narrow-layout SUBTOTAL and TOTAL rules apply here, with
                                    ' two decimals.
                                    Texto = "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    If VL_DESCONTO > 0 Then
                                        Texto = "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00")
                                        iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Texto = "ACRESCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00")
                                        iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)
                                    End If

                                    Texto = "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00")
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False)
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(DS_CLIENTE)
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(NR_CPFCNPJ_ENTIDADE)
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(DS_ENDERECO)
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(DS_VENDEDOR)
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Ds_Msg_Promocional)
                                    Texto = "MD-5:" & Ds_MD5_PAF
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "OBRIGADO VOLTE SEMPRE"
                                    iRetorno = Elgin_UsaComprovanteNaoFiscalVinculado(Texto)

                                    If iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_UsaComprovanteNaoFiscalVinculado")
                                    End If

                                    iRetorno = Elgin_FechaComprovanteNaoFiscalVinculado()
                                    If iRetorno = 1 Then

                                    Else
                                        Elgin_Verifica_iRetorno_Impressora("Cópia Cupom - Elgin_FechaComprovanteNaoFiscalVinculado")
                                    End If

                                Case Is = ModeloImpressora.Sweda
                                    Dim Numero_cupom_fiscal_mfd As String = Space(6)

                                    ' Every device failure in this branch calls Err.Raise, which
                                    ' throws an exception. The Catch passes it to Trata_Erros, so
                                    ' the first failed step stops the copy. Other branches report
                                    ' the failure and carry on.
                                    iRetorno = ECF_NumeroCupom(Numero_cupom_fiscal_mfd)
                                    If iRetorno <> 1 Then
                                        Err.Raise(1)
                                    End If

                                    Dim Data_Hora_Impressora_MFD As String = Space(14)

                                    iRetorno = ECF_DataHoraUltimoDocumentoMFD(Data_Hora_Impressora_MFD)
                                    If iRetorno <> 1 Then
                                        Err.Raise(1)
                                    End If

                                    ' The 14-character value is split into 2, 2 and 4, then 2, 2
                                    ' and 2 characters, as in the iRG branch: "12345678901234"
                                    ' becomes "12/34/5678 90:12:34".
                                    Data_Hora_Impressora_MFD = Mid(Data_Hora_Impressora_MFD, 1, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 3, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 5, 4) & " " & Mid(Data_Hora_Impressora_MFD, 9, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 11, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 13, 2)

                                    Dim CCF As String = Space(6)

                                    iRetorno = ECF_ContadorCupomFiscalMFD(CCF)
                                    If iRetorno <> 1 Then
                                        Err.Raise(1)
                                    End If

                                    iRetorno = ECF_AbreRelatorioGerencial()

                                    If iRetorno <> 1 Then
                                        Err.Raise(1)
                                    End If

                                    Dim Texto As String = ""

                                    Texto = Data_Hora_Impressora_MFD & " CCF:" & CCF & "   COO:" & Numero_cupom_fiscal_mfd

                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "CUPOM FISCAL"

                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    ' From the column heading onward, each line sent to
                                    ' ECF_UsaComprovanteNaoFiscalVinculado ends with vbNewLine.
                                    ' The first two lines do not.
                                    Texto = "ITEM CODIGO   DESCRICAO  QTDE UNIT R$" & vbNewLine

                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "------------------------------------------" & vbNewLine

                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Do While Not .EOF

                                        Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(1)

                                        Texto = .Fields("CD_ITEM").Value &
                       Space(1) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") &
                       Space(1) & Linha_MATERIAL &
                       Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") &
                       Space(1) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") &
                       Space(1) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard") & vbNewLine

                                        iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            Texto = "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00") & vbNewLine
                                            iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM

                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            Texto = "Acrescimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00") & vbNewLine
                                            iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM

                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            Texto = "Item " & .Fields("CD_ITEM").Value & " Cancelado" & vbNewLine
                                            iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)
                                        End If


                                        .MoveNext()

                                    Loop


                                    ' Same SUBTOTAL rule as the other narrow layouts, with a
                                    ' trailing line break added.
                                    Texto = "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00") & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    If VL_DESCONTO > 0 Then
                                        Texto = "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00") & vbNewLine
                                        iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        Texto = "ACRESCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00") & vbNewLine
                                        iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)
                                    End If

                                    Texto = "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00") & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False) & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    ' Customer and document share one line. Mid keeps the first 23
                                    ' characters of DS_CLIENTE, and the "Cliente  : " label uses
                                    ' 11 of them, leaving 12 characters of the name. Then come " -
                                    ' " and the whole CPF/CNPJ line with its own label.
                                    Texto = Mid(DS_CLIENTE, 1, 23) & " -  " & NR_CPFCNPJ_ENTIDADE & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = DS_ENDERECO & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = DS_VENDEDOR & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = Ds_Msg_Promocional & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "MD-5:" & Ds_MD5_PAF & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    Texto = "OBRIGADO VOLTE SEMPRE" & vbNewLine
                                    iRetorno = ECF_UsaComprovanteNaoFiscalVinculado(Texto)

                                    If iRetorno <> 1 Then
                                        Err.Raise(1)
                                    End If

                                    ' ECF_FechaRelatorioGerencial closes what
                                    ' ECF_AbreRelatorioGerencial opened. Any result other than 1
                                    ' also raises through Err.Raise.
                                    iRetorno = ECF_FechaRelatorioGerencial()

                                    If iRetorno = 1 Then

                                    Else
                                        Err.Raise(1)
                                    End If

                                Case Is = ModeloImpressora.Nfce

                                    ' This branch sends nothing to a device. It reads the sale
                                    ' from SEL_PDV_PESQUISA_NFCE and, if the status passes,
                                    ' renders the report through Relatorio_DANFE_NFCe. Rst1 is not
                                    ' walked here, but it must have item rows for this branch to
                                    ' be reached.
                                    st_Status.Text = "Aguarde... Buscando Dados NFC-e."

                                    Dim RsNFCE As New ADODB.Recordset

                                    With RsNFCE
                                        .ActiveConnection = ConexaoBd.CnBanco
                                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                        ' ISNULL turns a missing status into 0. A sale with no
                                        ' status is then refused like any other status that is not
                                        ' "100".
                                        stSql = "SELECT CD_PDV, ISNULL(CD_STATUS_NFE_RETORNO,0) AS CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_CHAVE_NFE FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE CD_PDV = " & _CD_PDV

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, RsNFCE, stSql)

                                        stSql = String.Empty

                                        If .RecordCount > 0 Then

                                            ' Any status other than "100" shows the refusal
                                            ' message, then closes this recordset and Rst1 before
                                            ' leaving. Exit Sub skips the normal Close of Rst1
                                            ' further down, so it has to be closed here.
                                            If .Fields("CD_STATUS_NFE_RETORNO").Value <> "100" Then
                                                MsgBox("IMPRESSÃO DE CÓPIA NÃO PERMITIDA" & vbNewLine & "NFC-E DEVE ESTAR AUTORIZADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                                .Close()
                                                Rst1.Close()
                                                Exit Sub
                                            End If

                                            ' frm_Chamou is set just before the report call and is
                                            ' still set afterwards.
                                            frm_Chamou = "frm_Copia_Cupom_Danfe_NFCe"

                                            ' The report receives this form, the sale code, and an
                                            ' Opcoes_Danfe built from the status, document type
                                            ' and key read above, with 0 as its last argument.
                                            Call Relatorio_DANFE_NFCe(Me, .Fields("CD_PDV").Value, New Opcoes_Danfe(.Fields("CD_STATUS_NFE_RETORNO").Value, .Fields("NR_TIPO_NFE").Value, .Fields("NR_CHAVE_NFE").Value, 0))

                                        End If

                                        ' If SEL_PDV_PESQUISA_NFCE has no row, no message is shown
                                        ' and nothing is rendered. The recordset is simply closed.
                                        .Close()

                                    End With

                                    RsNFCE = Nothing

                                Case Is = ModeloImpressora.PririroUsb

                                    ' The 7-character number is converted to an integer and back,
                                    ' which drops leading zeros: "0001234" prints as "1234". If
                                    ' the read leaves spaces or other text, CInt throws and the
                                    ' Catch handles it.
                                    Dim Numero_cupom_fiscal_mfd As String = Space(7)

                                    iRetorno = Pririro_FI_NumeroCupom(Numero_cupom_fiscal_mfd)

                                    Numero_cupom_fiscal_mfd = CStr(CInt(Numero_cupom_fiscal_mfd))

                                    Dim Data_Hora_Impressora_MFD As String = Space(12)

                                    iRetorno = Pririro_FI_DataHoraUltimoDocumentoMFD(Data_Hora_Impressora_MFD)

                                    Data_Hora_Impressora_MFD = Mid(Data_Hora_Impressora_MFD, 1, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 3, 2) & "/" & Mid(Data_Hora_Impressora_MFD, 5, 2) & " " & Mid(Data_Hora_Impressora_MFD, 7, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 9, 2) & ":" & Mid(Data_Hora_Impressora_MFD, 11, 2)

                                    Dim CCF As String = Space(6)

                                    ' None of the three reads above has its return tested. Only
                                    ' the opening, the final text call and the closing call are
                                    ' checked.
                                    iRetorno = Pririro_FI_ContadorCupomFiscalMFD(CCF)

                                    Dim ParamBema As Integer = 0

                                    ' The report number comes from Get_Relatorio for "REL.
                                    ' GERENCIAL" and is passed as text to
                                    ' Pririro_FI_AbreRelatorioGerencialMFD. A failed open is
                                    ' reported and printing goes on.
                                    ParamBema = Get_Relatorio("REL. GERENCIAL")

                                    If Not IsNumeric(ParamBema) Then
                                        ParamBema = 1
                                    End If

                                    Dim Texto As String = ParamBema

                                    iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(Texto)
                                    If iRetorno <> 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("Copia Cupom - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                    End If

                                    Dim TextoImpressora As String = String.Empty

                                    ' The header is sent in one Pririro_FI_RelatorioGerencial
                                    ' call. Each item and its discount, addition and cancel lines
                                    ' go in one call per row. The totals and footer go in a final
                                    ' call.
                                    TextoImpressora = TextoImpressora & Data_Hora_Impressora_MFD & " CCF:" & CCF & "   COO:" & Numero_cupom_fiscal_mfd & vbNewLine
                                    TextoImpressora = TextoImpressora & "CUPOM FISCAL" & vbNewLine
                                    TextoImpressora = TextoImpressora & "ITEM CODIGO   DESCRIÇÃO  QTDE UNIT R$" & vbNewLine
                                    TextoImpressora = TextoImpressora & "------------------------------------------" & vbNewLine

                                    iRetorno = Pririro_FI_RelatorioGerencial(TextoImpressora)

                                    TextoImpressora = ""

                                    Do While Not .EOF

                                        Linha_MATERIAL = Mid(.Fields("DS_MATERIAL").Value, 1, 15) & Space(1)

                                        ' Each item's block starts as its own line and gains
                                        ' discount, addition and cancel notes below it. This keeps
                                        ' every note next to its item.
                                        TextoImpressora = TextoImpressora & .Fields("CD_ITEM").Value &
                                   Space(1) & Format(CDbl(.Fields("CD_MATERIAL").Value), "0000000000000") &
                                   Space(1) & Linha_MATERIAL &
                                   Format(CDbl(.Fields("NR_QUANTIDADE").Value), "#,###0.000") &
                                   Space(1) & Format(CDbl(.Fields("VL_UNITARIO").Value), "Standard") &
                                   Space(1) & Format(CDbl(.Fields("VL_TOTAL").Value), "Standard") & vbNewLine

                                        If CDbl(.Fields("VL_DESCONTO_ITEM").Value) > 0 Then
                                            TextoImpressora = TextoImpressora & "Desconto Item: " & Format(CDbl(.Fields("VL_DESCONTO_ITEM").Value), "#,##0.00") & vbNewLine
                                            VL_DESCONTO_ITEM = .Fields("VL_DESCONTO_ITEM").Value + VL_DESCONTO_ITEM
                                        End If

                                        If CDbl(.Fields("VL_ACRESCIMO_ITEM").Value) > 0 Then
                                            TextoImpressora = TextoImpressora & "Acréscimo Item: " & Format(CDbl(.Fields("VL_ACRESCIMO_ITEM").Value), "#,##0.00") & vbNewLine
                                            VL_ACRESCIMO_ITEM = .Fields("VL_ACRESCIMO_ITEM").Value + VL_ACRESCIMO_ITEM
                                        End If

                                        If .Fields("X_CANCELADO").Value = True Then
                                            TextoImpressora = TextoImpressora & "Item " & .Fields("CD_ITEM").Value & " Cancelado" & vbNewLine
                                        End If

                                        ' TextoImpressora is cleared after each call, so no row's
                                        ' block is sent twice.
                                        iRetorno = Pririro_FI_RelatorioGerencial(TextoImpressora)

                                        TextoImpressora = ""

                                        .MoveNext()

                                    Loop

                                    ' The closing block runs from SUBTOTAL to the thank-you line
                                    ' and is built as one string sent in one call. The check after
                                    ' it therefore tests the result for the whole block.
                                    TextoImpressora = TextoImpressora & "SUBTOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00") & vbNewLine

                                    If VL_DESCONTO > 0 Then
                                        TextoImpressora = TextoImpressora & "DESCONTO " & Format(CDbl(VL_DESCONTO), "#,##0.00") & vbNewLine
                                    End If

                                    If VL_ACRESCIMO > 0 Then
                                        TextoImpressora = TextoImpressora & "ACRÉSCIMO " & Format(CDbl(VL_ACRESCIMO), "#,##0.00") & vbNewLine
                                    End If

                                    TextoImpressora = TextoImpressora & "TOTAL R$ " & Format(CDbl(VL_TOTAL_CUPOM) - CDbl(VL_DESCONTO) + CDbl(VL_ACRESCIMO) - VL_DESCONTO_ITEM + VL_ACRESCIMO_ITEM, "#,##0.00") & vbNewLine

                                    TextoImpressora = TextoImpressora & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_FORMA_PAGAMENTO_ECF", "SEL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & _CD_PDV, "", "", False) & vbNewLine

                                    TextoImpressora = TextoImpressora & DS_CLIENTE & vbNewLine
                                    TextoImpressora = TextoImpressora & NR_CPFCNPJ_ENTIDADE & vbNewLine
                                    TextoImpressora = TextoImpressora & DS_ENDERECO & vbNewLine
                                    TextoImpressora = TextoImpressora & DS_VENDEDOR & vbNewLine
                                    TextoImpressora = TextoImpressora & Ds_Msg_Promocional & vbNewLine
                                    TextoImpressora = TextoImpressora & "MD-5:" & Ds_MD5_PAF & vbNewLine

                                    TextoImpressora = TextoImpressora & "OBRIGADO VOLTE SEMPRE" & vbNewLine

                                    iRetorno = Pririro_FI_RelatorioGerencial(TextoImpressora)

                                    TextoImpressora = ""

                                    If iRetorno <> 1 Then
                                        Pririro_Verifica_iRetorno_Impressora("Copia Cupom - Pririro_FI_RelatorioGerencial", False)
                                    End If

                                    ' A result of 1 needs no action. Any other result is reported
                                    ' with the label string given here, and the Sub goes on to
                                    ' close Rst1.
                                    iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                    If iRetorno = 1 Then

                                    Else
                                        Pririro_Verifica_iRetorno_Impressora("Copia Cupom - Daruma_FI_FechaRelatorioGerencial", False)
                                    End If

                                ' Same flow as the NfCe case: the same view, the same "100" status
                                ' rule, and the same Rst1 close before leaving. Only the status
                                ' text and the refusal message differ.
                                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                                    st_Status.Text = "Aguarde... Buscando Dados SAT CF-e."

                                    Dim RsNFCE As New ADODB.Recordset

                                    With RsNFCE
                                        .ActiveConnection = ConexaoBd.CnBanco
                                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                                        stSql = "SELECT CD_PDV, ISNULL(CD_STATUS_NFE_RETORNO,0) AS CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_CHAVE_NFE FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE CD_PDV = " & _CD_PDV

                                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, RsNFCE, stSql)

                                        stSql = String.Empty

                                        If .RecordCount > 0 Then

                                            ' A refused document closes both recordsets here for
                                            ' the same reason as in the NfCe case: Exit Sub would
                                            ' skip the Close of Rst1 below.
                                            If .Fields("CD_STATUS_NFE_RETORNO").Value <> "100" Then
                                                MsgBox("IMPRESSÃO DE CÓPIA NÃO PERMITIDA" & vbNewLine & "SAT CF-E DEVE ESTAR AUTORIZADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                                .Close()
                                                Rst1.Close()
                                                Exit Sub
                                            End If

                                            frm_Chamou = "frm_Copia_Cupom_Danfe_NFCe"

                                            Call Relatorio_DANFE_NFCe(Me, .Fields("CD_PDV").Value, New Opcoes_Danfe(.Fields("CD_STATUS_NFE_RETORNO").Value, .Fields("NR_TIPO_NFE").Value, .Fields("NR_CHAVE_NFE").Value, 0))

                                        End If

                                        .Close()

                                    End With

                                    RsNFCE = Nothing

                            End Select

                        End If

                        ' Rst1 is closed here for every path that reaches this point. That
                        ' includes a sale with no items and a model with no matching Case.
                        .Close()

                    End With

                    ' This line is skipped by the early exits that close Rst1 and leave. In those
                    ' cases the reference is simply dropped when the Sub returns.
                    Rst1 = Nothing

                End If

            End If


        Catch ex As Exception

            ' Trata_Erros receives the exception message joined with the current method name, then
            ' the form's Name and Nothing. This includes the Err.Raise failures and any conversion
            ' errors on NULL or empty values.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)

        End Try
    End Sub

End Class
