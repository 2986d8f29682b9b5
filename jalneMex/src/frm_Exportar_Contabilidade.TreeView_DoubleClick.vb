' Handles two jobs on the accounting-export form: opening a generated file from the tree and
' looking up the company's CD_EMPRESA_MIVORIO code. The double-click handler acts only on node
' text that begins with the "Arquivo Gerado: " prefix, and launches the path that follows it. The
' lookup queries TBL_EMPRESAS for Variaveis.Codigo_Empresa over the shared Variaveis.CnBanco
' connection, and reports progress on Variaveis.st_Status. Both methods pass exceptions to
' Trata_Erros along with the method name.
Imports ADODB
Imports System.Web
Imports System.IO
Imports FirebirdSql.Data.FirebirdClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Serialization
Imports nMivorio.Tools.TextBoxes
Imports nMivorio.Utils
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.IntegracaoTributario
Imports Mivorio.GeradorArquivoTexto
Imports nMivorio.Tools

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    Private Sub TreeView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick
        Dim sArquivo_Gerado As String = String.Empty
        Try
            If Mid$(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
                ' Element 1 of the split is the text after the prefix, e.g. "Arquivo Gerado:
                ' C:\saida.txt" gives "C:\saida.txt".
                sArquivo_Gerado = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)
                If Not String.IsNullOrEmpty(sArquivo_Gerado) AndAlso IO.File.Exists(sArquivo_Gerado) Then
                    Try
                        ' Opens the file with its shell-associated program; any launch failure
                        ' shows the not-exists message.
                        System.Diagnostics.Process.Start(sArquivo_Gerado)
                    Catch ex As Exception
                        MsgBox("O Arquivo não Existe!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End Try
                End If
            End If
        Catch Exc As Exception
            ' Also reached when no node is selected, since SelectedNode is then Nothing.
            Call Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            Exit Sub
        End Try
    End Sub

    Private Function Busca_Codigo_Empresa_Mivorio_Filial() As Integer
        Dim RsArquivo_Texto As New Recordset ''Define o objeto Recordset como um novo objeto do ADO
        Try

            Variaveis.st_Status.Text = "Aguarde... Buscando Código da Empresa Mivorio."
            ' Lets the status label repaint before the query blocks the UI thread.
            Application.DoEvents()

            Dim MSQL As String                   ''Comando a ser executado no banco de dados

            ''Dimensiona o objeto Recordset para só leitura
            RsArquivo_Texto.ActiveConnection = Variaveis.CnBanco
            'DADOS GERAIS DA EMPRESA MIVORIO 
            RsArquivo_Texto.CursorLocation = CursorLocationEnum.adUseClientBatch
            MSQL = "SELECT CD_EMPRESA_MIVORIO FROM DBO.TBL_EMPRESAS" &
                   " WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa & ""
            RsArquivo_Texto.Open(MSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            MSQL = String.Empty
            ' The client-side cursor gives a usable RecordCount; only the first row's value is
            ' returned.
            If RsArquivo_Texto.RecordCount > 0 Then
                Return CType(RsArquivo_Texto.Fields("CD_EMPRESA_MIVORIO").Value, Integer)
            Else
                Return 0
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            ' Exit Function leaves the Integer default, so errors also yield 0, the same result as
            ' a missing company.
            Exit Function
        Finally
            ' Also runs after either Return, so the recordset is closed on every path where it was
            ' opened.
            If RsArquivo_Texto.State <> ObjectStateEnum.adStateClosed Then RsArquivo_Texto.Close()
        End Try
    End Function

End Class
