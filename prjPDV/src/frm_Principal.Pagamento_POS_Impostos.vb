' Part of the main sales form, handling POS card payments, a certificate-menu toggle, tax
' recalculation and disposal. ObterNsuPagamento chooses the NSU to record, taking it from the
' operator receipt for SiTef POS payments. IntegrarPosStone sends a sale's payment to a Stone POS
' and waits for confirmation by webhook or by a manual dialog. It shares the form fields
' _formaPagamento, _configuracaoFaturamento, _cancelouPOS and _verificaPagamentoCartaoBandeiraNsu,
' and uses st_PDV.Text as the sale number. CalcularImpostos runs the discount procedure, then the
' tax rules, then the reform totals.
Imports DirectShowLib
Imports nMivorio.TabOrder
Imports System.ComponentModel
Imports nMivorio.SATCFe
Imports System.Text.RegularExpressions
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento.Pdv
Imports Mivorio.Empresarial.Design.Utils
Imports Mivorio.Empresarial.Negocios.ReformaTributaria
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Entities.Integrador.Enumeradores
Imports Mivorio.Empresarial.Negocios.Integracoes.OpenFone
Imports Mivorio.Empresarial.Utilitarios.Eventos

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    'Variavel criada para solucionar o single de paradigma.

    'Verifica se o usuário cancelou o POS, evitando a integração

    'Exigido pelo Windows Form Designer

#Region "Pagamento POS"
    ''' <summary>
    ''' Se não existir um "NSU" prencher com o recibo
    ''' </summary>
    Private Function ObterNsuPagamento(formaPagamentoValidacao As Mivorio.Empresarial.Entities.FormaPagamento, descricaoReciboOperadora As String, nsu As String) As String
        ' Only POS_SITEF payment forms try to read an NSU from the receipt; all others keep this
        ' empty and fall through to the supplied nsu.
        Dim nsuNfce As String = String.Empty
        If formaPagamentoValidacao.FormaPagamentoNfe = Mivorio.Empresarial.Entities.Financeiro.Enumeradores.ETipoPagamentoTefNfe.POS_SITEF Then


            ' A receipt holding "CV-000123" yields group "000123", which TrimStart turns into
            ' "123"; "CV-000" trims to an empty string.
            Dim match As Match = Regex.Match(descricaoReciboOperadora, "CV-(\d+)")

            If match.Success Then
                nsuNfce = match.Groups(1).Value.TrimStart("0"c)
            Else
                nsuNfce = Nothing

            End If

        End If

        ' Nothing, empty or whitespace, including an all-zero CV number, falls back to the nsu
        ' argument.
        If (String.IsNullOrWhiteSpace(nsuNfce)) Then
            Return nsu
        End If

        Return nsuNfce
    End Function

#Region "PagamentoPosStone"
    Private Function IntegrarPosStone(executouPix As Boolean, valorPagar As Decimal) As Boolean
        ' Payment forms that are not POS-based skip the integration and count as successful.
        If Not _formaPagamento.TefPos Then Return True

        Dim servicoStonePdv As New Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv.IntegracaoStonePdvServico(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, RepositorioBaseEmpresarial.ObterInstancia, st_PDV.Text, Variaveis.Codigo_Usuario)
        ' Without a Stone key the plain POS call is used instead, and only when a Pix payment has
        ' not already run.
        If _configuracaoFaturamento Is Nothing OrElse String.IsNullOrEmpty(_configuracaoFaturamento.CodigoChaveStone) Then
            If Not executouPix Then
                ChamarPos(servicoStonePdv, valorPagar)
            End If
        Else
            Try
                ' The payment is registered first so its record can be attached to the order sent
                ' to the POS.
                Dim dadosPagamentoPdv = servicoStonePdv.InserirPagamentoMultiplasFormas(PopularPdvFormasPagamentoMultiplas(valorPagar))
                servicoStonePdv.EnvioPedidoPagamentoPdv(SelecionarDadosTransacao(valorPagar), dadosPagamentoPdv, _formaPagamento.TefPos)
                ' _cancelouPOS is reset before returning, so the next payment starts uncancelled;
                ' this is the only path that returns False.
                _verificaPagamentoCartaoBandeiraNsu = PesquisarWebHook(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, st_PDV.Text)
                If _cancelouPOS Then
                    _cancelouPOS = False
                    Return False
                End If
                If Not _verificaPagamentoCartaoBandeiraNsu Then
                    ' When the webhook did not confirm the payment, a dialog lets the operator
                    ' enter the brand and NSU by hand.
                    Dim consultaPedidoVm = New InformarDadosPOSViewModel(RepositorioBaseEmpresarial.ObterInstancia, st_PDV.Text, dadosPagamentoPdv.Codigo, servicoStonePdv, Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)
                    consultaPedidoVm.ValidarVisibilidadeWebHook(True)
                    Call (New WindowManager).ShowDialog(consultaPedidoVm)
                    If Not consultaPedidoVm.ConsultaWebHook Then
                        If consultaPedidoVm.Sucesso Then
                            dadosPagamentoPdv.Bandeira = consultaPedidoVm.Bandeira?.Nome
                            dadosPagamentoPdv.Nsu = consultaPedidoVm.Nsu
                            ' The brand name is null-safe, so a dialog without a selected brand
                            ' stores Nothing.
                            servicoStonePdv.AtualizarPagamentoMultiplasFormas(dadosPagamentoPdv)
                        Else
                            MsgBox("Não foi informado dados Ref. POS", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            ' The method still returns True here, as it does after any caught
                            ' exception.
                            Return True
                        End If
                    End If
                End If

                ' Orders are closed only after the confirmation steps above finish without
                ' returning early.
                servicoStonePdv.FechamentoPedidos(st_PDV.Text, False)
            Catch Ex As Exception
                MsgBox($"Erro ao processar pagamento no POS: {vbCr}" & Ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Return True
            End Try
        End If
        Return True
    End Function
#End Region
#End Region
    Private Sub mnuCentralCertificado_Click(sender As Object, e As EventArgs) Handles mnuCentralCertificado.Click
        Try
            'altera o texto do menu para "Ativo" para manter nomeado e fica mais visivel para o usuario
            If mnuCentralCertificado.Text.Contains("(Ativo)") Then
                ' A menu text containing "(Ativo)" marks the central as active; this handler only
                ' deactivates it, and activation must be done elsewhere.
                If MessageBox.Show("Deseja realmente desativar o uso da Central de Certificados?", "Confirmação", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Call Variaveis.CentralCertificadosServico.DesabilitarCentralCertificados()
                    AtualizarStatusMenu(mnuCentralCertificado, False)
                End If
            Else
                MsgBox("Para utilizar a Central de Certificados, ative-a no Mivorio Empresarial. (Administração -> Central de Certificados (Inativo))", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            ' The current method name is appended so the error log shows which event failed.
            Trata_Erros(ex.Message & vbCrLf & String.Format("Natureza do Evento: {0}", Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, ex)
        End Try
    End Sub

    Private Sub CalcularImpostos()
        ' The stored procedure runs first, then the tax rules with argument 4, then the reform
        ' totals, each keyed by the sale number in st_PDV.
        RepositorioBaseEmpresarial.ObterInstancia.Query($"SP_RATEIO_DESCONTOS_PVD {st_PDV.Text}")
        Call Verifica_Regra_Impostos(Me, st_PDV.Text, 4)
        CalcularImpostosReforma()

    End Sub
    Private Sub CalcularImpostosReforma()
        ' The entity code comes from the current branch's row in TBL_EMPRESAS_FILIAIS and is used
        ' for the reform totals of the TBL_PDV header.
        Dim cdEntidade As Integer = Busca_Campo_Tabela(Me.Name, Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", $"CD_ENTIDADE = (SELECT CD_ENTIDADE FROM TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = {Variaveis.Codigo_Filial})", "", "", False)
        _reformaTributariaServico.CalcularTotaisCabecalho("TBL_PDV", st_PDV.Text, cdEntidade)
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Designer components are released only on an explicit dispose, and the Finally block
            ' ensures the base Dispose always runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
