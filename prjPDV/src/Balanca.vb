''' <summary>
''' Declares entry points in PcScale.dll for configuring, reading and pricing a scale, and reads a
''' weight by repeatedly calling a model-specific reader until it returns text. Scale settings come
''' from an XML file beside the executable, loaded into a DataSet.
''' </summary>
Module Balanca

    Public Declare Function ConfiguraBalanca Lib "PcScale.dll" (ByVal balanca As Short, ByVal Handle As Integer) As Boolean
    Public Declare Function InicializaLeitura Lib "PcScale.dll" (ByVal balanca As Short) As Boolean
    Public Declare Function ObtemInformacao Lib "PcScale.dll" (ByVal balanca As Short, ByVal campo As Short) As Double
    Public Declare Function FinalizaLeitura Lib "PcScale.dll" (ByVal balanca As Short) As Boolean
    Public Declare Function EnviaPrecoCS Lib "PcScale.dll" (ByVal balanca As Short, ByVal preco As Double) As Boolean
    Public Declare Sub ExibeMsgErro Lib "PcScale.dll" (ByVal Handle As Integer)

    Public Declare Sub ObtemNomeBalanca Lib "PcScale.dll" (ByVal Modelo As Short, ByRef Nome As String)
    Public Declare Function ObtemParametrosBalanca Lib "PcScale" (ByVal balanca As Short, ByRef Modelo As Short, ByRef Porta As Short, ByRef BaudRate As Integer) As Boolean
    Public Function LeDadosBalanca(ByVal strPorta As String, ByVal strBaud As String, _
                                   ByVal srtStopBits As String, ByVal strModeloBalanca As String) As String
        Try
            'Direto da ELGIN
            Dim i As Integer
            i = 0
            Dim PesoLido As String
            ' Six spaces count as "not yet read", since the loop below trims before testing.
            PesoLido = Space(6)
            ' Retries up to 50 reads, stopping at the first non-blank value; a model matching
            ' neither case never fills PesoLido, so all 50 passes run and the result becomes "0".
            Do
                Select Case strModeloBalanca
                    Case "", "TOLEDO"
                        Call Elgin_LeBalanca(strPorta, strBaud, PesoLido)
                    Case "URANO"
                        Call Urano_LeBalanca(strPorta, strBaud, srtStopBits, PesoLido)
                End Select
                i = i + 1
            Loop Until Trim(PesoLido) <> "" Or i >= 50
            ' A blank or non-numeric reading is returned as "0".
            If Not IsNumeric(PesoLido) Then PesoLido = "0"
            'FIM ELGIN
            Return PesoLido
        Catch ex As Exception
            ' Any exception returns "999999999" in place of a weight.
            Return "999999999"
        End Try
    End Function
    Public Function RetornaConfiguracoesBalanca() As DataSet
        Dim ds As New DataSet
        Try
            ' The file is read from the application's own folder.
            ds.ReadXml(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml")
            Return ds
        Catch ex As Exception
            ' If the file is missing or unreadable, the DataSet comes back empty or partly filled
            ' instead of raising an error.
            Return ds
        End Try
    End Function

End Module
