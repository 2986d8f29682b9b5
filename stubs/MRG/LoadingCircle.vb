' Stand-in for MRG.Controls.UI (the LoadingCircle "busy" spinner control and its tool-strip host):
' a control that draws its spokes and turns them while Active.
Imports System.Drawing.Drawing2D

Namespace MRG.Controls.UI
    ''' <summary>
    ''' Here InnerCircleRadius and StylePreset are only stored. Each spoke runs from half the drawn
    ''' radius to the full radius. In the MRG library, a preset other than Custom also sets the
    ''' spoke count, thickness and radii, and spokes start at InnerCircleRadius.
    ''' </summary>
    Public Class LoadingCircle
        Inherits Control

        Public Enum StylePresets
            MacOSX
            Firefox
            IE7
            Custom
        End Enum

        Private WithEvents _timer As New Timer With {.Interval = 100}
        Private _step As Integer
        Public Property Color As Color = Color.DarkGray
        Public Property OuterCircleRadius As Integer = 10
        Public Property InnerCircleRadius As Integer = 8
        Public Property NumberSpoke As Integer = 10
        Public Property SpokeThickness As Integer = 4
        Public Property StylePreset As StylePresets = StylePresets.Custom

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property RotationSpeed As Integer
            Get
                Return _timer.Interval
            End Get
            Set(value As Integer)
                If value > 0 Then _timer.Interval = value
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return _timer.Enabled
            End Get
            Set(value As Boolean)
                _timer.Enabled = value
                Invalidate()
            End Set
        End Property

        Private Sub Turn(sender As Object, e As EventArgs) Handles _timer.Tick
            _step = (_step + 1) Mod Math.Max(1, NumberSpoke)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If NumberSpoke <= 0 Then Return
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Dim c As New PointF(Width / 2.0F, Height / 2.0F)
            Dim r = Math.Min(OuterCircleRadius, Math.Min(Width, Height) \ 2)
            For i = 0 To NumberSpoke - 1
                Dim a = 2 * Math.PI * i / NumberSpoke
                Dim alpha = If(Active, 255 * (((i - _step + NumberSpoke) Mod NumberSpoke) + 1) \ NumberSpoke, 80)
                Using p As New Pen(Color.FromArgb(alpha, Color), SpokeThickness) With {.StartCap = LineCap.Round, .EndCap = LineCap.Round}
                    e.Graphics.DrawLine(p, c.X + CSng(Math.Cos(a) * r / 2), c.Y + CSng(Math.Sin(a) * r / 2), c.X + CSng(Math.Cos(a) * r), c.Y + CSng(Math.Sin(a) * r))
                End Using
            Next
        End Sub
    End Class

    Public Class LoadingCircleToolStripMenuItem
        Inherits ToolStripControlHost

        Public Sub New()
            MyBase.New(New LoadingCircle())
        End Sub

        Public ReadOnly Property LoadingCircleControl As LoadingCircle
            Get
                Return DirectCast(Control, LoadingCircle)
            End Get
        End Property
    End Class
End Namespace
