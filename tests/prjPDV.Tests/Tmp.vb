Imports Xunit
Public Class TmpTests
    <Fact>
    Public Sub Tmp()
        Dim f As New prj_PDV.frm_Principal()
    End Sub
End Class
