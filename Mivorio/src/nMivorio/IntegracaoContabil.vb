' Carries accounting entries and chart-of-accounts rows between the program and the accounting
' system. LancamentoCtbQE holds an entry's data behind ILancamentoCtbQE, and
' OrigemLctoCtbQE.ObterOrigem turns the entry's Cd_Origem code into a module, an abbreviation and
' a description. PlanoDeContasQE derives its TipoDeConta from X_Atributo, while PlanoEspecCtaCtb
' carries default column values for a customer's or supplier's account, with each subclass fixing
' the entity type and balance nature. LctoCtbQE gathers IntegracaoCtb rows, each pairing a source
' entry with its origin, beside the source entries sorted into doubled, credit-only and debit-only
' lists.
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.IntegracaoContabil.Contabilidade.Interface

Namespace nMivorio.IntegracaoContabil.Contabilidade.Interface

    ''' <summary>An accounting entry as the integration with the accounting system carries it.</summary>
    Public Interface ILancamentoCtbQE
        Property Cd_Chave As Integer
        Property Cd_Conta_Credito As String
        Property Cd_Conta_Credito_Vinculada As String
        ''' <summary>
        ''' Named in a different style from Cd_Conta_Credito_Vinculada; LancamentoCtbQE implements
        ''' it under this exact spelling, so callers must use it as written.
        ''' </summary>
        Property cdContaDebitoVinculada As String
        Property Cd_Conta_Debito As String
        Property Cd_Empresa As Integer
        ''' <summary>
        ''' An entry carries two company codes, Cd_Empresa and Cd_Empresa_Mivorio, and two branch
        ''' codes, Cd_Filial and Cd_Filial_Mivorio; nothing in the interface ties each pair
        ''' together.
        ''' </summary>
        Property Cd_Empresa_Mivorio As Integer
        Property Cd_Entidade As Integer
        Property Cd_Filial As Integer
        Property Cd_Filial_Mivorio As Integer
        Property Cd_Historico As String
        Property Cd_Historico_Vinculado As String
        Property Cd_Id As Long
        Property Cd_Item_Parcela As Integer
        Property Cd_Lancamento As Long
        ''' <summary>
        ''' The code OrigemLctoCtbQE.ObterOrigem reads; any value it has no case for comes back as
        ''' Outros.
        ''' </summary>
        Property Cd_Origem As Integer
        Property Cd_Usuario As Integer
        Property Cd_UsuarioAt As Integer
        Property Ds_Complemento As String
        Property Ds_Complemento_Historico As String
        Property Ds_Conta_Credito As String
        Property Ds_Conta_Debito As String
        Property Ds_Empresa As String
        Property Ds_Entidade As String
        Property Ds_Historico As String
        Property Ds_Referente As String
        Property Ds_Texto As String
        Property Dt_Atualizacao As Date
        Property Dt_Cadastro As Date
        Property Dt_Lancamento As Date
        Property Nr_Cheque As String
        Property Nr_Documento As String
        Property Nr_Parcela As Integer
        Property Nr_Parcelas As Integer
        Property Vl_Lancamento As Decimal
        Property ValorCotacao As Decimal
        Property Cotacao As Integer
        ''' <summary>
        ''' The X_ flags are typed Integer here, while IPlanoDeContasQE types its X_Tipo and X_Ativo
        ''' as Boolean.
        ''' </summary>
        Property X_Ativo As Integer
        Property X_Cheque As Integer
        Property X_Complemento As Integer
        Property X_Documento As Integer
        Property X_Entidade As Integer
        Property X_Parcela As Integer
        Property X_Usa_Observacao_Complemento As Integer
        Property X_Usa_Observacao_Complemento_Lancamento_Diario As Integer
        Property X_Usa_Observacao_Nota As Integer
        Property X_Referente As Integer
        Property X_UtilizarSeparadorDados As Integer
        ''' <summary>
        ''' Typed Integer, while the entry's own account codes Cd_Conta_Debito and Cd_Conta_Credito
        ''' are strings.
        ''' </summary>
        Property ContaContabilDebitoImposto As Integer
    End Interface

    ''' <summary>An account of the chart of accounts exchanged with the accounting system.</summary>
    Public Interface IPlanoDeContasQE
        Property Cd_Conta As Integer
        Property Cd_Empresa As Integer
        Property Cd_Usuario As Integer
        Property Cd_Usuarioat As Integer
        ''' <summary>
        ''' Nullable here, unlike ILancamentoCtbQE.Cd_Entidade, which is a plain Integer and so has
        ''' no "no entity" value.
        ''' </summary>
        Property Cd_Entidade As Integer?
        Property Ds_Conta As String
        Property Ds_Classificacao As String
        ''' <summary>
        ''' Ds_Abreviacao and Nr_CpfCnpj are typed Object, so implementers accept any value, Nothing
        ''' included.
        ''' </summary>
        Property Ds_Abreviacao As Object
        Property Dt_Cadastro As Date
        Property Dt_Atualizacao As Date
        Property Nr_Nivel As Integer
        Property Nr_CpfCnpj As Object
        Property Nr_Natureza As String
        Property X_Tipo As Boolean
        Property X_Ativo As Boolean
        Property X_Atributo As Integer
        ''' <summary>
        ''' Read-only, so it can't be set directly; PlanoDeContasQE computes it from X_Atributo.
        ''' </summary>
        ReadOnly Property TipoDeConta As TipoDeConta
    End Interface

End Namespace

Namespace nMivorio.IntegracaoContabil.Contabilidade

    ''' <summary>The module an accounting entry comes from.</summary>
    Public Enum OrigemDoLancamento
        ''' <summary>
        ''' Only Outros is numbered; the rest count up from 0, so MovimentacoesBancarias is 0 and
        ''' MOVIMENTACAO_ESTOQUE is 12. These numbers are not the CD_ORIGEM codes: code 8 maps to
        ''' ContasPagar, whose value is 4. Inserting or reordering members changes every value after
        ''' that point.
        ''' </summary>
        Outros = -1
        MovimentacoesBancarias
        NotaFiscalSaida
        LancamentoDiario
        LancamentoDiarioEntrada
        ContasPagar
        ContasPagarBaixa
        ContasReceber
        ContasReceberBaixa_Monetaria
        ContasReceberBaixa_Estimada
        Compras_NotaFiscalEntrada
        NFeEmitida
        NFSeEmitida
        MOVIMENTACAO_ESTOQUE
    End Enum

    ''' <summary>
    ''' Cliente is 0 and Fornecedor is 1 here, while TipoDeConta has Cliente = 1 and Fornecedor = 2,
    ''' so casting one enum to the other gives the wrong member.
    ''' </summary>
    Public Enum TipoDeEntidade
        Cliente
        Fornecedor
    End Enum

    ''' <summary>The kind of an account, from its X_ATRIBUTO (0 general, 1 customer, 2 supplier, 3 cost centre).</summary>
    Public Enum TipoDeConta
        ''' <summary>
        ''' The numbers equal the X_ATRIBUTO codes, which lets PlanoDeContasQE cast X_Atributo
        ''' straight to this type; the Description attributes hold display text.
        ''' </summary>
        <ComponentModel.Description("Geral")> Geral = 0
        <ComponentModel.Description("Cliente")> Cliente = 1
        <ComponentModel.Description("Fornecedor")> Fornecedor = 2
        <ComponentModel.Description("Centro de Custo")> CentroDeCusto = 3
    End Enum

    ''' <summary>
    ''' The origin of an entry from its CD_ORIGEM code (0 cheques, 1 sales invoice, 2/3 daily
    ''' entries out/in, 4 transfers, 5 payable settlements, 6/9 receivable settlements, 7
    ''' receivables, 8 payables, 30 purchase invoices, 31/32 other invoices, 51 requisitions).
    ''' </summary>
    Public Class OrigemLctoCtbQE
        ''' <summary>
        ''' Keeps the raw code as given, including a code that falls to Case Else.
        ''' </summary>
        Public Property Cd_Origem As Integer
        Public Property Origem As OrigemDoLancamento
        Public Property Abreviacao As String
        Public Property Descricao As String

        ''' <summary>
        ''' Builds a new instance on each call. Several codes share a module: 0 and 4 both give
        ''' MovimentacoesBancarias and differ only in Cd_Origem and Abreviacao (CHQ, TRF), and 31
        ''' and 32 both give NFeEmitida. For example, ObterOrigem(8) gives ContasPagar with "CP",
        ''' while ObterOrigem(10) gives Outros with "OUT" and Cd_Origem 10.
        ''' </summary>
        Public Shared Function ObterOrigem(ByVal codigo As Integer) As OrigemLctoCtbQE
            ' Set before the Select so that Case Else still records the code it could not match.
            Dim origem As New OrigemLctoCtbQE With {.Cd_Origem = codigo}
            Select Case codigo
                Case 0 : origem.Definir(OrigemDoLancamento.MovimentacoesBancarias, "CHQ", "Movimentação de Cheques")
                Case 1 : origem.Definir(OrigemDoLancamento.NotaFiscalSaida, "NFS", "Notas Fiscais de Saída")
                Case 2 : origem.Definir(OrigemDoLancamento.LancamentoDiario, "LDS", "Lançamentos Diários - Saídas")
                Case 3 : origem.Definir(OrigemDoLancamento.LancamentoDiarioEntrada, "LDE", "Lançamentos Diários - Entradas")
                Case 4 : origem.Definir(OrigemDoLancamento.MovimentacoesBancarias, "TRF", "Movimentações Bancárias")
                Case 5 : origem.Definir(OrigemDoLancamento.ContasPagarBaixa, "BCP", "Contas a Pagar - Baixas")
                Case 6 : origem.Definir(OrigemDoLancamento.ContasReceberBaixa_Monetaria, "BCR", "Contas a Receber - Baixas")
                Case 7 : origem.Definir(OrigemDoLancamento.ContasReceber, "CR", "Contas a Receber")
                Case 8 : origem.Definir(OrigemDoLancamento.ContasPagar, "CP", "Contas a Pagar")
                Case 9 : origem.Definir(OrigemDoLancamento.ContasReceberBaixa_Estimada, "BCRF", "Contas a Receber - Baixas Faturamento")
                Case 30 : origem.Definir(OrigemDoLancamento.Compras_NotaFiscalEntrada, "NFE", "Notas Fiscais de Entrada")
                Case 31 : origem.Definir(OrigemDoLancamento.NFeEmitida, "ONE", "Outras Notas - Entradas")
                Case 32 : origem.Definir(OrigemDoLancamento.NFeEmitida, "ONS", "Outras Notas - Saídas")
                Case 51 : origem.Definir(OrigemDoLancamento.MOVIMENTACAO_ESTOQUE, "REQ", "Requisições")
                Case Else : origem.Definir(OrigemDoLancamento.Outros, "OUT", "Outros")
            End Select
            Return origem
        End Function

        ''' <summary>
        ''' Each case sets the module, abbreviation and description together through this one call,
        ''' so no case can leave one of them unset.
        ''' </summary>
        Private Sub Definir(ByVal valor As OrigemDoLancamento, ByVal sigla As String, ByVal texto As String)
            Origem = valor
            Abreviacao = sigla
            Descricao = texto
        End Sub
    End Class

    ''' <summary>An accounting entry of the integration; debit, credit and doubled entries derive from it.</summary>
    Public Class LancamentoCtbQE
        Implements ILancamentoCtbQE

        ''' <summary>
        ''' Each property implements the interface member of the same name, so the entry reads the
        ''' same through the class or through ILancamentoCtbQE.
        ''' </summary>
        Public Property Cd_Chave As Integer Implements ILancamentoCtbQE.Cd_Chave
        Public Property Cd_Conta_Credito As String Implements ILancamentoCtbQE.Cd_Conta_Credito
        Public Property Cd_Conta_Credito_Vinculada As String Implements ILancamentoCtbQE.Cd_Conta_Credito_Vinculada
        Public Property cdContaDebitoVinculada As String Implements ILancamentoCtbQE.cdContaDebitoVinculada
        Public Property Cd_Conta_Debito As String Implements ILancamentoCtbQE.Cd_Conta_Debito
        Public Property Cd_Empresa As Integer Implements ILancamentoCtbQE.Cd_Empresa
        Public Property Cd_Empresa_Mivorio As Integer Implements ILancamentoCtbQE.Cd_Empresa_Mivorio
        Public Property Cd_Entidade As Integer Implements ILancamentoCtbQE.Cd_Entidade
        Public Property Cd_Filial As Integer Implements ILancamentoCtbQE.Cd_Filial
        Public Property Cd_Filial_Mivorio As Integer Implements ILancamentoCtbQE.Cd_Filial_Mivorio
        Public Property Cd_Historico As String Implements ILancamentoCtbQE.Cd_Historico
        Public Property Cd_Historico_Vinculado As String Implements ILancamentoCtbQE.Cd_Historico_Vinculado
        Public Property Cd_Id As Long Implements ILancamentoCtbQE.Cd_Id
        Public Property Cd_Item_Parcela As Integer Implements ILancamentoCtbQE.Cd_Item_Parcela
        Public Property Cd_Lancamento As Long Implements ILancamentoCtbQE.Cd_Lancamento
        Public Property Cd_Origem As Integer Implements ILancamentoCtbQE.Cd_Origem
        Public Property Cd_Usuario As Integer Implements ILancamentoCtbQE.Cd_Usuario
        Public Property Cd_UsuarioAt As Integer Implements ILancamentoCtbQE.Cd_UsuarioAt
        Public Property Ds_Complemento As String Implements ILancamentoCtbQE.Ds_Complemento
        Public Property Ds_Complemento_Historico As String Implements ILancamentoCtbQE.Ds_Complemento_Historico
        Public Property Ds_Conta_Credito As String Implements ILancamentoCtbQE.Ds_Conta_Credito
        Public Property Ds_Conta_Debito As String Implements ILancamentoCtbQE.Ds_Conta_Debito
        Public Property Ds_Empresa As String Implements ILancamentoCtbQE.Ds_Empresa
        Public Property Ds_Entidade As String Implements ILancamentoCtbQE.Ds_Entidade
        Public Property Ds_Historico As String Implements ILancamentoCtbQE.Ds_Historico
        Public Property Ds_Referente As String Implements ILancamentoCtbQE.Ds_Referente
        Public Property Ds_Texto As String Implements ILancamentoCtbQE.Ds_Texto
        Public Property Dt_Atualizacao As Date Implements ILancamentoCtbQE.Dt_Atualizacao
        Public Property Dt_Cadastro As Date Implements ILancamentoCtbQE.Dt_Cadastro
        Public Property Dt_Lancamento As Date Implements ILancamentoCtbQE.Dt_Lancamento
        Public Property Nr_Cheque As String Implements ILancamentoCtbQE.Nr_Cheque
        Public Property Nr_Documento As String Implements ILancamentoCtbQE.Nr_Documento
        Public Property Nr_Parcela As Integer Implements ILancamentoCtbQE.Nr_Parcela
        Public Property Nr_Parcelas As Integer Implements ILancamentoCtbQE.Nr_Parcelas
        Public Property Vl_Lancamento As Decimal Implements ILancamentoCtbQE.Vl_Lancamento
        Public Property ValorCotacao As Decimal Implements ILancamentoCtbQE.ValorCotacao
        Public Property Cotacao As Integer Implements ILancamentoCtbQE.Cotacao
        Public Property X_Ativo As Integer Implements ILancamentoCtbQE.X_Ativo
        Public Property X_Cheque As Integer Implements ILancamentoCtbQE.X_Cheque
        Public Property X_Complemento As Integer Implements ILancamentoCtbQE.X_Complemento
        Public Property X_Documento As Integer Implements ILancamentoCtbQE.X_Documento
        Public Property X_Entidade As Integer Implements ILancamentoCtbQE.X_Entidade
        Public Property X_Parcela As Integer Implements ILancamentoCtbQE.X_Parcela
        Public Property X_Usa_Observacao_Complemento As Integer Implements ILancamentoCtbQE.X_Usa_Observacao_Complemento
        Public Property X_Usa_Observacao_Complemento_Lancamento_Diario As Integer Implements ILancamentoCtbQE.X_Usa_Observacao_Complemento_Lancamento_Diario
        Public Property X_Usa_Observacao_Nota As Integer Implements ILancamentoCtbQE.X_Usa_Observacao_Nota
        Public Property X_Referente As Integer Implements ILancamentoCtbQE.X_Referente
        Public Property X_UtilizarSeparadorDados As Integer Implements ILancamentoCtbQE.X_UtilizarSeparadorDados
        Public Property ContaContabilDebitoImposto As Integer Implements ILancamentoCtbQE.ContaContabilDebitoImposto
        ''' <summary>
        ''' SqlPesq and Formulario are not part of ILancamentoCtbQE, so code holding the entry
        ''' through the interface, such as the lists of LctoCtbQE, can't reach them without a cast.
        ''' </summary>
        Public Property SqlPesq As String
        Public Property Formulario As String
    End Class

    ''' <summary>An entry with both accounts, debit and credit.</summary>
    Public Class DobradoCtbQE
        Inherits LancamentoCtbQE
    End Class

    ''' <summary>An entry with the credit account only.</summary>
    Public Class CreditoCtbQE
        Inherits LancamentoCtbQE
    End Class

    ''' <summary>An entry with the debit account only.</summary>
    Public Class DebitoCtbQE
        Inherits LancamentoCtbQE
    End Class

    ''' <summary>An account of the chart of accounts.</summary>
    Public Class PlanoDeContasQE
        Implements IPlanoDeContasQE

        Public Property Cd_Conta As Integer Implements IPlanoDeContasQE.Cd_Conta
        Public Property Cd_Empresa As Integer Implements IPlanoDeContasQE.Cd_Empresa
        Public Property Cd_Usuario As Integer Implements IPlanoDeContasQE.Cd_Usuario
        Public Property Cd_Usuarioat As Integer Implements IPlanoDeContasQE.Cd_Usuarioat
        Public Property Cd_Entidade As Integer? Implements IPlanoDeContasQE.Cd_Entidade
        Public Property Ds_Conta As String Implements IPlanoDeContasQE.Ds_Conta
        Public Property Ds_Classificacao As String Implements IPlanoDeContasQE.Ds_Classificacao
        Public Property Ds_Abreviacao As Object Implements IPlanoDeContasQE.Ds_Abreviacao
        Public Property Dt_Cadastro As Date Implements IPlanoDeContasQE.Dt_Cadastro
        Public Property Dt_Atualizacao As Date Implements IPlanoDeContasQE.Dt_Atualizacao
        Public Property Nr_Nivel As Integer Implements IPlanoDeContasQE.Nr_Nivel
        Public Property Nr_CpfCnpj As Object Implements IPlanoDeContasQE.Nr_CpfCnpj
        Public Property Nr_Natureza As String Implements IPlanoDeContasQE.Nr_Natureza
        Public Property X_Tipo As Boolean Implements IPlanoDeContasQE.X_Tipo
        Public Property X_Ativo As Boolean Implements IPlanoDeContasQE.X_Ativo
        Public Property X_Atributo As Integer Implements IPlanoDeContasQE.X_Atributo
        ''' <summary>
        ''' These members are not part of IPlanoDeContasQE and are reachable only through the class.
        ''' </summary>
        Public Property dsContaVinculada As String
        Public Property Ds_Login As String
        Public Property Ds_LoginAt As String
        Public Property Ds_Empresa As String
        Public Property X_Tipo_Conta As String
        Public Property Ds_Tipo As String
        Public Property Ds_Ativo_Extenso As String

        ''' <summary>
        ''' Derived on each read, so it follows any change to X_Atributo.
        ''' </summary>
        Public ReadOnly Property TipoDeConta As TipoDeConta Implements IPlanoDeContasQE.TipoDeConta
            Get
                ' X_Atributo 2 gives Fornecedor. The cast does not check the range, so 7 gives an
                ' unnamed value 7 rather than an exception.
                Return CType(X_Atributo, TipoDeConta)
            End Get
        End Property
    End Class

    ''' <summary>An account of a customer's or supplier's own chart in the accounting system.</summary>
    ''' <summary>
    ''' An account of a customer's or supplier's own chart in the accounting system (one row of
    ''' its PLANOESPECCTACTB): an analytic account, shown in the balance sheet, with no reports,
    ''' charges or adjustments of its own unless set.
    ''' </summary>
    Public MustInherit Class PlanoEspecCtaCtb
        ''' <summary>
        ''' The String defaults below are S/N or single-letter column values; subclasses add only
        ''' the entity type and NaturSaldo.
        ''' </summary>
        Public Property CodigoEmpresa As Integer
        Public Property ContaCTB As Long
        Public Property ClassifConta As String
        Public Property DescrConta As String
        Public Property ApelidoConta As String
        Public Property DatahoraCadast As Date
        Public Property TipoConta As String = "A"
        Public Property TipoContaCalc As String = "N"
        Public Property EmitirBalanco As String = "S"
        Public Property CtrlSaldo As String = "S"
        Public Property ContaImob As String = "N"
        ''' <summary>
        ''' Object-typed columns stay Nothing unless set, and the Decimal ones such as TaxaEncargo
        ''' start at 0.
        ''' </summary>
        Public Property NaturImob As Object
        Public Property TipoEncargo As Object
        Public Property TaxaEncargo As Decimal
        Public Property LimiteEncargo As Decimal
        Public Property CodigoDRE As Object
        Public Property ContaDRE As Object
        Public Property CodigoDRA As Object
        Public Property ContaDRA As Object
        Public Property CodigoDOAR As Object
        Public Property ContaDOAR As Object
        Public Property CodigoDVA As Object
        Public Property ContaDVA As Object
        Public Property CodigoDFCD As Object
        Public Property ContaDFCD As Object
        Public Property CodigoDFCI As Object
        Public Property ContaDFCI As Object
        Public Property CodigoDLPA As Object
        Public Property ContaDLPA As Object
        Public Property TipoControleContabil As Object
        Public Property AjusteValorPresente As String = "N"
        Public Property TaxaPadraoAjuste As Decimal
        Public Property AjustePatrimonial As String = "N"
        Public Property Impairment As String = "N"
        ''' <summary>
        ''' Each subclass fixes this value; PlanoEspecCtaCtbCliente returns Cliente and
        ''' PlanoEspecCtaCtbFornecedor returns Fornecedor.
        ''' </summary>
        Public MustOverride ReadOnly Property TipoEntidade As TipoDeEntidade
        ''' <summary>D for customers (debit balance), C for suppliers (credit balance).</summary>
        Public MustOverride ReadOnly Property NaturSaldo As String

        ''' <summary>
        ''' The cap ObterAbriviacaoConta applies to the short name it builds.
        ''' </summary>
        Public Const TamanhoApelido As Integer = 20

        ''' <summary>
        ''' A short name for the account from its description: the first three letters of each
        ''' word, in capitals, up to 20 characters.
        ''' </summary>
        Public Function ObterAbriviacaoConta(ByVal descricao As String) As String
            ' Nothing is treated as an empty description and yields "". Words are split on space,
            ' hyphen, dot and slash, and empty parts are dropped, so double spaces add nothing.
            ' ToUpper uses the current culture.
            Dim palavras = If(descricao, "").ToUpper().Split(New Char() {" "c, "-"c, "."c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Words of three letters or fewer are kept whole, and the parts are joined with no
            ' separator. For example, "Fornecedor de Peças Ltda." splits into FORNECEDOR, DE,
            ' PEÇAS and LTDA, giving "FORDEPEÇLTD" (11 characters).
            Dim apelido = String.Concat(palavras.Select(Function(p) If(p.Length > 3, p.Substring(0, 3), p)))
            ' Seven words of four or more letters give 21 characters, which are cut to 20. The
            ' method only returns the result; ApelidoConta is not set here.
            Return If(apelido.Length > TamanhoApelido, apelido.Substring(0, TamanhoApelido), apelido)
        End Function
    End Class

    ''' <summary>
    ''' A customer account: entity type Cliente with balance nature D.
    ''' </summary>
    Public Class PlanoEspecCtaCtbCliente
        Inherits PlanoEspecCtaCtb
        Public Overrides ReadOnly Property TipoEntidade As TipoDeEntidade
            Get
                Return TipoDeEntidade.Cliente
            End Get
        End Property
        Public Overrides ReadOnly Property NaturSaldo As String
            Get
                Return "D"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A supplier account: entity type Fornecedor with balance nature C.
    ''' </summary>
    Public Class PlanoEspecCtaCtbFornecedor
        Inherits PlanoEspecCtaCtb
        Public Overrides ReadOnly Property TipoEntidade As TipoDeEntidade
            Get
                Return TipoDeEntidade.Fornecedor
            End Get
        End Property
        Public Overrides ReadOnly Property NaturSaldo As String
            Get
                Return "C"
            End Get
        End Property
    End Class

End Namespace

Namespace nMivorio.IntegracaoContabil

    ''' <summary>
    ''' The entries of an integration: the list of converted entries, and the source entries
    ''' split by kind (both accounts, credit only, debit only).
    ''' </summary>
    Public Class LctoCtbQE
        Inherits List(Of IntegracaoCtb)
        ''' <summary>
        ''' The class itself is the list of IntegracaoCtb rows, so Count and For Each see only the
        ''' converted entries and not these three lists. Each list starts empty but can be replaced,
        ''' because the properties have setters.
        ''' </summary>
        Public Property Dobrados As New List(Of ILancamentoCtbQE)
        Public Property Creditos As New List(Of ILancamentoCtbQE)
        Public Property Debitos As New List(Of ILancamentoCtbQE)
    End Class

    ''' <summary>One entry as it is written to the accounting system.</summary>
    Public Class IntegracaoCtb
        ''' <summary>
        ''' Each row starts with its own new entry and origin. A new OrigemLctoCtbQE has Cd_Origem 0
        ''' and Origem 0 (MovimentacoesBancarias) but no abbreviation or description, unlike the
        ''' result of ObterOrigem(0).
        ''' </summary>
        Public Property DadosDoLancamento As New LancamentoCtbQE
        Public Property OrigemDoLancamento As New OrigemLctoCtbQE
        Public Property ChaveOrigem As String
        Public Property CodigoLancamento As Long
        Public Property CodigoEmpresa As Integer
        Public Property CodigoEstab As Integer
        Public Property DataLctoCtb As Date
        ''' <summary>
        ''' Typed Object, so they take any value, Nothing included, unlike the String account codes
        ''' in DadosDoLancamento.
        ''' </summary>
        Public Property NumeroDcto As Object
        Public Property Especie As String
        Public Property ContaCtbDeb As Object
        Public Property DsContaCtbDeb As String
        Public Property ContaCtbCred As Object
        Public Property DsContaCtbCred As String
        Public Property CodigoHistCtb As Object
        Public Property ComplHist As String
        Public Property ValorLctoCtb As Decimal
        Public Property CodigoUsuario As Integer
        ''' <summary>
        ''' These run parallel to Cd_Conta_Credito_Vinculada and cdContaDebitoVinculada in
        ''' DadosDoLancamento, and nothing in the class keeps the two copies in step.
        ''' </summary>
        Public Property contaCreditoVinculada As String
        Public Property contaDebitoVinculada As String
        Public Property ChaveLctoCtb As Integer
        Public Property DataHoraLctoCtb As Date
        Public Property CodigoLctoProg As Object
        Public Property CodigoLoteCtb As Object
        Public Property TipoLancamento As Object
        Public Property CodigoOrigLctoCtb As Object
        ''' <summary>
        ''' S/N flags that start at "N", in the same style as the defaults of PlanoEspecCtaCtb.
        ''' </summary>
        Public Property LctoConcilDeb As String = "N"
        Public Property LctoConcilCred As String = "N"
        Public Property TransCtb As String = "N"
        Public Property OrigemDado As Object
        Public Property CodigoEstabOri As Object
    End Class

End Namespace
