' A control that turns keystrokes into parameterless events. ProcessCmdKey intercepts key-down
' messages, raises the event that matches the exact key or Ctrl chord, and swallows that key, so
' the hosting form reacts through its handlers instead of the control's default behaviour.
' Unmatched keys and other messages pass to the base class. It also stores a boolean row-number
' setting exposed through 行号显示.
Partial Public Class mydatagrid

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求此调用。
        InitializeComponent()

        'InitializeComponent() 调用之后增加任何初始化代码

    End Sub

#Region "声明按键消息事件"
    ''' <summary>
    ''' Every event carries no arguments, so a handler learns only which key was pressed and must
    ''' read any row or cell state from the control itself.
    ''' </summary>
    Public Event e_F1()
    Public Event e_Ins()
    Public Event e_close()
    Public Event e_F2()
    Public Event e_cancel()
    Public Event e_PageDown()
    Public Event e_PageUp()
    Public Event e_F8()
    Public Event e_F4()
    Public Event e_Del()
    Public Event e_F6()
    Public Event e_Ecs()
    Public Event e_F9()
    Public Event e_F11()
    Public Event e_F12()
    Public Event e_enter()
    Public Event e_F7()
    Public Event e_F3()
    Public Event e_Find()
    Public Event e_save()
    Public Event e_print()
    Public Event e_F10()
    Public Event e_F5()


#End Region
    ''' <summary>
    ''' Backing field for 行号显示. It starts as False, and in this file it is only stored and returned.
    ''' </summary>
    Private 显示行号 As Boolean = False
    Public Property 行号显示() As Boolean
        Get
            Return 显示行号
        End Get
        Set(ByVal Value As Boolean)
            显示行号 = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs before the grid's own key handling. Returning True marks the key handled, so the grid's
    ''' built-in Enter, Delete, Escape and Page Up/Down behaviour never runs for the keys below. Any
    ''' other key goes to the base method, and on to the hosting form's menu shortcuts.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' 256 and 260 are the Win32 WM_KEYDOWN and WM_SYSKEYDOWN codes. F10 and Alt chords arrive
        ' as WM_SYSKEYDOWN, so without the second check the F10 case could never match.
        Dim wm_keydown As Integer = 256
        Dim wm_syskeydown As Integer = 260
        If (msg.Msg = wm_keydown) Or (msg.Msg = wm_syskeydown) Then
            ' keyData is the key code combined with modifier flags, so each case matches one exact
            ' chord. For example, Shift+F1 or Ctrl+Shift+W equals none of these values and falls
            ' through to the base call.
            Select Case keyData
                Case Keys.Insert '插入
                    RaiseEvent e_Ins()
                    Return True
                Case Keys.Delete '删除
                    RaiseEvent e_Del()
                    Return True
                Case Keys.Enter '回车
                    RaiseEvent e_enter()
                    Return True
                Case Keys.Control Or Keys.W '保存 ctrl+w
                    RaiseEvent e_save()
                    Return True
                Case Keys.Control Or Keys.F '查找 ctrl+f
                    RaiseEvent e_Find()
                    Return True
                Case Keys.Cancel
                    RaiseEvent e_cancel()
                    Return True
                Case Keys.Escape '退出
                    RaiseEvent e_Ecs()
                    Return True
                Case Keys.Control Or Keys.P '打印
                    RaiseEvent e_print()
                    Return True
                Case Keys.F1
                    RaiseEvent e_F1()
                    Return True
                Case Keys.F2
                    RaiseEvent e_F2()
                    Return True
                Case Keys.F3
                    RaiseEvent e_F3()
                    Return True
                Case Keys.F4
                    RaiseEvent e_F4()
                    Return True
                Case Keys.F5
                    RaiseEvent e_F5()
                    Return True
                Case Keys.F6
                    RaiseEvent e_F6()
                    Return True
                Case Keys.F7
                    RaiseEvent e_F7()
                    Return True
                Case Keys.F8
                    RaiseEvent e_F8()
                    Return True
                Case Keys.F9
                    RaiseEvent e_F9()
                    Return True
                Case Keys.F10
                    RaiseEvent e_F10()
                    Return True
                Case Keys.F11
                    RaiseEvent e_F11()
                    Return True
                Case Keys.F12
                    RaiseEvent e_F12()
                    Return True
                Case Keys.PageDown '下页
                    RaiseEvent e_PageDown()
                    Return True
                Case Keys.PageUp '上页
                    RaiseEvent e_PageUp()
                    Return True
            End Select

        End If
        ' Reached for key-up messages and unmatched keys. Returning the base result keeps normal
        ' handling, such as arrow-key navigation, working.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
