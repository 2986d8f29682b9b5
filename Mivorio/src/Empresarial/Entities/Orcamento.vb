' Maps the quote table to an entity holding its key, status and note, plus the two columns that
' mark a record as locked for editing and by which user.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento

Namespace Mivorio.Empresarial.Entities.Faturamento.Orcamento

    ''' <summary>A quote / DAV that the point of sale imports (TBL_ORCAMENTOS).</summary>
    <Table("TBL_ORCAMENTOS", Schema:="DBO")>
    Public Class Orcamento
        <Key><Column("CD_ORCAMENTO")> Public Property Codigo As Integer
        ''' <summary>
        ''' Status uses the imported EStatusLancamento enum, nullable for rows with no status.
        ''' </summary>
        <Column("CD_STATUS")> Public Property Status As EStatusLancamento?
        <Column("DS_OBS")> Public Property Observacao As String
        <Column("NR_REGISTRO_BLOQUEADO_EDICAO")> Public Property NumeroRegistroBloqueadoEdicao As Integer?
        <Column("CD_USUARIO_EDITANDO_REGISTRO")> Public Property CodigoUsuarioEditandoRegistro As Integer?
    End Class

End Namespace
