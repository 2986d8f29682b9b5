Imports System.Security.Cryptography
Imports System.Text
Imports Mivorio.Empresaria.DBO.Repositorios

Namespace Mivorio.Empresarial

    ''' <summary>
    ''' PAF-ECF integrity check of the registers: each row keeps in DS_MD5_INTEGRIDADE the MD5 (hex)
    ''' of its other columns, written by the program when it saves the row. A row changed outside
    ''' the program no longer matches.
    ''' </summary>
    Public NotInheritable Class CriptografiaRegistrosPaf

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The keys (column colunaChave) of the rows the query reads whose stored hash does not
        ''' match their data. Rows without the hash column are not checked.
        ''' </summary>
        Public Shared Function VerificarAlteracoesTabela(Of T)(ByVal colunaChave As String, ByVal sql As String, ByVal conexao As ADODB.Connection) As List(Of T)
            Dim alterados As New List(Of T)
            Dim rs As New ADODB.Recordset
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            rs.Open(sql, conexao, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Try
                Dim indiceHash = -1
                For i As Integer = 0 To rs.Fields.Count - 1
                    If rs.Fields(i).Name.Equals("DS_MD5_INTEGRIDADE", StringComparison.OrdinalIgnoreCase) Then indiceHash = i
                Next
                If indiceHash < 0 Then Return alterados
                Using md5 As MD5 = MD5.Create()
                    Do While Not rs.EOF
                        Dim dados As New StringBuilder
                        For i As Integer = 0 To rs.Fields.Count - 1
                            If i <> indiceHash Then dados.Append(Convert.ToString(rs.Fields(i).Value))
                        Next
                        Dim hash As New StringBuilder
                        For Each b As Byte In md5.ComputeHash(Encoding.UTF8.GetBytes(dados.ToString()))
                            hash.Append(b.ToString("X2"))
                        Next
                        If Not String.Equals(Convert.ToString(rs.Fields(indiceHash).Value), hash.ToString(), StringComparison.OrdinalIgnoreCase) Then
                            alterados.Add(CType(RepositorioBaseAdodb.Converter(rs.Fields(colunaChave).Value, GetType(T)), T))
                        End If
                        rs.MoveNext()
                    Loop
                End Using
            Finally
                If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            End Try
            Return alterados
        End Function

    End Class

End Namespace
