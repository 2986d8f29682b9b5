''' <summary>
''' Reads an order XML document into a header object (Pedido_Cabecalho) and a list of item objects
''' (Produtos_Lista). Ler_Xml stores the document and its root namespace, resets the header and the
''' current item, then runs Get_Pedido before Get_Produtos. That order is required because each item
''' copies pedido_codigo and cliente_estado from the already filled header. Produtos_Lista is never
''' cleared here, so items from successive Ler_Xml calls accumulate in it. Any failure while reading
''' is rethrown as Excessao, with the failing method's name appended to the message and the original
''' exception kept as the inner one.
''' </summary>
Public Class Importar_Pedido

    ''' <summary>
    ''' Filled by Get_Pedido; replaced by a fresh instance on every Ler_Xml call.
    ''' </summary>
    Public Pedido_Cabecalho As New nPedido_Cabecalho
    ''' <summary>
    ''' Holds the item being built; Get_Produtos replaces it for each produto element, so afterwards
    ''' it refers to the last item read.
    ''' </summary>
    Public Pedido_Produtos As New nPedido_Produtos
    ''' <summary>
    ''' Every item read is appended here, across all Ler_Xml calls on this instance.
    ''' </summary>
    Public Produtos_Lista As New List(Of nPedido_Produtos)
    Private _Arquivo_XML As Xml.Linq.XDocument
    ''' <summary>
    ''' Declared without a type; it holds the root element's namespace, which is combined with every
    ''' tag name searched below.
    ''' </summary>
    Private _ns
#Region "* Métodos"

    Public Sub Ler_Xml(Arquivo_XML As Xml.Linq.XDocument)
        _Arquivo_XML = Arquivo_XML
        ' Every lookup qualifies tag names with the root's namespace, so child tags in any other
        ' namespace are not found.
        _ns = _Arquivo_XML.Root.Name.Namespace
        ' Resetting here keeps header values from an earlier document from surviving into this
        ' one.
        Pedido_Cabecalho = New nPedido_Cabecalho
        Pedido_Produtos = New nPedido_Produtos

        Get_Pedido()
        Get_Produtos()

    End Sub


    ''' <summary>
    ''' Copies the fields of the first pedido element into Pedido_Cabecalho; when there is none, the
    ''' header stays the empty instance created in Ler_Xml.
    ''' </summary>
    Private Sub Get_Pedido()
        Try
            ' Descendants searches the whole tree, so the pedido element is found at any depth,
            ' and only the first one in document order is used.
            Dim resultado = (From xml_linq As XElement In _Arquivo_XML.Descendants(_ns + "pedido")
                             Select xml_linq).FirstOrDefault
            If resultado IsNot Nothing Then
                ' Each field gets the first element with that name at any depth below pedido,
                ' assigned as returned by FirstOrDefault, which is Nothing when the tag is
                ' missing; unlike Get_Produtos, no CStr is applied here.
                Pedido_Cabecalho.pedido_codigo = resultado.Descendants(_ns + "pedido_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_status_codigo = resultado.Descendants(_ns + "pedido_status_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_status = resultado.Descendants(_ns + "pedido_status").FirstOrDefault
                Pedido_Cabecalho.pedido_data_hora = resultado.Descendants(_ns + "pedido_data_hora").FirstOrDefault
                Pedido_Cabecalho.pedido_canal_venda_codigo = resultado.Descendants(_ns + "pedido_canal_venda_codigo").FirstOrDefault
                Pedido_Cabecalho.cliente_codigo = resultado.Descendants(_ns + "cliente_codigo").FirstOrDefault
                Pedido_Cabecalho.cliente_email = resultado.Descendants(_ns + "cliente_email").FirstOrDefault
                Pedido_Cabecalho.cliente_nome = resultado.Descendants(_ns + "cliente_nome").FirstOrDefault
                Pedido_Cabecalho.cliente_endereco = resultado.Descendants(_ns + "cliente_endereco").FirstOrDefault
                Pedido_Cabecalho.cliente_numero = resultado.Descendants(_ns + "cliente_numero").FirstOrDefault
                Pedido_Cabecalho.cliente_complemento = resultado.Descendants(_ns + "cliente_complemento").FirstOrDefault
                Pedido_Cabecalho.cliente_bairro = resultado.Descendants(_ns + "cliente_bairro").FirstOrDefault
                Pedido_Cabecalho.cliente_cidade = resultado.Descendants(_ns + "cliente_cidade").FirstOrDefault
                Pedido_Cabecalho.cliente_estado = resultado.Descendants(_ns + "cliente_estado").FirstOrDefault
                Pedido_Cabecalho.cliente_cep = resultado.Descendants(_ns + "cliente_cep").FirstOrDefault
                Pedido_Cabecalho.cliente_telefone_1 = resultado.Descendants(_ns + "cliente_telefone_1").FirstOrDefault
                Pedido_Cabecalho.cliente_telefone_2 = resultado.Descendants(_ns + "cliente_telefone_2").FirstOrDefault
                Pedido_Cabecalho.cliente_apelido = resultado.Descendants(_ns + "cliente_apelido").FirstOrDefault
                Pedido_Cabecalho.cliente_tipo = resultado.Descendants(_ns + "cliente_tipo").FirstOrDefault
                Pedido_Cabecalho.cliente_tipo_documento = resultado.Descendants(_ns + "cliente_tipo_documento").FirstOrDefault
                Pedido_Cabecalho.cliente_documento = resultado.Descendants(_ns + "cliente_documento").FirstOrDefault
                Pedido_Cabecalho.cliente_ie_rg = resultado.Descendants(_ns + "cliente_ie_rg").FirstOrDefault
                Pedido_Cabecalho.cliente_ie_rg_documento = resultado.Descendants(_ns + "cliente_ie_rg_documento").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_codigo = resultado.Descendants(_ns + "pedido_frete_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_forma = resultado.Descendants(_ns + "pedido_frete_forma").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_valor = resultado.Descendants(_ns + "pedido_frete_valor").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_valor_real = resultado.Descendants(_ns + "pedido_frete_valor_real").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_peso = resultado.Descendants(_ns + "pedido_frete_peso").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_peso_cubico = resultado.Descendants(_ns + "pedido_frete_peso_cubico").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_data_envio = resultado.Descendants(_ns + "pedido_frete_data_envio").FirstOrDefault
                Pedido_Cabecalho.pedido_frete_codigo_rastreamento = resultado.Descendants(_ns + "pedido_frete_codigo_rastreamento").FirstOrDefault
                Pedido_Cabecalho.pedido_pagamento_codigo = resultado.Descendants(_ns + "pedido_pagamento_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_pagamento_forma = resultado.Descendants(_ns + "pedido_pagamento_forma").FirstOrDefault
                Pedido_Cabecalho.pedido_pagamento_valor = resultado.Descendants(_ns + "pedido_pagamento_valor").FirstOrDefault
                Pedido_Cabecalho.pedido_total_produto = resultado.Descendants(_ns + "pedido_total_produto").FirstOrDefault
                Pedido_Cabecalho.pedido_total_desconto_acrescimo = resultado.Descendants(_ns + "pedido_total_desconto_acrescimo").FirstOrDefault
                Pedido_Cabecalho.pedido_total_desconto_acrescimo_valor = resultado.Descendants(_ns + "pedido_total_desconto_acrescimo_valor").FirstOrDefault
                Pedido_Cabecalho.pedido_total_frete = resultado.Descendants(_ns + "pedido_total_frete").FirstOrDefault
                Pedido_Cabecalho.pedido_total_acrescimo_adicional_valor = resultado.Descendants(_ns + "pedido_total_acrescimo_adicional_valor").FirstOrDefault
                Pedido_Cabecalho.pedido_total_sub_total = resultado.Descendants(_ns + "pedido_total_sub_total").FirstOrDefault
                Pedido_Cabecalho.pedido_parcelas_cartao = resultado.Descendants(_ns + "pedido_parcelas_cartao").FirstOrDefault
                Pedido_Cabecalho.pedido_info_obs_cliente = resultado.Descendants(_ns + "pedido_info_obs_cliente").FirstOrDefault
                Pedido_Cabecalho.pedido_info_obs_loja = resultado.Descendants(_ns + "pedido_info_obs_loja").FirstOrDefault
                Pedido_Cabecalho.pedido_info_adicional_1 = resultado.Descendants(_ns + "pedido_info_adicional_1").FirstOrDefault
                Pedido_Cabecalho.pedido_info_adicional_2 = resultado.Descendants(_ns + "pedido_info_adicional_2").FirstOrDefault
                Pedido_Cabecalho.pedido_info_cupom_codigo = resultado.Descendants(_ns + "pedido_info_cupom_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_info_parceiro_codigo = resultado.Descendants(_ns + "pedido_info_parceiro_codigo").FirstOrDefault
                Pedido_Cabecalho.pedido_info_quantidade_produtos = resultado.Descendants(_ns + "pedido_info_quantidade_produtos").FirstOrDefault
                Pedido_Cabecalho.pedido_info_quantidade_itens = resultado.Descendants(_ns + "pedido_info_quantidade_itens").FirstOrDefault
                ' The whole document is kept, not only the pedido element.
                Pedido_Cabecalho.xmlPedido = _Arquivo_XML
            End If
        Catch ex As Exception
            ' For example, a failure here gives a message ending in a new line and "Natureza do
            ' Evento: Get_Pedido".
            Throw New Excessao(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one nPedido_Produtos per produto element and appends it to Produtos_Lista.
    ''' </summary>
    Private Sub Get_Produtos()
        Try
            ' With no produtos element no items are read and the list is left as it was.
            Dim resultado = (From xml_linq As XElement In _Arquivo_XML.Descendants(_ns + "produtos")
                             Select xml_linq)
            ' Only the first produtos element is used; produto elements under any later produtos
            ' element are ignored.
            If resultado.Any Then

                ' Takes produto elements at any depth under that produtos element, in document
                ' order.
                Dim produtos = (From xml_linq As XElement In resultado(0).Descendants(_ns + "produto")
                                Select xml_linq).ToList

                For i As Integer = 0 To produtos.Count - 1
                    If produtos IsNot Nothing Then
                        ' A new object is needed each time; reusing one would make every list
                        ' entry the same object, holding the last item's values.
                        Pedido_Produtos = New nPedido_Produtos
                        ' Read from the header, which is why Get_Pedido has to run before this
                        ' method.
                        Pedido_Produtos.pedido_codigo = Pedido_Cabecalho.pedido_codigo
                        ' The text of each tag is read through CStr, so a missing tag gives
                        ' Nothing for that field instead of aborting the read.
                        Pedido_Produtos.produto_codigo = CStr(produtos(i).Descendants(_ns + "produto_codigo").FirstOrDefault)
                        Pedido_Produtos.produto_nome = CStr(produtos(i).Descendants(_ns + "produto_nome").FirstOrDefault)
                        Pedido_Produtos.produto_quantidade = CStr(produtos(i).Descendants(_ns + "produto_quantidade").FirstOrDefault)
                        Pedido_Produtos.produto_preco = CStr(produtos(i).Descendants(_ns + "produto_preco").FirstOrDefault)
                        Pedido_Produtos.produto_preco_custo = CStr(produtos(i).Descendants(_ns + "produto_preco_custo").FirstOrDefault)
                        Pedido_Produtos.produto_preco_total = CStr(produtos(i).Descendants(_ns + "produto_preco_total").FirstOrDefault)
                        Pedido_Produtos.produto_codigo_variacao = CStr(produtos(i).Descendants(_ns + "produto_codigo_variacao").FirstOrDefault)
                        Pedido_Produtos.produto_variacao_informacao = CStr(produtos(i).Descendants(_ns + "produto_variacao_informacao").FirstOrDefault)
                        Pedido_Produtos.produto_referencia = CStr(produtos(i).Descendants(_ns + "produto_referencia").FirstOrDefault)
                        ' Also copied from the header, so each item carries the customer's state
                        ' alongside it.
                        Pedido_Produtos.cliente_estado = Pedido_Cabecalho.cliente_estado
                        Produtos_Lista.Add(Pedido_Produtos)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Same wrapping as in Get_Pedido, naming Get_Produtos instead.
            Throw New Excessao(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, ex)
        End Try
    End Sub

#End Region
End Class
