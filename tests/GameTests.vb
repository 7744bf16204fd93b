''' <summary>
''' One test a job of the game, each driving frmMain through its own handlers.
''' </summary>
Public Class GameTests

    ' One dot of each part of the figure, in the order UpdateHangman adds them, from the base to
    ' the right leg; none lies under the text of the end screens.
    Private Shared ReadOnly Parts() As Point = {New Point(10, 93), New Point(15, 60), New Point(55, 10), New Point(25, 28), New Point(57, 15), New Point(58, 25), New Point(53, 30), New Point(52, 53), New Point(43, 51), New Point(70, 46), New Point(49, 66), New Point(68, 66)}

    ''' <summary>
    ''' Index i of the result is the LED value under part i, so the tests can compare whole
    ''' sequences: going by their checks, 3 is bright, 2 is highlighted and 1 is dim.
    ''' </summary>
    Private Shared Function Figure(ByVal g As Game) As Integer()
        Return Parts.Select(Function(p) g.Form.ledMain(p.X, p.Y)).ToArray
    End Function

    <Fact>
    Public Sub FirstStartTellsToLoadWordsShowsThePromptAndWritesTheDefaults()
        Dim g As Game = Nothing
        ' With words Nothing no Words.txt is laid, so start-up shows one box, whose only button
        ' text is OK. The constructor has deleted Stats.txt and Options.txt, so the files read
        ' below were written by frmMain itself.
        Assert.Equal("OK", Game.Answer(DialogResult.OK, Sub() g = New Game(Nothing)))
        Using g
            Assert.True(g.Shows(30, 60, "PRESS START BUTTON TO BEGIN"))
            ' Going by the later tests, these four lines count games played, games won, guesses
            ' and right guesses.
            Assert.Equal({"0", "0", "0", "0"}, Game.Lines("Stats.txt"))
            ' Going by the options test, the lines are sounds on (-1, VB's True), minimum word
            ' length and seconds per word.
            Assert.Equal({"-1", "7", "60"}, Game.Lines("Options.txt"))

            ' A horizontal line repaints its last dot too, whichever end is given first.
            Dim repainted As New List(Of Rectangle)
            ' The checked points are the dot coordinates times three: dot 40 gives 120, dot 50
            ' gives 150 and row 20 gives 60. So both a one-dot line and a line given right to left
            ' must repaint the dot at x.
            AddHandler g.Form.ledMain.Invalidated, Sub(sender, e) repainted.Add(e.InvalidRect)
            g.Form.ledMain.DrawHorizontalLine(40, 40, 20)
            g.Form.ledMain.DrawHorizontalLine(50, 45, 20)
            Assert.True(repainted.Exists(Function(r) r.Contains(120, 60)))
            Assert.True(repainted.Exists(Function(r) r.Contains(150, 60)))
        End Using
    End Sub

    <Fact>
    Public Sub LoadingATextFileKeepsEachLongWordOnceInCapitalsAndEmptiesTheUsedList()
        Dim source As String = Path.Combine(Path.GetTempPath(), "hangman-source.txt")
        ' Both CRLF and LF end lines. With the default minimum of 7, Apple, it's and cat are
        ' dropped and the second BANANA-SPLIT is a duplicate. Zebra's reaches 7 only with its
        ' apostrophe counted, and elephant! loses its punctuation.
        File.WriteAllText(source, "Apple banana-split, BANANA-SPLIT; it's Zebra's" & vbCrLf & "elephant!" & vbLf & "Elephant cat")
        Using g As New Game("OLDWORD" & vbLf, "USEDWORD" & vbLf)
            ' The list is rebuilt from the source file, replacing OLDWORD. LoadWords then reads
            ' Words.txt back into alWords, and USEDWORD is cleared.
            g.Run("SaveWordsToFile", source, False)
            g.Run("LoadWords")
            Assert.Equal({"BANANA-SPLIT", "ZEBRA'S", "ELEPHANT"}, Game.Lines("Words.txt"))
            Assert.Equal(3, g.Field("alWords").Count)
            Assert.Equal(0, g.Field("alUsed").Count)
            Assert.Empty(Game.Lines("Used.txt"))

            ' A file that cannot be read gives an error box and changes nothing.
            Assert.Equal("OK", Game.Answer(DialogResult.OK, Sub() g.Run("SaveWordsToFile", source & ".missing", False)))
            ' The earlier list survives the failed load.
            Assert.Equal({"BANANA-SPLIT", "ZEBRA'S", "ELEPHANT"}, Game.Lines("Words.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub GuessesShowEveryPlaceOfARightLetterAndCostAGuessOnlyWhenWrong()
        Using g As New Game("ELEPHANT" & vbLf)
            g.Click("picStart")
            ' ELEPHANT has eight letters, hence eight blanks. The clock starts at the default of
            ' 60 seconds.
            Assert.True(g.Shows(105, 89, "________"))
            Assert.True(g.Shows(159, 70, "00:01:00"))

            g.Type("ET")
            ' E fills places 1 and 3 and T fills place 8. Right letters leave the 12 remaining
            ' guesses untouched.
            Assert.True(g.Shows(105, 89, "E_E____T"))
            Assert.Equal(2, g.Field("intRight"))
            Assert.Equal(12, g.Field("intRemainingGuesses"))

            g.Type("Z")
            Assert.Equal(11, g.Field("intRemainingGuesses"))

            ' Letters guessed before cost nothing.
            g.Type("EZ")
            ' Repeated E and Z are not counted, so only E, T and Z make up the three guesses.
            Assert.Equal(3, g.Field("intGuesses"))
            Assert.Equal(11, g.Field("intRemainingGuesses"))
        End Using
    End Sub

    <Fact>
    Public Sub FindingEveryLetterWinsAndSavesTheStats()
        Using g As New Game("ELEPHANT" & vbLf)
            g.Click("picStart")
            ' ELEPHANT has seven distinct letters, so six found letters still leave the game
            ' running.
            g.Type("ELPHAN")
            Assert.True(g.Field("bGameInProgress"))
            g.Type("T")
            Assert.True(g.Shows(10, 10, "CONGRATULATIONS!"))
            ' One game, one win, seven guesses, all seven right.
            Assert.Equal({"1", "1", "7", "7"}, Game.Lines("Stats.txt"))
            Assert.False(g.Field("bGameInProgress"))
        End Using
    End Sub

    <Fact>
    Public Sub TwelveWrongGuessesBuildTheFigurePartByPartThenLoseAndRevealTheWord()
        Using g As New Game("ELEPHANT" & vbLf)
            g.Click("picStart")
            For wrong As Integer = 1 To 11
                ' None of these letters is in ELEPHANT.
                g.Type("BCDFGIJKMOQ".Chars(wrong - 1))
                ' Parts reached are bright, the one just added is highlighted, the rest dim.
                Dim added As Integer = wrong
                ' After n wrong guesses, parts below index n are 3, part n is 2 and the rest are
                ' 1. For example, three misses give 3,3,3,2,1,…
                Assert.Equal(Enumerable.Range(0, 12).Select(Function(part) If(part < added, 3, If(part = added, 2, 1))), Figure(g))
            Next
            Assert.True(g.Field("bGameInProgress"))

            ' The twelfth miss ends the game. The figure drops back to dim and the word is shown
            ' in full.
            g.Type("R")
            Assert.True(g.Shows(10, 20, "YOU LOST! :-("))
            Assert.True(g.Shows(105, 89, "ELEPHANT"))
            Assert.Equal(Enumerable.Repeat(1, 12), Figure(g))
            Assert.Equal({"1", "0", "12", "0"}, Game.Lines("Stats.txt"))
            Assert.False(g.Field("bGameInProgress"))
        End Using
    End Sub

    <Fact>
    Public Sub TheCountdownLosesTheGameOneTickAfterZero()
        ' The third option line sets a five-second clock.
        Using g As New Game("ELEPHANT" & vbLf, "", "-1" & vbLf & "7" & vbLf & "5" & vbLf)
            g.Click("picStart")
            For tick As Integer = 1 To 5
                ' Ticks are invoked directly, so no real time passes.
                g.Run("tTimer_Tick", Nothing, EventArgs.Empty)
            Next
            Assert.True(g.Shows(159, 70, "00:00:00"))
            Assert.True(g.Field("bGameInProgress"))

            ' Reaching zero is not enough; only the tick after it loses.
            g.Run("tTimer_Tick", Nothing, EventArgs.Empty)
            Assert.True(g.Shows(10, 20, "YOU LOST! :-("))
            ' No guesses were made, so both guess counts stay 0.
            Assert.Equal({"1", "0", "0", "0"}, Game.Lines("Stats.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub OptionKeysStopAtTheirBounds()
        Using g As New Game("ELEPHANT" & vbLf)
            g.Click("picOptions")
            For press As Integer = 1 To 4
                ' From 7, three presses reach the floor of 4 and the fourth is ignored.
                g.Key(Keys.Subtract)
            Next
            Assert.Equal(4, g.Field("intMinWordLength"))
            For press As Integer = 1 To 17
                ' 4 plus 17 would be 21; the ceiling is 20.
                g.Key(Keys.Add)
            Next
            Assert.Equal(20, g.Field("intMinWordLength"))
            For press As Integer = 1 To 12
                ' Each press moves by 5, as the PageUp step in the next test shows. Eleven presses
                ' take 60 down to 5 and the twelfth stops there.
                g.Key(Keys.PageDown)
            Next
            Assert.Equal(5, g.Field("intSecondsPerWord"))
            Assert.True(g.Shows(125, 25, "20"))
            Assert.True(g.Shows(130, 45, "5"))

            ' Start does nothing while the options are shown.
            g.Click("picStart")
            Assert.False(g.Field("bGameInProgress"))
        End Using
    End Sub

    <Fact>
    Public Sub LeavingOptionsSavesThemAndRefiltersTheWordsForTheNextGame()
        Using g As New Game("ELEPHANT" & vbLf & "HIPPOPOTAMUS" & vbLf, "ANTELOPE" & vbLf)
            g.Click("picOptions")
            g.Key(Keys.Add)
            g.Key(Keys.Add)
            ' This gives 7 to 9 letters and 60 to 65 seconds. S turns sounds off.
            g.Key(Keys.PageUp)
            g.Key(Keys.S)
            Assert.True(g.Shows(110, 35, "FALSE"))
            g.Key(Keys.X)
            Assert.Equal({"0", "9", "65"}, Game.Lines("Options.txt"))
            ' ELEPHANT has eight letters, below the new minimum of 9. Used.txt is not refiltered,
            ' so the eight-letter ANTELOPE stays.
            Assert.Equal({"HIPPOPOTAMUS"}, Game.Lines("Words.txt"))
            Assert.Equal({"ANTELOPE"}, Game.Lines("Used.txt"))
            Assert.True(g.Shows(30, 60, "PRESS START BUTTON TO BEGIN"))

            g.Click("picStart")
            Assert.True(g.Shows(105, 89, "____________"))
            ' The clock now starts at 65 seconds.
            Assert.True(g.Shows(159, 70, "00:01:05"))
            Assert.False(g.Field("bPlaySounds"))
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheWholeFigureAndTheCredits()
        Using g As New Game("ELEPHANT" & vbLf)
            g.Click("picAbout")
            ' About shows every part bright.
            Assert.Equal(Enumerable.Repeat(3, 12), Figure(g))
            Assert.True(g.Shows(50, 100, "HANGMAN BY SAMPLEDEV"))
        End Using
    End Sub

    <Fact>
    Public Sub LeavingDuringAGameCountsItAsPlayedAndSavesTheStats()
        ' Clicking the exit picture, clicking the close label and closing the form must all give
        ' the same result.
        Dim ways() As Action(Of Game) = {Sub(g) g.Click("picExit"), Sub(g) g.Click("lblClose"), Sub(g) g.Form.Close()}
        For Each leave As Action(Of Game) In ways
            Using g As New Game("ELEPHANT" & vbLf)
                g.Click("picStart")
                g.Type("EZ")
                leave(g)
                Assert.True(g.Form.IsDisposed)
                ' One game played with no win, two guesses and one right.
                Assert.Equal({"1", "0", "2", "1"}, Game.Lines("Stats.txt"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub EverySoundIsAnEmbeddedWave()
        For Each sound As String In {"Click", "RightGuess", "WrongGuess", "GameWon", "GameLost"}
            Dim head(11) As Byte
            Using wave As Stream = GetType(frmMain).Assembly.GetManifestResourceStream("Hangman." & sound & ".wav")
                ' A WAVE file opens with RIFF at byte 0, a four-byte size and WAVE at byte 8.
                wave.Read(head, 0, 12)
            End Using
            Assert.Equal("RIFF WAVE", System.Text.Encoding.ASCII.GetString(head, 0, 4) & " " & System.Text.Encoding.ASCII.GetString(head, 8, 4))
        Next
    End Sub

    <Fact>
    Public Sub ADrawnWordStaysUsedAfterARestartUntilThePlayerTakesTheWordsAgain()
        Using g As New Game("ELEPHANT" & vbLf)
            ' The word moves to Used.txt as soon as it is drawn, so disposing mid-game keeps it
            ' there.
            g.Click("picStart")
        End Using
        Assert.Empty(Game.Lines("Words.txt"))
        Assert.Equal({"ELEPHANT"}, Game.Lines("Used.txt"))

        Using g As New Game("", "ELEPHANT" & vbLf)
            Assert.Equal(0, g.Field("alWords").Count)
            ' With no words left, Start asks a question. Answering No starts nothing.
            Assert.NotNull(Game.Answer(DialogResult.No, Sub() g.Click("picStart")))
            Assert.False(g.Field("bGameInProgress"))
            ' Yes brings the used words back and draws ELEPHANT.
            Assert.NotNull(Game.Answer(DialogResult.Yes, Sub() g.Click("picStart")))
            Assert.True(g.Field("bGameInProgress"))
            Assert.True(g.Shows(105, 89, "________"))
        End Using

        Using g As New Game("")
            ' With neither list holding a word, only an OK box appears.
            Assert.Equal("OK", Game.Answer(DialogResult.OK, Sub() g.Click("picStart")))
            Assert.False(g.Field("bGameInProgress"))
        End Using
    End Sub

    <Fact>
    Public Sub LongWordsAreShownOnTwoOrThreeLines()
        For Each word As String In {"ABCDEFGHIJKLMNOPQRST", "ABCDEFGHIJKLMNOPQRSTUVWXYZABCDEFGHIJKLMN"}
            Using g As New Game(word & vbLf)
                g.Click("picStart")
                g.Type("A")
                Dim guess As String = Regex.Replace(word, "[^A]", "_")
                ' Each line holds 18 letters and sits 7 dots lower. 20 letters give (20-1)\18 = 1,
                ' so lines of 18 and 2. 40 letters give 2, so lines of 18, 18 and 4.
                For line As Integer = 0 To (word.Length - 1) \ 18
                    Assert.True(g.Shows(105, 89 + line * 7, guess.Substring(line * 18, Math.Min(18, word.Length - line * 18))))
                Next
            End Using
        Next
    End Sub

End Class
