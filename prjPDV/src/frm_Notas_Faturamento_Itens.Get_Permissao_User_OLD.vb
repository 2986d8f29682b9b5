' Looks up the logged-in user's permission row for this form and marks the window title read-only
' when no write flag is granted. It shows a status message, queries the permissions view through
' Procedures.Abrir_RecordSet into TbPermissoes, and routes any exception to Trata_Erros.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports System.Math
Imports prj_PDV.modZebra
Imports Caliburn.Micro

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Permissões de Acesso"

    '''=========================================================================================================
    ''' <summary>
    ''' Função para Consultar a Permissão de Acesso de Formulários
    ''' </summary>
    '''=========================================================================================================
    Private Function Get_Permissao_User_OLD() As Byte
        Try

            st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the query runs.
            Application.DoEvents()

            With TbPermissoes

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Doubling single quotes keeps the form name a valid SQL literal; for example,
                ' O'Brien becomes 'O''Brien'.
                Dim strSQL As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Replace(Name, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

                'Chama o método para consultar as Permissões de Acesso do Usuário
                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbPermissoes, strSQL)
                strSQL = String.Empty

                'Verifica se o Usuário não tem Permissão de Acesso para Gravar o Formulário
                If ((TbPermissoes!X_INCLUIR = False) And (TbPermissoes!X_EXCLUIR = False) And (TbPermissoes!X_ALTERAR = False)) Then
                    ' This runs only when the insert, delete and alter flags are all False, and
                    ' each call appends the suffix again.
                    Me.Text += " - SOMENTE LEITURA"
                End If

            End With

        Catch Exc As Exception
            ' The method name is added so the error report shows which routine failed.
            Call Trata_Erros(Exc.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Function
#End Region

End Class
