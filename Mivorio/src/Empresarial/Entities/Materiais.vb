' Declares the product catalogue entities: products, their units of measure, stock locations and
' batches. Each is bound through Table, Key and Column attributes to a table in the DBO schema, so
' a property can be renamed as long as its Column attribute keeps the column name. Material points
' to its unit through CodigoUnidade, the same CD_UNIDADE column that keys MaterialUnidade, and
' offers Codigo as an unmapped alias of its key. MaterialDadosEstoqueParcial carries no mapping
' attributes and simply holds report rows.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.Materiais

    ''' <summary>A product or service (TBL_MATERIAIS).</summary>
    <Table("TBL_MATERIAIS", Schema:="DBO")>
    Public Class Material
        ''' <summary>
        ''' The key is a Long, the same type PdvItens.CodigoMaterial uses for CD_MATERIAL, so a sale
        ''' item can hold any product code this table does.
        ''' </summary>
        <Key><Column("CD_MATERIAL")> Public Property CodigoMaterial As Long
        <Column("DS_MATERIAL")> Public Property Descricao As String
        <Column("DS_MATERIAL_NF")> Public Property DescricaoNf As String
        ''' <summary>
        ''' Nullable properties such as this one accept a NULL column, meaning no subgroup.
        ''' CodigoUnidade below is a plain Integer, with no Nothing state.
        ''' </summary>
        <Column("CD_SUBGRUPO")> Public Property CodigoSubgrupo As Integer?
        <Column("CD_UNIDADE")> Public Property CodigoUnidade As Integer
        <Column("CD_CODBARRA")> Public Property CodigoCodigoBarra As String
        <Column("CD_IDENTIFICACAO")> Public Property CodigoIdentificacao As String
        <Column("CD_IMPORTACAO")> Public Property CodigoImportacao As String
        <Column("CD_TIPO_ITEM")> Public Property CodigoTipoItem As Integer?
        <Column("CD_GENERO")> Public Property CodigoGenero As Integer?
        <Column("CD_CME_FUF")> Public Property CodigoCmeFUF As Integer?
        <Column("CD_CME_DUF")> Public Property CodigoCmeDUF As Integer?
        <Column("NR_SITTRIBUTARIA_ECF")> Public Property SituacaoTriburarioEcf As String
        ''' <summary>
        ''' A nullable Decimal keeps a missing reduction (Nothing) apart from a reduction of zero.
        ''' </summary>
        <Column("NR_PERCENTUAL_RED_ICMS")> Public Property PercentualReducaoIcms As Decimal?
        <Column("CD_CONTA_CONTABIL_DESPESA")> Public Property CodigoContaContabilDespesa As Integer?
        <Column("DS_OBSERVACAO_NF")> Public Property ObservacaoNf As String
        <Column("DS_CERTIFICADO")> Public Property Certificado As String
        <Column("DS_UF_CERTIFICADO")> Public Property UfCertificado As String
        <Column("X_SERVICO")> Public Property Servico As Boolean
        <Column("X_ATIVO")> Public Property Ativo As Boolean
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAt As Integer?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
        <Column("DT_ULTIMA_COMPRA")> Public Property DataUltimaCompra As Date?
        <Column("DT_ULTIMA_VENDA")> Public Property DataUltimaVenda As Date?

        ''' <summary>The product code (same as CodigoMaterial).</summary>
        <NotMapped> Public ReadOnly Property Codigo As Long
            Get
                ' Not mapped and read-only, it adds no column and cannot be set. It gives Material
                ' the same Codigo name the other entities here use for their keys.
                Return CodigoMaterial
            End Get
        End Property
    End Class

    ''' <summary>A product line of the PAF partial stock report.</summary>
    Public Class MaterialDadosEstoqueParcial
        Public Property CodigoMaterial As Long
        Public Property DescricaoMaterial As String
        ''' <summary>
        ''' The class has no Column attributes, so this flag has no table column behind it and lives
        ''' only in the object.
        ''' </summary>
        Public Property SelecionarLinhaGrid As Boolean
    End Class

    ''' <summary>A unit of measure (TBL_MATERIAIS_UNIDADE).</summary>
    <Table("TBL_MATERIAIS_UNIDADE", Schema:="DBO")>
    Public Class MaterialUnidade
        <Key><Column("CD_UNIDADE")> Public Property Codigo As Integer
        <Column("DS_UNIDADE")> Public Property Descricao As String
        <Column("DS_ABREVIATURA")> Public Property Abreviatura As String
        <Column("X_INTEIRA")> Public Property Inteira As Boolean
    End Class

    ''' <summary>A stock location (TBL_MATERIAIS_ALMOXARIFADO).</summary>
    <Table("TBL_MATERIAIS_ALMOXARIFADO", Schema:="DBO")>
    Public Class Almoxarifado
        <Key><Column("CD_ALMOXARIFADO")> Public Property Codigo As Integer
        <Column("DS_ALMOXARIFADO")> Public Property Descricao As String
    End Class

    ''' <summary>A batch of products (TBL_LOTES).</summary>
    <Table("TBL_LOTES", Schema:="DBO")>
    Public Class Lote
        <Key><Column("CD_LOTE")> Public Property Codigo As Integer
        <Column("DT_VENCIMENTO")> Public Property DataVencimento As Date?
        <Column("X_VALIDAR_DT_VENCIMENTO")> Public Property ValidarDataVencimento As Boolean
    End Class

End Namespace
