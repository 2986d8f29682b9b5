' Cancels sale items on whichever fiscal printer model is configured, recalculates the cupom
' sub-total, looks up an item's CME nature code, and loads pre-sale header data into shared
' variables. Item cancellation sends the model-specific cancel command, marks the item row as
' cancelled, then reruns the stock procedures and removes that item's kardex stock and cost rows.
' The nature lookup tries several sources in order (company detail, product, subgroup, branch) and
' stops at the first one that returns a numeric code. Status text is mirrored on st_Status and
' lbl_Produto at every step so the operator sees progress.
Imports System.Management
Imports prj_PDV.Funcoes
Imports Pririro
Imports BemaFiscal
Imports System.Threading.Thread
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.DBO
Imports ConexaoBanco = Mivorio.Empresarial.DBO
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cod_Item is the item number on both the printer and TBL_PDV_ITENS; the order is printer
    ''' cancel, then database flag, then stock recalculation, so the printer has already accepted
    ''' the cancel before stock moves.
    ''' </summary>
    Private Sub Cancelar_Item_Importado(ByVal Cod_Item As String)
        Try
            Me.st_Status.Text = "Aguarde... Cancelando Item."
            Me.lbl_Produto.Text = "Aguarde... Cancelando Item."
            ' The branch is chosen by the configured printer model; models with no matching Case
            ' send nothing to a printer but still reach the database update after the Select.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    ' This branch does no sub-total lookup; a PririroException raised here is the
                    ' one error type this method catches.
                    ImpressoraECF.Cupom.CancelarItem(CShort(Cod_Item))
                    Dim Cd_ItemCancel As Integer = ImpressoraECF.Cupom.UltimoItemCancelado
                    Atualiza_SubTotal()

                Case ModeloImpressora.Daruma 'DARUMA
                    ' The item's total is read only as an existence check: a non-numeric result
                    ' skips the printer command via Exit Select, yet the code after the Select
                    ' still runs.
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS",
                                                                 "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    If Not IsNumeric(Sub_Total) Then Exit Select
                    'Começo Do Envio De Comandos
                    Dim Item_4Digitos As String
                    ' Format pads to at least three digits: "7" becomes "007", while "1234" stays
                    ' "1234".
                    Item_4Digitos = Format(CDbl(Cod_Item), "000")
                    iRetorno = iCFCancelarItem_ECF_Daruma(Item_4Digitos)
                    ' This driver signals success with 1; any other value is shown to the operator
                    ' and the method carries on.
                    If iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If
                    Atualiza_SubTotal()

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS", "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    If Not IsNumeric(Sub_Total) Then Exit Select
                    ' The parameter list is cleared first so values from an earlier FiscNet
                    ' command are not sent with this one.
                    Urano_ECF.FiscNet_Limpa_Parametros()
                    Call Urano_ECF.DLLG2_AdicionaParam(iRetorno_FiscNet, "NumItem", Cod_Item, 4)
                    Call Urano_ECF.DLLG2_ExecutaComando(iRetorno_FiscNet, "CancelaItemFiscal")
                    ' On a failed check the method returns at once, so the item is not flagged
                    ' cancelled and stock is left untouched.
                    If Not Urano_ECF.FiscNet_Verifica_iRetorno_Impressora("Cancelar Item - DLLG2_ExecutaComando: CancelaItemFiscal", True) Then Exit Sub
                    Atualiza_SubTotal()

                Case ModeloImpressora.Epson ' EPSON 
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS",
                                                                 "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    If Not IsNumeric(Sub_Total) Then Exit Select
                    Dim Item_4Digitos As String
                    Item_4Digitos = Format(CDbl(Cod_Item), "000")
                    iRetorno = EPSON_Fiscal_Cancelar_Item(Item_4Digitos)
                    ' The Epson call reports success with 0, unlike the Daruma and Sweda calls,
                    ' which report it with 1.
                    If Not iRetorno = 0 Then Call Epson_Verifica_iRetorno_Impressora("Cancelar Item - EPSON_Fiscal_Cancelar_Item")
                    Atualiza_SubTotal()

                Case ModeloImpressora.ElginX5 ' ELGIN
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS",
                                                                 "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    'Cancelar Item Generico
                    iRetorno = Elgin_CancelaItemGenerico(Cod_Item)
                    If Not iRetorno = 0 Then Call Elgin_Verifica_iRetorno_Impressora("Cancelar Item - Elgin_CancelaItemGenerico")
                    Atualiza_SubTotal()

                Case ModeloImpressora.Sweda ' SWEDA
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS",
                                                                 "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    If Not IsNumeric(Sub_Total) Then Exit Select
                    Dim Item_4Digitos As String
                    Item_4Digitos = Format(CDbl(Cod_Item), "000")
                    iRetorno = ECF_CancelaItemGenerico(Item_4Digitos)
                    If Not iRetorno = 1 Then Call Sweda_Verifica_iRetorno_Impressora("Cancelar Item - ECF_CancelaItemGenerico")
                    Atualiza_SubTotal()

                ' Electronic document models have no printer command; once the item row exists,
                ' only the sub-total is recalculated.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS",
                                                                 "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    If Not IsNumeric(Sub_Total) Then Exit Select
                    Atualiza_SubTotal()

                Case ModeloImpressora.PririroUsb ' PRIRIRO
                    Dim Sub_Total As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS", "CD_ITEM = " & Cod_Item & " AND CD_PDV = " & Me.st_PDV.Text, "", "", False)
                    ' Mid keeps the first three characters: "1234" becomes "123", while "7" is
                    ' sent unpadded as "7".
                    Dim Item_3Digitos As String = Mid(Cod_Item, 1, 3)
                    iRetorno = Pririro_FI_CancelaItemGenerico(Item_3Digitos)
                    If iRetorno <> 1 Then Call Pririro_Verifica_iRetorno_Impressora("Cancelar Item - Pririro_FI_CancelaItemGenerico", True)
                    Atualiza_SubTotal()

            End Select

            ' Runs for every model once the Select ends. CShort limits item codes to 32767; a
            ' larger code raises, and only PririroException is caught here, so any other error
            ' reaches the caller.
            ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE TBL_PDV_ITENS SET X_CANCELADO = 1 WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & CShort(Cod_Item) & ")")

            Me.st_Status.Text = "Aguarde... Pesquisando Dados Estoque."
            Me.lbl_Produto.Text = "Aguarde... Pesquisando Dados Estoque."
            ' The client-side cursor is what lets RecordCount give a usable count after the open.
            Dim rs As New ADODB.Recordset
            Dim sSQL As String = String.Empty

            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The header join supplies company, branch and launch date, which the stock
                ' procedure needs alongside the item's own ID, lot and material.
                sSQL = "SELECT DBO.TBL_PDV.CD_PDV, DBO.TBL_PDV_ITENS.CD_ID, DBO.TBL_PDV_ITENS.CD_LOTE, DBO.TBL_PDV.DT_LANCAMENTO, DBO.TBL_PDV.CD_FILIAL, DBO.TBL_PDV.CD_EMPRESA, " &
                        "DBO.TBL_PDV_ITENS.CD_MATERIAL FROM DBO.TBL_PDV INNER JOIN DBO.TBL_PDV_ITENS ON DBO.TBL_PDV.CD_PDV = DBO.TBL_PDV_ITENS.CD_PDV " &
                        "WHERE(DBO.TBL_PDV.CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & CShort(Cod_Item) & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, sSQL)
                sSQL = String.Empty
                If .RecordCount > 0 Then
                    'Calculando Estoque
                    Me.st_Status.Text = "Aguarde... Atualizando Estoque."
                    Me.lbl_Produto.Text = "Aguarde... Atualizando Estoque."
                    ' The arguments are company, the origin value 44, the PDV number, the item ID,
                    ' the launch date as yyMMdd (a launch on 5 March 2024 is sent as '240305'),
                    ' the branch and the material; the same 44 filters the kardex deletes below.
                    ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.Query("PROCEDURE_CALCULA_ESTOQUE " &
                                                                                .Fields("CD_EMPRESA").Value & ", 44," & .Fields("CD_PDV").Value & ", " & .Fields("CD_ID").Value &
                                                                                ", '" & Format(.Fields("DT_LANCAMENTO").Value, "yyMMdd") & "', " & .Fields("CD_FILIAL").Value &
                                                                                ", " & .Fields("CD_MATERIAL").Value)
                    ' A lot-controlled item has a numeric CD_LOTE; a null or blank lot skips the
                    ' lot recalculation.
                    If IsNumeric(.Fields("CD_LOTE").Value) Then
                        Me.st_Status.Text = "Aguarde... Atualizando Estoque - Lote."
                        ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CALCULA_ESTOQUE_LOTES " & .Fields("CD_LOTE").Value & ", " & .Fields("CD_MATERIAL").Value)
                    End If

                    Me.st_Status.Text = "Aguarde... Atualizando Estoque - KE."
                    ' Kardex rows are matched by origin 44, the PDV number as the launch and the
                    ' item number, so only the cancelled item's movements are deleted.
                    ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " & vbTab & vbTab &
                                                        "WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & st_PDV.Text & ") AND (CD_ITEM = " & CShort(Cod_Item) & ")")
                    Me.st_Status.Text = "Aguarde... Atualizando Estoque - KC."
                    ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " & vbTab & vbTab &
                                                        "WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & st_PDV.Text & ") AND (CD_ITEM = " & CShort(Cod_Item) & ")")
                End If
                .Close()
            End With
            rs = Nothing
            ' The success message is shown even when no item row was found and no stock step ran.
            Me.st_Status.Text = "Estoque Atualizado Com Sucesso."
            Me.lbl_Produto.Text = "Estoque Atualizado Com Sucesso."
            sSQL = Nothing
        Catch NErr As Pririro.PririroException
            ' Only Pririro driver errors are caught; database and conversion errors propagate to
            ' the caller.
            MsgBox(NErr.Message)
            Me.st_Status.Text = "Problemas ao Atualizar o Estoque!"
            Me.lbl_Produto.Text = "Problemas ao Atualizar o Estoque!"
        End Try
    End Sub


    ''' <summary>
    ''' Only prepares input: it enables and focuses the quantity box and changes no quantity itself.
    ''' </summary>
    Public Sub Alterar_Quantidade()
        Try
            Me.st_Status.Text = "Informe a Quantidade."
            Me.lbl_Produto.Text = "Informe a Quantidade."
            Me.txt_NrQuantidade.Enabled = True
            Me.txt_NrQuantidade.Focus()

        Catch NErr As Exception
            Trata_Erros(NErr.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Each printer branch of the cancel routine calls this after its command; the fields are
    ''' formatted only after CalcularTotalCupom(True) has run.
    ''' </summary>
    Public Sub Atualiza_SubTotal()
        Try
            Me.st_Status.Text = "Aguarde... Atualizando SubTotal."
            Me.lbl_Produto.Text = "Aguarde... Atualizando SubTotal."
            CalcularTotalCupom(True)
            Formata_Campos()
            Me.st_Status.Text = "SubTotal Atualizado."
            Me.lbl_Produto.Text = "SubTotal Atualizado."
        Catch NErr As Exception
            Trata_Erros(NErr.Message & vbNewLine & _
                       "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Me.st_Status.Text = "Problemas ao Atualizar SubTotal!"
            Me.lbl_Produto.Text = "Problemas ao Atualizar SubTotal!"

        End Try
    End Sub

    ''' <summary>
    ''' natureza is late-bound, so its CD_CME_DUF and DS_CME members are resolved at run time. The
    ''' result is True only for a non-null row whose CD_CME_DUF is numeric; each output is
    ''' overwritten only when its source field is not Nothing, so a null description leaves the
    ''' caller's Ds_CME as it was.
    ''' </summary>
    Private Function VerificarInformacoesNatureza(natureza As Object, ByRef Cd_CME As Object, ByRef Ds_CME As Object) As Boolean
        If Not natureza Is Nothing AndAlso IsNumeric(natureza.CD_CME_DUF) Then
            If Not natureza.CD_CME_DUF Is Nothing Then
                Cd_CME = natureza.CD_CME_DUF
            End If
            If Not natureza.DS_CME Is Nothing Then
                Ds_CME = natureza.DS_CME
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Cd_CodBarra is a barcode when X_Barras is True, otherwise a material code; Cd_CME and Ds_CME
    ''' come back filled from the first source that yields a numeric code.
    ''' </summary>
    Private Sub Busca_Natureza(ByVal Cd_CodBarra As String, ByRef Cd_CME As String, ByRef Ds_CME As String, ByVal X_Barras As Boolean)
        Try
            Dim query As String = String.Empty
            ' A blank code skips every lookup and leaves both outputs unchanged.
            If Not Trim(Cd_CodBarra) = "" Then
                Me.st_Status.Text = "Aguarde... Buscando CME - DET. EMPRESA."
                Me.lbl_Produto.Text = "Aguarde... Buscando CME - DET. EMPRESA."
                ' DS_CME_DUF is aliased DS_CME because the helper reads DS_CME; the code itself
                ' comes from CD_CME_DUF. Doubling single quotes keeps the code inside the SQL
                ' literal: O'X is sent as 'O''X'.
                query = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_FUF, DS_CME_DUF AS DS_CME " &
                           "FROM DBO.SEL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = '" & Replace(Cd_CodBarra, "'", "''") & "' AND CD_EMPRESA = " & Variaveis.Codigo_Empresa
                ' The company-level detail is tried first and takes precedence over product,
                ' subgroup and branch settings.
                If VerificarInformacoesNatureza(
                        ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query), Cd_CME, Ds_CME) Then
                    Exit Sub
                End If

                ' When the company lookup gave nothing, Cd_CME still holds the caller's value; a
                ' non-zero value there ends the search and keeps that code.
                If CDbl(Cd_CME) <> 0 Then Exit Sub
                    Me.st_Status.Text = "Aguarde... Buscando CME - PRODUTO."
                    Me.lbl_Produto.Text = "Aguarde... Buscando CME - PRODUTO."
                    ' The inner join to TBL_CME means a product whose CD_CME_DUF has no matching
                    ' CME row returns nothing here, and the search falls through to the subgroup.
                    query = $"SELECT DBO.TBL_MATERIAIS.CD_MATERIAL, DBO.TBL_MATERIAIS.CD_CME_DUF, DBO.TBL_CME.DS_CME " &
                            $"FROM DBO.TBL_MATERIAIS INNER JOIN DBO.TBL_CME ON DBO.TBL_MATERIAIS.CD_CME_DUF = DBO.TBL_CME.CD_CME " &
                            $"WHERE {If(X_Barras = True, "DBO.TBL_MATERIAIS.CD_CODBARRA = '" & Replace(Cd_CodBarra, "'", "''") & "'",
                                       "DBO.TBL_MATERIAIS.CD_MATERIAL = '" & Replace(Cd_CodBarra, "'", "''") & "'")} "
                    If VerificarInformacoesNatureza(
                            ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query), Cd_CME, Ds_CME) Then
                        Exit Sub
                    End If

                    Me.st_Status.Text = "Aguarde... Buscando CME - SUBGRUPO."
                    Me.lbl_Produto.Text = "Aguarde... Buscando CME - SUBGRUPO."
                    ' The left join still returns the subgroup's code when no TBL_CME row matches,
                    ' with DS_CME null, so the description is kept as it was.
                    query = $"Select DBO.TBL_MATERIAIS.CD_MATERIAL, DBO.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF, DBO.TBL_CME.DS_CME " &
                            $"FROM DBO.TBL_MATERIAIS INNER JOIN DBO.TBL_MATERIAIS_SUBGRUPO On DBO.TBL_MATERIAIS.CD_SUBGRUPO = DBO.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO " &
                            $"LEFT OUTER JOIN DBO.TBL_CME On DBO.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF = DBO.TBL_CME.CD_CME " &
                            $"WHERE {If(X_Barras = True, "DBO.TBL_MATERIAIS.CD_CODBARRA = '" & Replace(Cd_CodBarra, "'", "''") & "'",
                                       "DBO.TBL_MATERIAIS.CD_MATERIAL = '" & Replace(Cd_CodBarra, "'", "''") & "'")}"
                    If VerificarInformacoesNatureza(
                            ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query), Cd_CME, Ds_CME) Then
                        Exit Sub
                    End If

                    Me.st_Status.Text = "Aguarde... Buscando Natureza - FILIAL."
                    Me.lbl_Produto.Text = "Aguarde... Buscando Natureza - FILIAL."
                    ' The branch setting is the last fallback and does not depend on the item,
                    ' only on Codigo_Filial.
                    query = "SELECT DBO.TBL_EMPRESAS_FILIAIS.CD_CME_DUF, DBO.TBL_CME.DS_CME " &
                                "FROM DBO.TBL_EMPRESAS_FILIAIS LEFT OUTER JOIN DBO.TBL_CME ON DBO.TBL_EMPRESAS_FILIAIS.CD_CME_DUF = DBO.TBL_CME.CD_CME " &
                                "WHERE DBO.TBL_EMPRESAS_FILIAIS.CD_FILIAL = " & Codigo_Filial & ""
                    If VerificarInformacoesNatureza(
                            ConexaoBanco.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query), Cd_CME, Ds_CME) Then
                        Exit Sub
                    End If

            End If
            ' This message also appears when every source failed and the outputs were left
            ' unchanged.
            Me.st_Status.Text = "Pequisa Natureza CME Efetuada."
            Me.lbl_Produto.Text = "Pequisa Natureza CME Efetuada."

        Catch NErr As Exception
            Me.st_Status.Text = "Problemas na Pequisa Natureza CME!"
            Me.lbl_Produto.Text = "Problemas na Pequisa Natureza CME!"
            Trata_Erros(NErr.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the customer, payment, seller, discount and surcharge globals from the pre-sale header
    ''' identified by Cd_Pre_Venda.
    ''' </summary>
    Private Sub Get_Dados_Pre_Venda()
        Try
            Me.st_Status.Text = "Aguarde... Buscando Dados Cabeçalho Pré-Venda."
            Me.lbl_Produto.Text = "Aguarde... Buscando Dados Cabeçalho Pré-Venda."
            Dim rs As New ADODB.Recordset
            Dim sSQL As String = String.Empty

            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                sSQL = "SELECT CD_VENDEDOR, CD_CLIENTE, DS_CLIENTE, CD_FORMA_PAGAMENTO, VL_DESCONTO, VL_ACRESCIMO, " &
                        "DS_UF_CLIENTE FROM DBO.SEL_PDV_PRE_VENDA WITH (NOLOCK) " &
                        "WHERE CD_PRE_VENDA = " & Cd_Pre_Venda
                ' The open is retried for as long as Get_DeadLock returns True for the error; any
                ' other result ends the loop and leaves the recordset as it is.
                While True
                    Try
                        .Open(sSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit While
                    Catch NErr As Exception
                        If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, NErr.Message) Then
                            Exit While
                        End If
                    End Try
                End While
                sSQL = String.Empty
                ' With no matching pre-sale the shared variables keep their previous values.
                If .RecordCount > 0 Then
                    Variaveis.Cd_Cliente = .Fields("CD_CLIENTE").Value
                    Variaveis.Ds_Cliente = .Fields("DS_CLIENTE").Value
                    Variaveis.DS_UF_Entidade = .Fields("DS_UF_CLIENTE").Value
                    Variaveis.Cd_Forma_Pagamento = .Fields("CD_FORMA_PAGAMENTO").Value
                    Variaveis.Cd_Vendedor = .Fields("CD_VENDEDOR").Value
                    Vl_Desconto_Importado = .Fields("VL_DESCONTO").Value
                    Vl_Acrescimo_Importado = .Fields("VL_ACRESCIMO").Value
                    ' The imported surcharge is also used as the freight value, so both hold the
                    ' same amount.
                    Vl_Frete = Vl_Acrescimo_Importado
                End If

                .Close()
            End With
            rs = Nothing
            sSQL = Nothing

        Catch NErr As Exception
            Trata_Erros(NErr.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
