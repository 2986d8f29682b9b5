' Pairs a grid's name with its Column_DataGridView list so XmlSerializer can write and read the
' whole layout under a DataGridView root element.
Imports System.Xml.Serialization

<Serializable, XmlRoot("DataGridView")>
Public Class Grid_DataGridView

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, so Columns is Nothing only if a caller assigns Nothing.
    ''' </summary>
    Private m_Columns As New List(Of Column_DataGridView)
    Public Property Columns() As List(Of Column_DataGridView)
        Get
            Return m_Columns
        End Get
        Set(ByVal value As List(Of Column_DataGridView))
            m_Columns = value
        End Set
    End Property

End Class
