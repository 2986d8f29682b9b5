' Handles the point-of-sale form's startup link to the fiscal printer, barcode and quantity entry,
' and the per-model opening of a receipt before each item is sold. Get_Comunicacao_Impressora
' loads settings, builds the shared printer object and runs the routine for the configured model.
' On Enter in the barcode box, Ler_Codigo_Material checks whole-number quantities, opens a receipt
' in the way that model needs, then calls Vender_Item_Global. Shared state lives in Variaveis
' (model code, printer object, status bytes, the NFC-e/SAT open flag). The start-sale menu's
' Enabled state decides whether an item may be sold.
Imports System.Drawing.Printing

Imports Pririro
Imports Pririro.Fiscal
Imports Pririro.Fiscal.ECF
Imports ADODB.DataTypeEnum
Imports MRG.Controls.UI
Imports nMivorio.Orcamento
Imports nMivorio.TabOrder
Imports Mivorio.Comunicacao.Impressoras.Extensions
Imports Mivorio.Comunicacao.Impressoras.Metadados
Imports Mivorio.Empresarial.Formularios
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Materiais
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Materiais

Imports Mivorio.Impressoes.Documentos
Imports Mivorio.Impressoes.Enums
Imports Mivorio.Tef
Imports Mivorio.Tef.Base

Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresaria.DBO.TiposDadosVariaveis

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    Private Sub Get_Comunicacao_Impressora(Optional X_Reconectar As Boolean = False)
        Try
            ' Reset on every call, reconnects included; only the Nenhum model case sets it back to
            ' True, and that flag picks the status text at the end.
            X_Somente_Consulta = False

            BuscarDataHoraServidor()
            CarregarFormasPagamento()
            CarregarConfiguracoesSistema()
            CarregarConfiguracoesPDV()

            VerificacoesTEF()
            BuscarInformacoesFluxograma()

            ' The printer object is built only once; later calls, such as reconnects, reuse the
            ' instance already in Variaveis.
            Variaveis.ImpressoraECF = If(Variaveis.ImpressoraECF Is Nothing,
                                         ImpressoraFiscal.Construir(),
                                         Variaveis.ImpressoraECF)

            ' A model code that matches no case runs no printer routine, but the account, tariff
            ' and Z-reduction steps below still run.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Nenhum
                    X_Somente_Consulta = True

                Case CdModeloECFPririro_MP2100
                    ObterComunicacaoInformacoesPririro(X_Reconectar)

                Case CdModeloECFDaruma_Daruma
                    ObterComunicacaoInformacoesDaruma(X_Reconectar)

                Case CdModeloECFUrano_Fiscnet, CdModeloECFElgin
                    ObterComunicacoInformacoesUranoElgin(X_Reconectar)

                Case CdModeloECFEpson
                    ObterComunicacaoInformacoesEpson(X_Reconectar)

                Case CdModeloECFElginX5
                    ObterComunicaoInformacoesElginX5(X_Reconectar)

                Case CdModeloECFSweda
                    ObterComunicacoInformacoesSweda(X_Reconectar)

                Case CdModeloECFNFCe
                    ObterInformacoesNFCE()

                Case CdModeloECFPririroUSB
                    ObterComunicacaoInformacoesPririroUSB(X_Reconectar)

                Case CdModeloSAT
                    ObterInformacoesSat()

                Case ModeloImpressora.MfeCfe
                    ObterInformacoesMFE()
            End Select

            ObterContasPDV()
            ObterTarifasEmpresa()
            ObterContaContabilServicos()
            ObterContaContabilMateriais()

            VerificarPromocaoBalanca()

            VerificarReducoesZPendentes()

            ColocarPDVModoConsulta()

            'Verifica se foi deixado um cupom aberto, e não houve a oportunidade de cancelar a venda
            'Neste caso um dialogo é mostrado ao operador de caixa, perguntando se deseja finalizar 
            'ou cancelar a venda 
            If Not Get_Cupom_Aberto(False) Then
                ExecutarAjustesFinais()
            End If

            If X_Somente_Consulta Then
                lbl_Produto.Text = "PAF-ECF SOMENTE PARA CONSULTA"
                st_Status.Text = "PAF-ECF SOMENTE PARA CONSULTA"
            Else
                lbl_Produto.Text = "PDV LIVRE"
                st_Status.Text = "Pronto."
            End If

        Catch ex As Exception
            ' This exact message is the one communication failure that closes the program; every
            ' other exception is logged through Trata_Erros and the form stays open.
            If ex.Message = "LeituraInformacoes:  Erro Comunicacao" Then
                MsgBox("ERRO DE COMUNICAÇÃO COM A IMPRESSORA A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Application.Exit()
                Return
            End If

            Me.Cursor = Cursors.Default
            ' The stack trace is logged here, while the other handlers in this form log only
            ' ex.Message.
            Trata_Erros(ex.StackTrace.ToString & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Codigo_Barra_GotFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Barra.GotFocus
        ComFocus(txt_Codigo_Barra, "Código de Barras do Produto.", 0)
    End Sub
    Private Sub cbxGerarNFPafSC_GotFocus(sender As Object, e As EventArgs) Handles cbxGerarNFPafSC.GotFocus
        ' Sending TAB moves focus straight on, so this check box is skipped during keyboard
        ' navigation.
        SendKeys.Send("{TAB}")
    End Sub
    Private Sub txt_Codigo_Barra_LostFocus(sender As Object, e As EventArgs) Handles txt_Codigo_Barra.LostFocus
        SemFocus(txt_Codigo_Barra, 1)
    End Sub
    Private Sub txt_Codigo_Barra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Codigo_Barra.KeyPress
        Try

            ' This returns without setting Handled, so the key is still typed into the box while
            ' the function panel is disabled.
            If pnl_Funcoes.Enabled = False Then
                Return

            End If

            ' While closing is not permitted and a DAV, DAV-OS or pre-sale is loaded, every key is
            ' swallowed so no barcode can be added to it.
            If Convert.ToBoolean(permiteFechamento) = False AndAlso (Cd_DAV Or Cd_DAV_OS Or Cd_Pre_Venda > 0) Then
                e.Handled = True
                Return

            End If

            If (e.KeyChar = Chr(Keys.Enter)) Then

                ' An empty or disabled box ignores Enter and only takes focus back, so no lookup
                ' or printer call happens.
                If txt_Codigo_Barra.Text.Trim = "" OrElse txt_Codigo_Barra.Enabled = False Then
                    e.Handled = False
                    txt_Codigo_Barra.Focus()
                    Return
                End If
                ' DoEvents lets the loading indicator paint before the blocking printer and
                ' database work in Ler_Codigo_Material, and lets it clear after.
                Loading_Inicia()

                Application.DoEvents()
                Ler_Codigo_Material()

                Application.DoEvents()
                Loading_Fim()

                txt_Codigo_Barra.Select()
                Application.DoEvents()
            Else
                ' Only digits and backspace get through; Keys.Back equals the backspace
                ' character's code 8, so Asc matches it. Letters, commas and other signs are
                ' dropped.
                Select Case Asc(e.KeyChar)
                    Case Asc("0") To Asc("9")
                        e.Handled = False

                    Case Keys.Back
                        e.Handled = False

                    Case Else
                        e.Handled = True

                End Select
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try

    End Sub
    Private Sub Ler_Codigo_Material()

        Try

            ' Checked again here because the method relies on its own guards and does not depend
            ' on the key handler's checks.
            If Trim(txt_Codigo_Barra.Text) = "" Then
                Return

            ElseIf pnl_Funcoes.Enabled = False Then
                Return
            End If
            X_Produto_Promocao = False

            ' Runs before any printer call, so a fractional quantity for a whole-unit product
            ' never opens a receipt.
            If Not ValidarQuantidadeQuebrada() Then
                Exit Sub
            End If

            ' Each model reads its own status to decide whether a receipt is already open. If not,
            ' it calls Abrir_Cupom_Global first and only then sells the item.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case CdModeloECFPririro_MP2100
                    Try
                        ' Refreshes the printer object's state before reading Cupom.Status, so the
                        ' open check does not rest on stale data.
                        Variaveis.ImpressoraECF.VerificarEstado()

                        If Not Variaveis.ImpressoraECF.Cupom.Status.Aberto Then
                            Abrir_Cupom_Global(False)

                        End If

                        ' If the start-sale menu is still enabled after the open attempt, the item
                        ' is not registered; the barcode box is re-enabled so the operator can
                        ' scan again.
                        If mnu_Outras_Funcoes_IniciarVenda.Enabled Then txt_Codigo_Barra.Enabled = True : Exit Sub
                        Vender_Item_Global(False, False, False, 0, False, "")

                    Catch erro As Exception
                        MsgBox("OCORREU UM FALHA!" & vbNewLine & "MOTIVO: " + erro.Message, MsgBoxStyle.Critical, My.Application.Info.Title)

                    End Try

                Case CdModeloECFDaruma_Daruma
                    Dim X_Num_Serie As String = String.Empty
                    Dim X_Status_ECF As Integer

                    ' Two spaces give the DLL a two-character buffer to fill; Val then turns the
                    ' text into a number, so a reply of "0" or " 0" compares as "0".
                    X_Num_Serie = Space(2)
                    Variaveis.iRetorno = rCFVerificarStatus_ECF_Daruma(X_Num_Serie, X_Status_ECF)
                    ' A return other than 1 only shows the DLL message; the flow still goes on to
                    ' the open and sell steps.
                    If Variaveis.iRetorno <> 1 Then
                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)

                    End If

                    X_Num_Serie = Val(X_Num_Serie)

                    If X_Num_Serie = "0" Then
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then txt_Codigo_Barra.Enabled = True : X_Num_Serie = Nothing : Exit Sub

                    Vender_Item_Global(False, False, False, 0, False, "")
                    X_Num_Serie = Nothing

                Case CdModeloECFUrano_Fiscnet, CdModeloECFElgin

                    Dim X_Retorno As String = String.Empty

                    ' Asks for the DocumentoAberto indicator; a failed query re-enables the box
                    ' and stops before anything is sold. Any answer other than "1" opens a new
                    ' receipt.
                    If Urano_ECF.FiscNet_Obtem_Retornos(X_Retorno, "Codigo Produto", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub

                    ElseIf X_Retorno <> "1" Then
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        X_Retorno = Nothing
                        Exit Sub

                    End If

                    Vender_Item_Global(False, False, False, 0, False, "")
                    X_Retorno = Nothing

                Case CdModeloECFEpson

                    ' A 90-space buffer is passed so the DLL has room to write the receipt state
                    ' into the string.
                    Dim X_Retorno As String = Space(90)
                    Variaveis.iRetorno = Epson_ECF.EPSON_Obter_Estado_Cupom(X_Retorno)
                    If Variaveis.iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Codigo Produto - EPSON_Obter_Estado_Cupom")
                    End If

                    ' A reply that trims to a single Chr(0) is treated as the printer being off,
                    ' and the method stops before opening anything.
                    If Trim(X_Retorno) = Chr(0) Then
                        MsgBox("Impressora desligada, impossível iniciar cupom.", MsgBoxStyle.Exclamation)
                        Exit Sub

                    ElseIf X_Retorno.Length > 0 Then
                        ' Only the first two characters are compared; if they are not "01" a
                        ' receipt is opened, and a failed open stops the sale.
                        If Mid(X_Retorno, 1, 2) <> "01" Then
                            If Not Abrir_Cupom_Global(False) Then
                                Exit Sub
                            End If
                        End If
                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        ' vou abrir uma nova venda e não deixar fazer o lançamento do código do material
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub
                    End If

                    Vender_Item_Global(False, False, False, 0, False, "")

                Case CdModeloECFElginX5
                    Dim X_Retorno As String = String.Empty
                    Dim X_Erro As Boolean = False

                    Variaveis.iRetorno = Elgin_ECF.Elgin_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Codigo Produto - Elgin_VerificaEstadoImpressoraStr")

                    End If

                    ' Decodes iSt1 as bit flags by subtracting each weight from the highest down.
                    ' For example, 130 gives "Fim de Papel" (130-128=2), then the cupom-aberto bit
                    ' (2-2=0). Everything but bit 2 adds text to the message shown below.
                    If Variaveis.iSt1 >= 128 Then
                        ' Fim de Papel
                        Variaveis.iSt1 = Variaveis.iSt1 - 128
                        X_Retorno += vbNewLine + " Fim de Papel"

                    End If

                    If Variaveis.iSt1 >= 64 Then
                        'Impressora com Pouco Papel
                        Variaveis.iSt1 = Variaveis.iSt1 - 64
                        X_Retorno += vbNewLine + " Impressora com Pouco Papel"

                    End If

                    If Variaveis.iSt1 >= 32 Then
                        'Erro no Relógio
                        Variaveis.iSt1 = Variaveis.iSt1 - 32
                        X_Retorno += vbNewLine + " Erro no Relógio"

                    End If

                    If Variaveis.iSt1 >= 16 Then
                        'Impressora Em erro
                        Variaveis.iSt1 = Variaveis.iSt1 - 16
                        X_Retorno += vbNewLine + " Impressora em Erro"

                    End If

                    If Variaveis.iSt1 >= 8 Then
                        'Comando não iniciado com ESC
                        Variaveis.iSt1 = Variaveis.iSt1 - 8
                        X_Retorno += vbNewLine + " Comando não iniciado com ESC"

                    End If

                    If Variaveis.iSt1 >= 4 Then
                        'Comando Inexistente
                        Variaveis.iSt1 = Variaveis.iSt1 - 4
                        X_Retorno += vbNewLine + " Comando Inexistente"

                    End If

                    If Variaveis.iSt1 >= 2 Then
                        'Cupom Aberto
                        Variaveis.iSt1 = Variaveis.iSt1 - 2
                        ' Bit 2 is the only flag that does not add text; it just records that a
                        ' receipt is already open, so no new one is opened below.
                        X_Erro = True

                    End If

                    If Variaveis.iSt1 >= 1 Then
                        'Número de Parâmetro(s) Inválido(s)
                        Variaveis.iSt1 = Variaveis.iSt1 - 1
                        X_Retorno += vbNewLine + " Número de Parâmetro(s) Inválido(s)"

                    End If

                    ' Any decoded warning is shown to the operator, but it does not stop the open
                    ' or the sale.
                    If Trim(X_Retorno) <> "" Then
                        MsgBox(X_Retorno, MsgBoxStyle.Information, My.Application.Info.Title)

                    End If

                    ' A receipt is opened whenever bit 2 was not set, even when other warning bits
                    ' were set.
                    If Not X_Erro Then
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        X_Retorno = Nothing
                        Exit Sub

                    End If

                    Vender_Item_Global(False, False, False, 0, False, "")
                    X_Retorno = Nothing

                Case CdModeloECFSweda
                    ' Unlike the Elgin branch, a status call that fails stops here, and only bit 2
                    ' of iSt1 is tested; the other bits are ignored.
                    Variaveis.iRetorno = ECF_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)
                    If Variaveis.iRetorno <> 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Codigo Produto - ECF_VerificaEstadoImpressoraMFD")
                        Exit Sub

                    ElseIf (Variaveis.iSt1 And 2) = 0 Then
                        ' Cupom Fechado
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub

                    End If

                    Vender_Item_Global(False, False, False, 0, False, "")

                Case CdModeloECFNFCe
                    ' VERIFICA SE JA FOI ABERTO PARA NÃO PEDIR 2 VEZES PARA O OPERADOR 
                    ' A INFORMAÇÃO REF AO TIPO DE NFCe
                    If (Not Variaveis.X_Cupom_Aberto_NFCE_SAT) Then
                        If Not Abrir_Cupom_Global(False) Then
                            Exit Sub
                        End If
                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub
                    End If

                    Vender_Item_Global(False, False, False, 0, False, "")

                Case CdModeloECFPririroUSB

                    Dim X_Status As Integer = 0
                    Dim X_Exibe As Integer = 0
                    Dim X_Cupom As Integer = 0
                    Dim w_ValorAcumulado As Integer = 0
                    Dim iRetorno As Integer = 0

                    ' All four values are written back by the DLL. A status of 0 or 64 opens a
                    ' receipt, and 192 or a failed call shows the device error.
                    iRetorno = Pririro_ECF.Pririro_FI_VerificaEstadoImpressoraMFD(X_Exibe, X_Status, X_Cupom, w_ValorAcumulado)
                    If iRetorno = 1 Then
                        If X_Status = 0 OrElse X_Status = 64 Then
                            Abrir_Cupom_Global(False)

                        End If

                    End If

                    If iRetorno <> 1 OrElse X_Status = 192 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Venda Item", True)

                    End If

                    ' Unlike the other branches, the barcode box is not re-enabled here; the
                    ' Finally block re-enables it.
                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        Exit Sub

                    ElseIf iRetorno = 1 OrElse
                        iRetorno = -27 Then
                        Vender_Item_Global(False, False, False, 0, False, "")

                    End If

                Case CdModeloSAT
                    If Variaveis.X_Cupom_Aberto_NFCE_SAT = False Then
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub

                    End If

                    ' For SAT and MFE the second argument is true when the unit-price box is
                    ' disabled; every other model passes False there.
                    Vender_Item_Global(False, Not txt_VlUnitario.Enabled, False, 0, False, "")

                Case ModeloImpressora.MfeCfe
                    If Variaveis.X_Cupom_Aberto_NFCE_SAT = False Then
                        Abrir_Cupom_Global(False)

                    End If

                    If mnu_Outras_Funcoes_IniciarVenda.Enabled Then
                        txt_Codigo_Barra.Enabled = True
                        Exit Sub

                    End If

                    Vender_Item_Global(False, Not txt_VlUnitario.Enabled, False, 0, False, "")

            End Select

            ' Focus goes to the barcode box first and then, if it is enabled, to the unit-price
            ' box, so the price box wins when both are enabled.
            txt_Codigo_Barra.Enabled = True
            If txt_Codigo_Barra.Enabled Then txt_Codigo_Barra.Focus()
            If txt_VlUnitario.Enabled Then txt_VlUnitario.Focus()

            st_Status.Text = "Pronto."
            lbl_Produto.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        Finally
            ' Runs on every path, including the early Exit Sub branches and caught exceptions, so
            ' the barcode box is never left disabled.
            txt_Codigo_Barra.Enabled = True
        End Try
    End Sub
    Private Function ValidarQuantidadeQuebrada() As Boolean

        Try
            'CODIGO DE VERIFICAÇÃO SOMENTE DE PRODUTOS
            'CONFIGURADOS PARA ACEITAR APENAS QUANTIDADES INTEIRAS
            Dim _material As Produto = PesquisarProduto(0)

            If Not IsNothing(_material) Then
                Dim codigoUnidade As Integer = ObterCodigoUnidade(_material.CD_MATERIAL)

                If codigoUnidade <> c_Zero AndAlso _materialRepositorio.ObterMaterialUnidade(codigoUnidade).Inteira Then
                    Dim MensagemOperacaoCancelada As String = "Produto configurado para aceitar apenas quantidades inteiras, operação cancelada."

                    ' Only the digits after the comma count. For example, "2,5" gives 5 and is
                    ' refused, while "3" and "2,00" give 0 and are accepted.
                    Dim quantidadeSplitada As Integer = ObterQuantidadeSplitada(txt_NrQuantidade.Text)

                    If quantidadeSplitada = c_Zero Then

                        Return True

                    End If

                    MsgBox(MensagemOperacaoCancelada, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Return False

                End If

            End If

            ' If an exception is logged by the handler below, the function ends without a Return
            ' and so gives False, which also stops the item from being read.
            Return True

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod().Name}", Name, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Splits on a comma and converts the second part. For example, "1,250" returns 250, and null,
    ''' empty or comma-free text returns c_Zero.
    ''' </summary>
    Private Function ObterQuantidadeSplitada(quantidade As String) As Integer
        'Verifica existencia da virgula na quantidade informada
        If Not String.IsNullOrEmpty(quantidade) Then
            Dim quantidadeSplitada = quantidade.Split(","c)

            If quantidadeSplitada.Length > 1 Then
                Return Convert.ToInt32(quantidadeSplitada(1))
            End If

        End If

        Return c_Zero
    End Function
    Private Function ObterMaterialPesquisado(textoLabelPesquisa As String, codigoMaterial As String) As Material

        Try

            Dim _material As Material = Nothing
            ' The label text picks the lookup. For balance codes only the first 12 characters are
            ' used as the material code, so "2000123000456" looks up 200012300045.
            Select Case ObterTipoPesquisa(textoLabelPesquisa)
                Case TipoPesquisarProduto.tcpCodigoBalanca
                    ' CLng throws on non-numeric text; the handler then logs it, and the function
                    ' returns Nothing because it ends without a Return.
                    _material = _materialRepositorio.BuscarMaterial(CLng(codigoMaterial.Substring(0, 12)))

                Case TipoPesquisarProduto.tcpCodigoBarras
                    _material = _materialRepositorio.BuscarMaterialPorCodigoBarra(codigoMaterial)

                Case TipoPesquisarProduto.tcpCodigoIdentificacaoProduto
                    _material = _materialRepositorio.BuscarMaterialPorCodigoIdentificacao(codigoMaterial)

                Case TipoPesquisarProduto.tcpCodigoProduto
                    _material = _materialRepositorio.BuscarMaterial(CLng(codigoMaterial))

                Case Else
                    _material = _materialRepositorio.BuscarMaterial(CLng(codigoMaterial))

            End Select

            Return _material

        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod().Name}", Name, Nothing)
        End Try

    End Function
    ''' <summary>
    ''' Maps the search-label text to a lookup type. In cases with no Return, including the empty
    ''' Catch, the result is the enum's default value.
    ''' </summary>
    Private Function ObterTipoPesquisa(codigoPesquisa As String) As TipoPesquisarProduto

        Try

            Select Case codigoPesquisa
                Case "CÓDIGO BALANÇA"
                    Return TipoPesquisarProduto.tcpCodigoBalanca

                Case "CÓDIGO BARRAS"
                    Return TipoPesquisarProduto.tcpCodigoBarras

                Case "CÓDIGO MÚLTIPLO"
                    ' For "CÓDIGO MÚLTIPLO" the length of the typed code picks the kind. Under 11
                    ' characters is an identification code. Thirteen characters starting with "2"
                    ' is a balance code. Any other length from 11 to 14 is a barcode.
                    If Len(txt_Codigo_Barra.Text) < 11 Then

                        Return TipoPesquisarProduto.tcpCodigoIdentificacaoProduto

                    ElseIf Len(txt_Codigo_Barra.Text) = 13 And Mid(txt_Codigo_Barra.Text, 1, 1) = 2 Then
                        Return TipoPesquisarProduto.tcpCodigoBalanca

                    ElseIf Len(txt_Codigo_Barra.Text) >= 11 AndAlso Len(txt_Codigo_Barra.Text) <= 14 Then
                        Return TipoPesquisarProduto.tcpCodigoBarras

                    End If

                Case "CÓDIGO PRODUTO"
                    Return TipoPesquisarProduto.tcpCodigoProduto


                Case Else

                    'se a operação for geração a partir de alguma coisa como DAV, PreVenda , não vai exibir a apalavra produto
                    If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
                        Return TipoPesquisarProduto.tcpCodigoProduto
                    End If

            End Select

        Catch
        End Try

    End Function
    Private Function ObterCodigoUnidade(codigoMaterial As String) As Integer

        Try

            Dim codigoUnidade As Integer

            ' Looks the value up as a barcode first and then as a numeric material code, calling
            ' the repository again to read CodigoUnidade. Zero means neither lookup found a
            ' material.
            If Not IsNothing(_materialRepositorio.BuscarMaterialPorCodigoBarra(codigoMaterial)) Then
                codigoUnidade = _materialRepositorio.BuscarMaterialPorCodigoBarra(codigoMaterial).CodigoUnidade

            ElseIf Not IsNothing(_materialRepositorio.BuscarMaterial(CLng(codigoMaterial))) Then
                codigoUnidade = _materialRepositorio.BuscarMaterial(CLng(codigoMaterial)).CodigoUnidade

            Else
                codigoUnidade = 0

            End If

            Return codigoUnidade
        Catch ex As Exception
            Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod().Name}", Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Only the Pririro USB model is checked. Every other model always reports no pending
    ''' Z-reduction.
    ''' </summary>
    Private Function VerificarReducaoZPendente() As Boolean

        If Variaveis.Codigo_Modelo_Impressora = CdModeloECFPririroUSB Then

            Return VerificarReducaoZPririro()

        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True to block the operation, showing why. A pending reduction is reported when the
    ''' DLL call returns nonzero and the 30-character buffer contains a "1". An already-issued one
    ''' is reported when the fiscal flags equal 44.
    ''' </summary>
    Private Function VerificarReducaoZPririro() As Boolean

        Dim Valor As String = Space(30)
        Dim Status As Integer = 0

        If Pririro_ECF.Pririro_FI_VerificaZPendente(Valor) <> 0 AndAlso Valor.Contains("1") Then

            MsgBox("REDUÇÃO Z PENDENTE! OPERAÇÃO NÃO EXECUTADA.",
                   MsgBoxStyle.Exclamation,
                   My.Application.Info.Title)

            Return True

        ElseIf Pririro_ECF.Pririro_FI_FlagsFiscais(Status) <> 0 AndAlso Status = 44 Then

            MsgBox("REDUÇÃO Z JÁ EMITIDA! OPERAÇÃO NÃO EXECUTADA.",
                   MsgBoxStyle.Exclamation,
                   My.Application.Info.Title)

            Return True

        End If

        Return False
    End Function

    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress

        ' Enter locks the quantity box and sends focus to the barcode box, so the quantity is
        ' typed before the scan and ValidarQuantidadeQuebrada then reads it from this box.
        If e.KeyChar = Chr(Keys.Enter) Then

            txt_NrQuantidade.Enabled = False
            txt_Codigo_Barra.Focus()

        End If

    End Sub
    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Quantidade do Produto.", 2)
    End Sub
    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, 3)
    End Sub
    Private Sub txt_NrQuantidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrQuantidade.Validating
        ' Runs whenever the quantity box is left, so the value is formatted before any barcode is
        ' read.
        Formata_Campos()
    End Sub

    Private Sub txt_VlPagar_GotFocus(sender As Object, e As EventArgs) Handles txt_VlPagar.GotFocus
        ComFocus(txt_VlPagar, "Valor do Pagamento.", 2)
    End Sub

    Private Sub txt_VlPagar_LostFocus(sender As Object, e As EventArgs) Handles txt_VlPagar.LostFocus
        SemFocus(txt_VlPagar, 3)
    End Sub

End Class
