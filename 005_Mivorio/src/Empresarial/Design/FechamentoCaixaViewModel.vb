Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Repositorio.Financeiro

Namespace Mivorio.Empresarial.Design.ViewModels.Financeiro.FechamentoCaixa

    ''' <summary>
    ''' Opening and closing of the user's cash register session (TBL_FINANCEIRO_CAIXA) from the
    ''' PDV: with no session open it offers to open one on the user's cash account; with one open
    ''' it offers to close it.
    ''' </summary>
    Public Class FechamentoCaixaViewModel

        Private ReadOnly _repositorio As RepositorioBaseAdodb
        Private ReadOnly _financeiro As FinanceiroRepositorio
        Private ReadOnly _codigoUsuario As Integer
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer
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
            If usuario Is Nothing OrElse Not usuario.CodigoContaCorrente.HasValue Then
                MessageBox.Show("O usuário não tem conta corrente de caixa configurada.", "Caixa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Dim caixa = _financeiro.ObterHistoricoCaixa(usuario, _codigoCaixa)
            If caixa Is Nothing Then
                If MessageBox.Show("Nenhum caixa aberto. Deseja abrir o caixa agora?", "Caixa", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    _repositorio.ExecutarComando("INSERT INTO DBO.TBL_FINANCEIRO_CAIXA (CD_USUARIO, CD_EMPRESA, CD_FILIAL, CD_CONTA_CORRENTE, DT_ABERTURA) VALUES (?, ?, ?, ?, ?)",
                                                 _codigoUsuario, _codigoEmpresa, _codigoFilial, usuario.CodigoContaCorrente.Value, Date.Now)
                End If
            ElseIf Not caixa.DataFechamento.HasValue AndAlso
                   MessageBox.Show(String.Format("Caixa {0} aberto em {1:g}. Deseja fechar o caixa?", caixa.Codigo, caixa.DataAbertura), "Caixa", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                _repositorio.ExecutarComando("UPDATE DBO.TBL_FINANCEIRO_CAIXA SET DT_FECHAMENTO = ? WHERE CD_CAIXA = ?", Date.Now, caixa.Codigo)
            End If
        End Sub

    End Class

End Namespace
