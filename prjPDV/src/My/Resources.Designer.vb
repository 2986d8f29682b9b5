Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's resources that the forms read: the warning icon of frm_Erros and the logo of
    ''' frm_Principal. The logo image is not in the sources, so the logo box stays empty.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property Warning() As System.Drawing.Icon
            Get
                Return System.Drawing.SystemIcons.Warning
            End Get
        End Property

        Friend ReadOnly Property MivorioLogoPng() As System.Drawing.Bitmap
            Get
                Return Nothing
            End Get
        End Property

    End Module

End Namespace
