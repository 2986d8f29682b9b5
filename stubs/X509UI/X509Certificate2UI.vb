' Stand-in for System.Security's X509Certificate2UI (the Windows certificate-choice dialog), whose
' SelectFromCollection throws NotImplementedException under Mono: it lists the certificates given
' (subject, issuer, validity) in a modal Windows Forms dialog and returns the one the user picks,
' or none when the user cancels. It stands in the namespace Certificados, named by the program's
' NFC-e certificate choice (nfe.Get_Certificado_NFCe).
Imports System.Security.Cryptography.X509Certificates

Namespace Certificados
    Public NotInheritable Class X509Certificate2UI
        Public Shared Function SelectFromCollection(certificates As X509Certificate2Collection, title As String, message As String, selectionFlag As X509SelectionFlag) As X509Certificate2Collection
            Dim Escolhidos As New X509Certificate2Collection
            Using f As New Form With {.Name = "X509Certificate2UI", .Text = title, .StartPosition = FormStartPosition.CenterScreen, .Width = 560, .Height = 320}
                Dim Lista As New ListBox With {.Name = "lst_Certificados", .Dock = DockStyle.Fill,
                                               .SelectionMode = If(selectionFlag = X509SelectionFlag.MultiSelection, SelectionMode.MultiExtended, SelectionMode.One)}
                For Each Cert As X509Certificate2 In certificates
                    Lista.Items.Add(String.Format("{0} | {1} | {2:dd/MM/yyyy} a {3:dd/MM/yyyy}", Cert.Subject, Cert.Issuer, Cert.NotBefore, Cert.NotAfter))
                Next
                If Lista.Items.Count > 0 Then Lista.SelectedIndex = 0
                Dim Ok As New Button With {.Name = "btn_OK", .Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Dim Cancelar As New Button With {.Name = "btn_Cancelar", .Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
                f.Controls.AddRange({Lista, New Label With {.Text = message, .Dock = DockStyle.Top}, Ok, Cancelar})
                f.AcceptButton = Ok
                f.CancelButton = Cancelar
                If f.ShowDialog() = DialogResult.OK Then
                    For Each Indice As Integer In Lista.SelectedIndices
                        Escolhidos.Add(certificates(Indice))
                    Next
                End If
            End Using
            Return Escolhidos
        End Function
    End Class
End Namespace
