Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace nMivorio.Utils

    ''' <summary>Enum helpers for the selection lists and messages.</summary>
    Public Module ExtensoesEnum

        ''' <summary>The [Description] of the enum value, or its name when it has none; "" for Nothing.</summary>
        <Extension()>
        Public Function GetEnumDescription(Of T)(ByVal valor As T) As String
            Dim caixa As Object = valor
            If caixa Is Nothing Then Return ""
            Dim campo = caixa.GetType().GetField(caixa.ToString())
            Dim descricao = If(campo Is Nothing, Nothing, CType(Attribute.GetCustomAttribute(campo, GetType(DescriptionAttribute)), DescriptionAttribute))
            Return If(descricao Is Nothing, caixa.ToString(), descricao.Description)
        End Function

        ''' <summary>The enum value with this number, or padrao when the enum has none.</summary>
        <Extension()>
        Public Function ToEnum(Of T As Structure)(ByVal valor As Integer, ByVal padrao As T?) As T?
            If [Enum].IsDefined(GetType(T), valor) Then Return CType([Enum].ToObject(GetType(T), valor), T)
            Return padrao
        End Function

    End Module

    ''' <summary>Conversions of the texts typed on the screens and read from settings.</summary>
    Public Module StringExtensions

        ''' <summary>The text as a date in the given format (e.g. "dd/MM/yyyy").</summary>
        <Extension()>
        Public Function ToDateTime(ByVal texto As String, ByVal formato As String) As Date
            Return Date.ParseExact(texto.Trim(), formato, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A Brazilian date text ("31/01/2024") as SQL writes it ("2024-01-31").</summary>
        <Extension()>
        Public Function DataBrFormatoSql(ByVal texto As String) As String
            Return nMivorio.Tools.DateMivorio.FormatarDataUniversal(texto)
        End Function

        ''' <summary>The items of a separated list, trimmed, without empty ones ("1; 2;" gives {"1", "2"}).</summary>
        <Extension()>
        Public Function StringToArrayOfString(ByVal texto As String, ByVal separador As Char) As String()
            Return If(texto, "").Split(separador).Select(Function(t) t.Trim()).Where(Function(t) t <> "").ToArray()
        End Function

    End Module

End Namespace

Namespace nMivorio.Tools.MetodosExtensao

    ''' <summary>Conversions of the texts read from screens and record fields.</summary>
    Public Module ExtensoesTexto

        ''' <summary>The text as a whole number; 0 when it is empty or not a number.</summary>
        <Extension()>
        Public Function ToLongNew(ByVal texto As String) As Long
            Dim valor As Long
            Return If(Long.TryParse(If(texto, "").Trim(), valor), valor, 0L)
        End Function

        ''' <summary>The value's text without dots, dashes, parentheses and slashes (as in masked codes: "5.102" gives "5102").</summary>
        <Extension()>
        Public Function RemoverPontosTracosParentesesBarra(Of T)(ByVal valor As T) As String
            Dim caixa As Object = valor
            If caixa Is Nothing Then Return ""
            Return caixa.ToString().Replace(".", "").Replace("-", "").Replace("(", "").Replace(")", "").Replace("/", "")
        End Function

    End Module

    ''' <summary>A writer of text files in the system's default (ANSI) encoding, as the layouts of the tax files ask.</summary>
    Public Class TextStreamWriter
        Inherits StreamWriter

        Public Sub New(ByVal caminho As String, Optional ByVal acrescentar As Boolean = False)
            MyBase.New(caminho, acrescentar, Text.Encoding.Default)
        End Sub

    End Class

End Namespace

Namespace nMivorio.Tools

    ''' <summary>The text conversions of nMivorio.Tools.MetodosExtensao, for the files that import nMivorio.Tools.</summary>
    Public Module ExtensoesTextoFerramentas

        <Extension()>
        Public Function ToLongNew(ByVal texto As String) As Long
            Return MetodosExtensao.ExtensoesTexto.ToLongNew(texto)
        End Function

        <Extension()>
        Public Function RemoverPontosTracosParentesesBarra(Of T)(ByVal valor As T) As String
            Return MetodosExtensao.ExtensoesTexto.RemoverPontosTracosParentesesBarra(valor)
        End Function

        ''' <summary>The text as a whole number; 0 when it is empty or not a number.</summary>
        <Extension()>
        Public Function ToInt(ByVal texto As String) As Integer
            Dim valor As Integer
            Return If(Integer.TryParse(If(texto, "").Trim(), valor), valor, 0)
        End Function

        ''' <summary>Only the digits of the text ("123.456-7" gives "1234567").</summary>
        <Extension()>
        Public Function RemoveCaracteresDeNumeros(ByVal texto As String) As String
            Return New String(If(texto, "").Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

    End Module

    ''' <summary>Dates typed on the screens (dd/MM/yyyy) in the forms the SQL takes.</summary>
    Public NotInheritable Class DateMivorio

        Private Sub New()
        End Sub

        ''' <summary>The typed date in the universal form yyyy-MM-dd, which every database reads alike.</summary>
        Public Shared Function FormatarDataUniversal(ByVal data As String) As String
            Return Date.Parse(data, Globalization.CultureInfo.GetCultureInfo("pt-BR")).ToString("yyyy-MM-dd")
        End Function

    End Class

End Namespace

Namespace Mivorio.SuporteOnline.Exceptions

    ''' <summary>An error answer of the online support service, shown to the user as it came.</summary>
    Public Class ResponseErroException
        Inherits Exception

        Public Sub New(ByVal mensagem As String)
            MyBase.New(mensagem)
        End Sub

        Public Sub New(ByVal mensagem As String, ByVal interna As Exception)
            MyBase.New(mensagem, interna)
        End Sub

    End Class

End Namespace

Namespace nMivorio_NFe.Classes

    ''' <summary>How the DANFE NFC-e is printed: on a laser/inkjet page or on the POS roll printer.</summary>
    Public Enum TipoImpressaoPOS
        PadraoLaser = 0
        Bobina = 1
    End Enum

End Namespace
