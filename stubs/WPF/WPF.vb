' Stand-in for WPF (PresentationFramework/PresentationCore), which Mono lacks: only the members
' prjPDV calls. There is no XAML here: LoadComponent hands back an empty ResourceDictionary that
' remembers the Uri it was loaded from, and merged dictionaries are only kept in a list.
Imports System.Collections.ObjectModel

Namespace System.Windows

    Public Class Application

        Public ReadOnly Property Resources As New ResourceDictionary

        Public Shared Function LoadComponent(resourceLocator As Uri) As Object
            Return New ResourceDictionary With {.Source = resourceLocator}
        End Function

    End Class

    Public Class ResourceDictionary

        Public Property Source As Uri

        Public ReadOnly Property MergedDictionaries As New Collection(Of ResourceDictionary)

    End Class

    Public Enum Visibility
        Visible = 0
    End Enum

End Namespace
