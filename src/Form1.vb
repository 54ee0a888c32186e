''' <summary>
''' Emulates a two-line, twenty-column character display driven by bytes arriving on a serial port.
''' The forty cells live in cd_data at indices 1 to 40, while cursor_position runs 0 to 39, so a
''' character at cursor position p is stored in cd_data(p + 1); display_it copies cells 1–20 into
''' cd1 and 21–40 into cd2. OpenCom, called last in Form1_Load, opens the port and enables events.
''' Each received byte then goes through got_char, which keeps escape-sequence state in the public
''' flag fields across calls and hands control codes to feature. The model field picks between two
''' command sets, and Form1_Closing shuts the port.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' WithEvents binds CommEvent to moRS232_CommEvent; the field is Nothing until OpenCom runs.
    ''' </summary>
    Private WithEvents moRS232 As Rs232
    ''' <summary>
    ''' Port number handed to Rs232.Port in OpenCom; nothing in this class changes it.
    ''' </summary>
    Private miComPort As Integer = 100

    ''' <summary>
    ''' Cells 1 to 40 hold the two lines and a zero cell is drawn as a space; none of the shown code
    ''' writes index 0, because the cell for the cursor is always cursor_position + 1.
    ''' </summary>
    Public cd_data(40) As Short, cursor_position As Integer = 0
    Public vscroll_flag As Boolean = False, hscroll_flag As Integer = 0, escequal_flag As Integer = 0
    ''' <summary>
    ''' position_flag makes the next byte a raw cursor position instead of data; input_char carries
    ''' the byte being processed into got_char, which takes no argument.
    ''' </summary>
    Public position_flag As Boolean = False, input_char As Short = 0
    ''' <summary>
    ''' 0 and 1 select the two command sets in feature and got_char; it starts at 1.
    ''' </summary>
    Public model As Integer = 1
    ''' <summary>
    ''' Set by bytes 31 (0x1F) and 27 (0x1B) in model 1 so got_char treats the following byte as a
    ''' command; each is cleared as soon as that byte is read.
    ''' </summary>
    Public epson1F_flag, epson1B_flag As Boolean
    ''' <summary>
    ''' epson_position is the step of the 0x1F '$' x y positioning sequence: 1 waits for the column,
    ''' 2 for the row; epsonx keeps the column between those two bytes.
    ''' </summary>
    Public epson_position As Integer = 0, epsonx As Integer = 0
    Public buffer(40) As Byte
    Private Delegate Sub CommEventUpdate(ByVal source As Rs232, ByVal mask As Rs232.EventMasks)


    '***************************
    Private Sub OpenCom()

        ' A new Rs232 is created on every call, and the field stays assigned even if Open fails,
        ' which is why Form1_Closing checks IsOpen as well as Nothing.
        moRS232 = New Rs232

        Try
            ' Set Us up the Rs232
            With moRS232
                ' 19200 baud, 8 data bits, one stop bit, no parity.
                .Port = miComPort
                .BaudRate = 19200
                .DataBit = 8
                .StopBit = Rs232.DataStopBit.StopBit_1
                .Parity = Rs232.DataParity.Parity_None
                .Timeout = 1500
            End With

            ' A failure here or in the lines after it skips EnableEvents, so the only sign is the
            ' message box and no bytes are delivered.
            moRS232.Open()
            moRS232.Dtr = True	' just in case
            moRS232.Rts = True	' just in case

            ' From here received bytes arrive through moRS232_CommEvent.
            moRS232.EnableEvents()

        Catch exc As Exception
            MessageBox.Show(exc.Message, "Connection Error")

        End Try

    End Sub	' OpenCom()


    ''' <summary>
    ''' Events are disabled first, then the port is closed only if it is open; when OpenCom never
    ''' created the object nothing is done.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not moRS232 Is Nothing Then
            moRS232.DisableEvents()
            If moRS232.IsOpen Then
                moRS232.Close()
            End If
        End If
    End Sub


    '**************************************************
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Lays out the window: cd1 and cd2 are stacked 63 pixels apart in a 690-pixel-wide area
        ' starting at x 55, framed by picture boxes above (256 + 256 + 178 = 690 wide), below at y
        ' 163, and in 54-pixel columns at x 1 and x 745.
        Me.Left = 800
        Me.Top = 0
        Me.Width = 800
        Me.Height = 200
        cd1.Left = 55
        cd1.Top = 37
        cd1.Height = 63
        cd1.Width = 690
        cd2.Left = 55
        cd2.Top = 37 + 63
        cd2.Height = 63
        cd2.Width = 690

        PictureBox1.Width = 256
        PictureBox1.Height = 36
        PictureBox1.Top = 1
        PictureBox1.Left = 55
        PictureBox1.Image = ImageList1.Images(0)

        PictureBox2.Width = 256
        PictureBox2.Height = 36
        PictureBox2.Top = 1
        PictureBox2.Left = 311
        PictureBox2.Image = ImageList1.Images(0)

        PictureBox3.Width = 178
        PictureBox3.Height = 36
        PictureBox3.Top = 1
        PictureBox3.Left = 567
        PictureBox3.Image = ImageList1.Images(0)

        PictureBox4.Width = 54
        PictureBox4.Height = 198
        PictureBox4.Top = 1
        PictureBox4.Left = 1
        PictureBox4.Image = ImageList2.Images(0)

        PictureBox5.Width = 256
        PictureBox5.Height = 36
        PictureBox5.Top = 163
        PictureBox5.Left = 55
        PictureBox5.Image = ImageList1.Images(1)

        PictureBox6.Width = 256
        PictureBox6.Height = 36
        PictureBox6.Top = 163
        PictureBox6.Left = 311
        PictureBox6.Image = ImageList1.Images(1)

        PictureBox7.Width = 178
        PictureBox7.Height = 36
        PictureBox7.Top = 163
        PictureBox7.Left = 567
        PictureBox7.Image = ImageList1.Images(1)

        PictureBox8.Width = 54
        PictureBox8.Height = 198
        PictureBox8.Top = 1
        PictureBox8.Left = 745
        PictureBox8.Image = ImageList2.Images(1)

        PictureBox9.Width = 32
        PictureBox9.Height = 32
        PictureBox9.Top = 1
        PictureBox9.Left = 384
        PictureBox9.Image = ImageList3.Images(0)

        ' Rendering the empty buffer before the port opens shows forty spaces in the two boxes;
        ' the DoEvents calls let the form paint around it.
        Application.DoEvents()
        display_it()
        Application.DoEvents()


        ' Opening the port last means event delivery starts only after layout and the first
        ' display_it.
        Call OpenCom()
    End Sub

    ''' <summary>
    ''' got_char keeps parser state between bytes, so the bytes must be fed one at a time and in
    ''' order. The assert requires this to run on the UI thread, because the text boxes are updated
    ''' here.
    ''' </summary>
    Private Sub moRS232_CommEvent(ByVal source As Rs232, ByVal Mask As Rs232.EventMasks) Handles moRS232.CommEvent
        'Common code for both the subscribing thread and the polling thread  

        Debug.Assert(Not Me.InvokeRequired)

        Dim lias() As Byte
        Dim liPtr As Integer

        'Check for received characters on a comm event
        If (Mask And Rs232.EventMasks.EV_RXCHAR) > 0 Then
            ' Every byte of the received block goes through got_char in arrival order, passed
            ' through the input_char field.
            lias = source.InputStream
            For liPtr = 0 To lias.Length - 1
                input_char = lias(liPtr)
                got_char()
            Next liPtr
        End If	' Done Processing Received Character Events

    End Sub

    '**************************************************
    ' process all non-data commands
    Private Sub feature(ByVal program_code As Integer)

        Dim i, j As Integer

        ' Only models 0 and 1 have a branch, so with any other model the code is ignored; every
        ' branch keeps cursor_position within 0 to 39.
        Select Case model

            Case 0
                Select Case program_code
                    Case 8		' backspace
                        ' Moves left with wrap from 0 to 39, then blanks the cell now under the
                        ' cursor: cursor 5 becomes 4 and cd_data(5) is cleared.
                        If cursor_position = 0 Then cursor_position = 39 Else cursor_position = cursor_position - 1
                        cd_data(cursor_position + 1) = 0
                        display_it()

                    Case 9		'tab
                        If Not vscroll_flag Then
                            'no vscroll
                            cursor_position = cursor_position + 1
                            If cursor_position = 40 Then cursor_position = 0
                        Else
                            'vscroll
                            cursor_position = cursor_position + 1
                            If cursor_position = 40 Then
                                cursor_position = 20
                                For i = 21 To 40
                                    cd_data(i - 20) = cd_data(i)
                                    cd_data(i) = 0
                                    display_it()
                                Next
                            End If
                        End If

                    Case 10	'line feed
                        MsgBox(cursor_position)
                        If Not vscroll_flag Then
                            'no vscroll
                            cursor_position = cursor_position + 20
                            ' Without scroll, line feed jumps to the same column on the other
                            ' line: 7 becomes 27, and 27 becomes 47 - 40 = 7.
                            If cursor_position > 39 Then cursor_position = cursor_position - 40
                        Else
                            'vscroll
                            If cursor_position < 20 Then
                                cursor_position = cursor_position + 20
                            Else
                                For i = 21 To 40
                                    cd_data(i - 20) = cd_data(i)
                                    cd_data(i) = 0
                                    display_it()
                                Next
                            End If
                        End If
                        MsgBox(cursor_position)
                    Case 13	'carriage return
                        ' Returns to column 0 of the current line.
                        If cursor_position >= 20 Then cursor_position = 20 Else cursor_position = 0

                    Case 16	'^x^ cursor positioning - 1
                        ' got_char reads the next byte as the new cursor position.
                        position_flag = True

                    Case 17	' ^q^ enable VScroll
                        ' Byte 17 clears vscroll_flag (wrap mode) and byte 18 sets it (scroll
                        ' mode).
                        vscroll_flag = False

                    Case 18	' ^r^ disable VScroll
                        vscroll_flag = True

                    Case 24	' E^ clears to end of line
                        ' Clears from the cursor's own cell to the end of its line: at cursor 25,
                        ' cd_data(26) to cd_data(40).
                        j = 20
                        If cursor_position >= 20 Then j = 40
                        For i = cursor_position + 1 To j
                            cd_data(i) = 0
                        Next
                        display_it()

                    Case 25	' F^ clears to end of screen
                        ' Same start cell, but runs to cell 40 whichever line the cursor is on.
                        For i = cursor_position + 1 To 40
                            cd_data(i) = 0
                        Next
                        display_it()

                    Case 28	' Enter command mode

                    Case 29	' Escape command mode

                    Case 30	' Clear screen, cursor to top line left (home)
                        cursor_position = 0
                        For i = 1 To 40
                            cd_data(i) = 0
                        Next
                        display_it()

                    Case 31	' clear screen and cursor (home)
                        ' Unlike 30, this also turns off ESC = suppression and vertical scroll.
                        escequal_flag = 0
                        cursor_position = 0
                        vscroll_flag = False
                        For i = 1 To 40
                            cd_data(i) = 0
                        Next
                        display_it()
                End Select

            Case 1
                Select Case program_code
                    Case 8		' backspace
                        ' Backspace here only moves the cursor, wrapping from 0 to 39; no cell is
                        ' cleared.
                        cursor_position = cursor_position - 1
                        If cursor_position < 0 Then cursor_position = 39

                    Case 9		'tab
                        cursor_position = cursor_position + 1
                        If cursor_position > 39 Then cursor_position = 0

                    Case 10	'line feed
                        If vscroll_flag Then
                            For i = 21 To 40
                                cd_data(i - 20) = cd_data(i)
                                cd_data(i) = 0
                            Next
                            display_it()
                        Else
                            If hscroll_flag Then
                            Else
                                cursor_position = cursor_position + 20
                                If cursor_position > 39 Then cursor_position = cursor_position - 40
                            End If
                        End If


                    Case 11	'home on line 1
                        cursor_position = 0

                    Case 12	' clear screen, home
                        For i = 1 To 40
                            cd_data(i) = 0
                        Next
                        cursor_position = 0
                        display_it()

                    Case 13	'carriage return
                        If cursor_position < 20 Then cursor_position = 0 Else cursor_position = 20

                    Case 24	' cancel
                        ' Clears only the line the cursor is on and puts the cursor at that line's
                        ' start, 0 or 20.
                        If cursor_position < 20 Then
                            For i = 1 To 20
                                cd_data(i) = 0
                            Next
                            cursor_position = 0
                        Else
                            For i = 21 To 40
                                cd_data(i) = 0
                            Next
                            cursor_position = 20
                        End If
                        display_it()

                    Case 27	' general EPSON escape code
                        ' The actual command is the next byte, handled near the start of got_char.
                        epson1B_flag = True

                    Case 31	' General EPSON 1F escape sequence
                        'These are two-character Sequences that can affect the following character
                        epson1F_flag = True

                    Case 32	' ignored
                End Select
        End Select
    End Sub
    '**************************************************
    Private Sub display_it()
        Dim i As Integer

        cd1.Text = ""
        For i = 1 To 20
            If cd_data(i) = 0 Then
                cd1.Text = cd1.Text + " "
            Else
                cd1.Text = cd1.Text + Chr(cd_data(i))
            End If
        Next

        cd2.Text = ""
        For i = 21 To 40
            If cd_data(i) = 0 Then
                cd2.Text = cd2.Text + " "
            Else
                cd2.Text = cd2.Text + Chr(cd_data(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles input_char as one step of a byte-stream state machine: a pending cursor-position
    ''' byte first, then in model 1 the x/y sequence, the byte after 0x1B and the byte after 0x1F,
    ''' then control codes; what is left is written at the cursor unless ESC = suppression or
    ''' positioning is active.
    ''' </summary>
    Public Sub got_char()	' Input Char and Input Position Combined
        Dim i As Integer

        If position_flag Then
            position_flag = False
            ' Out-of-range positions are dropped, but the byte is still consumed and the flag is
            ' already cleared.
            If input_char >= 0 And input_char <= 39 Then
                cursor_position = input_char
            End If
            Exit Sub
        End If

        If model = 0 Then
            'Not Functional yet.
            Select Case input_char
                ' In model 0 every byte not in this list, including 27, falls through and is
                ' written as a character.
                Case 8, 9, 10, 13, 16, 17, 18, 24, 25, 28, 29, 30, 31
                    feature(input_char)
                    Exit Sub
            End Select
        Else

            If epson_position > 0 Then
                Select Case epson_position
                    Case 1
                        ' The first argument is the column, 1 to 20; any other byte cancels the
                        ' sequence and is swallowed.
                        If input_char >= 1 And input_char <= 20 Then
                            epson_position = 2
                            epsonx = input_char
                        Else
                            epson_position = 0
                        End If
                        Exit Sub

                    Case 2	' check y values
                        If input_char >= 1 And input_char <= 2 Then
                            ' Row and stored column give the position: x 5, y 2 gives (2 - 1) * 20
                            ' + 5 - 1 = 24, so the next character lands in cd_data(25).
                            input_char = (input_char - 1) * 20
                            input_char = input_char + epsonx - 1
                            cursor_position = input_char
                            epson_position = 0
                        Else
                            epson_position = 0
                        End If
                        Exit Sub
                End Select
            End If

            If epson1B_flag Then
                epson1B_flag = False
                Select Case input_char
                    ' ESC = starts suppression; its argument byte is examined further down.
                    Case AscW("=")
                        escequal_flag = 1
                        Exit Sub

                    Case 64	' "@"
                        ' ESC @ resets the display: blank cells, home cursor, and all scroll and
                        ' ESC = modes off.
                        For i = 1 To 40
                            cd_data(i) = 0
                        Next

                        cursor_position = 0
                        vscroll_flag = False
                        hscroll_flag = 0
                        escequal_flag = 0

                        display_it()
                        Exit Sub

                    Case Else
                        ' Any other byte after ESC is not consumed and is processed below as if no
                        ' ESC had come.
                        Exit Select
                End Select
            End If

            If epson1F_flag Then
                epson1F_flag = False
                Select Case input_char
                    Case 10	' Do feed function
                        ' 0x1F LF moves the cursor up one line only in scroll mode, e.g. 25
                        ' becomes 5 and 5 becomes -15 + 40 = 25; with scroll off it is swallowed.
                        If Not vscroll_flag Then
                        Else
                            cursor_position = cursor_position - 20
                            If cursor_position < 0 Then cursor_position = cursor_position + 40
                        End If
                        Exit Sub

                    Case 13	' Do CR Function
                        ' 0x1F CR goes to the last column of the current line, 19 or 39.
                        If cursor_position < 20 Then cursor_position = 19 Else cursor_position = 39
                        Exit Sub

                    Case 66	' "B"  ' EOM Scan
                        cursor_position = 39
                        Exit Sub

                    Case 36	' "$"  ' Cursor to X
                        ' Starts the two-byte x/y sequence handled at the top of this branch.
                        epson_position = 1
                        Exit Sub

                    Case 1	' Cursor to Y=0
                        ' Bytes 1, 2 and 3 pick the mode: 1 wrap with both scrolls off, 2 vertical
                        ' scroll, 3 horizontal scroll on the cursor's current line. Byte 2 leaves
                        ' hscroll_flag as it is, and hscroll wins in the wrap logic at the end.
                        vscroll_flag = False
                        hscroll_flag = 0
                        Exit Sub

                    Case 2	' Cursor to Y=1
                        vscroll_flag = True
                        Exit Sub

                    Case 3
                        If cursor_position < 20 Then hscroll_flag = 1 Else hscroll_flag = 2
                        Exit Sub

                End Select
            End If

            Select Case input_char
                ' Control bytes not consumed above go to feature; every other byte falls through
                ' as a character.
                Case 8, 9, 10, 11, 12, 13, 24, 27, 31
                    feature(input_char)
                    Exit Sub
            End Select
        End If

        ' The byte after ESC = decides: 1 moves to full suppression, 2 cancels it, anything else
        ' leaves the flag at 1; in all cases the byte itself is not displayed.
        If escequal_flag = 1 Then
            If input_char = 1 Then escequal_flag = 2 : Exit Sub
            If input_char = 2 Then escequal_flag = 0 : Exit Sub
        End If

        ' While suppression is on, printable bytes are dropped; control codes above still act, and
        ' ESC @ or model 0 byte 31 clears it.
        If escequal_flag <> 0 Then Exit Sub

        'Ignore other commands if they are not a general character function.

        If epson_position <> 0 Then Exit Sub

        ' Writes at the cursor's cell and advances; the checks below bring cursor_position back
        ' into range.
        cd_data(cursor_position + 1) = input_char
        cursor_position = cursor_position + 1

        If hscroll_flag = 1 Then
            If cursor_position > 19 Then cursor_position = 0
        ElseIf hscroll_flag = 2 Then
            If cursor_position > 39 Then cursor_position = 20
        ElseIf Not vscroll_flag Then
            If cursor_position > 39 Then cursor_position = 0
        Else
            If cursor_position > 39 Then
                cursor_position = 20
                For i = 21 To 40
                    cd_data(i - 20) = cd_data(i)
                    cd_data(i) = 0
                Next
            End If
        End If

        ' Every written character refreshes both text boxes.
        display_it()
        Exit Sub
    End Sub
End Class
