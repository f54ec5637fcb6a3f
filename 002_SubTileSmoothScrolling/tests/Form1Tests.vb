''' <summary>
''' Tests Form1 without real input by reaching its non-public members through reflection: protected
''' OnKeyDown, OnKeyUp and the timer's OnTick are invoked directly, and the timer1 property and
''' scrollPos and bmpScrollBuffer fields are read back. Held keys persist in the form between calls,
''' so each test's order of presses, releases and ticks fixes the expected position. The tests cover
''' the window's title, size and drawn pixels, scroll speed and clamps, cleanup on close, and Escape
''' ending a separately launched process under mono.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    'Raise an event the way the form and its timer raise it themselves
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        ' Instance Or NonPublic is what finds the protected On* handlers; e is passed as their
        ' only argument.
        target.GetType().GetMethod(method, Hidden).Invoke(target, New Object() {e})
    End Sub

    Private Shared Function TimerOf(ByVal form As Form1) As Timer
        ' timer1 is looked up as a property, not a field, so GetField would not find it.
        Return GetType(Form1).GetProperty("timer1", Hidden).GetValue(form, Nothing)
    End Function

    Private Shared Sub Tick(ByVal form As Form1, ByVal times As Integer)
        Dim timer1 As Timer = TimerOf(form)
        For i As Integer = 1 To times
            Raise(timer1, "OnTick", EventArgs.Empty)
        Next
    End Sub

    Private Shared Function ScrollPos(ByVal form As Form1) As PointF
        Return GetType(Form1).GetField("scrollPos", Hidden).GetValue(form)
    End Function

    Private Shared Function HasWhite(ByVal image As Bitmap, ByVal area As Rectangle) As Boolean
        ' Rectangle.Bottom and Right lie one past the area and the loops include them. For (0, 0,
        ' 200, 16) that scans x 0 to 200 and y 0 to 16.
        For y As Integer = area.Top To area.Bottom
            For x As Integer = area.Left To area.Right
                If image.GetPixel(x, y).ToArgb = Color.White.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    'Lets Mono take down the windows of closed forms, so only the program's window bears the title
    Public Sub Dispose() Implements IDisposable.Dispose
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub WindowOpensWithTitleAndDrawsTheBuffer()
        Using form As New Form1
            form.Show()
            ' Pumps messages for a second so the timer ticks and the buffer is drawn before its
            ' pixels are sampled.
            Dim until As Date = Date.Now.AddSeconds(1)
            Do While Date.Now < until
                Application.DoEvents()
            Loop
            Dim surface As Bitmap = CType(form.Controls(0), PictureBox).Image

            Assert.Equal("Sub-Tile Buffer", form.Text)
            Assert.Equal(New Size(816, 638), form.Size)
            Assert.Equal(Color.Gray.ToArgb, surface.GetPixel(16, 300).ToArgb)
            Assert.Equal(Color.BlueViolet.ToArgb, surface.GetPixel(48, 48).ToArgb)
            Assert.Equal(Color.White.ToArgb, surface.GetPixel(64, 48).ToArgb)
            Assert.True(HasWhite(surface, New Rectangle(0, 0, 200, 16)), "label")
            Assert.True(HasWhite(surface, New Rectangle(650, 0, 140, 28)), "scroll position")
        End Using
    End Sub

    <Fact>
    Public Sub HeldKeysScrollTwoPixelsATickWithinTheClamps()
        Using form As New Form1
            form.Show()
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.Right))
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.S))
            Tick(form, 1)
            ' Each held key moves 2 pixels per tick, so Right and S together give (-2, -2).
            Assert.Equal(New PointF(-2, -2), ScrollPos(form))
            Tick(form, 40)
            ' 41 ticks would reach -82, but both axes stop at -64.
            Assert.Equal(New PointF(-64, -64), ScrollPos(form))

            Raise(form, "OnKeyUp", New KeyEventArgs(Keys.Right))
            Raise(form, "OnKeyUp", New KeyEventArgs(Keys.S))
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.A))
            Tick(form, 1)
            ' Up and A move back toward zero by 2 each.
            Assert.Equal(New PointF(-62, -62), ScrollPos(form))

            'Opposing keys cancel; released keys stop
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.D))
            Raise(form, "OnKeyUp", New KeyEventArgs(Keys.Up))
            Tick(form, 5)
            ' A and D cancel horizontally, and with Up released nothing moves vertically, so five
            ' ticks change nothing.
            Assert.Equal(New PointF(-62, -62), ScrollPos(form))

            Raise(form, "OnKeyUp", New KeyEventArgs(Keys.D))
            Raise(form, "OnKeyDown", New KeyEventArgs(Keys.W))
            Tick(form, 40)
            ' From -62, 40 ticks of +2 would reach +18, but the upper clamp holds both axes at 0.
            Assert.Equal(New PointF(0, 0), ScrollPos(form))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingDisposesTheDrawingObjectsAndTimer()
        Dim form As New Form1
        form.Show()
        Dim surface As PictureBox = form.Controls(0)
        Dim timer1 As Timer = TimerOf(form)

        form.Close()

        Assert.True(form.IsDisposed)
        Assert.True(surface.IsDisposed)
        Assert.False(timer1.Enabled)
        ' Once the form closes, reading Width of the disposed buffer bitmap is expected to throw.
        Assert.Throws(Of ArgumentException)(Function() CType(GetType(Form1).GetField("bmpScrollBuffer", Hidden).GetValue(form), Bitmap).Width)
    End Sub

    <Fact>
    Public Sub ReleasingEscapeEndsTheProgram()
        ' Quoting the path keeps spaces in it from splitting the argument.
        Dim program As Process = Process.Start("mono", """" & GetType(Form1).Assembly.Location & """")
        Try
            ' xdotool waits for the visible window with this title, sleeps a second, then sends
            ' Escape to it.
            Process.Start("xdotool", "search --sync --onlyvisible --name ""Sub-Tile Buffer"" sleep 1 key --window %1 Escape").WaitForExit(20000)
            Assert.True(program.WaitForExit(10000), "still running after Escape")
        Finally
            ' Kills a program that ignored Escape so no process outlives the test.
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

End Class
