Imports Mivorio.Empresarial.Repositorio

Namespace Mivorio.Empresarial.IntegracaoTributario

    ''' <summary>
    ''' The cash-book line (register Q100: money in or out of a bank account linked to the tax
    ''' bookkeeping) of an accounting entry already written to LCTOCTB, kept in the tax database's
    ''' CCTOCTBQ100 under the entry's company and key. Receivables (CONTAS_A_RECEBER) are money in,
    ''' everything else money out. A second run of the same entry rewrites its line.
    ''' </summary>
    Public Class IntegracaoLancamentoQ100

        Private ReadOnly _repositorioEmpresarial As Global.Mivorio.Empresarial.Repositorio.RepositorioBase
        Private ReadOnly _repositorioTributario As Global.Mivorio.Empresarial.Repositorio.RepositorioBase
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer
        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _origem As String
        Private ReadOnly _tipo As TipoIntegracao

        Public Sub New(ByVal repositorioEmpresarial As Global.Mivorio.Empresarial.Repositorio.RepositorioBase, ByVal repositorioTributario As Global.Mivorio.Empresarial.Repositorio.RepositorioBase, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer,
                       ByVal codigoUsuario As Integer, ByVal origem As String, ByVal tipo As TipoIntegracao)
            _repositorioEmpresarial = repositorioEmpresarial
            _repositorioTributario = repositorioTributario
            _codigoEmpresa = codigoEmpresa
            _codigoFilial = codigoFilial
            _codigoUsuario = codigoUsuario
            _origem = origem
            _tipo = tipo
        End Sub

        Public Sub IntegrarQ100(ByVal lcto As Global.nMivorio.IntegracaoContabil.IntegracaoCtb)
            Dim entrada As Decimal = If(_tipo = TipoIntegracao.CONTAS_A_RECEBER, lcto.ValorLctoCtb, 0D)
            Dim saida As Decimal = If(_tipo = TipoIntegracao.CONTAS_A_RECEBER, 0D, lcto.ValorLctoCtb)
            Dim numero As Object = If(lcto.NumeroDcto Is Nothing OrElse IsDBNull(lcto.NumeroDcto), Nothing, Convert.ToString(lcto.NumeroDcto))

            _repositorioTributario.ExecutarComando("DELETE FROM CCTOCTBQ100 WHERE CODIGOEMPRESA = ? AND CHAVELCTOCTB = ?", lcto.CodigoEmpresa, lcto.ChaveLctoCtb)
            _repositorioTributario.ExecutarComando(
                "INSERT INTO CCTOCTBQ100 (CODIGOEMPRESA, CHAVELCTOCTB, CODIGOESTAB, DATALCTOCTB, NUMERODCTO, COMPLHIST, VALORENTRADA, VALORSAIDA, CODIGOUSUARIO, ORIGEMDADO) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                lcto.CodigoEmpresa, lcto.ChaveLctoCtb, lcto.CodigoEstab, lcto.DataLctoCtb, numero, lcto.ComplHist, entrada, saida, _codigoUsuario, _origem)
        End Sub

    End Class

End Namespace
