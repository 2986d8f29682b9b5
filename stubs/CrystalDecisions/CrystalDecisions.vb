' Stand-in for SAP Crystal Reports for .NET (CrystalDecisions.*), a report renderer that cannot be
' had here. A report "loads" (its .rpt file is not read), takes its logon, selection formula and
' formula fields, exports a blank one-page PDF and prints nothing: nothing is drawn.
Imports System.IO

Namespace CrystalDecisions.Shared
    Public Enum ExportFormatType
        NoFormat = 0
        CrystalReport = 1
        RichText = 2
        WordForWindows = 3
        Excel = 4
        PortableDocFormat = 5
    End Enum

    Public Class ConnectionInfo
        Public Property IntegratedSecurity As Boolean
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Structure PageMargins
        Public leftMargin As Integer, topMargin As Integer, rightMargin As Integer, bottomMargin As Integer
    End Structure
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Implements IDisposable

        Private _fileName As String = ""
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property LogOnInfo As New CrystalDecisions.Shared.ConnectionInfo

        ''' <summary>The .rpt file; setting it loads the report.</summary>
        Public Property FileName As String
            Get
                Return _fileName
            End Get
            Set(value As String)
                Load(value)
            End Set
        End Property

        Public Sub Load(filename As String)
            _fileName = filename
        End Sub

        Public Sub SetDatabaseLogon(user As String, password As String, Optional server As String = Nothing, Optional database As String = Nothing)
            LogOnInfo.UserID = user
            LogOnInfo.Password = password
            If server IsNot Nothing Then LogOnInfo.ServerName = server
            If database IsNot Nothing Then LogOnInfo.DatabaseName = database
        End Sub

        ''' <summary>Writes a blank one-page PDF where the rendered report would go.</summary>
        Public Sub ExportToDisk(formatType As CrystalDecisions.Shared.ExportFormatType, fileName As String)
            Dim objs = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>", "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] >>"}
            Dim sb As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objs.Length - 1
                offsets.Add(sb.Length)
                sb.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref = sb.Length
            sb.Append("xref" & vbLf & "0 4" & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets : sb.Append(o.ToString("D10")).Append(" 00000 n " & vbLf) : Next
            sb.Append("trailer << /Size 4 /Root 1 0 R >>" & vbLf & "startxref" & vbLf).Append(xref).Append(vbLf & "%%EOF" & vbLf)
            File.WriteAllText(fileName, sb.ToString(), System.Text.Encoding.ASCII)
        End Sub

        ''' <summary>No printer is driven here.</summary>
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
        End Sub

        Public Sub Close()
            _fileName = ""
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>The report's tables come from its .rpt file, which is not read here: none.</summary>
    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Table
        Public Property LogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(info As CrystalDecisions.Shared.TableLogOnInfo)
            LogOnInfo = info
        End Sub
    End Class

    Public Class DataDefinition
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    ''' <summary>The report's formula fields by name; a name the report sets is kept with its text.</summary>
    Public Class FormulaFieldDefinitions
        Private ReadOnly _items As New Dictionary(Of String, FormulaFieldDefinition)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(name As String) As FormulaFieldDefinition
            Get
                If Not _items.ContainsKey(name) Then _items(name) = New FormulaFieldDefinition With {.Name = name}
                Return _items(name)
            End Get
        End Property
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String
        Public Property Text As String = ""
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property PageMargins As CrystalDecisions.Shared.PageMargins

        Public Sub ApplyPageMargins(margins As CrystalDecisions.Shared.PageMargins)
            PageMargins = margins
        End Sub
    End Class
End Namespace

Namespace CrystalDecisions.Windows.Forms
    ''' <summary>The report viewer control: an empty panel that keeps the report and its settings.</summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.Panel

        Public Property ReportSource As Object
        Public Property SelectionFormula As String = ""
        Public Property DisplayGroupTree As Boolean = True
        Public Property ShowPrintButton As Boolean = True
        Public Property ShowExportButton As Boolean = True
    End Class
End Namespace
