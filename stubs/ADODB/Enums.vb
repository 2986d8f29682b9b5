' Stand-in for Microsoft ActiveX Data Objects (ADODB): enums the program's files name.
Namespace ADODB
    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
        adStateConnecting = 2
        adStateExecuting = 4
        adStateFetching = 8
    End Enum
End Namespace
