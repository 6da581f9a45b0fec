' Draws the control as nested ellipses: the window region is clipped to an oval, the rim between
' the outer and second ovals is filled with a horizontal gradient, the innermost oval is filled
' with a solid color, and the text is bent along the upper half of that oval. The color and
' rim-width fields, exposed as properties, are read by OnPaint on every paint. A click repaints,
' overlays a dashed blue oval outside the paint cycle and raises the class's own Click event.
' eat_object moves the control to a point while disposing one differently colored control found
' there.
Imports System.Drawing.Drawing2D

Public Class mybutton
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Private m_椭圆色 As Color = Color.Green
    Private mycontrol As System.Windows.Forms.Control.ControlCollection
    Private is_focus As Boolean = False
    Private m_起始色 As Color = Color.White
    Private m_终止色 As Color = Color.Black
    ''' <summary>
    ''' Rim width in pixels: OnPaint insets the inner ovals by it, and drawdash insets its oval by
    ''' it plus 3.
    ''' </summary>
    Private m_阴影宽 As Integer = 3
    Private dash_show As Boolean = False

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Public Property 控件集() As System.Windows.Forms.Control.ControlCollection
        Get
            Return mycontrol
        End Get
        Set(ByVal Value As System.Windows.Forms.Control.ControlCollection)
            mycontrol = Value
        End Set
    End Property
    Public Property 椭圆色() As Color
        Get
            Return m_椭圆色
        End Get
        Set(ByVal Value As Color)
            m_椭圆色 = Value
        End Set
    End Property
    Public Property 起始色() As Color
        Get
            Return m_起始色
        End Get
        Set(ByVal Value As Color)
            m_起始色 = Value
        End Set
    End Property
    Public Property 终止色() As Color
        Get
            Return m_终止色
        End Get
        Set(ByVal Value As Color)
            m_终止色 = Value
        End Set
    End Property
    Public Property 阴影宽() As Integer
        Get
            Return m_阴影宽
        End Get
        Set(ByVal Value As Integer)
            m_阴影宽 = Value
        End Set
    End Property
    ''' <summary>
    ''' Outlines are drawn first and the gradient rim is filled over them afterwards, so the rim
    ''' partly covers both outlines; the text is drawn last, on top.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
        Me.Visible = True

        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim rounded_rec As Rectangle
        rounded_rec = New Rectangle(0, 0, Width - 1, Height - 1)
        Dim rounded_rec2 As Rectangle
        ' Rim width m_阴影宽 insets the inner ovals. With Width 100 and a rim of 3, rec2 is 93 wide
        ' at 3 and rec3 is 91 wide at 4. The inner oval is empty unless Width and Height exceed
        ' 2·m_阴影宽 + 3.
        rounded_rec2 = New Rectangle(m_阴影宽, m_阴影宽, Width - 2 * m_阴影宽 - 1, Height - 2 * m_阴影宽 - 1)
        Dim rounded_rec3 As Rectangle
        rounded_rec3 = New Rectangle(m_阴影宽 + 1, m_阴影宽 + 1, Width - 2 * (m_阴影宽 + 1) - 1, Height - 2 * (m_阴影宽 + 1) - 1)
        Dim rounded_path As GraphicsPath
        Dim rounded_path2 As GraphicsPath
        Dim rounded_path3 As GraphicsPath

        rounded_path = New GraphicsPath
        rounded_path2 = New GraphicsPath
        rounded_path3 = New GraphicsPath
        rounded_path.AddEllipse(rounded_rec)
        rounded_path2.AddEllipse(rounded_rec2)
        rounded_path3.AddEllipse(rounded_rec3)

        Dim rounded_reg As Region
        rounded_reg = New Region(rounded_path)
        Dim old_reg As Region = Me.Region
        ' The control gets a copy because rounded_reg is cut down to the rim by Exclude below and
        ' disposed at the end; holding rounded_reg itself would clip the control to the rim. The
        ' replaced region is disposed only after the swap.
        Me.Region = rounded_reg.Clone()
        If old_reg IsNot Nothing Then old_reg.Dispose()

        Dim sml_reg As Region
        sml_reg = New Region(rounded_path2)

        Dim pen1 As Pen
        pen1 = New Pen(Color.Black, 2)

        pevent.Graphics.Clear(Me.BackColor)
        pevent.Graphics.DrawPath(pen1, rounded_path)
        pevent.Graphics.DrawPath(pen1, rounded_path2)

        Dim brush1 As New SolidBrush(m_椭圆色)
        pevent.Graphics.FillPath(brush1, rounded_path3)

        Dim lgb As LinearGradientBrush
        ' Removing the second oval leaves only the rim band, so the gradient does not cover the
        ' inner fill.
        rounded_reg.Exclude(sml_reg)
        ' The gradient spans the whole outer rectangle, so 起始色 sits at the left edge and 终止色 at
        ' the right.
        lgb = New LinearGradientBrush(rounded_rec, m_起始色, m_终止色, LinearGradientMode.Horizontal)
        pevent.Graphics.FillRegion(lgb, rounded_reg)

        drawarcstr(Me.Text, pevent.Graphics, Font, Me.ForeColor, rounded_rec3)
        rounded_path.Dispose()
        rounded_path2.Dispose()
        rounded_path3.Dispose()
        rounded_reg.Dispose()
        sml_reg.Dispose()
        pen1.Dispose()
        brush1.Dispose()
        lgb.Dispose()
    End Sub

    ''' <summary>
    ''' Points are relative to (0,0) and use only myrec2's size; the rendered bitmap is then placed
    ''' at myrec2's corner, shifted up and left by one font height.
    ''' </summary>
    Private Sub drawarcstr(ByVal text As String, ByVal mygraphics As Graphics, ByVal myfont As Font, ByVal mycolor As Color, ByVal myrec2 As Rectangle)
        Dim mypoints(99) As PointF
        Dim i As Integer
        Dim text_path As New TextOnPath
        Dim mygraphpath As New Drawing2D.GraphicsPath
        Dim x0 As Single = myrec2.Width / 2
        Dim y0 As Single = myrec2.Height / 2
        Dim base_x As Object

        ' Spacing for 100 sample points, so x runs from 0 to the whole width.
        base_x = myrec2.Width / 99

        text_path.FontTOP = myfont
        text_path.FillColorTOP = mycolor
        text_path.ColorTOP = Color.Black
        text_path.TextTOP = text
        text_path.ShowPath = True
        text_path.PathAlignTOP = PathAlign.Center
        text_path.LetterSpacePercentage = 100
        text_path.TextPathPosition = TextPosition.CenterPath

        For i = 0 To 99
            Dim x As Single
            Dim y As Single
            x = i * base_x
            ' This is the upper half of the ellipse with semi-axes x0 and y0. With a width of 91,
            ' x0 = 45.5: i = 0 gives (0, y0), i = 49 gives x ≈ 45, which is near the top (x0, 0),
            ' and i = 99 gives (91, y0).
            y = Math.Sqrt(Math.Pow(y0, 2) * (1 - (Math.Pow((x - x0), 2) / Math.Pow(x0, 2))))
            mypoints(i) = New PointF(x, y0 - y)
        Next i
        ' AddCurve fits a cardinal spline through the 100 points, so the text follows a smooth
        ' arc.
        mygraphpath.AddCurve(mypoints)
        text_path.PathDataTOP = mygraphpath.PathData
        Using text_bmp As Bitmap = text_path.TextOnPathBitmap()
            mygraphics.DrawImage(text_bmp, myrec2.X - myfont.Height, myrec2.Y - myfont.Height)
        End Using
        mygraphpath.Dispose()

    End Sub
    Protected Overloads Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
    End Sub
    ''' <summary>
    ''' MyBase.OnClick is not called, so only handlers of the Click event declared in this class
    ''' run.
    ''' </summary>
    Protected Overloads Overrides Sub OnClick(ByVal e As EventArgs)
        dash_show = True
        If dash_show = True Then
            drawdash()
        End If
        RaiseEvent Click(Me, EventArgs.Empty)
    End Sub
    Private Sub drawdash()
        ' Refresh repaints immediately, so the dashed oval lands on fresh paint; because it is not
        ' part of OnPaint, the next repaint erases it.
        Me.Refresh()
        Dim rounded_rec3 As Rectangle
        ' With Width 100 and a rim of 3, the oval starts at 6 and is 87 wide.
        rounded_rec3 = New Rectangle(m_阴影宽 + 3, m_阴影宽 + 3, Width - 2 * (m_阴影宽 + 3) - 1, Height - 2 * (m_阴影宽 + 3) - 1)
        Dim mygraphics As Graphics
        mygraphics = Me.CreateGraphics
        mygraphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim dashstyle_pen As Pen
        dashstyle_pen = New Pen(Color.Blue, 2)
        dashstyle_pen.DashStyle = Drawing2D.DashStyle.Dash
        mygraphics.DrawEllipse(dashstyle_pen, rounded_rec3)
        dashstyle_pen.Dispose()
        mygraphics.Dispose()
    End Sub
    Public Sub eat_object(ByVal x As Single, ByVal y As Single, ByVal eated_objects As System.Windows.Forms.Control.ControlCollection)
        Dim i As Object
        Dim myreg As Region
        Dim myrect As Rectangle
        ' The rectangle has this control's size and is centered on (x, y); Width / 2 is a Double,
        ' converted to Integer here.
        myrect = New Rectangle(x - Width / 2, y - Height / 2, Width, Height)
        myreg = New Region(myrect)
        For Each i In eated_objects
            ' The test uses only the other control's top-left corner. Matching ForeColor ARGB
            ' excludes same-colored controls, including this control if it is in the collection.
            If myreg.IsVisible(i.Location.X, i.Location.Y) = True And i.ForeColor.ToArgb <> Me.ForeColor.ToArgb Then
                i.Dispose()
                Me.Left = x - Width / 2
                Me.Top = y - Height / 2
                ' At most one control is taken per call. Dispose removes a control from its
                ' parent's Controls, so leaving at once also stops enumeration over a changed
                ' collection. With no match, the control does not move.
                Exit For
            End If
        Next
        myreg.Dispose()
    End Sub

    ''' <summary>
    ''' These empty overrides skip the base methods, so the DockChanged and LocationChanged events
    ''' are not raised through them.
    ''' </summary>
    Protected Overloads Overrides Sub OnDockChanged(ByVal e As EventArgs)
    End Sub
    Protected Overloads Overrides Sub OnLocationChanged(ByVal e As EventArgs)
    End Sub
End Class
