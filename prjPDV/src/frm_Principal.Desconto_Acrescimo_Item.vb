' Handles discounts and surcharges at the point of sale: entering or cancelling them on a single
' item, cancelling them for the whole coupon, and refreshing stock for a sold item. The four item
' methods all follow one pattern. Each rejects a zero subtotal or a disabled product panel, asks
' the configured fiscal printer whether a coupon is open, then tags Variaveis.frm_Nome, opens a
' shared dialog and refreshes the grid and totals. The two coupon-level methods need the opposite
' panel state and no recorded payment, and they zero the stored amount in TBL_PDV before
' recalculating. Sale and product codes that arrive as text pass through Numero_Sql before they
' are put into SQL, and every method reports failures through Trata_Erros instead of rethrowing.
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recalculates stock for one item of a sale and stamps the material's last sale date. An
    ''' invalid sale or product code throws from Numero_Sql before any query runs, so nothing is
    ''' written in that case.
    ''' </summary>
    Private Sub Atualiza_Estoque(ByVal Cd_PDV As String, Cd_Item As Integer, ByVal Cod_Produto As String)
        Try
            ' In license-only mode no stock work is done at all, not even the status message.
            If Variaveis.X_Controla_Apenas_Licenca Then
                Exit Sub
            End If
            st_Status.Text = "AGUARDE... PESQUISANDO DADOS ESTOQUE."
            ' Both codes are reparsed before any SQL is built and overwrite the parameters, so
            ' later concatenations use the normalized form; for example " 0042 " becomes "42".
            Cd_PDV = Numero_Sql(Cd_PDV)
            Cod_Produto = Numero_Sql(Cod_Produto)
            Dim Lista As List(Of ProdutoEstoque)
            ' Joins the sale header to its items, filtered by sale and item number, to get the
            ' company, branch, launch date, item row id, lot and material needed by the stock
            ' calls below.
            Lista = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of ProdutoEstoque)("SELECT DBO.TBL_PDV.CD_PDV, DBO.TBL_PDV_ITENS.CD_ID, DBO.TBL_PDV_ITENS.CD_LOTE, DBO.TBL_PDV.DT_LANCAMENTO, DBO.TBL_PDV.CD_FILIAL, DBO.TBL_PDV.CD_EMPRESA, DBO.TBL_PDV_ITENS.CD_MATERIAL FROM DBO.TBL_PDV INNER JOIN DBO.TBL_PDV_ITENS ON DBO.TBL_PDV.CD_PDV = DBO.TBL_PDV_ITENS.CD_PDV WHERE(DBO.TBL_PDV.CD_PDV = " & Cd_PDV & ") AND (CD_ITEM = " & Cd_Item & ")")
            ' A Nothing or empty result ends the method quietly with no stock update and no error.
            If Lista IsNot Nothing Then
                For Each Dr In Lista
                    st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE."
                    ' Arguments in order: company, the fixed value 44, sale code, item row id, the
                    ' sale date as six-digit yyMMdd text in quotes, branch and product code. The
                    ' stock procedure runs once per returned row.
                    Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " & Dr.CD_EMPRESA & ", 44," & Cd_PDV & ", " & Dr.CD_ID & ", '" & Format(Dr.DT_LANCAMENTO, "yyMMdd") & "', " & Dr.CD_FILIAL & ", " & Cod_Produto)
                    ' The lot value is put into the procedure call unquoted, so the lot procedure
                    ' runs only when CD_LOTE reads as a number. An empty or non-numeric lot skips
                    ' it.
                    If IsNumeric(Dr.CD_LOTE) Then
                        st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - LOTE."
                        Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & Dr.CD_LOTE & ", " & Cod_Produto)
                    End If
                    st_Status.Text = "AGUARDE... ATUALIZANDO DATA ÚLTIMA VENDA."
                    ' The material is taken from the Cod_Produto argument, not from
                    ' Dr.CD_MATERIAL, so every row updates the same material with that row's
                    ' launch date.
                    Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_MATERIAIS SET DT_ULTIMA_VENDA = '" & Format(Dr.DT_LANCAMENTO, "yyMMdd") & "' WHERE CD_MATERIAL = " & Cod_Produto)
                    ' Runs after the update, with a filter that matches the UPDATE's WHERE clause;
                    ' if either changes, keep the two in step.
                    GravarMD5(String.Format("CD_MATERIAL = {0}", Cod_Produto), "TBL_MATERIAIS", "")
                Next
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' Any failure, including an invalid code from Numero_Sql, also leaves
            ' X_CancelaDesconto_Item set to True; nothing in this method sets it back.
            X_CancelaDesconto_Item = True
        End Try
    End Sub

    ''' <summary>
    ''' Parses with NumberStyles.Integer in the invariant culture, which allows only surrounding
    ''' whitespace and a leading sign, then returns the canonical digits. For example, " 0042 "
    ''' gives "42" and "-7" gives "-7". "12a", "1.5", Nothing and values beyond the Long range throw
    ''' ArgumentException.
    ''' </summary>
    Private Shared Function Numero_Sql(ByVal Valor As String) As String
        Dim Numero As Long
        If Not Long.TryParse(Valor, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, Numero) Then
            Throw New ArgumentException("VALOR NUMÉRICO INVÁLIDO.")
        End If
        ' Returning the reformatted Long instead of the input means only digits and an optional
        ' minus sign ever reach the SQL text.
        Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Opens the item-discount dialog only when there is a positive subtotal, the product panel is
    ''' enabled and the fiscal printer reports an open coupon. Each failed check leaves through Exit
    ''' Sub without a message of its own. Once the dialog call returns, the total label, grid and
    ''' coupon total are refreshed in that order.
    ''' </summary>
    Private Sub Desconto_Item()
        Dim iEstado As Integer, Retorno As String
        Try
            ' CDbl reads the label in the current culture; text that isn't a number throws and is
            ' reported by the Catch. A zero or negative subtotal means there is nothing to
            ' discount.
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = False Then Exit Sub
            ' There is no Case Else, so a printer model not listed here gets no open-coupon check
            ' and goes straight to the dialog.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'BEMA
                    If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto = False Then Exit Sub
                Case ModeloImpressora.Daruma 'DARUMA_FS600/2100
                    ' A two-character buffer the status call fills in. Val then turns it into a
                    ' number, so "01" and "1 " both become "1" and pass, while "0 " becomes "0"
                    ' and exits.
                    Retorno = Space(2)
                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(Retorno, iEstado)
                    ' A return other than 1 is handed to the display helper, and processing
                    ' continues only when that helper returns True.
                    If Variaveis.iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then Exit Sub
                    End If
                    Retorno = Val(Retorno)
                    If Retorno <> "1" Then
                        Retorno = Nothing : iEstado = 0
                        Exit Sub
                    Else
                        Retorno = Nothing : iEstado = 0
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                    Retorno = String.Empty
                    ' Reads the DocumentoAberto indicator into Retorno. The call failing, or any
                    ' value other than "1", ends the method here.
                    If Urano_ECF.FiscNet_Obtem_Retornos(Retorno, "Desconto_Item", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then Exit Sub
                    If Retorno <> "1" Then
                        Retorno = Nothing
                        Exit Sub
                    End If
                Case ModeloImpressora.Epson 'EPSON
                    ' A 56-character buffer for the coupon state; only its first two characters
                    ' are checked, and they must be "01".
                    Retorno = Space(56)
                    Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(Retorno)
                    ' A non-zero return is reported, but execution still reaches the "01" test
                    ' below, and that test decides whether to go on.
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Desconto_Item - EPSON_Obter_Estado_Cupom")
                    If Mid(Retorno, 1, 2) <> "01" Then
                        Retorno = Nothing
                        Exit Sub
                    End If
                    Retorno = Nothing
                Case ModeloImpressora.ElginX5 'Elgin 
                    'VERIFICA DOCUMENTO ABERTO
                    Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Elgin_Verifica_iRetorno_Impressora("Desconto_Item - Elgin_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    ' iSt1, like iAck, iSt2 and iSt3, is not declared in this method, so it keeps
                    ' whatever the last status call wrote into it. Here it must be 2 or 66 to
                    ' continue.
                    If iSt1 <> 2 And iSt1 <> 66 Then Exit Sub
                Case ModeloImpressora.Sweda 'SWEDA
                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Desconto_Item - ECF_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    ' This model continues only when iSt1 is exactly 2.
                    If iSt1 <> 2 Then Exit Sub
                Case ModeloImpressora.PririroUsb 'BEMA MP-4000 TH FI MFD
                    Dim Estado_Cupom As Integer
                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Estado_Cupom)
                    ' The helper's result, not iRetorno compared directly, decides whether to go
                    ' on.
                    If Not Pririro_Verifica_iRetorno_Impressora("Desconto Item - Pririro_FI_FlagsFiscais", True) Then Exit Sub
                    ' Only flag values 33, 35, 37 and 39 let the discount proceed; any other value
                    ' exits.
                    If Estado_Cupom <> 33 And Estado_Cupom <> 35 And Estado_Cupom <> 37 And Estado_Cupom <> 39 Then
                        Estado_Cupom = Nothing
                        Exit Sub
                    End If
                    Estado_Cupom = Nothing
            End Select
            ' Set before the dialog opens to record which operation opened it. The _Desconto_Item
            ' suffix is what tells this path apart from Acrescimo_Item, which uses the same form.
            Variaveis.frm_Nome = Me.Name & "_Desconto_Item"
            ' These captions are the only setup that differs from Acrescimo_Item for the shared
            ' form.
            frm_Descontos_Acrescimo_Item.lbl_Valor.Text = "DESCONTO DO VALOR DO ITEM"
            frm_Descontos_Acrescimo_Item.Text = "VALOR DESCONTO ITEM"
            Centra_Pesquisa_Sem_Maximizar(frm_Descontos_Acrescimo_Item)
            ' Resets the total label to the subtotal before recalculating; for example, a subtotal
            ' of 1234.5 shows as 1,234.50 under an en-US culture.
            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text), "#,##0.00")
            Carrega_Grid()
            ' The grid is reloaded first and the coupon total recalculated after it; all four item
            ' methods keep this order.
            CalcularTotalCupom(True)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same gate as Desconto_Item, including the same printer checks and accepted states,
    ''' then opens the shared dialog with surcharge captions and the _Acrescimo_Item tag.
    ''' </summary>
    Private Sub Acrescimo_Item()
        Dim iEstado As Integer, Retorno As String
        Dim Estado_Cupom As Integer
        Try
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = False Then Exit Sub
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'BEMA
                    If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto = False Then Exit Sub
                Case ModeloImpressora.Daruma 'DARUMA_FS600/2100
                    Retorno = Space(2)
                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(Retorno, iEstado)
                    If Variaveis.iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then Exit Sub
                    End If
                    Retorno = Val(Retorno)
                    ' After Val, only "1" means the coupon is open; "0" or any other value exits.
                    If Retorno <> "1" Then Exit Sub
                    Retorno = Nothing : iEstado = 0
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                    Retorno = String.Empty
                    If Urano_ECF.FiscNet_Obtem_Retornos(Retorno, "Acrescimo_Item", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then Exit Sub
                    If Retorno <> "1" Then Exit Sub
                Case ModeloImpressora.Epson 'EPSON
                    Retorno = Space(56)
                    Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(Retorno)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Acrescimo_Item - EPSON_Obter_Estado_Cupom")
                    ' As in Desconto_Item, only a state buffer starting with "01" lets the
                    ' surcharge go on.
                    If Mid(Retorno, 1, 2) <> "01" Then Exit Sub
                    Retorno = Nothing
                Case ModeloImpressora.ElginX5 'Elgin 
                    'VERIFICA DOCUMENTO ABERTO
                    Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Elgin_Verifica_iRetorno_Impressora("Acrescimo_Item - Elgin_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 And iSt1 <> 66 Then Exit Sub
                Case ModeloImpressora.Sweda 'SWEDA
                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Acrescimo_Item - ECF_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 Then Exit Sub
                Case ModeloImpressora.PririroUsb 'BEMA MP-4000 TH FI MFD
                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Estado_Cupom)
                    If Not Pririro_Verifica_iRetorno_Impressora("Acrescimo Item - Pririro_FI_FlagsFiscais", True) Then Exit Sub
                    ' Accepts the same four flag values as Desconto_Item: 33, 35, 37 and 39.
                    If Estado_Cupom <> 33 And Estado_Cupom <> 35 And Estado_Cupom <> 37 And Estado_Cupom <> 39 Then Exit Sub
                    Estado_Cupom = Nothing
            End Select
            ' Tags the shared dialog with the _Acrescimo_Item suffix so the surcharge path can be
            ' told apart from the discount path.
            Variaveis.frm_Nome = Me.Name & "_Acrescimo_Item"
            frm_Descontos_Acrescimo_Item.lbl_Valor.Text = "ACRÉSCIMO DO VALOR DO ITEM"
            frm_Descontos_Acrescimo_Item.Text = "VALOR ACRÉSCIMO ITEM"
            Centra_Pesquisa_Sem_Maximizar(frm_Descontos_Acrescimo_Item)
            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text), "#,##0.00")
            Carrega_Grid()
            CalcularTotalCupom(True)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same gate as Desconto_Item but opens frm_Cancela_Descontos_Acrescimo_Item instead,
    ''' with a caption and the _Cancela_Desconto_Item tag asking for the item whose discount is to
    ''' be removed.
    ''' </summary>
    Private Sub Cancela_Desconto_Item()
        Dim iEstado As Integer, Retorno As String
        Dim Estado_Cupom As Integer
        Try
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = False Then Exit Sub
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'BEMA
                    If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto = False Then Exit Sub
                Case ModeloImpressora.Daruma 'DARUMA_FS600/2100
                    Retorno = Space(2)
                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(Retorno, iEstado)
                    If Variaveis.iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then Exit Sub
                    End If
                    ' Val normalizes the two-character status, so "01" compares equal to "1".
                    Retorno = Val(Retorno)
                    If Retorno <> "1" Then
                        Retorno = Nothing : iEstado = 0
                        Exit Sub
                    Else
                        Retorno = Nothing : iEstado = 0
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                    Retorno = String.Empty
                    If Urano_ECF.FiscNet_Obtem_Retornos(Retorno, "Cancela Desconto Item", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then Exit Sub
                    If Retorno <> "1" Then
                        Retorno = Nothing
                        Exit Sub
                    End If
                Case ModeloImpressora.Epson 'EPSON
                    Retorno = Space(56)
                    Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(Retorno)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Cancela Desconto Item - EPSON_Obter_Estado_Cupom")
                    If Mid(Retorno, 1, 2) <> "01" Then
                        Retorno = Nothing
                        Exit Sub
                    End If
                    Retorno = Nothing
                Case ModeloImpressora.ElginX5 'Elgin
                    Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Elgin_Verifica_iRetorno_Impressora("Cancela Desconto Item - Elgin_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 And iSt1 <> 66 Then Exit Sub
                Case ModeloImpressora.Sweda 'SWEDA
                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Cancela Desconto Item - ECF_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 Then Exit Sub
                Case ModeloImpressora.PririroUsb 'BEMA MP-4000 TH FI MFD 
                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Estado_Cupom)
                    If Not Pririro_Verifica_iRetorno_Impressora("Cancela Desconto Item - Pririro_FI_FlagsFiscais", True) Then Exit Sub
                    ' Only 33, 35 or 37 pass here; 39, which Desconto_Item and Acrescimo_Item
                    ' accept, exits.
                    If Estado_Cupom <> 33 And Estado_Cupom <> 35 And Estado_Cupom <> 37 Then
                        Estado_Cupom = Nothing
                        Exit Sub
                    End If
                    Estado_Cupom = Nothing
            End Select
            ' The tag is set before the cancel dialog opens, and the same form serves both kinds
            ' of cancellation.
            Variaveis.frm_Nome = Me.Name & "_Cancela_Desconto_Item"
            frm_Cancela_Descontos_Acrescimo_Item.Text = "ITEM A CANCELAR O DESCONTO"
            Centra_Pesquisa_Sem_Maximizar(frm_Cancela_Descontos_Acrescimo_Item)
            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text), "#,##0.00")
            Carrega_Grid()
            CalcularTotalCupom(True)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Cancela_Desconto_Item, but with the surcharge caption and the
    ''' _Cancela_Acrescimo_Item tag on the same cancel form.
    ''' </summary>
    Private Sub Cancela_Acrescimo_Item()
        Dim iEstado As Integer, Retorno As String
        Dim Estado_Cupom As Integer
        Try
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = False Then Exit Sub
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro 'BEMA
                    If Variaveis.ImpressoraECF.VerificarEstado().CupomFiscalAberto = False Then Exit Sub
                Case ModeloImpressora.Daruma 'DARUMA_FS600/2100
                    Retorno = Space(2)
                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(Retorno, iEstado)
                    If Variaveis.iRetorno <> 1 Then
                        If Not DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno) Then Exit Sub
                    End If
                    Retorno = Val(Retorno)
                    If Retorno <> "1" Then
                        Retorno = Nothing : iEstado = 0
                        Exit Sub
                    Else
                        Retorno = Nothing : iEstado = 0
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FISCNET
                    Retorno = String.Empty
                    If Urano_ECF.FiscNet_Obtem_Retornos(Retorno, "Cancela Acrescimo Item", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then Exit Sub
                    If Retorno <> "1" Then Exit Sub
                Case ModeloImpressora.Epson 'EPSON
                    Retorno = Space(56)
                    Variaveis.iRetorno = EPSON_Obter_Estado_Cupom(Retorno)
                    If Variaveis.iRetorno <> 0 Then Epson_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - EPSON_Obter_Estado_Cupom")
                    If Mid(Retorno, 1, 2) <> "01" Then Exit Sub
                    Retorno = Nothing
                Case ModeloImpressora.ElginX5 'Elgin
                    Variaveis.iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Elgin_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - Elgin_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 And iSt1 <> 66 Then Exit Sub
                Case ModeloImpressora.Sweda 'SWEDA
                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        If Not Sweda_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - ECF_VerificaEstadoImpressoraMFD") Then Exit Sub
                    End If
                    If iSt1 <> 2 Then Exit Sub
                Case ModeloImpressora.PririroUsb 'BEMA MP-4000 TH FI MFD
                    Variaveis.iRetorno = Pririro_FI_FlagsFiscais(Estado_Cupom)
                    If Not Pririro_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - Pririro_FI_FlagsFiscais", True) Then Exit Sub
                    ' As in Cancela_Desconto_Item, 39 is not accepted here.
                    If Estado_Cupom <> 33 And Estado_Cupom <> 35 And Estado_Cupom <> 37 Then
                        Estado_Cupom = Nothing
                        Exit Sub
                    End If
                    Estado_Cupom = Nothing
            End Select
            ' This suffix is the only thing besides the caption that separates this path from
            ' Cancela_Desconto_Item on the shared form.
            Variaveis.frm_Nome = Me.Name & "_Cancela_Acrescimo_Item"
            frm_Cancela_Descontos_Acrescimo_Item.Text = "ITEM A CANCELAR O ACRÉSCIMO"
            Centra_Pesquisa_Sem_Maximizar(frm_Cancela_Descontos_Acrescimo_Item)
            lbl_VlTotal_Venda.Text = Format(CDbl(lbl_VlSubTotal_Venda.Text), "#,##0.00")
            Carrega_Grid()
            CalcularTotalCupom(True)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the coupon-level discount. It runs only while the product panel is disabled, the
    ''' reverse of the item methods, and only before any payment has been recorded.
    ''' </summary>
    Private Sub Cancela_Desconto_Total_Cupom()
        Try
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = True Then Exit Sub
            ' A non-numeric Vl_Desconto is treated as 0 so the comparison below can't fail on
            ' conversion; the database update is then skipped.
            If IsNumeric(Vl_Desconto) = False Then Vl_Desconto = 0
            'VERIFICA SE ESTÁ TOTALIZADO COM MAIS DE UMA FORMA DE PAGAMENTO.
            If Nr_Pagamento_Utilizados > 0 Then
                ' The test is Nr_Pagamento_Utilizados > 0, so a single recorded payment already
                ' blocks the cancellation.
                MsgBox("IMPOSSÍVEL CANCELAR O DESCONTO!" & vbNewLine & "O CUPOM FISCAL ESTÁ TOTALIZADO" & vbNewLine & "COM MAIS DE UMA FORMA DE PAGAMENTO.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' vbDefaultButton2 makes No the default answer, so pressing Enter leaves the discount
            ' in place.
            If MsgBox("DESEJA CANCELAR O DESCONTO?", vbDefaultButton2 + vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            If Vl_Desconto > 0 Then
                ' The sale code comes from the status bar text; if it isn't a number, Numero_Sql
                ' throws here before the update, and the Catch reports it.
                Dim Cd_PDV As String = Numero_Sql(st_PDV.Text)
                Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_DESCONTO = 0 WHERE CD_PDV = " & Cd_PDV)
                ' The hash is recorded after the update, keyed on the same CD_PDV filter the
                ' UPDATE uses.
                GravarMD5(String.Format("CD_PDV = {0}", Cd_PDV), "TBL_PDV", "")
                ' The in-memory value is cleared only after the database write. Re-enabling the
                ' menu then lets a new discount be given.
                Vl_Desconto = "0"
                mnu_Outras_Funcoes_Desconto.Enabled = True
            End If
            ' Recalculates and shows the amount to pay even when no discount was stored.
            ' "Standard" formats it with grouping and two decimals in the current culture.
            txt_VlPagar.Text = Format(CalcularTotalCupom(True), "Standard")
            lbl_Produto.Text = "Desconto Cancelado!"
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The same flow as Cancela_Desconto_Total_Cupom, applied to Vl_Acrescimo and the VL_ACRESCIMO
    ''' column.
    ''' </summary>
    Private Sub Cancela_Acrescimo_Total_Cupom()
        Try
            If CDbl(lbl_VlSubTotal_Venda.Text) <= 0 Then Exit Sub
            If pnl_Dados_Produto.Enabled = True Then Exit Sub
            ' A non-numeric Vl_Acrescimo is treated as 0, so the > 0 test skips the database
            ' write.
            If IsNumeric(Vl_Acrescimo) = False Then Vl_Acrescimo = 0
            'VERIFICA SE ESTÁ TOTALIZADO COM MAIS DE UMA FORMA DE PAGAMENTO.
            If Nr_Pagamento_Utilizados > 0 Then
                ' Any recorded payment, even a single one, blocks the cancellation, because the
                ' test is > 0.
                MsgBox("IMPOSSÍVEL CANCELAR O ACRÉSCIMO!" & vbNewLine & "O CUPOM FISCAL ESTÁ TOTALIZADO" & vbNewLine & "COM MAIS DE UMA FORMA DE PAGAMENTO.", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' No is the default button here as well.
            If MsgBox("DESEJA CANCELAR O ACRÉSCIMO?", vbDefaultButton2 + vbQuestion + vbYesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            If Vl_Acrescimo > 0 Then
                ' An invalid PDV code throws before the UPDATE runs, so the stored surcharge and
                ' Vl_Acrescimo stay as they were.
                Dim Cd_PDV As String = Numero_Sql(st_PDV.Text)
                Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_ACRESCIMO = 0 WHERE CD_PDV = " & Cd_PDV)
                ' The hash is recorded after the update, keyed on the same filter.
                GravarMD5(String.Format("CD_PDV = {0}", Cd_PDV), "TBL_PDV", "")
                Vl_Acrescimo = "0"
                ' Clearing the surcharge enables the surcharge menu again, which giving one disabled.
                mnu_Outras_Funcoes_Acrescimos.Enabled = True
            End If
            ' The payable total is refreshed whether or not a surcharge was stored.
            txt_VlPagar.Text = Format(CalcularTotalCupom(True), "Standard")
            lbl_Produto.Text = "Acréscimo Cancelado!"
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
