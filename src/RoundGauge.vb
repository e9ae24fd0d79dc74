Imports System.Drawing.Drawing2D

''' <summary>A round gauge displaying its value in percent.</summary>
Partial Public Class RoundGauge
    Inherits UserControl

    Private _Value As Single = 0.0F

    ''' <summary>
    ''' The setter repaints only when the value actually changes.
    ''' </summary>
    Property Value As Single
        Set(NewV As Single)
            If (NewV <> _Value) Then
                _Value = NewV
                Invalidate()
            End If

        End Set
        Get
            Return _Value
        End Get
    End Property

    Property ValueFont As Font = Font

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' The control paints itself entirely, double-buffered, and repaints on resize.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or
                 ControlStyles.OptimizedDoubleBuffer, True)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Draws a dark disc, fills a pie clockwise from the top (-90°) through Value × 360 degrees,
    ''' then covers the centre with a darker disc inset 10 px, which leaves a ring. Value is a
    ''' fraction: 0.25 sweeps 90° and prints "25".
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim rc As Rectangle = Me.DisplayRectangle
        Dim gx As Graphics = e.Graphics

        Dim pencil As Integer = 10
        Dim bg As Color = Color.FromArgb(255, 50, 50, 50)
        gx.FillEllipse(New SolidBrush(bg), rc)
        gx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim rcBig = Rectangle.Inflate(rc, -5, -5)
        Dim LineColor As Color = Color.FromArgb(255, 0, 128, 255)

        gx.FillPie(New SolidBrush(LineColor), rc, -90, Value * 360)
        Dim r = Rectangle.Inflate(rc, -pencil, -pencil)

        gx.FillEllipse(New SolidBrush(Color.FromArgb(255, 30, 30, 30)), r)

        If (ValueFont IsNot Nothing) Then



            Dim sf As New StringFormat : sf.LineAlignment = StringAlignment.Near : sf.Alignment = StringAlignment.Far
            ' The number is right-aligned at fixed pixel offsets from the centre, and the "%" sign
            ' is drawn beside it.
            gx.DrawString(CInt(Value * 100), ValueFont, New SolidBrush(Me.ForeColor), New PointF(rc.Left + (rc.Width / 2) + 30, rc.Top + (rc.Height / 2) - 50), sf)
            gx.DrawString("%", New Font("Segoe UI", 20, FontStyle.Regular), New SolidBrush(Me.ForeColor), New PointF(rc.Left + (rc.Width / 2) + 50, rc.Top + (rc.Height / 2) - 12), sf)
        End If

    End Sub

End Class
