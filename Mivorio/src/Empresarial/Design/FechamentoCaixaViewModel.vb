' Opens and closes the user's cash register session as rows of TBL_FINANCEIRO_CAIXA, asking the
' operator through message boxes before each write. AbrirCaixaPDV first loads the user through
' FinanceiroRepositorio and needs a cash account on it. It then looks up the session and either
' inserts a new one or, for an open one, shows the day's totals from TotaisCaixa and stamps its
' closing time. Both the SQL here and FinanceiroRepositorio go through the one repository given to
' the constructor.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Repositorio.Financeiro

Namespace Mivorio.Empresarial.Design.ViewModels.Financeiro.FechamentoCaixa

    ''' <summary>
    ''' Opening and closing of the user's cash register session (TBL_FINANCEIRO_CAIXA) from the
    ''' PDV: with no session open it offers to open one on the user's cash account; with one open
    ''' it offers to close it.
    ''' </summary>
    Public Class FechamentoCaixaViewModel

        ''' <summary>
        ''' Used directly for the INSERT, UPDATE and totals queries, and also wrapped by
        ''' _financeiro, so every read and write goes through the same repository.
        ''' </summary>
        Private ReadOnly _repositorio As RepositorioBaseAdodb
        Private ReadOnly _financeiro As FinanceiroRepositorio
        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer
        ''' <summary>
        ''' Optional, 0 by default; it is only handed to ObterHistoricoCaixa to pick the session.
        ''' </summary>
        Private ReadOnly _codigoCaixa As Integer

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb, ByVal codigoUsuario As Integer, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, Optional ByVal codigoCaixa As Integer = 0)
            _repositorio = repositorio
            _financeiro = New FinanceiroRepositorio(repositorio)
            _codigoUsuario = codigoUsuario
            _codigoEmpresa = codigoEmpresa
            _codigoFilial = codigoFilial
            _codigoCaixa = codigoCaixa
        End Sub

        Public Sub AbrirCaixaPDV()
            Dim usuario = _financeiro.ObterUsuario(_codigoUsuario)
            ' The cash account is required later, both for the new session row and for the totals,
            ' so without it the method only warns and writes nothing.
            If usuario Is Nothing OrElse Not usuario.CodigoContaCorrente.HasValue Then
                MessageBox.Show("O usuário não tem conta corrente de caixa configurada.", "Caixa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Dim caixa = _financeiro.ObterHistoricoCaixa(usuario, _codigoCaixa)
            ' No session found: on Yes a new row is inserted, its five ? parameters bound in order
            ' to user, company, branch, cash account and the current time, with DT_FECHAMENTO left
            ' out.
            If caixa Is Nothing Then
                If MessageBox.Show("Nenhum caixa aberto. Deseja abrir o caixa agora?", "Caixa", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    _repositorio.ExecutarComando("INSERT INTO DBO.TBL_FINANCEIRO_CAIXA (CD_USUARIO, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, DT_ABERTURA) VALUES (?, ?, ?, ?, ?)",
                                                 _codigoUsuario, _codigoEmpresa, _codigoFilial, usuario.CodigoContaCorrente.Value, Date.Now)
                End If
            ElseIf Not caixa.DataFechamento.HasValue AndAlso
                   MessageBox.Show(String.Format("Caixa {0} aberto em {1:g}.", caixa.Codigo, caixa.DataAbertura) & vbCrLf & TotaisCaixa(caixa, usuario.CodigoContaCorrente.Value) &
                                   vbCrLf & "Deseja fechar o caixa?", "Caixa", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Reached only when the session has no DataFechamento and the operator answers
                ' Yes; for a session that already has a closing date the method does nothing.
                _repositorio.ExecutarComando("UPDATE DBO.TBL_FINANCEIRO_CAIXA SET DT_FECHAMENTO = ? WHERE CD_CAIXA = ?", Date.Now, caixa.Codigo)
            End If
        End Sub

        ''' <summary>
        ''' What the day of the session holds: the user's finished sales by payment method (paid less
        ''' change), the top-ups and other entries into the cash account, the withdrawals out of it,
        ''' and the cash balance (cash sales plus entries less withdrawals).
        ''' </summary>
        Private Function TotaisCaixa(ByVal caixa As Global.Mivorio.Empresarial.Entities.Financeiro.HistoricoCaixa, ByVal contaCorrente As Integer) As String
            ' The totals start at midnight of the opening day, not at the opening time: a session
            ' opened at 14:30 also counts that day's sales from 09:00. A session with no
            ' DataAbertura falls back to Date.MinValue, so every row passes the date filters.
            Dim abertura As Date = caixa.DataAbertura.GetValueOrDefault().Date
            Dim texto As New System.Text.StringBuilder()
            Dim dinheiro As Decimal = 0
            ' Each row is late-bound through Object, so its columns are read by name and need
            ' Option Strict Off. Change is subtracted per payment, and a NULL change counts as 0:
            ' a payment of 100 with 20 change adds 80.
            For Each venda As Object In _repositorio.BuscarTodosPorQuery(Of Object)(
                "SELECT F.DS_FORMA_PAGAMENTO, F.CD_TIPO_PAGAMENTO, SUM(M.VL_PAGAMENTO - COALESCE(M.VL_TROCO, 0)) AS VL_TOTAL FROM DBO.TBL_PDV P " &
                "INNER JOIN DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS M ON M.CD_PDV = P.CD_PDV INNER JOIN DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO F ON F.CD_FORMA_PAGAMENTO = M.CD_FORMA_PAGAMENTO " &
                "WHERE P.CD_USUARIO = ? AND P.CD_EMPRESA = ? AND P.CD_FILIAL = ? AND P.CD_STATUS = 2 AND P.DT_LANCAMENTO >= ? GROUP BY F.DS_FORMA_PAGAMENTO, F.CD_TIPO_PAGAMENTO ORDER BY F.DS_FORMA_PAGAMENTO",
                _codigoUsuario, _codigoEmpresa, _codigoFilial, abertura)
                texto.Append(String.Format("Vendas {0}: {1:N2}", venda.DS_FORMA_PAGAMENTO, CDec(venda.VL_TOTAL)) & vbCrLf)
                ' Only forms whose CD_TIPO_PAGAMENTO is 0 go into the cash balance, while every
                ' form gets its own line.
                If CInt(venda.CD_TIPO_PAGAMENTO) = 0 Then dinheiro += CDec(venda.VL_TOTAL)
            Next
            ' Entries into the cash account are its daily entries plus the transfers into it.
            ' COALESCE turns an empty sum into 0, so the query always returns a number.
            Dim entradas As Decimal = _repositorio.BuscarPorQuery(Of Decimal)(
                "SELECT COALESCE((SELECT SUM(VL_ENTRADA) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_CONTA_CORRENTE = ? AND DT_CADASTRO >= ?), 0) + " &
                "COALESCE((SELECT SUM(VL_TRANSFERENCIA) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE CD_CONTA_CORRENTE_ENTRADA = ? AND DT_CADASTRO >= ?), 0)",
                contaCorrente, abertura, contaCorrente, abertura)
            ' Withdrawals mirror the entries: daily outgoing values plus the transfers out of the
            ' account.
            Dim saidas As Decimal = _repositorio.BuscarPorQuery(Of Decimal)(
                "SELECT COALESCE((SELECT SUM(VL_SAIDA) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_CONTA_CORRENTE = ? AND DT_CADASTRO >= ?), 0) + " &
                "COALESCE((SELECT SUM(VL_TRANSFERENCIA) FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE CD_CONTA_CORRENTE_SAIDA = ? AND DT_CADASTRO >= ?), 0)",
                contaCorrente, abertura, contaCorrente, abertura)
            texto.Append(String.Format("Suprimentos: {0:N2}", entradas) & vbCrLf)
            texto.Append(String.Format("Sangrias: {0:N2}", saidas) & vbCrLf)
            ' For example, cash sales of 150, top-ups of 50 and withdrawals of 30 give a cash
            ' balance of 170.
            texto.Append(String.Format("Saldo em dinheiro: {0:N2}", dinheiro + entradas - saidas))
            Return texto.ToString()
        End Function

    End Class

End Namespace
