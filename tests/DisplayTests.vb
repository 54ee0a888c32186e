' Jobs 4 to 7: the command sets, fed byte by byte through Form1's public got_char as
' moRS232_CommEvent feeds it.
Public Class DisplayTests

    ''' <summary>
    ''' Each character's code goes to input_char before one got_char call, one byte at a time.
    ''' </summary>
    Private Shared Sub Feed(ByVal f As Form1, ByVal s As String)
        For Each c As Char In s
            f.input_char = AscW(c)
            f.got_char()
        Next
    End Sub

    ''' <summary>
    ''' Both lines are 20 characters padded with spaces, so "" means a blank line.
    ''' </summary>
    Private Shared Sub AssertLines(ByVal f As Form1, ByVal line1 As String, ByVal line2 As String)
        Assert.Equal(line1.PadRight(20), f.cd1.Text)
        Assert.Equal(line2.PadRight(20), f.cd2.Text)
    End Sub

    <Fact>
    Public Sub ControlCodes_MoveTheCursorAndClear()
        Using f As New Form1
            ' The backspace steps back onto C so x replaces it. The tab skips index 3 without
            ' writing, so D lands at 4.
            Feed(f, "ABC" & vbBack & "x" & vbTab & "D")
            AssertLines(f, "ABx D", "")
            Feed(f, vbLf & "E" & vbCr & "F")
            AssertLines(f, "ABx D", "F    E")
            ' 0Bh returns to position 0, so G replaces A.
            Feed(f, ChrW(&HB) & "G")
            AssertLines(f, "GBx D", "F    E")
            Feed(f, ChrW(&H18))
            AssertLines(f, "", "F    E")
            Assert.Equal(0, f.cursor_position)
            ' 18h blanks the current line and returns to its start: H at 20 is erased and the
            ' cursor stays at 20.
            Feed(f, vbLf & "H" & ChrW(&H18))
            AssertLines(f, "", "")
            Assert.Equal(20, f.cursor_position)
            ' overwrite mode: past the end of line 2, text goes on at the top
            Feed(f, New String("a"c, 19) & "bc")
            AssertLines(f, "c", New String("a"c, 19) & "b")
            Feed(f, ChrW(&HC))
            AssertLines(f, "", "")
            Assert.Equal(0, f.cursor_position)
            ' At 0 a backspace wraps to 39, and at 39 a tab wraps to 0.
            Feed(f, vbBack)
            Assert.Equal(39, f.cursor_position)
            Feed(f, vbTab)
            Assert.Equal(0, f.cursor_position)
            f.cursor_position = 25
            Feed(f, vbLf)
            Assert.Equal(5, f.cursor_position)
        End Using
    End Sub

    <Fact>
    Public Sub Esc_InitialisesAndSwitchesTextOnAndOff()
        Using f As New Form1
            ' Turns on the 1F 02, 1F 03 and ESC = 01 modes so that ESC @ can be seen resetting
            ' them all.
            Feed(f, "AB" & ChrW(&H1F) & ChrW(2) & ChrW(&H1F) & ChrW(3) & ChrW(&H1B) & "=" & ChrW(1))
            Feed(f, ChrW(&H1B) & "@")
            AssertLines(f, "", "")
            Assert.Equal(0, f.cursor_position)
            Assert.False(f.vscroll_flag)
            Assert.Equal(0, f.hscroll_flag)
            Assert.Equal(0, f.escequal_flag)
            ' After ESC = 01, written characters don't appear. ESC = 02 shows them again, and K
            ' following ESC still appears.
            Feed(f, ChrW(&H1B) & "=" & ChrW(1) & "XY")
            AssertLines(f, "", "")
            Feed(f, ChrW(&H1B) & "=" & ChrW(2) & "Z" & ChrW(&H1B) & "K")
            AssertLines(f, "ZK", "")
        End Using
    End Sub

    <Fact>
    Public Sub Us_PositionsAndScrollModes()
        Dim us As String = ChrW(&H1F)
        Using f As New Form1
            Feed(f, us & "$" & ChrW(5) & ChrW(2) & "P")
            AssertLines(f, "", "    P")
            ' out of range x, then out of range y: the sequence ends and the byte is dropped
            Feed(f, us & "$" & ChrW(0) & "Q" & us & "$" & ChrW(3) & ChrW(3) & "R")
            AssertLines(f, "", "    PQR")
            Assert.Equal(27, f.cursor_position)
            Feed(f, us & ChrW(&HD))
            Assert.Equal(39, f.cursor_position)
            Feed(f, us & ChrW(&HB) & us & "B")
            Assert.Equal(39, f.cursor_position)
            AssertLines(f, "", "    PQR")

            ' vertical scroll: text past the end of line 2 moves line 2 up
            Feed(f, us & ChrW(2) & us & "$" & ChrW(1) & ChrW(2) & "0123456789ABCDEFGHIJK")
            AssertLines(f, "0123456789ABCDEFGHIJ", "K")
            Feed(f, us & ChrW(&HA))
            ' After the scroll the cursor is at 21, and 1F 0A brings it to 1.
            Assert.Equal(1, f.cursor_position)

            ' horizontal scroll: text stays within its line
            Feed(f, us & ChrW(1) & ChrW(&HC) & us & ChrW(3) & "abcdefghijklmnopqrstu")
            AssertLines(f, "ubcdefghijklmnopqrst", "")
            Feed(f, us & "$" & ChrW(1) & ChrW(2) & us & ChrW(3) & "abcdefghijklmnopqrstu")
            AssertLines(f, "ubcdefghijklmnopqrst", "ubcdefghijklmnopqrst")

            ' 1F 01: overwrite again, and a line feed without vertical scroll leaves the cursor
            Feed(f, us & ChrW(1) & ChrW(&HC) & "S" & us & ChrW(&HA) & "T")
            AssertLines(f, "ST", "")
            ' From 2, the 38 c's fill 2 to 39 and d wraps to 0.
            Feed(f, New String("c"c, 38) & "d")
            AssertLines(f, "dTcccccccccccccccccc", New String("c"c, 20))
        End Using
    End Sub

    <Fact>
    Public Sub Model0_CommandSet()
        Using f As New Form1
            f.model = 0
            ' 10h n sets the absolute position: 25 puts AB at 25 and 26. The byte 40 is consumed
            ' without moving the cursor, so C follows at 27.
            Feed(f, ChrW(&H10) & ChrW(25) & "AB" & ChrW(&H10) & ChrW(40) & "C")
            AssertLines(f, "", "     ABC")
            ' In this set a backspace erases: from 28 it blanks C then B. The tab moves to 27 and
            ' the carriage return to 20.
            Feed(f, vbBack & vbBack & vbTab & vbCr & "D")
            AssertLines(f, "", "D    A")
            ' 18h here blanks from the cursor (4) to the end of the line, which leaves only E at
            ' 3.
            Feed(f, ChrW(&H10) & ChrW(3) & "EFG" & ChrW(&H10) & ChrW(4) & ChrW(&H18))
            AssertLines(f, "   E", "D    A")
            Feed(f, ChrW(&H10) & ChrW(2) & ChrW(&H19))
            AssertLines(f, "  ", "")
            Feed(f, "HI" & ChrW(&H1E))
            AssertLines(f, "", "")
            Assert.Equal(0, f.cursor_position)
            Feed(f, vbBack)
            Assert.Equal(39, f.cursor_position)
            Feed(f, vbTab)
            Assert.Equal(0, f.cursor_position)
            ' 12h: vertical scroll, where a tab past the end of line 2 moves line 2 up
            Feed(f, ChrW(&H12) & ChrW(&H10) & ChrW(20) & "J" & ChrW(&H10) & ChrW(39) & vbTab)
            AssertLines(f, "J", "")
            Assert.Equal(20, f.cursor_position)
            Feed(f, ChrW(&H11))
            Assert.False(f.vscroll_flag)
            ' 1Fh clears both lines, homes the cursor and turns vertical scroll off.
            Feed(f, ChrW(&H12) & "K" & ChrW(&H1F))
            AssertLines(f, "", "")
            Assert.Equal(0, f.cursor_position)
            Assert.False(f.vscroll_flag)
        End Using
    End Sub

    <Fact>
    Public Sub Model0_CursorAt20IsTheStartOfLine2()
        Using f As New Form1
            f.model = 0
            Feed(f, ChrW(&H10) & ChrW(20) & vbCr)
            Assert.Equal(20, f.cursor_position)
            Feed(f, "LMN" & ChrW(&H10) & ChrW(20) & ChrW(&H18))
            AssertLines(f, "", "")
            ' line feed on line 2 wraps to line 1; its two MsgBox boxes are closed as they open
            Using t As New Timer With {.Interval = 50}
                ' Every 50 ms, closes the most recently opened form in Application.OpenForms
                ' unless it is f.
                AddHandler t.Tick, Sub() If Application.OpenForms.Count > 0 AndAlso Application.OpenForms(Application.OpenForms.Count - 1) IsNot f Then Application.OpenForms(Application.OpenForms.Count - 1).Close()
                t.Start()
                Feed(f, vbLf & "O")
            End Using
            AssertLines(f, "O", "")
        End Using
    End Sub

End Class
