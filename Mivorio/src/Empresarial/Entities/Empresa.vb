' Maps a company row of TBL_EMPRESAS, with its line of business held as the RamoAtividade enum
' numbered 0 to 5.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.Empresa

    ''' <summary>A company (TBL_EMPRESAS).</summary>
    <Table("TBL_EMPRESAS", Schema:="DBO")>
    Public Class Empresa
        <Key><Column("CD_EMPRESA")> Public Property Codigo As Integer
        <Column("DS_EMPRESA")> Public Property Descricao As String
        <Column("CD_ENTIDADE")> Public Property CodigoEntidade As Integer?
        ''' <summary>
        ''' The column's integer converts straight to the enum; a number outside 0 to 5 still loads,
        ''' as a value with no named member.
        ''' </summary>
        <Column("NR_RAMO_ATIVIDADE")> Public Property RamoAtividade As [Enum].RamoAtividade
        <Column("CD_CONTA_GERENCIAL_TARIFA_TEF")> Public Property CodigoContaGerencialTarifaTef As Integer
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Empresa.Enum

    ''' <summary>The company's line of business; 5 is fuel retail (ANP reports use the product's dosage).</summary>
    Public Enum RamoAtividade
        Outros = 0
        Comercio = 1
        Industria = 2
        Servicos = 3
        Agropecuaria = 4
        Combustiveis = 5
    End Enum

End Namespace
