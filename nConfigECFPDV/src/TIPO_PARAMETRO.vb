''' <summary>
''' Type codes of the parameters passed to DLLG2_AdicionaParam. The calls that pass literals use 4
''' for integers and 9 for booleans.
''' </summary>
Public Enum TIPO_PARAMETRO As Integer
    ACBrDbl = 5
    ACBrStr = 7
End Enum
