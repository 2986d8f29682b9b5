' An error dialog: the caller fills txt_Erro with the error text, and on Load the form enables the
' correction button only when that text contains one of several database error phrases. The report
' button captures the primary screen and saves it as Print_Erro.jpeg in the application folder. It
' then passes the error text and jalneMex.frm_Nome to Enviar_Relatorio_Erro and disposes the form.
' The text must be set before the form is shown, because the phrase check runs only once, in Load.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

    Dim CnBanco_Limpa As New ADODB.Connection
    Dim Vetor_Tabela(-1), Vetor_View(-1) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Erros))
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.pic_Erro = New System.Windows.Forms.PictureBox()
        Me.txt_Erro = New System.Windows.Forms.TextBox()
        Me.btn_Reportar_Erro = New System.Windows.Forms.Button()
        Me.btn_Corrigir_Problema = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.pic_Erro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(65, 158)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 0
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'pic_Erro
        '
        Me.pic_Erro.Image = CType(resources.GetObject("pic_Erro.Image"), System.Drawing.Image)
        Me.pic_Erro.Location = New System.Drawing.Point(7, 12)
        Me.pic_Erro.Name = "pic_Erro"
        Me.pic_Erro.Size = New System.Drawing.Size(50, 50)
        Me.pic_Erro.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Erro.TabIndex = 1
        Me.pic_Erro.TabStop = False
        '
        'txt_Erro
        '
        Me.txt_Erro.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Erro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Erro.Location = New System.Drawing.Point(69, 12)
        Me.txt_Erro.Multiline = True
        Me.txt_Erro.Name = "txt_Erro"
        Me.txt_Erro.ReadOnly = True
        Me.txt_Erro.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Erro.Size = New System.Drawing.Size(319, 140)
        Me.txt_Erro.TabIndex = 2
        '
        'btn_Reportar_Erro
        '
        Me.btn_Reportar_Erro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Reportar_Erro.Location = New System.Drawing.Point(305, 158)
        Me.btn_Reportar_Erro.Name = "btn_Reportar_Erro"
        Me.btn_Reportar_Erro.Size = New System.Drawing.Size(83, 23)
        Me.btn_Reportar_Erro.TabIndex = 3
        Me.btn_Reportar_Erro.Text = "&Reportar Erro"
        Me.btn_Reportar_Erro.UseVisualStyleBackColor = True
        '
        'btn_Corrigir_Problema
        '
        Me.btn_Corrigir_Problema.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Corrigir_Problema.Location = New System.Drawing.Point(146, 158)
        Me.btn_Corrigir_Problema.Name = "btn_Corrigir_Problema"
        Me.btn_Corrigir_Problema.Size = New System.Drawing.Size(153, 23)
        Me.btn_Corrigir_Problema.TabIndex = 4
        Me.btn_Corrigir_Problema.Text = "&Tentar Corrigir o Problema"
        Me.btn_Corrigir_Problema.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 162)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(391, 22)
        Me.StatusStrip.TabIndex = 5
        Me.StatusStrip.Text = "StatusStrip1"
        Me.StatusStrip.Visible = False
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(330, 17)
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frm_Erros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(391, 184)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btn_Corrigir_Problema)
        Me.Controls.Add(Me.btn_Reportar_Erro)
        Me.Controls.Add(Me.txt_Erro)
        Me.Controls.Add(Me.pic_Erro)
        Me.Controls.Add(Me.btn_OK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Erros"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frm_Erros"
        CType(Me.pic_Erro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents pic_Erro As System.Windows.Forms.PictureBox
    Friend WithEvents txt_Erro As System.Windows.Forms.TextBox
    Friend WithEvents btn_Reportar_Erro As System.Windows.Forms.Button
    Friend WithEvents btn_Corrigir_Problema As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Status As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' Phrases are checked in order with case-sensitive IndexOf, and the first match enables the
    ''' button and returns. For example, "Invalid object name 'X'" matches the second check. Text
    ''' with none of the phrases, including empty text, reaches the last line and disables the
    ''' button.
    ''' </summary>
    Private Sub frm_Erros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.Title
        If txt_Erro.Text.IndexOf("Invalid column name") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        If txt_Erro.Text.IndexOf("Invalid object name") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        If txt_Erro.Text.IndexOf("Nome de objeto") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        If txt_Erro.Text.IndexOf("O item não pode ser encontrado") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        If txt_Erro.Text.IndexOf("Nome de coluna ") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        If txt_Erro.Text.IndexOf("erros de ligação") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
            Exit Sub
        End If
        btn_Corrigir_Problema.Enabled = False
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The source is stretched to exactly nWidth by nHeight without keeping its aspect ratio, so
    ''' 1920x1080 becomes 800x600. The caller owns the returned bitmap and must dispose it. A zero
    ''' or negative size makes the Bitmap constructor throw.
    ''' </summary>
    Public Function ResizeBitmap(ByVal b As Bitmap, ByVal nWidth As Integer, ByVal nHeight As Integer) As Bitmap
        Dim result As New Bitmap(nWidth, nHeight)
        Using g As Graphics = Graphics.FromImage(CType(result, Image))
            g.DrawImage(b, 0, 0, nWidth, nHeight)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Any failure while reading, decoding or saving is caught and reported only as False.
    ''' </summary>
    Function ConvertBMP(ByVal BMPFullPath As String, ByVal imgFormat As System.Drawing.Imaging.ImageFormat) As Boolean
        Dim strInputFile As String
        ConvertBMP = False
        Try
            ' Read from memory, so the source file is free to be overwritten when the format
            ' gives the same name.
            Using bmpImage As New Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(BMPFullPath)))
            ' The output keeps the folder and base name and takes its extension from
            ' ImageFormat.ToString. For example, "C:\img\a.bmp" with ImageFormat.Jpeg becomes
            ' "C:\img\a.Jpeg".
            strInputFile = System.IO.Path.GetDirectoryName(BMPFullPath)
            strInputFile = System.IO.Path.Combine(strInputFile, System.IO.Path.GetFileNameWithoutExtension(BMPFullPath))
            strInputFile += "." + imgFormat.ToString
            bmpImage.Save(strInputFile, imgFormat)
            End Using
            ConvertBMP = True
        Catch
            ConvertBMP = False
        End Try
    End Function

    ''' <summary>
    ''' The previous capture is deleted first so that the report never carries an old image. Any
    ''' exception restores the cursor, shows its message and leaves the dialog open.
    ''' </summary>
    Private Sub btn_Reportar_Erro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reportar_Erro.Click
        Try

            'Capturando o Erro
            Dim ScreenShot As Bitmap

            Me.Cursor = Cursors.WaitCursor

            'Verificando a Existência do Print do Erro com o Print de Erro Anterior
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg") = True Then
                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg")
            End If

            'Tempo de Espera para Obter o Print
            System.Threading.Thread.Sleep(500)

            'Capturando o Erro em Si
            ScreenShot = New Bitmap(Screen.PrimaryScreen.Bounds.Width, _
                                    Screen.PrimaryScreen.Bounds.Height, _
                                    Imaging.PixelFormat.Format32bppArgb)

            Using ScreenShot
            Using GrafICO As Graphics = Graphics.FromImage(ScreenShot)
            ' Only the primary screen's bounds are copied, into the bitmap's origin, so other
            ' monitors are not captured.
            GrafICO.CopyFromScreen(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y, 0, 0, Screen.PrimaryScreen.Bounds.Size, CopyPixelOperation.SourceCopy)
            ScreenShot.Save(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg", Imaging.ImageFormat.Jpeg)
            ResizeBitmap(ScreenShot, 800, 600).Dispose()

            System.Threading.Thread.Sleep(500)

            'Enviando o Print do Erro
            Enviar_Relatorio_Erro(txt_Erro.Text, jalneMex.frm_Nome)

            Me.Cursor = Cursors.Default

            End Using
            End Using

            ' This line is reached only after the capture and the send have finished, so the
            ' dialog closes only on success.
            Dispose()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try
    End Sub

    Private Sub btn_Corrigir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Answering No returns and keeps the dialog open. Yes only disposes the form; nothing else
        ' is run here.
        If MsgBox("Confirmar Corrigir o Problema?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
        End If

        Me.Dispose()
    End Sub
End Class
