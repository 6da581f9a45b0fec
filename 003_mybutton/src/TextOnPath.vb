Imports System.Drawing.Drawing2D

''' <summary>
''' Lays TextTOP out letter by letter along the path in PathDataTOP, each letter turned to the
''' path's direction where it stands, and returns it as a bitmap with a transparent background.
''' The path's point (0, 0) lands on the bitmap's (h, h), h the font's height, so that letters
''' standing out over the path's edge stay whole.
''' </summary>
Public Class TextOnPath
    Public FontTOP As Font
    Public FillColorTOP As Color
    Public ColorTOP As Color
    Public TextTOP As String
    Public ShowPath As Boolean
    Public PathAlignTOP As PathAlign
    Public LetterSpacePercentage As Integer = 100
    Public TextPathPosition As TextPosition
    Public PathDataTOP As PathData

    Public Function TextOnPathBitmap() As Bitmap
        Dim h As Integer = FontTOP.Height
        Dim 路径 As New GraphicsPath(PathDataTOP.Points, PathDataTOP.Types)
        Dim 边界 As RectangleF = 路径.GetBounds()
        Dim bmp As New Bitmap(CInt(边界.Right) + 2 * h, CInt(边界.Bottom) + 2 * h)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TranslateTransform(h, h)
        Dim 笔 As New Pen(ColorTOP)
        Dim 刷 As New SolidBrush(FillColorTOP)
        If ShowPath Then g.DrawPath(笔, 路径)
        ' 把路径折成折线，记下每点距起点的长度
        路径.Flatten()
        Dim p() As PointF = 路径.PathPoints
        Dim 长(p.Length - 1) As Single
        For i As Integer = 1 To p.Length - 1
            长(i) = 长(i - 1) + CSng(Math.Sqrt((p(i).X - p(i - 1).X) ^ 2 + (p(i).Y - p(i - 1).Y) ^ 2))
        Next
        ' 每个字的宽度，LetterSpacePercentage 为 100 时即字体本身的间距
        Dim sf As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        Dim 宽(TextTOP.Length - 1) As Single
        Dim 总宽 As Single = 0
        For i As Integer = 0 To TextTOP.Length - 1
            宽(i) = g.MeasureString(TextTOP(i), FontTOP, PointF.Empty, sf).Width * LetterSpacePercentage / 100
            总宽 += 宽(i)
        Next
        Dim 位置 As Single = 0
        If PathAlignTOP = PathAlign.Center Then 位置 = (长(p.Length - 1) - 总宽) / 2
        Dim 字高 As Single = g.MeasureString(TextTOP, FontTOP, PointF.Empty, sf).Height
        Dim em As Single = FontTOP.SizeInPoints * g.DpiY / 72
        For i As Integer = 0 To TextTOP.Length - 1
            ' 字的中点所在的线段，超出两端时沿端线延长
            Dim d As Single = 位置 + 宽(i) / 2
            Dim j As Integer = 1
            While j < p.Length - 1 AndAlso 长(j) < d
                j += 1
            End While
            Dim t As Single = (d - 长(j - 1)) / Math.Max(长(j) - 长(j - 1), 0.0001F)
            Dim 字 As New GraphicsPath
            ' CenterPath 让字的中部落在路径上
            字.AddString(TextTOP(i), FontTOP.FontFamily, FontTOP.Style, em, New PointF(-宽(i) / 2, -字高 / 2), sf)
            Dim m As New Matrix
            m.Translate(p(j - 1).X + t * (p(j).X - p(j - 1).X), p(j - 1).Y + t * (p(j).Y - p(j - 1).Y))
            m.Rotate(CSng(Math.Atan2(p(j).Y - p(j - 1).Y, p(j).X - p(j - 1).X) * 180 / Math.PI))
            字.Transform(m)
            g.FillPath(刷, 字)
            g.DrawPath(笔, 字)
            字.Dispose()
            m.Dispose()
            位置 += 宽(i)
        Next
        g.Dispose()
        笔.Dispose()
        刷.Dispose()
        路径.Dispose()
        sf.Dispose()
        Return bmp
    End Function
End Class

Public Enum PathAlign
    Center
End Enum

Public Enum TextPosition
    CenterPath
End Enum
