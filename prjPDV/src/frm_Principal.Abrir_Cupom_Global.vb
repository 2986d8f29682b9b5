' Opens a new sale receipt on the fiscal device chosen by Codigo_Modelo_Impressora, then registers
' it and prepares the sale screen. Abrir_Cupom_Global first reloads defaults and clears per-sale
' discount, payment and TEF state. It stops with a message if the printer's account and history
' codes, clock check or ECF configuration fail. It can then collect the customer's CPF/CNPJ from a
' dialog or the pin pad, opens the receipt through the model's driver and builds the sale box and
' header. A second Select on the same model reads back whether a receipt is open, plus serial,
' grand total, counters and date, which feed CadastrarCupom and Ultimo_Cupom. Pre-sale, DAV and
' DAV OS data are fetched before that read-back and located into the sale after registration.
Imports System.Data.Common
Imports System.Reflection
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports Pririro.Fiscal.ECF
Imports Caliburn.Micro
Imports MRG.Controls.UI
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports SummaryDataGrid

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True after the normal path and also after most early exits that show a message or
    ''' reset the import data, so True alone does not mean a receipt was opened. It returns False in
    ''' three cases: the pin pad read fails, the Epson status reads 00, or the outer Catch handles
    ''' an exception, because that Catch never assigns the result. X_Cancelar_Pre_Venda suppresses
    ''' the CPF prompt and is passed on to the pre-sale, DAV and DAV OS lookups near the end.
    ''' </summary>
    Public Function Abrir_Cupom_Global(X_Cancelar_Pre_Venda As Boolean) As Boolean

        ' These three strings are filled by the read-back Select and passed to CadastrarCupom.
        ' vDataHora ends up as formatted date and time. vContadorCupom holds the receipt counter.
        ' vNrFab holds whatever the model's branch reads into it, which in the Urano/Fiscnet,
        ' Epson, ElginX5 and Sweda branches is a counter value. iInfo receives the fiscal flags
        ' for PririroUsb.
        Dim vDataHora, vNrFab, vContadorCupom As String, iInfo As Integer

        Try

            ' Runs before every check below. The checks read module-level settings such as
            ' Codigo_Conta_Corrente, Codigo_Modelo_Impressora and Cd_Cliente.
            Call Get_Dados_Padrao()

            ' Per-sale state left by the previous receipt is cleared before any validation. Even
            ' when the method exits early, the TEF advance flag, carnê flag, start-of-sale CNPJ
            ' flag and quantity-discount collections start empty.
            X_Adiantamento_TEF = False

            gerouCarne = False

            X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False

            listaProdutosDescontoQuantidade.Clear()

            observacaoDescontoQuantidade.Clear()

            ' The quantity-discount total is zeroed together with its product list, observation
            ' list and dictionary, so no discount from an earlier sale carries into this receipt.
            valorDescontoItemQuantidade = 0

            listaProdutosDescontoDicionario.Clear()

            ' Each of the four printer account and history codes must be numeric. An empty or text
            ' value names the missing setting and exits with True before any device call. The
            ' checks run in a fixed order, so one attempt reports only the first missing code.
            If Not IsNumeric(Codigo_Conta_Corrente) Then
                MsgBox("Código Conta Corrente Da Impressora PDV Não Configurada!" & vbCrLf & "Verifique Cadastro Da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Abrir_Cupom_Global = True
                Exit Function
            End If

            If Not IsNumeric(Codigo_Conta_Suprimento_CTB) Then
                MsgBox("Código Conta Contábil de Suprimento da Impressora PDV Não Configurada!" & vbCrLf & "Verifique Cadastro Da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Abrir_Cupom_Global = True
                Exit Function
            End If

            If Not IsNumeric(Codigo_Hitorico) Then
                MsgBox("Código Do Histórico Contábil Da Impressora PDV Não Configurada!" & vbCrLf & "Verifique Cadastro Da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Abrir_Cupom_Global = True
                Exit Function
            End If

            If Not IsNumeric(Codigo_Conta_CTB) Then
                MsgBox("Código Da Conta Contábil Da Impressora PDV Não Configurada!" & vbCrLf & "Verifique Cadastro Da Impressora [Menu / Faturamento / Cadastros / Impressoras - PDV]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Abrir_Cupom_Global = True
                Exit Function
            End If

            ' A failed clock comparison exits with True. This method shows no message of its own
            ' for it.
            If Not Verifica_Data_PC_ECF() Then
                Abrir_Cupom_Global = True
                Exit Function
            End If

            ' Only the eight ECF models listed here go through Verifica_Configuracao_ECF; Nfce,
            ' SatCfe and MfeCfe skip it. The same eight-model list is used again below to reset
            ' the last-receipt label and to decide where the sale box and header are built.
            If Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb) Then
                If Not Verifica_Configuracao_ECF() Then
                    Abrir_Cupom_Global = True
                    Exit Function
                End If
            End If

            ' Screen and payment state is reset only after validation passes. The change label
            ' returns to zero, the status strip is cleared and the multiple-payments list is
            ' emptied.
            Me.lbl_Troco.Text = "Troco: R$ 0,00"
            st_PDV.Text = ""
            listaPagamentosMultiplos.Clear()

            ' A Cd_Cliente of zero means no default customer is set in the PDV configuration. The
            ' method stops here with True, before any device call.
            If Cd_Cliente = 0 Then
                MsgBox("Verifique A Tabela De Configurações Padrão Do PDV.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Abrir_Cupom_Global = True
                Exit Function
            End If

            lbl_Produto.Text = "Aguarde... Abrindo Cupom Fiscal."

            ' Surcharge and discount, including their previous values, are zeroed before
            ' Atualiza_Configuracao_ECF runs. Any automatic value it applies therefore starts from
            ' zero rather than from the last sale.
            Vl_Acrescimo = 0
            Vl_Acrescimo_Anterior = 0

            Vl_Desconto = 0
            Vl_Desconto_Anterior = 0

            'VERIFICAR SE HÁ DESCONTO OU ACRÉSCIMOS AUTOMÁTICOS.
            Call Atualiza_Configuracao_ECF()

            ' Set to True only in the read-back Select, when the device reports an open receipt,
            ' and always for Nfce, SatCfe and MfeCfe. It alone decides whether CadastrarCupom and
            ' Ultimo_Cupom run.
            Dim vCupomAberto As Boolean = False

            ' For ECF models the last-receipt label is reset to its bare prefix here. The other
            ' models leave it unchanged.
            If Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb) Then
                st_Ultimo_Cupom.Text = "Últ. Cupom: "

            End If

            ' This inner Try covers only opening the receipt. Any exception inside it shows the
            ' message, resets Dados_Lancamento_Importar and returns True, so the read-back and
            ' registration below never run.
            Try
                'VERIFICAR CPF DO CLIENTE

                If (X_Solicita_CPF_Abertura_Cupom OrElse _solicitaCpfCnpjPinPad) And Not X_Cancelar_Pre_Venda Then

                    ' The prompt path runs only when a CPF request is configured (flag or pin pad)
                    ' and X_Cancelar_Pre_Venda is False. This first test asks whether imported
                    ' launch data exists and carries the default customer's document. Only then
                    ' can the operator be asked, and only if the default customer code stored for
                    ' Codigo_Filial also equals the imported entity code.
                    If Not IsNothing(Dados_Lancamento_Importar) AndAlso Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade = Nr_CNPJ_Cliente_Padrao Then

                        ' Busca_Campo_Tabela reads CD_CLIENTE_PADRAO from TBL_PDV_CONFIGURACOES
                        ' with the filter CD_FILIAL = Codigo_Filial and compares it with
                        ' Cd_Entidade. When they differ, the ElseIf further down opens the receipt
                        ' with the imported document and does not ask.
                        If Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CLIENTE_PADRAO", "TBL_PDV_CONFIGURACOES", "CD_FILIAL = " & Codigo_Filial, "", "", False) = Dados_Lancamento_Importar.Cd_Entidade Then

                            ' Yes collects a document from the pin pad or from frm_Informar_CPF.
                            ' No opens an anonymous receipt in the Else branch below.
                            If MsgBox("DESEJA INFORMAR O CPF DO CLIENTE?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                                If _solicitaCpfCnpjPinPad Then
                                    ' A failed pin pad read leaves the method with False before
                                    ' any device call. Unlike most other failure exits, it does
                                    ' not reset Dados_Lancamento_Importar.
                                    If Not ObterDadosClientePinPad() Then
                                        Return False
                                    End If
                                Else
                                    ' After this call returns, the next test reads
                                    ' Nr_CPFCNPJ_Entidade. A Nothing value there leads to an
                                    ' anonymous receipt rather than a customer receipt.
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Informar_CPF)
                                End If

                                ' A document present opens a customer receipt for every model;
                                ' Nothing falls to the anonymous open in the Else.
                                If Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade IsNot Nothing Then

                                    ' Each model has its own open call. Pririro takes a Cliente
                                    ' object; Daruma, Epson, ElginX5 and Sweda take the three
                                    ' fields directly; Urano/Fiscnet receives them as named
                                    ' parameters. Nfce, SatCfe and MfeCfe only build the sale box
                                    ' and header. Return codes are stored in iRetorno and, except
                                    ' for PririroUsb, checked later in the read-back Select rather
                                    ' than here.
                                    Select Case Codigo_Modelo_Impressora
                                        Case ModeloImpressora.Pririro
                                            Dim cliente As New Pririro.Fiscal.ECF.Cliente
                                            cliente.CpfCgc = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                                            cliente.Endereco = Dados_Lancamento_Importar.Ds_Endereco_Entidade
                                            cliente.Nome = Dados_Lancamento_Importar.Ds_Nome_Entidade
                                            ' The Cliente object carries document, address and
                                            ' name into ImpressoraECF.Cupom.Abrir. It is released
                                            ' right after, since the open call is its only use.
                                            ImpressoraECF.Cupom.Abrir(cliente)
                                            cliente = Nothing
                                        Case ModeloImpressora.Daruma
                                            iRetorno = iCFAbrir_ECF_Daruma(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                            Call FiscNet_Limpa_Parametros()
                                            ' The parameter list is cleared first so nothing from
                                            ' an earlier command is sent. The address is cut to 80
                                            ' characters: a 95-character address sends characters
                                            ' 1 to 80, and a shorter one goes unchanged.
                                            ' AbreCupomFiscal runs only after all three consumer
                                            ' parameters are added.
                                            Call DLLG2_AdicionaParam(iRetorno_FiscNet, "EnderecoConsumidor", Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80), 7)
                                            Call DLLG2_AdicionaParam(iRetorno_FiscNet, "IdConsumidor", Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 7)
                                            Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeConsumidor", Dados_Lancamento_Importar.Ds_Nome_Entidade, 7)
                                            Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                        Case ModeloImpressora.Epson
                                            ' The last argument is 2 in this call, which passes
                                            ' customer fields. It is 1 in the anonymous calls,
                                            ' which pass empty strings.
                                            iRetorno = EPSON_Fiscal_Abrir_Cupom(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade, "", 2)
                                        Case ModeloImpressora.ElginX5
                                            iRetorno = Elgin_ECF.Elgin_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                        Case ModeloImpressora.Sweda
                                            iRetorno = ECF_ECF.ECF_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                            ' For Nfce, SatCfe and MfeCfe the sale box and header
                                            ' are built inside the opening step. For the ECF
                                            ' models they are built after the inner Try, so every
                                            ' successful path builds them once.
                                            Call Montar_Caixa_Venda_Global()
                                            Call Montar_Cabecalho_Cupom_Global()
                                        Case ModeloImpressora.PririroUsb
                                            ' The MFD state query runs before AbreCupomMFD and
                                            ' fills iAck, iSt1, iSt2 and iSt3 by reference.
                                            Call Pririro_ECF.Pririro_FI_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

                                            ' The customer fields are cut to 29, 30 and 80
                                            ' characters before being passed to the Pririro MFD
                                            ' call.
                                            Dim sObservacao As String = Mid(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 1, 29)
                                            Dim sNomeCliente As String = Mid(Dados_Lancamento_Importar.Ds_Nome_Entidade, 1, 30)
                                            Dim sEnderecoCliente As String = Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80)

                                            ' A return other than 1 goes to
                                            ' Pririro_Verifica_iRetorno_Impressora with a context
                                            ' text, and the method carries on. The read-back
                                            ' Select later decides from FlagsFiscais whether a
                                            ' receipt is open.
                                            iRetorno = Pririro_ECF.Pririro_FI_AbreCupomMFD(sObservacao, sNomeCliente, sEnderecoCliente)
                                            If iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_VerificaEstadoImpressoraMFD", True)
                                            End If

                                    End Select

                                    ' Once the customer receipt is opened, txt_Cliente shows the
                                    ' imported entity code.
                                    txt_Cliente.Text = Dados_Lancamento_Importar.Cd_Entidade

                                Else

                                    ' Anonymous open. Pririro is called without a Cliente, and
                                    ' Epson receives empty strings with last argument 1. ElginX5
                                    ' and Sweda receive empty strings. PririroUsb receives 29
                                    ' spaces, and Urano/Fiscnet runs AbreCupomFiscal on a cleared
                                    ' parameter list.
                                    Select Case Codigo_Modelo_Impressora
                                        Case ModeloImpressora.Pririro
                                            ImpressoraECF.Cupom.Abrir()
                                        Case ModeloImpressora.Daruma
                                            iRetorno = iCFAbrirPadrao_ECF_Daruma()
                                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                            Call FiscNet_Limpa_Parametros()
                                            Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                        Case ModeloImpressora.Epson
                                            iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                                        Case ModeloImpressora.ElginX5
                                            iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                                        Case ModeloImpressora.Sweda
                                            iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                            Call Montar_Caixa_Venda_Global()
                                            Call Montar_Cabecalho_Cupom_Global()
                                        Case ModeloImpressora.PririroUsb
                                            ' The 29 spaces match the 29-character cut applied to
                                            ' the document in the customer variant of this call.
                                            iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                                            If iRetorno <> 1 Then
                                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                            End If

                                    End Select

                                End If

                            Else

                                ' The operator answered No. This is the same anonymous open used
                                ' when no document was collected.
                                Select Case Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro
                                        ImpressoraECF.Cupom.Abrir()
                                    Case ModeloImpressora.Daruma
                                        iRetorno = iCFAbrirPadrao_ECF_Daruma()
                                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                        Call FiscNet_Limpa_Parametros()
                                        Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                    Case ModeloImpressora.Epson
                                        iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                                    Case ModeloImpressora.ElginX5
                                        iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                                    Case ModeloImpressora.Sweda
                                        iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                        Call Montar_Caixa_Venda_Global()
                                        Call Montar_Cabecalho_Cupom_Global()
                                    Case ModeloImpressora.PririroUsb
                                        iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                                        If iRetorno <> 1 Then
                                            Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                        End If

                                End Select

                            End If

                        ElseIf Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade IsNot Nothing Then

                            ' Reached when the imported document equals the default customer's
                            ' document but the configured default customer code differs from
                            ' Cd_Entidade. The start and end CNPJ variables and their Informou_
                            ' copies all take the same document. The receipt then opens with the
                            ' imported customer's fields, with no prompt.
                            Nr_CNPJ_Inicia_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                            Nr_CNPJ_Termina_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade

                            Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
                            Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom

                            Select Case Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro
                                    Dim cliente As New Pririro.Fiscal.ECF.Cliente
                                    cliente.CpfCgc = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                                    cliente.Endereco = Dados_Lancamento_Importar.Ds_Endereco_Entidade
                                    cliente.Nome = Dados_Lancamento_Importar.Ds_Nome_Entidade
                                    ImpressoraECF.Cupom.Abrir(cliente)
                                    cliente = Nothing
                                Case ModeloImpressora.Daruma
                                    iRetorno = iCFAbrir_ECF_Daruma(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                    Call FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "EnderecoConsumidor", Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80), 7)
                                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "IdConsumidor", Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 7)
                                    Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeConsumidor", Dados_Lancamento_Importar.Ds_Nome_Entidade, 7)
                                    Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                Case ModeloImpressora.Epson
                                    iRetorno = EPSON_Fiscal_Abrir_Cupom(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade, "", 2)
                                Case ModeloImpressora.ElginX5
                                    iRetorno = Elgin_ECF.Elgin_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                Case ModeloImpressora.Sweda
                                    iRetorno = ECF_ECF.ECF_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    Call Montar_Caixa_Venda_Global()
                                    Call Montar_Cabecalho_Cupom_Global()
                                Case ModeloImpressora.PririroUsb
                                    ' Same truncation as the named variables in the prompt branch,
                                    ' written inline: 29, 30 and 80 characters for document, name
                                    ' and address.
                                    iRetorno = Pririro_ECF.Pririro_FI_AbreCupomMFD(Mid(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 1, 29), Mid(Dados_Lancamento_Importar.Ds_Nome_Entidade, 1, 30), Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80))
                                    If iRetorno <> 1 Then
                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                    End If

                            End Select

                        Else

                            ' The imported document is Nothing, so every model opens an anonymous
                            ' receipt.
                            Select Case Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro
                                    ImpressoraECF.Cupom.Abrir()
                                Case ModeloImpressora.Daruma
                                    iRetorno = iCFAbrirPadrao_ECF_Daruma()
                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                    Call FiscNet_Limpa_Parametros()
                                    Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                Case ModeloImpressora.Epson
                                    iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                                Case ModeloImpressora.ElginX5
                                    iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                                Case ModeloImpressora.Sweda
                                    iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    Call Montar_Caixa_Venda_Global()
                                    Call Montar_Cabecalho_Cupom_Global()
                                Case ModeloImpressora.PririroUsb
                                    iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                                    If iRetorno <> 1 Then
                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                    End If

                            End Select

                        End If

                    ElseIf Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade IsNot Nothing Then

                        ' Reached when the imported document differs from the default customer's
                        ' document. The receipt opens with the imported customer's data and no
                        ' prompt. The test reads Dados_Lancamento_Importar directly; if that
                        ' object is Nothing, the property access throws and the inner Catch
                        ' reports it and returns True.
                        Nr_CNPJ_Inicia_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                        Nr_CNPJ_Termina_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade

                        Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
                        Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom

                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro
                                Dim cliente As New Pririro.Fiscal.ECF.Cliente
                                cliente.CpfCgc = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                                cliente.Endereco = Dados_Lancamento_Importar.Ds_Endereco_Entidade
                                cliente.Nome = Dados_Lancamento_Importar.Ds_Nome_Entidade
                                ImpressoraECF.Cupom.Abrir(cliente)
                                cliente = Nothing
                            Case ModeloImpressora.Daruma
                                iRetorno = iCFAbrir_ECF_Daruma(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                Call FiscNet_Limpa_Parametros()
                                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "EnderecoConsumidor", Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80), 7)
                                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "IdConsumidor", Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 7)
                                Call DLLG2_AdicionaParam(iRetorno_FiscNet, "NomeConsumidor", Dados_Lancamento_Importar.Ds_Nome_Entidade, 7)
                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                            Case ModeloImpressora.Epson
                                iRetorno = EPSON_Fiscal_Abrir_Cupom(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade, "", 2)
                            Case ModeloImpressora.ElginX5
                                iRetorno = Elgin_ECF.Elgin_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                            Case ModeloImpressora.Sweda
                                iRetorno = ECF_ECF.ECF_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                Call Montar_Caixa_Venda_Global()
                                Call Montar_Cabecalho_Cupom_Global()
                            Case ModeloImpressora.PririroUsb
                                iRetorno = Pririro_ECF.Pririro_FI_AbreCupomMFD(Mid(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 1, 29), Mid(Dados_Lancamento_Importar.Ds_Nome_Entidade, 1, 30), Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80))
                                If iRetorno <> 1 Then
                                    Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                End If

                        End Select

                    Else

                        ' Reached when the imported data has no document. The operator is asked as
                        ' in the first prompt branch, but here the CNPJ start and end variables
                        ' are also filled when a document is given.
                        If MsgBox("DESEJA INFORMAR O CPF DO CLIENTE?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                            If _solicitaCpfCnpjPinPad Then
                                If Not ObterDadosClientePinPad() Then
                                    Return False
                                End If
                            Else
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Informar_CPF)
                            End If

                            ' Unlike the first prompt branch, all four CNPJ variables are set to
                            ' the collected document before the device open call.
                            If Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade IsNot Nothing Then

                                Nr_CNPJ_Inicia_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                                Nr_CNPJ_Termina_Venda_Cupom = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade

                                Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
                                Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom

                                Select Case Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro
                                        Dim cliente As New Pririro.Fiscal.ECF.Cliente
                                        cliente.CpfCgc = Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade
                                        cliente.Endereco = Dados_Lancamento_Importar.Ds_Endereco_Entidade
                                        cliente.Nome = Dados_Lancamento_Importar.Ds_Nome_Entidade
                                        ImpressoraECF.Cupom.Abrir(cliente)
                                        cliente = Nothing
                                    Case ModeloImpressora.Daruma
                                        iRetorno = iCFAbrir_ECF_Daruma(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                        ' In this branch the Urano/Fiscnet open sends no consumer
                                        ' parameters, only the cleared list followed by
                                        ' AbreCupomFiscal.
                                        Call FiscNet_Limpa_Parametros()
                                        Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                    Case ModeloImpressora.Epson
                                        iRetorno = EPSON_Fiscal_Abrir_Cupom(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade, "", 2)
                                    Case ModeloImpressora.ElginX5
                                        iRetorno = Elgin_ECF.Elgin_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                    Case ModeloImpressora.Sweda
                                        iRetorno = ECF_ECF.ECF_AbreCupomMFD(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, Dados_Lancamento_Importar.Ds_Nome_Entidade, Dados_Lancamento_Importar.Ds_Endereco_Entidade)
                                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                        Call Montar_Caixa_Venda_Global()
                                        Call Montar_Cabecalho_Cupom_Global()
                                    Case ModeloImpressora.PririroUsb
                                        Dim sObservacao As String = Mid(Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade, 1, 29)
                                        Dim sNomeCliente As String = Mid(Dados_Lancamento_Importar.Ds_Nome_Entidade, 1, 30)
                                        Dim sEnderecoCliente As String = Mid(Dados_Lancamento_Importar.Ds_Endereco_Entidade, 1, 80)

                                        iRetorno = Pririro_ECF.Pririro_FI_AbreCupomMFD(sObservacao, sNomeCliente, sEnderecoCliente)
                                        If iRetorno <> 1 Then
                                            Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                        End If

                                End Select

                                ' For Nfce, SatCfe and MfeCfe, Ds_Nome_Entidade is overwritten
                                ' with the text of lbl_Cliente. This happens after the sale box
                                ' and header routines have run, so the import data carries the
                                ' name shown on screen.
                                If Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe) Then
                                    Dados_Lancamento_Importar.Ds_Nome_Entidade = lbl_Cliente.Text
                                End If

                                txt_Cliente.Text = Dados_Lancamento_Importar.Cd_Entidade
                            Else

                                ' No document came back from the dialog or pin pad, so every model
                                ' opens an anonymous receipt.
                                Select Case Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro
                                        ImpressoraECF.Cupom.Abrir()
                                    Case ModeloImpressora.Daruma
                                        iRetorno = iCFAbrirPadrao_ECF_Daruma()
                                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                        Call FiscNet_Limpa_Parametros()
                                        Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                    Case ModeloImpressora.Epson
                                        iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                                    Case ModeloImpressora.ElginX5
                                        iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                                    Case ModeloImpressora.Sweda
                                        iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                                    Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                        Call Montar_Caixa_Venda_Global()
                                        Call Montar_Cabecalho_Cupom_Global()
                                    Case ModeloImpressora.PririroUsb
                                        iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                                        If iRetorno <> 1 Then
                                            Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                        End If

                                End Select

                            End If

                        Else

                            ' The operator declined to give a document, so the receipt is
                            ' anonymous. For Nfce, SatCfe and MfeCfe,
                            ' X_Informou_Nr_CNPJ_Inicio_Venda_Cupom is cleared again just before
                            ' the sale box and header are built.
                            Select Case Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro
                                    ImpressoraECF.Cupom.Abrir()
                                Case ModeloImpressora.Daruma
                                    iRetorno = iCFAbrirPadrao_ECF_Daruma()
                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                                    Call FiscNet_Limpa_Parametros()
                                    Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                                Case ModeloImpressora.Epson
                                    iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                                Case ModeloImpressora.ElginX5
                                    iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                                Case ModeloImpressora.Sweda
                                    iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
                                    Call Montar_Caixa_Venda_Global()
                                    Call Montar_Cabecalho_Cupom_Global()
                                Case ModeloImpressora.PririroUsb
                                    iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                                    If iRetorno <> 1 Then
                                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                                    End If

                            End Select

                        End If
                    End If
                Else

                    ' Reached when no CPF request is configured or X_Cancelar_Pre_Venda is True.
                    ' The receipt opens anonymously and imported customer data is not used.
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro
                            ImpressoraECF.Cupom.Abrir()
                        Case ModeloImpressora.Daruma
                            iRetorno = iCFAbrirPadrao_ECF_Daruma()
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            Call FiscNet_Limpa_Parametros()
                            Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreCupomFiscal")
                        Case ModeloImpressora.Epson
                            iRetorno = EPSON_Fiscal_Abrir_Cupom("", "", "", "", 1)
                        Case ModeloImpressora.ElginX5
                            iRetorno = Elgin_ECF.Elgin_AbreCupom("")
                        Case ModeloImpressora.Sweda
                            iRetorno = ECF_ECF.ECF_AbreCupomMFD("", "", "")
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
                            Call Montar_Caixa_Venda_Global()
                            Call Montar_Cabecalho_Cupom_Global()
                        Case ModeloImpressora.PririroUsb
                            iRetorno = Pririro_ECF.Pririro_FI_AbreCupom(Space(29))
                            If iRetorno <> 1 Then
                                Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Abrir Cupom - Pririro_FI_AbreCupom", True)
                            End If

                    End Select

                End If

            Catch ex As Exception
                ' Any failure while opening shows the exception text, discards the imported launch
                ' data and exits with True. The read-back, registration and pre-sale lookups are
                ' all skipped.
                MsgBox("Ocorreu uma Falha!" & vbCrLf & "Motivo: " & ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)

                Dados_Lancamento_Importar = New Dados_Importar_Cupom
                Abrir_Cupom_Global = True
                Exit Function
            End Try


            ' ECF models build the sale box and header only after the device open call has run.
            ' Nfce, SatCfe and MfeCfe already built them inside the opening branches.
            If Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb) Then

                Call Montar_Caixa_Venda_Global()
                Call Montar_Cabecalho_Cupom_Global()

            End If

            ' Pre-sale, DAV and DAV OS data are fetched after the open call but before the receipt
            ' status is read. Each one loads only when its code is above zero. The matching
            ' Localiza_Pre_Venda, LocalizarDav and LocalizarDavOs calls run later, after the
            ' receipt is registered.
            If Cd_Pre_Venda > 0 Then
                Call Get_Dados_Pre_Venda()
            End If

            If Cd_DAV > 0 Then
                Call Get_Dados_DAV()
            End If

            If Cd_DAV_OS > 0 Then
                Call Get_Dados_DAV_OS()
            End If

            st_Status.Text = "Aguarde... Buscando Data Servidor"

            ' Read-back step. Each case checks whether the device now holds an open receipt and
            ' gathers serial (Nr_Fabricacao), grand total (Vl_GT), counter and date for
            ' registration. A case that finds no open receipt leaves vCupomAberto False, so
            ' nothing is registered and the method continues to the pre-sale lookups.
            Select Case Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro
                    ' Pririro reads its state from the ImpressoraECF object. Serial and grand
                    ' total are fetched only while still blank, and a serial of EMULADOR forces
                    ' the total to 0.
                    If ImpressoraECF.Cupom.Status.Aberto Then

                        If Trim(Nr_Fabricacao) = "" Then
                            Nr_Fabricacao = Trim(ImpressoraECF.Informacao.NumeroSerie)
                        End If

                        'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                        If Trim(Nr_Fabricacao) <> "EMULADOR" Then
                            If Trim(Vl_GT) = "" Then
                                Vl_GT = Trim(ImpressoraECF.Informacao.GrandeTotal)
                            End If
                        Else
                            Vl_GT = 0
                        End If
                        vCupomAberto = True
                    End If

                    ' The counter is read even when no receipt is open, so for this model
                    ' vContadorCupom is always set before the CInt conversion further down.
                    vContadorCupom = ImpressoraECF.Cupom.Numero

                Case ModeloImpressora.Daruma 'DARUMA

                    ' The result of the Daruma open call is checked only here. Any value other
                    ' than 1 discards the import data and exits with True.
                    If iRetorno <> 1 Then
                        Dados_Lancamento_Importar = New Dados_Importar_Cupom
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    Dim sTemp As String = String.Empty
                    Dim Status_Fiscal As String = String.Empty

                    Dim iFlag As Integer

                    ' Buffers are sized with spaces before being passed to the driver calls: 2 for
                    ' status, 18 for the total, 6 for counter and vNrFab, 14 for date and time.
                    ' Vl_GT is set to 18 spaces, so the Trim test below always sees it blank, and
                    ' the total is re-read unless the serial is EMULADOR.
                    Status_Fiscal = Space(2)
                    sTemp = Space(18)

                    Vl_GT = Space(18)

                    vContadorCupom = Space(6)
                    vDataHora = Space(14)
                    vNrFab = Space(6)

                    'Verificar se o Cupom Está Aberto.
                    iRetorno = rCFVerificarStatus_ECF_Daruma(Status_Fiscal, iFlag)
                    ' A failed status read is shown through DarumaFramework_Mostrar_Retorno_ECF
                    ' but does not stop the method.
                    If iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If
                    ' Val normalises the status text before the comparison: "01" or " 1" become
                    ' the Double 1, stored back as "1". Any other status jumps to
                    ' Grava_Demais_Documentos, which ends this case with vCupomAberto still False.
                    Status_Fiscal = Val(Status_Fiscal)

                    If Status_Fiscal <> "1" Then
                        GoTo Grava_Demais_Documentos
                    End If

                    vCupomAberto = True

                    st_Status.Text = "Gravando Dados - Cabeçalho."

                    'BUSCAR NÚMERO DE FABRICAÇÃO DA IMPRESSORA
                    If Trim(Nr_Fabricacao) = "" Then
                        ' The serial buffer is 21 spaces, and the value is trimmed before it is
                        ' stored in Nr_Fabricacao.
                        Dim vString As String = Space(21)

                        iRetorno = rRetornarInformacao_ECF_Daruma(78, vString)
                        If iRetorno <> 1 Then
                            Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                        End If

                        Nr_Fabricacao = Trim(vString)
                        vString = Nothing
                    End If
                    'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                    If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                        'BUSCAR VALOR DO GT
                        If Trim(Vl_GT) = "" Then
                            iRetorno = rRetornarInformacao_ECF_Daruma(01, sTemp)
                            If iRetorno <> 1 Then
                                Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If

                            Vl_GT = Trim(sTemp)
                            sTemp = Nothing
                        End If
                    Else

                        Vl_GT = 0

                    End If

                    'BUSCAR CONTADOR DE COMPROVANTES FISCAIS
                    iRetorno = rRetornarInformacao_ECF_Daruma(26, vContadorCupom)
                    If iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                    iRetorno = rRetornarInformacao_ECF_Daruma(66, vDataHora)
                    If iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                    ' The 14-character raw value is cut at positions 1-2, 3-4, 5-8, 9-10, 11-12
                    ' and 13-14, so characters AABBCCCCDDEEFF become AA/BB/CCCC DD:EE:FF.
                    vDataHora = Mid(vDataHora, 1, 2) & "/" & Mid(vDataHora, 3, 2) & "/" & Mid(vDataHora, 5, 4) & " " & Mid(vDataHora, 9, 2) & ":" & Mid(vDataHora, 11, 2) & ":" & Mid(vDataHora, 13, 2)

                    iRetorno = rRetornarInformacao_ECF_Daruma(30, vNrFab)
                    If iRetorno <> 1 Then
                        Call DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If

                    Status_Fiscal = Nothing
                    iFlag = 0

' This label is the last statement of the Daruma case. The GoTo above lands here and the Select is
' left with no receipt data gathered.
Grava_Demais_Documentos:
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'URANO

                    Dim sRetorno As String = String.Empty
                    Dim dt_Ultimo_Doc, hr_Ultimo_Doc As String

                    ' Urano/Fiscnet buffers: 6 spaces for the counter and 7 each for the last
                    ' document's date and time.
                    vContadorCupom = Space(6)
                    dt_Ultimo_Doc = Space(7)
                    hr_Ultimo_Doc = Space(7)


                    vDataHora = Space(14)
                    vNrFab = Space(6)

                    ' The DocumentoAberto indicator is read first. A failed read discards the
                    ' import data and exits with True, and any value other than "1" jumps to
                    ' Grava_Demais_Documentos_Urano.
                    If Not FiscNet_Obtem_Retornos(sRetorno, "Abrir Cupom", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) Then
                        Dados_Lancamento_Importar = New Dados_Importar_Cupom
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    If sRetorno <> "1" Then
                        GoTo Grava_Demais_Documentos_Urano
                    End If

                    vCupomAberto = True

                    st_Status.Text = "Gravando Dados - Cabeçalho."

                    'BUSCAR NÚMERO DE FABRICAÇÃO DA IMPRESSORA
                    If Trim(Nr_Fabricacao) = "" Then

                        ' From here on, each failed read exits with True but keeps
                        ' Dados_Lancamento_Importar, unlike the indicator read above.
                        If Not FiscNet_Obtem_Retornos(Nr_Fabricacao, "Abrir Cupom", "LeTexto", "NomeTexto", "NumeroSerieECF", 7, True) Then
                            Abrir_Cupom_Global = True
                            Exit Function
                        End If

                    End If

                    'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                    If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                        'BUSCAR VALOR DO GT
                        If Trim(Vl_GT) = "" Then
                            ' Vl_GT is sized to 18 spaces only when it is blank, so a total
                            ' already held is kept. The Daruma, Epson, ElginX5 and Sweda cases
                            ' blank it first instead.
                            Vl_GT = Space(18)

                            If Not FiscNet_Obtem_Retornos(Vl_GT, "Abrir Cupom", "LeMoeda", "NomeDadoMonetario", "GT", 7, True) Then
                                Abrir_Cupom_Global = True
                                Exit Function
                            End If

                        End If
                    Else

                        Vl_GT = 0

                    End If

                    If Not FiscNet_Obtem_Retornos(vContadorCupom, "Abrir Cupom", "LeInteiro", "NomeInteiro", "COO", 7, True) Then
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If


                    If Not FiscNet_Obtem_Retornos(dt_Ultimo_Doc, "Abrir Cupom", "LeData", "NomeData", "DataUltimoDoc", 7, True) Then
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If


                    If Not FiscNet_Obtem_Retornos(hr_Ultimo_Doc, "Abrir Cupom", "LeHora", "NomeHora", "HoraUltimoDoc", 7, True) Then
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    ' Date and time come from separate reads and are joined with a single space,
                    ' with no reformatting.
                    vDataHora = dt_Ultimo_Doc & " " & hr_Ultimo_Doc

                    ' vNrFab receives the integer read under the name CCF, not a serial number.
                    If Not FiscNet_Obtem_Retornos(vNrFab, "Abrir Cupom", "LeInteiro", "NomeInteiro", "CCF", 7, True) Then
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

' Label at the end of the Urano/Fiscnet case; jumping here leaves the Select with vCupomAberto
' False.
Grava_Demais_Documentos_Urano:
                Case ModeloImpressora.Epson 'EPSON
                    Dim sRetorno As String

                    sRetorno = String.Empty
                    ' Epson buffers: 108 spaces for printer data, 56 for cupom state, 84 for each
                    ' counters block, 18 for the total.
                    sRetorno = Space(108)

                    Dim Aux1, Aux2, Aux3 As String

                    Aux1 = Space(56)

                    Vl_GT = Space(18)

                    Aux2 = Space(84)

                    vContadorCupom = Space(6)
                    vDataHora = Space(14)
                    Aux3 = Space(84)
                    vNrFab = Space(6)

                    ' Epson driver calls report success as 0, unlike Daruma, Elgin, Sweda and
                    ' Pririro, where success is 1. A non-zero code from the opening call aborts
                    ' before any status is read.
                    If iRetorno <> 0 Then
                        Dados_Lancamento_Importar = New Dados_Importar_Cupom
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    'OBTER ESTADO DO CUPOM
                    iRetorno = EPSON_Obter_Estado_Cupom(Aux1)
                    If iRetorno <> 0 Then
                        Call Epson_Verifica_iRetorno_Impressora("Abrir - EPSON_Obter_Estado_Cupom")
                    End If

                    'VERIFICAR SE HÁ CUPOM ABERTO
                    If Mid(Aux1, 1, 2) = "01" Then

                        vCupomAberto = True

                        st_Status.Text = "Gravando Dados - Cabeçalho."

                        'BUSCAR NÚMERO DE FABRICAÇÃO DA IMPRESSORA
                        If Trim(Nr_Fabricacao) = "" Then
                            iRetorno = EPSON_Obter_Dados_Impressora(sRetorno)
                            If iRetorno <> 0 Then
                                Call Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Dados_Impressora")
                            End If

                            ' The serial is the first 20 characters of the printer data. It is
                            ' stored without trimming, though the later test trims it.
                            Nr_Fabricacao = Mid(sRetorno, 1, 20)
                            sRetorno = Nothing
                        End If

                        'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                        If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                            'BUSCAR VALOR DO GT
                            If Trim(Vl_GT) = "" Then
                                iRetorno = EPSON_Obter_GT(Vl_GT)
                                If iRetorno <> 0 Then
                                    Call Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_GT")
                                End If
                            End If
                        Else

                            Vl_GT = 0

                        End If

                        'BUSCAR CONTADOR DE COMPROVANTES FISCAIS
                        iRetorno = EPSON_Obter_Contadores(Aux2)
                        If iRetorno <> 0 Then
                            Call Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Contadores")
                        End If

                        ' The counter is characters 1 to 6 of the counters block. vNrFab comes
                        ' from characters 43 to 48 of a second read of the same call. For a block
                        ' whose characters 43-48 are "000057", vNrFab is "000057".
                        vContadorCupom = Mid(Aux2, 1, 6)

                        'BUSCAR DATA E HORA DO CUPOM ABERTO
                        iRetorno = EPSON_Obter_Hora_Relogio(vDataHora)
                        ' Same positional split as the Daruma case, AABBCCCCDDEEFF into AA/BB/CCCC
                        ' DD:EE:FF, applied before the result code is checked.
                        vDataHora = Mid(vDataHora, 1, 2) & "/" & Mid(vDataHora, 3, 2) & "/" & Mid(vDataHora, 5, 4) & " " & Mid(vDataHora, 9, 2) & ":" & Mid(vDataHora, 11, 2) & ":" & Mid(vDataHora, 13, 2)

                        If iRetorno <> 1 Then
                            Call Epson_Verifica_iRetorno_Impressora("Grava Demais Documentos - EPSON_Obter_Hora_Relogio")
                        End If

                        iRetorno = EPSON_Obter_Contadores(Aux3)
                        If iRetorno <> 0 Then
                            Call Epson_Verifica_iRetorno_Impressora("Abrir Cupom - EPSON_Obter_Contadores")
                        End If

                        vNrFab = Mid(Aux3, 43, 6)

                        ' Once the data is gathered, this jump skips the "00" test below.
                        GoTo Grava_Demais_Documentos_Epson

                    End If

                    ' This is the only device-status exit that returns False, and it keeps
                    ' Dados_Lancamento_Importar as it is.
                    If Mid(Aux1, 1, 2) = "00" Then

                        MsgBox("Instabilidade de conexão com a impressora!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Abrir_Cupom_Global = False
                        Exit Function

                    End If

' Label at the end of the Epson case, reached after data gathering or when the status is neither
' "01" nor "00".
Grava_Demais_Documentos_Epson:
                Case ModeloImpressora.ElginX5 'ELGIN MFD

                    ' Nr_Fabricacao and Vl_GT are set to spaces before the blank tests. For
                    ' ElginX5 both are therefore always read again from the device, replacing
                    ' earlier values, and the total is skipped only when the serial reads
                    ' EMULADOR.
                    Nr_Fabricacao = Space(20)
                    Vl_GT = Space(18)
                    vDataHora = Space(14)
                    vContadorCupom = Space(6)
                    vNrFab = Space(6)

                    ' The ElginX5 open result is checked here. Any value other than 1 discards the
                    ' import data and exits with True.
                    If iRetorno <> 1 Then
                        Dados_Lancamento_Importar = New Dados_Importar_Cupom
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    iRetorno = Elgin_ECF.Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then
                        Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_VerificaEstadoImpressoraMFD")
                    End If

                    ' An iSt1 of 2 or 66 counts as an open receipt. Other values leave
                    ' vCupomAberto False and nothing is registered.
                    If iSt1 = 2 Or iSt1 = 66 Then

                        vCupomAberto = True
                        st_Status.Text = "Gravando Dados - Cabeçalho."

                        'BUSCAR NÚMERO DE FABRICAÇÃO DA IMPRESSORA
                        If Trim(Nr_Fabricacao) = "" Then
                            iRetorno = Elgin_ECF.Elgin_NumeroSerie(Nr_Fabricacao)
                            If iRetorno <> 1 Then
                                Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_NumeroSerie")
                            End If
                        End If

                        'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                        If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                            'BUSCAR VALOR DO GT
                            If Trim(Vl_GT) = "" Then
                                iRetorno = Elgin_ECF.Elgin_GrandeTotal(Vl_GT)
                                If iRetorno <> 1 Then
                                    Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_GrandeTotal(")
                                End If
                            End If
                        Else

                            Vl_GT = 0

                        End If

                        iRetorno = Elgin_ECF.Elgin_DataHoraUltimoDocumentoMFD(vDataHora)
                        If iRetorno <> 1 Then
                            Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_DataHoraUltimoDocumentoMFD")
                        End If
                        ' The raw value here has 12 characters with a two-digit year: AABBCCDDEEFF
                        ' becomes AA/BB/CC DD:EE:FF.
                        vDataHora = Mid(vDataHora, 1, 2) & "/" & Mid(vDataHora, 3, 2) & "/" & Mid(vDataHora, 5, 2) & " " & Mid(vDataHora, 7, 2) & ":" & Mid(vDataHora, 9, 2) & ":" & Mid(vDataHora, 11, 2)

                        iRetorno = Elgin_ECF.Elgin_NumeroCupom(vContadorCupom)
                        If iRetorno <> 1 Then
                            Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_NumeroCupom")
                        End If

                        iRetorno = Elgin_ECF.Elgin_ContadorCupomFiscalMFD(vNrFab)
                        ' Only the first run of digits is kept: "  0042 " gives "0042", and a
                        ' value with no digits gives an empty string. This runs before the result
                        ' code is checked.
                        vNrFab = Regex.Match(vNrFab, "\d+").Value
                        If iRetorno <> 1 Then
                            Call Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Abrir Cupom - Elgin_ContadorCupomFiscalMFD")
                        End If

                    End If

                Case ModeloImpressora.Sweda 'SWEDA MFD

                    ' Sweda uses a 12-space date buffer. As with ElginX5, serial and total are
                    ' blanked so both are always read from the device.
                    Nr_Fabricacao = Space(20)
                    Vl_GT = Space(18)
                    vDataHora = Space(12)
                    vContadorCupom = Space(6)
                    vNrFab = Space(6)

                    If iRetorno <> 1 Then
                        Dados_Lancamento_Importar = New Dados_Importar_Cupom
                        Abrir_Cupom_Global = True
                        Exit Function
                    End If

                    iRetorno = ECF_ECF.ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)
                    If iRetorno <> 1 Then
                        Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_VerificaEstadoImpressoraMFD")
                    End If

                    ' Any iSt1 of 2 or more counts as an open receipt, a wider test than the two
                    ' values accepted for ElginX5.
                    If iSt1 >= 2 Then

                        vCupomAberto = True
                        st_Status.Text = "Gravando Dados - Cabeçalho."

                        'BUSCAR NÚMERO DE FABRICAÇÃO DA IMPRESSORA
                        If Trim(Nr_Fabricacao) = "" Then
                            iRetorno = ECF_ECF.ECF_NumeroSerieMFD(Nr_Fabricacao)
                            If iRetorno <> 1 Then
                                Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_NumeroSerieMFD")
                            End If
                        End If

                        'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                        If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                            'BUSCAR VALOR DO GT
                            If Trim(Vl_GT) = "" Then
                                iRetorno = ECF_ECF.ECF_GrandeTotal(Vl_GT)
                                If iRetorno <> 1 Then
                                    Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_GrandeTotal")
                                End If
                            End If
                        Else

                            Vl_GT = 0

                        End If

                        iRetorno = ECF_ECF.ECF_DataHoraUltimoDocumentoMFD(vDataHora)
                        If iRetorno <> 1 Then
                            Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_DataHoraUltimoDocumentoMFD")
                        End If
                        vDataHora = Mid(vDataHora, 1, 2) & "/" & Mid(vDataHora, 3, 2) & "/" & Mid(vDataHora, 5, 2) & " " & Mid(vDataHora, 7, 2) & ":" & Mid(vDataHora, 9, 2) & ":" & Mid(vDataHora, 11, 2)

                        iRetorno = ECF_ECF.ECF_NumeroCupom(vContadorCupom)
                        If iRetorno <> 1 Then
                            Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_NumeroCupom")
                        End If

                        iRetorno = ECF_ECF.ECF_ContadorCupomFiscalMFD(vNrFab)
                        If iRetorno <> 1 Then
                            Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Abrir Cupom - ECF_ContadorCupomFiscalMFD")
                        End If

                        ' The date is read and formatted a second time with the same 12-character
                        ' layout, and this value replaces the first one.
                        iRetorno = ECF_ECF.ECF_DataHoraUltimoDocumentoMFD(vDataHora)
                        If iRetorno <> 1 Then
                            Call ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Grava Demais Documentos - ECF_DataHoraUltimoDocumentoMFD")
                        End If
                        vDataHora = Mid(vDataHora, 1, 2) & "/" & Mid(vDataHora, 3, 2) & "/" & Mid(vDataHora, 5, 2) & " " & Mid(vDataHora, 7, 2) & ":" & Mid(vDataHora, 9, 2) & ":" & Mid(vDataHora, 11, 2)

                    End If

                ' These models have no device serial or totaliser. Blank values become "0", and a
                ' serial of EMULADOR still sets the total to 0.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                    If Trim(Nr_Fabricacao) = "" Then
                        Nr_Fabricacao = Trim("0")
                    End If

                    'NÃO GRAVAR VALOR DO GT PARA EMULADOR
                    If Trim(Nr_Fabricacao) <> "EMULADOR" Then

                        'BUSCAR VALOR DO GT
                        If Trim(Vl_GT) = "" Then
                            Vl_GT = Trim("0")
                        End If
                    Else

                        Vl_GT = 0

                    End If

                    If vCupomAberto Then
                        GoTo Grava_Demais_Documentos_Pririro_Gerador
                    End If

                    ' For Nfce, SatCfe and MfeCfe the receipt always counts as open, so
                    ' CadastrarCupom runs on every successful opening.
                    vCupomAberto = True

' This label closes the Case 9, 11, 12 block, so reaching it ends the Select. The Pririro status
' query below belongs to Case 10 only.
Grava_Demais_Documentos_Pririro_Gerador:
                ' PririroUsb reads the fiscal flags into iInfo, and iInfo alone decides whether
                ' the receipt counts as open.
                Case ModeloImpressora.PririroUsb 'PRIRIRO

                    'CUPOM ABERTO
                    iRetorno = Pririro_ECF.Pririro_FI_FlagsFiscais(iInfo)
                    ' The receipt is treated as open whenever the flag is anything other than 1.
                    ' Counters and date come from BuscarInformacoesNovoCupomPririroUsb instead of
                    ' being read here.
                    If iInfo <> 1 Then
                        BuscarInformacoesNovoCupomPririroUsb(vDataHora, vContadorCupom, vNrFab)
                        vCupomAberto = True
                    End If

            End Select

            ' The counter is converted to an integer only for ECF models; "000123" gives 123. A
            ' blank or non-numeric counter makes CInt throw, and the outer Catch reports it
            ' through Trata_Erros.
            If Not Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe) Then
                _numeroCupomAtual = CInt(vContadorCupom)
            End If


            st_Status.Text = "Gravando Dados - Cabeçalho."

            ' Registration happens only for an open receipt. CadastrarCupom receives the date,
            ' counter and vNrFab gathered above. For Nfce, SatCfe and MfeCfe the counter is then
            ' forced to 0 before Ultimo_Cupom, while Pririro passes the object's current number
            ' instead of the stored string.
            If vCupomAberto Then
                Try
                    CadastrarCupom(vDataHora, vContadorCupom, vNrFab)

                    vContadorCupom = If(Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe), 0, vContadorCupom)

                    Ultimo_Cupom(True, If(Codigo_Modelo_Impressora = ModeloImpressora.Pririro, ImpressoraECF.Cupom.Numero, vContadorCupom))
                Catch ex As Exception
                    ' If registration fails, the receipt is cancelled with
                    ' Cancelar_Cupom_Global(True, False) before the error goes to Trata_Erros. The
                    ' method then returns True and skips the pre-sale lookups and grid load.
                    Call Cancelar_Cupom_Global(True, False)

                    Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

                    Abrir_Cupom_Global = True

                    Exit Function
                End Try
            End If

            ' Pre-sale, DAV and DAV OS are located into the sale only after the receipt is
            ' registered, each when its code is above zero, with X_Cancelar_Pre_Venda passed on.
            If Cd_Pre_Venda > 0 Then
                Call Localiza_Pre_Venda(X_Cancelar_Pre_Venda)
            End If

            If Cd_DAV > 0 Then
                Call LocalizarDav(X_Cancelar_Pre_Venda)
            End If

            If Cd_DAV_OS > 0 Then
                Call LocalizarDavOs(X_Cancelar_Pre_Venda)
            End If

            ' The grid is loaded before the TEF and payment counters are reset and before the
            ' fields are formatted.
            Call Carrega_Grid()

            ' TEF state is cleared for the new sale: avulso payment code, conference message,
            ' used-payment count and both TEF started flags.
            Cod_Pagamento_TEF_Avulso = ""
            Mensagem_Conferencia_PAFECF = ""

            Nr_Pagamento_Utilizados = 0

            X_IniciouTEF = False
            X_IniciouTEF_Cheque = False

            ' A non-numeric quantity box, including an empty one, is reset to 1 so the first item
            ' has a valid quantity.
            If Not IsNumeric(txt_NrQuantidade.Text) Then
                txt_NrQuantidade.Text = 1
            End If

            Call Formata_Campos()

            Pesquisou_Produto_Balanca_Codigo_Multipo = False

            st_Status.Text = "Pronto."

            ' The normal path ends with True, the same value most early exits return.
            Abrir_Cupom_Global = True

        Catch ex As Exception
            ' The outer Catch discards the imported launch data and logs through Trata_Erros. It
            ' never assigns the result, so the method returns False here.
            Dados_Lancamento_Importar = New Dados_Importar_Cupom

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function


End Class
