Public Class RotatedLabel
    Inherits Label

    ''' <summary>
    ''' The label's text is drawn rotated so it reads vertically.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        Dim gp As Pen, brush As SolidBrush
        Dim fillColor As Color
        gp = New Pen(fillColor, 0) 'control line thickness
        brush = New SolidBrush(fillColor)
        Dim fontBrush As SolidBrush = New SolidBrush(ForeColor)
        Dim h, w As Single
        h = MyBase.Size.Height
        w = MyBase.Size.Width
        pe.Graphics.DrawRectangle(gp, 0, 0, w, h)
        pe.Graphics.FillRectangle(brush, 0, 0, w, h)
        Dim x, y As Single
        x = 0 : y = h
        pe.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Dim stringSize As SizeF = pe.Graphics.MeasureString(Text, Font)
        ' Width and height of the measured text swap roles after the turn, so each is centred
        ' against the other axis. The text starts at the bottom of its centred span.
        pe.Graphics.TranslateTransform(w / 2 - stringSize.Height / 2, h / 2 + stringSize.Width / 2)
        ' A 270 degree turn makes the text read bottom to top.
        pe.Graphics.RotateTransform(270)
        pe.Graphics.DrawString(Text, Font, fontBrush, 0, 0)
        gp.Dispose()
        brush.Dispose()
        fontBrush.Dispose()
    End Sub
End Class
