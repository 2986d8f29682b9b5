''' <summary>
''' Declarations of the BEMAFI32.DLL functions that this program calls. The forms reach them by
''' name or through Pririro_ECF. Every one returns 1 when the printer accepted the command.
''' </summary>
Partial Module Pririro_ECF

    Declare Function Pririro_FI_RetornoImpressoraMFD Lib "BEMAFI32.DLL" (ByRef ACK As Integer, ByRef ST1 As Integer, ByRef ST2 As Integer, ByRef ST3 As Integer) As Integer
    Declare Function Pririro_FI_ProgramaAliquota Lib "BEMAFI32.DLL" (ByVal Aliquota As String, ByVal ICMS_ISS As Integer) As Integer
    Declare Function Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms Lib "BEMAFI32.DLL" (ByVal Indice As Integer, ByVal Totalizador As String) As Integer
    Declare Function Pririro_FI_ProgramaFormaPagamentoMFD Lib "BEMAFI32.DLL" (ByVal FormaPagto As String, ByVal OperacaoTef As String) As Integer
    Declare Function Pririro_FI_NomeiaRelatorioGerencialMFD Lib "BEMAFI32.DLL" (ByVal Indice As String, ByVal Descricao As String) As Integer
    Declare Function Pririro_FI_FlagsFiscais Lib "BEMAFI32.DLL" (ByRef Flag As Integer) As Integer
    Declare Function Pririro_FI_LeituraX Lib "BEMAFI32.DLL" () As Integer
    Declare Function Pririro_FI_ReducaoZ Lib "BEMAFI32.DLL" (ByVal Data As String, ByVal Hora As String) As Integer

End Module
