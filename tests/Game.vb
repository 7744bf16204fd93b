''' <summary>
''' Opens the real frmMain, as Sub Main does, after laying Words.txt and Used.txt (none when words
''' is Nothing) and Options.txt (when given) where Application.StartupPath points, and reaches its
''' private members.
''' </summary>
Friend Class Game
    Implements IDisposable

    Friend ReadOnly Form As frmMain

    Friend Sub New(ByVal words As String, Optional ByVal used As String = "", Optional ByVal options As String = Nothing)
        File.Delete(PathOf("Stats.txt"))
        File.Delete(PathOf("Options.txt"))
        File.Delete(PathOf("Words.txt"))
        File.Delete(PathOf("Used.txt"))
        If words IsNot Nothing Then
            File.WriteAllText(PathOf("Words.txt"), words)
            File.WriteAllText(PathOf("Used.txt"), used)
        End If
        If options IsNot Nothing Then File.WriteAllText(PathOf("Options.txt"), options)
        Form = New frmMain
        Form.Show()
    End Sub

    Friend Shared Function PathOf(ByVal name As String) As String
        Return Path.Combine(Application.StartupPath, name)
    End Function

    Friend Shared Function Lines(ByVal name As String) As String()
        Return File.ReadAllLines(PathOf(name))
    End Function

    Friend Function Field(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Friend Function Run(ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    Friend Sub Key(ByVal k As Keys)
        Run("frmMain_KeyUp", Form, New KeyEventArgs(k))
    End Sub

    Friend Sub Type(ByVal letters As String)
        For Each c As Char In letters
            Key(CType(AscW(c), Keys))
        Next
    End Sub

    Friend Sub Click(ByVal picture As String)
        Run(picture & "_MouseUp", Form, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Answers each message box shown while action runs with the given button, and returns the
    ''' buttons of the last one (Nothing when none was shown).
    ''' </summary>
    Friend Shared Function Answer(ByVal result As DialogResult, ByVal action As Action) As String
        Dim buttons As String = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       If Not TypeOf f Is frmMain Then
                                           buttons = String.Join(" ", From c As Control In f.Controls Select c.Text)
                                           f.DialogResult = result
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return buttons
    End Function

    ''' <summary>
    ''' True when ledMain shows text at x, y exactly as LEDDisplay.DrawWord draws it.
    ''' </summary>
    Friend Function Shows(ByVal x As Integer, ByVal y As Integer, ByVal text As String) As Boolean
        Dim expected As New LEDDisplay
        expected.DrawWord(x, y, text, 3)
        For dx As Integer = 0 To text.Length * 5 - 1
            For dy As Integer = 0 To 4
                If (expected(x + dx, y + dy) = 3) <> (Form.ledMain(x + dx, y + dy) = 3) Then Return False
            Next
        Next
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

End Class
