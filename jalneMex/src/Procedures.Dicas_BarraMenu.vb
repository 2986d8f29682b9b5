' Assigns tooltip text to the items of a form's toolbar, choosing each text from the item's name
' and, for shortcut-driven actions, appending the key description returned by
' Busca_Descricao_Tecla for the matching Cd_ code. The form's name prefix decides whether search,
' help and execute items show a key. The shared status label st_Status shows a wait message before
' the pass and "Pronto." after it. Any exception goes to Trata_Erros along with the current
' method's name.
Imports System.Data.SqlClient
Imports System.Environment
Imports System.IO.File
Imports System.Reflection.MethodBase
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports jalneMex.Mensagem
Imports jalneMex.Modelos
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports NFe.Classes
Imports NFe.Servicos
Imports NFe.Components
Imports NFe.Utils
Imports NFe.Servicos.WebReferences.CadEmpresa
Imports nMivorio.Componentes
Imports nMivorio.Engine.FORMA_EMISSAO_NFE
Imports nMivorio.Engine
Imports Mivorio.GeradorArquivoTexto.Mensagem
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio.Tipos
Imports System.Net.Mail
Imports nMivorio.Net
Imports nMivorio.CTe.Servicos
Imports Mivorio.GeradorArquivoTexto.Email
Imports Mivorio.GeradorArquivoTexto.Componentes

Partial Public Module Procedures

#Region "[Funções]"

    ''' <summary>
    ''' Barra is typed as Object, so Items, Name and ToolTipText are resolved at run time; any
    ''' toolbar passed in must expose them. F is read only for its Name.
    ''' </summary>
    Public Sub Dicas_BarraMenu(F As Form, Barra As Object)
        Try
            ' An empty toolbar returns here, before the status label is changed.
            If Barra.Items.Count = 0 Then Exit Sub

            st_Status.Text = "Aguarde... Configurando Barra de Menu."
            ' Pumps pending messages so the wait text is painted before the loop runs.
            Application.DoEvents()

            ' A Byte counter limits the loop bounds to 0–255. A toolbar with more than 256 items
            ' makes the late-bound upper bound overflow, and the Catch handles the exception.
            Dim I As Byte
            For I = 0 To Barra.Items.Count - 1
                ' Items whose names match no case keep whatever tooltip they already had.
                Select Case Barra.Items.Item(I).Name
                    Case "btn_Novo"
                        Barra.Items.Item(I).ToolTipText = "Novo Registro - " + Busca_Descricao_Tecla(Cd_Novo)
                    Case "btn_Salvar"
                        Barra.Items.Item(I).ToolTipText = "Salvar Registro - " + Busca_Descricao_Tecla(Cd_Salvar)
                    Case "btn_Editar"
                        Barra.Items.Item(I).ToolTipText = "Alterar Registro - " + Busca_Descricao_Tecla(Cd_Editar)
                    Case "btn_Excluir"
                        Barra.Items.Item(I).ToolTipText = "Excluir Registro - " + Busca_Descricao_Tecla(Cd_Excluir)
                    Case "btn_Pesquisar"
                        ' Mid takes the first eight characters of the form name. For example,
                        ' "frm_PesqCliente" yields "frm_Pesq", so that form gets the plain tooltip
                        ' with no key description.
                        If Mid(F.Name, 1, 8) <> "frm_Pesq" Then
                            Barra.Items.Item(I).ToolTipText = "Localizar Registro - " + Busca_Descricao_Tecla(Cd_Pesquisar)
                        Else
                            Barra.Items.Item(I).ToolTipText = "Localizar Registro"
                        End If
                    Case "btn_Imprimir"
                        Barra.Items.Item(I).ToolTipText = "Imprimir Registro - " + Busca_Descricao_Tecla(Cd_Imprimir)
                    Case "btn_Ajuda"
                        If Mid(F.Name, 1, 8) <> "frm_Pesq" Then
                            Barra.Items.Item(I).ToolTipText = "Ajuda - " + Busca_Descricao_Tecla(Cd_Ajuda)
                        Else
                            Barra.Items.Item(I).ToolTipText = "Ajuda"
                        End If
                    Case "btn_Informacao"
                        Barra.Items.Item(I).ToolTipText = "Informações da Tabela - " + Busca_Descricao_Tecla(Cd_InfoTab)
                    Case "btn_Sair"
                        Barra.Items.Item(I).ToolTipText = "Fechar Janela"
                    Case "btn_Cancelar"
                        Barra.Items.Item(I).ToolTipText = "Cancelar Operação - " + Busca_Descricao_Tecla(Cd_Cancelar)
                    Case "btn_Limpar"
                        Barra.Items.Item(I).ToolTipText = "Limpar Campos de Dados"
                    Case "btn_MultiSelecao"
                        Barra.Items.Item(I).ToolTipText = "Confirma Multi-Seleção"
                    Case "BindingNavigatorMoveLastItem"
                        Barra.Items.Item(I).ToolTipText = "Move para Último Registro"
                    Case "BindingNavigatorMoveFirstItem"
                        Barra.Items.Item(I).ToolTipText = "Move para Primeiro Registro"
                    Case "BindingNavigatorMovePreviousItem"
                        Barra.Items.Item(I).ToolTipText = "Move para o Registro Anterior"
                    Case "BindingNavigatorMoveNextItem"
                        Barra.Items.Item(I).ToolTipText = "Move para o Próximo Registro"
                    Case "btn_Voltar"
                        Barra.Items.Item(I).ToolTipText = "Voltar"
                    Case "btn_Avancar"
                        Barra.Items.Item(I).ToolTipText = "Avançar"
                    Case "btn_ConsultaNFE"
                        Barra.Items.Item(I).ToolTipText = "Consultar NF-e On-Line [Browser]"
                    Case "btn_Executar"
                        ' Compares a seven-character prefix. Forms starting with "frm_Rel" show
                        ' report generation bound to the print key (Cd_Imprimir), and every other
                        ' form gets a generic execute tooltip.
                        If Mid(F.Name, 1, 7) <> "frm_Rel" Then
                            Barra.Items.Item(I).ToolTipText = "Executar/Gerar"
                        Else
                            Barra.Items.Item(I).ToolTipText = "Gerar Relatório - " + Busca_Descricao_Tecla(Cd_Imprimir)
                        End If
                End Select
            Next I

            I = 0
            ' Reached only when every item was processed. After an exception the label keeps the
            ' wait message.
            st_Status.Text = "Pronto."
        Catch ex As System.Exception
            ' Appends the name of the running method so the error report identifies where it was
            ' raised.
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

End Module
