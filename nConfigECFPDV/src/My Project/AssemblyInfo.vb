Imports System.Runtime.CompilerServices

' The tests drive the forms' Friend controls and the Variaveis module.
<Assembly: InternalsVisibleTo("nConfigECFPDV.Tests")>
