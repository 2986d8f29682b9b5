' Describes one grid column as public read/write properties: its grid's name, column name, header
' text, bound data property, display position, width and visibility. XmlSerializer and binary
' serialization can store and restore these properties. When serialized on its own, the root
' element is named Column.
Imports System.Xml.Serialization

<Serializable, XmlRoot("Column")>
Public Class Column_DataGridView

    Private m_Name_Grid As String
    Public Property Name_Grid() As String
        Get
            Return m_Name_Grid
        End Get
        Set(ByVal value As String)
            m_Name_Grid = value
        End Set
    End Property

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Private m_HeaderText As String
    Public Property HeaderText() As String
        Get
            Return m_HeaderText
        End Get
        Set(ByVal value As String)
            m_HeaderText = value
        End Set
    End Property

    Private m_DataPropertyName As String
    Public Property DataPropertyName() As String
        Get
            Return m_DataPropertyName
        End Get
        Set(ByVal value As String)
            m_DataPropertyName = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0 when it is not set or is absent from the XML, and so does Width.
    ''' </summary>
    Private m_DisplayIndex As Integer
    Public Property DisplayIndex() As Integer
        Get
            Return m_DisplayIndex
        End Get
        Set(ByVal value As Integer)
            m_DisplayIndex = value
        End Set
    End Property

    Private m_Width As Integer
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = value
        End Set
    End Property

    ''' <summary>
    ''' No constructor sets a default, so a column created in code, or read back from XML with no
    ''' Visible element, stays False until it is set.
    ''' </summary>
    Private m_Visible As Boolean
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
        End Set
    End Property

End Class
