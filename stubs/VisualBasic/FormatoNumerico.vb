' Stand-in for one member of Visual Basic's runtime, Microsoft.VisualBasic.Strings.Format, compiled
' into jalneMex (jalneMex.vbproj links this file; Stubs.vbproj leaves it out), where it comes before the
' runtime's Format. The runtime here gives a numeric string formatted with a digit pattern as zeros
' (Format("11222333000181", "00000000000000") = "00000000000000"), and the exports that pad a CNPJ
' that way (I-SIMP, Genexis, BASF) write zeros in its place. A numeric string is formatted as its
' number, as VB6's Format did; everything else goes to the runtime's Format unchanged.
Friend Module FormatoNumerico

    Friend Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        If TypeOf Expression Is String AndAlso Style <> "" AndAlso IsNumeric(Expression) Then Expression = CDbl(Expression)
        Return Microsoft.VisualBasic.Strings.Format(Expression, Style)
    End Function

End Module
