Public Module 宿主
    ' A shown form, as a host program has, holding the control.
    Public Function 窗体(ByVal c As Control) As Form
        Dim f As New Form With {.BackColor = Color.Blue, .ClientSize = New Size(400, 200), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        f.Controls.Add(c)
        f.Show()
        Application.DoEvents()
        Return f
    End Function
End Module

Public Class mybuttonTests

    <Fact>
    Public Sub 画出椭圆按钮及其顶弧上的标题()
        Dim b As New mybutton.mybutton With {.Text = "OVALBUTTON", .Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold),
            .ForeColor = Color.Red, .椭圆色 = Color.Lime, .阴影宽 = 8, .Location = New Point(20, 20), .Size = New Size(160, 100)}
        Dim f As Form = 窗体(b)
        b.Refresh() ' a second paint, as a host's repaint brings
        Application.DoEvents()
        Dim shot As New Bitmap(160, 100)
        Using g As Graphics = Graphics.FromImage(shot)
            g.CopyFromScreen(b.PointToScreen(Point.Empty), Point.Empty, shot.Size)
        End Using
        f.Close()
        ' 椭圆色 fills the centre; the rim runs from 起始色 (white) on the left to 终止色 (black) on the right.
        Assert.Equal(Color.Lime.ToArgb, shot.GetPixel(80, 75).ToArgb)
        Assert.True(shot.GetPixel(3, 50).GetBrightness > 0.8, shot.GetPixel(3, 50).ToString)
        Assert.True(shot.GetPixel(156, 50).GetBrightness < 0.2, shot.GetPixel(156, 50).ToString)
        ' Outside the oval the form shows through.
        Assert.Equal(Color.Blue.ToArgb, shot.GetPixel(1, 1).ToArgb)
        ' The caption stands in red along the top arc, across its middle.
        Dim 红 As Integer = 0
        For x As Integer = 30 To 130
            For y As Integer = 0 To 40
                Dim c As Color = shot.GetPixel(x, y)
                If c.R > 200 And c.G < 80 And c.B < 80 Then 红 += 1
            Next
        Next
        Assert.True(红 > 100, 红.ToString)
    End Sub

    <Fact>
    Public Sub 点击只引发自己的Click一次()
        Dim b As New mybutton.mybutton With {.Size = New Size(100, 60)}
        Dim f As Form = 窗体(b)
        Dim 自己 As Integer = 0, 基类 As Integer = 0
        AddHandler b.Click, Sub(s, e) 自己 += 1
        AddHandler CType(b, Button).Click, Sub(s, e) 基类 += 1
        b.PerformClick()
        f.Close()
        Assert.Equal(1, 自己)
        Assert.Equal(0, 基类)
    End Sub

    <Fact>
    Public Sub eat_object吃掉框内颜色不同的一个控件并移到该处()
        Dim f As New Form
        Dim b As New mybutton.mybutton With {.Size = New Size(40, 40), .Location = New Point(0, 0)}
        Dim 红 As New Label With {.ForeColor = Color.Red, .Location = New Point(100, 100)}
        Dim 同色 As New Label With {.ForeColor = b.ForeColor, .Location = New Point(95, 95)}
        Dim 红2 As New Label With {.ForeColor = Color.Red, .Location = New Point(120, 120)}
        Dim 远 As New Label With {.ForeColor = Color.Red, .Location = New Point(200, 200)}
        f.Controls.AddRange(New Control() {b, 红, 同色, 红2, 远})
        ' The box is 40 x 40 around (110, 110): both red labels' corners lie in it, the far one's does not;
        ' only the first is eaten.
        b.eat_object(110, 110, f.Controls)
        Assert.True(红.IsDisposed)
        Assert.False(f.Controls.Contains(红))
        Assert.False(红2.IsDisposed)
        Assert.Equal(New Point(90, 90), b.Location)
        ' Nothing left qualifies: nothing is removed and the button stays.
        b.eat_object(200, 20, f.Controls)
        Assert.Equal(4, f.Controls.Count)
        Assert.Equal(New Point(90, 90), b.Location)
    End Sub
End Class
