' Shared Windows Forms helpers for a Procedures module: setting toolbar tooltips by button name,
' making Enter act as Tab and Esc close a form inside KeyPress handlers, and closing every MDI
' child of a container. Tooltips for shortcut-bearing buttons append the text returned by
' Busca_Descricao_Tecla for that action's code. While tooltips are set, progress is shown in
' frm_Principal's status label. The first two helpers report exceptions to Trata_Erros with the
' current method's name. Fecha_MDI discards its exceptions.
Imports ADODB
Imports System.Data.SqlClient
Imports nMivorio.Tools.Win.Utils
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresaria.DBO
Imports MivorioEmpresarial.Procedimentos
Imports Mivorio.Mivorio.BD.DbConstantes
Imports Mivorio.TEF
Imports System.Drawing.Printing
Imports Mivorio.Mapper

Partial Module Procedures

#Region "Manipulação de Menus"

    Private Property btn_Sair As ToolStripButton

    ''' <summary>
    ''' Barra is typed Object, so Items, Name and ToolTipText are resolved at run time; an object
    ''' without them raises an error that lands in the handler below. Items whose Name matches no
    ''' case keep their existing tooltip. F is read only for its name prefix.
    ''' </summary>
    Public Sub Dicas_BarraMenu(ByVal F As Form, ByVal Barra As Object)
        Try
            ' Contador is a Byte, so it can hold indexes 0 to 255 only; a bar with more items ends
            ' in the error handler when the loop passes that limit.
            Dim Contador As Byte
            Dim Botao As Object

            ' With an empty bar the method returns before touching the status label.
            If Barra.Items.Count = 0 Then
                Exit Sub
            End If

            ' The status is reset to "Pronto." only when the loop finishes; after an error it
            ' keeps this "Aguarde..." text.
            frm_Principal.st_Status.Text = "Aguarde... Configurando Barra de Menu."

            For Contador = 0 To Barra.Items.Count - 1
                Botao = Barra.Items.Item(Contador).Name

                Select Case Botao
                    Case "btn_Novo" '-- Novo Registro
                        Barra.Items.Item(Contador).ToolTipText = "Novo Registro - " & Busca_Descricao_Tecla(Cd_Novo)

                    Case "btn_Salvar" '-- Salva Registro
                        Barra.Items.Item(Contador).ToolTipText = "Salvar Registro - " & Busca_Descricao_Tecla(Cd_Salvar)

                    Case "btn_Editar" '-- Editar
                        Barra.Items.Item(Contador).ToolTipText = "Alterar Registro - " & Busca_Descricao_Tecla(Cd_Editar)

                    Case "btn_Excluir" '-- Exclusão
                        Barra.Items.Item(Contador).ToolTipText = "Excluir Registro - " & Busca_Descricao_Tecla(Cd_Excluir)

                    Case "btn_Pesquisar" '-- Localizar
                        ' Mid takes the first 8 characters of the form name; a form named
                        ' "frm_PesqCliente" yields "frm_Pesq", so its button gets the plain
                        ' tooltip with no key description appended.
                        If Mid(F.Name, 1, 8) <> "frm_Pesq" Then
                            Barra.Items.Item(Contador).ToolTipText = "Localizar Registro - " & Busca_Descricao_Tecla(Cd_Pesquisar)
                        Else
                            Barra.Items.Item(Contador).ToolTipText = "Localizar Registro"
                        End If

                    Case "btn_Imprimir" '-- Impressão
                        Barra.Items.Item(Contador).ToolTipText = "Imprimir Registro - " & Busca_Descricao_Tecla(Cd_Imprimir)

                    Case "btn_Ajuda" '-- Ajuda
                        If Mid(F.Name, 1, 8) <> "frm_Pesq" Then
                            Barra.Items.Item(Contador).ToolTipText = "Ajuda - " & Busca_Descricao_Tecla(Cd_Ajuda)
                        Else
                            Barra.Items.Item(Contador).ToolTipText = "Ajuda"
                        End If

                    Case "btn_Informacao" '-- Informação da Tabela
                        Barra.Items.Item(Contador).ToolTipText = "Informações da Tabela - " & Busca_Descricao_Tecla(Cd_InfoTab)

                    ' The close button gets a fixed tooltip with no key description appended.
                    Case "btn_Sair" '-- Sair
                        Barra.Items.Item(Contador).ToolTipText = "Fechar Janela"

                    Case "btn_Cancelar" '-- Cancela
                        Barra.Items.Item(Contador).ToolTipText = "Cancelar Operação - " & Busca_Descricao_Tecla(Cd_Cancelar)

                    Case "btn_Limpar" '-- Limpa Campos
                        Barra.Items.Item(Contador).ToolTipText = "Limpar Campos de Dados"

                    Case "btn_MultiSelecao" '-- Confirma Multi-Seleção
                        Barra.Items.Item(Contador).ToolTipText = "Confirma Multi-Seleção"

                    Case "BindingNavigatorMoveLastItem" '-- Move para o último documento
                        Barra.Items.Item(Contador).ToolTipText = "Move para Último Registro"

                    Case "BindingNavigatorMoveFirstItem" '-- Move para o primeiro documento
                        Barra.Items.Item(Contador).ToolTipText = "Move para Primeiro Registro"

                    Case "BindingNavigatorMovePreviousItem" '-- Move para o documento anterior
                        Barra.Items.Item(Contador).ToolTipText = "Move para o Registro Anterior"

                    Case "BindingNavigatorMoveNextItem" '-- Move para o próximo documento
                        Barra.Items.Item(Contador).ToolTipText = "Move para o Próximo Registro"

                    Case "btn_Voltar" '-- Voltar
                        Barra.Items.Item(Contador).ToolTipText = "Voltar"

                    Case "btn_Avancar" '-- Avançar
                        Barra.Items.Item(Contador).ToolTipText = "Avançar"

                    Case "btn_ConsultaNFE"
                        Barra.Items.Item(Contador).ToolTipText = "Consultar NF-e On-Line [Browser]"


                End Select
            Next Contador

            Contador = 0

            frm_Principal.st_Status.Text = "Pronto."
        Catch Except As Exception
            ' The reported text is the exception message plus a line naming the failing method,
            ' here "Dicas_BarraMenu".
            Trata_Erros(Except.Message() & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Exit Sub

        End Try

    End Sub

#End Region

#Region "Evento TAB como Enter"


    ''' <summary>
    ''' Meant to be called from a KeyPress handler; Formulario is used only when Esc closes it.
    ''' </summary>
    Public Sub Enter_Tab(ByVal Formulario As System.Windows.Forms.Form, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            '-- Tecla Enter = Tab
            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                ' Marking the event handled stops the control from processing the Enter character
                ' itself.
                e.Handled = True
                ' SendKeys queues a Tab keystroke to the active application, so focus moves to the
                ' next control in tab order.
                System.Windows.Forms.SendKeys.Send("{TAB}")
            End If

            '-- Tecla Esc para Fechar o Formulário
            If e.KeyChar = Convert.ToChar(Keys.Escape) Then
                e.Handled = True
                Formulario.Close()
            End If
        Catch Except As Exception
            Trata_Erros(Except.Message() & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Exit Sub

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Any exception, such as one raised by a child while closing, is caught and ignored; children
    ''' after it in the array are then left open and nothing is reported.
    ''' </summary>
    Public Sub Fecha_MDI(ByVal Formulario As Form)
        Try
            Dim mdi As Form()
            ' MdiChildren returns an array, so closing children inside the loop does not change
            ' what is iterated; an empty array means no iterations.
            mdi = Formulario.MdiChildren

            For Each childForm As Form In mdi
                ' A child's FormClosing handler can cancel this close; the loop still moves on to
                ' the next child.
                childForm.Close()
            Next

        Catch ex As Exception

        End Try
    End Sub

End Module
