' Imports a DAV (sale quote) or a DAV-OS (service order) into the open fiscal sale on the main PDV
' form. Each import routine first loads the record and rejects it if it is already invoiced,
' cancelled or locked by another user. It then opens the receipt with Abrir_Cupom_Global and
' checks the printer-specific return in Variaveis.iRetorno. Next it carries the document's
' freight, discount and observation into TBL_PDV or the fiscal printer, verifies the imported
' items and updates the source document's status. The search code arrives in
' Variaveis.Codigo_Pesquisado, or as a parameter for the DAV, and is cleared only when a routine
' runs to its end.
Imports System.Drawing
Imports Pririro
Imports System.Data.SqlClient
Imports ADODB
Imports System.Drawing.Drawing2D
Imports nMivorio.Tools
Imports jalneMex
Imports Mivorio.Empresarial.Entities
Imports System.Web.Services
Imports Mivorio.Empresarial.Entities.Faturamento.Orcamento
Imports Pririro.Helper
Imports Mivorio.Empresarial.Entities.ECF
Imports Pririro.Fiscal
Imports Mivorio.Empresarial.Utilitarios
Imports Pririro.Fiscal.Flags
Imports System.Web
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Utilitarios.Impressao
Imports System.Management
Imports Caliburn.Micro
Imports Equin.ApplicationFramework
Imports QFiscal
Imports Vestcon.EcfNFCe.Comunicacao
Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports System.Xml.Serialization
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.BD
Imports System.Reflection
Imports Mivorio.Empresarial.Utilitarios.Extensoes
Imports Mivorio.Mapper

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variaveis"

    ' OBJETO UTILIZADO PARA IMPORTAR CUPOM TRASNFERIDO DE OUTRO PDV

#End Region

#Region "Rotinas De Importações"

#Region "Rotina De Importação Cupom Fiscal Aberto Normal"

    ''' <summary>
    ''' Imports a DAV into the current sale. It returns early, without clearing
    ''' Variaveis.Codigo_Pesquisado, at any failed check or printer error. Any exception ends up in
    ''' Trata_Erros.
    ''' </summary>
    Public Sub ImportarDav(Optional ByVal codigoLancamento = 0)

        Try
            If Verifica_Configuracao_ECF() = False Then
                Exit Sub
            End If

            ' VERIFICA SE EXISTE UM CÓDIGO INFORMADO PELA REQUISIÇÃO DA AÇÃO BEGIN
            ' PARA PODER CRIAR OU USAR O CÓDIGO CORRENTE
            Dim codigoDav = CLng(If(codigoLancamento > 0, codigoLancamento, Variaveis.Codigo_Pesquisado))
            If codigoDav <= 0 Then Exit Sub

            st_Status.Text = "Aguarde... Importando Documento Auxiliar De Venda - DAV."
            ' The Long is parsed back as an Integer, so a code above Integer.MaxValue throws here
            ' and is reported by the Catch block.
            Dim _orcamentoRepositorio As Faturamento.Orcamento.Orcamento = RepositorioBaseEmpresarial.ObterInstancia().BuscarPorQueryGerador(Of Faturamento.Orcamento.Orcamento)(Integer.Parse(codigoDav))
            If IsNothing(_orcamentoRepositorio) Then
                MsgBox("DAV NÃO IMPORTADA!", vbExclamation, My.Application.Info.Title)
            Else

                ' A finished DAV is never imported again. If TBL_PDV holds a numeric receipt
                ' number for it, that number is shown; otherwise only a status message is shown.
                ' Either way the routine exits.
                If _orcamentoRepositorio.Status = EStatusLancamento.Finalizado Then
                    If IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & _orcamentoRepositorio.Codigo, "", "", False)) Then
                        MsgBox("DAV JÁ EMITIDO PARA O CUPOM FISCAL NR.: " & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & _orcamentoRepositorio.Codigo, "", "", False), vbExclamation, My.Application.Info.Title)
                        Cd_DAV = 0
                        Exit Sub
                    Else
                        MsgBox("O STATUS DO DAV NÃO PERMITE IMPORTAÇÃO!", vbExclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                If _orcamentoRepositorio.Status = EStatusLancamento.Cancelado Then
                    MsgBox("DAV ENCONTRA-SE CANCELADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' The login name is fetched only to show the user who holds the edit lock; the
                ' import stops without touching the sale.
                If Variaveis.X_Bloquear_Registros_Edicao AndAlso IsNumeric(_orcamentoRepositorio.NumeroRegistroBloqueadoEdicao) AndAlso IsNumeric(_orcamentoRepositorio.CodigoUsuarioEditandoRegistro) AndAlso _orcamentoRepositorio.CodigoUsuarioEditandoRegistro <> Variaveis.Codigo_Usuario Then
                    st_Status.Text = "Aguarde... Buscando Código Usuário Edição Dados."

                    Dim Usuario As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_LOGIN", "TBL_USUARIOS", String.Format("CD_CODUSUARIO = {0}", _orcamentoRepositorio.CodigoUsuarioEditandoRegistro), "", "", False)

                    MsgBox("REGISTRO BLOQUEADO!" & ControlChars.NewLine &
                           "OS DADOS ATUAIS ESTÃO SENDO EDITADOS POR OUTRO USUÁRIO." & ControlChars.NewLine &
                           "CÓDIGO USUÁRIO: " & Usuario, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Usuario = String.Empty
                    Usuario = Nothing

                    Exit Sub
                End If

                ' Cd_DAV is set only after all status and lock checks have passed. It is set
                ' before the receipt is opened, so later steps can tie the sale to this DAV.
                Cd_DAV = _orcamentoRepositorio.Codigo

                ' The outcome of opening the receipt is read from Variaveis.iRetorno in the Select
                ' below. Epson counts 0 as success; every other model listed counts 1. Models not
                ' listed are not checked here.
                Abrir_Cupom_Global(False)

                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro 'PRIRIRO
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Pririro_FI_AberturaDoDia", False)
                            Exit Sub
                        End If
                    Case ModeloImpressora.Daruma 'DARUMA FRAMEWORK
                        If Variaveis.iRetorno <> 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If
                        If Variaveis.iRetorno <> 1 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.Epson 'EPSON
                        If Variaveis.iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - EPSON_Obter_Estado_Cupom")
                        End If
                        If Variaveis.iRetorno <> 0 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.ElginX5 'ELGIN
                        If Variaveis.iRetorno <> 1 Then
                            Elgin_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Elgin_VerificaEstadoImpressoraMFD")
                        End If
                        If Variaveis.iRetorno <> 1 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.Sweda 'SWEDA
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - ECF_VerificaEstadoImpressoraMFD")
                        End If
                        If Variaveis.iRetorno <> 1 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.PririroUsb
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Pririro_FI_AberturaDoDia", False)
                            Exit Sub
                        End If
                End Select

                ' The billing form for an Orcamento import drives both the item validation and the
                ' later total check and status update, so it is computed once and passed to all
                ' three.
                Dim FormaFaturamento As FormaFaturamentoNfce = ObterFormaFaturamentoNfce(TipoDocumentoImportar.Orcamento)

                If ValidarExistemItensImportadosPdv(FormaFaturamento) = False Then
                    Exit Sub
                End If

                ' The DAV's header discount (Get_Dados_DAV) is kept on the sale of models 9, 11 and 12,
                ' as the DAV-OS's and the pre-sale's are, for its total, its items' shares and its note.
                If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe) AndAlso IsNumeric(Variaveis.Vl_Desconto) AndAlso CDec(Variaveis.Vl_Desconto) > 0 Then
                    ' Unlike the other updates in this routine, this one is parameterised, so the
                    ' decimal needs no comma-to-dot conversion.
                    RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("UPDATE DBO.TBL_PDV SET VL_DESCONTO = ? WHERE CD_PDV = ?", CDec(Variaveis.Vl_Desconto), CInt(st_PDV.Text))
                End If

                'Importa acrescimo
                If IsNumeric(Vl_Frete) AndAlso Vl_Frete > 0 Then

                    ' The previous surcharge is recorded only when none is set yet. For example,
                    ' with Vl_Acrescimo_Anterior 0 and Vl_Frete 15, both it and Vl_Acrescimo
                    ' become 15; a later import with Vl_Frete 20 leaves the previous value at 15.
                    If CDbl(Variaveis.Vl_Acrescimo_Anterior) <= "0" Then
                        Variaveis.Vl_Acrescimo_Anterior = Vl_Frete
                    End If

                    Variaveis.Vl_Acrescimo = Vl_Frete

                    ' Pririro subtotals through ImpressoraECF only when the sale total is
                    ' positive and the receipt is not yet subtotalized. Models 9, 11 and 12 store
                    ' the surcharge in TBL_PDV instead. Model 10 subtotals through the MFD call
                    ' and exits on any return other than 1.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                If Not Variaveis.ImpressoraECF.Cupom.Status.SubTotalizado Then
                                    Variaveis.ImpressoraECF.Cupom.SubTotalizar()
                                End If
                            End If
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                            ' The value is turned into SQL text by swapping the decimal comma for
                            ' a dot. For example, 12,5 under a comma culture becomes 12.5 in the
                            ' statement.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_ACRESCIMO  = " & Replace(CDbl(Variaveis.Vl_Acrescimo), ",", ".") & "  WHERE CD_PDV = " & st_PDV.Text)
                            Variaveis.X_Acrescimo_Importado = True
                        Case ModeloImpressora.PririroUsb
                            If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                Variaveis.iRetorno = Pririro_FI_SubTotalizaCupomMFD()
                                If Variaveis.iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Pririro_FI_SubTotalizaCupomMFD()", False)
                                    Exit Sub
                                End If
                            End If
                    End Select

                    ' The surcharge flag is written for every model once freight exists, even when
                    ' the Pririro subtotal step was skipped because the sale total was zero.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & st_PDV.Text)

                    ' After an imported surcharge the manual surcharge menu stays disabled, so the
                    ' same sale cannot receive a second surcharge through it.
                    mnu_Outras_Funcoes_Acrescimos.Enabled = False

                    ' Vl_Frete is stored back as display text with two decimals, e.g. 1234.5
                    ' becomes 1,234.50 using the current culture's separators.
                    Vl_Frete = Format(CDbl(Vl_Frete), "#,##0.00")
                    Call Atualiza_SubTotal()
                End If
                ' BUSCA OBSERVAÇÃO DO ORÇAMENTO e ADICIONA CONFORME CONFIGURAÇÃO DO ORÇAMENTO
                Dim X_Importar_Observacao_Orcamento_Nfce As Boolean = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(String.Format("SELECT X_IMPORTAR_OBSERVACAO_ORCAMENTO_NFCE FROM TBL_CONFIGURACOES_ORCAMENTOS WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1}", Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial))

                If (utilizaPlacaKmObsOS OrElse X_Importar_Observacao_Orcamento_Nfce = True) Then
                    ' Single quotes are doubled so a note such as d'agua stays inside the SQL
                    ' literal. Unlike the DAV-OS path, this overwrites any existing DS_OBS instead
                    ' of appending to it.
                    RepositorioBaseEmpresarial.ObterInstancia.Query(String.Format("UPDATE TBL_PDV SET DS_OBS = '{0}' WHERE CD_PDV = {1}", Replace(_orcamentoRepositorio.Observacao, "'", "''"), st_PDV.Text))
                    'valor informado pela entidade de orçamento para gravar no banco quando for finalizado
                    Variaveis.observacaoDav_DavOs = _orcamentoRepositorio.Observacao
                End If


                ' The remaining steps run in a fixed order. Item totals are verified, then the DAV
                ' status is updated, then the subtotal and grid are refreshed from the database.
                VerificarTotalItensImportadosDav(FormaFaturamento)

                AtualizarStatusOrcamento(codigoDav, FormaFaturamento)

                Atualiza_SubTotal()

                Carrega_Grid()

                ' An F5 keystroke is queued to the active window, so the form's F5 handling runs
                ' after this routine returns.
                System.Windows.Forms.SendKeys.Send("{F5}")
            End If

            ' This runs after the If as well, so the TBL_PDV hash is also rewritten when the DAV
            ' was not found.
            Procedures.GravarMD5(String.Format("CD_PDV = {0}", st_PDV.Text), "TBL_PDV", "")

            ' Reached only on a complete run, or after a not-found message; every early Exit Sub
            ' above leaves the searched code in place.
            Variaveis.Codigo_Pesquisado = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Rotina De Importação Cupom Fiscal Aberto DAV-OS"

    ' ROTINA RESPONSÁVEL POR IMPORTAR ORDEM DE SERVIÇO
    ' PARA UM CUPOM NÃO FINALIZADO OU PARA UM NOVO CUPOM FISCAL
    ' O CÓDIGO DA ORDEM DE SERVIÇO DEVE SER ARMAZENADO EM
    ' CÓDIGO DA VARIÁVEL GLOBAL (Codigo_Pesquisado)
    Private Sub ImportarDavOs()
        Dim Rst As ADODB.Recordset
        Dim Sql As String = String.Empty
        Dim Codigo_DavOs As Long = 0
        Dim DavOs As String = String.Empty

        Try
            ' Unlike ImportarDav, the searched code is checked before the ECF configuration, and
            ' no parameter can override it.
            If Variaveis.Codigo_Pesquisado <= 0 Then Exit Sub

            If Verifica_Configuracao_ECF() = False Then
                Exit Sub
            End If

            Codigo_DavOs = Variaveis.Codigo_Pesquisado

            st_Status.Text = "Aguarde... Importando Documento Auxiliar De Venda - DAV-OS."

            ' A fresh ADODB recordset bound to the shared connection is used for the order lookup.
            ' RecordCount below depends on this cursor setup.
            Rst = New ADODB.Recordset
            Sql = String.Empty
            Rst.ActiveConnection = ConexaoBd.CnBanco
            Rst.CursorLocation = 3

            ' The order code is concatenated into the query. The view is read WITH (NOLOCK), so
            ' rows being changed by others are still visible.
            Sql = "SELECT CD_ORDEM, CD_STATUS, NR_CPFCNPJ_CLIENTE, DS_ENTIDADE_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_CLIENTE, DS_UF_CLIENTE, NR_REGISTRO_BLOQUEADO_EDICAO, CD_USUARIO_EDITANDO_REGISTRO, NR_CPFCNPJ_CLIENTE FROM DBO.SEL_ORDEM_SERVICO WITH (NOLOCK) WHERE CD_ORDEM = " & Codigo_DavOs
            DeadLock:
            Try
                ' On failure Get_DeadLock decides whether to retry. A true result jumps back to
                ' the DeadLock label and reopens the same query; a false one lets execution
                ' continue past this Try.
                Rst.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            Catch ex As Exception
                If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then
                    GoTo DeadLock
                End If
            End Try
            Sql = String.Empty

            If Rst.RecordCount > 0 Then
                st_Status.Text = "Aguarde... Pesquisando Entidade do DAV-OS."
                Dim CpfCnpj As String = ""
                Dim Entidade As String
                Dim EntidadeEndereco As String
                Dim EntidadeBairro As String
                Dim EntidadeCodigo As String
                Dim EntidadeUf As String

                ' Only the CPF/CNPJ column is guarded against DBNull, defaulting to an empty
                ' string; the other customer columns are assigned as they come.
                If Not IsDBNull(Rst.Fields("NR_CPFCNPJ_CLIENTE").Value) Then CpfCnpj = Rst.Fields("NR_CPFCNPJ_CLIENTE").Value
                EntidadeEndereco = Rst.Fields("DS_ENDERECO_CLIENTE").Value
                Entidade = Rst.Fields("DS_ENTIDADE_CLIENTE").Value
                EntidadeBairro = Rst.Fields("DS_BAIRRO_CLIENTE").Value
                EntidadeCodigo = Rst.Fields("CD_CLIENTE").Value
                EntidadeUf = Rst.Fields("DS_UF_CLIENTE").Value


                ' Address and district are joined with one space, e.g. "Rua A 10" and "Centro"
                ' give "Rua A 10 Centro"; the result feeds the customer data for the imported
                ' receipt.
                Dados_Lancamento_Importar = New Dados_Importar_Cupom(CpfCnpj, Entidade, EntidadeEndereco & " " & EntidadeBairro, EntidadeCodigo, EntidadeUf, False)

                ' Status 2 is handled like a finished DAV. A numeric receipt number found in
                ' TBL_PDV for this order is shown and Cd_DAV_OS is reset; otherwise a status
                ' message is shown. Both branches exit.
                If Rst.Fields("CD_STATUS").Value = 2 Then
                    If IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & Rst.Fields("CD_ORDEM").Value, "", "", False)) Then
                        MsgBox("DAV-OS JÁ EMITIDO PARA O CUPOM FISCAL NR.: " & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & Rst.Fields("CD_ORDEM").Value, "", "", False), vbExclamation, My.Application.Info.Title)
                        Cd_DAV_OS = 0
                        Exit Sub
                    Else
                        MsgBox("O STATUS DO DAV-OS NÃO PERMITE IMPORTAÇÃO!", vbExclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

                ' Status 4 is treated as cancelled and stops the import.
                If Rst.Fields("CD_STATUS").Value = 4 Then
                    MsgBox("DAV-OS ENCONTRA-SE CANCELADA.", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' The lock check needs the lock setting on, both lock fields numeric, and the
                ' editing user's code different from Variaveis.Codigo_Usuario.
                If Variaveis.X_Bloquear_Registros_Edicao AndAlso (IsNumeric(Rst.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value) And IsNumeric(Rst.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value)) AndAlso Rst.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value <> Variaveis.Codigo_Usuario Then
                    st_Status.Text = "Aguarde... Buscando Código Usuário Edição Dados."
                    DavOs = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_LOGIN", "TBL_USUARIOS", "CD_CODUSUARIO = " & Rst.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value, "", "", False)
                    MsgBox("REGISTRO BLOQUEADO!" & ControlChars.NewLine &
                           "OS DADOS ATUAIS ESTÃO SENDO EDITADOS POR OUTRO USUÁRIO." & ControlChars.NewLine &
                           "CÓDIGO USUÁRIO: " & DavOs, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    DavOs = String.Empty
                    DavOs = Nothing
                    Exit Sub
                End If

                ' The order is bound to the sale only after the status and lock checks pass.
                Cd_DAV_OS = Rst.Fields("CD_ORDEM").Value

                'busca em qual cmb_FormaPagamento foi cadastrado o orçamento conforme configurado na tabela
                'sempre irá buscar, independente desta opção estar ativa ou não
                Dim idxItemCmb As Integer = cmb_FormaPagamento.FindString($"{CType(Rst.Fields("CD_FORMA_PAGAMENTO").Value, Object).ToString()} -")

                'verifica se foi encontrado o cadastro da forma pagamento no PDV
                If (idxItemCmb >= 0) Then
                    ' Selecting the item here lets the sale start with the order's payment method;
                    ' a missing method only shows a message and the import goes on.
                    cmb_FormaPagamento.SelectedIndex = idxItemCmb
                Else
                    Mensagem_Padrao($"Forma de pagamento: { CType(Rst.Fields("DS_FORMA_PAGAMENTO").Value, Object).ToString() } não esta configurada para o PDV", 2)
                End If


                Abrir_Cupom_Global(False)

                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro 'PRIRIRO
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV OS - Pririro_FI_AberturaDoDia", False)
                            Exit Sub
                        End If
                    Case ModeloImpressora.Daruma 'DARUMA FRAMEWORK
                        If Variaveis.iRetorno <> 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If
                        If Variaveis.iRetorno <> 1 Then Exit Sub
                    Case ModeloImpressora.Epson 'EPSON
                        If Variaveis.iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV OS - EPSON_Obter_Estado_Cupom")
                        End If
                        If Variaveis.iRetorno <> 0 Then Exit Sub
                    Case ModeloImpressora.ElginX5 'ELGIN
                        If Variaveis.iRetorno <> 1 Then
                            Elgin_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV OS - Elgin_VerificaEstadoImpressoraMFD")
                        End If
                        If Variaveis.iRetorno <> 1 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.Sweda 'SWEDA
                        If Variaveis.iRetorno <> 1 Then
                            Sweda_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV OS - ECF_VerificaEstadoImpressoraMFD")
                        End If
                        If Variaveis.iRetorno <> 1 Then
                            Exit Sub
                        End If
                    Case ModeloImpressora.PririroUsb
                        If Variaveis.iRetorno <> 1 Then
                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV OS - Pririro_FI_AberturaDoDia", False)
                            Exit Sub
                        End If
                End Select

                ' The DAV-OS path also requires Get_Cupom_Aberto to report an open receipt before
                ' any item check, which ImportarDav does not ask for.
                If Get_Cupom_Aberto(False) = False Then
                    Exit Sub
                End If

                Dim FormaFaturamento As FormaFaturamentoNfce = ObterFormaFaturamentoNfce(TipoDocumentoImportar.OrdemServico)

                If ValidarExistemItensImportadosPdv(FormaFaturamento) = False Then
                    Exit Sub
                End If

                Dim Vl_DescontoItem = ""
                ' The discount is read back from TBL_PDV itself, defaulting to 0 when no row or
                ' value exists, so only a positive stored discount enters the block below.
                Vl_DescontoItem = retornarValorConsulta(Of Decimal)("SELECT VL_DESCONTO FROM TBL_PDV where CD_PDV = " & st_PDV.Text, 0, False)

                'Importa desconto
                If IsNumeric(Vl_DescontoItem) AndAlso Vl_DescontoItem > 0 Then

                    Variaveis.Vl_Desconto = Vl_DescontoItem

                    ' Unlike the DAV freight path, Pririro here subtotals without first checking
                    ' whether the receipt is already subtotalized.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro 'PRIRIRO
                            If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                Variaveis.ImpressoraECF.Cupom.SubTotalizar()

                            End If
                        Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                            ' For NFC-e, SAT and MF-e the discount is written back with a dot
                            ' decimal, e.g. 7,25 becomes 7.25. The imported-discount flag is then
                            ' raised for later steps.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_DESCONTO  = " & Replace(CDbl(Vl_DescontoItem), ",", ".") & "  WHERE CD_PDV = " & st_PDV.Text)
                            Variaveis.X_Desconto_Importado = True
                        Case ModeloImpressora.PririroUsb
                            If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                Variaveis.iRetorno = Pririro_FI_SubTotalizaCupomMFD()
                                If Variaveis.iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Pririro_FI_SubTotalizaCupomMFD()", False)
                                    Exit Sub
                                End If
                            End If
                    End Select
                    Call Atualiza_SubTotal()
                End If

                ' BUSCA PLACA K.M OBSERVAÇÃO DA O.S CONFORME PARAMETRO NO PDV
                If utilizaPlacaKmObsOS Then
                    ' The order text is built from TBL_ORDEM_SERVICO and has its quotes doubled
                    ' before it is embedded in the UPDATE below.
                    Dim obsOs As String = BuscarPlacaKmOrdemServico(Codigo_DavOs)
                    Dim obsOsSql As String = Replace(obsOs, "'", "''")
                    ' An empty or NULL DS_OBS takes the OS text. A DS_OBS containing ' - Ordem de
                    ' Serviço Nr. ' has that text stripped and the OS text added. Anything else
                    ' gets the OS text appended after a CR LF line break. For example, 'X' becomes
                    ' 'X' + CRLF + 'OS:15 PLACA:ABC1234 KM:5200'.
                    RepositorioBaseEmpresarial.ObterInstancia.Query($"UPDATE TBL_PDV SET DS_OBS = IIF(DS_OBS IS NULL OR DS_OBS = '', '{obsOsSql}', IIF((DS_OBS LIKE '% - Ordem de Serviço Nr. %'), REPLACE(DS_OBS, ' - Ordem de Serviço Nr. ', '') +'{obsOsSql}', DS_OBS + CHAR(13)+CHAR(10) + '{obsOsSql}') ) WHERE CD_PDV = {st_PDV.Text}")
                    'valor informado pela entidade de orçamento para gravar no banco quando for finalizado
                    Variaveis.observacaoDav_DavOs = obsOs
                End If

                ' Items are checked against the order before its status is changed, and the
                ' TBL_PDV hash is rewritten only after both.
                VerificarTotalItensImportadosDavOs(FormaFaturamento)

                AtualizarStatusOrdemServico(Codigo_DavOs, FormaFaturamento)

                Procedures.GravarMD5(String.Format("CD_PDV = {0}", st_PDV.Text), "TBL_PDV", "")

                Vl_DescontoItem = String.Empty
                Vl_DescontoItem = Nothing
                System.Windows.Forms.SendKeys.Send("{F5}")
            Else
                MsgBox("DAV-OS NÃO IMPORTADA!", vbExclamation, My.Application.Info.Title)
            End If

            ' This point is reached only when no early Exit Sub ran. Those exits leave
            ' Codigo_Pesquisado set; Rst is closed in the Finally block.
            Rst.Close()
            ' Clearing Codigo_Pesquisado here means a repeated import needs a new search. Any
            ' early exit keeps the old code.
            Rst = Nothing
            Variaveis.Codigo_Pesquisado = Nothing
            Sql = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' Closing only when State is 1 avoids a second Close on a recordset already closed on
            ' the normal path.
            If Rst IsNot Nothing AndAlso Rst.State = 1 Then Rst.Close()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' ROTINA RESPONSÁVEL POR BUSCAR INFORMAÇÕES NA TABELA DE ORDEM DE SERVIÇO
    ''' PARA GERAR UMA OBSERVAÇÃO NO CUPOM FISCAL
    ''' </summary>
    ''' <param name="cdOrdem">CÓDIGO DA ORDEM DE SERVIÇO</param>
    ''' <returns>RETORNA UM TEXTO COM A ORDEM, A PLACA E O KM DA TABELA DE ORDEM DE SERVIÇO</returns>
    Function BuscarPlacaKmOrdemServico(cdOrdem As Long) As String
        ' Builds one text value per order, e.g. CD_ORDEM 15, plate ABC1234 and mileage 5200.7 give
        ' 'OS:15 PLACA:ABC1234 KM:5200'. The mileage goes through INTEGER first, so any fraction
        ' is dropped.
        Dim sql As String = String.Format("SELECT 'OS:' + CONVERT(VARCHAR,CD_ORDEM) + ' PLACA:' + CONVERT(VARCHAR, NR_PLACA) + ' KM:' + CONVERT(VARCHAR, CONVERT(INTEGER,NR_QUILOMETRAGEM)) FROM TBL_ORDEM_SERVICO where CD_ORDEM = {0}", cdOrdem)
        ' When no row matches, the default Nothing is returned, and the caller then writes it into
        ' DS_OBS through the quote-doubling Replace.
        Return retornarValorConsulta(Of String)(sql, Nothing, False)
    End Function

#End Region

End Class
