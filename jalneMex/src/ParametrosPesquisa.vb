' Configures a search screen. Callers set the public strings for title, table, SQL, filter,
' ordering and grouping, then call AdicionarColunaGrid once per column to build the grid. Columns
' flagged as searchable also add an entry to the combo box of field choices. GetGrid and
' GetComboBoxPesquisa return the same shared controls on every call.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms

Public Class ParametrosPesquisa

    Public tituloFormulario As String = ""
    Private gridDadosPesquisa As New DataGridView
    Public tabelaPesquisa As String = ""
    Public sqlPesquisa As String = ""
    Public filtroSqlPesquisa As String = ""
    ''' <summary>
    ''' cmbCampos.Items, camposTabelaPesquisa and metodoPesquisaCampos are parallel lists.
    ''' AdicionarCampoPesquisa appends one entry to each, so a combo index selects the matching
    ''' field name and boolean.
    ''' </summary>
    Private cmbCampos As New ComboBox
    Private camposTabelaPesquisa As New ArrayList
    Private metodoPesquisaCampos As New ArrayList
    Public habilitaFiltroMultiplo As Boolean = False
    Public habilitaMultSelecao As Boolean = False
    Public orderBy As String = ""
    Public groupBy As String = ""

    Private Function AdicionarCampoPesquisa(ByVal campoParaUsuarioVer As String, ByVal campoTabela As String, ByVal campoVarchar As Boolean)
        cmbCampos.Items.Add(campoParaUsuarioVer)
        camposTabelaPesquisa.Add(campoTabela)
        metodoPesquisaCampos.Add(campoVarchar)
    End Function

    Public Function GetComboBoxPesquisa() As ComboBox
        cmbCampos.DropDownStyle = ComboBoxStyle.DropDownList
        Return cmbCampos
    End Function

    Public Function GetCampoTabela(ByVal indiceComboBox As Integer) As String
        ' Pass the combo's selected index. An index of -1 (nothing selected) or one past the end
        ' throws ArgumentOutOfRangeException.
        Return camposTabelaPesquisa.Item(indiceComboBox)
    End Function

    Public Function GetMetodoPesquisaCampo(ByVal indiceComboBox As Integer) As Boolean
        Return metodoPesquisaCampos.Item(indiceComboBox)
    End Function

    Public Function AdicionarColunaGrid(ByVal campoParaUsuarioVer As String,
                                   ByVal campoTabela As String,
                                   ByVal tamanhoResponsivo As Boolean,
                                   ByVal tamanho As Integer,
                                   Optional ByVal campoParaPesquisa As Boolean = False,
                                   Optional ByVal campoVarchar As Boolean = False,
                                   Optional ByVal alinhamento As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet)
        Dim colunaGrid As New DataGridViewTextBoxColumn
        Dim arrayDeCamposTabela As String() = Split(Trim(campoTabela), ".")

        colunaGrid.Name = campoTabela
        ' "cliente.nome" binds to data column "nome", while "nome" binds as given. Name keeps the
        ' full qualified text, so columns are looked up by it.
        colunaGrid.DataPropertyName = If(arrayDeCamposTabela.Count = 1, campoTabela, arrayDeCamposTabela(1))
        colunaGrid.HeaderText = campoParaUsuarioVer
        colunaGrid.DefaultCellStyle.Alignment = alinhamento
        colunaGrid.HeaderCell.Style.Alignment = alinhamento

        If tamanhoResponsivo Then
            colunaGrid.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            colunaGrid.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        End If

        colunaGrid.Width = tamanho
        gridDadosPesquisa.Columns.Add(colunaGrid)

        If campoParaPesquisa Then
            ' The combo shows the header uppercased, but the stored field keeps the table name's
            ' original case.
            AdicionarCampoPesquisa(campoParaUsuarioVer.ToUpper, campoTabela, campoVarchar)
        End If

    End Function

    Public Function GetGrid() As DataGridView
        Return gridDadosPesquisa
    End Function

End Class
