Imports System.Reflection
Imports Frohe_Weihnachten.Objects

' Runs under Xvfb. One class, so the forms are made one after another.
Public Class FormTests
    ''' <summary>
    ''' Private instance members, so the tests can reach the form's internal fields and methods
    ''' without changing its access levels.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' GetField returns Nothing for an unknown name, so a renamed field fails here with a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function GetPrivate(Target As Object, Name As String) As Object
        Return GetType(Form_Weihnachten).GetField(Name, Hidden).GetValue(Target)
    End Function

    Private Shared Sub SetBreakPoint(Form As Form_Weihnachten, BreakPoint As Integer)
        GetType(Form_Weihnachten).GetField("RandomBreakPoint", Hidden).SetValue(Form, BreakPoint)
    End Sub

    ''' <summary>A form whose timer is stopped and whose steps add a shape at the given chance of 300.</summary>
    Private Shared Function NewForm(BreakPoint As Integer) As Form_Weihnachten
        Dim Form As New Form_Weihnachten()
        ' Stopping the timer leaves DoStep as the only thing that moves shapes, which keeps the
        ' asserted positions exact.
        CType(GetPrivate(Form, "_Timer_Steps"), Timer).Enabled = False
        SetBreakPoint(Form, BreakPoint)
        Return Form
    End Function

    Private Shared Sub DoStep(Form As Form_Weihnachten)
        ' NewStep takes no arguments, so Nothing is passed as the argument array.
        GetType(Form_Weihnachten).GetMethod("NewStep", Hidden).Invoke(Form, Nothing)
    End Sub

    Private Shared Function Greeting(Y As Double, VY As Double, MaxHits As Integer) As Shape
        Return New Shape(40, Y, 3, VY, MaxHits, "Frohe Weihnachten", Color.Red, 20, FontFamily.GenericSansSerif.Name)
    End Function

    <Fact>
    Public Sub StartedProgramStaysRunning()
        Dim Exe As String = GetType(Form_Weihnachten).Assembly.Location
        ' The path is quoted so that a location containing spaces reaches mono as one argument.
        Using Program As Process = Process.Start(New ProcessStartInfo("mono", """" & Exe & """") With {.UseShellExecute = False, .RedirectStandardError = True})
            ' WaitForExit returns True only if the program ended within 4 seconds; staying alive
            ' is the pass condition, and stderr becomes the failure message.
            Dim Stopped As Boolean = Program.WaitForExit(4000)
            If Not Stopped Then Program.Kill()
            Assert.False(Stopped, Program.StandardError.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub StepsAddMoveRemoveAndPaintGreetings()
        Using Form As Form_Weihnachten = NewForm(300)
            Dim Shapes As List(Of Shape) = CType(GetPrivate(Form, "AllShapes"), List(Of Shape))
            Dim Height As Integer = Form.ClientRectangle.Height
            DoStep(Form)
            Dim Added As Shape = Assert.Single(Shapes)
            Assert.Equal("Frohe Weihnachten", Added.Text)
            ' Subtracting VY undoes the one move made in this step, giving the start height, which
            ' must lie in the top third.
            Assert.InRange(Added.Y - Added.VY, 0, Height / 3)

            ' Breakpoint 0 adds no shape, so only the two shapes added below take part.
            SetBreakPoint(Form, 0)
            Shapes.Clear()
            Dim Falling As Shape = Greeting(50, -10, 0)
            ' A greeting at 1.3 times the client height is below the client area, and the step
            ' removes it.
            Shapes.Add(Greeting(Height * 1.3, 0, 0))
            Shapes.Add(Falling)
            DoStep(Form)
            Assert.Equal(Falling, Assert.Single(Shapes))
            ' Worked numbers: X 40 plus VX 3 gives 43; VY -10 plus 6 gives -4; Y 50 plus -4 gives
            ' 46.
            Assert.Equal(43, Falling.X)
            Assert.Equal(-4, Falling.VY)
            Assert.Equal(46, Falling.Y)

            Using Picture As New Bitmap(200, 100), Canvas As Graphics = Graphics.FromImage(Picture)
                Canvas.Clear(Color.White)
                ' OnPaint is protected on Control; Invoke dispatches to the form's override.
                Dim OnPaint As MethodInfo = GetType(Control).GetMethod("OnPaint", Hidden)
                OnPaint.Invoke(Form, {New PaintEventArgs(Canvas, New Rectangle(0, 0, 200, 100))})
                Dim Drawn As Boolean = False
                ' The scanned region starts at the falling greeting's position (43, 46) and is 30
                ' rows tall, enough for size-20 text.
                For X As Integer = 43 To 199
                    For Y As Integer = 46 To 75
                        If Picture.GetPixel(X, Y).ToArgb() <> Color.White.ToArgb() Then Drawn = True
                    Next
                Next
                Assert.True(Drawn)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickClosesShownForm()
        ' No Using block, because the double click is expected to dispose the form itself.
        Dim Form As Form_Weihnachten = NewForm(0)
        Form.Show()
        ' DoEvents lets the window finish showing, and after the click it lets the close take
        ' effect.
        Application.DoEvents()
        GetType(Control).GetMethod("OnMouseDoubleClick", Hidden).Invoke(Form, {New MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0)})
        Application.DoEvents()
        Assert.True(Form.IsDisposed)
    End Sub

    <Theory>
    <InlineData(528, True)>
    <InlineData(529, False)>
    Public Sub HitsBottomCountsTextSizePlusEight(Bottom As Double, Hits As Boolean)
        ' Y 500 plus size 20 plus 8 gives 528, so a bottom of 528 counts as a hit and 529 does
        ' not.
        Assert.Equal(Hits, Greeting(500, 0, 0).HitsBottom(Bottom))
    End Sub

    ' A greeting 30 above the client bottom, falling at 4, reaches it in one step (VY 10, Y bottom - 20);
    ' with MaxHits 1 it bounces from Hits 0 and falls on from Hits 1.
    <Theory>
    <InlineData(0, -28, -8)>
    <InlineData(1, -20, 10)>
    Public Sub GreetingBouncesOnClientBottomUntilMaxHits(Hits As Integer, Y As Double, VY As Double)
        Using Form As Form_Weihnachten = NewForm(0)
            Dim Bottom As Integer = Form.ClientRectangle.Height
            Dim Falling As Shape = Greeting(Bottom - 30, 4, 1)
            Falling.Hits = Hits
            CType(GetPrivate(Form, "AllShapes"), List(Of Shape)).Add(Falling)
            DoStep(Form)
            Assert.Equal(Bottom + Y, Falling.Y)
            Assert.Equal(VY, Falling.VY)
            Assert.Equal(1, Falling.Hits)
        End Using
    End Sub
End Class
