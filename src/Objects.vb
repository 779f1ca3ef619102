Public Class Objects
    ''' <summary>
    ''' A shape that moves on a plane with drawable text
    ''' </summary>
    Public Class Shape
        Implements IDisposable
        Public Property X As Double ' The position of shape on X-axis
        Public Property Y As Double ' The position of shape on Y-axis
        Public Property VX As Double ' The movement speed on X-axis
        Public Property VY As Double ' The movement speed on Y-axis
        Public Property MaxHits As Integer ' Max. allowed movements on Y-axis
        ''' <summary>
        ''' Starts at 0. The form raises it on each bounce until it equals MaxHits.
        ''' </summary>
        Public Property Hits As Integer ' Performed movements on Y-axis
        Public Property Text As String ' Text to display
        Public Property TextColor As System.Drawing.Color
        Public Property TextSize As Single ' Size of text
        Public Property TextFontName As String ' Name of font

        ''' <summary>
        ''' Built once here, so later changes to TextSize or TextFontName do not change the drawn
        ''' font.
        ''' </summary>
        Private TextFont As Font ' Font to draw text

        Public Sub New(ByVal NewX As Double, _
                       ByVal NewY As Double, _
                       ByVal NewVX As Double, _
                       ByVal NewVY As Double, _
                       ByVal NewMaxHits As Integer, _
                       ByVal NewText As String, _
                       ByVal NewTextColor As Color, _
                       ByVal NewTextSize As Single, _
                       ByVal NewTextFontName As String)
            X = NewX
            Y = NewY
            VX = NewVX
            VY = NewVY
            MaxHits = NewMaxHits
            Text = NewText
            TextColor = NewTextColor
            TextSize = NewTextSize
            TextFontName = NewTextFontName
            Try
                TextFont = New Font(TextFontName, TextSize)
            Catch ex As Exception
                ' Some installed families cannot be built in regular style, and then the
                ' constructor throws. Courier New keeps the requested size.
                TextFont = New Font("Courier New", TextSize)
            End Try
        End Sub

        ''' <summary>
        ''' Checks if the shape hits the bottom of the screen
        ''' </summary>
        ''' <param name="Bottom">The y-coordinate of the bottom of the screen</param>
        Public Function HitsBottom(ByVal Bottom As Double) As Boolean
            ' Counts TextSize plus 8 pixels as the text height, e.g. Y = 500 and TextSize = 20 hit
            ' any bottom of 528 or less.
            HitsBottom = (Y + TextSize + 8 >= Bottom)
        End Function

        ''' <summary>
        ''' Draws the shape to a given graphics
        ''' </summary>
        Public Sub DrawToGraphics(ByVal g As Graphics)
            Using TextBrush As New SolidBrush(TextColor)
                g.DrawString(Text, TextFont, TextBrush, CSng(X), CSng(Y))
            End Using
        End Sub

        ''' <summary>
        ''' Releases the font when the form removes the shape
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            TextFont.Dispose()
        End Sub
    End Class
End Class
