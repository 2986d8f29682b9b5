' Cancels a point-of-sale coupon's effects across finance, stock and linked sales documents, and
' also holds a direct-print helper and a permission loader. Cancelar_Financeiro_Cupom deletes the
' coupon's daily cash entries and receivable titles, and can close Stone orders. Cancelar_Estoque
' reverses each item's stock movements with origin code 44 and then tries to write a trail to
' TBL_LOG. Cancelar_Dados_Vinculados_Cupom calls the financial cancellation and marks the linked
' pre-sale, DAV or service order with status 4. Every routine reports progress through
' frm_Principal's labels, runs its queries on the shared ConexaoBd.CnBanco or
' RepositorioBaseEmpresarial instance, and sends errors to Trata_Erros.
Imports Pririro
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports System.Text
Imports Mivorio.Empresarial.Negocios.Integracoes.Stone
Imports Mivorio.Empresarial.DBO

Partial Module Procedures
#Region "Cancelar_Financeiro_Cupom"

  ''' <summary>
  ''' EXECUTA O CANCELAMENTO DO FINANCEIRO REFERENTE AUMA NOTA FISCAL
  ''' </summary>
  ''' <param name="Cd_PDV">IDENTIFICADOR DO NUMERO DA NOTA FISCAL</param>
  ''' <param name="Formulario">NOME DO FORMULARIO QUE ESTA REALIZANDO A CHAMADA DO MODULO</param>
  Public Sub Cancelar_Financeiro_Cupom(ByVal Cd_PDV As String,
                                       ByVal Formulario As Form)

    ' Only PririroException is handled here. Other errors reach the caller. No transaction wraps
    ' these steps, so deletions already run stay in place.
    Try
      ' Cd_PDV is concatenated unquoted into every WHERE clause below, so a non-numeric value
      ' returns here before any status text changes or any query runs.
      If Not IsNumeric(Cd_PDV) Then
        Exit Sub
      End If

      Dim strSQL As String = ""
      Dim vlr_entrada As String = ""

      frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO STATUS DO LANÇAMENTO."
      frm_Principal.lbl_Produto.Text = "AGUARDE... ATUALIZANDO STATUS DO LANÇAMENTO."
      ' Blocks the calling thread for one second before the next status text replaces this one.
      System.Threading.Thread.Sleep(1000) 'AGUARDA 1 SEGUNDOS

      frm_Principal.st_Status.Text = "AGUARDE... EXCLUINDO INFORMAÇÕES FINANCEIRAS."
      frm_Principal.lbl_Produto.Text = "AGUARDE... EXCLUINDO INFORMAÇÕES FINANCEIRAS."

      'EXCLUI INFORMAÇÕES DA TABELA DE - TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS
      Dim Tb_Lancamento_Diario As New ADODB.Recordset
      With Tb_Lancamento_Diario
        .ActiveConnection = ConexaoBd.CnBanco
        ' A client-side cursor makes RecordCount return the real row count, which the check below
        ' relies on.
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

        strSQL = "SELECT CD_LANCAMENTO, VL_ENTRADA " &
                 "FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " &
                 "WHERE CD_PDV = " & Cd_PDV
        Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Tb_Lancamento_Diario, strSQL)
        strSQL = String.Empty

        If .RecordCount > 0 Then

          frm_Principal.st_Status.Text = "AGUARDE... CANCELANDO LANÇAMENTOS DIÁRIOS."

          ' Each row deleted below passes its own VL_ENTRADA to Atualiza_Saldo_Dia_Sangria.
          Do While Not .EOF
            ' The value is read from the client-side copy of the row, so it is still available
            ' after the matching database row is deleted. The loop keeps walking the rows fetched
            ' when the recordset was opened.
            vlr_entrada = .Fields("VL_ENTRADA").Value
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                                                            "DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " &
                                                            "WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)

            ' The day's withdrawal balance is adjusted only for positive entries, and only while
            ' Vl_Solicitar_Sangria is above zero. For example, an entry of 50.00 calls
            ' Atualiza_Saldo_Dia_Sangria("50.00", "CANCELAMENTO_CUPOM"), but an entry of 0 or a
            ' zero setting skips the call.
            If CDec(vlr_entrada) > 0 Then
              If Variaveis.Vl_Solicitar_Sangria > 0 Then
                Atualiza_Saldo_Dia_Sangria(vlr_entrada, "CANCELAMENTO_CUPOM")
              End If
            End If
            .MoveNext()

          Loop

        End If

        Tb_Lancamento_Diario.Close()
        Tb_Lancamento_Diario = Nothing
      End With

      'CANCELA O CONTAS A RECEBER
      frm_Principal.st_Status.Text = "AGUARDE... CANCELANDO CONTAS A RECEBER."

      ' The count is taken once, before the loop. Each pass looks up one CD_LANCAMENTO with the
      ' same filter and deletes it, so the next lookup finds a remaining title. With 3 titles the
      ' loop runs 0 to 2. With none it runs 0 To -1, which makes no passes. If a lookup returns a
      ' non-numeric value, that pass deletes nothing.
      For i = 0 To CInt(CDbl(CStr(Funcoes.Busca_Count("TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & Cd_PDV))) - 1)
        Dim strTitulo_AReceber As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_FINANCEIRO_TITULOS_ARECEBER", "CD_PDV = " & Cd_PDV, "", "", False)
        If IsNumeric(strTitulo_AReceber) Then
          ' Installments are removed before their parent title, matched on the title's
          ' CD_LANCAMENTO.
          Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", CLng(strTitulo_AReceber))

          RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                          "DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                          "WHERE CD_LANCAMENTO = " & strTitulo_AReceber)
        End If

      Next

      Dim Tb_FormaPagto As New ADODB.Recordset
      Dim strSQLFormaPagto As String = String.Empty
      Dim codigoModoIntegracao As String = String.Empty

      With Tb_FormaPagto
        .ActiveConnection = ConexaoBd.CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

        'busca todas as formas pagamentos
        strSQL = "SELECT " &
                 " *  " &
                 "FROM " &
                 "DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS " &
                 "WHERE " &
                 "DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS.CD_PDV = " & Cd_PDV

        Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, "", Tb_FormaPagto, strSQL)

        strSQL = String.Empty

        ' Only the first payment row is examined. If its CD_FORMA_PAGAMENTO is configured as POS
        ' TEF, the Stone orders of this coupon are closed.
        If .RecordCount > 0 Then

          If BuscarConfiguracaoIntegracaoStone(CInt(Tb_FormaPagto.Fields("CD_FORMA_PAGAMENTO").Value)) Then

            ' The service is built with company, branch and user from Variaveis, converted to
            ' Integer, plus the coupon code and the PDV origin.
            Dim stoneServico As New IntegracaoStoneServico(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial), RepositorioBaseEmpresarial.ObterInstancia, CInt(Cd_PDV), CInt(Variaveis.Codigo_Usuario), OrigemPagamento.PDV)
            stoneServico.FechamentoPedidosPDV(CInt(Cd_PDV))

          End If

        End If
      End With

      Tb_FormaPagto.Close()
      Tb_FormaPagto = Nothing
      ' A final sweep by CD_PDV removes any receivable title that the per-title loop left in
      ' place.
      RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Cd_PDV)

    Catch ex As PririroException
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Returns True only when the payment method exists and its TefPos flag is set. An unknown code
  ''' returns False.
  ''' </summary>
  Private Function BuscarConfiguracaoIntegracaoStone(codigoFormaPagamento As Int32) As Boolean

    Dim repositorio = New FinanceiroRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
    Dim formaPagamento As FormaPagamento = repositorio.ObterFormaPagamento(codigoFormaPagamento)

    If formaPagamento Is Nothing Then
      Return False
    End If

    Return formaPagamento.TefPos

  End Function

#End Region

#Region "Cancelar_Estoque"

  ''' <summary>
  ''' CANCELA AS SAIDAS DE ESTOQUE DO MODULO DE PDV
  ''' </summary>
  ''' <param name="Cd_PDV">IDENTIFICADOR DO NUMERO DO CUPOM FISCAL</param>
  ''' <param name="Formulario">NOME DO FORMULARIO QUE ESTA REALIZANDO A CHAMADA DO MODULO</param>
  Public Sub Cancelar_Estoque(ByVal Cd_PDV As String,
                              ByVal Formulario As Form)

    ' This guard sits outside the Try, so a non-numeric code skips the Finally block and writes no
    ' log row.
    If Not IsNumeric(Cd_PDV) Then
      Exit Sub
    End If

    ' Declared before the Try so that the Finally block can still read whatever was collected.
    Dim logSql As New StringBuilder

    Try

      Dim strSQL As String = ""

      frm_Principal.st_Status.Text = "AGUARDE... CANCELANDO ESTOQUE."

      ' Returns one row per coupon item. Each row carries header data (company, branch, date)
      ' together with the item's lot, warehouse and material.
      strSQL = "SELECT DBO.TBL_PDV.CD_PDV, DBO.TBL_PDV_ITENS.CD_ID, DBO.TBL_PDV_ITENS.CD_LOTE, " &
               "DBO.TBL_PDV_ITENS.CD_ALMOXARIFADO, DBO.TBL_PDV.DT_LANCAMENTO, " &
               "DBO.TBL_PDV.CD_FILIAL, DBO.TBL_PDV.CD_EMPRESA, DBO.TBL_PDV_ITENS.CD_MATERIAL " &
                    "FROM DBO.TBL_PDV INNER JOIN " &
                    "DBO.TBL_PDV_ITENS ON DBO.TBL_PDV.CD_PDV = DBO.TBL_PDV_ITENS.CD_PDV " &
                    "WHERE(DBO.TBL_PDV.CD_PDV = " & Cd_PDV & ")"

      Dim produtosCancelar As List(Of ProdutoCancelar) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoCancelar)(strSQL)

      ' The log opens with the item count, for example "Tb_Estoque3|" for three items.
      logSql.Append(String.Format("Tb_Estoque{0}|", produtosCancelar.Count))

      For Each prodCancelar In produtosCancelar

        ' For each item, the stock procedure is called with the company, origin 44, the coupon,
        ' the item CD_ID, the date formatted as six-digit yyMMdd text, the branch and the
        ' material. It runs before the ledger deletions below.
        frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE."

        'ATUALIZA O ESTOQUE
        RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " & prodCancelar.CD_EMPRESA & ", 44," &
                        prodCancelar.CD_PDV & ", " &
                        prodCancelar.CD_ID & ", '" &
                        Format(prodCancelar.DT_LANCAMENTO, "yyMMdd") & "', " &
                        prodCancelar.CD_FILIAL & ", " &
                        prodCancelar.CD_MATERIAL)

        frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - KE."

        ' The ledger deletes filter only by origin 44 and the coupon, not by item. The first
        ' item's pass removes all matching rows, and later passes find none.
        RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                        "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                        " WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & Cd_PDV & ")")

        frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - KC."

        RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                        "DBO.TBL_MATERIAIS_KARDEX_CUSTO " &
                        "    WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & Cd_PDV & ")")

        ' Lot handling applies only to items with a numeric CD_LOTE. It deletes the coupon's lot
        ' ledger rows and then recalculates stock for that lot and material.
        If IsNumeric(prodCancelar.CD_LOTE) Then

          frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - LOTE."

          RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                          "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES " &
                          "WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & Cd_PDV & ")")

          RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & prodCancelar.CD_LOTE & ", " & prodCancelar.CD_MATERIAL)

        End If

        ' The warehouse branch mirrors the lot branch. It runs only when CD_ALMOXARIFADO is
        ' numeric, and recalculates for that warehouse and material.
        If IsNumeric(prodCancelar.CD_ALMOXARIFADO) Then

          frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - ALMOXARIFADO."

          RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM " &
                          "DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO " &
                          "WHERE (CD_ORIGEM = 44) And (CD_LANCAMENTO = " & Cd_PDV & ") ")

          RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & prodCancelar.CD_ALMOXARIFADO & ", " & prodCancelar.CD_MATERIAL)

        End If


        ' Appends one segment per item, for example
        ' "CD_LANCAMENTO1500|CD_ID7|CD_PDV1500|CD_MATERIAL42|".
        logSql.Append(String.Format("CD_LANCAMENTO{0}|", Cd_PDV))
        logSql.Append(String.Format("CD_ID{0}|", prodCancelar.CD_ID))
        logSql.Append(String.Format("CD_PDV{0}|", prodCancelar.CD_PDV))

        logSql.Append(String.Format("CD_MATERIAL{0}|", prodCancelar.CD_MATERIAL))

      Next

    Catch ex As PririroException

      ' Only PririroException is caught. Any other error skips this line, but the Finally block
      ' still writes the log collected so far.
      logSql.Append(String.Format("Exception:{0}", ex.ToString))

      ' Items processed before the failure keep their stock changes, because no transaction spans
      ' the loop.
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)

    Finally

      Dim dadosAtuais As String

      Try

        ' The log is cut to its first 2000 characters before single quotes are doubled for the SQL
        ' literal. A 2500-character log keeps 2000 characters, plus one extra character for each
        ' quote it contains. The user and form columns are written as 0.
        dadosAtuais = "insert into TBL_LOG(CD_USUARIO, CD_CHAVE_TABELA,   CD_FORMULARIO, DS_FORMULARIO,             DS_NOMEFORM, DT_LOG,    DS_CAMPO, DS_DADOS_ATUAIS,       DS_DADOS_ANTERIORES, DS_TABELA) values " &
                      String.Format("    (0,		   {0},          0,		     'PDV_Cancelar_Estoque()',  '',          GETDATE(), '',       '{1}',	 '',				  '')", Cd_PDV, logSql.ToString.Substring(0, Math.Min(2000, logSql.Length)).Replace("'", "''"))

        ' The empty Catch below swallows any failure of this insert, so the Finally block does not
        ' raise from logging.
        RepositorioBaseEmpresarial.ObterInstancia.Query(dadosAtuais)

      Catch ex As Exception

      End Try

    End Try

  End Sub

#End Region

#Region "Cancelar_Dados_Vinculados_Cupom"

  ''' <summary>
  ''' Reads the coupon's linked pre-sale, DAV and service-order codes, cancels its finances through
  ''' Get_Financeiro_Cancelar_Cupom, and then sets status 4 and standalone status -1 on each linked
  ''' document found. When nfce is False, the coupon row itself is updated only if it has no linked
  ''' document.
  ''' </summary>
  Public Sub Cancelar_Dados_Vinculados_Cupom(ByVal Cod_PDV As String, ByVal Formulario As Form, ByVal Optional nfce As Boolean = False)

    Try

      If Not IsNumeric(Cod_PDV) Then
        Exit Sub
      End If

      Dim strCodPre_Venda As String = ""
      Dim strCodDAV As String = ""
      Dim strCodDAV_OS As String = ""

      'RECUPERANDO AS INFORMAÇÕES DO PDV
      Dim Tb_Documento As New ADODB.Recordset
      Dim strSQL As String = ""

      With Tb_Documento
        .ActiveConnection = ConexaoBd.CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' The filter also matches the current printer. A coupon recorded under another printer
        ' returns no row, so all three codes stay empty.
        strSQL = "SELECT " &
                 "CD_PRE_VENDA, CD_DAV, CD_DAV_OS " &
                 "FROM DBO.TBL_PDV " &
                 "WITH (NOLOCK) " &
                 "WHERE CD_PDV = " & Cod_PDV & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora

        ' If the open fails, Get_DeadLock decides whether to retry. Returning False leaves the
        ' loop without an open recordset.
        Do
          Try
            .Open(strSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            Exit Do
          Catch ex As Exception
            If Not Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, ex.Message) Then
              Exit Do
            End If
          End Try
        Loop

        strSQL = String.Empty

        If .RecordCount > 0 Then

          If Not IsDBNull(.Fields("CD_PRE_VENDA").Value) Then
            strCodPre_Venda = .Fields("CD_PRE_VENDA").Value
          End If

          If Not IsDBNull(.Fields("CD_DAV").Value) Then
            strCodDAV = .Fields("CD_DAV").Value
          End If

          If Not IsDBNull(.Fields("CD_DAV_OS").Value) Then
            strCodDAV_OS = .Fields("CD_DAV_OS").Value
          End If

        End If

        .Close()
      End With

      Try

        ' Finances are cancelled first, inside the inner Try, so a failure there skips every
        ' status update below and is reported once.
        Call Get_Financeiro_Cancelar_Cupom(Cod_PDV)

        'CANCELA A PRÉ-VENDA
        If IsNumeric(strCodPre_Venda) Then

          frm_Principal.st_Status.Text = "Aguarde... Cancelando Pré-Venda."
          frm_Principal.lbl_Produto.Text = "Aguarde... Cancelando Pré-Venda."

          ' Unlike the DAV and service-order branches, this update is not followed by a GravarMD5
          ' call.
          RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_PRE_VENDA = " & strCodPre_Venda)

        End If

        'CANCELA O DAV
        If IsNumeric(strCodDAV) Then

          frm_Principal.st_Status.Text = "Aguarde... Cancelando DAV."
          frm_Principal.lbl_Produto.Text = "Aguarde... Cancelando DAV."

          RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORCAMENTO = " & strCodDAV)
          ' Records the MD5 for the updated row, identified by its filter text and table, right
          ' after each update.
          GravarMD5(String.Format("CD_ORCAMENTO = {0}", strCodDAV), "TBL_ORCAMENTOS", "")

        End If

        'CANCELA O DAV-OS
        If IsNumeric(strCodDAV_OS) Then

          frm_Principal.st_Status.Text = "Aguarde... Cancelando DAV-OS."
          frm_Principal.lbl_Produto.Text = "Aguarde... Cancelando DAV-OS."

          RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_ORDEM = " & strCodDAV_OS)
          GravarMD5(String.Format("CD_ORDEM = {0}", strCodDAV_OS), "TBL_ORDEM_SERVICO", "")

        End If

        ' The three tests use And, so all of them are evaluated. For example, a coupon with DAV 10
        ' and nfce False leaves TBL_PDV unchanged, while the same coupon with nfce True marks it
        ' with status 4.
        If (Not IsNumeric(strCodDAV_OS) And Not IsNumeric(strCodDAV) And Not IsNumeric(strCodPre_Venda)) OrElse nfce Then

          frm_Principal.st_Status.Text = "Aguarde... Cancelando Cupom Fiscal."
          frm_Principal.lbl_Produto.Text = "Aguarde... Cancelando Cupom Fiscal."

          RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_PDV = " & Cod_PDV)
          GravarMD5(String.Format("CD_PDV = {0}", Cod_PDV), "TBL_PDV", "")

        End If

      Catch ex As Exception
        Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
      End Try

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
    End Try

  End Sub

#End Region

#Region " Imprimir_Direto"

  ''' <summary>
  ''' IMPRIME DIRETAMENTE NA IMPRESSORA DE NOTA FISCAL CONFIGURADA
  ''' </summary>
  Public Sub Imprimir_Direto()

    Try
      Dim pd As New Printing.PrintDocument
      pd.PrinterSettings.PrinterName = Variaveis.Ds_Impressora_NF
      ' If Ds_Impressora_NF names no installed printer, nothing prints and sbImprimir_Direto keeps
      ' its content.
      If pd.PrinterSettings.IsValid Then
        AddHandler pd.PrintPage, New Printing.PrintPageEventHandler(AddressOf Imprimir_Direto_PrintPage)
        Call pd.Print()
      End If
    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' IMPRIME NA FONTE E TAMANHO ESPECIFICADO
  ''' </summary>
  Private Sub Imprimir_Direto_PrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

    ' DrawString takes the horizontal position first, so the text starts at 1 unit from the left
    ' and 5 units from the top.
    Dim x As Single = 5
    Dim y As Single = 1
    Dim Margem As Single = ev.MarginBounds.Top

    Dim Fonte = New System.Drawing.Font("Times New Roman", 8)

    ev.Graphics.DrawString(Variaveis.sbImprimir_Direto.ToString(), Fonte, System.Drawing.Brushes.Black, y, x, New StringFormat)

    ' Everything is drawn on a single page. The buffer is then replaced, so the next
    ' Imprimir_Direto call starts empty.
    ev.HasMorePages = False
    Variaveis.sbImprimir_Direto = New System.Text.StringBuilder
  End Sub

#End Region

#Region " Get_Permissao_Usuario"

  ''' <summary>
  ''' CARREGA AS PERMISSOES DE ACESSO PARA O USUARIO LOGADO
  ''' </summary>
  ''' <param name="TbPermissoes">RECORDSET COM TODAS AS PERMISSOES DE ACESSO DO USUARIO</param>
  ''' <param name="Formulario">FORMULARIO PARA IDENTIFICACAO DA CHAMADA DO METODO</param>
  Public Sub Get_Permissao_Usuario(ByRef TbPermissoes As ADODB.Recordset,
                                   ByVal Formulario As Form)

    Try
      ' A new Recordset always replaces whatever the caller passed in by reference.
      TbPermissoes = New ADODB.Recordset

      frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."

      Dim strWhere As String = ""
      Dim strsql As String = ""

      With TbPermissoes
        .ActiveConnection = ConexaoBd.CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' A numeric Cod_Grupo_Usuario selects group permissions. Otherwise the permissions of the
        ' individual user are read. In both branches, X_Permissoes_Usuario_por_Filial switches to
        ' the views that are also filtered by company and branch.
        If IsNumeric(Variaveis.Cod_Grupo_Usuario) Then

          strWhere = "(DS_NOMEFORM = '" & Formulario.Name & "') AND (CD_GRUPO = " & Variaveis.Cod_Grupo_Usuario & ")"

          If .State = 1 Then
            .Close()
          End If

          If Not Variaveis.X_Permissoes_Usuario_por_Filial Then
            strsql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO WHERE " & strWhere

          Else
            strWhere = strWhere & " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"
            strsql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO_FILIAIS WHERE " & strWhere

          End If

          Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, TbPermissoes, strsql)

          strsql = String.Empty

          If .RecordCount > 0 Then
            ' The read-only suffix is decided from the first row only, and only when all three
            ' flags are False. IndexOf returns -1 when the suffix is absent, and it also returns 0
            ' when the title starts with it, so both cases append it.
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
              If Formulario.Text.IndexOf(" - SOMENTE LEITURA") <= 0 Then
                Formulario.Text = Formulario.Text & " - SOMENTE LEITURA"
              End If
            End If
          End If

        Else
          ' The per-user lookup uses the same view choice and read-only rule as the group branch,
          ' keyed by CD_CODUSUARIO.
          strWhere = "(DS_NOMEFORM = '" & Formulario.Name & "') AND (CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & ")"

          If .State = 1 Then
            .Close()
          End If

          If Not Variaveis.X_Permissoes_Usuario_por_Filial Then
            strsql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE " & strWhere

          Else
            strWhere = strWhere & " AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ") AND (CD_FILIAL = " & Variaveis.Codigo_Filial & ")"
            strsql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_FILIAIS WHERE " & strWhere

          End If

          Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, TbPermissoes, strsql)

          strsql = String.Empty

          If .RecordCount > 0 Then
            If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
              If Formulario.Text.IndexOf(" - SOMENTE LEITURA") <= 0 Then
                Formulario.Text = Formulario.Text & " - SOMENTE LEITURA"
              End If
            End If
          End If

        End If
      End With

    Catch ex As Exception
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
    End Try
  End Sub

#End Region

End Module
