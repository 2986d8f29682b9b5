''' <summary>
''' Shows the logon form, then runs a message loop tied to no form, so the program outlives any
''' single window.
''' </summary>
Public Module Program

    Public Sub Main()
        Try
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            frm_Logon.Show()
            Application.Run()
        Catch exc As Exception
        End Try
    End Sub

End Module
