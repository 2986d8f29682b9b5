''' <summary>
''' The database connections of the program. frm_Logon's Conectar and IntegracaoLogin fill the
''' server, database, user and password from conexao.xml and open CnBanco; CnBanco_Log and
''' CnBanco_CRM are the history and CRM connections that Procedures opens on the same server.
''' </summary>
Module ConexaoBd

    Public CnBanco As New ADODB.Connection
    Public CnBanco_Log As New ADODB.Connection
    Public CnBanco_CRM As New ADODB.Connection

    Public Endereco_Conexao As String = String.Empty
    Public DataBase As String = String.Empty
    Public User_DB As String = String.Empty
    Public Senha_DB As String = String.Empty
    Public CnRelatorio As String = String.Empty

End Module
