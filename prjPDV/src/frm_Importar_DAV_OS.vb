' Takes a service-order code, typed or picked through a search, and either prints it as an
' auxiliary sale document or prepares it for import, depending on X_ImprimirDAV. The confirm
' handler first resolves the typed text to CD_ORDEM, by number or by EAN13 barcode, and runs
' status checks. In the print path it then builds four text blocks plus packed product and service
' line lists, and sends them to the driver that Codigo_Modelo_Impressora selects. Afterwards it
' flags the order as printed. The import path only validates, and leaves the resolved code in the
' shared Codigo_Pesquisado before the form disposes itself. The Load handler must build
' ImpressoraECF before a confirm can reach the Pririro printer branch.
Imports ADODB
Imports Pririro
Imports Pririro.Fiscal.ECF

Public Class frm_Importar_DAV_OS
    ''' <summary>
    ''' Driver object created in the Load handler. Only the ModeloImpressora.Pririro branch of the
    ''' confirm handler uses it, so it stays Nothing until Load has run.
    ''' </summary>
    Private ImpressoraECF As ImpressoraFiscal

#Region "Botoes"
  'Botão para Confirmar Alteração*******************************************
  Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
    ' Both buttons are disabled for the whole run, and every exit path below turns them back on,
    ' the Catch included. A new early Exit Sub must do the same, or the operator is left with a
    ' form whose buttons no longer respond.
    Try
      Dim Texto As String = String.Empty
      Dim Codigo As String = String.Empty
      btn_Confirmar.Enabled = False : btn_Cancelar.Enabled = False
      '****Consistencia....*******************************************************************************************************************
      If Not IsNumeric(txt_Codigo.Text) Then
        ' A non-numeric entry, an empty box included, stops here before any database call is made.
        MsgBox("O Código do DAV-OS - Documento Auxiliar de Venda [ORDEM DE SERVIÇO] É Obrigatório.")
        btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
        Exit Sub
      End If
      '****Consistencia....*******************************************************************************************************************
      frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO CÓDIGO DAV-OS."
      ' DoEvents lets the status bar repaint before the blocking lookup runs on the UI thread.
      Application.DoEvents()
      '****Consistencia....*******************************************************************************************************************
      If IsNumeric(txt_Codigo.Text) Then
        ' The typed text is matched either as the order number or, after EAN13 turns it into a
        ' barcode string, against CD_ORDEM_CODBARRA. Typing the number and scanning the barcode
        ' therefore both resolve to the same CD_ORDEM, which becomes Codigo for the rest of the
        ' method. This lookup does not filter by company or branch.
        Codigo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORDEM", "SEL_ORDEM_SERVICO", "(CD_ORDEM = " & txt_Codigo.Text & ") OR (CD_ORDEM_CODBARRA = '" & EAN13(txt_Codigo.Text) & "')", "", "", False)
      End If
      '****Consistencia....*******************************************************************************************************************
      If Not IsNumeric(Codigo) Then
        ' When no row matches, Codigo stays empty, and IsNumeric rejects it here.
        MsgBox("Nenhum DAV-OS Com O Código Solicitado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
        Exit Sub
      End If
      '****VERIFICANDO SE DAV-OS JA FOI IMPRESSO........................................................................
      If X_ImprimirDAV.Checked = True Then
        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
        Application.DoEvents()
        '****Verificando se já foi impresso por ECF...............................................................
        If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Codigo, "", "", False) = True Then
          MsgBox("DAV-OS Já Emitido Anteriormente Por ECF!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
          btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
          Exit Sub
        End If
        '****Verificando se já foi impresso por I.N.F.............................................................
        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
        Application.DoEvents()
        If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Codigo, "", "", False) = True Then
          MsgBox("DAV-OS Já Emitido Anteriormente Por I.N.F.!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
          btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
          Exit Sub
        End If
        '****************************************************************************************************************************************
        frm_Principal.st_Status.Text = "AGUARDE... IMPRIMINDO CABEÇALHO - DAV-OS."
        Application.DoEvents()

        ' RsWork holds the order header row and stays open while RsWork1 (products) and RsWork2
        ' (services) are opened, read and closed inside it. Header fields such as the totals, the
        ' vehicle data and the payment fields are read again after the item loops finish.
        Dim RsWork As New ADODB.Recordset
        Dim RsWork1 As New ADODB.Recordset
        Dim RsWork2 As New ADODB.Recordset
        Dim Sql As String = String.Empty
        Dim Cabecalho_01 As String = String.Empty
        Dim cabecalho_02 As String = String.Empty
        Dim Cabecalho_03 As String = String.Empty
        Dim Produtos As String = String.Empty
        Dim Servicos As String = String.Empty
        Dim Ficha As String = String.Empty
        Dim Cabecalho_04 As String = String.Empty

        '****ZERANDO VARIAVEIS.................................................................................
        Vl_Cancelamento_Item_DAV_OS = 0 : Vl_Desconto_Item_DAV_OS = 0
        ' Always zero in this method, so it enters the grand-total formula as an added amount with
        ' no effect.
        Dim ValorPresumido As Integer = 0

        With RsWork
            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
            If .State = ObjectStateEnum.adStateOpen Then .Close()
            ' Unlike the first lookup, this query also requires CD_EMPRESA and CD_FILIAL to match
            ' Codigo_Empresa and Codigo_Filial. An order found above can still return no rows
            ' here, which leads to the branch message in the Else further down.
            Sql = "SELECT CD_ORDEM, CD_EMPRESA, CD_FILIAL, CD_ORDEM_CODBARRA, CD_CLIENTE, CD_VENDEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_CARTEIRA, DS_FORMA_PAGAMENTO, DS_VENDEDOR, DT_EMISSAO, DS_FILIAL, NR_CPFCNPJ_FILIAL, DS_ENTIDADE_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_TELEFONE_CLIENTE, NR_CPFCNPJ_CLIENTE, VL_PRODUTOS, VL_SERVICOS, VL_DESCONTO, CD_EQUIPAMENTO, NR_SERIE, DS_MARCA, DS_MODELO, NR_ANO_FABRICACAO, NR_PLACA, X_IMPRIMIU_DAV, NR_RENAVAM FROM DBO.SEL_ORDEM_SERVICO WITH (NOLOCK) WHERE ((CD_ORDEM = " & Codigo & ") OR (CD_ORDEM_CODBARRA = '" & EAN13(txt_Codigo.Text) & "')) AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
            ' Retry pattern used for every query in this file. Open is repeated for as long as
            ' Get_DeadLock returns True for the error message. When it returns False, the loop
            ' ends with the recordset not opened. Cursor type 2 and lock type 1 (read-only in ADO)
            ' are passed as plain numbers.
            Do
              Try
                .Open(Sql, , 2, 1) : Exit Do
              Catch Excecao As Exception
                If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Excecao.Message) Then Exit Do
              End Try
            Loop
            ' Sql is reused for each query, so it is cleared once the statement has been sent.
            Sql = String.Empty

            If .RecordCount > 0 Then
              '****Cabecalho..DAV-OS.......................................................................................
              Cabecalho_01 = Cabecalho_01 & "DOCUMENTO AUXILIAR DE VENDA ORDEM DE SERVICO" & vbNewLine
              ' CD_ORDEM is padded to 13 digits, so order 42 prints as 0000000000042. The Mid
              ' calls in this block cap the branch name at 20 characters and the client name at
              ' 25.
              Cabecalho_01 = Cabecalho_01 & "DAV-OS..: " & Format(CDbl(!CD_ORDEM.Value), "0000000000000") & vbNewLine
              Cabecalho_01 = Cabecalho_01 & "EMISSAO.: " & Format(CDate(!DT_EMISSAO.Value), "dd/MM/yyyy") & vbNewLine
              Cabecalho_01 = Cabecalho_01 & "------------------------------------------------" & vbNewLine
              '****Dados do Emitente..............................................................................
              Cabecalho_01 = Cabecalho_01 & "EMITENTE: " & Mid(!DS_FILIAL.Value, 1, 20) & vbNewLine
              Cabecalho_01 = Cabecalho_01 & "CNPJ....: " & !NR_CPFCNPJ_FILIAL.Value & vbNewLine
              Cabecalho_01 = Cabecalho_01 & "------------------------------------------------" & vbNewLine
              '****Dados do Destinatario..........................................................................
              Cabecalho_01 = Cabecalho_01 & "CLIENTE.: " & !CD_CLIENTE.Value & "-" & Mid(!DS_ENTIDADE_CLIENTE.Value, 1, 25) & vbNewLine
              Cabecalho_01 = Cabecalho_01 & "CPF/CNPJ: " & !NR_CPFCNPJ_CLIENTE.Value & vbNewLine
              ' The client address, seller and column headings go into a second block so that they
              ' are sent in their own print call. The seller line appears only when CD_VENDEDOR is
              ' not null.
              cabecalho_02 = cabecalho_02 & "ENDERECO: " & !DS_ENDERECO_CLIENTE.Value & vbNewLine
              cabecalho_02 = cabecalho_02 & "BAIRRO..: " & !DS_BAIRRO_CLIENTE.Value & " CEP:" & !NR_CEP_CLIENTE.Value & vbNewLine
              cabecalho_02 = cabecalho_02 & "CIDADE..: " & !DS_CIDADE_CLIENTE.Value & "/" & !DS_UF_CLIENTE.Value & vbNewLine
              cabecalho_02 = cabecalho_02 & "FONE....: " & !NR_TELEFONE_CLIENTE.Value & vbNewLine
              If Not IsDBNull(!CD_VENDEDOR.Value) Then cabecalho_02 = cabecalho_02 & "VENDEDOR: " & !CD_VENDEDOR.Value & "-" & Mid(!DS_VENDEDOR.Value, 1, 25) & vbNewLine
              cabecalho_02 = cabecalho_02 & "------------------------------------------------" & vbNewLine
              '****Itens.....................................................................................
              cabecalho_02 = cabecalho_02 & "PRODUTO   DESCRICAO" & vbNewLine
              cabecalho_02 = cabecalho_02 & "       QTDE    UN  VL.UNIT. TOTAL" & vbNewLine
              cabecalho_02 = cabecalho_02 & "------------------------------------------------" & vbNewLine
              '****VERIFICA SE IMPRIMIU ORDEM DE SERVIÇO - PRODUTOS..........................................
              With RsWork1
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Product items are read by CD_ORDEM only, using Codigo from the first lookup.
                Sql = " SELECT CD_ORDEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO, X_CANCELADO, VL_ACRESCIMO FROM DBO.SEL_ORDEM_SERVICO_ITENS WITH (NOLOCK) WHERE CD_ORDEM = " & Codigo
                Do
                  Try
                    .Open(Sql, , 2, 1) : Exit Do
                  Catch Excecao As Exception
                    If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Excecao.Message) Then Exit Do
                  End Try
                Loop
                Sql = String.Empty
                '***LOOP NOS ITENS DE PRODUTOS DO CUPOM FISCAL....................................................
                If .RecordCount > 0 Then
                  frm_Principal.st_Status.Text = "AGUARDE... IMPRIMINDO ITENS - DAV."
                  Application.DoEvents()
                  Do While Not .EOF
                    ' Each product becomes at least two printable pieces, each ending with " ;",
                    ' which the printer branches later use as the split marker. The first piece
                    ' holds the code padded to 8 digits and up to 37 characters of description.
                    ' The second holds the quantity with three decimals, the unit, and the unit
                    ' price and total in Standard format. Material 123, for example, starts with
                    ' "00000123  ". Decimal separators follow the current culture.
                    Produtos = Produtos & Format(CDbl(!CD_MATERIAL.Value), "00000000") & "  " & Mid(!DS_MATERIAL.Value, 1, 37) & "   ;"
                    Produtos = Produtos & "       " & Format(CDbl(!NR_QUANTIDADE.Value), "#,###0.000") & "  " & !DS_UNIDADE.Value & "  " & Format(CDbl(!VL_UNITARIO.Value), "Standard") & "   " & Format(CDbl(!VL_TOTAL.Value), "Standard") & "  " & " ;"
                    ' A discounted item adds a third piece and its discount to
                    ' Vl_Desconto_Item_DAV_OS. A cancelled item adds another piece and its full
                    ' VL_TOTAL to Vl_Cancelamento_Item_DAV_OS, which the totals block subtracts
                    ' later.
                    If CDbl(!VL_DESCONTO.Value) > 0 Then
                      Produtos = Produtos & " Desconto Item - " & Format(CDbl(!VL_DESCONTO.Value), "#,##0.00") & "   ;"
                      Vl_Desconto_Item_DAV_OS += CDbl(!VL_DESCONTO.Value)
                    End If
                    If !X_CANCELADO.Value = True Then
                      Produtos = Produtos & "  Item Cancelado   ;"
                      Vl_Cancelamento_Item_DAV_OS += CDbl(!VL_TOTAL.Value)
                    End If
                    .MoveNext()
                  Loop
                  .MoveFirst()
                End If
                .Close()
                ' The product recordset is closed and released here; from this point only the
                ' header row in RsWork is read.
                RsWork1 = Nothing
              End With
              With RsWork2
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Services use the same layout, markers and flags as products and add into the
                ' same two shared totals. The cancellation and discount lines in the totals block
                ' therefore cover both lists together.
                Sql = " SELECT CD_ORDEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, X_CANCELADO, VL_DESCONTO, VL_ACRESCIMO FROM DBO.SEL_ORDEM_SERVICO_SERVICOS WITH (NOLOCK) WHERE CD_ORDEM = " & Codigo
                Do
                  Try
                    .Open(Sql, , 2, 1) : Exit Do
                  Catch Excecao As Exception
                    If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Excecao.Message) Then Exit Do
                  End Try
                Loop
                Sql = String.Empty
                '***LOOP NOS ITENS DE SERVIÇOS DO CUPOM FISCAL....................................................
                If .RecordCount > 0 Then
                  frm_Principal.st_Status.Text = "AGUARDE... IMPRIMINDO SERVIÇOS - DAV."
                  Application.DoEvents()
                  Do While Not .EOF
                    Servicos = Servicos & Format(CDbl(!CD_SERVICO.Value), "00000000") & "  " & Mid(!DS_SERVICO.Value, 1, 37) & "   ;"
                    Servicos = Servicos & "       " & Format(CDbl(!NR_QUANTIDADE.Value), "#,###0.000") & "  " & !DS_UNIDADE.Value & "  " & Format(CDbl(!VL_UNITARIO.Value), "Standard") & "   " & Format(CDbl(!VL_TOTAL.Value), "Standard") & "  " & " ;"
                    If CDbl(!VL_DESCONTO.Value) > 0 Then
                      Servicos = Servicos & " Desconto Item - " & Format(CDbl(!VL_DESCONTO.Value), "#,##0.00") & "   ;"
                      Vl_Desconto_Item_DAV_OS += CDbl(!VL_DESCONTO.Value)
                    End If
                    If !X_CANCELADO.Value = True Then
                      Servicos = Servicos & "  Item Cancelado   ;"
                      Vl_Cancelamento_Item_DAV_OS += CDbl(!VL_TOTAL.Value)
                    End If
                    .MoveNext()
                  Loop
                  .MoveFirst()
                End If
                .Close()
                RsWork2 = Nothing
              End With

              '************************************************************************************************************************************
              '****NUMERO DE SERIE DO EQUIPAMENTO..............................................................
              Cabecalho_03 = Cabecalho_03 & "------------------------------------------------" & vbNewLine
              ' Each equipment or vehicle field prints "NÃO INFORMADO" when its column is null.
              ' The block therefore always has the same six labelled lines between its two
              ' separators, whatever the order holds.
              If Not IsDBNull(!NR_SERIE.Value) Then
                Cabecalho_03 = Cabecalho_03 & "NÚMERO DE SÉRIE: " & !NR_SERIE.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "NÚMERO DE SÉRIE: NÃO INFORMADO" & vbNewLine
              End If
              '****MARCA.........................................................................
              If Not IsDBNull(!DS_MARCA.Value) Then
                Cabecalho_03 = Cabecalho_03 & "MARCA..........: " & !DS_MARCA.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "MARCA..........: NÃO INFORMADO" & vbNewLine
              End If
              '****MODELO........................................................................
              If Not IsDBNull(!DS_MODELO.Value) Then
                Cabecalho_03 = Cabecalho_03 & "MODELO.........: " & !DS_MODELO.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "MODELO.........: NÃO INFORMADO" & vbNewLine
              End If
              '****ANO...........................................................................
              If Not IsDBNull(!NR_ANO_FABRICACAO.Value) Then
                Cabecalho_03 = Cabecalho_03 & "ANO............: " & !NR_ANO_FABRICACAO.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "ANO............: NÃO INFORMADO" & vbNewLine
              End If
              '****PLACA.........................................................................
              If Not IsDBNull(!NR_PLACA.Value) Then
                Cabecalho_03 = Cabecalho_03 & "PLACA..........: " & !NR_PLACA.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "PLACA..........: NÃO INFORMADO" & vbNewLine
              End If
              '****RENAVAM.........................................................................
              If Not IsDBNull(!NR_RENAVAM.Value) Then
                Cabecalho_03 = Cabecalho_03 & "RENAVAM........: " & !NR_RENAVAM.Value & vbNewLine
              Else
                Cabecalho_03 = Cabecalho_03 & "RENAVAM........: NÃO INFORMADO" & vbNewLine
              End If

              '****FIM... Impressão de Produtos..............................................................
              Cabecalho_03 = Cabecalho_03 & "------------------------------------------------" & vbNewLine
              '****DADOS DO TOTALIZADOR DA FICHA DE PRODUTOS...................................................
              Cabecalho_04 = Cabecalho_04 & "TOTAL DOS PRODUTOS...: R$ " & Format(CDbl(!VL_PRODUTOS.Value), "Standard") & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "TOTAL DOS SERVICOS...: R$ " & Format(CDbl(!VL_SERVICOS.Value), "Standard") & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "TOTAL CANCELAMENTOS..: R$ " & Format(CDbl(Vl_Cancelamento_Item_DAV_OS), "Standard") & vbNewLine
              ' The discount shown is the header VL_DESCONTO plus the sum of the item discounts
              ' collected in the loops.
              Cabecalho_04 = Cabecalho_04 & "TOTAL DO DESCONTO....: R$ " & Format(CDbl(!VL_DESCONTO.Value) + CDbl(Vl_Desconto_Item_DAV_OS), "Standard") & vbNewLine
              ' Grand total = products + services − cancelled items + ValorPresumido − (header
              ' discount + item discounts). For example, 100 + 50 − 10 + 0 − (5 + 3) gives 132
              ' with two decimals.
              Cabecalho_04 = Cabecalho_04 & "TOTAL GERAL DO DAV-OS: R$ " & Format(CDbl(!VL_PRODUTOS.Value) + CDbl(!VL_SERVICOS.Value) - CDbl(Vl_Cancelamento_Item_DAV_OS) + ValorPresumido - (CDbl(!VL_DESCONTO.Value) + CDbl(Vl_Desconto_Item_DAV_OS)), "Standard") & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "------------------------------------------------" & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "CARTEIRA.............: " & !CD_CARTEIRA.Value & " - " & Mid(!DS_CARTEIRA.Value, 1, 22) & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "FORMA DE PAGAMENTO...: " & !CD_FORMA_PAGAMENTO.Value & " - " & Mid(!DS_FORMA_PAGAMENTO.Value, 1, 22) & vbNewLine
              '****Impresso em Todos os Relatórios.....................................................................
              Cabecalho_04 = Cabecalho_04 & "------------------------------------------------" & vbNewLine
              ' Fixed footer lines. The last one has no trailing newline, so the block ends
              ' without a line break.
              Cabecalho_04 = Cabecalho_04 & "NAO E DOCUMENTO FISCAL NAO E VALIDO COMO RECIBO " & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "E COMO GARANTIA DE MERCADORIA NAO COMPROVA" & vbNewLine
              Cabecalho_04 = Cabecalho_04 & "PAGAMENTO EXIJA O CUPOM FISCAL NA COMPRA"
              ' Dispatch on the configured printer model. Each branch except Nfce/SatCfe opens a
              ' report and prints, in this order: Cabecalho_01, cabecalho_02, every product piece,
              ' every service piece, Cabecalho_03 and Cabecalho_04. Most branches also read a
              ' counter into Texto, which is later stored as NR_DAV_GERENCIAL. A model with no
              ' matching Case prints nothing but still reaches the status update below.
              Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                  ' An already open gerencial report is closed first, so that AbrirGerencial
                  ' starts a fresh one.
                  If ImpressoraECF.OperacaoNaoFiscal.Status.GerencialAberto Then ImpressoraECF.OperacaoNaoFiscal.Relatorio.Fechar()
                  ImpressoraECF.OperacaoNaoFiscal.AbrirGerencial()
                  Texto = Space(6)
                  ' Texto is a six-space buffer that the call fills.
                  iRetorno = Pririro_FI_NumeroCupom(Texto)
                  ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Cabecalho_01)
                  ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Split(Produtos, " ;")(I) & vbNewLine)
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Split(Servicos, " ;")(I) & vbNewLine)
                  Next
                  '***********************************************************************************************
                  ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Cabecalho_03)
                  ImpressoraECF.OperacaoNaoFiscal.Relatorio.Imprimir(Cabecalho_04)
                Case ModeloImpressora.Daruma
                  ' For Daruma, a return of 1 means success, and any other value is shown through
                  ' DarumaFramework_Mostrar_Retorno_ECF. The report is opened with the name "REL.
                  ' GERENCIAL" and closed at the end of the branch.
                  iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                  If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                  Texto = Space(6)
                  iRetorno = rRetornarInformacao_ECF_Daruma(26, Texto) ' Numero do Consecutivo
                  If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                  iRetorno = iRGImprimirTexto_ECF_Daruma(Cabecalho_01)
                  iRetorno = iRGImprimirTexto_ECF_Daruma(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    iRetorno = iRGImprimirTexto_ECF_Daruma(Split(Produtos, " ;")(I))
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    iRetorno = iRGImprimirTexto_ECF_Daruma(Split(Servicos, " ;")(I))
                  Next
                  '***********************************************************************************************
                  iRetorno = iRGImprimirTexto_ECF_Daruma(Cabecalho_03)
                  iRetorno = iRGImprimirTexto_ECF_Daruma(Cabecalho_04)
                  If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                  iRetorno = iRGFechar_ECF_Daruma()
                  If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                  ' The FiscNet calls add named parameters and then run a command by name. The
                  ' code clears the parameters after each command, so each ImprimeTexto is built
                  ' only from the TextoLivre added just before it. The final argument, 7, is the
                  ' same on every call.
                  FiscNet_Limpa_Parametros()
                  DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_IniciaDriver: AbreGerencial", True)
                  Texto = ""
                  ' Texto is emptied, then filled with the value requested under the name COO once
                  ' the gerencial report is open.
                  FiscNet_Obtem_Retornos(Texto, "Abrir Cupom", "LeInteiro", "NomeInteiro", "COO", 7, True)
                  DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Cabecalho_01, 7)
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                  FiscNet_Limpa_Parametros()
                  DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", cabecalho_02, 7)
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                  FiscNet_Limpa_Parametros()
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Split(Produtos, " ;")(I), 7)
                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                    FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                    FiscNet_Limpa_Parametros()
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Split(Servicos, " ;")(I), 7)
                    DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                    FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                    FiscNet_Limpa_Parametros()
                  Next
                  '***********************************************************************************************
                  DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Cabecalho_03, 7)
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                  FiscNet_Limpa_Parametros()
                  DLLG2_AdicionaParam(iRetorno_FiscNet, "TextoLivre", Cabecalho_04, 7)
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: ImprimeTexto", True)
                  FiscNet_Limpa_Parametros()
                  DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                  FiscNet_Verifica_iRetorno_Impressora("Imprimir DAV-OS - DLLG2_ExecutaComando: EncerraDocumento", True)
                ' For Epson, 0 means success. The report name comes from Get_Relatorio("DAVs
                ' GERADOS"). Texto is then reused as an 84-character buffer for
                ' EPSON_Obter_Contadores and cut to its first 6 characters, which is the value
                ' stored later.
                Case ModeloImpressora.Epson
                  Texto = Get_Relatorio("DAVs GERADOS")
                  iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial(Texto)
                  If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Imprimir DAV-OS - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                  Texto = Space(84)
                  iRetorno = EPSON_Obter_Contadores(Texto)
                  If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Contadores")
                  Texto = Mid(Texto, 1, 6)
                  iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Cabecalho_01)
                  iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Split(Produtos, " ;")(I))
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Split(Servicos, " ;")(I))
                  Next
                  '***********************************************************************************************
                  iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Cabecalho_03)
                  iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Cabecalho_04)
                  If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Imprimir DAV-OS - EPSON_NaoFiscal_Imprimir_LinhaEX")
                  iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                  If iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Imprimir DAV-OS - EPSON_NaoFiscal_Fechar_Relatorio_Gerencial")
                ' For Elgin, 0 means success. The counter is read into a six-space buffer right
                ' after the report opens, and the report is closed at the end of the branch.
                Case ModeloImpressora.ElginX5
                  iRetorno = Elgin_AbreRelatorioGerencial()
                  If iRetorno <> 0 Then Elgin_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Elgin_AbreRelatorioGerencial")
                  Texto = Space(6)
                  iRetorno = Elgin_NumeroCupom(Texto)
                  If iRetorno <> 0 Then Elgin_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Elgin_NumeroCupom")
                  iRetorno = Elgin_RelatorioGerencial(Cabecalho_01)
                  iRetorno = Elgin_RelatorioGerencial(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    iRetorno = Elgin_RelatorioGerencial(Split(Produtos, " ;")(I))
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    iRetorno = Elgin_RelatorioGerencial(Split(Servicos, " ;")(I))
                  Next
                  '***********************************************************************************************
                  iRetorno = Elgin_RelatorioGerencial(Cabecalho_03)
                  iRetorno = Elgin_RelatorioGerencial(Cabecalho_04)
                  If iRetorno <> 0 Then Elgin_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Elgin_RelatorioGerencial")
                  iRetorno = Elgin_FechaRelatorioGerencial()
                  If iRetorno <> 0 Then Elgin_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Elgin_FechaRelatorioGerencial")
                ' Same sequence as Elgin, through the ECF_ calls, with 0 as the success code.
                Case ModeloImpressora.Sweda
                  iRetorno = ECF_AbreRelatorioGerencial()
                  If iRetorno <> 0 Then Sweda_Verifica_iRetorno_Impressora("Imprimir DAV-OS - ECF_AbreRelatorioGerencial")
                  Texto = Space(6)
                  iRetorno = ECF_NumeroCupom(Texto)
                  If iRetorno <> 0 Then Sweda_Verifica_iRetorno_Impressora("Imprimir DAV-OS - ECF_NumeroCupom")
                  iRetorno = ECF_RelatorioGerencial(Cabecalho_01)
                  iRetorno = ECF_RelatorioGerencial(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    iRetorno = ECF_RelatorioGerencial(Split(Produtos, " ;")(I))
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    iRetorno = ECF_RelatorioGerencial(Split(Servicos, " ;")(I))
                  Next
                  '***********************************************************************************************
                  iRetorno = ECF_RelatorioGerencial(Cabecalho_03)
                  iRetorno = ECF_RelatorioGerencial(Cabecalho_04)
                  If iRetorno <> 0 Then Sweda_Verifica_iRetorno_Impressora("Imprimir DAV-OS - ECF_RelatorioGerencial")
                  iRetorno = ECF_FechaRelatorioGerencial()
                  If iRetorno <> 0 Then Sweda_Verifica_iRetorno_Impressora("Imprimir DAV-OS - ECF_FechaRelatorioGerencial")
                ' NFC-e and SAT models print through a report layout instead of a printer report.
                ' The code sets frm_Chamou and a selection formula limited to this CD_ORDEM, then
                ' opens the print settings form and rel_DAV_OS.lay. Texto is never filled in this
                ' branch, so the stored NR_DAV_GERENCIAL becomes 0.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe
                  frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
                  Application.DoEvents()
                  Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
                  frm_Chamou = Me.Name & "_DAV"
                  Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO.CD_ORDEM} = " & Codigo
                  Centra_Relatorio("rel_DAV_OS.lay", "DAV.", "DAV-OS - Documento Auxiliar de Venda", True, 0)
                Case ModeloImpressora.PririroUsb
                  Texto = 0
                  Texto = Get_Relatorio("REL. GERENCIAL")
                  iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(Texto)
                  If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Pririro_FI_AbreRelatorioGerencialMFD", False)

                  ' For this driver, 1 means success. The number is read into a seven-space buffer
                  ' and passed through CInt and back to text, which drops padding and leading
                  ' zeros: "0000123" becomes "123".
                  Texto = Space(7)
                  iRetorno = Pririro_FI_NumeroCupom(Texto)
                  If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Pririro_FI_NumeroCupom", False)
                  Texto = CInt(Texto)

                  iRetorno = Pririro_FI_RelatorioGerencial(Cabecalho_01)
                  iRetorno = Pririro_FI_RelatorioGerencial(cabecalho_02)
                  '**** Imprimindo Produtos...................................................................
                  For I As Long = 0 To Split(Produtos, " ;").Length - 1
                    iRetorno = Pririro_FI_RelatorioGerencial(Split(Produtos, " ;")(I))
                  Next
                  '**** Imprimindo Serviços...................................................................
                  For I As Long = 0 To Split(Servicos, " ;").Length - 1
                    iRetorno = Pririro_FI_RelatorioGerencial(Split(Servicos, " ;")(I))
                  Next
                  '***********************************************************************************************
                  iRetorno = Pririro_FI_RelatorioGerencial(Cabecalho_03)
                  iRetorno = Pririro_FI_RelatorioGerencial(Cabecalho_04)
                  If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Pririro_FI_RelatorioGerencial", False)
                  iRetorno = Pririro_FI_FechaRelatorioGerencial()
                  If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprimir DAV-OS - Pririro_FI_FechaRelatorioGerencial", False)
              End Select
              ' Runs after every branch of the Select, the report branch included.
              frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")
              ' An empty or non-numeric counter is replaced by 0. The value is placed unquoted
              ' into the UPDATE below, so it must be a number.
              If Not IsNumeric(Texto) Then Texto = "0"
              frm_Principal.lbl_Produto.Text = "AGUARDE... ATUALIZANDO STATUS DE IMPRESSÃO DO DAV"
              Application.DoEvents()
              ' Setting X_IMPRIMIU_DAV makes the check at the top refuse any later print of this
              ' order. The same statement stores the counter and Cd_Impressora and clears
              ' X_ALTEROU_DADO_BANCO.
              CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET X_ALTEROU_DADO_BANCO = 0, NR_DAV_GERENCIAL = " & Texto & ", X_IMPRIMIU_DAV = 1, CD_IMPRESSORA = " & Cd_Impressora & "  WHERE (CD_ORDEM = " & Codigo & ")")
              ' GravarMD5 gets the same CD_ORDEM filter right after the UPDATE, so it works on the
              ' row as just changed.
              GravarMD5(String.Format("(CD_ORDEM = {0})", Codigo), "TBL_ORDEM_SERVICO", "")
            Else
              ' Reached when the code exists but the filtered header query found no row for the
              ' logged-in company and branch. Nothing is printed and no flag is written.
              MsgBox("NENHUM DAV-OS COM O CÓDIGO SOLICITADO PARA FILIAL LOGADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
              RsWork.Close() : RsWork = Nothing : Sql = Nothing : Cabecalho_01 = Nothing : cabecalho_02 = Nothing : Produtos = Nothing : Servicos = Nothing : Cabecalho_03 = Nothing : Cabecalho_04 = Nothing
              btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
              Exit Sub
            End If
            '****************************************************************************************************************************************
            RsWork.Close() : RsWork = Nothing : Sql = Nothing : Cabecalho_01 = Nothing : cabecalho_02 = Nothing : Produtos = Nothing : Servicos = Nothing : Cabecalho_03 = Nothing : Cabecalho_04 = Nothing
            '***********************************************************************************************************************************************************************************
            '***********************************************************************************************************************************************************************************
        End With

      Else '****VERIFICANDO SE DAV JA FOI IMPORTADO.........................................................................
        ' Import path. An order whose code already appears in TBL_PDV.CD_DAV_OS is refused. The
        ' call is given 0 as its fallback value, and any result above 0 counts as already
        ' imported.
        If retornarValorConsulta(Of Integer)($"select CD_DAV_OS from TBL_PDV WHERE CD_DAV_OS = {Codigo}", 0, False) > 0 Then
          MsgBox("DAV-OS já Importado Anteriormente!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
          Codigo = Nothing : btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
          Exit Sub
        End If
        '***********************************************************************************************************************************************************************************
        If frm_Principal.lbl_Codigo_Pesquisa.Text <> "CÓDIGO PRODUTO" Then
          ' Import requires the main form's search mode label to read exactly "CÓDIGO PRODUTO";
          ' any other mode stops here.
          MsgBox("Não é possível importar DAV utilizando pesquisa por código de barras!", MsgBoxStyle.Exclamation, My.Application.Info.Title) : Codigo = Nothing : Texto = Nothing
          btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
          Exit Sub
        End If
        '***********************************************************************************************************************************************************************************
        Dim X_PermitirGerarCupom As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_PERMITIR_GERAR_CUPOM", "SEL_ORDEM_SERVICO", "(CD_ORDEM = " & txt_Codigo.Text & ") OR (CD_ORDEM_CODBARRA = '" & EAN13(txt_Codigo.Text) & "')", "", "", False)
        If Trim(X_PermitirGerarCupom) <> "" Then
          If X_PermitirGerarCupom = "True" Then
            ' Valida_Estoque_Importacao is called with the resolved code and 2 in both paths. On
            ' False, the buttons come back and the form stays open for another try.
            If Not Valida_Estoque_Importacao(Codigo, 2) Then btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True : Exit Sub
            ' On success, the box shows the resolved CD_ORDEM rather than a scanned barcode.
            ' Codigo_Pesquisado keeps that code after this form is disposed.
            txt_Codigo.Text = Codigo
            Codigo_Pesquisado = txt_Codigo.Text
          Else
            MsgBox("A T E N Ç Ã O ! ! ! " & vbNewLine & vbNewLine & "A Situação do DAV-OS NÃO permite emissão do Cupom-Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
            Exit Sub
          End If
        Else ' ****VERIFICANDO SE DAV JA FOI IMPORTADO.......................................................................................
          If Not Valida_Estoque_Importacao(Codigo, 2) Then
            btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
            Exit Sub
          End If
          txt_Codigo.Text = Codigo
          Codigo_Pesquisado = txt_Codigo.Text
        End If
        '***********************************************************************************************************************************************************************************
        '***********************************************************************************************************************************************************************************
        Texto = Nothing : Codigo = Nothing
      End If
      '***********************************************************************************************************************************************************************************
      btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
      frm_Principal.lbl_Produto.Text = "Pronto."
      Texto = Nothing : Codigo = Nothing
      ' Both paths end here. The form disposes itself, so no code placed after this call should
      ' touch its controls.
      Me.Dispose()
    Catch ex As Exception
      btn_Confirmar.Enabled = True : btn_Cancelar.Enabled = True
      ' Any unexpected error lands here, failures inside the printer branches and the report setup
      ' included. The buttons are re-enabled. The printed flag is set only if the failure came
      ' after the UPDATE.
      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub
  Private Sub frm_Importar_DAV_OS_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Try
      ' Builds the driver used by the Pririro branch. The window title gets the main form's
      ' mensagemPadraoPafNFCe text appended in parentheses when that text is not empty.
      ImpressoraECF = ImpressoraFiscal.Construir()
      If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
        Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
      End If
    Catch ex As Exception
      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub
  'Botão para Cancelar Alteração********************************************
  Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
    ' Closing disposes the form without touching Codigo_Pesquisado or the shared totals.
    Me.Dispose()
  End Sub
#End Region

#Region "Campos"
  Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
    ' Enter moves focus to the next control through a simulated Tab. Otherwise only digits,
    ' Backspace and comma are let through to the box, and every other key is marked handled and
    ' dropped.
    If e.KeyChar = Chr(13) Then
      SendKeys.Send("{TAB}")
    Else
      Select Case e.KeyChar
        Case "0"c To "9"c
          e.Handled = False
        Case Chr(Keys.Back)
          e.Handled = False
        Case ","c
          e.Handled = False
        Case Else
          e.Handled = True
      End Select
    End If
  End Sub
#End Region

#Region "Pesquisas"
  'Abrir Pesquisa...
  Private Sub btn_Pesquisa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisa.Click
    ' frm_Nome records this form as the caller before the search form opens. Localizar then reads
    ' whatever is in Codigo_Pesquisado.
    frm_Nome = Me.Name
    Centra_Pesquisa(frm_PesqOrdem_Servico, "frm_PesqOrdem_Servico")
    Localizar()
  End Sub
  'Sub para Localizar Registro...
  Private Sub Localizar()
    Try
      ' Zero means there is no code waiting, so the method does nothing.
      If Codigo_Pesquisado = 0 Then Exit Sub
      frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
      Application.DoEvents()
      '*******************************************************************************************************************************************************************************************************
      Dim Rsw As New ADODB.RecordsetClass
      Dim Sql As String = String.Empty
      With Rsw
        .ActiveConnection = CnBanco
        .CursorLocation = CursorLocationEnum.adUseClient
        ' Confirms that the code exists before showing it. This query has no company or branch
        ' filter.
        Sql = "SELECT CD_ORDEM FROM DBO.SEL_ORDEM_SERVICO WHERE (CD_ORDEM = " & Codigo_Pesquisado & ")"
        Do
          Try
            .Open(Sql, , 2, 1) : Exit Do
          Catch Excecao As Exception
            If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Excecao.Message) Then Exit Do
          End Try
        Loop
        ' Codigo_Pesquisado is cleared right after the query and before the row is checked. A
        ' later Localizar therefore never reuses the same code, even when no row was found.
        Codigo_Pesquisado = 0 : Sql = String.Empty

        If .RecordCount <= 0 Then Sql = Nothing : .Close() : Exit Sub
        ' Only a numeric CD_ORDEM is copied into the box, ready for the confirm button.
        If IsNumeric(!CD_ORDEM.Value) Then txt_Codigo.Text = !CD_ORDEM.Value
        .Close()
      End With
      '*******************************************************************************************************************************************************************************************************
      frm_Principal.st_Status.Text = "Pronto." : Sql = Nothing
    Catch ex As Exception
      Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
    End Try
  End Sub
#End Region

End Class
