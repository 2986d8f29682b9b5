Imports System.ComponentModel

''' <summary>
''' A BindingList that a DataGridView can sort by clicking a column header: the rows are ordered
''' by the value of the clicked property, ascending or descending. Written from its callers
''' (frm_Pendencias_Financeiras, frm_Validacao_MD5_Divergente_PAF).
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private _sorted As Boolean
    Private _direcao As ListSortDirection
    Private _propriedade As PropertyDescriptor

    Public Sub New(lista As IEnumerable(Of T))
        MyBase.New(New List(Of T)(lista))
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _sorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _direcao
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _propriedade
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        Dim itens = DirectCast(Items, List(Of T))
        itens.Sort(Function(a, b)
                       Dim resultado = Comparer.Default.Compare(prop.GetValue(a), prop.GetValue(b))
                       Return If(direction = ListSortDirection.Ascending, resultado, -resultado)
                   End Function)
        _propriedade = prop
        _direcao = direction
        _sorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        _sorted = False
        _propriedade = Nothing
    End Sub

End Class
