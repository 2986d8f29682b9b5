''' <summary>
''' What the code typed at the till is: the product code, a bar code, a scale label code, or
''' the product's identification code.
''' </summary>
Public Enum TipoPesquisarProduto
    tcpCodigoProduto
    tcpCodigoBarras
    tcpCodigoBalanca
    tcpCodigoIdentificacaoProduto
End Enum
