Namespace nMivorio.TabOrder

    ''' <summary>
    ''' Sets the tab order of a form's controls from where they stand on screen, container by
    ''' container, so the designer's order need not be kept by hand.
    ''' </summary>
    Public Class TabOrderManager

        ''' <summary>How the controls are ordered.</summary>
        Public Enum TabScheme
            ''' <summary>Keep the order already set in InitializeComponent.</summary>
            DefinedTabOrder = 0
            ''' <summary>Rows from left to right, top row first.</summary>
            AcrossFirst = 1
            LeftRightTopBottom = 1
            TopLeftToBottomRight = 1
            ''' <summary>Columns from top to bottom, left column first.</summary>
            ColumnsFirst = 3
            TopDown = 3
            Columns_LeftToRight = 3
        End Enum

        Private ReadOnly _container As Control

        Public Sub New(ByVal container As Control)
            _container = container
        End Sub

        Public Sub SetTabOrder(ByVal scheme As TabScheme)
            If scheme = TabScheme.DefinedTabOrder OrElse _container Is Nothing Then Return
            Ordenar(_container, scheme)
        End Sub

        Private Shared Sub Ordenar(ByVal pai As Control, ByVal scheme As TabScheme)
            Dim filhos As New List(Of Control)
            For Each filho As Control In pai.Controls
                filhos.Add(filho)
            Next
            If scheme = TabScheme.AcrossFirst Then
                filhos.Sort(Function(a, b) If(a.Top <> b.Top, a.Top.CompareTo(b.Top), a.Left.CompareTo(b.Left)))
            Else
                filhos.Sort(Function(a, b) If(a.Left <> b.Left, a.Left.CompareTo(b.Left), a.Top.CompareTo(b.Top)))
            End If
            For i As Integer = 0 To filhos.Count - 1
                filhos(i).TabIndex = i
                If filhos(i).Controls.Count > 0 Then Ordenar(filhos(i), scheme)
            Next
        End Sub

    End Class

End Namespace
