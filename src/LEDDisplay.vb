' A dot-matrix display control keeps a 200 by 127 grid of brightness levels, and each level picks
' one of four shades of green. Each dot is painted as a small circle on a 3-pixel pitch. The
' drawing methods write levels into the grid and invalidate only the screen area they touched, so
' OnPaint redraws just the dots inside the clip rectangle. Letter shapes are 5 by 5 patterns
' loaded at construction from an embedded text resource. The grid is shared by every method and
' keeps its contents until Clear resets it to zero.
Option Strict On

Partial Public Class LEDDisplay

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Double buffering with user painting stops the flicker of many dots being redrawn one by
        ' one.
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        ' Glyphs must be loaded before DrawLetter is called, because GetMatrix only searches what
        ' is already loaded.
        InitializeMatrices()
    End Sub

    ''' <summary>
    ''' The first index is x (0 to 199) and the second is y (0 to 126); each value indexes
    ''' cDotColors.
    ''' </summary>
    Private intDots(199, 126) As Integer
    ''' <summary>
    ''' Level 0 is a dim green for unlit dots, and level 3 (Lime) is the brightest.
    ''' </summary>
    Private cDotColors() As System.Drawing.Color = {Drawing.Color.FromArgb(255, 0, 70, 0), Drawing.Color.DarkGreen, Drawing.Color.ForestGreen, Drawing.Color.Lime}

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        With e.Graphics
            .FillRectangle(Brushes.Black, e.ClipRectangle)
            For intXX As Integer = 0 To 199
                For intYY As Integer = 0 To 126
                    ' A dot is repainted only when its top-left pixel is inside the clip; for
                    ' example, dot (10, 5) sits at pixel (30, 15).
                    If e.ClipRectangle.Contains(intXX * 3, intYY * 3) Then
                        Using brDot As New SolidBrush(cDotColors(intDots(intXX, intYY)))
                            .FillEllipse(brDot, intXX * 3, intYY * 3, 2, 2)
                        End Using
                    End If
                Next
            Next
        End With
    End Sub

    Friend Sub Clear()
        For intXX As Integer = 0 To 199
            For intYY As Integer = 0 To 126
                intDots(intXX, intYY) = 0
            Next
        Next
        Invalidate()
    End Sub

    Friend Sub DrawLetter(ByVal x As Integer, ByVal y As Integer, ByVal letter As Char, Optional ByVal intensity As Integer = 3)
        Dim intRow, intColumn As Integer
        Dim cMatrix() As String = GetMatrix(letter)
        For intRow = 0 To 4
            For intColumn = 0 To 4
                ' An underscore turns a dot off and an X lights it; any other character leaves the
                ' existing dot as it is, so glyphs can overlay earlier drawing.
                If cMatrix(intRow).Chars(intColumn) = "_"c Then intDots(x + intColumn, y + intRow) = 0
                If cMatrix(intRow).Chars(intColumn) = "X"c Then intDots(x + intColumn, y + intRow) = intensity
            Next
        Next
        ' Five dots at a 3-pixel pitch span 14 pixels, so a 20-pixel square covers the whole
        ' glyph.
        Invalidate(New Rectangle(x * 3, y * 3, 20, 20))
    End Sub

    Friend Sub DrawWord(ByVal x As Integer, ByVal y As Integer, ByVal word As String, Optional ByVal intensity As Integer = 3)
        Dim cLetter As Char
        Dim intLetter As Integer
        Dim cLetters() As Char

        cLetters = word.ToCharArray()
        For intLetter = 0 To cLetters.Length - 1
            cLetter = cLetters(intLetter)
            DrawLetter(x, y, cLetter, intensity)
            ' Letters are five dots wide with no gap, so adjacent glyphs touch unless their
            ' patterns leave a blank column.
            x += 5
        Next
    End Sub

    Friend Sub DrawHorizontalLine(ByVal x1 As Integer, ByVal x2 As Integer, ByVal y As Integer, Optional ByVal intensity As Integer = 3)
        Dim intXX As Integer
        If x2 >= x1 Then
            For intXX = x1 To x2
                intDots(intXX, y) = intensity
            Next
            ' For x1 = 2 and x2 = 5 the area starts at pixel 6 and is 9 + 2 = 11 pixels wide,
            ' which covers the last 2-pixel dot.
            Invalidate(New Rectangle(x1 * 3, y * 3, ((x2 - x1) * 3) + 2, 2))
        Else
            For intXX = x2 To x1
                intDots(intXX, y) = intensity
            Next
            Invalidate(New Rectangle(x2 * 3, y * 3, ((x1 - x2) * 3) + 2, 2))
        End If
    End Sub

    Friend Sub DrawVerticalLine(ByVal x As Integer, ByVal y1 As Integer, ByVal y2 As Integer, Optional ByVal intensity As Integer = 3)
        Dim intYY As Integer
        If y2 >= y1 Then
            For intYY = y1 To y2
                intDots(x, intYY) = intensity
            Next
            ' Starting one pixel left with a width of 4 leaves a pixel of margin on each side of
            ' the 2-pixel-wide dots.
            Invalidate(New Rectangle((x * 3) - 1, y1 * 3, 4, ((y2 - y1) * 3) + 2))
        Else
            For intYY = y2 To y1
                intDots(x, intYY) = intensity
            Next
            Invalidate(New Rectangle((x * 3) - 1, y2 * 3, 4, ((y1 - y2) * 3) + 2))
        End If
    End Sub

    ''' <summary>
    ''' Width and height count steps between corner dots, so a width of 4 lights 5 dots; each corner
    ''' is written twice.
    ''' </summary>
    Friend Sub DrawRectangle(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal intensity As Integer = 3)
        DrawHorizontalLine(x, x + width, y, intensity)
        DrawHorizontalLine(x, x + width, y + height, intensity)
        DrawVerticalLine(x, y, y + height, intensity)
        DrawVerticalLine(x + width, y, y + height, intensity)
    End Sub

    Default Friend Property Dot(ByVal x As Integer, ByVal y As Integer) As Integer
        Get
            Return intDots(x, y)
        End Get
        Set(ByVal Value As Integer)
            intDots(x, y) = Value
            ' The setter repaints the whole control, not just the single dot.
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Holds the loaded glyphs in resource order; a lookup scans the list and the first match wins.
    ''' </summary>
    Private alCharacters As New ArrayList
#Region "Matrices"
    Private Structure Character
        Friend Sub New(ByVal letter As Char, ByVal matrix() As String)
            _Char = letter
            _Matrix = matrix
        End Sub
        Private _Char As Char
        Friend ReadOnly Property [Char]() As Char
            Get
                Return _Char
            End Get
        End Property
        Private _Matrix() As String
        Friend ReadOnly Property Matrix() As String()
            Get
                Return _Matrix
            End Get
        End Property
    End Structure

    Private Function GetMatrix(ByVal letter As Char) As String()
        Dim cLetter As Character
        For Each cLetter In alCharacters
            If cLetter.Char = letter Then
                Return cLetter.Matrix
            End If
        Next
        ' Characters that the resource does not define return Nothing.
        Return Nothing
    End Function

    Private Sub InitializeMatrices()
        Dim cCharacter As Character
        Dim sLine As String
        Dim srMatrices As IO.StreamReader = Nothing
        Dim cMatrix(4) As String
        Dim intLine As Integer

        ' If an exception occurs while loading, the list keeps the glyphs read before the failure.
        Try
            srMatrices = New IO.StreamReader(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Hangman.Matrices.txt"))
            sLine = srMatrices.ReadLine
            Do Until sLine Is Nothing
                ' A line ending in a colon starts a glyph; its first character is the letter, and
                ' the next five lines are its rows.
                If sLine.EndsWith(":") Then
                    ' A fresh array is made for each glyph so that every Character keeps its own
                    ' rows.
                    cMatrix = New String() {"", "", "", "", ""}
                    For intLine = 0 To 4
                        cMatrix(intLine) = srMatrices.ReadLine
                    Next
                    cCharacter = New Character(sLine.Chars(0), cMatrix)
                    alCharacters.Add(cCharacter)
                End If
                sLine = srMatrices.ReadLine
            Loop
        Catch ex As Exception
        Finally
            ' The reader is closed whether or not loading succeeded.
            If Not srMatrices Is Nothing Then srMatrices.Close()
        End Try
    End Sub
#End Region
End Class
