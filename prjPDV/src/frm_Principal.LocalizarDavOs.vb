' Imports a service order (DAV-OS) into the current point-of-sale sale. The order's material rows
' are read first, then its service rows, and each row is sold through Vender_Item_Global. A
' discount is applied on the configured fiscal printer, and the new TBL_PDV_ITENS row is then
' updated with seller, discount and cancellation data. ObterFormaFaturamentoNfce decides which of
' the two blocks run, and it can only restrict them for NFC-e, SAT and MF-e models. Contador
' counts sale positions across both blocks, so services are numbered after materials.
' ValidarExistemItensImportadosPdv lets a caller check whether anything reached the PDV, and it
' cancels the coupon when nothing did.
Imports System.Drawing.Printing
Imports System.Management
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports Pririro
Imports BemaFiscal
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports nMivorio.SATCFe.Classes
Imports jalneMex
Imports prj_PDV.Teclado_Frm
Imports Mivorio.Configuracoes
Imports TalneTix.Bibliotecas
Imports TalneTix.Design
Imports TalneTix.Design.ViewModels
Imports TalneTix.Entities
Imports TalneTix.Enumeradores
Imports TalneTix.Module
Imports TalneTix.Utilitarios
Imports TalneTix.DBO
Imports TalneTix.Negocios
Imports TalneTix.Repositorio
Imports TalneTix.TEF
Imports TalneTix.BD
Imports Mivorio.Crypto
Imports Mivorio.Modulos
Imports Mivorio.SuporteOnline
Imports Mivorio.ViaCep
Imports nMivorio.SATCFe.Classes.Cancelamento
Imports TalneTix
Imports TalneTix.Estoque

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region " Declaração de Componentes "

#End Region

#Region " Sub's e Funções Genéricas "

    ''' <summary>
    ''' Reads Cd_DAV_OS and st_PDV.Text from form state. X_Cancelar_Pre_Venda is only passed on to
    ''' Vender_Item_Global for every row sold.
    ''' </summary>
    Private Sub LocalizarDavOs(X_Cancelar_Pre_Venda As Boolean)

        Try

            Dim Contador As Int64 = 1
            Dim Cd_TecnicoOrdem As String = 0
            Dim Vl_DescontoOrdem As String = 0

            Dim SQL As String = " SELECT CD_ORDEM, CD_TECNICO, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, CD_ITEM, VL_DESCONTO, VL_UNITARIO, VL_TOTAL, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, X_PROMOCAO, X_CANCELADO FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & Cd_DAV_OS

            ' With a zero or negative order code nothing is imported, and only the final grid
            ' reload runs.
            If Cd_DAV_OS > 0 Then

                Dim formaFaturamento = Me.ObterFormaFaturamentoNfce(TipoDocumentoImportar.OrdemServico)

                ' The materials block runs for every billing form except Servicos, so it runs for
                ' both Produtos and ProdutosServicos.
                If formaFaturamento <> FormaFaturamentoNfce.Servicos Then

                    st_Status.Text = "Aguarde... Abrindo Pesquisa Itens DAV-OS."

                    Dim sql_itens As String = String.Format("SELECT CD_ORDEM, CD_TECNICO, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, CD_ITEM, VL_DESCONTO, VL_UNITARIO, VL_TOTAL, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, X_PROMOCAO, X_CANCELADO FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = {0}", Cd_DAV_OS)

                    Dim Rst_Itens As New ADODB.Recordset

                    Try

                        Rst_Itens.ActiveConnection = ConexaoBd.CnBanco
                        ' A client-side cursor makes ADO report a real RecordCount, so the check
                        ' below can rely on it.
                        Rst_Itens.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Itens, sql_itens)

                        If Rst_Itens.RecordCount > 0 Then

                            st_Status.Text = "Aguarde... Pesquisando Itens Do DAV-OS."

                            While Not Rst_Itens.EOF

                                ' Vender_Item_Global takes no item values as arguments. The code,
                                ' quantity and unit price reach it through these text boxes, so
                                ' they must be filled before the call.
                                txt_Codigo_Barra.Text = CStr(Rst_Itens.Fields("CD_MATERIAL").Value)

                                txt_NrQuantidade.Text = CStr(Rst_Itens.Fields("NR_QUANTIDADE").Value)
                                txt_VlUnitario.Text = CStr(Rst_Itens.Fields("VL_UNITARIO").Value)

                                ' A fresh Promocao is built for each row so one row's promotion
                                ' data cannot carry into the next. Its fields are set only when
                                ' the column holds a number or a date.
                                Promocao = New Promocao()
                                X_Produto_Promocao = Rst_Itens.Fields("X_PROMOCAO").Value

                                If IsNumeric(Rst_Itens.Fields("CD_NOME_PROMOCAO").Value) Then Promocao.CodigoPromocao = CStr(Rst_Itens.Fields("CD_NOME_PROMOCAO").Value)
                                If IsDate(Rst_Itens.Fields("DT_INICIO_PROMOCAO").Value) Then Promocao.DataInicio = CStr(Rst_Itens.Fields("DT_INICIO_PROMOCAO").Value)
                                If IsDate(Rst_Itens.Fields("DT_FIM_PROMOCAO").Value) Then Promocao.DataFim = CStr(Rst_Itens.Fields("DT_FIM_PROMOCAO").Value)

                                Vender_Item_Global(X_Cancelar_Pre_Venda, False, False, 0, False, "")

                                ' These two printer models get a half-second pause after each sale
                                ' command before discount commands follow.
                                If Funcoes.Contains(Codigo_Modelo_Impressora, New Int64() {ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Urano}) Then
                                    Thread.Sleep(500)
                                End If

                                ' When X_CancelaDesconto_Item is set, the discount and seller
                                ' update are skipped for this row. The cancellation check further
                                ' down still runs.
                                If Not X_CancelaDesconto_Item Then

                                    ' In this block the order's own CD_ITEM is the key for the PDV
                                    ' row updates. The services block uses Contador instead.
                                    Nr_Item = Rst_Itens.Fields("CD_ITEM").Value

                                    If CDbl(Rst_Itens.Fields("VL_DESCONTO").Value) > 0 Then
                                        AplicarDescontoItemDavOs(Rst_Itens.Fields("VL_DESCONTO").Value)

                                        Vl_DescontoOrdem = Rst_Itens.Fields("VL_DESCONTO").Value


                                        ' The percentage is taken from the order's own totals. For
                                        ' example, a discount of 5 on a total of 50 gives 5 / 50 *
                                        ' 100 = 10.
                                        Pr_Desconto_Item = Funcoes.CalcularValorComPrecisao(CDbl(Rst_Itens.Fields("VL_DESCONTO").Value) / CDbl(Rst_Itens.Fields("VL_TOTAL").Value) * 100)

                                        st_Status.Text = "Aguarde... Atualizando Dados Item PDV."

                                        ' When the configuration marks technicians as sellers, the
                                        ' row's CD_TECNICO becomes CD_VENDEDOR. If that technician
                                        ' code is not numeric, no update is made, so the discount
                                        ' fields stay unwritten too.
                                        If retornarValorConsulta(Of Boolean)($"SELECT X_TECNICO_VENDEDOR FROM TBL_CONFIGURACOES_ORDEM_SERVICO WHERE CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", False, False) Then

                                            If IsNumeric(Rst_Itens.Fields("CD_TECNICO").Value) Then

                                                ' The commas are replaced so decimals formatted with
                                                ' a comma separator reach SQL with a dot. For
                                                ' example, 2,5 becomes 2.5.
                                                RepositorioBaseEmpresarial.ObterInstancia.Query($"UPDATE DBO.TBL_PDV_ITENS SET X_CANCELADO = {IntegerValue(Rst_Itens.Fields("X_CANCELADO"), 0)} ,CD_VENDEDOR = " & IIf(IsNumeric(Rst_Itens.Fields("CD_TECNICO").Value), Rst_Itens.Fields("CD_TECNICO").Value, "NULL") & ", VL_DESCONTO_ITEM = " & Replace(CDbl(Vl_DescontoOrdem), ",", ".") & ", PR_DESCONTO = " & Replace(CDbl(Pr_Desconto_Item), ",", ".") & " WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & Nr_Item & ")")

                                            End If

                                        Else

                                            ' The seller comes from the order header. A result of
                                            ' 0, meaning no row or no value, leaves CD_VENDEDOR
                                            ' unchanged, but the discount and cancel fields are
                                            ' still written.
                                            Dim cd_vendedor = retornarValorConsulta(Of Int32)($"SELECT CD_VENDEDOR FROM TBL_ORDEM_SERVICO WHERE CD_ORDEM = {Cd_DAV_OS}", 0, False)

                                            RepositorioBaseEmpresarial.ObterInstancia.Query($"UPDATE DBO.TBL_PDV_ITENS SET X_CANCELADO = {IntegerValue(Rst_Itens.Fields("X_CANCELADO"), 0)}, {If(cd_vendedor <> 0, $"CD_VENDEDOR ={cd_vendedor},", "")} VL_DESCONTO_ITEM = " & Replace(CDbl(Vl_DescontoOrdem), ",", ".") & ", PR_DESCONTO = " & Replace(CDbl(Pr_Desconto_Item), ",", ".") & " WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & CStr(Nr_Item) & ")")

                                        End If

                                        ' The grid and subtotal are reloaded here so the discount
                                        ' just written shows before the next row is sold.
                                        Carrega_Grid()
                                        Atualiza_SubTotal()

                                    Else

                                        st_Status.Text = "Aguarde... Atualizando Dados Item PDV."

                                        If retornarValorConsulta(Of Boolean)($"SELECT X_TECNICO_VENDEDOR FROM TBL_CONFIGURACOES_ORDEM_SERVICO WHERE CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", False, False) Then

                                            If IsNumeric(Rst_Itens.Fields("CD_TECNICO").Value) Then
                                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS SET CD_VENDEDOR = " & IIf(IsNumeric(Rst_Itens.Fields("CD_TECNICO").Value), Rst_Itens.Fields("CD_TECNICO").Value, "NULL") & " WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & Nr_Item & ")")
                                            End If

                                        Else
                                            Dim cd_vendedor = retornarValorConsulta(Of Int32)($"SELECT CD_VENDEDOR FROM TBL_ORDEM_SERVICO WHERE CD_ORDEM = {Cd_DAV_OS}", 0, False)

                                            ' The header seller is written only when it is
                                            ' positive. Otherwise the PDV row keeps whatever
                                            ' seller the sale gave it.
                                            If cd_vendedor > 0 Then RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_ITENS SET CD_VENDEDOR = " & IIf(IsNumeric(cd_vendedor), cd_vendedor, "NULL") & " WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & Nr_Item & ")")

                                        End If

                                    End If

                                End If

                                ' Rows cancelled in the order are still sold and then cancelled by
                                ' position. This keeps Contador aligned with the sale's item
                                ' numbering.
                                If Rst_Itens.Fields("X_CANCELADO").Value = True Then

                                    Cancelar_Item_Importado(CStr(Contador))

                                End If

                                Contador += 1
                                Rst_Itens.MoveNext()

                            End While

                        End If

                    Finally

                        ' The Finally closes the recordset even when a sale call throws. The
                        ' exception then reaches the outer Catch.
                        If Rst_Itens.State = ADODB.ObjectStateEnum.adStateOpen Then
                            Rst_Itens.Close()
                        End If
                        Rst_Itens = Nothing

                    End Try

                End If

                ' The services block runs for every billing form except Produtos. It keeps
                ' counting from where the materials left Contador.
                If formaFaturamento <> FormaFaturamentoNfce.Produtos Then

                    st_Status.Text = "Aguarde... Abrindo Pesquisa Serviços DAV-OS."

                    Dim sql_servicos As String = String.Format("SELECT CD_ORDEM, CD_TECNICO, CD_SERVICO, NR_QUANTIDADE, VL_UNITARIO,VL_DESCONTO,PR_DESCONTO, X_CANCELADO FROM DBO.TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = {0}", Cd_DAV_OS)

                    Dim Rst_Servicos As New ADODB.Recordset

                    Try

                        Rst_Servicos.ActiveConnection = ConexaoBd.CnBanco
                        Rst_Servicos.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Rst_Servicos, sql_servicos)

                        If Rst_Servicos.RecordCount > 0 Then

                            st_Status.Text = "Aguarde... Pesquisando Serviços Do DAV-OS."

                            While Not Rst_Servicos.EOF

                                txt_Codigo_Barra.Text = CStr(Rst_Servicos.Fields("CD_SERVICO").Value)

                                txt_NrQuantidade.Text = CStr(Rst_Servicos.Fields("NR_QUANTIDADE").Value)
                                txt_VlUnitario.Text = CStr(Rst_Servicos.Fields("VL_UNITARIO").Value)

                                Vender_Item_Global(X_Cancelar_Pre_Venda, False, False, 0, False, "")

                                If Funcoes.Contains(Codigo_Modelo_Impressora, New Int64() {ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.Urano}) Then
                                    Thread.Sleep(500)
                                End If

                                ' The discount is applied without a test here because
                                ' AplicarDescontoItemDavOs returns 0 at once for zero or negative
                                ' values.
                                AplicarDescontoItemDavOs(Rst_Servicos.Fields("VL_DESCONTO").Value)

                                If Rst_Servicos.Fields("X_CANCELADO").Value = True Then

                                    Cancelar_Item_Importado(CStr(Contador))

                                End If

                                st_Status.Text = "Aguarde... Atualizando Dados Item PDV."

                                If retornarValorConsulta(Of Boolean)($"SELECT X_TECNICO_VENDEDOR FROM TBL_CONFIGURACOES_ORDEM_SERVICO WHERE CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", False, False) Then

                                    If IsNumeric(Rst_Servicos.Fields("CD_TECNICO").Value) Then

                                        ' The PDV row is found by Contador. For example, after
                                        ' three material rows, the first service updates CD_ITEM
                                        ' 4.
                                        RepositorioBaseEmpresarial.ObterInstancia.Query($"UPDATE DBO.TBL_PDV_ITENS SET X_CANCELADO = {If(Rst_Servicos.Fields("X_CANCELADO").Value = True, 1, 0)}, CD_VENDEDOR = " & Rst_Servicos.Fields("CD_TECNICO").Value & " WHERE (CD_PDV = " & st_PDV.Text & ") AND (CD_ITEM = " & Contador & ")")

                                    End If

                                Else

                                    Dim cd_vendedor = retornarValorConsulta(Of Int32)($"SELECT CD_VENDEDOR FROM TBL_ORDEM_SERVICO WHERE CD_ORDEM = {Cd_DAV_OS}", 0, False)

                                    ' Discount values pass through FormatDecimalValue before
                                    ' entering the SQL. The seller clause is appended only when
                                    ' the header seller is positive.
                                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE DBO.TBL_PDV_ITENS SET X_CANCELADO = {0},VL_DESCONTO_ITEM = {1},PR_DESCONTO = {2} {3}  WHERE (CD_PDV = ", If(Rst_Servicos.Fields("X_CANCELADO").Value = True, 1, 0), FormatDecimalValue(Rst_Servicos.Fields("VL_DESCONTO").Value.ToString), FormatDecimalValue(Rst_Servicos.Fields("PR_DESCONTO").Value.ToString), If(cd_vendedor > 0, $",CD_VENDEDOR = {cd_vendedor}", "")) & st_PDV.Text & ") AND (CD_ITEM = " & Contador & ")")

                                End If

                                Contador += 1
                                Rst_Servicos.MoveNext()

                            End While

                        End If

                    Finally

                        If Rst_Servicos.State = ADODB.ObjectStateEnum.adStateOpen Then
                            Rst_Servicos.Close()
                        End If
                        Rst_Servicos = Nothing

                    End Try

                End If

            End If

            ' The grid is reloaded even when no order code was set, so the grid always reflects
            ' TBL_PDV_ITENS.
            Carrega_Grid()

            Contador = 0
            Cd_TecnicoOrdem = Nothing
            Vl_DescontoOrdem = Nothing


        Catch ex As Exception

            ' Any failure ends the import at the row where it happened. Earlier rows stay sold,
            ' and the error text carries the method name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The discount goes to the last grid row (Rows.Count - 1), so this must run right after that
    ''' item is sold. The return value is the discount formatted to two decimals, or 0 when nothing
    ''' was applied.
    ''' </summary>
    Private Function AplicarDescontoItemDavOs(valorDesconto As Double) As Double

        If valorDesconto <= 0 Then
            Return 0
        End If

        Select Case Codigo_Modelo_Impressora

            Case ModeloImpressora.Pririro
                ' The object-based driver receives the last row index and discount type 1 along
                ' with the amount.
                ImpressoraECF.Cupom.DescontarItem(dgv_Produtos.Rows.Count - 1, CType(1, Pririro.Fiscal.ECF.TipoAcrescimoDesconto), valorDesconto)
            Case ModeloImpressora.Daruma
                Dim Item As String = dgv_Produtos.Rows.Count - 1
                Dim tipoDesconto = "D$"
                Dim valor = Format(valorDesconto, "#,##0.00")

                ' "D$" marks a money discount rather than a percentage, and the amount is sent as
                ' text with two decimal places. A return of 1 is success; anything else is shown
                ' through the Daruma return handler.
                iRetorno = iCFLancarDescontoItem_ECF_Daruma(Item, tipoDesconto, valor)

                If iRetorno <> 1 Then

                    Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    Exit Select

                End If
            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                FiscNet_Limpa_Parametros()

                ' FiscNet has no item discount command here. The discount is sent as a negative
                ' surcharge on the item, so 5.00 goes out as -5.
                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "Cancelar", "False", 0)
                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NumItem", dgv_Produtos.Rows.Count - 1, 0)
                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorAcrescimo", valorDesconto * (-1), 9)
                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "ValorPercentual", 0, 9)
                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AcresceItemFiscal")

                ' When the return check gives True, execution leaves the Select and returns the
                ' formatted value. Otherwise the function returns 0.
                If FiscNet_Verifica_iRetorno_Impressora("Localiza DAV - DLLG2_ExecutaComando: AcresceItemFiscal", True) Then

                    Exit Select

                Else
                    Return 0
                End If

            Case ModeloImpressora.Epson
                ' Epson takes the amount in cents with no separator, so 12.5 becomes "1250". No
                ' item number is passed to this call.
                Dim Item As String = Replace(valorDesconto * 100, ",", "")
                Item = Replace(Item, ".", "")

                iRetorno = EPSON_Fiscal_Desconto_Acrescimo_Item(Item, 2, True, False)

                If iRetorno <> 0 Then
                    Call Epson_Verifica_iRetorno_Impressora("Localiza DAV - EPSON_Fiscal_Desconto_Acrescimo_Item")
                End If

                Item = Nothing

            Case ModeloImpressora.ElginX5
                Dim Item As String = dgv_Produtos.Rows.Count - 1
                Dim tipoDesconto = "D"
                Dim tipoValor = "$"
                Dim Valor As String = Format(valorDesconto, "#,##0.00")

                iRetorno = Elgin_AcrescimoDescontoItemMFD(Item, tipoDesconto, tipoValor, Valor)

                If iRetorno <> 1 Then
                    Call Elgin_Verifica_iRetorno_Impressora("Localiza DAV - Elgin_AcrescimoDescontoItemMFD")
                End If
            Case ModeloImpressora.Sweda
                Dim Item As String = dgv_Produtos.Rows.Count - 1
                Dim tipoDesconto = "D"
                Dim tipoValor = "$"
                Dim Valores As String = Format(valorDesconto, "#,##0.00")

                iRetorno = ECF_AcrescimoDescontoItemMFD(Item, tipoDesconto, tipoValor, Valores)

                If iRetorno <> 1 Then
                    Call Sweda_Verifica_iRetorno_Impressora("Localiza DAV - ECF_AcrescimoDescontoItemMFD")
                End If
            Case ModeloImpressora.PririroUsb

                Dim Item As String = dgv_Produtos.Rows.Count - 1
                Dim tipoDesconto = "D"
                Dim tipoValor = "$"
                Dim Valor As String = Format(valorDesconto, "#,##0.00")

                iRetorno = Pririro_FI_AcrescimoDescontoItemMFD(Item, tipoDesconto, tipoValor, Valor)

                If iRetorno <> 1 Then
                    Call Pririro_Verifica_iRetorno_Impressora("Localiza DAV - Pririro_FI_AcrescimoDescontoItemMFD", False)
                End If

            ' Other models, including the electronic-document ones, do nothing on a device. The
            ' discount then exists only in what the caller writes to the database.
            Case Else

        End Select

        Return Format(valorDesconto, "#,##0.00")

    End Function

    ''' <summary>
    ''' For any model other than NFC-e, SAT or MF-e, both products and services are imported.
    ''' Otherwise the order's or budget's status is looked up, then that status's NFC-e billing
    ''' type. A missing status falls back to 0, and a missing billing type falls back to
    ''' ProdutosServicos.
    ''' </summary>
    Private Function ObterFormaFaturamentoNfce(TipoDocumento As TipoDocumentoImportar) As FormaFaturamentoNfce

        If Not Funcoes.Contains(Codigo_Modelo_Impressora, New Int64() {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}) Then
            Return FormaFaturamentoNfce.ProdutosServicos
        End If

        Dim sql As String

        If TipoDocumento = TipoDocumentoImportar.OrdemServico Then
            sql = $"SELECT CD_STATUS_SITUACAO FROM TBL_ORDEM_SERVICO WHERE CD_ORDEM = {Cd_DAV_OS}"
        Else
            sql = $"SELECT CD_STATUS_SITUACAO FROM TBL_ORCAMENTOS WHERE CD_ORCAMENTO = {Cd_DAV}"
        End If

        Dim codigoStatus As Integer = retornarValorConsulta(Of Integer)(sql, 0, False)

        Dim formaFaturamento As FormaFaturamentoNfce = retornarValorConsulta(Of FormaFaturamentoNfce)($"SELECT NR_TIPO_FATURAMENTO_NFCE FROM TBL_STATUS_ORDEM_SERVICO WHERE CD_STATUS = {codigoStatus}", FormaFaturamentoNfce.ProdutosServicos, False)

        Return formaFaturamento

    End Function

    Private Function ObterTotalItensImportados() As Integer

        ' Counts every row of the current PDV in TBL_PDV_ITENS, including rows later marked as
        ' cancelled.
        Return retornarValorConsulta(Of Integer)($"SELECT COUNT(CD_PDV) FROM TBL_PDV_ITENS WHERE CD_PDV = {st_PDV.Text}", 0, False)

    End Function
    ''' <summary>
    ''' Returns True as soon as any item exists. Otherwise it shows a message matching the billing
    ''' form and cancels the coupon before returning False.
    ''' </summary>
    Private Function ValidarExistemItensImportadosPdv(FormaFaturamento As FormaFaturamentoNfce) As Boolean

        If Me.ObterTotalItensImportados() > 0 Then Return True

        Select Case FormaFaturamento

            Case FormaFaturamentoNfce.Produtos
                ' Style 64 is the information icon with only an OK button.
                MsgBox("Nenhum Produto Encontrado para ser Importado!", 64 + 0, My.Application.Info.Title)

            Case FormaFaturamentoNfce.Servicos
                MsgBox("Nenhum Serviço Encontrado para ser Importado!", 64 + 0, My.Application.Info.Title)

            Case Else
                MsgBox("Nenhum Produto ou Serviço Encontrado para ser Importado!", 64 + 0, My.Application.Info.Title)

        End Select

        ' When nothing was imported, the open coupon is cancelled so no empty sale is left
        ' pending.
        Cancelar_Cupom_Global(True, False)

        Return False

    End Function

#End Region

End Class
