Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv

Namespace Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF

    ''' <summary>Asks whether a card payment is credit, debit or Pix.</summary>
    Public Class SelecaoCreditoDebitoViewModel
        Public Sub New(ByVal permitirPix As Boolean)
            Me.PermitirPix = permitirPix
        End Sub
        Public ReadOnly Property PermitirPix As Boolean
        Public Property TrasacaoCredito As Boolean
        Public Property TrasacaoPix As Boolean
    End Class

    ''' <summary>Asks whether a credit payment is paid at once or in installments.</summary>
    Public Class SelecionarMeioPagamentoViewModel
        Public Property AVista As Boolean = True
    End Class

    ''' <summary>Asks for the number of installments of a credit payment.</summary>
    Public Class InformarQuantidadeParcelamentoViewModel
        Public Property QuantidadeParcela As Integer = 1
    End Class

    ''' <summary>The data of the dedicated-TEF transaction in progress.</summary>
    Public Class TransacaoTefViewModel
        Public Property QuantidadeParcelas As Integer = 1
    End Class

    ''' <summary>
    ''' The "processing" window of a card transaction: shows a message and, when the transaction
    ''' asks, lets the operator search the payment again or cancel it.
    ''' </summary>
    Public Class ProcessamentoTransacaoViewModel

        Public Delegate Sub CancelarOpetacaoEvento()
        Public Event EventoCancelarOpetacao As CancelarOpetacaoEvento
        Friend Event Alterado()
        Friend Event Fechar()

        Private _mensagem As String
        Private _habilitaCamposTransacao As Boolean

        Public Sub New(ByVal habilitaCamposTransacao As Boolean, ByVal transacao As Object)
            _habilitaCamposTransacao = habilitaCamposTransacao
        End Sub

        Public Property Mensagem As String
            Get
                Return _mensagem
            End Get
            Set(value As String)
                _mensagem = value
                RaiseEvent Alterado()
            End Set
        End Property

        ''' <summary>Whether the search-again and cancel buttons show (a WPF Visibility: 0 visible).</summary>
        Public Property VisibilidadeBotoesTransacao As Integer

        Public Property HabilitaCamposTransacao As Boolean
            Get
                Return _habilitaCamposTransacao
            End Get
            Set(value As Boolean)
                _habilitaCamposTransacao = value
                RaiseEvent Alterado()
            End Set
        End Property

        Public Property CancelouOperacao As Boolean
        Public Property AtualizarTransacao As Boolean
        Public Property IsActive As Boolean

        Public Sub TryClose()
            RaiseEvent Fechar()
        End Sub

        Friend Sub Cancelar()
            CancelouOperacao = True
            RaiseEvent EventoCancelarOpetacao()
        End Sub

    End Class

    ''' <summary>A card brand, with its NF-e code (tBand).</summary>
    Public Class BandeiraCartao
        Public Property Codigo As String
        Public Property Nome As String
    End Class

    ''' <summary>
    ''' Asks the operator for the brand and NSU of a payment made on a POS terminal; with the Stone
    ''' integration it can first look the payment up at Stone.
    ''' </summary>
    Public Class InformarDadosPOSViewModel

        Private ReadOnly _repositorio As RepositorioBaseAdodb
        Private ReadOnly _servicoStone As IntegracaoStonePdvServico
        Private ReadOnly _codigoPagamento As Integer

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            _repositorio = repositorio
        End Sub

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb, ByVal codigoPdv As Integer, ByVal codigoPagamento As Integer, ByVal servicoStone As IntegracaoStonePdvServico,
                       ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer)
            Me.New(repositorio)
            _servicoStone = servicoStone
            _codigoPagamento = codigoPagamento
        End Sub

        Public ReadOnly Property Bandeiras As New List(Of BandeiraCartao) From {
            New BandeiraCartao With {.Codigo = "01", .Nome = "Visa"}, New BandeiraCartao With {.Codigo = "02", .Nome = "Mastercard"},
            New BandeiraCartao With {.Codigo = "03", .Nome = "American Express"}, New BandeiraCartao With {.Codigo = "04", .Nome = "Sorocred"},
            New BandeiraCartao With {.Codigo = "05", .Nome = "Diners Club"}, New BandeiraCartao With {.Codigo = "06", .Nome = "Elo"},
            New BandeiraCartao With {.Codigo = "07", .Nome = "Hipercard"}, New BandeiraCartao With {.Codigo = "08", .Nome = "Aura"},
            New BandeiraCartao With {.Codigo = "09", .Nome = "Cabal"}, New BandeiraCartao With {.Codigo = "99", .Nome = "Outros"}}

        Public Property Bandeira As BandeiraCartao
        Public Property Nsu As String
        Public Property Sucesso As Boolean
        ''' <summary>True when the payment was found at Stone (brand and NSU were saved by the lookup).</summary>
        Public Property ConsultaWebHook As Boolean
        Public Property VisibilidadeWebHook As Boolean

        Public Sub ValidarVisibilidadeWebHook(ByVal visivel As Boolean)
            VisibilidadeWebHook = visivel AndAlso _servicoStone IsNot Nothing
        End Sub

        ''' <summary>Looks the payment up at Stone; True when it is paid.</summary>
        Public Function ConsultarPagamento() As Boolean
            ConsultaWebHook = _servicoStone IsNot Nothing AndAlso _servicoStone.ConsultarPagamento(_codigoPagamento)
            Sucesso = ConsultaWebHook
            Return ConsultaWebHook
        End Function

        ''' <summary>Accepts the typed data; both the brand and the NSU are required.</summary>
        Public Function Confirmar() As Boolean
            Sucesso = Bandeira IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(Nsu)
            Return Sucesso
        End Function

    End Class

End Namespace
