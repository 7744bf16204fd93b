' Runs a hangman game drawn on the ledMain display. A word is drawn at random from an unused list,
' the player guesses letters with the keyboard against a per-word countdown, and each wrong guess
' adds one of twelve gallows and figure stages. All methods share the fields below: the word
' lists, the current word and its masked guess, the remaining guesses and time, and running stats.
' Options, stats and both word lists live in text files beside the executable, so each Save method
' must write the line order its Load method reads. Picture boxes act as buttons, and KeyUp drives
' both the options screen and letter guessing.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

Public Class frmMain

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on tTimer_Tick follows whichever Timer instance is
    ''' assigned here, including the fresh one built after a lost game.
    ''' </summary>
    Private WithEvents tTimer As System.Windows.Forms.Timer

#Region " Variables and Constants "

    ' Valid letters
    Private Const sValidLetters As String = "QWERTYUIOPASDFGHJKLZXCVBNM"

    ' Holds previously guessed letters for current word
    Private sGuessedLetters As String = ""

    ' Holds remaining guesses for current word
    Private intRemainingGuesses As Integer = 12

    ' Holds stats
    Private intPlayed As Integer = 0
    ''' <summary>
    ''' Played, won, guesses and right guesses are the only stats persisted, in that line order, in
    ''' Stats.txt; lost and wrong are derived from them when drawn.
    ''' </summary>
    Private intWon As Integer = 0
    ''' <summary>
    ''' Counts every letter guessed, right or wrong, across all games.
    ''' </summary>
    Private intGuesses As Integer = 0
    ''' <summary>
    ''' Counts right letters, not occurrences: guessing T in LETTER adds 1 here even though two
    ''' positions are revealed.
    ''' </summary>
    Private intRight As Integer = 0

    ' Holds options
    Private intMinWordLength As Integer = 7
    ''' <summary>
    ''' Only read when a game-level sound is about to play; the options screen toggles it with the S
    ''' key.
    ''' </summary>
    Private bPlaySounds As Boolean = True
    ''' <summary>
    ''' Counts down the remaining time. It is rebuilt from intSecondsPerWord on load, in NewGame
    ''' and after each finished game.
    ''' </summary>
    Private tsRemaining As TimeSpan
    ''' <summary>
    ''' Seconds allowed per word, changed in steps of 5 with PageUp and PageDown and saved as the
    ''' third line of Options.txt.
    ''' </summary>
    Private intSecondsPerWord As Integer = 60

    ' Holds arraylists for words
    Private alWords As New ArrayList
    ''' <summary>
    ''' Words already played. Together with alWords they form the whole loaded vocabulary, and both
    ''' are rewritten to Words.txt and Used.txt after every draw.
    ''' </summary>
    Private alUsed As New ArrayList

    ' Random number generator for words
    Private rndWords As New Random

    ' Holds the current word
    Private sCurrentWord As String = ""

    ' Holds current guess in the form of ____T__
    Private sCurrentGuess As String = ""

    ' Holds state flags
    Private bGameInProgress As Boolean = False
    ''' <summary>
    ''' Set while the options screen is up, so Start is refused and KeyUp routes keys to the option
    ''' settings.
    ''' </summary>
    Private bShowingOptions As Boolean = False

    ' Sound play constant
    Private Const SND_ASYNC As Int32 = 1
    ''' <summary>
    ''' Standard winmm flags: SND_ASYNC returns at once while the sound plays, and SND_MEMORY makes
    ''' the first argument a WAV image in memory, not a file name.
    ''' </summary>
    Private Const SND_MEMORY As Int32 = 4
    ' Pins the WAV image that an asynchronous PlaySound is still reading
    Private hSound As System.Runtime.InteropServices.GCHandle

#End Region

#Region " PlaySound "

    ''' <summary>
    ''' Passing a Byte array here lets PlaySound receive the in-memory WAV image. VB chooses between
    ''' this and the one-string PlaySound overload below by the argument list.
    ''' </summary>
    Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal data As Byte(), ByVal hMod As IntPtr, ByVal dwFlags As Int32) As Boolean

#End Region

#Region " Main Startup Subs "

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for the message loop and for common dialogs
    ''' such as the OpenFileDialog used by LoadTextfile.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region " Form Load "

    ''' <summary>
    ''' LoadOptions must run before the timer block, because tsRemaining is built from
    ''' intSecondsPerWord. LoadStats and LoadOptions create their files on first run.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Init screen
        InitScreen()

        ' Load stats
        LoadStats()

        ' Load Options
        LoadOptions()

        ' Load Words
        LoadWords()

        ' Init timer
        tsRemaining = New TimeSpan(0, 0, intSecondsPerWord)
        ' The timer is created stopped; NewGame starts it once a word has been drawn.
        tTimer = New Timer
        ' One tick per second, matching the one-second step that tTimer_Tick takes off
        ' tsRemaining.
        tTimer.Interval = 1000

    End Sub

    Private Sub InitScreen()
        ' Init screen
        ledMain.Clear()
        ' Intensity 3 is the level used for all normal text in this form.
        ledMain.DrawWord(30, 60, "PRESS START BUTTON TO BEGIN", 3)
        ' Frames the start prompt just outside the text drawn at (30, 60).
        ledMain.DrawRectangle(28, 58, 137, 8, 2)
    End Sub

#End Region

#Region " Main Game Subs "

    ''' <summary>
    ''' Starts a round: rereads options, draws a word, then resets the per-word state and redraws
    ''' every panel before starting the countdown. If no word can be had, it leaves the screen and
    ''' buttons untouched.
    ''' </summary>
    Private Sub NewGame()

        ' Refresh Options
        LoadOptions()
        ' Rebuilt after LoadOptions so a changed time per word takes effect for this round.
        tsRemaining = New TimeSpan(0, 0, intSecondsPerWord)

        ' Get next word
        If GetNextWord() = False Then Exit Sub

        ' Set flags
        ledMain.Clear()
        ' Buttons are shown disabled for the whole round; the mouse handlers also check
        ' bGameInProgress.
        ChangeButtonStates(False)
        bGameInProgress = True

        ' Set stats
        sGuessedLetters = ""
        ' Called after sGuessedLetters is cleared so every letter is redrawn as available.
        UpdateRemainingLetters()
        ' Must be 12 before UpdateHangman, whose Case Else draws only the first stage for 12.
        intRemainingGuesses = 12

        ' Start game
        UpdateHangman()
        UpdateWordDisplay()
        DrawStatsLabels()
        UpdateStats()
        UpdateTime()

        ' Start Timer
        tTimer.Start()

    End Sub

    ''' <summary>
    ''' Reveals every position of a right letter in sCurrentGuess or costs one guess for a wrong
    ''' one, then updates stats and display and checks for the end. KeyUp only passes uppercase A to
    ''' Z letters not yet in sGuessedLetters.
    ''' </summary>
    Private Sub GuessLetter(ByVal letter As Char)

        ' Words are stored uppercased and letters come from key codes as uppercase, so a plain
        ' case-sensitive search is enough.
        If sCurrentWord.IndexOf(letter) > -1 Then

            ' Guessed right
            If bPlaySounds = True Then PlaySound("RightGuess")

            ' Letter is in word
            Dim i As Integer = sCurrentWord.IndexOf(letter)
            ' Walks each occurrence left to right. For LETTER and T: i = 2 is revealed, the next
            ' search finds 3, and the search from 4 returns -1, ending the loop with __TT__.
            While i > -1
                ' When the hit is the final character there is nothing after it to keep and no
                ' later occurrence to look for.
                If i <> sCurrentWord.Length - 1 Then
                    ' Normal add into guess string
                    sCurrentGuess = sCurrentGuess.Substring(0, i) + letter.ToString + sCurrentGuess.Substring(i + 1)
                    ' Look for the next occurrence of the letter
                    i = sCurrentWord.IndexOf(letter, i + 1)
                Else
                    ' This was the last character in the guess
                    sCurrentGuess = sCurrentGuess.Substring(0, i) + letter.ToString
                    ' Ends the loop directly, since no occurrence can lie beyond the last
                    ' character.
                    i = -1 ' Exit of while loop
                End If
            End While

            ' Counted once per guess, regardless of how many positions were filled.
            intRight += 1

        Else

            ' Guessed wrong
            If bPlaySounds = True Then PlaySound("WrongGuess")

            ' Letter is not in word
            intRemainingGuesses -= 1

            ' Update diagram
            UpdateHangman()

        End If

        ' Update stats
        sGuessedLetters += letter
        ' Counted for both outcomes, so wrong guesses shown on screen are intGuesses minus
        ' intRight.
        intGuesses += 1
        ' Stats are drawn here but saved only when a game ends or the form closes.
        UpdateStats()

        ' Update screen
        UpdateWordDisplay()
        ' Redraws the keyboard so the letter just guessed shows at the dimmer level.
        UpdateRemainingLetters()

        ' Check if game is over
        CheckForGameEnd()

    End Sub

    ''' <summary>
    ''' Ends the round on zero guesses left or a fully revealed word. The loss test runs first, so a
    ''' timeout that zeroes the guesses always counts as a loss. Both branches count the game, save
    ''' stats and reset the countdown for the next round.
    ''' </summary>
    Private Sub CheckForGameEnd()

        ' Reached by twelve wrong guesses or by tTimer_Tick forcing the count to zero when time
        ' runs out.
        If intRemainingGuesses = 0 Then

            ' Set flags
            tTimer.Stop()

            ' Update labels
            DrawGameOverScreen()

            ' Update stats
            intPlayed += 1
            ' Lost is shown as played minus won, so only intPlayed needs to change on a loss.
            UpdateStats()
            ' Stats go to disk straight away so a finished game survives a crash or a forced exit.
            SaveStats()

            ' Set flags
            LoadOptions()
            ' Resets the countdown display value for the next round with the options as now saved.
            tsRemaining = New TimeSpan(0, 0, intSecondsPerWord)
            ' A new Timer instance replaces the stopped one; because the field is WithEvents, its
            ' Tick is wired to tTimer_Tick again.
            tTimer = New Timer
            tTimer.Interval = 1000
            ' Cleared last, after the screen and stats are settled, so buttons and keys work again
            ' only for the next round.
            bGameInProgress = False
            ' Restores the normal button images that NewGame replaced with the disabled ones.
            ChangeButtonStates(True)

        ElseIf sCurrentGuess = sCurrentWord Then

            ' Set flags
            tTimer.Stop()

            ' Update labels
            DrawGameWonScreen()

            ' Update stats
            intPlayed += 1
            ' Both counters rise on a win, so lost stays played minus won.
            intWon += 1
            ' Redraws the counters before the saved values are written to disk.
            UpdateStats()
            ' The win is written to Stats.txt at once, as on a loss.
            SaveStats()

            ' Set flags
            LoadOptions()
            ' Same reset as the loss branch so the next Start begins with a full time budget.
            tsRemaining = New TimeSpan(0, 0, intSecondsPerWord)
            ' The existing timer is kept here; it was stopped above and NewGame starts it again.
            tTimer.Interval = 1000
            ' From here KeyUp ignores letter keys until NewGame sets the flag again.
            bGameInProgress = False
            ' Buttons return to their normal images, ready for the next round.
            ChangeButtonStates(True)

        End If

    End Sub

    ''' <summary>
    ''' Returns True after moving a random word from alWords to alUsed, saving both lists and
    ''' building its masked template; returns False if there are no words or the player declines to
    ''' reuse the played ones.
    ''' </summary>
    Private Function GetNextWord() As Boolean

        ' Check if alWords is empty, if it is ask to use alUsed or cancel startup
        If alWords.Count = 0 AndAlso alUsed.Count = 0 Then
            ' Both lists empty means nothing was ever loaded, or the word files were missing when
            ' LoadWords ran.
            MessageBox.Show("There are no words loaded in memory! Please use the 'Load' button to load a textfile first.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' NewGame exits without changing the screen or flags.
            Return False
        ElseIf alWords.Count = 0 AndAlso alUsed.Count > 0 Then
            ' Only reached when every loaded word has been played at least once since the lists
            ' were last reset.
            If MessageBox.Show("All different words have been used. Do you want to use the words in memory again?", "Hangman", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Moves every played word back so the recursive call below finds a nonempty
                ' alWords and takes the drawing branch.
                alWords.AddRange(alUsed)
                ' Emptied so the same words are not counted twice in the used total.
                alUsed.Clear()
                ' Recursion depth is at most one, since alWords now holds at least one word.
                Return GetNextWord()
            Else
                ' Declining keeps both lists as they are, so the prompt returns on the next Start.
                Return False
            End If
        Else

            ' Get a random number, based on length of arraylist
            Randomize(Now.Ticks)
            ' The upper bound of Next is exclusive, so for 10 words i falls in 0 to 9, a valid
            ' index.
            Dim i As Integer = rndWords.Next(0, alWords.Count)

            ' Get the random word
            Dim sWord As String = CStr(alWords.Item(i))

            ' Add the word to the list of used words and remove it from the previous list
            ' Then save to file
            alWords.Remove(sWord)
            ' Moved to the used list so it is not drawn again until the lists are recycled.
            alUsed.Add(sWord)
            ' Both files are rewritten on every draw, so the used and unused split survives a
            ' restart.
            SaveWords()

            ' Set current word
            sCurrentWord = sWord

            ' Build guess label for new word
            sCurrentGuess = ""
            ' Builds a mask of the same length as the word. Example: DON'T becomes ___'_, and
            ' STOP-ME becomes ____-__.
            For Each c As Char In sCurrentWord.ToCharArray
                ' Only A to Z can be guessed through KeyUp, so hyphens and apostrophes must be
                ' shown from the start or the word could never be completed.
                Select Case c
                    ' These are the only non-letters the import regex lets into a word.
                    Case "-"c, "'"c
                        ' If the template contains a special character, display that
                        sCurrentGuess += c
                    ' Every other character, in practice a letter, starts hidden.
                    Case Else
                        ' Regular character, put an underscore
                        sCurrentGuess += "_"
                End Select
            Next

            ' Ready for new game
            Return True

        End If

    End Function

#End Region

#Region " Main Display Subs "

    ''' <summary>
    ''' Redraws the 26 letters as a QWERTY keyboard: rows start at Q, A and Z with x of 20, 22 and
    ''' 25 and y of 105, 111 and 117, and each key is 6 pixels right of the last. Example: W is at
    ''' (26, 105). Guessed letters are drawn at level 2, others at 3.
    ''' </summary>
    Private Sub UpdateRemainingLetters()
        Dim intX As Integer = 20
        Dim intY As Integer = 105
        For Each chr As Char In sValidLetters.ToCharArray
            ' A and Z begin the second and third rows, so x is reset to the row's indent and y
            ' moves down 6.
            If chr = "A"c Then intX = 22 : intY = 111
            If chr = "Z"c Then intX = 25 : intY = 117
            ' A letter counts as used as soon as it is guessed, whether or not it was in the word.
            If sGuessedLetters.IndexOf(chr) > -1 Then
                ' Letter has been guessed
                ledMain.DrawLetter(intX, intY, chr, 2)
            Else
                ' Letter is available
                ledMain.DrawLetter(intX, intY, chr, 3)
            End If
            ' Six-pixel pitch per letter on the same row.
            intX += 6
        Next
    End Sub

    ''' <summary>
    ''' Wraps the masked word at 18 characters a line, 7 pixels apart, in up to three lines starting
    ''' at (105, 89). Example: a 25-character guess draws characters 0 to 17 on the first line and
    ''' 18 to 24 on the second.
    ''' </summary>
    Private Sub UpdateWordDisplay()
        ' Lengths 1 to 18 fit on one line.
        If sCurrentGuess.Length < 19 Then
            ' One line can fit the current guess
            ledMain.DrawWord(105, 89, sCurrentGuess, 3)
        ElseIf sCurrentGuess.Length < 37 Then
            ' Two lines are necessary
            ledMain.DrawWord(105, 89, sCurrentGuess.Substring(0, 18), 3)
            ' Lengths 19 to 36 give a second line starting at index 18.
            ledMain.DrawWord(105, 96, sCurrentGuess.Substring(18), 3)
        ElseIf sCurrentGuess.Length < 55 Then
            ' Three lines are necessary
            ledMain.DrawWord(105, 89, sCurrentGuess.Substring(0, 18), 3)
            ' Lengths 37 to 54 give a middle line of exactly 18 and a third line from index 36.
            ledMain.DrawWord(105, 96, sCurrentGuess.Substring(18, 18), 3)
            ' Third line starts at y 103, seven pixels under the second.
            ledMain.DrawWord(105, 103, sCurrentGuess.Substring(36), 3)
        Else
            ' More than 54 characters, just skip this word
            MessageBox.Show("The current word is longer than 54 characters! Moving on to the next word.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Draws the fixed labels once per round; UpdateStats writes only the numbers beside them, so
    ''' the labels need not be redrawn on every guess.
    ''' </summary>
    Private Sub DrawStatsLabels()

        ' Number of times played
        ledMain.DrawWord(105, 4, "PLAYED :", 3)

        ' Number of times won
        ledMain.DrawWord(105, 10, "WON    :", 3)

        ' Number of times lost
        ledMain.DrawWord(105, 16, "LOST   :", 3)

        ' Number of guesses
        ledMain.DrawWord(105, 28, "GUESSES:", 3)

        ' Number of right guesses
        ledMain.DrawWord(105, 34, "RIGHT  :", 3)

        ' Number of wrong guesses
        ledMain.DrawWord(105, 40, "WRONG  :", 3)

        ' Number of unused words
        ledMain.DrawWord(105, 52, "WORDS  :", 3)

        ' Number of used words
        ledMain.DrawWord(105, 58, "USED   :", 3)

        ' Time spent
        ledMain.DrawWord(105, 70, "TIME   :", 3)

    End Sub

    ''' <summary>
    ''' Right-aligns each counter so its last digit ends near x 199, at 5 pixels per character.
    ''' Example: 42 is 2 characters, so it starts at 199 - 10 = 189. Lost and wrong are computed on
    ''' the fly as differences.
    ''' </summary>
    Private Sub UpdateStats()

        ' Number of times played
        ledMain.DrawWord(199 - (intPlayed.ToString.Length * 5), 4, intPlayed.ToString, 3)

        ' Number of times won
        ledMain.DrawWord(199 - (intWon.ToString.Length * 5), 10, intWon.ToString, 3)

        ' Number of times lost
        ledMain.DrawWord(199 - ((intPlayed - intWon).ToString.Length * 5), 16, (intPlayed - intWon).ToString, 3)

        ' Number of guesses
        ledMain.DrawWord(199 - (intGuesses.ToString.Length * 5), 28, intGuesses.ToString, 3)

        ' Number of correct guesses
        ledMain.DrawWord(199 - (intRight.ToString.Length * 5), 34, intRight.ToString, 3)

        ' Number of incorrect guesses
        ledMain.DrawWord(199 - ((intGuesses - intRight).ToString.Length * 5), 40, (intGuesses - intRight).ToString, 3)

        ' Number of unused words
        ledMain.DrawWord(199 - (alWords.Count.ToString.Length * 5), 52, alWords.Count.ToString, 3)

        ' Number of used words
        ledMain.DrawWord(199 - (alUsed.Count.ToString.Length * 5), 58, alUsed.Count.ToString, 3)

    End Sub

#End Region

#Region " Timer Subs "

    ''' <summary>
    ''' Counts down one second per tick. When the remaining time is already zero, the next tick
    ''' forces a loss, so a 60-second budget ends on the 61st tick.
    ''' </summary>
    Private Sub tTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tTimer.Tick

        ' Checked before subtracting so the display reaches 00:00:00 before the loss screen.
        If tsRemaining.TotalSeconds = 0 Then
            ' Stopped here so no further tick arrives while CheckForGameEnd draws the loss.
            tTimer.Stop()
            ' Zeroing the guesses reuses the normal loss path in CheckForGameEnd.
            intRemainingGuesses = 0
            CheckForGameEnd()
        Else
            ' Takes one second off the remaining time to match the 1000 ms interval.
            tsRemaining = tsRemaining.Subtract(New TimeSpan(0, 0, 1))
            ' Redraws the clock after every subtraction, so the display follows the countdown.
            UpdateTime()
        End If

    End Sub

    ''' <summary>
    ''' Formats the remaining time as HH:MM:SS; the escaped colon in each custom format is a
    ''' literal. Example: 90 seconds gives 00:01:30.
    ''' </summary>
    Private Sub UpdateTime()
        ' Each part is zero-padded to two digits, so the string length is fixed at 8 characters.
        Dim sTime As String = Format(tsRemaining.Hours, "00\:") + Format(tsRemaining.Minutes, "00\:") + Format(tsRemaining.Seconds, "00")

        ' Time remaining
        ledMain.DrawWord(159, 70, sTime, 3)
    End Sub

#End Region

#Region " Game Over Drawing "

    ''' <summary>
    ''' Reached only from the loss branch of CheckForGameEnd.
    ''' </summary>
    Private Sub DrawGameOverScreen()
        If bPlaySounds = True Then PlaySound("GameLost")
        ' Draw full hangman
        DrawHangmanFully(1)

        ' Draw text
        ledMain.DrawWord(10, 10, "TOO BAD!", 3)
        ' Shown with the figure drawn at the faintest level behind it.
        ledMain.DrawWord(10, 20, "YOU LOST! :-(", 3)
        ' Start works again because CheckForGameEnd clears bGameInProgress after this screen is
        ' drawn.
        ledMain.DrawWord(10, 40, "PRESS START TO", 3)
        ' Text at y 40 and 46, six pixels apart like the other line pairs.
        ledMain.DrawWord(10, 46, "PLAY AGAIN", 3)

        ' Update word display
        sCurrentGuess = sCurrentWord
        ' sCurrentGuess is set to the full word first, so this reveals the answer.
        UpdateWordDisplay()
    End Sub

    ''' <summary>
    ''' Reached only from the win branch of CheckForGameEnd.
    ''' </summary>
    Private Sub DrawGameWonScreen()
        If bPlaySounds = True Then PlaySound("GameWon")
        ' Draw full hangman
        DrawHangmanFully(1)

        ' Draw text
        ledMain.DrawWord(10, 10, "CONGRATULATIONS!", 3)
        ' Same layout as the loss screen; only the wording differs.
        ledMain.DrawWord(10, 20, "YOU WON! :-)", 3)
        ' The same restart hint is shown after both outcomes.
        ledMain.DrawWord(10, 40, "PRESS START TO", 3)
        ' Second line of the hint, six pixels below.
        ledMain.DrawWord(10, 46, "PLAY AGAIN", 3)
    End Sub

#End Region

#Region " About Screen Draw "

    ''' <summary>
    ''' Clears the display and shows the complete figure at full level with three credit lines under
    ''' it.
    ''' </summary>
    Private Sub DrawAboutScreen()
        ' Clears any game or options drawing first.
        ledMain.Clear()
        ' The full figure at level 3 sits above the text lines.
        DrawHangmanFully(3)
        ' First credit line, at y 100.
        ledMain.DrawWord(50, 100, "HANGMAN BY SAMPLEDEV", 3)
        ' Second credit line, at y 106.
        ledMain.DrawWord(40, 106, "(C) 2007 JANE SAMPLE", 3)
        ' Third credit line, at y 112.
        ledMain.DrawWord(20, 112, "CODED FOR WWW.GAMES.EXAMPLE", 3)
    End Sub

#End Region

#Region " Options Screen Draw "

    ''' <summary>
    ''' Draws the options screen and raises bShowingOptions. KeyUp redraws it after every change and
    ''' the X key leaves it.
    ''' </summary>
    Private Sub DrawOptionsScreen()

        ' Raised before drawing so KeyUp begins routing keys to the options at once.
        bShowingOptions = True
        ' Buttons show as disabled; Start also refuses clicks while this flag is set.
        ChangeButtonStates(False)

        ' Clears the display before the full redraw, since this is called after every option
        ' change.
        ledMain.Clear()
        ' The screen heading.
        ledMain.DrawWord(10, 10, "OPTIONS", 3)
        ' Frames the heading just outside its text.
        ledMain.DrawRectangle(8, 8, 37, 8, 3)

        ' Labels are drawn at a fixed x; their values are placed by the next three lines.
        ledMain.DrawWord(10, 25, "MIN. WORD LENGTH :", 3)
        ' The sound setting is shown as TRUE or FALSE.
        ledMain.DrawWord(10, 35, "PLAY SOUNDS      :", 3)
        ' The timer setting is shown in seconds.
        ledMain.DrawWord(10, 45, "TIME PER WORD    :", 3)

        ' Values end near x 135 at 5 pixels per character. Example: 7 starts at 130, 20 at 125.
        ledMain.DrawWord(135 - (intMinWordLength.ToString.Length * 5), 25, intMinWordLength.ToString, 3)
        ' Boolean.ToString gives True or False. Its length places the text, then it is uppercased,
        ' so FALSE starts at 135 - 25 = 110.
        ledMain.DrawWord(135 - (bPlaySounds.ToString.Length * 5), 35, bPlaySounds.ToString.ToUpper, 3)
        ' The seconds value is right-aligned the same way.
        ledMain.DrawWord(135 - (intSecondsPerWord.ToString.Length * 5), 45, intSecondsPerWord.ToString, 3)

        ' Help lines for the keys that KeyUp handles while bShowingOptions is set.
        ledMain.DrawWord(10, 60, "PRESS + OR - TO SET THE WORD LENGTH", 3)
        ' S flips bPlaySounds.
        ledMain.DrawWord(10, 70, "PRESS S TO TOGGLE SOUND ON OR OFF", 3)
        ' PageUp and PageDown change the seconds per word in steps of 5.
        ledMain.DrawWord(10, 80, "PRESS PGUP OR PGDN TO SET THE TIMER", 3)
        ' X also reprocesses Words.txt with the current minimum length.
        ledMain.DrawWord(10, 90, "PRESS X TO EXIT THIS SCREEN", 3)
    End Sub

#End Region

#Region " Hangman Drawing "

    ''' <summary>
    ''' Draws all twelve parts at one level. Callers draw the full figure first, then overdraw
    ''' single parts at other levels.
    ''' </summary>
    Private Sub DrawHangmanFully(ByVal intensity As Integer)
        ' Gallows parts first, the figure after, as in UpdateHangman.
        DrawHangmanBottom(intensity)
        ' The left post.
        DrawHangmanLeft(intensity)
        ' The top beam.
        DrawHangmanTop(intensity)
        ' The diagonal brace.
        DrawHangmanConnection(intensity)
        ' The short drop from the beam.
        DrawHangmanRight(intensity)
        ' The rope.
        DrawHangmanNoose(intensity)
        ' The first figure part.
        DrawHangmanFace(intensity)
        ' The body.
        DrawHangmanBody(intensity)
        ' The left arm.
        DrawHangmanLeftArm(intensity)
        ' The right arm.
        DrawHangmanRightArm(intensity)
        ' The left leg.
        DrawHangmanLeftLeg(intensity)
        ' The last figure part.
        DrawHangmanRightLeg(intensity)
    End Sub

    ''' <summary>
    ''' Shows progress by level: parts already earned at 3, the part just added at 2, and parts
    ''' still to come at 1. Example: with 6 left, the gallows and earlier parts are at 3, the face
    ''' at 2 and body, arms and legs at 1.
    ''' </summary>
    Private Sub UpdateHangman()

        ' Steps
        Select Case intRemainingGuesses
            ' All twelve stages used.
            Case 0 ' Death
                ' Every part at full level.
                DrawHangmanFully(3)
            ' One guess left: the right leg is the newest part.
            Case 1 ' Right leg
                DrawHangmanFully(3)
                DrawHangmanRightLeg(2)
            ' Two left: the left leg is newest and the right leg still to come.
            Case 2 ' Left leg
                DrawHangmanFully(3)
                DrawHangmanRightLeg(1)
                DrawHangmanLeftLeg(2)
            ' Three left: the right arm is newest.
            Case 3 ' Right arm
                DrawHangmanFully(3)
                DrawHangmanRightLeg(1)
                DrawHangmanLeftLeg(1)
                DrawHangmanRightArm(2)
            ' Four left: the left arm is newest.
            Case 4 ' Left arm
                DrawHangmanFully(3)
                DrawHangmanRightLeg(1)
                DrawHangmanLeftLeg(1)
                DrawHangmanRightArm(1)
                DrawHangmanLeftArm(2)
            ' Five left: the body is newest.
            Case 5 ' Body
                DrawHangmanFully(3)
                DrawHangmanRightLeg(1)
                DrawHangmanLeftLeg(1)
                DrawHangmanRightArm(1)
                DrawHangmanLeftArm(1)
                DrawHangmanBody(2)
            ' Six left: the face is newest.
            Case 6 ' Face
                DrawHangmanFully(3)
                DrawHangmanRightLeg(1)
                DrawHangmanLeftLeg(1)
                DrawHangmanRightArm(1)
                DrawHangmanLeftArm(1)
                DrawHangmanBody(1)
                DrawHangmanFace(2)
            ' Seven left: the noose is newest and the figure is entirely faint.
            Case 7 ' Noose
                ' Faint base first, then the earned gallows parts at full level.
                DrawHangmanFully(1)
                DrawHangmanBottom(3)
                DrawHangmanLeft(3)
                DrawHangmanTop(3)
                DrawHangmanConnection(3)
                DrawHangmanRight(3)
                DrawHangmanNoose(2)
            ' Eight left: the drop from the beam is newest.
            Case 8 ' Right line
                DrawHangmanFully(1)
                DrawHangmanBottom(3)
                DrawHangmanLeft(3)
                DrawHangmanTop(3)
                DrawHangmanConnection(3)
                DrawHangmanRight(2)
            ' Nine left: the brace is newest.
            Case 9 ' Connection
                DrawHangmanFully(1)
                DrawHangmanBottom(3)
                DrawHangmanLeft(3)
                DrawHangmanTop(3)
                DrawHangmanConnection(2)
            ' Ten left: the top beam is newest.
            Case 10 ' Top
                DrawHangmanFully(1)
                DrawHangmanBottom(3)
                DrawHangmanLeft(3)
                DrawHangmanTop(2)
            ' Eleven left: the left post is newest.
            Case 11 ' Left
                DrawHangmanFully(1)
                DrawHangmanBottom(3)
                DrawHangmanLeft(2)
            ' Twelve left, the start of every round: only the base is shown as added.
            Case Else ' Bottom
                DrawHangmanFully(1)
                DrawHangmanBottom(2)
        End Select

    End Sub

    ''' <summary>
    ''' Base of the gallows: three horizontal lines and two short verticals closing its ends at x 10
    ''' and 100.
    ''' </summary>
    Private Sub DrawHangmanBottom(ByVal intensity As Integer)

        ' Stand
        ledMain.DrawHorizontalLine(10, 15, 90, intensity)
        ' Second line along y 90, starting at x 18, where the left post stands.
        ledMain.DrawHorizontalLine(18, 100, 90, intensity)
        ' The bottom edge along y 93.
        ledMain.DrawHorizontalLine(10, 100, 93, intensity)
        ' Left end of the base.
        ledMain.DrawVerticalLine(10, 90, 93, intensity)
        ' Right end of the base.
        ledMain.DrawVerticalLine(100, 90, 93, intensity)

    End Sub

    ''' <summary>
    ''' Left post, double-walled at x 15 and 18. The inner wall is split at y 31 to 36, where
    ''' DrawHangmanConnection fills the gap.
    ''' </summary>
    Private Sub DrawHangmanLeft(ByVal intensity As Integer)

        ' Left line
        ledMain.DrawVerticalLine(15, 90, 10, intensity)
        ' Lower part of the inner wall, below the brace.
        ledMain.DrawVerticalLine(18, 90, 36, intensity)
        ' Upper part of the inner wall, above the brace.
        ledMain.DrawVerticalLine(18, 31, 13, intensity)
        ' Caps the post at the top.
        ledMain.DrawHorizontalLine(15, 18, 10, intensity)

    End Sub

    ''' <summary>
    ''' Top beam at y 10 and 13, the lower edge split at x 36 to 40 where the brace meets it.
    ''' </summary>
    Private Sub DrawHangmanTop(ByVal intensity As Integer)

        ' Top line
        ledMain.DrawHorizontalLine(18, 60, 10, intensity)
        ' Lower edge, left of the brace.
        ledMain.DrawHorizontalLine(18, 36, 13, intensity)
        ' Lower edge, right of the brace, up to the drop at x 57.
        ledMain.DrawHorizontalLine(40, 57, 13, intensity)
        ' Closes the beam at its right end.
        ledMain.DrawVerticalLine(60, 10, 13, intensity)

    End Sub

    ''' <summary>
    ''' Draws two parallel diagonals from the post to the beam. Step 1 puts the pixels at (19, 31)
    ''' and (19, 34). The first line stops after step 18 at (36, 14) and the second after step 21 at
    ''' (39, 14).
    ''' </summary>
    Private Sub DrawHangmanConnection(ByVal intensity As Integer)

        ' Brace, closing the gaps in the left and top lines
        ledMain.DrawVerticalLine(18, 32, 35, intensity)
        ' Fills the gap left in the beam's lower edge.
        ledMain.DrawHorizontalLine(37, 39, 13, intensity)
        ' Each step moves one pixel right and one up.
        For intStep As Integer = 1 To 21
            ' Starts three rows higher, so it needs fewer steps to reach the beam.
            If intStep < 19 Then ledMain(18 + intStep, 32 - intStep) = intensity
            ' The lower diagonal runs the full 21 steps.
            ledMain(18 + intStep, 35 - intStep) = intensity
        Next

    End Sub

    ''' <summary>
    ''' The drop from the beam: two verticals at x 57 and 60 joined at y 20.
    ''' </summary>
    Private Sub DrawHangmanRight(ByVal intensity As Integer)

        ' Right line
        ledMain.DrawVerticalLine(60, 13, 20, intensity)
        ' Left wall of the drop.
        ledMain.DrawVerticalLine(57, 13, 20, intensity)
        ' Closes the drop at y 20, above the rope.
        ledMain.DrawHorizontalLine(57, 60, 20, intensity)

    End Sub

    ''' <summary>
    ''' Two-pixel-wide rope from y 21 to 25, just above the head at y 26.
    ''' </summary>
    Private Sub DrawHangmanNoose(ByVal intensity As Integer)

        ' Noose
        ledMain.DrawVerticalLine(58, 21, 25, intensity)
        ' Second column of the rope.
        ledMain.DrawVerticalLine(59, 21, 25, intensity)

    End Sub

    ''' <summary>
    ''' Head as an 11 by 11 rectangle from (53, 26) with two single-pixel eyes and a mouth line.
    ''' </summary>
    Private Sub DrawHangmanFace(ByVal intensity As Integer)

        ' Head
        ledMain.DrawRectangle(53, 26, 11, 11, intensity)

        ' Eyes and mouth
        ledMain.DrawRectangle(55, 29, 1, 1, intensity)
        ' Second eye, six pixels right of the first.
        ledMain.DrawRectangle(61, 29, 1, 1, intensity)
        ' Mouth on row 34.
        ledMain.DrawHorizontalLine(56, 61, 34, intensity)

    End Sub

    ''' <summary>
    ''' Torso outline from y 39 to 55 with three one-pixel marks inside.
    ''' </summary>
    Private Sub DrawHangmanBody(ByVal intensity As Integer)

        ' Shoulders
        ledMain.DrawHorizontalLine(55, 62, 39, intensity)

        ' Chest
        ledMain.DrawHorizontalLine(53, 54, 40, intensity)
        ' Right shoulder step.
        ledMain.DrawHorizontalLine(63, 64, 40, intensity)
        ' Left side of the torso.
        ledMain.DrawVerticalLine(52, 44, 55, intensity)
        ' Right side of the torso.
        ledMain.DrawVerticalLine(65, 44, 55, intensity)
        ' Bottom of the torso at y 55, where the legs start at y 56.
        ledMain.DrawHorizontalLine(52, 65, 55, intensity)

        ' Belly button
        ledMain.DrawRectangle(55, 43, 1, 1, intensity)
        ' Second mark, level with the first.
        ledMain.DrawRectangle(61, 43, 1, 1, intensity)
        ' Lower mark at y 50.
        ledMain.DrawRectangle(58, 50, 1, 1, intensity)

    End Sub

    ''' <summary>
    ''' Arm as two diagonals down and left from the torso, the second starting two rows lower and
    ''' two steps shorter, with a short hand line at y 51.
    ''' </summary>
    Private Sub DrawHangmanLeftArm(ByVal intensity As Integer)

        ' Left arm
        For intStep As Integer = 0 To 10
            ' Eleven steps, from (52, 41) to (42, 51).
            ledMain(52 - intStep, 41 + intStep) = intensity
            ' Nine steps, from (52, 43) to (44, 51).
            If intStep < 9 Then ledMain(52 - intStep, 43 + intStep) = intensity
        Next
        ' Joins both diagonal ends along y 51.
        ledMain.DrawHorizontalLine(42, 44, 51, intensity)

    End Sub

    ''' <summary>
    ''' Mirror of the left arm, going right from x 65.
    ''' </summary>
    Private Sub DrawHangmanRightArm(ByVal intensity As Integer)

        ' Right arm
        For intStep As Integer = 0 To 10
            ' Eleven steps, from (65, 41) to (75, 51).
            ledMain(65 + intStep, 41 + intStep) = intensity
            ' Nine steps, from (65, 43) to (73, 51).
            If intStep < 9 Then ledMain(65 + intStep, 43 + intStep) = intensity
        Next
        ' Joins both diagonal ends along y 51.
        ledMain.DrawHorizontalLine(73, 75, 51, intensity)

    End Sub

    ''' <summary>
    ''' Leg as two steep lines from y 56 to 89. Integer division moves x one pixel for every three
    ''' rows, so step 33 reaches x 41 and 45, joined by the foot line.
    ''' </summary>
    Private Sub DrawHangmanLeftLeg(ByVal intensity As Integer)

        ' Left leg
        For intStep As Integer = 0 To 33
            ' Outer edge, from (52, 56) to (41, 89).
            ledMain(52 - intStep \ 3, 56 + intStep) = intensity
            ' Inner edge, from (56, 56) to (45, 89).
            ledMain(56 - intStep \ 3, 56 + intStep) = intensity
        Next
        ' Foot along y 89.
        ledMain.DrawHorizontalLine(41, 45, 89, intensity)

    End Sub

    ''' <summary>
    ''' Mirror of the left leg, going right.
    ''' </summary>
    Private Sub DrawHangmanRightLeg(ByVal intensity As Integer)

        ' Right leg
        For intStep As Integer = 0 To 33
            ' Outer edge, from (65, 56) to (76, 89).
            ledMain(65 + intStep \ 3, 56 + intStep) = intensity
            ' Inner edge, from (61, 56) to (72, 89).
            ledMain(61 + intStep \ 3, 56 + intStep) = intensity
        Next
        ' Foot along y 89.
        ledMain.DrawHorizontalLine(72, 76, 89, intensity)

    End Sub

#End Region

#Region " Button State Changes "

    ''' <summary>
    ''' Loads a PNG embedded in the assembly under the Hangman root namespace. Example: Startx
    ''' resolves to Hangman.Startx.png.
    ''' </summary>
    Private Function GetImage(ByVal name As String) As System.Drawing.Image

        ' The resource name is case-sensitive and must match the embedded file.
        Return Bitmap.FromStream(Assembly.GetExecutingAssembly.GetManifestResourceStream("Hangman." & name & ".png"))

    End Function

    ''' <summary>
    ''' Image names without a suffix are the normal state, with x the disabled state and, in the
    ''' mouse handlers, c the pressed state.
    ''' </summary>
    Private Sub ChangeButtonStates(ByVal enabled As Boolean)
        ' True restores the normal images; False swaps in the x images.
        If enabled Then
            ' Normal Start image.
            picStart.Image = GetImage("Start")
            ' Normal About image.
            picAbout.Image = GetImage("About")
            ' Normal Load image.
            picLoad.Image = GetImage("Load")
            ' Normal Options image.
            picOptions.Image = GetImage("Options")
        Else
            ' Disabled Start image.
            picStart.Image = GetImage("Startx")
            ' Disabled About image.
            picAbout.Image = GetImage("Aboutx")
            ' Disabled Load image.
            picLoad.Image = GetImage("Loadx")
            ' Disabled Options image.
            picOptions.Image = GetImage("Optionsx")
        End If
    End Sub

#End Region

#Region " Closing Saves to Make Sure "

    ''' <summary>
    ''' An unfinished game counts as played but not won, so it appears as a loss.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only a game in progress changes the stats here.
        If bGameInProgress = True Then
            ' intWon is not touched, so the lost count rises by one.
            intPlayed += 1
            ' Written at once so the count survives the close.
            SaveStats()
        End If
    End Sub

#End Region

#Region " Play sound "

    ''' <summary>
    ''' Reads an embedded WAV into a byte array, pins it, and plays it asynchronously from memory. A
    ''' missing or unreadable resource plays nothing.
    ''' </summary>
    Friend Sub PlaySound(ByVal soundName As String)
        ' The resource name follows the same root namespace pattern as GetImage.
        Dim ums As System.IO.Stream = _
          System.Reflection.Assembly.GetExecutingAssembly. _
          GetManifestResourceStream("Hangman." + soundName + ".wav")
        ' A missing resource returns Nothing, so the sound is skipped.
        If (ums Is Nothing) OrElse Not ums.CanRead Then Exit Sub
        ' VB array bounds are inclusive, so the array holds one byte more than the stream length.
        Dim data(CInt(ums.Length)) As Byte
        ' Fills the array from the start of the stream.
        ums.Read(data, 0, CInt(ums.Length))

        ' SND_ASYNC reads the image after the call returns, so it stays pinned until the next
        ' sound, which stops this one, has started.
        Dim hPlaying As System.Runtime.InteropServices.GCHandle = hSound
        ' Pinned before the call so the buffer cannot be moved by the garbage collector while
        ' winmm reads it.
        hSound = System.Runtime.InteropServices.GCHandle.Alloc(data, System.Runtime.InteropServices.GCHandleType.Pinned)
        ' Resolves to the Byte() Declare above, because the arguments do not fit this one-string
        ' method.
        PlaySound(data, IntPtr.Zero, SND_ASYNC Or SND_MEMORY)
        ' The previous buffer is freed only after the new sound has replaced it.
        If hPlaying.IsAllocated Then hPlaying.Free()
    End Sub

#End Region

#Region " Stats Load and Save "

    ''' <summary>
    ''' Reads the four counters in the order SaveStats writes them. On first run, SaveStats creates
    ''' the file from the current values, zero at startup. On a read or parse error, counters
    ''' already read keep their new values and the rest keep their previous ones.
    ''' </summary>
    Private Sub LoadStats()

        ' Create file if it does not exist
        If Not File.Exists(Application.StartupPath + "\Stats.txt") Then SaveStats()

        ' Declared outside Try so the Finally block can close it.
        Dim oReader As StreamReader
        ' Integer.Parse throws on a missing line or non-numeric text, which the Catch reports.
        Try
            ' The path is fixed beside the executable.
            oReader = New StreamReader(Application.StartupPath + "\Stats.txt", System.Text.Encoding.UTF8)
            intPlayed = Integer.Parse(oReader.ReadLine)
            intWon = Integer.Parse(oReader.ReadLine)
            intGuesses = Integer.Parse(oReader.ReadLine)
            intRight = Integer.Parse(oReader.ReadLine)
        Catch err As Exception
            ' The message shows the full path and the exception text.
            MessageBox.Show("An error occured reading the file " + Application.StartupPath + "\Stats.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Leaves the counters as they stand.
            Exit Sub
        Finally
            ' Runs on both success and error.
            If Not oReader Is Nothing Then oReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites Stats.txt with four lines: played, won, guesses and right, the order LoadStats
    ''' expects.
    ''' </summary>
    Private Sub SaveStats()
        ' Declared outside Try so the Finally block can close it.
        Dim oWriter As StreamWriter
        ' A failure only shows a message box.
        Try
            ' False for append means the file is replaced, not extended.
            oWriter = New StreamWriter(Application.StartupPath + "\Stats.txt", False, System.Text.Encoding.UTF8)
            oWriter.WriteLine(intPlayed)
            oWriter.WriteLine(intWon)
            oWriter.WriteLine(intGuesses)
            oWriter.WriteLine(intRight)
        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured writing the file " + Application.StartupPath + "\Stats.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Leaves the file as the exception left it.
            Exit Sub
        Finally
            ' Closing flushes the written lines to disk.
            If Not oWriter Is Nothing Then oWriter.Close()
        End Try
    End Sub

#End Region

#Region " Options Load and Save "

    ''' <summary>
    ''' Reads sound, minimum length and seconds per word in the order SaveOptions writes them,
    ''' creating the file from current values on first run. It runs at load, at each new game and at
    ''' each game end, so edits to the file apply from the next round.
    ''' </summary>
    Private Sub LoadOptions()

        ' Create file if it does not exist
        If Not File.Exists(Application.StartupPath + "\Options.txt") Then SaveOptions()

        ' Declared outside Try so the Finally block can close it.
        Dim oReader As StreamReader
        ' A conversion error is reported by the Catch.
        Try
            ' The path is fixed beside the executable.
            oReader = New StreamReader(Application.StartupPath + "\Options.txt", System.Text.Encoding.UTF8)
            ' SaveOptions writes True as -1 and False as 0, and CBool converts them back; any
            ' nonzero number reads as True.
            bPlaySounds = CBool(oReader.ReadLine)
            intMinWordLength = CInt(oReader.ReadLine)
            intSecondsPerWord = CInt(oReader.ReadLine)
        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured reading the file " + Application.StartupPath + "\Options.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Options already read keep their new values.
            Exit Sub
        Finally
            ' Runs on both success and error.
            If Not oReader Is Nothing Then oReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites Options.txt with three lines: sound, minimum word length and seconds per word.
    ''' </summary>
    Private Sub SaveOptions()
        ' Declared outside Try so the Finally block can close it.
        Dim oWriter As StreamWriter
        ' A failure only shows a message box.
        Try
            ' The file is replaced, not appended to.
            oWriter = New StreamWriter(Application.StartupPath + "\Options.txt", False, System.Text.Encoding.UTF8)
            ' CInt of a VB Boolean gives -1 for True and 0 for False.
            oWriter.WriteLine(CInt(bPlaySounds))
            oWriter.WriteLine(intMinWordLength)
            oWriter.WriteLine(intSecondsPerWord)
        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured writing to the file " + Application.StartupPath + "\Options.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Leaves the file as the exception left it.
            Exit Sub
        Finally
            ' Closing flushes the written lines to disk.
            If Not oWriter Is Nothing Then oWriter.Close()
        End Try
    End Sub

#End Region

#Region " Words Load and Save "

    ''' <summary>
    ''' Lets the player pick a text file, extracts its words into Words.txt, empties Used.txt, and
    ''' reloads both lists from disk, so a new import always starts with nothing marked as used.
    ''' </summary>
    Private Sub LoadTextfile()

        ' Create dialog
        Dim ofd As New OpenFileDialog
        ' Stays empty if the dialog is cancelled, which the check after the dialog relies on.
        Dim sTextfile As String = ""

        ' Set properties
        With ofd
            ' The file name is used exactly as picked.
            .AddExtension = False
            ' The dialog refuses names of files that do not exist.
            .CheckFileExists = True
            ' The dialog refuses paths that do not exist.
            .CheckPathExists = True
            ' No default extension is added.
            .DefaultExt = ""
            ' Text files are listed first, with an All files fallback.
            .Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
            ' Only one file can be picked.
            .Multiselect = False
            ' The read-only box starts unchecked.
            .ReadOnlyChecked = False
            ' The dialog shows its Help button.
            .ShowHelp = True
            ' The read-only box is hidden.
            .ShowReadOnly = False
            ' Caption of the dialog.
            .Title = "Select a text file..."

            ' Show dialog
            If .ShowDialog = DialogResult.OK Then
                ' Only an OK result sets the file name.
                sTextfile = .FileName
            End If
        End With

        ' Free dialog resources
        ofd.Dispose()

        ' Save words to an actual file
        If sTextfile Is Nothing OrElse sTextfile = "" Then Exit Sub
        ' keepUsed defaults to False, so Used.txt is emptied along with the new word list.
        SaveWordsToFile(sTextfile)

        ' Load words from file and reset arraylists
        LoadWords()

        ' Refresh display
        ledMain.Refresh()

        ' Tell user how many words were loaded
        MessageBox.Show("The file has been loaded. There are " & alWords.Count & " usable words in the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Extracts words from sourceFile, keeps those at least intMinWordLength long, uppercases them,
    ''' drops duplicates and rewrites Words.txt. Used.txt is emptied unless keepUsed is True. Called
    ''' with Words.txt as its own source, it refilters the unused words under the current minimum
    ''' length.
    ''' </summary>
    Private Sub SaveWordsToFile(ByVal sourceFile As String, Optional ByVal keepUsed As Boolean = False)

        ' Try to open the original file
        Dim oReader As StreamReader
        ' Holds the whole source text for the regex.
        Dim sText As String
        ' A read failure is reported and nothing is written.
        Try
            ' The source is read as UTF-8.
            oReader = New StreamReader(sourceFile, System.Text.Encoding.UTF8)
            ' The whole file is read at once.
            sText = oReader.ReadToEnd
        Catch err As Exception
            ' The message asks for another, plain-text file.
            MessageBox.Show("An error occured reading from the file " + sourceFile + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or select another file. Make sure the file is in plaintext format.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns before any output file is touched.
            Exit Sub
        Finally
            ' Free resources
            If Not oReader Is Nothing Then oReader.Close()
        End Try

        ' Find words
        Dim reg As New Text.RegularExpressions.Regex("\b[A-Za-z\'\-]*\b")
        ' A word here is a run of ASCII letters, apostrophes and hyphens. Example: with a minimum
        ' of 7, "Don't stop-me" yields DON'T, dropped at 5 characters, and STOP-ME, kept at 7.
        Dim matches As MatchCollection = reg.Matches(sText)

        ' Add words to arraylist
        Dim aWords As New ArrayList
        ' Matches come in text order, so Words.txt keeps the order of first appearance.
        For Each match As Text.RegularExpressions.Match In matches
            ' Empty matches fail this test whenever the minimum is at least 1; the options keys
            ' keep it between 4 and 20.
            If match.Value.Length >= intMinWordLength Then
                ' Determine string
                Dim sValue As String = match.Value.ToUpper

                ' Check if it has already been added
                If Not aWords.Contains(sValue) Then
                    ' Not added, add it
                    aWords.Add(sValue)
                End If
            End If
        Next

        ' Save the words
        Dim oWriter As StreamWriter
        ' A write failure is reported by the Catch.
        Try
            ' Words.txt is replaced, not appended to.
            oWriter = New StreamWriter(Application.StartupPath + "\Words.txt", False, System.Text.Encoding.UTF8)
            ' Writes one word per line, the format LoadWords expects.
            For Each sWord As String In aWords
                oWriter.WriteLine(sWord)
            Next
            ' Closed explicitly before oWriter is reused for Used.txt below.
            oWriter.Close()

            ' If the used words should not be kept
            If keepUsed = False Then
                ' Empty Used.txt
                oWriter = New StreamWriter(Application.StartupPath + "\Used.txt", False, System.Text.Encoding.UTF8)
            End If

        Catch err As Exception
            ' The message names Words.txt for any failure in this block.
            MessageBox.Show("An error occured writing to the file " + Application.StartupPath + "\Words.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns after the message.
            Exit Sub
        Finally
            ' Free resources
            If Not oWriter Is Nothing Then oWriter.Close()
            ' Releases the list reference once writing ends or fails.
            aWords = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Words.txt and Used.txt must both exist, otherwise both lists stay empty. Lines are split
    ''' by dropping CR and splitting on LF, so CRLF and LF files both give one entry a line.
    ''' Example: APPLE CRLF BANANA CRLF gives APPLE, BANANA and a trailing empty entry, which is
    ''' then removed.
    ''' </summary>
    Private Sub LoadWords()

        ' Reset the arraylists
        alWords.Clear()
        ' Both lists start empty, so a missing or unreadable file leaves them empty, not stale.
        alUsed.Clear()

        ' Check if both files exist
        If Not (File.Exists(Application.StartupPath + "\Words.txt") AndAlso File.Exists(Application.StartupPath + "\Used.txt")) Then
            ' Shown when either file is missing, including on first run before any import.
            MessageBox.Show("There are no word files found. Please load a file containing words you want to use by clicking the 'Load' button.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Both lists stay empty.
            Exit Sub
        End If

        ' Try to open the original file and load in the words
        Dim oReader As StreamReader
        ' A read failure is reported by the Catch.
        Try
            ' Open Words.txt and add the words to alWords
            oReader = New StreamReader(Application.StartupPath + "\Words.txt")
            ' After the split, each line becomes one entry in alWords.
            alWords.AddRange(oReader.ReadToEnd.Replace(ControlChars.Cr, "").Split(ControlChars.Lf))

            ' Make sure there are no empty strings
            While alWords.Contains("")
                ' Remove drops one match per pass, so the loop repeats until no empty entry is
                ' left.
                alWords.Remove("")
            End While
        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured reading the file " + Application.StartupPath + "\Words.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns before Used.txt is read.
            Exit Sub
        Finally
            ' Free resources
            If Not oReader Is Nothing Then oReader.Close()
        End Try

        ' Used.txt is read only after Words.txt was read without error.
        Try
            ' Open Used.txt and add the words to alUsed
            oReader = New StreamReader(Application.StartupPath + "\Used.txt")
            ' Split the same way as Words.txt.
            alUsed.AddRange(oReader.ReadToEnd.Replace(ControlChars.Cr, "").Split(ControlChars.Lf))

            ' Make sure there are no empty strings
            While alUsed.Contains("")
                ' Remove drops one match per pass, so the loop repeats until no empty entry is
                ' left.
                alUsed.Remove("")
            End While
        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured reading the file " + Application.StartupPath + "\Used.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns after the message.
            Exit Sub
        Finally
            ' Free resources
            If Not oReader Is Nothing Then oReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes both lists to Words.txt and Used.txt in the line format LoadWords reads, skipping
    ''' empty entries. A failure on the first file skips the second.
    ''' </summary>
    Private Sub SaveWords()

        ' Declared outside Try so each Finally block can close it.
        Dim oWriter As StreamWriter
        ' A failure here returns before Used.txt is written.
        Try
            ' Save remaining unused words
            oWriter = New StreamWriter(Application.StartupPath + "\Words.txt", False, System.Text.Encoding.UTF8)
            ' The current unused list, in its present order.
            For Each sWord As String In alWords
                ' Empty entries are not written, so blank lines never reach the file.
                If sWord.Length > 0 Then
                    ' One word per line.
                    oWriter.WriteLine(sWord)
                End If
            Next

        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured writing to the file " + Application.StartupPath + "\Words.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns after the message.
            Exit Sub
        Finally
            ' Free resources
            If Not oWriter Is Nothing Then oWriter.Close()
        End Try

        ' Runs only after Words.txt was written.
        Try
            ' Save used words for later use
            oWriter = New StreamWriter(Application.StartupPath + "\Used.txt", False, System.Text.Encoding.UTF8)
            ' The current used list, in its present order.
            For Each sWord As String In alUsed
                ' Empty entries are not written.
                If sWord.Length > 0 Then
                    ' One word per line.
                    oWriter.WriteLine(sWord)
                End If
            Next

        Catch err As Exception
            ' Reports the path and exception text.
            MessageBox.Show("An error occured writing to the file " + Application.StartupPath + "\Used.txt" + ControlChars.CrLf + err.Message + ControlChars.CrLf + "Please try again or check the access rights to the file.", "Hangman", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returns after the message.
            Exit Sub
        Finally
            ' Free resources
            If Not oWriter Is Nothing Then oWriter.Close()
        End Try

    End Sub

#End Region

#Region " Image and Mouse Handlers for Main Buttons "

    ''' <summary>
    ''' MouseDown shows the pressed image and MouseUp restores it and acts. Both ignore clicks
    ''' while a game runs, and Start ignores them while the options are shown.
    ''' </summary>
    Private Sub picStart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picStart.MouseDown
        ' Both flags block the pressed image, so a click during a game or on the options screen
        ' leaves the button unchanged.
        If bGameInProgress = True OrElse bShowingOptions = True Then Exit Sub
        ' The pressed image stays until MouseUp.
        picStart.Image = GetImage("Startc")
    End Sub

    Private Sub picStart_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picStart.MouseUp
        ' Checked again on release, so NewGame can never start during a game or from the options
        ' screen.
        If bGameInProgress = True OrElse bShowingOptions = True Then Exit Sub
        ' Click sound before the round begins.
        If bPlaySounds = True Then PlaySound("Click")
        ' Restores the normal image before NewGame disables the buttons.
        picStart.Image = GetImage("Start")
        ' If no word can be drawn, NewGame leaves the form as it is.
        NewGame()
    End Sub

    Private Sub picOptions_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picOptions.MouseDown
        ' Options opens only between games.
        If bGameInProgress = True Then Exit Sub
        ' The pressed image stays until MouseUp.
        picOptions.Image = GetImage("Optionsc")
    End Sub

    Private Sub picOptions_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picOptions.MouseUp
        ' The same guard as MouseDown.
        If bGameInProgress = True Then Exit Sub
        ' Click sound before the options screen opens.
        If bPlaySounds = True Then PlaySound("Click")
        ' Restores the normal image.
        picOptions.Image = GetImage("Options")
        ' Raises bShowingOptions, so KeyUp now handles the option keys.
        DrawOptionsScreen()
    End Sub

    Private Sub picLoad_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLoad.MouseDown
        ' Loading is only allowed between games.
        If bGameInProgress = True Then Exit Sub
        ' The pressed image stays until MouseUp.
        picLoad.Image = GetImage("Loadc")
    End Sub

    Private Sub picLoad_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLoad.MouseUp
        ' The same guard as MouseDown.
        If bGameInProgress = True Then Exit Sub
        ' Click sound before the file dialog opens.
        If bPlaySounds = True Then PlaySound("Click")
        ' Restores the normal image.
        picLoad.Image = GetImage("Load")
        ' Opens the file dialog and reloads the word lists.
        LoadTextfile()
    End Sub

    Private Sub picAbout_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAbout.MouseDown
        ' About opens only between games.
        If bGameInProgress = True Then Exit Sub
        ' The pressed image stays until MouseUp.
        picAbout.Image = GetImage("Aboutc")
    End Sub

    Private Sub picAbout_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAbout.MouseUp
        ' The same guard as MouseDown.
        If bGameInProgress = True Then Exit Sub
        ' Click sound before the about screen.
        If bPlaySounds = True Then PlaySound("Click")
        ' Restores the normal image.
        picAbout.Image = GetImage("About")
        ' Replaces whatever is on the display with the about screen.
        DrawAboutScreen()
    End Sub

    Private Sub picExit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picExit.MouseDown
        ' Exit has no guard and reacts even during a game.
        picExit.Image = GetImage("Exitc")
    End Sub

    Private Sub picExit_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picExit.MouseUp
        ' The sound starts asynchronously just before the form is disposed.
        If bPlaySounds = True Then PlaySound("Click")
        ' Restores the normal image.
        picExit.Image = GetImage("Exit")
        ' As in frmMain_Closing, an unfinished game is saved as played and not won.
        If bGameInProgress = True Then
            ' The unfinished game counts as one more played game.
            intPlayed += 1
            ' Written before the form is disposed.
            SaveStats()
        End If
        ' Disposing the main form passed to Application.Run closes it and ends the message loop.
        Dispose()
    End Sub

    Private Sub lblClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseUp
        ' The same save rule as the Exit button.
        If bGameInProgress = True Then
            ' The unfinished game counts as one more played game.
            intPlayed += 1
            ' Written before the form is disposed.
            SaveStats()
        End If
        ' Disposing the main form closes it and ends the message loop.
        Dispose()
    End Sub

#End Region

#Region " Keyup Handler "

    ''' <summary>
    ''' On the options screen, keys change settings, and X saves them and returns to the start
    ''' screen. During a game, A to Z keys not yet used are passed to GuessLetter. Options are only
    ''' reachable between games, so one key press never does both.
    ''' </summary>
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Set only by DrawOptionsScreen and cleared by the X key.
        If bShowingOptions Then
            ' Showing options screen
            Select Case e.KeyCode
                ' The numeric-pad and main-keyboard minus and plus keys both work. The length
                ' stays between 4 and 20.
                Case Keys.Subtract, Keys.OemMinus ' Key down
                    ' Lower bound of the minimum length.
                    intMinWordLength -= 1
                    ' Clamped so a further press stays at 4.
                    If intMinWordLength < 4 Then intMinWordLength = 4
                    ' Redraws the screen with the new value.
                    DrawOptionsScreen()
                Case Keys.Add, Keys.Oemplus ' Key up
                    ' Upper bound of the minimum length.
                    intMinWordLength += 1
                    ' Clamped so a further press stays at 20.
                    If intMinWordLength > 20 Then intMinWordLength = 20
                    ' Redraws the screen with the new value.
                    DrawOptionsScreen()
                Case Keys.PageDown
                    ' Steps of 5 from the default 60 stay multiples of 5, so 5 minus 5 lands on
                    ' exactly 0.
                    intSecondsPerWord -= 5
                    ' Resetting 0 to 5 keeps the timer at 5 seconds or more.
                    If intSecondsPerWord = 0 Then intSecondsPerWord = 5
                    ' Redraws the screen with the new value.
                    DrawOptionsScreen()
                Case Keys.PageUp
                    ' Each press adds 5 seconds.
                    intSecondsPerWord += 5
                    If intSecondsPerWord = 65535 Then intSecondsPerWord = 65535
                    ' Redraws the screen with the new value.
                    DrawOptionsScreen()
                Case Keys.S ' Toggle sound
                    ' Flips the sound setting; it is saved when X is pressed.
                    bPlaySounds = Not bPlaySounds
                    ' Redraws the screen with the new value.
                    DrawOptionsScreen()
                Case Keys.X ' Exit options screen
                    ' Reapplies the minimum length to the unused words while keeping Used.txt.
                    ' Raising it drops shorter words from Words.txt; lowering it does not bring
                    ' any back.
                    SaveWordsToFile(Application.StartupPath + "\Words.txt", True)
                    ' Reloads both lists from the files just written.
                    LoadWords()
                    ' Options are written only here, so LoadOptions at the next game reads these
                    ' values.
                    SaveOptions()
                    ' Cleared so keys no longer change settings.
                    bShowingOptions = False
                    ' Restores the normal button images.
                    ChangeButtonStates(True)
                    ' Returns the display to the start prompt.
                    InitScreen()
            End Select
        End If
        ' Letter keys do nothing between games.
        If bGameInProgress = False Then Exit Sub
        ' Keys.A to Keys.Z equal the ASCII codes 65 to 90, so Chr gives the matching uppercase
        ' letter.
        If e.KeyCode >= Keys.A AndAlso e.KeyCode <= Keys.Z Then
            ' A - Z is pressed
            If sGuessedLetters.IndexOf(Chr(e.KeyCode)) = -1 Then
                ' Letter is available
                GuessLetter(Chr(e.KeyCode))
            End If
        End If
    End Sub

#End Region

End Class
