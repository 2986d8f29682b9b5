' Points an embedded browser at the public registry lookup page of the state chosen in cmb_UF and
' sets up the form's captcha controls to match. Gerar_Captcha clears the typed answer and picks a
' fixed page per state code. Validar_Campos clears the captcha image and turns the five captcha
' controls on or off as a group. Only the "PE" case calls Validar_Campos from inside
' Gerar_Captcha, so for other states the controls keep whatever state the last Validar_Campos call
' left. Both methods read the same cmb_UF.Text and report any exception through Trata_Erros.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Pririro
Imports BemaFiscal
Imports System.Drawing.Imaging
Imports Mivorio.SuporteOnline
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresaria.DBO.Cadastros
Imports Mivorio.Empresaria.DBO.Cadastros.TB002
Imports System.Data.SqlClient
Imports Mivorio.ViaCep
Partial Public Class frm_Busca_Dados_SEFAZ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears only the typed answer, not the image. A state code outside the cases leaves the
    ''' browser on its current page, though the text box is still emptied.
    ''' </summary>
    Private Sub Gerar_Captcha()
        Try
            '-----------------------------------------------------------------------------------------------------'
            ' FAZ A LIMPEZA DOS CAMPOS                                                                            '
            '-----------------------------------------------------------------------------------------------------'
            txt_Captcha.Text = ""

            '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------'
            ' ACESSA O CAPTCHA NO WEBBROWSER, GUARDA NO PICTUREBOX E DEPOIS SALVA A IMAGEM PARA O USUÁRIO E CONSEQUENTEMENTE A API UTILIZAR COMO LEITURA PARA LER A IMAGEM DO CAPTCHA '
            '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------'
            Select Case cmb_UF.Text
                ' Each case matches one exact two-letter code, so their order does not matter. The
                ' match is case-sensitive, so "rs" matches nothing.
                Case "RS" '---- [ **OK** ]
                    navegador.Navigate("https://sintegra.sefaz.rs.gov.br/SEF_root/inf/SEF_SINTEGRA_2.asp?cgcmf=&cgcte=&Action=Consultar")
                Case "SC" '---- [ **OK** ]
                    navegador.Navigate("http://sistemas3.sef.sc.gov.br/sintegra/consulta_empresa_pesquisa.aspx")
                Case "MG" '---- [ **OK** ]
                    navegador.Navigate("http://consultasintegra.fazenda.mg.gov.br/sintegra/")
                Case "BA" 'SEM CAPTCHA'
                    navegador.Navigate("http://www.sefaz.ba.gov.br/Sintegra/sintegra.asp?estado=BA")
                Case "PA" 'SEM CAPTCHA'
                    navegador.Navigate("https://app.sefa.pa.gov.br/Sintegra/consulta.do?CNPJ=123456&OP=1")
                Case "PR" '---- [ **OK** ]
                    navegador.Navigate("http://www.sintegra.fazenda.pr.gov.br/sintegra/sintegra1")
                Case "SP" '---- [ **OK** ]
                    navegador.Navigate("http://pfeserv1.fazenda.sp.gov.br/sintegrapfe/consultaSintegraServlet")
                Case "MT" '---- [ **OK** ]
                    navegador.Navigate("http://www.sefaz.mt.gov.br/sid/consulta/infocadastral/consultar/publica")
                Case "GO" 'SEM CAPTCHA
                    navegador.Navigate("http://www.sefaz.go.gov.br/ccs/default.asp")
                Case "RJ" '---- [ **OK** ]
                    navegador.Navigate("http://www.fazenda.rj.gov.br/projetoCPS/consulta.jsp")
                Case "MS" '---- [ **OK** ]
                    navegador.Navigate("http://www1.sefaz.ms.gov.br/cadastro/CadastroMsCCI.asp")
                Case "TO" '---- [ **OK** ]
                    navegador.Navigate("http://sintegra.sefaz.to.gov.br/")
                Case "PE" '---- [ **OK** ]
                    ' For "PE" the button label changes before the page loads. DoEvents lets the
                    ' form process pending messages, such as repainting the new label, before the
                    ' controls are reset and navigation starts.
                    btn_Importar_Dados.Text = "Avançar"
                    Application.DoEvents()
                    ' Because of this call, "PE" gets its captcha controls disabled and its image
                    ' cleared during Gerar_Captcha itself. The other states depend on a separate
                    ' call.
                    Validar_Campos()
                    navegador.Navigate("http://www.sefaz.pe.gov.br/sintegra/consulta/consulta.asp")
                Case "SE" '---- [ **OK** ]
                    navegador.Navigate("https://security.sefaz.se.gov.br/SIC/sintegra/index.jsp")
                Case "AL" 'SEM CAPTCHA
                    navegador.Navigate("http://sintegra.sefaz.al.gov.br/consultapublica/consulta_empresa_pesquisa.asp")
            End Select
        Catch ex As Exception
            ' The message is the exception text, then a new line, then "Natureza do Evento: " and
            ' the method name taken by reflection. For example, this gives "...\r\nNatureza do
            ' Evento: Gerar_Captcha", passed with the form's Name.
            Trata_Erros(ex.Message + ControlChars.NewLine & "Natureza do Evento" & ": " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The image is cleared for any state, but only listed codes change the enabled flags. An
    ''' unlisted code leaves all five controls as they were.
    ''' </summary>
    Private Sub Validar_Campos()
        Try
            '-----------------------------------------------------------------------------------------------------'
            ' FAZ A LIMPEZA DOS CAMPOS                                                                            '
            '-----------------------------------------------------------------------------------------------------'
            pb_Captcha.Image = Nothing

            '-----------------------------------------------------------------------------------------------------'
            ' HABILITA OU DESABILITA OS CAMPOS PARA PREENCHIMENTO DO CAPTCHA, VERIFICANDO O ESTADO SELECIONADO    ' 
            ' PARA CONSULTA NA PRIMEIRA ABA DO SISTEMA                                                            '
            '-----------------------------------------------------------------------------------------------------'
            Select Case cmb_UF.Text
                ' These codes turn on the image, both refresh controls, the label and the answer
                ' box, so the user can read and type a captcha.
                Case "RS", "SC", "MG", "PR", "SP", "MT", "RJ", "SE"
                    pb_Captcha.Enabled = True
                    pb_Refresh.Enabled = True
                    btn_Gerar_Nova_Imagem.Enabled = True
                    lab_Captcha.Enabled = True
                    txt_Captcha.Enabled = True
                ' "TO" and "PE" fall in the disabled group here, although Gerar_Captcha's marks
                ' differ for them. The user then cannot type an answer for these states.
                Case "BA", "PA", "GO", "TO", "PE", "AL"
                    pb_Captcha.Enabled = False
                    pb_Refresh.Enabled = False
                    btn_Gerar_Nova_Imagem.Enabled = False
                    lab_Captcha.Enabled = False
                    txt_Captcha.Enabled = False
            End Select
        Catch ex As Exception
            ' Errors are reported the same way as in Gerar_Captcha. The reflected name here
            ' resolves to Validar_Campos.
            Trata_Erros(ex.Message + ControlChars.NewLine & "Natureza do Evento" & ": " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

End Class
