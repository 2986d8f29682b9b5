' Looks up products by code, barcode, identification code or exact description, along with their
' units, warehouses, batches and promotional prices. It also registers new products and lists
' products for the partial stock report. Registration runs in three steps: reserve the next code,
' insert a key-only row, then write the remaining columns through AtualizarEntidade. Reads either
' filter through ObterEntidades or run scalar queries through the shared repository.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Materiais

Namespace Mivorio.Empresarial.Repositorio.Materiais

    ''' <summary>Products, their units, stock locations, batches and promotions.</summary>
    Public Class MaterialRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function BuscarMaterial(ByVal codigoMaterial As Long) As Material
            ' Each Buscar lookup returns the first matching row, or Nothing when there is none.
            Return ObterEntidades(Of Material)("CD_MATERIAL = ?", codigoMaterial).FirstOrDefault()
        End Function

        Public Function BuscarMaterialPorCodigoBarra(ByVal codigoBarra As String) As Material
            Return ObterEntidades(Of Material)("CD_CODBARRA = ?", codigoBarra).FirstOrDefault()
        End Function

        Public Function BuscarMaterialPorCodigoIdentificacao(ByVal codigoIdentificacao As String) As Material
            Return ObterEntidades(Of Material)("CD_IDENTIFICACAO = ?", codigoIdentificacao).FirstOrDefault()
        End Function

        Public Function BuscarMaterialPorDescricao(ByVal descricao As String) As Material
            ' The description must match exactly as stored.
            Return ObterEntidades(Of Material)("DS_MATERIAL = ?", descricao).FirstOrDefault()
        End Function

        ''' <summary>The code of the product with that identification code (0 when none).</summary>
        Public Function ObterCodigoMaterialPorCodigoIdentificacao(ByVal codigoIdentificacao As String) As Long
            Return Repositorio.BuscarPorQuery(Of Long)("SELECT CD_MATERIAL FROM DBO.TBL_MATERIAIS WHERE CD_IDENTIFICACAO = ?", codigoIdentificacao)
        End Function

        ''' <summary>Registers a new product; its code is the next free one.</summary>
        Public Sub GravarMaterial(ByVal material As Material)
            ' The next code is the current maximum plus one. For example, a maximum of 120 gives
            ' 121, and an empty table gives 1 through COALESCE. The code is written back into the
            ' caller's object.
            material.CodigoMaterial = Repositorio.BuscarPorQuery(Of Long)("SELECT COALESCE(MAX(CD_MATERIAL), 0) + 1 FROM DBO.TBL_MATERIAIS")
            ' The row must exist before AtualizarEntidade runs, because it writes by the entity's
            ' key with an UPDATE. Without this INSERT the UPDATE would match nothing.
            Repositorio.ExecutarComando("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL) VALUES (?)", material.CodigoMaterial)
            AtualizarEntidade(material)
        End Sub

        Public Function ObterMaterialUnidade(ByVal codigoUnidade As Integer) As MaterialUnidade
            Return ObterEntidade(Of MaterialUnidade)(codigoUnidade)
        End Function

        ''' <summary>The dosage (NR_DOSAGEM) of the product's unit, 0 when it has none.</summary>
        Public Function ObterNumeroDosagemUnidadeProduto(ByVal codigoMaterial As Long) As Decimal
            ' Reaches the dosage through the product's CD_UNIDADE joined to the unit table.
            Return Repositorio.BuscarPorQuery(Of Decimal)("SELECT U.NR_DOSAGEM FROM DBO.TBL_MATERIAIS M JOIN DBO.TBL_MATERIAIS_UNIDADE U ON U.CD_UNIDADE = M.CD_UNIDADE WHERE M.CD_MATERIAL = ?", codigoMaterial)
        End Function

        ''' <summary>
        ''' The products for the PAF partial stock report: the codes given (separated by ";"), or
        ''' every active product when none is given.
        ''' </summary>
        Public Function RetornarDadosEstoqueParcial(ByVal codigoUsuario As Integer, ByVal codigosMateriais As String) As List(Of MaterialDadosEstoqueParcial)
            ' Nothing is treated as "". Pieces are trimmed and only numeric ones kept, then each
            ' is boxed as a Long so the array can serve as the query's parameters. For example,
            ' "12; 7;abc" gives {12, 7}.
            Dim codigos = If(codigosMateriais, "").Split(";"c).Select(Function(c) c.Trim()).Where(Function(c) IsNumeric(c)).Select(Function(c) CObj(CLng(c))).ToArray()
            ' Adds one "?" per code, so two codes give "CD_MATERIAL IN (?, ?)". With no valid
            ' codes it lists active products instead. The aliases name the fields of
            ' MaterialDadosEstoqueParcial.
            Dim sql = "SELECT CD_MATERIAL AS CodigoMaterial, DS_MATERIAL AS DescricaoMaterial FROM DBO.TBL_MATERIAIS WHERE " &
                      If(codigos.Length = 0, "X_ATIVO = 1", "CD_MATERIAL IN (" & String.Join(", ", Enumerable.Repeat("?", codigos.Length)) & ")") & " ORDER BY DS_MATERIAL"
            Return Repositorio.BuscarTodosPorQuery(Of MaterialDadosEstoqueParcial)(sql, codigos)
        End Function

        Public Function BuscarAlmoxarifado(ByVal codigoAlmoxarifado As Integer) As Almoxarifado
            Return ObterEntidade(Of Almoxarifado)(codigoAlmoxarifado)
        End Function

        Public Function BuscarLote(ByVal codigoLote As Integer) As Lote
            Return ObterEntidade(Of Lote)(codigoLote)
        End Function

        ''' <summary>The product's promotional price valid on the date (0 when none).</summary>
        Public Function ObterValorMaterialPromocionalAtivo(ByVal codigoMaterial As Integer, ByVal data As Date) As Decimal
            ' Both bounds are compared with the date's midnight, so a promotion counts through the
            ' whole of its start and end days.
            Return Repositorio.BuscarPorQuery(Of Decimal)("SELECT VL_PROMOCIONAL FROM DBO.SEL_MATERIAIS_PROMOCAO WHERE CD_MATERIAL = ? AND DT_INICIO <= ? AND DT_FIM >= ?", codigoMaterial, data.Date, data.Date)
        End Function

    End Class

End Namespace
