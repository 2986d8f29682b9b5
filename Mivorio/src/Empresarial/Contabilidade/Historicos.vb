' Maps four tables to classes through data-annotation attributes ([Table], [Key], [Column]) and
' offers a lookup of an accounting history by its code. The lookup accepts any object as the code
' and always answers with a HistoricoContabil. A code that is not numeric, or that matches no row,
' gives a blank history whose flags are False and whose text is Nothing. Callers can therefore
' read the flags without first checking for Nothing.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Contabilidade

Namespace Mivorio.Empresarial.Entities.Contabilidade

    ''' <summary>An accounting history (TBL_CONTABIL_HISTORICO) and what it adds to the postings' text.</summary>
    <Table("TBL_CONTABIL_HISTORICO", Schema:="DBO")>
    Public Class HistoricoContabil
        <Key><Column("CD_HISTORICO")> Public Property Codigo As Integer
        <Column("DS_HISTORICO")> Public Property Descricao As String
        <Column("X_COMPLEMENTO_NOTA_FISCAL")> Public Property ComplementoNotaFiscal As Boolean
        <Column("X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO")> Public Property UsarObservacaoComplementoLancamentoDiario As Boolean
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.NotaCompra

    ''' <summary>A purchase note (TBL_COMPRAS_NOTAFISCAL_ENTRADA).</summary>
    <Table("TBL_COMPRAS_NOTAFISCAL_ENTRADA", Schema:="DBO")>
    Public Class NotaCompra
        <Key><Column("CD_ENTRADA")> Public Property Codigo As Integer
        <Column("DS_OBS")> Public Property Observacao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.NotaFiscal

    ''' <summary>A sales note (TBL_NOTAS_FATURAMENTO).</summary>
    <Table("TBL_NOTAS_FATURAMENTO", Schema:="DBO")>
    Partial Public Class NotaFiscal
        <Key><Column("CD_LANCAMENTO")> Public Property Codigo As Integer
        <Column("DS_OBS")> Public Property Observacao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.OutrasNotas

    ''' <summary>An other note, in or out (TBL_NOTAS_EMITIDAS).</summary>
    <Table("TBL_NOTAS_EMITIDAS", Schema:="DBO")>
    Public Class OutrasNotas
        <Key><Column("CD_NOTA")> Public Property Codigo As Integer
        <Column("DS_OBS")> Public Property Observacao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Contabilidade

    ''' <summary>The accounting registers the postings read.</summary>
    Public Class ContabilidadeRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        ''' <summary>The history with that code, or an empty one (no flags) when there is none.</summary>
        Public Function ObterHistoricoContabilPorCodigo(ByVal codigo As Object) As HistoricoContabil
            ' IsNumeric lets through numeric strings as well as numbers, so "12" works, while
            ' "abc" or Nothing gets the blank history before CInt could throw. A code of "12.5"
            ' passes, and CInt then rounds it to 12 because it uses banker's rounding.
            If Not IsNumeric(codigo) Then Return New HistoricoContabil()
            ' If ObterEntidade finds no row and gives Nothing, the If operator substitutes a new,
            ' empty history, so the result is never Nothing.
            Return If(ObterEntidade(Of HistoricoContabil)(CInt(codigo)), New HistoricoContabil())
        End Function

    End Class

End Namespace
