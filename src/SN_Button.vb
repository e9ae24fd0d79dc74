''' <summary>A flat button that paints its ButtonText; Click is raised by the UserControl.</summary>
Public Class SN_Button
    Inherits UserControl

    Private _ButtonText As String = ""

    Property ButtonText As String
        Set(NewText As String)
            _ButtonText = NewText
            ' Repaints so that a new label, such as the Next button's per-page text, shows at
            ' once.
            Invalidate()
        End Set
        Get
            Return _ButtonText
        End Get
    End Property

    Public Sub New()
        ' UserPaint with double buffering lets OnPaint draw the whole button without flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or
                 ControlStyles.OptimizedDoubleBuffer, True)
        BackColor = Color.FromArgb(255, 0, 128, 255)
        ForeColor = Color.White
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' A disabled button keeps its back color and only greys its text.
        Dim TextColor As Color = If(Enabled, ForeColor, Color.Gray)
        TextRenderer.DrawText(e.Graphics, ButtonText, Font, ClientRectangle, TextColor,
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub
End Class
