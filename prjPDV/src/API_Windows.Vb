Imports System.Text
Imports Pririro

Module API_Windows

   Public Declare Auto Function GetPrivateProfileString Lib "Kernel32" Alias _
   "GetPrivateProfileString" (ByVal lpAppName As String, _
   ByVal lpKeyName As String, _
   ByVal lpDefault As String, _
   ByVal lpReturnedString As System.Text.StringBuilder, _
   ByVal nSize As Integer, _
   ByVal lpFileName As String) As Integer
   Public Declare Auto Function WritePrivateProfileString Lib "Kernel32" Alias _
   "WritePrivateProfileString" (ByVal lpAppName As String, _
   ByVal lpKeyName As String, _
   ByVal lpString As String, _
   ByVal lpFileName As String) As Integer


End Module
