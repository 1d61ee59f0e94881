' Emulates a small bytecode machine inside a Windows Form, with a 64 KB byte memory, sixteen byte
' registers, an index register, a return-address stack, two countdown timers, a 16-key keypad and
' a 64x32 pixel screen. Opening a file puts a font table at address 0 and the program at 0x200,
' and the Run, Pause, Reset and Step menu items then change GoFlag or execute single instructions.
' Form1_Load does not return while the form is open: it loops, running about 500 instructions per
' elapsed second through ProcessInstruction2 while GoFlag is Running, then refreshing the register
' display and screen. Each pass pumps events, so menu clicks, key presses and timer ticks change
' the shared fields between passes. Closing only sets CloseMe, which ends that loop.
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Random
Imports System.Runtime.InteropServices
Imports System.io

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Flag used to communicate whether we're currently running/stopped etc
    Enum RunningFlag As Integer
        Stopped = 0
        Running = 1
        Paused = 2
    End Enum
    ''' <summary>
    ''' Read by the Form1_Load loop on every pass, so menu handlers start, pause or stop execution
    ''' just by changing it.
    ''' </summary>
    Dim GoFlag As RunningFlag
    Dim Draw As Graphics = Me.CreateGraphics
    Dim ScreenImage As Bitmap
    Dim CloseMe As Boolean = False
    Dim KeyMap As Collections.Hashtable = New Collections.Hashtable
    ''' <summary>
    ''' Machine memory: the font table sits at 0, programs load at 0x200, and instructions, sprites
    ''' and the FX33/FX55/FX65 stores all address it through ProgramCounter or Index.
    ''' </summary>
    Dim FileByteCode() As Byte = New Byte(65535) {}
    ''' <summary>
    ''' Registers(15) doubles as the flag register that carry, borrow, shift and sprite-collision
    ''' instructions write.
    ''' </summary>
    Dim Registers(16) As Byte
    Dim Index As Long
    Dim DelayTimer As Integer
    Dim SoundTimer As Integer
    Dim ProgramCounter As Integer
    ''' <summary>
    ''' Holds the return addresses pushed by 2NNN and popped by 00EE.
    ''' </summary>
    Dim ProgramStack As Collections.Stack = New Collections.Stack
    ''' <summary>
    ''' Last fetched 16-bit instruction word, shown in hex by UpdateV.
    ''' </summary>
    Dim Instruction As Long
    Dim Instruction1 As Byte
    Dim Instruction2 As Byte

    ''' <summary>
    ''' One 32-bit colour per screen pixel, row-major with 64 per row, so only the first 2048
    ''' entries are used; each is 0 (off) or &amp;HFFFFFF (on).
    ''' </summary>
    Dim ScreenBuffer(6400) As Integer
    Dim ScreenColor(2048) As Color
    Dim RandomNumberSource As Random = New Random
    'screenBitmap is where we store our screen buffer
    Dim screenBitmap As New Bitmap(64, 32)

    'ScaledScreen is where we do our upscale and draw from
    Dim ScaledScreen As Bitmap = New Bitmap(256, 128)
    'ScaledGraphics draws on ScaledScreen (Make GDI+ Draw)
    Dim ScaledGraphics As Graphics = Graphics.FromImage(ScaledScreen)
    ''' <summary>
    ''' Indexed by keypad value 0 to 15 and True while the mapped keyboard key is held down.
    ''' </summary>
    Dim KeyGrid(16) As Boolean

    ''' <summary>
    ''' Loads a program: the font table goes to address 0 and the file bytes to 0x200, then the
    ''' screen and registers are cleared. The state is set to Stopped, so Run (MenuItem6) restarts
    ''' at 0x200.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            ' Initialize all the needed bytecode 
            ProgramCounter = &H200
            GoFlag = RunningFlag.Stopped
            MenuItem6.Enabled = True

            ' Sixteen 5-byte entries, which FX29 addresses as VX * 5.
            Dim HexFont() As Byte = {&H40, &HA0, &HA0, &HA0, &H40, _
                                    &H40, &HC0, &H40, &H40, &HE0, _
                                    &HE0, &H20, &HE0, &H80, &HE0, _
                                    &HE0, &H20, &HE0, &H20, &HE0, _
                                    &HA0, &HA0, &HE0, &H20, &H20, _
                                    &HE0, &H80, &HE0, &H20, &HE0, _
                                     &HE0, &H80, &HE0, &HA0, &HE0, _
                                     &HE0, &H20, &H20, &H20, &H20, _
                                     &HE0, &HA0, &HE0, &HA0, &HE0, _
                                     &HE0, &HA0, &HE0, &H20, &H20, _
                                        &HE0, &HA0, &HE0, &HA0, &HA0, _
                                    &HC0, &HA0, &HC0, &HA0, &HC0, _
                                    &HE0, &H80, &H80, &H80, &HE0, _
                                    &HC0, &HA0, &HA0, &HA0, &HC0, _
                                     &HE0, &H80, &HE0, &H80, &HE0, _
                                    &HE0, &H80, &HE0, &H80, &H80}
            HexFont.CopyTo(FileByteCode, 0)
            Dim ToCopy() As Byte
            Dim ClearIndex As Object = 0
            ' Reads the whole file in one call; the length is taken from the underlying stream.
            Dim RomReader As New System.IO.BinaryReader(New System.IO.FileStream(OpenFileDialog1.FileName, FileMode.Open, FileAccess.Read))
            ToCopy = RomReader.ReadBytes(RomReader.BaseStream.Length())
            RomReader.Close()
            ' A file longer than 0x10000 - 0x200 bytes does not fit in memory, and CopyTo throws.
            ToCopy.CopyTo(FileByteCode, &H200)
            ClearIndex = 0
            ' Only the 2048 visible pixels are cleared, matching the range DrawScreen copies.
            While ClearIndex < 2048
                ScreenBuffer(ClearIndex) = 0
                ClearIndex += 1
            End While
            ClearIndex = 0
            While ClearIndex < 16
                Registers(ClearIndex) = 0
                ClearIndex += 1
            End While

            Dim Y As Integer
            Dim X As Integer

            ' Mirrors the cleared buffer into screenBitmap as black and white pixels.
            For Y = 0 To 31
                For X = 0 To 63
                    If ScreenBuffer(X + Y * 64) = 0 Then
                        screenBitmap.SetPixel(X, Y, Color.Black)
                    Else
                        screenBitmap.SetPixel(X, Y, Color.White)
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Besides setting up the drawing surfaces and the key map, this handler hosts the emulator's
    ''' main loop and only finishes once CloseMe is set, after which it disposes the bitmaps and the
    ''' form.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ScreenImage = New Bitmap(64, 32, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
        ' NearestNeighbor with a half pixel offset makes the 4x upscale in DrawScreen produce
        ' sharp square pixels rather than blurred ones.
        ScaledGraphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
        ScaledGraphics.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.Half
        'Set up our picture box.
        PictureBox1.BackgroundImage = ScaledScreen
        ' Initialize Keys
        KeyMap.Add(Keys.D1, &H1)
        ' The sixteen Add calls map a 4x4 block of keyboard keys (1-4, Q-R, A-F, Z-V) to keypad
        ' values; the keyboard key is the Hashtable key and the keypad value is the stored value.
        KeyMap.Add(Keys.D2, &H2)
        KeyMap.Add(Keys.D3, &H3)
        KeyMap.Add(Keys.D4, &HC)

        KeyMap.Add(Keys.Q, &H4)
        KeyMap.Add(Keys.W, &H5)
        KeyMap.Add(Keys.E, &H6)
        KeyMap.Add(Keys.R, &HD)

        KeyMap.Add(Keys.A, &H7)
        KeyMap.Add(Keys.S, &H8)
        KeyMap.Add(Keys.D, &H9)
        KeyMap.Add(Keys.F, &HE)

        KeyMap.Add(Keys.Z, &HA)
        KeyMap.Add(Keys.X, &H0)
        KeyMap.Add(Keys.C, &HB)
        KeyMap.Add(Keys.V, &HF)
        'Show our window to the user! Under Mono, Show maps a form during Load only once it is hidden.
        Me.Visible = False
        Me.Show()
        ' Elapsed time is measured from the start of the previous pass, so the instruction count
        ' tracks real time however long drawing and event handling take.
        Dim LastPassStart As DateTime = System.DateTime.Now
        While Not CloseMe
            Dim MyTime As DateTime = System.DateTime.Now
            Dim TimePassed As TimeSpan = MyTime.Subtract(LastPassStart)
            Dim AI As Integer
            If GoFlag = RunningFlag.Running Then
                Try
                    ' Runs about 500 instructions per second of elapsed time; for example, a 20 ms
                    ' pass gives 0.02 * 500 = 10 instructions, and a pass shorter than about 1 ms
                    ' runs none.
                    For AI = 1 To TimePassed.TotalSeconds * 500
                        ProcessInstruction2()
                    Next
                Catch ex As Exception
                    ' Any exception from an instruction, such as an unsupported opcode or stack
                    ' underflow, pauses execution instead of ending the loop, and Run can resume
                    ' from the current ProgramCounter.
                    GoFlag = RunningFlag.Paused
                    MenuItem6.Enabled = True
                    MessageBox.Show(Me, "Error: " & ex.Message, "Whoops", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
            ' The display and screen refresh on every pass, even when paused or stopped.
            UpdateV()
            DrawScreen()
            ' This is the only place window messages get processed, so key handlers, menu clicks,
            ' the Closing handler and ProgramTimer ticks all run here, between instruction
            ' batches.
            System.Windows.Forms.Application.DoEvents()
            ' Reusing MyTime instead of reading the clock again keeps the time spent in this pass
            ' counted in the next pass's TimePassed.
            LastPassStart = MyTime
        End While
        ScreenImage.Dispose()
        ScaledScreen.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Run/continue: from Stopped it restarts at 0x200, from Paused it resumes at the current
    ''' ProgramCounter, and while Running it does nothing. Pause and Reset are then enabled.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        If GoFlag = RunningFlag.Stopped Then
            ProgramCounter = &H200
            GoFlag = RunningFlag.Running
            MenuItem6.Enabled = False
            MenuItem7.Enabled = True
            MenuItem8.Enabled = True
        ElseIf GoFlag = RunningFlag.Paused Then
            GoFlag = RunningFlag.Running
            MenuItem6.Enabled = False
            MenuItem7.Enabled = True
            MenuItem8.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Copies machine state into the debug controls: registers in decimal, and Index, the last
    ''' instruction word and ProgramCounter in hex.
    ''' </summary>
    Function UpdateV()
        txtV0.Text = CStr(Registers(0))
        txtV1.Text = CStr(Registers(1))
        txtV2.Text = CStr(Registers(2))
        txtV3.Text = CStr(Registers(3))
        txtV4.Text = CStr(Registers(4))
        txtV5.Text = CStr(Registers(5))
        txtV6.Text = CStr(Registers(6))
        txtV7.Text = CStr(Registers(7))
        txtV8.Text = CStr(Registers(8))
        txtV9.Text = CStr(Registers(9))
        txtVA.Text = CStr(Registers(10))
        txtVB.Text = CStr(Registers(11))
        txtVC.Text = CStr(Registers(12))
        txtVD.Text = CStr(Registers(13))
        txtVE.Text = CStr(Registers(14))
        txtVF.Text = CStr(Registers(15))
        txtI.Text = Hex(Index)
        txtCurrentKey.Text = Hex(Instruction)
        txtDelay.Text = CStr(DelayTimer)
        lblPC.Text = "ProgramCounter: " & Hex(ProgramCounter)
    End Function

    ''' <summary>
    ''' Pushes ScreenBuffer into ScreenImage, scales it 4x onto ScaledScreen, which is the picture
    ''' box's background image, and invalidates the box so it repaints.
    ''' </summary>
    Function DrawScreen()
        Dim BitDat As Drawing.Imaging.BitmapData
        ' WriteOnly locking skips reading the old pixels, since every pixel is overwritten.
        BitDat = ScreenImage.LockBits(New Rectangle(0, 0, 64, 32), Drawing.Imaging.ImageLockMode.WriteOnly, Drawing.Imaging.PixelFormat.Format32bppRgb)
        ' Copies 2048 Integers, 64 * 32 pixels of 4 bytes each, as one block; 64 pixels * 4 bytes
        ' is 256 bytes per row, so the rows are laid out back to back. In the 32bpp RGB format
        ' &HFFFFFF is white and 0 is black.
        System.Runtime.InteropServices.Marshal.Copy(ScreenBuffer, 0, BitDat.Scan0, 2048)
        ScreenImage.UnlockBits(BitDat)
        'Draw our screen buffer scaled up to the picture box
        ScaledGraphics.DrawImage(ScreenImage, 0, 0, 256, 128)
        'Invalidating makes the image refresh
        PictureBox1.Invalidate()
    End Function

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Me.Close()
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'CloseMe will end the program
        CloseMe = True
        ' Cancelling keeps the form alive until the Form1_Load loop sees CloseMe and disposes it
        ' itself.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Fetches the big-endian word at ProgramCounter, advances ProgramCounter by 2, then dispatches
    ''' on the top nibble and, for groups 0, 8, E and F, on lower bits. It throws for unsupported
    ''' opcodes and stack underflow, leaving the caller to handle the error.
    ''' </summary>
    Function ProcessInstruction2()
        ' Use a stack to implement sub and rts
        Instruction1 = (FileByteCode(ProgramCounter))
        Instruction2 = (FileByteCode(ProgramCounter + 1))
        Instruction = Instruction1
        ' For example, bytes 8A and 34 give Instruction = 8A34, VX = A, VY = 3 and top nibble 8,
        ' with sub-op 4 selected from the low nibble.
        Instruction = (Instruction << 8) + Instruction2
        Dim VX As Integer, VY As Integer
        VX = (Instruction1 And &HF)
        VY = (Instruction2 >> 4) And &HF
        ' ProgramCounter is advanced before execution, so a skip only adds 2 more, calls push the
        ' address of the following instruction, and FX0A subtracts 2 to repeat itself.
        ProgramCounter += 2
        Select Case ((Instruction And &HF000) >> 12)
            Case 0
                'Returns and CLS 
                Select Case Instruction And &HFF
                    Case &HEE
                        ' Popping an empty stack would throw a less descriptive error, so this
                        ' check names the fault.
                        If ProgramStack.Count = 0 Then
                            Throw New Exception("Stack underflow")
                        End If
                        ProgramCounter = CInt(ProgramStack.Pop())
                    Case &HE0
                        ' Should do a clear screen here :)
                        For I As Integer = 0 To 2047
                            ScreenBuffer(I) = 0
                        Next
                    Case Else
                        Throw New Exception("Unsupported 0XXX instruction: " & Instruction.ToString("X4"))
                End Select
            Case 1
                ' JMP
                ProgramCounter = (Instruction And &HFFF)
            Case 2
                ' JMPSUB
                ProgramStack.Push(ProgramCounter)
                ProgramCounter = (Instruction And &HFFF)
            Case 3
                ' Skip next instruction if VX = Instruction2
                If (Registers(VX) = Instruction2) Then
                    ProgramCounter += 2
                End If
            Case 4
                ' Skip next instruction if VX <> Instruction2
                If (Registers(VX) <> Instruction2) Then
                    ProgramCounter += 2
                End If
            Case 5
                'Skip next if Vy = Vx
                If (Registers(VX) = Registers(VY)) Then
                    ProgramCounter += 2
                End If
            Case 6
                ' MVI
                Registers(VX) = Instruction2
            Case 7
                ' Add, no carry 
                Registers(VX) += Instruction2
            Case 8
                Select Case Instruction2 And &HF
                    Case 0
                        Registers(VX) = Registers(VY)
                    Case 1
                        Registers(VX) = Registers(VX) Or Registers(VY)
                    Case 2
                        Registers(VX) = Registers(VX) And Registers(VY)
                    Case 3
                        Registers(VX) = Registers(VX) Xor Registers(VY)
                    Case 4
                        ' The sum is widened to Integer before comparing, so a carry shows up; for
                        ' example, 200 + 100 = 300 > 255 sets VF to 1.
                        Registers(15) = IIf((CInt(Registers(VX)) + Registers(VY)) > 255, 1, 0)
                        Registers(VX) += Registers(VY)
                    Case 5
                        ' VF is 1 when no borrow occurs; for example, VX = 5 and VY = 5 gives VF =
                        ' 1.
                        Registers(15) = IIf(Registers(VX) >= Registers(VY), 1, 0)
                        Registers(VX) -= Registers(VY)
                    Case 6
                        ' VF receives the bit shifted out at the low end.
                        Registers(15) = (Registers(VX) And &H1)
                        Registers(VX) >>= 1
                    Case 7
                        ' A reversed subtraction, VY - VX, with VF = 1 when VY >= VX.
                        Registers(15) = IIf(Registers(VY) >= Registers(VX), 1, 0)
                        Registers(VX) = (Registers(VY) - Registers(VX))
                    Case &HE
                        ' VF receives the top bit before the left shift; for example, 0x81 gives
                        ' VF = 1.
                        Registers(15) = (Registers(VX) And (&H80)) >> 7
                        Registers(VX) <<= 1
                    Case Else
                        Throw New Exception("Unsupported 8XXX instruction: " & Instruction.ToString("X4"))
                End Select
            Case 9
                'Skip next if Vy <> Vx
                If (Registers(VX) <> Registers(VY)) Then
                    ProgramCounter += 2
                End If
            Case 10
                'MVI
                Index = (Instruction And &HFFF)
            Case 11
                'JMPB
                ProgramCounter = (Instruction And &HFFF) + Registers(0)
            Case 12
                ' RND Vx, Instruction2
                Registers(VX) = RandomNumberSource.Next And Instruction2
            Case 13
                ' DVX X, Y, z
                ' DRAW
                ' Get size of draw
                Registers(15) = 0
                Dim SpriteX As Integer = Registers(Instruction1 And &HF)
                Dim SpriteY As Integer = Registers(((Instruction2) And &HF0) >> 4)
                Dim SpriteRows As Integer = Instruction2 And &HF
                ' Each sprite row is one byte read from Index + Row, drawn most significant bit
                ' first across 8 pixels; the low nibble gives 0 to 15 rows, and 0 draws nothing.
                For Row As Integer = 0 To SpriteRows - 1
                    ' Get Byte of sprite at position Index
                    Dim SpriteByte As Byte = FileByteCode(Index + Row)
                    ' Draw paint that doesn't stink :)
                    For PixelX As Integer = SpriteX To SpriteX + 7
                        Dim PixelSet As Boolean = (SpriteByte And &H80) <> 0
                        SpriteByte <<= 1
                        ' Is this pixel drawable?
                        If PixelSet Then

                            ' Masking wraps sprites around the edges; for example, SpriteX = 60
                            ' puts the seventh pixel at X = 66 And 63 = 2, and row 33 And 31 = 1.
                            Dim CalcPos As Integer = ((PixelX And &H3F) + ((((Row + SpriteY) And &H1F)) * (64)))
                            Dim Pixel As Object = ScreenBuffer(CalcPos)
                            ' Check if current pixel is on
                            If Pixel = 0 Then
                                ' Off, toggle to on
                                Pixel = &HFFFFFF
                            Else
                                ' On, toggle to off
                                Pixel = &H0
                                ' Drawing XORs pixels, so drawing the same sprite twice erases it
                                ' and flags a collision.
                                Registers(15) = 1
                            End If

                            'Set pixel in screen buffer
                            ScreenBuffer(CalcPos) = Pixel
                        End If
                    Next
                Next

            Case 14
                Select Case (Instruction2)
                    Case &H9E
                        ' VX holds the keypad value to test; the skip happens only while that key
                        ' is held down.
                        If KeyGrid(Registers(Instruction1 And &HF)) Then
                            ProgramCounter += 2
                        End If
                    Case &HA1
                        If Not KeyGrid(Registers(Instruction1 And &HF)) Then
                            ProgramCounter += 2
                        End If
                    Case Else
                        Throw New Exception("Unsupported EXXX instruction: " & Instruction.ToString("X4"))
                End Select
            Case 15
                Select Case Instruction2
                    Case &H7
                        Registers(VX) = DelayTimer
                    Case &HA
                        ' Waits for a key without blocking the form: if no key is down, rewinding
                        ' ProgramCounter makes the next call run this instruction again. When
                        ' several keys are held, the lowest keypad value wins.
                        Dim KeyFound As Boolean = False
                        Dim KeyIdx As Integer
                        For KeyIdx = 0 To 15
                            If KeyGrid(KeyIdx) Then
                                Registers(Instruction1 And &HF) = KeyIdx
                                KeyFound = True
                                Exit For
                            End If
                        Next
                        If Not KeyFound Then
                            ProgramCounter -= 2
                        End If
                    Case &H15
                        DelayTimer = Registers(VX)
                    Case &H18
                        SoundTimer = Registers(VX)
                    Case &H1E
                        Index += Registers(VX)
                    Case &H29
                        ' Points Index at the 5-byte font entry for the low value held in VX; for
                        ' example, VX = 3 gives Index = 15.
                        Index = (Registers(VX)) * 5 'VX holds the character to dislpay in Index
                    Case &H33
                        ' Stores the decimal digits of VX at Index, Index+1 and Index+2; for
                        ' example, 254 gives 2, 5 and 4, since 254 - 200 = 54, Floor(5.4) = 5 and
                        ' 54 - 50 = 4.
                        Dim Temp As Integer = Registers(VX)
                        'VX holds the decimal to be broken down
                        'Store bcd higher ordder at Index
                        FileByteCode(Index + 0) = Math.Floor((Temp) / 100)
                        Temp -= (FileByteCode(Index + 0) * 100)
                        FileByteCode(Index + 1) = Math.Floor((Temp) / 10)
                        Temp -= (FileByteCode(Index + 1) * 10)
                        ' Store ,oe significant
                        FileByteCode(Index + 2) = Math.Floor(Temp)
                    Case &H55
                        ' Copies V0 through VX inclusive, with Index left unchanged; FX65 below is
                        ' the same loop in reverse.
                        For i As Integer = 0 To VX
                            FileByteCode(Index + i) = Registers(i)
                        Next
                    Case &H65
                        'Bottom of page 7
                        For i As Integer = 0 To VX
                            Registers(i) = FileByteCode(Index + i)
                        Next

                    Case Else
                        Throw New Exception("Unsupported FXXX instruction: " & Instruction.ToString("X4"))
                End Select
        End Select
    End Function

    Private Sub KeyStateChanged(ByVal keyChanged As Keys, ByVal isDown As Boolean)
        ' Hashtable indexing returns Nothing for keys not in KeyMap, so unmapped keys are ignored.
        Dim KeypadValue = KeyMap(keyChanged)
        If KeypadValue Is Nothing Then Exit Sub
        KeyGrid(CInt(KeypadValue)) = isDown
    End Sub

    ' Handles key down
    Private Sub EmulatorKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyStateChanged(e.KeyCode, True)
    End Sub
    ' Handles key up
    Private Sub EmulatorKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        KeyStateChanged(e.KeyCode, False)
    End Sub
    ''' <summary>
    ''' Pause keeps ProgramCounter and all state, so Run resumes from here.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        GoFlag = RunningFlag.Paused
        MenuItem6.Enabled = True
        MenuItem7.Enabled = False
        MenuItem8.Enabled = True
    End Sub

    ''' <summary>
    ''' Reset reloads the program from the last opened file into 0x200 and clears the screen and
    ''' registers. The Stopped state makes the next Run restart at 0x200.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        ' Initialize all the needed bytecode
        GoFlag = RunningFlag.Stopped
        MenuItem6.Enabled = True

        MenuItem7.Enabled = False
        MenuItem8.Enabled = False
        Dim j As Object = 0
        ' Uses Visual Basic file number 1, whose Seek positions are 1-based, so memory offset j
        ' maps to file position j + 1.
        FileOpen(1, OpenFileDialog1.FileName, OpenMode.Binary, OpenAccess.Read)
        While j < FileLen(OpenFileDialog1.FileName)
            ' Reads two bytes per pass, the second only when it lies inside the file, so
            ' odd-length files still load completely.
            Seek(1, j + 1)
            FileGet(1, FileByteCode(&H200 + j))
            Seek(1, j + 2)
            If j + 1 < FileLen(OpenFileDialog1.FileName) Then FileGet(1, FileByteCode(&H200 + j + 1))
            j += 2
        End While
        FileClose(1)
        j = 0
        While j < 2048
            ScreenBuffer(j) = 0
            j += 1
        End While
        j = 0
        While j < 16
            Registers(j) = 0
            j += 1
        End While
        Dim Y As Integer
        Dim X As Integer

        For Y = 0 To 31
            For X = 0 To 63
                If ScreenBuffer(X + Y * 64) = 0 Then
                    screenBitmap.SetPixel(X, Y, Color.Black)
                Else
                    screenBitmap.SetPixel(X, Y, Color.White)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Executes exactly one instruction whatever GoFlag is; an error is only reported, leaving
    ''' GoFlag and the menu state unchanged, then the screen and register display refresh at once.
    ''' </summary>
    Private Sub StepInstruction()
        Try
            ProcessInstruction2()
        Catch ex As Exception
            MessageBox.Show(Me, "Couldn't step: " & ex.Message, "Step", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        DrawScreen()
        UpdateV()

    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        StepInstruction()
    End Sub

    ''' <summary>
    ''' FX07 reads DelayTimer and FX15/FX18 set the two timers; this handler is the only place they
    ''' count down.
    ''' </summary>
    Private Sub ProgramTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgramTimer.Tick
        ' The 15 ms timer gives roughly 60 ticks per second, and both timers stop at 0.
        If DelayTimer > 0 Then DelayTimer -= 1
        If SoundTimer > 0 Then SoundTimer -= 1

    End Sub
End Class
