Partial Module Procedures

    Public Sub Informacao_Tabelas(ByVal Formulario As System.Windows.Forms.Form, ByVal Tabela As String, View As String)


        '*************************************************************************************************
        '* Mostra as informações das Tabelas que estão sendo usadas
        '*
        '* Exemplo:
        '*
        '*      Call Informacao_Tabelas(Me, "CA_COLABORADORES", "SEL_EMPRESARIAL_COLABORADORES")
        '*************************************************************************************************

        Dim Ls_Modulo As String, Ls_Form_Name As String


        Try

            'Obtem dados passados
            Ls_Modulo = Formulario.Text
            Ls_Form_Name = Formulario.Name

            'Troca a tabela devido a refazer as tabelas de enderecos com nomes padrões
            If Ls_Form_Name = "frm_Cidades" Then
                ' Matched on the form's Name, not its caption, so renaming frm_Cidades silently
                ' stops this override. Tabela and View are ByVal, so the caller's own variables
                ' keep their values.
                Tabela = "TBL_ENDERECO_CIDADES"
                View = "SEL_ENDERECO_CIDADES"
            End If

            'Carrega para Atualização Quando Segurar Key SHIFT Mais Mostrar Infro
            Ds_Tabela = Tabela
            ' Stored before the message box, so the shared values hold the overridden names for
            ' the cities screen.
            Ds_View = View


            MsgBox("Informações deste Módulo" & vbNewLine & vbNewLine &
                   "Módulo:" & vbTab & Ls_Modulo & vbNewLine &
                   "Tabela:" & vbTab & Tabela & vbNewLine &
                   "View:  " & vbTab & View & vbNewLine, MsgBoxStyle.Information,
                   My.Application.Info.Title)


        Catch ex As Exception
            ' Not rethrown, so the caller never sees a failure.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try


    End Sub


End Module
