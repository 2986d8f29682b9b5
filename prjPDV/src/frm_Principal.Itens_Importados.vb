' Checks, after a DAV, DAV-OS or pre-sale is imported into the open fiscal document, that the
' document holds as many items as the source record. Each check counts rows with COUNT queries,
' keyed by shared form state: Cd_DAV, Cd_DAV_OS or Cd_Pre_Venda for the source, and st_PDV.Text
' for the sale. On a mismatch it cancels the open coupon and then shows a message worded for the
' configured printer model.
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports prj_PDV.Variaveis


Imports Pririro.BemaFI32


Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The expected total is the sum of the DAV's product rows and service rows. FormaFaturamento
    ''' decides which are counted: Servicos skips products, Produtos skips services, and any other
    ''' value counts both. Example: 3 products and 2 services under a mixed mode expect 5, so 4
    ''' imported items triggers cancellation.
    ''' </summary>
    Private Sub VerificarTotalItensImportadosDav(FormaFaturamento As FormaFaturamentoNfce)
        Dim vTotalItens As Integer = ObterTotalItensImportados()
        Dim vTotalItensDav As Integer = 0
        Dim vTotalItensDavOs As Integer = 0

        If FormaFaturamento <> FormaFaturamentoNfce.Servicos Then
            vTotalItensDav = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_ORCAMENTO) FROM TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = {0}", Cd_DAV), 0, False)
        End If

        If FormaFaturamento <> FormaFaturamentoNfce.Produtos Then
            vTotalItensDavOs = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_ORCAMENTO) FROM TBL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = {0}", Cd_DAV), 0, False)
        End If

        ' Nothing happens when the counts match. The cancel runs before the message, so the
        ' document is already gone when the user reads it.
        If vTotalItens <> vTotalItensDav + vTotalItensDavOs Then
            'Cancela o cupom aberto
            Cancelar_Cupom_Global(True, False)
            ' The message wording follows the document type: NFC-e, SAT CF-e, or the printer
            ' coupon for any other model.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Nfce
                    MsgBox("DAV NÃO IMPORTADO! TOTAL DE ITENS DA NOTA FISCAL CONSUMIDOR ELETRÔNICA NÃO CONFEREM COM O DAV.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.SatCfe
                    MsgBox("DAV NÃO IMPORTADO! TOTAL DE ITENS DO CUPOM FISCAL ELETRÔNICO NÃO CONFEREM COM O DAV.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case Else
                    MsgBox("DAV NÃO IMPORTADO! TOTAL DE ITENS DO CUPOM FISCAL NÃO CONFEREM COM O DAV.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the DAV check for a DAV-OS. Here the imported count is read straight from
    ''' TBL_PDV_ITENS for the current PDV, not through ObterTotalItensImportados. Products and
    ''' services are counted from the service-order tables keyed by Cd_DAV_OS.
    ''' </summary>
    Private Sub VerificarTotalItensImportadosDavOs(FormaFaturamento As FormaFaturamentoNfce)
        Dim vTotalItens As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_PDV) FROM TBL_PDV_ITENS WHERE CD_PDV = {0}", st_PDV.Text), 0, False)
        Dim vTotalItensDavOs As Integer = 0
        Dim vTotalItensDavOsServicos As Integer = 0

        If FormaFaturamento <> FormaFaturamentoNfce.Servicos Then
            vTotalItensDavOs = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_ORDEM) FROM TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = {0}", Cd_DAV_OS), 0, False)
        End If

        If FormaFaturamento <> FormaFaturamentoNfce.Produtos Then
            vTotalItensDavOsServicos = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(CD_ORDEM) FROM TBL_ORDEM_SERVICO_SERVICOS WHERE CD_ORDEM = {0}", Cd_DAV_OS), 0, False)
        End If

        ' With Servicos, only service rows are expected; with Produtos, only product rows.
        If vTotalItens <> vTotalItensDavOs + vTotalItensDavOsServicos Then
            'Cancela o cupom aberto
            Cancelar_Cupom_Global(True, False)
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Nfce
                    MsgBox("DAV-OS NÃO IMPORTADO! TOTAL DE ITENS DA NOTA FISCAL CONSUMIDOR ELETRÔNICA NÃO CONFEREM COM O DAV-OS.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case ModeloImpressora.SatCfe
                    MsgBox("DAV-OS NÃO IMPORTADO! TOTAL DE ITENS DO CUPOM FISCAL ELETRÔNICO NÃO CONFEREM COM O DAV-OS.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Case Else
                    MsgBox("DAV-OS NÃO IMPORTADO! TOTAL DE ITENS DO CUPOM FISCAL NÃO CONFEREM COM O DAV-OS.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Declared with no As clause, so callers receive the stored value as Object.
    ''' </summary>
    Public Function getIdPdvDemaisDocumentos()
        Return _idPdvDemaisDocumentos
    End Function

    ''' <summary>
    ''' The pre-sale check has no billing-mode split: all pre-sale item rows are compared with all
    ''' PDV item rows.
    ''' </summary>
    Private Sub Verifica_Itens_Pre_Venda()
        Try

            Dim vTotalItensDoc As String = String.Empty

            Dim Total_Itens As String = String.Empty

            ' The status bar is updated before each query to show which count is in progress.
            st_Status.Text = "Aguarde... Verificando Itens Do Cupom Fiscal."
            vTotalItensDoc = Busca_Count("TBL_PDV_ITENS", "CD_PDV = " & st_PDV.Text)
            st_Status.Text = "Aguarde... Verificando Itens Da Pré-Venda."
            Total_Itens = Busca_Count("TBL_PDV_PRE_VENDA_ITENS", "CD_PRE_VENDA = " & Cd_Pre_Venda)

            If vTotalItensDoc <> Total_Itens Then
                'Cancela o cupom aberto
                Cancelar_Cupom_Global(True, False)
                Select Case Codigo_Modelo_Impressora
                    Case ModeloImpressora.Nfce
                        MsgBox("PRÉ-VENDA NÃO IMPORTADA! TOTAL DE ITENS DA NOTA FISCAL CONSUMIDOR ELETRÔNICA NÃO CONFEREM COM A PRÉ-VENDA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Case ModeloImpressora.SatCfe
                        MsgBox("PRÉ-VENDA NÃO IMPORTADA! TOTAL DE ITENS DO CUPOM FISCAL ELETRÔNICO NÃO CONFEREM COM A PRÉ-VENDA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Case Else
                        MsgBox("PRÉ-VENDA NÃO IMPORTADA! TOTAL DE ITENS DO CUPOM FISCAL NÃO CONFEREM COM A PRÉ-VENDA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End Select
            End If

            Total_Itens = Nothing

        Catch ex As Exception

            ' Any failure, including one during the cancellation, is passed to Trata_Erros with
            ' this method's name. The two DAV checks have no handler, so their exceptions reach
            ' the caller.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

End Class
