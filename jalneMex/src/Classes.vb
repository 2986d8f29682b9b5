''' <summary>
''' Defines three data types: an exception that keeps its cause in its own field, a header record
''' for a pedido, and a record for one produto line of a pedido. Excessao passes its message and
''' cause to Exception and also stores the cause, so getMinhaException and InnerException give back
''' the same object. nPedido_Cabecalho and nPedido_Produtos hold only strings plus one XDocument,
''' and they do no parsing, arithmetic or cross-checking between values. The one rule in the header
''' is in cliente_documento: a blank value is not stored, and the fixed message is written into
''' pedido_erro_validacao instead. Callers should therefore read pedido_erro_validacao after the
''' setters have run, because a later assignment to it replaces that message.
''' </summary>
Public Class Excessao
    Inherits Exception
    ''' <summary>
    ''' Set only by the constructor, to the same exception passed to MyBase.New, so it always
    ''' matches InnerException for instances built here.
    ''' </summary>
    Dim _minhaException As Exception
    ''' <summary>
    ''' This is the only constructor, so every Excessao is given a message and a cause. A Nothing
    ''' cause is accepted and stored as given.
    ''' </summary>
    Public Sub New(ByVal mensagem As String, ByVal ex As Exception)
        MyBase.New(mensagem, ex)
        _minhaException = ex
    End Sub
    ''' <summary>
    ''' Returns the stored field rather than reading InnerException. Both return the same object,
    ''' because nothing else writes the field.
    ''' </summary>
    Public Function getMinhaException() As Exception
        Return _minhaException
    End Function
End Class
''' <summary>
''' Holds one pedido header as loose string fields grouped by prefix (pedido_, cliente_,
''' pedido_frete_, pedido_pagamento_, pedido_total_, pedido_info_), plus the related XDocument.
''' Apart from cliente_documento, every setter stores its value unchanged.
''' </summary>
Public Class nPedido_Cabecalho
    ''' <summary>
    ''' A field with the same name exists in nPedido_Produtos. Neither class links the two, so
    ''' matching header and produto rows on this value is left to the caller.
    ''' </summary>
    Private _pedido_codigo As String
    Private _pedido_status_codigo As String
    Private _pedido_status As String
    ''' <summary>
    ''' Kept as text. No date parsing happens here, so the format is whatever the caller assigns.
    ''' </summary>
    Private _pedido_data_hora As String
    Private _pedido_canal_venda_codigo As String
    Private _cliente_codigo As String
    Private _cliente_email As String
    Private _cliente_nome As String
    Private _cliente_endereco As String
    Private _cliente_numero As String
    Private _cliente_complemento As String
    Private _cliente_bairro As String
    Private _cliente_cidade As String
    Private _cliente_estado As String
    Private _cliente_cep As String
    Private _cliente_telefone_1 As String
    Private _cliente_telefone_2 As String
    Private _cliente_apelido As String
    Private _cliente_tipo As String
    Private _cliente_tipo_documento As String
    ''' <summary>
    ''' Written only through the cliente_documento setter, and only with a non-blank value. If only
    ''' blank values arrive, it keeps its default of Nothing.
    ''' </summary>
    Private _cliente_documento As String
    Private _cliente_ie_rg As String
    Private _cliente_ie_rg_documento As String

    Private _pedido_frete_codigo As String
    Private _pedido_frete_forma As String
    ''' <summary>
    ''' Freight amounts, weights and dates are strings. Nothing here converts or compares them, so
    ''' malformed numbers are carried through untouched.
    ''' </summary>
    Private _pedido_frete_valor As String
    Private _pedido_frete_valor_real As String
    Private _pedido_frete_peso As String
    Private _pedido_frete_peso_cubico As String
    Private _pedido_frete_data_envio As String
    Private _pedido_frete_codigo_rastreamento As String

    Private _pedido_pagamento_codigo As String
    Private _pedido_pagamento_forma As String
    Private _pedido_pagamento_valor As String

    ''' <summary>
    ''' These totals are stored as given and never recomputed. For example, pedido_total_sub_total
    ''' is not derived from pedido_total_produto plus pedido_total_frete, so any inconsistency
    ''' survives.
    ''' </summary>
    Private _pedido_total_produto As String
    Private _pedido_total_desconto_acrescimo As String
    Private _pedido_total_desconto_acrescimo_valor As String
    Private _pedido_total_frete As String
    Private _pedido_total_acrescimo_adicional_valor As String
    Private _pedido_total_sub_total As String

    ''' <summary>
    ''' Like the other fields, installment and info values have no range or format checks. An empty
    ''' string and Nothing are both stored as they are.
    ''' </summary>
    Private _pedido_parcelas_cartao As String
    Private _pedido_info_obs_cliente As String
    Private _pedido_info_obs_loja As String
    Private _pedido_info_adicional_1 As String
    Private _pedido_info_adicional_2 As String
    Private _pedido_info_cupom_codigo As String
    Private _pedido_info_parceiro_codigo As String
    Private _pedido_info_quantidade_produtos As String
    Private _pedido_info_quantidade_itens As String

    ''' <summary>
    ''' Shared state written both by its own setter and by the blank branch of cliente_documento. It
    ''' holds only the latest message and is not cleared when a later document value is valid.
    ''' </summary>
    Private _pedido_erro_validacao As String

    ''' <summary>
    ''' Holds a reference to the caller's XDocument. The setter assigns the reference, so later
    ''' changes made through either handle are visible through both.
    ''' </summary>
    Private _xmlPedido As XDocument

#Region "Properties"
    ''' <summary>
    ''' Assigning this directly replaces any message left by cliente_documento. Assigning it before
    ''' the document setter runs lets a blank document overwrite the caller's message.
    ''' </summary>
    Public Property pedido_erro_validacao() As String
        Get
            Return _pedido_erro_validacao
        End Get
        Set(ByVal value As String)
            _pedido_erro_validacao = value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through. The value is not trimmed or validated, so leading or trailing spaces are
    ''' kept.
    ''' </summary>
    Public Property pedido_codigo() As String
        Get
            Return _pedido_codigo
        End Get
        Set(ByVal value As String)
            _pedido_codigo = value
        End Set
    End Property

    Public Property pedido_status_codigo() As String
        Get
            Return _pedido_status_codigo
        End Get
        Set(ByVal value As String)
            _pedido_status_codigo = value
        End Set
    End Property

    Public Property pedido_status() As String
        Get
            Return _pedido_status
        End Get
        Set(ByVal value As String)
            _pedido_status = value
        End Set
    End Property

    Public Property pedido_data_hora() As String
        Get
            Return _pedido_data_hora
        End Get
        Set(ByVal value As String)
            _pedido_data_hora = value
        End Set
    End Property

    Public Property pedido_canal_venda_codigo() As String
        Get
            Return _pedido_canal_venda_codigo
        End Get
        Set(ByVal value As String)
            _pedido_canal_venda_codigo = value
        End Set
    End Property
    ''' <summary>
    ''' This group of cliente_ properties stores values as given. cliente_documento is the only one
    ''' in the class that rejects input.
    ''' </summary>
    Public Property cliente_codigo() As String
        Get
            Return _cliente_codigo
        End Get
        Set(ByVal value As String)
            _cliente_codigo = value
        End Set
    End Property

    Public Property cliente_email() As String
        Get
            Return _cliente_email
        End Get
        Set(ByVal value As String)
            _cliente_email = value
        End Set
    End Property

    Public Property cliente_nome() As String
        Get
            Return _cliente_nome
        End Get
        Set(ByVal value As String)
            _cliente_nome = value
        End Set
    End Property

    Public Property cliente_endereco() As String
        Get
            Return _cliente_endereco
        End Get
        Set(ByVal value As String)
            _cliente_endereco = value
        End Set
    End Property

    Public Property cliente_numero() As String
        Get
            Return _cliente_numero
        End Get
        Set(ByVal value As String)
            _cliente_numero = value
        End Set
    End Property

    Public Property cliente_complemento() As String
        Get
            Return _cliente_complemento
        End Get
        Set(ByVal value As String)
            _cliente_complemento = value
        End Set
    End Property

    Public Property cliente_bairro() As String
        Get
            Return _cliente_bairro
        End Get
        Set(ByVal value As String)
            _cliente_bairro = value
        End Set
    End Property

    Public Property cliente_cidade() As String
        Get
            Return _cliente_cidade
        End Get
        Set(ByVal value As String)
            _cliente_cidade = value
        End Set
    End Property

    Public Property cliente_estado() As String
        Get
            Return _cliente_estado
        End Get
        Set(ByVal value As String)
            _cliente_estado = value
        End Set
    End Property

    Public Property cliente_cep() As String
        Get
            Return _cliente_cep
        End Get
        Set(ByVal value As String)
            _cliente_cep = value
        End Set
    End Property

    Public Property cliente_telefone_1() As String
        Get
            Return _cliente_telefone_1
        End Get
        Set(ByVal value As String)
            _cliente_telefone_1 = value
        End Set
    End Property

    Public Property cliente_telefone_2() As String
        Get
            Return _cliente_telefone_2
        End Get
        Set(ByVal value As String)
            _cliente_telefone_2 = value
        End Set
    End Property

    Public Property cliente_apelido() As String
        Get
            Return _cliente_apelido
        End Get
        Set(ByVal value As String)
            _cliente_apelido = value
        End Set
    End Property

    Public Property cliente_tipo() As String
        Get
            Return _cliente_tipo
        End Get
        Set(ByVal value As String)
            _cliente_tipo = value
        End Set
    End Property

    Public Property cliente_tipo_documento() As String
        Get
            Return _cliente_tipo_documento
        End Get
        Set(ByVal value As String)
            _cliente_tipo_documento = value
        End Set
    End Property

    ''' <summary>
    ''' Acts as the validation point for the header. Trim turns Nothing into an empty string, so
    ''' Nothing, "" and whitespace such as "   " all take the error branch.
    ''' </summary>
    Public Property cliente_documento() As String
        Get
            Return _cliente_documento
        End Get
        Set(ByVal value As String)
            ' Worked case: assigning "123" stores it. Assigning "  " afterwards leaves "123" in
            ' place and writes the message, so a stale valid document can sit alongside an error.
            If Trim(value) <> "" Then
                _cliente_documento = value
            Else
                ' Fixed text that overwrites whatever pedido_erro_validacao held before. Only the
                ' last blank assignment is recorded, not how many occurred.
                _pedido_erro_validacao = "CPF/CNPJ CLIENTE NÃO INFORMADO NO ARQUIVO."
            End If
        End Set
    End Property

    Public Property cliente_ie_rg() As String
        Get
            Return _cliente_ie_rg
        End Get
        Set(ByVal value As String)
            _cliente_ie_rg = value
        End Set
    End Property

    Public Property cliente_ie_rg_documento() As String
        Get
            Return _cliente_ie_rg_documento
        End Get
        Set(ByVal value As String)
            _cliente_ie_rg_documento = value
        End Set
    End Property

    ''' <summary>
    ''' The freight properties are simple stores. None of them checks that pedido_frete_valor agrees
    ''' with pedido_total_frete.
    ''' </summary>
    Public Property pedido_frete_codigo() As String
        Get
            Return _pedido_frete_codigo
        End Get
        Set(ByVal value As String)
            _pedido_frete_codigo = value
        End Set
    End Property

    Public Property pedido_frete_forma() As String
        Get
            Return _pedido_frete_forma
        End Get
        Set(ByVal value As String)
            _pedido_frete_forma = value
        End Set
    End Property

    ''' <summary>
    ''' pedido_frete_valor and pedido_frete_valor_real are independent fields. Setting one does not
    ''' change or check the other.
    ''' </summary>
    Public Property pedido_frete_valor() As String
        Get
            Return _pedido_frete_valor
        End Get
        Set(ByVal value As String)
            _pedido_frete_valor = value
        End Set
    End Property

    Public Property pedido_frete_valor_real() As String
        Get
            Return _pedido_frete_valor_real
        End Get
        Set(ByVal value As String)
            _pedido_frete_valor_real = value
        End Set
    End Property

    Public Property pedido_frete_peso() As String
        Get
            Return _pedido_frete_peso
        End Get
        Set(ByVal value As String)
            _pedido_frete_peso = value
        End Set
    End Property

    Public Property pedido_frete_peso_cubico() As String
        Get
            Return _pedido_frete_peso_cubico
        End Get
        Set(ByVal value As String)
            _pedido_frete_peso_cubico = value
        End Set
    End Property

    Public Property pedido_frete_data_envio() As String
        Get
            Return _pedido_frete_data_envio
        End Get
        Set(ByVal value As String)
            _pedido_frete_data_envio = value
        End Set
    End Property

    Public Property pedido_frete_codigo_rastreamento() As String
        Get
            Return _pedido_frete_codigo_rastreamento
        End Get
        Set(ByVal value As String)
            _pedido_frete_codigo_rastreamento = value
        End Set
    End Property

    ''' <summary>
    ''' The payment code, form and value are kept separately and are not compared with the totals.
    ''' </summary>
    Public Property pedido_pagamento_codigo() As String
        Get
            Return _pedido_pagamento_codigo
        End Get
        Set(ByVal value As String)
            _pedido_pagamento_codigo = value
        End Set
    End Property

    Public Property pedido_pagamento_forma() As String
        Get
            Return _pedido_pagamento_forma
        End Get
        Set(ByVal value As String)
            _pedido_pagamento_forma = value
        End Set
    End Property

    Public Property pedido_pagamento_valor() As String
        Get
            Return _pedido_pagamento_valor
        End Get
        Set(ByVal value As String)
            _pedido_pagamento_valor = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. Nothing here sums the produto lines into this total.
    ''' </summary>
    Public Property pedido_total_produto() As String
        Get
            Return _pedido_total_produto
        End Get
        Set(ByVal value As String)
            _pedido_total_produto = value
        End Set
    End Property

    Public Property pedido_total_desconto_acrescimo() As String
        Get
            Return _pedido_total_desconto_acrescimo
        End Get
        Set(ByVal value As String)
            _pedido_total_desconto_acrescimo = value
        End Set
    End Property
    Public Property pedido_total_desconto_acrescimo_valor() As String
        Get
            Return _pedido_total_desconto_acrescimo_valor
        End Get
        Set(ByVal value As String)
            _pedido_total_desconto_acrescimo_valor = value
        End Set
    End Property
    Public Property pedido_total_frete() As String
        Get
            Return _pedido_total_frete
        End Get
        Set(ByVal value As String)
            _pedido_total_frete = value
        End Set
    End Property

    Public Property pedido_total_acrescimo_adicional_valor() As String
        Get
            Return _pedido_total_acrescimo_adicional_valor
        End Get
        Set(ByVal value As String)
            _pedido_total_acrescimo_adicional_valor = value
        End Set
    End Property

    Public Property pedido_total_sub_total() As String
        Get
            Return _pedido_total_sub_total
        End Get
        Set(ByVal value As String)
            _pedido_total_sub_total = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text, so an installment count of "0", a negative number or a non-number is all
    ''' accepted.
    ''' </summary>
    Public Property pedido_parcelas_cartao() As String
        Get
            Return _pedido_parcelas_cartao
        End Get
        Set(ByVal value As String)
            _pedido_parcelas_cartao = value
        End Set
    End Property

    Public Property pedido_info_obs_cliente() As String
        Get
            Return _pedido_info_obs_cliente
        End Get
        Set(ByVal value As String)
            _pedido_info_obs_cliente = value
        End Set
    End Property

    Public Property pedido_info_obs_loja() As String
        Get
            Return _pedido_info_obs_loja
        End Get
        Set(ByVal value As String)
            _pedido_info_obs_loja = value
        End Set
    End Property

    Public Property pedido_info_adicional_1() As String
        Get
            Return _pedido_info_adicional_1
        End Get
        Set(ByVal value As String)
            _pedido_info_adicional_1 = value
        End Set
    End Property

    Public Property pedido_info_adicional_2() As String
        Get
            Return _pedido_info_adicional_2
        End Get
        Set(ByVal value As String)
            _pedido_info_adicional_2 = value
        End Set
    End Property

    Public Property pedido_info_cupom_codigo() As String
        Get
            Return _pedido_info_cupom_codigo
        End Get
        Set(ByVal value As String)
            _pedido_info_cupom_codigo = value
        End Set
    End Property

    Public Property pedido_info_parceiro_codigo() As String
        Get
            Return _pedido_info_parceiro_codigo
        End Get
        Set(ByVal value As String)
            _pedido_info_parceiro_codigo = value
        End Set
    End Property

    ''' <summary>
    ''' The quantity fields are assigned by the caller, not counted from nPedido_Produtos instances.
    ''' They can therefore disagree with the number of produto rows actually built.
    ''' </summary>
    Public Property pedido_info_quantidade_produtos() As String
        Get
            Return _pedido_info_quantidade_produtos
        End Get
        Set(ByVal value As String)
            _pedido_info_quantidade_produtos = value
        End Set
    End Property

    Public Property pedido_info_quantidade_itens() As String
        Get
            Return _pedido_info_quantidade_itens
        End Get
        Set(ByVal value As String)
            _pedido_info_quantidade_itens = value
        End Set
    End Property

    ''' <summary>
    ''' Returns and stores the same XDocument reference with no null check. Nothing in this class
    ''' reads the XML to fill the string fields.
    ''' </summary>
    Public Property xmlPedido() As XDocument
        Get
            Return _xmlPedido
        End Get
        Set(ByVal value As XDocument)
            _xmlPedido = value
        End Set
    End Property


#End Region


End Class
''' <summary>
''' Holds one produto line of a pedido. Every field is a string stored unchanged, and no property
''' validates input.
''' </summary>
Public Class nPedido_Produtos
    ''' <summary>
    ''' Carries the pedido key into each line. Rows of the same pedido share this value only if the
    ''' caller assigns it consistently.
    ''' </summary>
    Private _pedido_codigo As String
    Private _produto_codigo As String
    Private _produto_nome As String
    ''' <summary>
    ''' Quantity, price and total are independent strings. For example, quantidade "2" with preco
    ''' "10.00" does not produce a preco_total of "20.00"; the total holds whatever is assigned.
    ''' </summary>
    Private _produto_quantidade As String
    Private _produto_preco As String
    Private _produto_preco_custo As String
    Private _produto_preco_total As String
    ''' <summary>
    ''' The variation code and variation text are stored separately, and both may be left as Nothing
    ''' for a line.
    ''' </summary>
    Private _produto_codigo_variacao As String
    Private _produto_variacao_informacao As String
    Private _produto_referencia As String
    ''' <summary>
    ''' A separate copy per line of a value that also exists on the header. Changing the header's
    ''' cliente_estado does not update lines already built.
    ''' </summary>
    Private _cliente_estado As String

    Public Property pedido_codigo() As String
        Get
            Return _pedido_codigo
        End Get
        Set(ByVal value As String)
            _pedido_codigo = value
        End Set
    End Property
    Public Property produto_codigo() As String
        Get
            Return _produto_codigo
        End Get
        Set(ByVal value As String)
            _produto_codigo = value
        End Set
    End Property
    Public Property produto_nome() As String
        Get
            Return _produto_nome
        End Get
        Set(ByVal value As String)
            _produto_nome = value
        End Set
    End Property
    Public Property produto_quantidade() As String
        Get
            Return _produto_quantidade
        End Get
        Set(ByVal value As String)
            _produto_quantidade = value
        End Set
    End Property
    Public Property produto_preco() As String
        Get
            Return _produto_preco
        End Get
        Set(ByVal value As String)
            _produto_preco = value
        End Set
    End Property
    Public Property produto_preco_custo() As String
        Get
            Return _produto_preco_custo
        End Get
        Set(ByVal value As String)
            _produto_preco_custo = value
        End Set
    End Property
    ''' <summary>
    ''' Not derived from produto_quantidade and produto_preco, so the caller must keep the three
    ''' values consistent.
    ''' </summary>
    Public Property produto_preco_total() As String
        Get
            Return _produto_preco_total
        End Get
        Set(ByVal value As String)
            _produto_preco_total = value
        End Set
    End Property
    Public Property produto_codigo_variacao() As String
        Get
            Return _produto_codigo_variacao
        End Get
        Set(ByVal value As String)
            _produto_codigo_variacao = value
        End Set
    End Property
    Public Property produto_variacao_informacao() As String
        Get
            Return _produto_variacao_informacao
        End Get
        Set(ByVal value As String)
            _produto_variacao_informacao = value
        End Set
    End Property
    Public Property produto_referencia() As String
        Get
            Return _produto_referencia
        End Get
        Set(ByVal value As String)
            _produto_referencia = value
        End Set
    End Property
    ''' <summary>
    ''' Assigned per line by the caller. Lines of one pedido can end up with different values,
    ''' because nothing here ties them together.
    ''' </summary>
    Public Property cliente_estado() As String
        Get
            Return _cliente_estado
        End Get
        Set(ByVal value As String)
            _cliente_estado = value
        End Set
    End Property

End Class
