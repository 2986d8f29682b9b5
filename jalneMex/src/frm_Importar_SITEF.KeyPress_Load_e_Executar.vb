' Sets up the SITEF import form and starts the import from the Execute button. On load it sets the
' menu images and form settings and hides the delete-data group. It then fills the company and
' branch codes from the shared Codigo_Empresa and Codigo_Filial values and calls their Validating
' handlers directly, and adds a documentation link. Errors in the key and load handlers go to
' Trata_Erros, tagged with the handler's name.
Partial Public Class frm_Importar_SITEF
    Inherits System.Windows.Forms.Form

    Private Sub frm_Importar_SITEF_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As System.Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub frm_Importar_SITEF_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'Carrega as imagens usadas no módulo.
            Call Carrega_Imagens()

            'Carrega as configurações do formulário
            Call Carrega_Configuracoes_Formulario(Me)

            gb_ExcluirDados.Visible = False

            ' Validating handlers need a CancelEventArgs, and this one instance serves both calls.
            Dim eCancel As New System.ComponentModel.CancelEventArgs

            st_Status.Text = "Buscando dados da Empresa."
            txt_Empresa.Text = Codigo_Empresa
            txt_Empresa_Validating(Me, eCancel)

            ' Cleared after each lookup so the next one starts from empty.
            txt_DescCampo = ""

            st_Status.Text = "Buscando dados da Filial."
            txt_Filial.Text = Codigo_Filial
            txt_Filial_Validating(Me, eCancel)

            txt_DescCampo = ""

            ' Makes the label's whole text one link whose data is the documentation address.
            LinkLabel1.Links.Add(0, LinkLabel1.Text.Length, "https://dev.softwareexpress.com.br/docs/sitef-conciliador/conciliador-retorno-3.0/")

        Catch ex As System.Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            'Seta as imagens do Menu
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
            btn_ExcluirDados.Image = img_Menus.Images(2)
        Catch              'Trata Erro.
            ' Image errors are shown directly with MsgBox, not through Trata_Erros.
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Importar_Arquivo_SITEF()
    End Sub

End Class
