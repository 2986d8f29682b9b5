' Builds the pipe-delimited inventory block (H001, H005, H010, H020, H990) as one string, returned
' by GerarBlocoH. The constructor stores the search parameters, the UI controls and a
' configuration recordset. GerarBlocoH then does the work in order: it refills the current user's
' TMP_INVENTARIO rows through PopularTmpInventario, opens the item query from RetornaSqlRegistros
' into TbExportarH010, and sends each item into one of two StringBuilders based on the inventory
' motive and the tax-situation change log. Each builder that receives lines is written after its
' own H005 header. The per-record counters feed TotalRegistros, which BlocoEncerramento writes
' into H990; a second GerarBlocoH call on the same instance would append to the earlier text and
' continue from the earlier counts.
Imports System.Text
Imports jalneMex.Funcoes
Imports TalneTix.Repositorio.Materiais
Imports TalneTix.DBO
Imports TalneTix.Repositorio

Public Class GeracaoBlocoH

    ''' <summary>
    ''' Source of the inventory date, period bounds, company, branch and motive read throughout.
    ''' When DataInventario is Nothing, GerarBlocoH writes only H001 and H990, with no H005, H010 or
    ''' H020 lines.
    ''' </summary>
    Private ParametroPesquisa As ParametroPesquisa
    ''' <summary>
    ''' Only its Visible flag is set here, and only when the item query returns rows.
    ''' </summary>
    Private ProgressBar As ToolStripProgressBar
    ''' <summary>
    ''' Accumulates the whole block in output order: H001, then the H005 and H010 lines without
    ''' H020, then the H005, H010 and H020 lines of the second group, and finally H990. It is never
    ''' cleared, so its content and the counters below belong together for the life of the instance.
    ''' </summary>
    Private TextSped As StringBuilder = New StringBuilder()
    Private StatusBar As ToolStripStatusLabel
    ''' <summary>
    ''' Read once in the constructor. A value of 1 makes the H010 item code come from
    ''' CD_IDENTIFICACAO; any other value, including the default 0, uses CD_MATERIAL.
    ''' </summary>
    Private CodigoProdutoNFe As Integer = 0
    ''' <summary>
    ''' Item recordset shared by GerarBlocoH and FecharConexoes. It is created with the instance,
    ''' closed and reopened at the start of each generation (State = 1 is the ADO open state), and
    ''' closed again in the Finally block.
    ''' </summary>
    Private TbExportarH010 As ADODB.Recordset = New ADODB.RecordsetClass
    ''' <summary>
    ''' Supplied by the caller and read through Fields, so it must be open and positioned on the
    ''' configuration row. PopularTmpInventario reads NR_PADRAO_VALOR_UNITARIO_INVENTARIO and
    ''' DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO from it.
    ''' </summary>
    Private TbConfiguracoes As ADODB.Recordset
    ''' <summary>
    ''' Used only in the motive 05 (or 01 with UF RS) path, to read a material's ICMS reduction
    ''' percentage for H020.
    ''' </summary>
    Private _materiaisRepositorio As MaterialRepositorio

    Private _TotalLinhasRegistroH001 As Integer = 0
    Private _TotalLinhasRegistroH005 As Integer = 0
    Private _TotalLinhasRegistroH010 As Integer = 0
    Private _TotalLinhasRegistroH020 As Integer = 0
    ''' <summary>
    ''' Starts at 1 and is never incremented, so the closing H990 record counts itself in
    ''' TotalRegistros.
    ''' </summary>
    Private _TotalLinhasRegistroH990 As Integer = 1
    Private _TotalRegistros As Integer = 0

    ''' <summary>
    ''' Each counter can be read by callers after GerarBlocoH but only written inside this class.
    ''' They are raised with += as each record is appended.
    ''' </summary>
    Public Property TotalLinhasRegistroH001 As Integer
        Get
            Return _TotalLinhasRegistroH001
        End Get
        Private Set(value As Integer)
            _TotalLinhasRegistroH001 = value
        End Set
    End Property

    Public Property TotalLinhasRegistroH005 As Integer
        Get
            Return _TotalLinhasRegistroH005
        End Get
        Private Set(value As Integer)
            _TotalLinhasRegistroH005 = value
        End Set
    End Property

    Public Property TotalLinhasRegistroH010 As Integer
        Get
            Return _TotalLinhasRegistroH010
        End Get
        Private Set(value As Integer)
            _TotalLinhasRegistroH010 = value
        End Set
    End Property

    Public Property TotalLinhasRegistroH020 As Integer
        Get
            Return _TotalLinhasRegistroH020
        End Get
        Private Set(value As Integer)
            _TotalLinhasRegistroH020 = value
        End Set
    End Property

    Public Property TotalLinhasRegistroH990 As Integer
        Get
            Return _TotalLinhasRegistroH990
        End Get
        Private Set(value As Integer)
            _TotalLinhasRegistroH990 = value
        End Set
    End Property

    Public Property TotalRegistros As Integer
        Get
            ' The total is computed on every read from the five counters; the getter does not read
            ' _TotalRegistros. Example: one H001, two H005, ten H010 and four H020 give 1 + 2 + 10
            ' + 4 + 1 = 18.
            Return Me.TotalLinhasRegistroH001 + Me.TotalLinhasRegistroH005 + Me.TotalLinhasRegistroH010 + Me.TotalLinhasRegistroH020 + Me.TotalLinhasRegistroH990
        End Get
        Private Set(value As Integer)
            Me._TotalRegistros = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor queries the database twice before any generation. It reads the company's
    ''' product-code mode and builds the materials repository on the shared
    ''' RepositorioBaseEmpresarial instance.
    ''' </summary>
    Public Sub New(parametros As ParametroPesquisa, ByVal progressBar As ToolStripProgressBar, statusBar As ToolStripStatusLabel, tbConfiguracoes As ADODB.Recordset)
        Me.ParametroPesquisa = parametros
        Me.ProgressBar = progressBar
        Me.StatusBar = statusBar
        Me.TbConfiguracoes = tbConfiguracoes
        ' Filters by the global Variaveis.Codigo_Empresa rather than parametros.CodigoEmpresa, so
        ' the code mode follows the logged-in company even when another company is being exported.
        CodigoProdutoNFe = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT NR_CODIGO_PRODUTO_NFE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {0}", Variaveis.Codigo_Empresa))
        _materiaisRepositorio = New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia())
    End Sub

    ''' <summary>
    ''' Rebuilds the current user's TMP_INVENTARIO rows when DataInventario holds a date; otherwise
    ''' nothing happens and earlier rows remain. It inserts one row per material (CD_MATERIAL &gt;
    ''' 0) of the chosen company and branch from SEL_MATERIAIS_ESTOQUE_SPEDFISCAL, with the stock
    ''' balance and unit value as of the inventory date. There are four INSERT variants: with or
    ''' without excluded subgroups, each combined with own-branch or head-office cost.
    ''' </summary>
    Private Sub PopularTmpInventario()
        If IsDate(ParametroPesquisa.DataInventario) Then
            Variaveis.st_Status.Text = "Aguarde... Limpando Inventário Estoque Inicial."
            ' Lets the global status label repaint before the long-running delete and insert
            ' statements block the UI thread.
            Application.DoEvents()
            ' The delete is scoped by CD_USUARIO, so rows belonging to other users stay in the
            ' shared temporary table.
            Variaveis.CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ")")
            Dim campoValorUnitario, sqlFilialCustoMedio As String
            Dim utilizaCustoMedioMatriz As Boolean

            campoValorUnitario = String.Empty
            sqlFilialCustoMedio = String.Empty

            ' The configured number chooses which cost column feeds VL_CUSTO_MEDIO_POSICAO: 1 uses
            ' VL_UNITARIO limited to CD_ORIGEM = 1 rows, 2 uses VL_CUSTO_FINAL_MATERIAL, 3 uses
            ' VL_CUSTO_FINAL_MEDIO, and any other value falls to VL_CUSTO_MEDIO.
            Dim config = TbConfiguracoes.Fields("NR_PADRAO_VALOR_UNITARIO_INVENTARIO").Value?.ToString()

            Select Case config
                Case 1
                    campoValorUnitario = "VL_UNITARIO"
                    ' This fragment is spliced directly after WHERE and before the first
                    ' condition, so it must end with AND. The other cases use a blank so that the
                    ' WHERE clause stays valid.
                    sqlFilialCustoMedio = " (CD_ORIGEM = 1) AND"
                Case 2
                    campoValorUnitario = "VL_CUSTO_FINAL_MATERIAL"
                    sqlFilialCustoMedio = " "
                Case 3
                    campoValorUnitario = "VL_CUSTO_FINAL_MEDIO"
                    sqlFilialCustoMedio = " "
                Case Else
                    campoValorUnitario = "VL_CUSTO_MEDIO"
                    sqlFilialCustoMedio = " "
            End Select

            ' Finds the company branch whose CNPJ contains /0001; the matrix-cost INSERTs compare
            ' CD_FILIAL with it. When none is found it becomes the literal NULL. Under the default
            ' ANSI_NULLS setting, CD_FILIAL = NULL matches no row, so the CASE falls back to the
            ' branch's own cost.
            Dim FiliMatriz As String = Funcoes.Busca_Campo_Tabela("", "CD_FILIAL", _
            "dbo.SEL_EMPRESAS_FILIAIS", _
            "NR_CPFCNPJ LIKE '%/0001%' AND " & _
            "CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa, "")
            If Trim(FiliMatriz) = "" Then FiliMatriz = "NULL"

            Dim SubGrupos As String = ""
            ' Chooses between the two INSERT families. When false, cost comes only from the
            ' exported branch. When true, the head-office branch's cost is preferred.
            utilizaCustoMedioMatriz = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)("SELECT TOP 1 X_UTILIZA_CUSTO_MEDIO_MATRIZ_INVENTARIO FROM SEL_CONFIGURACOES_PADRAO_SISTEMA")

            ' A DBNull value leaves SubGrupos empty, which selects the INSERTs without a subgroup
            ' filter.
            If Not IsDBNull(TbConfiguracoes.Fields("DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO").Value) Then
                SubGrupos = TbConfiguracoes.Fields("DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO").Value
            End If

            If Trim(SubGrupos) <> "" Then
                ' The stored list is semicolon-separated, but SQL NOT IN needs commas. For
                ' example, 3;7;12 becomes 3,7,12 and the filter becomes CD_SUBGRUPO NOT IN
                ' (3,7,12).
                SubGrupos = Replace(SubGrupos, ";", ",")
                If Not utilizaCustoMedioMatriz Then
                    ' NR_ESTOQUE_POSICAO is the NR_SALDO of the kardex row with the highest
                    ' CD_CONTADOR among rows dated on or before the inventory date.
                    ' VL_CUSTO_MEDIO_POSICAO comes from SEL_MATERIAIS_KARDEX_CUSTO for the same
                    ' branch, chosen the same way. A material with no such row gets 0 in either
                    ' field through ISNULL.
                    Variaveis.CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (" &
                                              "CD_USUARIO, " &
                                              "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL, " &
                                              "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                                              "SELECT " &
                                              "                     " & Variaveis.Codigo_Usuario & ", " &
                                              "CD_EMPRESA, " &
                                              "CD_MATERIAL, " &
                                              "CD_FILIAL, " &
                                              "CD_MARCA, " &
                                              "DS_MARCA, " &
                                              "DS_MATERIAL, " &
                                              "DS_UNIDADE, " &
                                              "DS_EMPRESA, " &
                                              "CD_GRUPO, " &
                                              "DS_GRUPO, " &
                                              "CD_SUBGRUPO, " &
                                              "DS_SUBGRUPO, " &
                                              "NR_CNPJ_EMPRESA, " &
                                              "NR_IE_EMPRESA, " &
                                              "DS_FILIAL, " &
                                              "NR_CNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "NR_ESTOQUE_DISPONIVEL, " &
                                              " " &
                                              "VL_CUSTO_MEDIO, " &
                                              "ISNULL((SELECT TOP 1 NR_SALDO " &
                                              "           FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                                              " WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                              "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                              "ORDER BY CD_CONTADOR DESC),0), " &
                                              "ISNULL((SELECT TOP 1 " & campoValorUnitario & " FROM DBO.SEL_MATERIAIS_KARDEX_CUSTO  " &
                                              "   WHERE " & sqlFilialCustoMedio & " " &
                                              "(CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) " &
                                              "AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) " &
                                              "AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                              "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                              "ORDER BY CD_CONTADOR DESC),0) AS VL_CUSTO_MEDIO_POSICAO " &
                                              "FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL " &
                                              "WHERE " &
                                              "(CD_FILIAL = " & ParametroPesquisa.CodigoFilial & " AND CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa & " AND CD_MATERIAL > 0 AND CD_SUBGRUPO NOT IN (" & SubGrupos & "))")
                Else
                    ' The head-office variant also copies CD_ENTIDADE_PROPRIEDADE and reads cost
                    ' from TBL_MATERIAIS_KARDEX_CUSTO. The CASE tries the FiliMatriz branch first
                    ' and uses the exported branch's own cost only when the head-office value is
                    ' missing or zero. Example: head office 0 and own 12.50 gives 12.50; head
                    ' office 10.00 gives 10.00.
                    Variaveis.CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (" &
                                            "CD_USUARIO, " &
                                            "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_ENTIDADE_PROPRIEDADE, NR_ESTOQUE_ATUAL, " &
                                            "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                                            "SELECT " &
                                            "                     " & Variaveis.Codigo_Usuario & ", " &
                                            "CD_EMPRESA, " &
                                            "CD_MATERIAL, " &
                                            "CD_FILIAL, " &
                                            "CD_MARCA, " &
                                            "DS_MARCA, " &
                                            "DS_MATERIAL, " &
                                            "DS_UNIDADE, " &
                                            "DS_EMPRESA, " &
                                            "CD_GRUPO, " &
                                            "DS_GRUPO, " &
                                            "CD_SUBGRUPO, " &
                                            "DS_SUBGRUPO, " &
                                            "NR_CNPJ_EMPRESA, " &
                                            "NR_IE_EMPRESA, " &
                                            "DS_FILIAL, " &
                                            "NR_CNPJ_FILIAL, " &
                                            "NR_IE_FILIAL, " &
                                            "CD_ENTIDADE_PROPRIEDADE, " &
                                            "NR_ESTOQUE_DISPONIVEL, " &
                                            " " &
                                            "VL_CUSTO_MEDIO, " &
                                            " " &
                                            "ISNULL((SELECT TOP 1 NR_SALDO " &
                                            "      FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                                            " WHERE  (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                            "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                            "ORDER BY CD_CONTADOR DESC),0), " &
                                            " " &
                                            " CASE WHEN ISNULL(( SELECT TOP 1 " & campoValorUnitario & "  FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                            "    WHERE  " & sqlFilialCustoMedio & " (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & FiliMatriz & ") AND    " &
                                            "(CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                            "ORDER BY CD_CONTADOR DESC),0) = 0  " &
                                            " THEN " &
                                            " ISNULL(( SELECT TOP 1 " & campoValorUnitario & " FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO   " &
                                            "    WHERE  " & sqlFilialCustoMedio & "  (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND " &
                                            " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                            "ORDER BY CD_CONTADOR DESC),0) " &
                                            " ELSE " &
                                            " ISNULL(( SELECT TOP 1 " & campoValorUnitario & " FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                            "    WHERE  " & sqlFilialCustoMedio & " (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & FiliMatriz & ") AND " &
                                            " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                            "ORDER BY CD_CONTADOR DESC),0) " &
                                            " END " &
                                            " FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL" &
                                            " WHERE " &
                                            "(CD_FILIAL = " & ParametroPesquisa.CodigoFilial & " AND CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa & " AND CD_MATERIAL > 0 AND CD_SUBGRUPO NOT IN (" & SubGrupos & "))")
                End If
            Else
                ' Same pair of INSERTs as above without the subgroup exclusion, used when the
                ' configuration lists no subgroups.
                If Not utilizaCustoMedioMatriz Then
                    Variaveis.CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (" &
                                              "CD_USUARIO, " &
                                              "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL, " &
                                              "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                                              "SELECT " &
                                              "                     " & Variaveis.Codigo_Usuario & ", " &
                                              "CD_EMPRESA, " &
                                              "CD_MATERIAL, " &
                                              "CD_FILIAL, " &
                                              "CD_MARCA, " &
                                              "DS_MARCA, " &
                                              "DS_MATERIAL, " &
                                              "DS_UNIDADE, " &
                                              "DS_EMPRESA, " &
                                              "CD_GRUPO, " &
                                              "DS_GRUPO, " &
                                              "CD_SUBGRUPO, " &
                                              "DS_SUBGRUPO, " &
                                              "NR_CNPJ_EMPRESA, " &
                                              "NR_IE_EMPRESA, " &
                                              "DS_FILIAL, " &
                                              "NR_CNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "NR_ESTOQUE_DISPONIVEL, " &
                                              " " &
                                              "VL_CUSTO_MEDIO, " &
                                              "ISNULL((SELECT TOP 1 NR_SALDO " &
                                              "           FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                                              " WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                              "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                              "ORDER BY CD_CONTADOR DESC),0), " &
                                              "ISNULL((SELECT TOP 1 " & campoValorUnitario & " FROM DBO.SEL_MATERIAIS_KARDEX_CUSTO  " &
                                              "   WHERE " & sqlFilialCustoMedio & "  (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) " &
                                              "AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) " &
                                              "AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                              "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                              "ORDER BY CD_CONTADOR DESC),0) AS VL_CUSTO_MEDIO_POSICAO " &
                                              "FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL " &
                                              "WHERE " &
                                              "(CD_FILIAL = " & ParametroPesquisa.CodigoFilial & " AND CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa & " AND CD_MATERIAL > 0)")
                Else
                    ' Head-office cost variant without the subgroup filter; the CASE fallback
                    ' works as described for the filtered variant.
                    Variaveis.CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (" &
                                             "CD_USUARIO, " &
                                             "        CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, CD_ENTIDADE_PROPRIEDADE, NR_ESTOQUE_ATUAL, " &
                                             "      VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                                             "SELECT " &
                                             "                     " & Variaveis.Codigo_Usuario & ", " &
                                             "CD_EMPRESA, " &
                                             "CD_MATERIAL, " &
                                             "CD_FILIAL, " &
                                             "CD_MARCA, " &
                                             "DS_MARCA, " &
                                             "DS_MATERIAL, " &
                                             "DS_UNIDADE, " &
                                             "DS_EMPRESA, " &
                                             "CD_GRUPO, " &
                                             "DS_GRUPO, " &
                                             "CD_SUBGRUPO, " &
                                             "DS_SUBGRUPO, " &
                                             "NR_CNPJ_EMPRESA, " &
                                             "NR_IE_EMPRESA, " &
                                             "DS_FILIAL, " &
                                             "NR_CNPJ_FILIAL, " &
                                             "NR_IE_FILIAL, " &
                                             "CD_ENTIDADE_PROPRIEDADE, " &
                                             "NR_ESTOQUE_DISPONIVEL, " &
                                             " " &
                                             "VL_CUSTO_MEDIO, " &
                                             " " &
                                             "ISNULL((SELECT TOP 1 NR_SALDO " &
                                             "      FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " &
                                             " WHERE  (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                             "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                             "ORDER BY CD_CONTADOR DESC),0), " &
                                             " " &
                                             " CASE WHEN ISNULL(( SELECT TOP 1 " & campoValorUnitario & "  FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                             "    WHERE  " & sqlFilialCustoMedio & " (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & FiliMatriz & ") AND    " &
                                             "(CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                             "ORDER BY CD_CONTADOR DESC),0) = 0  " &
                                             " THEN " &
                                             " ISNULL(( SELECT TOP 1 " & campoValorUnitario & " FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO   " &
                                             "    WHERE  " & sqlFilialCustoMedio & "  (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND " &
                                             " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                             "ORDER BY CD_CONTADOR DESC),0) " &
                                             " ELSE " &
                                             " ISNULL(( SELECT TOP 1 " & campoValorUnitario & " FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " &
                                             "    WHERE  " & sqlFilialCustoMedio & " (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & FiliMatriz & ") AND " &
                                             " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " &
                                             "ORDER BY CD_CONTADOR DESC),0) " &
                                             " END " &
                                             " FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL" &
                                             " WHERE " &
                                             "(CD_FILIAL = " & ParametroPesquisa.CodigoFilial & " AND CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa & " AND CD_MATERIAL > 0)")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Montar Bloco H - Inventário
    ''' </summary>
    Public Function GerarBlocoH() As String
        ' Everything runs inside Try so that the item recordset is closed in Finally on both
        ' success and failure. GerarBlocoH writes H001, then builds the H010 and H020 lines into
        ' two buffers, puts each buffer behind its own H005, corrects H001 when no item was
        ' written, and ends with H990.
        Try
            ' TMP_INVENTARIO has to be refreshed before the H001 flag is decided, because the
            ' count below reads that table for the current user.
            Me.PopularTmpInventario()
            ' Uses the global Variaveis.Codigo_Filial rather than ParametroPesquisa.CodigoFilial.
            ' The rate is the fallback or fixed ICMS percentage for H020 values.
            Dim aliquotaIcmsNFFilial As Double = Funcoes.BuscarAliquotaEstadoFilial(Variaveis.Codigo_Filial)
            ' Consulted only in the 05 / 01-with-RS test inside the item loop.
            Dim UF As String = RetornaUFPorCodigoEmpresa(Me.ParametroPesquisa.CodigoEmpresa)

            ' Reads DataInventario.Value, so this path requires an inventory date whenever the
            ' third-party flag is set; a Nullable without a value throws here.
            If Me.ParametroPesquisa.GerarInventarioEstoqueTerceiros = True Then
                Dim IET As InventarioEstoqueTerceiro
                IET = New InventarioEstoqueTerceiro()
                IET.ObterApuracaoEstoqueTerceiros(Variaveis.Codigo_Usuario, Me.ParametroPesquisa.DataInventario.Value)
            End If

            TextSped.Append("|")
            TextSped.Append("H001")
            TextSped.Append("|")

            ' H001 field is 0 when there is an inventory date and the user has TMP_INVENTARIO
            ' rows, and 1 otherwise. For example, a missing date writes |H001|1|. A 0 written here
            ' can still be turned into 1 after the loop.
            If ParametroPesquisa.DataInventario IsNot Nothing Then
                If Funcoes.Busca_Count("TMP_INVENTARIO", "CD_USUARIO = " & Variaveis.Codigo_Usuario) > 0 Then
                    TextSped.Append("0")
                Else
                    TextSped.Append("1")
                End If
            Else
                TextSped.Append("1")
            End If

            TextSped.Append("|")
            TextSped.AppendLine()
            ' Exactly one H001 line is written per generation.
            TotalLinhasRegistroH001 += 1

            If ParametroPesquisa.DataInventario IsNot Nothing Then
                Dim TotalInventarioH010 As Integer = 0
                Dim totalValorInventario As Double = 0.0
                Dim totalValorInventarioComTerceiros As Double = 0.0
                ' The numeric motive is padded to two digits for string comparison: 3 becomes 03.
                ' A value of two or more digits, such as 12, stays unchanged.
                Dim MotivoInventarioForm As Integer = ParametroPesquisa.MotivoApresentacaoInventario
                Dim MotivoInventario As String = MotivoInventarioForm.ToString().PadLeft(2, "0")
                ' Two output buffers: the first receives plain H010 lines, and the second receives
                ' H010 lines each followed by an H020. Each buffer keeps its own value total for
                ' its H005.
                Dim textoH010MotivoOutroContem As New StringBuilder
                Dim textoH010MotivoOutroContemComTerceiros As New StringBuilder
                Dim listaNatureza As New List(Of NaturezaMaterial)
                Dim listaLogCstNatureza As New List(Of LogCstNatureza)
                Dim nXmateriais As New Dictionary(Of Integer, Integer)
                Dim sqlLogCstNat As String

                ' Holds, per material, the latest logged tax-situation value in the period. A
                ' material without a log row is absent, which makes Find return Nothing below.
                listaLogCstNatureza = RetornarListaCstNatureza()
                ' Maps material code to nature code. Dictionary.Add throws on a repeated key, so
                ' the nature query must yield a single row per material.
                RetornarListaNaturezaMaterial().ForEach(Sub(x) nXmateriais.Add(x.CodigoMaterial, x.CodigoNaturezaMaterial))

                ' The shared recordset may still be open from an earlier use; ADO refuses to
                ' reopen an open recordset, so it is closed before the connection is reassigned.
                If TbExportarH010.State = 1 Then
                    TbExportarH010.Close()
                End If
                TbExportarH010.ActiveConnection = Variaveis.CnBanco

                Dim sqlTbExportarH010 As String = RetornaSqlRegistros()
                Funcoes.Abrir_RecordSet(TbExportarH010, sqlTbExportarH010)

                ' When the query returns no rows, both buffers stay empty, no H005 is written, and
                ' the H001 correction below applies.
                If TbExportarH010.RecordCount > 0 Then
                    ProgressBar.Visible = True

                    While Not TbExportarH010.EOF
                        TotalInventarioH010 += 1
                        ' Item value is unit cost times quantity at the inventory date. Example:
                        ' 12.5 × 4 = 50, later written as 50,00.
                        Dim valorProduto As Double = TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value * TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value
                        Dim ValorUnitarioProduto As Double = TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value
                        Dim codigoIdentificacao As String = ""
                        Dim IdPropriedade As String = "0"
                        Dim logCstNat As New LogCstNatureza
                        Dim natMat As Integer = 0
                        Dim CstNat As String = Nothing

                        ' IdPropriedade stays 0 unless the view gives a numeric value. A nonzero
                        ' value later makes the participant code appear in H010.
                        If IsNumeric(TbExportarH010.Fields("NR_INDICADOR_PROPRIEDADE").Value) Then
                            IdPropriedade = TbExportarH010.Fields("NR_INDICADOR_PROPRIEDADE").Value
                        End If

                        Select Case CodigoProdutoNFe
                            Case 1
                                codigoIdentificacao = TbExportarH010.Fields("CD_IDENTIFICACAO").Value
                            Case Else
                                codigoIdentificacao = TbExportarH010.Fields("CD_MATERIAL").Value
                        End Select

                        ' CstNat stays Nothing when the material has no nature entry. With a
                        ' positive nature it is read from TBL_CME.DS_SITTRIBUTARIA; otherwise it
                        ' is set to 0.
                        If nXmateriais.ContainsKey(CInt(TbExportarH010.Fields("CD_MATERIAL").Value)) Then
                            natMat = nXmateriais(CInt(TbExportarH010.Fields("CD_MATERIAL").Value))
                            CstNat = If(natMat > 0, retornarValorConsulta(Of String)(String.Format("SELECT TBL_CME.DS_SITTRIBUTARIA FROM TBL_CME WHERE CD_CME = {0}", natMat), Nothing, False), 0)

                        End If


                        ' Nothing when the period has no log row for this material.
                        logCstNat = listaLogCstNatureza.Find(Function(x) x.CodigoMaterial = TbExportarH010.Fields("CD_MATERIAL").Value)

                        ' For motives 02 and 04, only items with a logged tax situation are
                        ' decided here. When logCstNat is Nothing, VB string comparison treats
                        ' Nothing as equal to "". The test is then false and the item continues to
                        ' the 05/RS test and, for these motives, its Else branch.
                        If ((MotivoInventario = "02") Or (MotivoInventario = "04")) Then

                            If logCstNat?.CstNatureza <> "" Then
                                Dim TbLogCstNat As ADODB.Recordset
                                TbLogCstNat = New ADODB.RecordsetClass

                                If TbLogCstNat.State = 1 Then
                                    TbLogCstNat.Close()
                                End If
                                TbLogCstNat.ActiveConnection = Variaveis.CnBanco

                                sqlLogCstNat = String.Empty

                                ' Confirms the log per item with a second query. This one filters
                                ' by the global Variaveis.Codigo_Empresa, while the list query
                                ' uses ParametroPesquisa.CodigoEmpresa. The BETWEEN bounds render
                                ' as a start day at 00:00:00 and an end day at 23:59:59, so both
                                ' whole days are included.
                                sqlLogCstNat = String.Format("SELECT TOP(1) CODIGO_MATERIAL, DADO_NOVO AS DS_SITTRIBUTARIA " &
                                    "FROM TBL_LOG_CST_NATUREZA " &
                                    "WHERE TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA = {0} " &
                                        "And TBL_LOG_CST_NATUREZA.DATA_ALTERACAO BETWEEN '{1:yyyyMMdd 00:00:00}' And '{2:yyyyMMdd 23:59:59}' " &
                                        "And TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL = {3} " &
                                    "ORDER BY DATA_ALTERACAO DESC", Variaveis.Codigo_Empresa, ParametroPesquisa.DataInicio, ParametroPesquisa.DataFinal, TbExportarH010.Fields("CD_MATERIAL").Value)

                                Funcoes.Abrir_RecordSet(TbLogCstNat, sqlLogCstNat)
                                ' Only whether a row exists matters; the logged value itself is
                                ' taken from logCstNat.
                                Dim temLogCstNat As Boolean = TbLogCstNat.RecordCount > 0
                                If TbLogCstNat.State = 1 Then
                                    TbLogCstNat.Close()
                                End If

                                ' A confirmed log sends the item to the second buffer as H010 plus
                                ' H020. The H010 fields are: code, unit, quantity, unit cost,
                                ' total, ownership indicator, participant, an empty field,
                                ' account, and an empty field.
                                If temLogCstNat Then
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("H010")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(codigoIdentificacao)
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' Runs of spaces collapse to one, the result is trimmed, and
                                    ' at most six characters are kept. Example: UNIDADE  X becomes
                                    ' UNIDADE X, then UNIDAD.
                                    textoH010MotivoOutroContemComTerceiros.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' Removing dots assumes a culture that groups with '.' and
                                    ' uses ',' for decimals, as pt-BR does. For example, 1234.5
                                    ' formats as 1.234,500 and is written as 1234,500. Unit cost
                                    ' keeps six decimals and the total keeps two.
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(IdPropriedade)
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    If CDbl(IdPropriedade) <> 0 Then
                                        If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                            textoH010MotivoOutroContemComTerceiros.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                        End If
                                    End If
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' The SQL already replaces a null account with 0, so the value
                                    ' normally reaches this line as a number.
                                    textoH010MotivoOutroContemComTerceiros.Append(If(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value Is Nothing, "0", TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.AppendLine()

                                    ' The H020 base value is recalculated from the latest entry
                                    ' invoice line with a nonzero ICMS-ST base, on or before the
                                    ' inventory date, for the global company and branch. When no
                                    ' such line exists, the item's average cost stays as the base.
                                    Dim TbICMSST As ADODB.Recordset = New ADODB.RecordsetClass

                                    If TbICMSST.State = 1 Then
                                        TbICMSST.Close()
                                    End If
                                    TbICMSST.ActiveConnection = Variaveis.CnBanco

                                    sqlLogCstNat = String.Empty

                                    sqlLogCstNat = String.Format("SELECT TOP(1) NR_QUANTIDADE, NR_QUANTIDADE_CONVERTIDA, VL_BASE_ICMS_SUBST " &
                                                                 "FROM SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                                                 "WHERE CD_MATERIAL = {0} " &
                                                                 " AND CD_EMPRESA = {1} AND CD_FILIAL = {2} AND VL_BASE_ICMS_SUBST <> 0 " &
                                                                 " AND DT_EMISSAO <= '{3:yyyyMMdd}' " &
                                                                 "ORDER BY DT_EMISSAO DESC", TbExportarH010.Fields("CD_MATERIAL").Value, Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, ParametroPesquisa.DataInventario)

                                    Funcoes.Abrir_RecordSet(TbICMSST, sqlLogCstNat)

                                    If TbICMSST.RecordCount > 0 Then
                                        ' The base is divided by the converted quantity when
                                        ' positive, otherwise by the invoice quantity. Example:
                                        ' base 300.00 over 12 units gives 25.00. When both
                                        ' quantities are zero, the average cost is kept.
                                        If TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value > 0 Then
                                            ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value)
                                        ElseIf TbICMSST.Fields("NR_QUANTIDADE").Value > 0 Then
                                            ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE").Value)
                                        End If

                                    End If

                                    If TbICMSST.State = 1 Then
                                        TbICMSST.Close()
                                    End If

                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("H020")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' The logged tax situation takes precedence; the nature-based
                                    ' CstNat is used only when no log row exists.
                                    textoH010MotivoOutroContemComTerceiros.Append(If(logCstNat Is Nothing, CstNat, logCstNat?.CstNatureza))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto, "#,##0.00").Replace(".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' Takes the ICMS rate of the most recently updated entry line
                                    ' for the material, with no company or branch filter. Example:
                                    ' 25.00 at 18 gives 25.00 × 0.18 = 4.50. A zero or missing
                                    ' rate falls back to the branch rate.
                                    Dim aliquotaIcmsProduto As Double = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Double)(String.Format("SELECT TOP(1) AL_ICMS FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_MATERIAL = {0} ORDER BY DT_ATUALIZACAO DESC", TbExportarH010.Fields("CD_MATERIAL").Value))

                                    If aliquotaIcmsProduto > 0 Then
                                        textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto * (aliquotaIcmsProduto / 100), "#,##0.00").Replace(".", ""))
                                    Else
                                        textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto * (aliquotaIcmsNFFilial / 100), "#,##0.00").Replace(".", ""))
                                    End If

                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.AppendLine()

                                    ' H020 and H010 are both counted. The item's value goes to the
                                    ' second buffer's total, and Continue While skips the shared
                                    ' MoveNext at the loop end after advancing here.
                                    TotalLinhasRegistroH020 += 1
                                    TotalLinhasRegistroH010 += 1
                                    totalValorInventarioComTerceiros += valorProduto
                                    TbExportarH010.MoveNext()
                                    Continue While
                                End If

                                ' When the per-item query finds no log row despite the list entry,
                                ' the item is written as a plain H010 in the first buffer.
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("H010")
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(codigoIdentificacao)
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(IdPropriedade)
                                textoH010MotivoOutroContem.Append("|")
                                If CDbl(IdPropriedade) <> 0 Then
                                    If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                        textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                    End If
                                End If
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("|")
                                ' Writes nothing in the account field for a database null, whereas
                                ' the second buffer writes the value or 0.
                                If Not IsDBNull(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value) Then
                                    textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value)
                                End If
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.AppendLine()

                                TotalLinhasRegistroH010 += 1
                                totalValorInventario += valorProduto
                                TbExportarH010.MoveNext()
                                Continue While
                            End If
                        End If

                        ' Motive 03 follows the same routing as 02 and 04, with two differences:
                        ' the log is confirmed through retornarValorConsulta instead of a
                        ' recordset, and the H020 ICMS value always uses the branch rate.
                        If ((MotivoInventario = "03")) Then

                            If logCstNat?.CstNatureza <> "" Then

                                sqlLogCstNat = String.Empty
                                ' The period covers whole days, with the same bounds as the
                                ' 02/04 query.
                                sqlLogCstNat = String.Format("SELECT TOP(1) CODIGO_MATERIAL, DADO_NOVO AS DS_SITTRIBUTARIA " &
                                                              "FROM TBL_LOG_CST_NATUREZA " &
                                                              "WHERE TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA = {0} And TBL_LOG_CST_NATUREZA.DATA_ALTERACAO BETWEEN '{1:yyyyMMdd 00:00:00}' And '{2:yyyyMMdd 23:59:59}' " &
                                                              "And TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL = {3} " &
                                                              "ORDER BY DATA_ALTERACAO DESC", Variaveis.Codigo_Empresa, ParametroPesquisa.DataInicio, ParametroPesquisa.DataFinal, TbExportarH010.Fields("CD_MATERIAL").Value)
                                ' The query selects CODIGO_MATERIAL as its first column; the
                                ' returned value is converted with CInt and must be positive for
                                ' the item to go to the second buffer.
                                If CInt(retornarValorConsulta(Of String)(sqlLogCstNat, 0, False)) > 0 Then

                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("H010")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(codigoIdentificacao)
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(IdPropriedade)
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    If CDbl(IdPropriedade) <> 0 Then
                                        If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                            textoH010MotivoOutroContemComTerceiros.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                        End If
                                    End If
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(If(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value Is Nothing, "0", TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.AppendLine()

                                    Dim TbICMSST As ADODB.Recordset = New ADODB.RecordsetClass

                                    If TbICMSST.State = 1 Then
                                        TbICMSST.Close()
                                    End If
                                    TbICMSST.ActiveConnection = Variaveis.CnBanco

                                    sqlLogCstNat = String.Empty

                                    sqlLogCstNat = String.Format("SELECT TOP(1) NR_QUANTIDADE, NR_QUANTIDADE_CONVERTIDA, VL_BASE_ICMS_SUBST " &
                                                                 "FROM SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                                                 "WHERE CD_MATERIAL = {0} " &
                                                                 " AND CD_EMPRESA = {1} AND CD_FILIAL = {2} AND VL_BASE_ICMS_SUBST <> 0 " &
                                                                 " AND DT_EMISSAO <='{3:yyyyMMdd}' " &
                                                                 "ORDER BY DT_EMISSAO DESC", TbExportarH010.Fields("CD_MATERIAL").Value, Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, ParametroPesquisa.DataInventario)

                                    Funcoes.Abrir_RecordSet(TbICMSST, sqlLogCstNat)

                                    If TbICMSST.RecordCount > 0 Then
                                        If TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value > 0 Then
                                            ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value)
                                        ElseIf TbICMSST.Fields("NR_QUANTIDADE").Value > 0 Then
                                            ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE").Value)
                                        End If

                                    End If

                                    If TbICMSST.State = 1 Then
                                        TbICMSST.Close()
                                    End If

                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append("H020")
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(If(logCstNat Is Nothing, CstNat, logCstNat?.CstNatureza))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto, "#,##0.00").Replace(".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")
                                    ' The rate from the latest entry invoice line is not consulted
                                    ' here, unlike motives 02 and 04.
                                    textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto * (aliquotaIcmsNFFilial / 100), "#,##0.00").Replace(".", ""))
                                    textoH010MotivoOutroContemComTerceiros.Append("|")

                                    textoH010MotivoOutroContemComTerceiros.AppendLine()

                                    TotalLinhasRegistroH020 += 1
                                    TotalLinhasRegistroH010 += 1
                                    totalValorInventarioComTerceiros += valorProduto
                                    TbExportarH010.MoveNext()
                                    Continue While
                                End If

                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("H010")
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(codigoIdentificacao)
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append(IdPropriedade)
                                textoH010MotivoOutroContem.Append("|")
                                If CDbl(IdPropriedade) <> 0 Then
                                    If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                        textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                    End If
                                End If
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("|")
                                If Not IsDBNull(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value) Then
                                    textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value)
                                End If
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.Append("|")
                                textoH010MotivoOutroContem.AppendLine()

                                TotalLinhasRegistroH010 += 1
                                totalValorInventario += valorProduto
                                TbExportarH010.MoveNext()
                                Continue While
                            End If
                        End If

                        ' Motive 05, or motive 01 when the company's UF is RS, sends every item
                        ' reaching this test to the second buffer with an H020, whether or not a
                        ' log exists. Items of motives 02, 03 and 04 reach this point only without
                        ' a logged value, and they go to Else.
                        If MotivoInventario = "05" OrElse (MotivoInventario = "01" AndAlso UF = "RS") Then
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append("H010")
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(codigoIdentificacao)
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(IdPropriedade)
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            If CDbl(IdPropriedade) <> 0 Then
                                If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                    textoH010MotivoOutroContemComTerceiros.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                End If
                            End If
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(If(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value Is Nothing, "0", TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.AppendLine()

                            Dim TbICMSST As ADODB.Recordset = New ADODB.RecordsetClass

                            If TbICMSST.State = 1 Then
                                TbICMSST.Close()
                            End If
                            TbICMSST.ActiveConnection = Variaveis.CnBanco

                            sqlLogCstNat = String.Empty

                            sqlLogCstNat = String.Format("SELECT TOP(1) NR_QUANTIDADE, NR_QUANTIDADE_CONVERTIDA, VL_BASE_ICMS_SUBST " &
                                                         "FROM SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                                         "WHERE CD_MATERIAL = {0} " &
                                                         " AND CD_EMPRESA = {1} AND CD_FILIAL = {2} AND VL_BASE_ICMS_SUBST <> 0 " &
                                                         " AND DT_EMISSAO <='{3}' " &
                                                         "ORDER BY DT_EMISSAO DESC", TbExportarH010.Fields("CD_MATERIAL").Value, Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, Format(ParametroPesquisa.DataInventario.Value, "yyyy-MM-dd HH:mm:ss"))

                            Funcoes.Abrir_RecordSet(TbICMSST, sqlLogCstNat)
                            If TbICMSST.RecordCount > 0 Then
                                If TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value > 0 Then
                                    ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE_CONVERTIDA").Value)
                                ElseIf TbICMSST.Fields("NR_QUANTIDADE").Value > 0 Then
                                    ValorUnitarioProduto = Decimal.Divide(TbICMSST.Fields("VL_BASE_ICMS_SUBST").Value, TbICMSST.Fields("NR_QUANTIDADE").Value)
                                End If

                            End If

                            If TbICMSST.State = 1 Then
                                TbICMSST.Close()
                            End If

                            ' The same precedence as before: logged value first, nature-based
                            ' CstNat otherwise.
                            Dim CstNaturezaCodigoInterno As String = If(logCstNat Is Nothing, CstNat, logCstNat?.CstNatureza)

                            ' Reads the reduction percentage from the material record for each
                            ' item; only situations 20 and 51 use it or change the value.
                            Dim percentualReducao As Double = CType(_materiaisRepositorio.BuscarMaterial(TbExportarH010.Fields("CD_MATERIAL").Value).PercentualReducaoIcms, Double)

                            ' The tax situation is compared as a number, so 020 and 20 match
                            ' alike. Situation 20 reduces the base: 100.00 with 40 percent gives
                            ' 60.00. Situation 51 sets it to zero, which also makes the ICMS value
                            ' 0,00.
                            If CDbl(CstNaturezaCodigoInterno) = 20 Then
                                ValorUnitarioProduto = ValorUnitarioProduto - (ValorUnitarioProduto * (percentualReducao / 100))
                            ElseIf CDbl(CstNaturezaCodigoInterno) = 51 Then
                                ValorUnitarioProduto = 0
                            End If

                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append("H020")
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(CstNaturezaCodigoInterno)
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto, "#,##0.00").Replace(".", ""))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            ' ICMS is computed on the possibly reduced base at the branch rate.
                            ' Example: 60.00 at 18 percent gives 10.80.
                            textoH010MotivoOutroContemComTerceiros.Append(Format(ValorUnitarioProduto * (aliquotaIcmsNFFilial / 100), "#,##0.00").Replace(".", ""))
                            textoH010MotivoOutroContemComTerceiros.Append("|")
                            textoH010MotivoOutroContemComTerceiros.AppendLine()

                            TotalLinhasRegistroH020 += 1
                            TotalLinhasRegistroH010 += 1
                            totalValorInventarioComTerceiros += valorProduto

                        Else

                            ' Plain H010 for every item not routed above, accumulated into the
                            ' first buffer's total.
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append("H010")
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(codigoIdentificacao)
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(String.Format("{0}", Mid(Trim(System.Text.RegularExpressions.Regex.Replace(TbExportarH010.Fields("DS_UNIDADE_ABREVIATURA").Value, " +", " ")), 1, 6)))
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("NR_ESTOQUE_POSICAO").Value), "#,###0.000"), ".", ""))
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(Replace(Format(CDbl(TbExportarH010.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#,######0.000000"), ".", ""))
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(Replace(Format(valorProduto, "#,##0.00"), ".", ""))
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append(IdPropriedade)
                            textoH010MotivoOutroContem.Append("|")
                            If CDbl(IdPropriedade) <> 0 Then
                                If Not IsDBNull(TbExportarH010.Fields("CD_PARTICIPANTE").Value) Then
                                    textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_PARTICIPANTE").Value)
                                End If
                            End If
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append("|")
                            If Not IsDBNull(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value) Then
                                textoH010MotivoOutroContem.Append(TbExportarH010.Fields("CD_CONTA_CONTABIL_SPED").Value)
                            End If
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.Append("|")
                            textoH010MotivoOutroContem.AppendLine()

                            TotalLinhasRegistroH010 += 1
                            totalValorInventario += valorProduto
                        End If

                        ' Reached only by the 05/RS branch and the Else branch; the other paths
                        ' advance and continue on their own.
                        TbExportarH010.MoveNext()
                    End While
                End If

                If textoH010MotivoOutroContem IsNot Nothing Then
                    If textoH010MotivoOutroContem.Length > 0 Then
                        ' The first buffer's H005 uses the default secondary motive 1. That
                        ' matters only when the motive is outside 01–05, and then writes 01.
                        Dim retornoTextoMotivoOutro As StringBuilder = GerarBlocoH005(totalValorInventario, MotivoInventario)

                        TotalLinhasRegistroH005 += 1
                        TextSped.Append(retornoTextoMotivoOutro.ToString())
                        TextSped.Append(textoH010MotivoOutroContem.ToString())
                    End If
                End If

                If textoH010MotivoOutroContemComTerceiros IsNot Nothing Then
                    If textoH010MotivoOutroContemComTerceiros.Length > 0 Then
                        ' The second buffer's H005 passes the raw form motive as the secondary
                        ' value. When the motive is outside 01–05, that number is written prefixed
                        ' with 0.
                        Dim retornoTextoMotivoOutroComTerceiros As StringBuilder = GerarBlocoH005(totalValorInventarioComTerceiros, MotivoInventario, Me.ParametroPesquisa.MotivoApresentacaoInventario)

                        TotalLinhasRegistroH005 += 1
                        TextSped.Append(retornoTextoMotivoOutroComTerceiros.ToString())
                        TextSped.Append(textoH010MotivoOutroContemComTerceiros.ToString())
                    End If
                End If

                ' When no item was written, H001 must say the block has no data.
                If TotalLinhasRegistroH010 = 0 Then
                    ' At this point only the H001 line can contain this text. The replacement
                    ' flips 0 to 1 when every item was skipped or the query returned nothing, even
                    ' though TMP_INVENTARIO had rows.
                    TextSped.Replace("|H001|0|", "|H001|1|")
                End If
            End If

            ' H990 must come last, because TotalRegistros is read when it is written and every
            ' other counter is final by then.
            Me.BlocoEncerramento()

            Return Me.TextSped.ToString()
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        Finally
            FecharConexoes()
        End Try
    End Function

    ''' <summary>
    ''' Montar Bloco de Encerramento  
    ''' </summary>
    Private Sub BlocoEncerramento()
        ' The closing record is one line with the record total. Using the worked example above, it
        ' reads |H990|18|.
        TextSped.Append("|")
        TextSped.Append("H990")
        TextSped.Append("|")
        TextSped.Append(Me.TotalRegistros)
        TextSped.Append("|")
        TextSped.AppendLine()
    End Sub

    ''' <summary>
    ''' GerarBlocoH005  
    ''' </summary>
    Private Function GerarBlocoH005(ByVal totalInventarioH010 As Double, ByVal motivoInventario As String, Optional ByVal motivoSecundario As Integer = 1) As StringBuilder
        ' Writes one H005 line: the inventory date as ddMMyyyy, the buffer total with two decimals
        ' and the dot removed (1234.5 becomes 1234,50 under pt-BR), and the motive. A motive of
        ' 01–05 is written as-is. Otherwise 0 is prefixed to motivoSecundario: 6 gives 06, and 12
        ' gives 012.
        Dim textoH005 As New StringBuilder

        textoH005.Append("|")
        textoH005.Append("H005")
        textoH005.Append("|")
        textoH005.Append(Format(Me.ParametroPesquisa.DataInventario, "ddMMyyyy"))
        textoH005.Append("|")
        textoH005.Append(Replace(Format(totalInventarioH010, "#,##0.00"), ".", ""))
        textoH005.Append("|")

        If (motivoInventario = "01" OrElse
         motivoInventario = "02" OrElse
         motivoInventario = "03" OrElse
         motivoInventario = "04" OrElse
         motivoInventario = "05") Then
            textoH005.Append(motivoInventario)
        Else
            textoH005.Append(String.Format("0{0}", motivoSecundario))
        End If

        textoH005.Append("|")
        textoH005.AppendLine()

        Return textoH005
    End Function
    ''' <summary>
    ''' Buscar Lista de LogCstNatureza 
    ''' </summary>
    Private Function RetornarListaCstNatureza() As List(Of LogCstNatureza)
        ' The SQL aliases CstNatureza and CodigoMaterial match the LogCstNatureza members read in
        ' GerarBlocoH.
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of LogCstNatureza)(RetornarSqlCstNatureza())
    End Function

    Private Function RetornaUFPorCodigoEmpresa(ByVal codigoEmpresa As Integer) As String
        ' GerarBlocoH compares the result only with RS.
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)(RetornarSqlUFPorCodigoEmpresa(codigoEmpresa))
    End Function

    Private Function RetornarSqlUFPorCodigoEmpresa(ByVal codigoEmpresa As Integer) As String
        ' Walks branch to entity to city to state. It filters by company only, so a company whose
        ' branches lie in different states can produce more than one row.
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT ESTADOS.DS_UF ")
        sql.AppendLine("FROM TBL_ENDERECO_ESTADOS ESTADOS ")
        sql.AppendLine("JOIN TBL_ENDERECO_CIDADES CIDADES ON CIDADES.CD_ESTADO = ESTADOS.CD_ESTADO ")
        sql.AppendLine("JOIN TBL_ENTIDADES ENTIDADES ON ENTIDADES.CD_CIDADE = CIDADES.CD_CIDADE ")
        sql.AppendLine("JOIN TBL_EMPRESAS_FILIAIS EMPRESAS ON EMPRESAS.CD_ENTIDADE = ENTIDADES.CD_ENTIDADE ")
        sql.AppendLine(String.Format("WHERE EMPRESAS.CD_EMPRESA = {0} ", codigoEmpresa))

        Return sql.ToString()
    End Function


    ''' <summary>
    ''' For each material in the H010 view with a positive position, takes the log row with the
    ''' highest CD_ID changed between DataInicio and DataFinal. "Latest" here means highest
    ''' CD_ID, not latest DATA_ALTERACAO. A null DADO_NOVO becomes 0. It filters by the
    ''' ParametroPesquisa company and branch, as RetornaSqlRegistros does.
    ''' </summary>
    Private Function RetornarSqlCstNatureza() As String
        Dim textoSql As New StringBuilder()

        ' A null logged value is returned as 0 rather than dropped, so such a material still
        ' appears in the list.
        textoSql.AppendLine("SELECT ISNULL(TBL_LOG_CST_NATUREZA.DADO_NOVO,0) as CstNatureza, ")
        textoSql.AppendLine("        TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL as CodigoMaterial ")
        textoSql.AppendLine("FROM TBL_LOG_CST_NATUREZA ")
        ' The PRODUTO subquery limits the log to materials present in the H010 view for this user,
        ' branch and company. It tests the view's own NR_ESTOQUE_POSICAO, while
        ' RetornaSqlRegistros tests the kardex-derived quantity.
        textoSql.AppendLine("INNER JOIN (SELECT CD_FILIAL, CD_MATERIAL, CD_USUARIO, CD_EMPRESA, CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO ")
        textoSql.AppendLine("FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 ")
        textoSql.AppendLine(String.Format("WHERE (CD_USUARIO = {0}) AND ", Variaveis.Codigo_Usuario))
        textoSql.AppendLine(String.Format("(CD_FILIAL = {0}) AND ", ParametroPesquisa.CodigoFilial))
        textoSql.AppendLine(String.Format("(CD_EMPRESA = {0}) AND ", ParametroPesquisa.CodigoEmpresa))
        textoSql.AppendLine("(NR_ESTOQUE_POSICAO > 0) ")
        textoSql.AppendLine("GROUP BY CD_FILIAL, CD_EMPRESA, CD_MATERIAL, CD_IDENTIFICACAO, CD_USUARIO, ")
        textoSql.AppendLine("DS_MATERIAL, DS_UNIDADE_ABREVIATURA, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO_POSICAO, ")
        textoSql.AppendLine("NR_ESTOQUE_POSICAO, VL_VENDA, CD_CONTA_CONTABIL_SPED, NR_INDICADOR_PROPRIEDADE, CD_PARTICIPANTE, ")
        textoSql.AppendLine("CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO) PRODUTO ")
        textoSql.AppendLine("ON TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA = PRODUTO.CD_EMPRESA  AND ")
        textoSql.AppendLine("TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL= PRODUTO.CD_MATERIAL ")
        ' LOGS keeps the highest CD_ID per material and company within the period. Joining back on
        ' CD_ID, material and company leaves a single log row per material.
        textoSql.AppendLine("INNER JOIN  (SELECT MAX(CD_ID) as CD_ID, CODIGO_MATERIAL, CODIGO_EMPRESA ")
        textoSql.AppendLine("FROM TBL_LOG_CST_NATUREZA ")
        textoSql.AppendLine(String.Format("WHERE CODIGO_EMPRESA = {0} ", ParametroPesquisa.CodigoEmpresa))
        textoSql.AppendLine(String.Format(" AND DATA_ALTERACAO BETWEEN '{0:yyyyMMdd 00:00:00}' And '{1:yyyyMMdd 23:59:59}'", ParametroPesquisa.DataInicio, ParametroPesquisa.DataFinal))
        textoSql.AppendLine("GROUP BY CODIGO_MATERIAL,CODIGO_EMPRESA) LOGS ")
        textoSql.AppendLine("ON LOGS.CODIGO_EMPRESA = TBL_LOG_CST_NATUREZA.CODIGO_EMPRESA AND ")
        textoSql.AppendLine("LOGS.CD_ID = TBL_LOG_CST_NATUREZA.CD_ID AND ")
        textoSql.AppendLine("LOGS.CODIGO_MATERIAL = TBL_LOG_CST_NATUREZA.CODIGO_MATERIAL ")

        Return textoSql.ToString()
    End Function
    ''' <summary>
    ''' Buscar Lista de NaturezaMaterial 
    ''' </summary>
    Private Function RetornarListaNaturezaMaterial() As List(Of NaturezaMaterial)
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of NaturezaMaterial)(RetornarSqlNaturezaMaterial())
    End Function

    Private Function RetornarSqlNaturezaMaterial() As String
        ' The nature is the first non-null value in this fallback order: the sale CME of the
        ' newest item (highest CD_ID) of the product's tax grade; the branch-level ICMS record;
        ' the most recently registered company CME; the view's CD_CME_DUF; the subgroup's; and
        ' finally the branch's. Example: with no grade item and no branch record, but a company
        ' CME, the company CME wins.
        Dim textoSql As New StringBuilder()
        ' DISTINCT removes repeated material and nature pairs produced by the joins, but two
        ' different natures for one material would still give two rows.
        textoSql.AppendLine("SELECT DISTINCT ISNULL(TBL_GRADE_TRIBUTARIA_ITENS.CD_CME_SAIDA ,")
        textoSql.AppendLine("              ISNULL(TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_CME_DUF,")
        textoSql.AppendLine("			        ISNULL((SELECT TOP 1 CD_CME_DUF ")
        textoSql.AppendLine("						    FROM TBL_MATERIAIS_CME_EMPRESA")
        textoSql.AppendLine("						    WHERE CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        textoSql.AppendLine("						          TBL_MATERIAIS_CME_EMPRESA.CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        textoSql.AppendLine("						    	 CD_MATERIAL = PRODUTO.CD_MATERIAL							")
        textoSql.AppendLine("						    ORDER BY DT_CADASTRO DESC),")
        textoSql.AppendLine("							ISNULL(PRODUTO.CD_CME_DUF,")
        textoSql.AppendLine("							       ISNULL(TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF,TBL_EMPRESAS_FILIAIS.CD_CME_DUF))))) as CodigoNaturezaMaterial,")
        textoSql.AppendLine("	    PRODUTO.CD_MATERIAL as CodigoMaterial")
        textoSql.AppendLine("FROM (SELECT CD_FILIAL, CD_MATERIAL, CD_USUARIO, CD_EMPRESA, CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO			      ")
        textoSql.AppendLine("			FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 ")
        textoSql.AppendLine(String.Format("			WHERE (CD_USUARIO = {0}) AND ", Variaveis.Codigo_Usuario))
        textoSql.AppendLine(String.Format("			      (CD_FILIAL = {0}) AND ", ParametroPesquisa.CodigoFilial))
        textoSql.AppendLine(String.Format("					(CD_EMPRESA = {0}) AND ", ParametroPesquisa.CodigoEmpresa))
        textoSql.AppendLine("					(NR_ESTOQUE_POSICAO > 0) ")
        textoSql.AppendLine("			GROUP BY CD_FILIAL, CD_EMPRESA, CD_MATERIAL, CD_IDENTIFICACAO, CD_USUARIO, ")
        textoSql.AppendLine("			         DS_MATERIAL, DS_UNIDADE_ABREVIATURA, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO_POSICAO, ")
        textoSql.AppendLine("					 NR_ESTOQUE_POSICAO, VL_VENDA, CD_CONTA_CONTABIL_SPED, NR_INDICADOR_PROPRIEDADE, CD_PARTICIPANTE,")
        textoSql.AppendLine("					  CD_GRADE_TRIBUTARIA,CD_CME_DUF, CD_SUBGRUPO) PRODUTO ")
        textoSql.AppendLine("left JOIN TBL_EMPRESAS_FILIAIS")
        textoSql.AppendLine("		    ON PRODUTO.CD_EMPRESA = TBL_EMPRESAS_FILIAIS.CD_EMPRESA AND")
        textoSql.AppendLine("			   PRODUTO.CD_FILIAL = TBL_EMPRESAS_FILIAIS.CD_FILIAL 			   			")
        textoSql.AppendLine("left JOIN TBL_ENTIDADES ON TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE")
        textoSql.AppendLine("LEFT JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        textoSql.AppendLine("left JOIN (SELECT MAX(CD_ID) as id, CD_GRADE")
        textoSql.AppendLine("            from  TBL_GRADE_TRIBUTARIA_ITENS")
        textoSql.AppendLine("			GROUP by CD_GRADE )  grade ON GRADE.CD_GRADE = PRODUTO.CD_GRADE_TRIBUTARIA ")
        textoSql.AppendLine("left join TBL_GRADE_TRIBUTARIA_ITENS on TBL_GRADE_TRIBUTARIA_ITENS.CD_ID = grade.id")
        textoSql.AppendLine("LEFT JOIN TBL_MATERIAIS_ICMS_EMPRESA_FILIAL ON TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_EMPRESA = PRODUTO.CD_EMPRESA AND")
        textoSql.AppendLine("                                               TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_FILIAL = PRODUTO.CD_FILIAL AND")
        textoSql.AppendLine("											   TBL_MATERIAIS_ICMS_EMPRESA_FILIAL.CD_MATERIAL = PRODUTO.CD_MATERIAL")
        textoSql.AppendLine("LEFT JOIN TBL_MATERIAIS_SUBGRUPO ON TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO = PRODUTO.CD_SUBGRUPO")
        Return textoSql.ToString()
    End Function
    ''' <summary>
    ''' Closes only the item recordset. The per-item recordsets are closed inside the loop.
    ''' </summary>
    Private Sub FecharConexoes()
        If TbExportarH010.State = 1 Then
            TbExportarH010.Close()
        End If
    End Sub

    Private Function RetornaSqlRegistros() As String
        ' A yyyy-MM-dd literal is spliced into the SQL below; this reads DataInventario.Value, so
        ' it needs a date.
        Dim dataStr As String = ParametroPesquisa.DataInventario.Value.ToString("yyyy-MM-dd")

        Dim sbSql As New Text.StringBuilder()
        ' SET DATEFORMAT YMD makes SQL Server read the yyyy-MM-dd literals as year-month-day.
        ' Under a day-first session setting, datetime would otherwise read them as year-day-month.
        sbSql.AppendLine("SET DATEFORMAT YMD;")
        sbSql.AppendLine("SELECT ")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_IDENTIFICACAO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_USUARIO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.DS_MATERIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.DS_UNIDADE_ABREVIATURA,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_ESTOQUE_ATUAL,")
        ' Cost prefers the view's value and falls back to the latest kardex cost on or before the
        ' inventory date. Quantity below works the other way round: the kardex first, the view
        ' second.
        sbSql.AppendLine("    ISNULL(DBO.SEL_EXPORTA_SPED_FISCAL_H010.VL_CUSTO_MEDIO_POSICAO, (")
        sbSql.AppendLine("        SELECT TOP 1 DBO.TBL_MATERIAIS_KARDEX_CUSTO.VL_CUSTO_MEDIO")
        sbSql.AppendLine("        FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO")
        sbSql.AppendLine("        WHERE DBO.TBL_MATERIAIS_KARDEX_CUSTO.CD_EMPRESA = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_CUSTO.CD_FILIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_CUSTO.CD_MATERIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_CUSTO.DT_LANCAMENTO <= '" & dataStr & "'")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_CUSTO.CD_CONTADOR > 0")
        sbSql.AppendLine("        ORDER BY DBO.TBL_MATERIAIS_KARDEX_CUSTO.CD_CONTADOR DESC")
        sbSql.AppendLine("    )) AS VL_CUSTO_MEDIO_POSICAO,")
        sbSql.AppendLine("    ISNULL((")
        sbSql.AppendLine("        SELECT TOP 1 DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.NR_SALDO")
        sbSql.AppendLine("        FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE")
        sbSql.AppendLine("        WHERE DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_EMPRESA = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_FILIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_MATERIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL")
        ' Less than the next day includes every entry of the inventory day, at any time. Example:
        ' an entry at 18:30 on that day counts, and one at 00:00 the next day does not.
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.DT_HORA_LCTO < DATEADD(DAY, 1, '" & dataStr & "')")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_CONTADOR > 0")
        sbSql.AppendLine("        ORDER BY DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_CONTADOR DESC")
        ' Falls back to the view's quantity only when no kardex row exists. Example: kardex
        ' balance 8 with view 10 yields 8.
        sbSql.AppendLine("    ), DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_ESTOQUE_POSICAO) AS NR_ESTOQUE_POSICAO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.VL_VENDA,")
        ' A null account becomes 0 here, so the H010 null checks above normally see a value.
        sbSql.AppendLine("    ISNULL(DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_CONTA_CONTABIL_SPED, 0) AS CD_CONTA_CONTABIL_SPED,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_INDICADOR_PROPRIEDADE,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_PARTICIPANTE")
        sbSql.AppendLine("FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010")
        ' Rows are scoped to the current user, matching the per-user TMP_INVENTARIO refill and the
        ' CD_USUARIO filter in the nature and log queries.
        sbSql.AppendLine("WHERE DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_USUARIO = " & Variaveis.Codigo_Usuario)
        sbSql.AppendLine("  AND DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL = " & ParametroPesquisa.CodigoFilial)
        sbSql.AppendLine("  AND DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA = " & ParametroPesquisa.CodigoEmpresa)
        ' Repeats the quantity expression because a SELECT alias cannot be used in WHERE. Items
        ' whose resulting quantity is zero or negative are excluded.
        sbSql.AppendLine("  AND ISNULL((")
        sbSql.AppendLine("        SELECT TOP 1 DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.NR_SALDO")
        sbSql.AppendLine("        FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE")
        sbSql.AppendLine("        WHERE DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_EMPRESA = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_FILIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_MATERIAL = DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.DT_HORA_LCTO < DATEADD(DAY, 1, '" & dataStr & "')")
        sbSql.AppendLine("          AND DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_CONTADOR > 0")
        sbSql.AppendLine("        ORDER BY DBO.TBL_MATERIAIS_KARDEX_ESTOQUE.CD_CONTADOR DESC")
        sbSql.AppendLine("    ), DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_ESTOQUE_POSICAO) > 0")
        ' Grouping on every selected view column collapses identical view rows into one item. The
        ' correlated subqueries reference only grouped columns, which SQL Server requires.
        sbSql.AppendLine("GROUP BY ")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_FILIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_EMPRESA,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_MATERIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_IDENTIFICACAO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_USUARIO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.DS_MATERIAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.DS_UNIDADE_ABREVIATURA,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_ESTOQUE_ATUAL,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.VL_CUSTO_MEDIO_POSICAO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_ESTOQUE_POSICAO,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.VL_VENDA,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_CONTA_CONTABIL_SPED,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.NR_INDICADOR_PROPRIEDADE,")
        sbSql.AppendLine("    DBO.SEL_EXPORTA_SPED_FISCAL_H010.CD_PARTICIPANTE;")


        Return sbSql.ToString()
    End Function

End Class
