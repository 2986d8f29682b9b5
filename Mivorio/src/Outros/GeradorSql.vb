Imports System.Globalization
Imports System.Reflection

Namespace Mivorio.Mapper

    ''' <summary>Builds SQL commands from the public fields and properties of an object, each named as its column.</summary>
    Public Class GeradorSql

        ''' <summary>
        ''' INSERT INTO DBO.{tabela} with one column per public field or property of the object
        ''' and its value as an SQL literal (Nothing gives NULL, text is quoted with its quotes
        ''' doubled, dates in ISO form, flags as 1/0).
        ''' </summary>
        Public Function GerarSqlInsercaoControles(ByVal objeto As Object, ByVal tabela As String) As String
            Dim colunas As New List(Of String), valores As New List(Of String)
            Dim tipo = objeto.GetType()
            For Each campo In tipo.GetFields(BindingFlags.Public Or BindingFlags.Instance)
                colunas.Add(campo.Name)
                valores.Add(Literal(campo.GetValue(objeto)))
            Next
            For Each propriedade In tipo.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not propriedade.CanRead OrElse propriedade.GetIndexParameters().Length > 0 Then Continue For
                colunas.Add(propriedade.Name)
                valores.Add(Literal(propriedade.GetValue(objeto, Nothing)))
            Next
            Return String.Format("INSERT INTO DBO.{0} ({1}) VALUES ({2})", tabela, String.Join(", ", colunas), String.Join(", ", valores))
        End Function

        Private Shared Function Literal(ByVal valor As Object) As String
            If valor Is Nothing OrElse IsDBNull(valor) Then Return "NULL"
            If TypeOf valor Is String OrElse TypeOf valor Is Char Then Return "'" & valor.ToString().Replace("'", "''") & "'"
            If TypeOf valor Is Date Then Return "'" & CDate(valor).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "'"
            If TypeOf valor Is Boolean Then Return If(CBool(valor), "1", "0")
            If TypeOf valor Is IFormattable Then Return CType(valor, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return "'" & valor.ToString().Replace("'", "''") & "'"
        End Function

    End Class

End Namespace
