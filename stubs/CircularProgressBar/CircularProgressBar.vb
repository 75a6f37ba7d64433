' Stand-in for the third-party CircularProgressBar control, which no package registry serves.
' It holds only the members the launcher uses and draws each enabled bar as a ring inside the last.
Namespace CircularProgress
    Public Class Bar
        Private ReadOnly owner As Control
        Private barValue As Integer
        Private barMaximum As Integer = 100
        Private barEnabled As Boolean
        Public Property ActiveColor As Color = Color.LightSeaGreen
        Public Property BorderColor As Color = Color.Black
        Public Property FinishColor As Color = Color.LightGreen
        Public Property InactiveColor As Color = Color.LightGray
        Public Property SmoothAmount As Integer

        Friend Sub New(ByVal owner As Control)
            Me.owner = owner
        End Sub

        Public Property Enabled As Boolean
            Get
                Return barEnabled
            End Get
            Set(ByVal value As Boolean)
                barEnabled = value
                owner.Invalidate()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return barValue
            End Get
            Set(ByVal value As Integer)
                barValue = value
                owner.Invalidate()
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return barMaximum
            End Get
            Set(ByVal value As Integer)
                barMaximum = value
                owner.Invalidate()
            End Set
        End Property
    End Class

    Public Class CircularProgressBar
        Inherits Control

        Public ReadOnly Property Bar1 As Bar
        Public ReadOnly Property Bar2 As Bar
        Public ReadOnly Property Bar3 As Bar
        Public ReadOnly Property Bar4 As Bar
        Public ReadOnly Property Bar5 As Bar
        Public Property BarWidth As Integer = 6
        Public Property DisplayPercentage As Boolean
        Public Property Image As Image
        Public Property Info As String = ""
        Public Property Seperation As Integer = 3
        Public Property SmoothBars As Boolean
        Public Property TextShadowColor As Color = Color.White

        Public Sub New()
            Bar1 = New Bar(Me)
            Bar2 = New Bar(Me)
            Bar3 = New Bar(Me)
            Bar4 = New Bar(Me)
            Bar5 = New Bar(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim ring As New RectangleF(BarWidth / 2.0F, BarWidth / 2.0F, Width - BarWidth - 1, Height - BarWidth - 1)
            For Each bar As Bar In {Bar1, Bar2, Bar3, Bar4, Bar5}
                If Not bar.Enabled Then Continue For
                If ring.Width <= 0 OrElse ring.Height <= 0 Then Exit For
                Dim share As Single = If(bar.Maximum > 0, Math.Min(Math.Max(bar.Value / bar.Maximum, 0), 1), 0)
                Using back As New Pen(bar.InactiveColor, BarWidth), front As New Pen(If(share >= 1, bar.FinishColor, bar.ActiveColor), BarWidth)
                    e.Graphics.DrawEllipse(back, ring)
                    If share > 0 Then e.Graphics.DrawArc(front, ring, -90, 360 * share)
                End Using
                ring.Inflate(-(BarWidth + Seperation), -(BarWidth + Seperation))
            Next
            Dim caption As String = If(String.IsNullOrEmpty(Text), Info, Text)
            Using format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}, brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(caption, Font, brush, ClientRectangle, format)
            End Using
        End Sub
    End Class
End Namespace
