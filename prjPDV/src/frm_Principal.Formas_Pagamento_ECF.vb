' Shows the fiscal printer's payment methods and prints a fiscal note through the Stone PDV
' integration, as parts of the main form. Formas_Pagamento_ECF joins the entries of
' Vetor_Forma_Pagamento_ECF, shows them in a message box and reports progress in st_Status.
' ImprimirStone builds the Stone service from company, branch, user and the PDV number in st_PDV.
Imports System.Data.SqlClient
Imports System.Drawing.Printing.PrinterSettings
Imports System.Management
Imports Pririro
Imports iTextSharp
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Mapper.Parsers
Imports Mivorio.SuporteOnline
Imports Mivorio.TEF
Imports Mivorio.ViaCep
Imports Mivorio.ViaCep.Models
Imports System.Net.Mail

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    Private Sub Formas_Pagamento_ECF()

        Dim Conteudo_Forma As String = String.Empty

        Try
            st_Status.Text = "Aguarde... Buscando Formas De Pagamento Da ECF..."

            For i As Integer = 0 To Vetor_Forma_Pagamento_ECF.Count() - 1
                ' Empty entries are skipped so the message has no blank lines.
                If Vetor_Forma_Pagamento_ECF(i) <> "" Then
                    Conteudo_Forma += Vetor_Forma_Pagamento_ECF(i) + vbNewLine
                End If
            Next

            ' Runs the filler removal on the joined text, after every entry has been appended.
            Conteudo_Forma = Replace(Conteudo_Forma, "ÿÿÿÿÿÿÿÿÿÿÿÿÿÿÿ", "")

            ' Trim drops the trailing newline left by the last entry.
            MsgBox("Formas De Pagamento Da ECF: " + vbNewLine + Trim(Conteudo_Forma), vbExclamation + vbOKOnly, My.Application.Info.Title)

            st_Status.Text = "Pronto."

            Conteudo_Forma = Nothing

        Catch ex As Exception

            ' The method name is appended so the logged error shows where it came from.
            Call Procedures.Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub ImprimirStone()

        ' CInt fails if st_PDV.Text is not numeric, and with no Try here that exception reaches
        ' the caller.
        Call New IntegracaoStonePdvServico(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, RepositorioBaseEmpresarial.ObterInstancia, CInt(st_PDV.Text), Variaveis.Codigo_Usuario).
                ImprimirNotaFiscal(CInt(st_PDV.Text))

    End Sub

End Class
