' Stand-in for the outside library dalroLor_Objetos: only the enum member jalneMex calls.
' jalneMex's frm_Exportar_Outros.Gerar_Arquivo_SCANC hands Intervalo.Mês to Funcoes.Busca_DataHora_Servidor and takes the
' month and year of the date it returns, so the value asks for the server's whole date and time (5).
Namespace dalroLor_Objetos.Enumeradores
    Public Enum Intervalo As Byte
        Mês = 5
    End Enum
End Namespace
