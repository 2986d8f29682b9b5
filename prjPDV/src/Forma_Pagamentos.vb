''' <summary>
''' The members of the payment-method lists that the till reads and the class in MoedaCotacao.vb
''' lacked. Buscas.CarregarFormasPagamento loads only active methods enabled for the till, so both
''' flags start set; PagamentoVinculado is the linked method Carrega_Formas_Pagamento_Lista_Vinculada
''' finds for it (a row of SEL_FINANCEIRO_FORMAS_PAGAMENTO_VINCULADA), Nothing when there is none.
''' </summary>
Partial Public Class Forma_Pagamentos
    Public Property PagamentoVinculado As Object
    Public Property X_Ativo As Boolean = True
    Public Property X_PDV As Boolean = True
End Class

Partial Public Class Forma_Pagamentos_Vinculadas
    Public Property X_Ativo As Boolean = True
    Public Property X_PDV As Boolean = True
End Class
