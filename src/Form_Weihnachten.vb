' Animates falling, bouncing greeting texts in the window. Each 60 ms tick may spawn a shape in
' the top third with random velocity, colour, size, font and bounce limit, removes and disposes
' shapes that have fallen far below the window, then applies gravity and bounces and invalidates
' the form. The Paint handler then draws every shape in AllShapes, the list the timer and painting
' share.
Imports System.Drawing.Drawing2D

Public Class Form_Weihnachten
    Inherits System.Windows.Forms.Form

    Private WithEvents Timer_Steps As New Timer() With {.Interval = 60, .Enabled = True}

    ' Global variables
    Private Rnd As New Random()
    Private AllShapes As New List(Of Objects.Shape)
    Private FontNames As FontFamily() = FontFamily.Families
    Private Gravitation As Double = 6
    ''' <summary>
    ''' Rnd.Next(0, 300) &lt; 60 holds for 60 of 300 values, so about one tick in five adds a shape.
    ''' </summary>
    Private RandomBreakPoint As Integer = 60 ' 20%
    Private RandomMaximum As Integer = 300 '100%

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#Region "Timer"

    ''' <summary>
    ''' Performs a new drawing step
    ''' </summary>
    Private Sub NewStep() Handles Timer_Steps.Tick
        ' Add new shape
        If Rnd.Next(0, RandomMaximum) < RandomBreakPoint Then
            AllShapes.Add( _
                New Objects.Shape( _
                    Rnd.Next(0, Me.ClientRectangle.Width), _
                    Rnd.Next(0, CInt(Me.ClientRectangle.Height / 3)), _
                    Rnd.Next(-20, +21), _
                    Rnd.Next(-40, 0), _
                    Rnd.Next(0, 7), _
                    "Frohe Weihnachten", _
                    Color.FromArgb(Rnd.Next(0, 255 + 1), Rnd.Next(0, 255 + 1), Rnd.Next(0, 255 + 1)), _
                    Rnd.Next(8, 32), _
                    FontNames(Rnd.Next(0, FontNames.Length)).Name))
        End If

        ' Delete old shapes
        Dim i As Integer = 0
        Dim LastIndex As Integer = AllShapes.Count - 1
        Do While i <= LastIndex
            ' With a height of 600, a shape is removed once Y + TextSize + 8 reaches 780, so a
            ' shape with no bounces left falls past the edge before it goes.
            If AllShapes.Item(i).HitsBottom(Me.ClientRectangle.Height * 1.3) Then
                AllShapes.Item(i).Dispose()
                AllShapes.RemoveAt(i)
                ' i still advances after RemoveAt, so the shape shifted into slot i is checked on
                ' a later tick.
                LastIndex -= 1
            End If
            i += 1
        Loop

        ' Make the next step
        Dim Shape As Objects.Shape
        For Each Shape In AllShapes
            Shape.VY += Gravitation
            Shape.X += Shape.VX
            Shape.Y += Shape.VY
            If Shape.HitsBottom(Me.ClientRectangle.Height) Then
                ' Once Hits reaches MaxHits (0 to 6), the shape no longer bounces and falls out.
                If Shape.Hits < Shape.MaxHits Then
                    Shape.Hits += 1
                    ' Y + TextSize + 8 then equals the height exactly, and VY flips with damping,
                    ' e.g. 30 becomes -24.
                    Shape.Y = Me.ClientRectangle.Height - Shape.TextSize - 8
                    Shape.VY = -Shape.VY * 0.8
                End If
            End If
        Next

        ' Redraw
        Me.Invalidate()
    End Sub

#End Region

#Region "Paint"

    Private Sub PaintField(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' Draw shapes
        Dim Shape As Objects.Shape
        For Each Shape In AllShapes
            Shape.DrawToGraphics(e.Graphics)
        Next
    End Sub

    Private Sub DoClose() Handles Me.MouseDoubleClick
        Me.Close()
    End Sub

#End Region

End Class
