' One test a job of Form1, each on a small ROM loaded through File › Open ROM, then the rules they rest on.
Public Class Form1Tests
    <Fact>
    Sub StartShowsTheWindowAndRunsTheLoop()
        Dim form As New Form1
        ' Drive runs each lambda on its own timer tick while the form's loop is live, so these
        ' checks see the window as the program shows it.
        Drive(form, Sub()
                        ' The window is on the screen: its grey shows where the bare display is black.
                        Dim shot As New Bitmap(1, 1)
                        ' Copies the one screen pixel at client point (300, 200) into the 1×1
                        ' bitmap, so it matches BackColor only while the form is shown on screen.
                        Graphics.FromImage(shot).CopyFromScreen(form.PointToScreen(New Point(300, 200)), Point.Empty, shot.Size)
                        Assert.Equal(form.BackColor.ToArgb(), shot.GetPixel(0, 0).ToArgb())
                        Assert.Equal("Challenge8", form.Text)
                        Assert.Equal({"&File", "&Run"}, form.Menu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
                        ' The 64×32 display is scaled by four to 256×128, the same factor Lit uses
                        ' when it samples x * 4 + 2, y * 4 + 2.
                        Assert.Equal(New Size(256, 128), form.PictureBox1.BackgroundImage.Size)
                        Assert.False(Lit(form, 0, 0))
                        Assert.Equal(0, V(form, 15))
                        ' The designer leaves the label empty: only the loop's UpdateV fills it.
                        Assert.Equal("ProgramCounter: 0", form.lblPC.Text)
                    End Sub)
    End Sub

    <Fact>
    Sub OpenRomLoadsAt200WithTheFontAndClears()
        Dim form As New Form1
        Drive(form,
              Sub()
                  ' V0 = 3, I = font digit 3, draw it at (V1, V1)
                  OpenRom(form, &H6003, &HF029, &HD115)
                  Assert.True(form.MenuItem6.Enabled)
                  RunSteps(form, 3)
                  Assert.Equal("ProgramCounter: 206", form.lblPC.Text)
                  Assert.Equal("F", form.txtI.Text)
                  ' Digit 3 is E0 20 E0 20 E0.
                  Assert.Equal({True, True, True, False}, {Lit(form, 0, 0), Lit(form, 1, 0), Lit(form, 2, 0), Lit(form, 3, 0)})
                  ' Row 1 of digit 3 is &H20 = 00100000, lighting only x = 2.
                  Assert.Equal({False, False, True}, {Lit(form, 0, 1), Lit(form, 1, 1), Lit(form, 2, 1)})
                  ' A second load clears the screen left by the first ROM; DrawScreen repaints
                  ' before the pixel is read.
                  OpenRom(form, &H6105)
                  form.DrawScreen()
                  Assert.False(Lit(form, 0, 0))
              End Sub,
              Sub()
                  ' V0 is back to 0 from 3 and the PC to 200, so the load also reset the
                  ' registers; 6105 has not run.
                  Assert.Equal(0, V(form, 0))
                  Assert.Equal("ProgramCounter: 200", form.lblPC.Text)
              End Sub)
    End Sub

    <Fact>
    Sub OpenRomCancelledChangesNothing()
        Dim form As New Form1
        Drive(form,
              Sub() OpenRom(form, &H6005, &H6106),
              Sub()
                  RunSteps(form, 1)
                  ' Answer is armed before the click because PerformClick does not return until
                  ' the dialog closes; the watcher ticks inside the dialog's modal loop and
                  ' presses Cancel.
                  Answer(Sub(box) box.CancelButton.PerformClick())
                  form.MenuItem2.PerformClick()
                  RunSteps(form, 1)
                  ' V1 = 6 from the next step shows the cancelled open kept both the registers and
                  ' the PC instead of reloading from 200.
                  Assert.Equal({5, 6}, {V(form, 0), V(form, 1)})
                  Assert.Equal("ProgramCounter: 204", form.lblPC.Text)
              End Sub)
    End Sub

    <Fact>
    Sub GoRunsAbout500InstructionsASecond()
        Dim form As New Form1
        Dim clock As New Stopwatch
        Dim counted As Integer
        Drive(form,
              Sub() OpenRom(form, &H7001, &H1200),
              Sub()
                  ' V0 += 1, jump back: V0 counts every second instruction.
                  form.MenuItem6.PerformClick()
                  ' While running, MenuItem6 is disabled and MenuItem7 and MenuItem8 are enabled.
                  Assert.Equal({False, True, True}, {form.MenuItem6.Enabled, form.MenuItem7.Enabled, form.MenuItem8.Enabled})
              End Sub,
              Sub()
                  ' The loop only touches &H200 and &H202, so the label shows one of them.
                  Assert.Contains(form.lblPC.Text, {"ProgramCounter: 200", "ProgramCounter: 202"})
                  counted = V(form, 0)
                  clock.Start()
              End Sub,
              Sub()
                  ' At 500 instructions a second the two-instruction loop adds 250 a second to V0;
                  ' over one 300 ms tick that is about 75, accepted from 45 to 105.
                  Dim expected As Double = clock.Elapsed.TotalSeconds * 250
                  ' Adding 256 before Mod 256 undoes one wrap of V0 past 255, enough because fewer
                  ' than 256 increments fit in one tick.
                  Assert.InRange((V(form, 0) - counted + 256) Mod 256, expected * 0.6, expected * 1.4)
              End Sub)
    End Sub

    <Fact>
    Sub PauseKeepsStateAndGoResumes()
        Dim form As New Form1
        Dim paused As Integer
        Drive(form,
              Sub() OpenRom(form, &H7A01, &H7001, &H1202),
              Sub() form.MenuItem6.PerformClick(),
              Sub()
                  form.MenuItem7.PerformClick()
                  Assert.Equal({True, False, True}, {form.MenuItem6.Enabled, form.MenuItem7.Enabled, form.MenuItem8.Enabled})
                  ' UpdateV refreshes the register boxes so V reads the paused state.
                  form.UpdateV()
                  paused = V(form, 0)
                  Assert.True(paused > 0)
              End Sub,
              Sub()
                  ' A whole tick later V0 has not moved, so the pause stopped execution.
                  Assert.Equal(paused, V(form, 0))
                  form.MenuItem6.PerformClick()
              End Sub,
              Sub()
                  ' VA counts the passes through &H200: a resume does not go back there.
                  Assert.Equal(1, V(form, 10))
                  ' 7A01 runs only at &H200 and the loop is 7001 at &H202, so VA = 1 with V0 still
                  ' climbing means Go resumed at the paused PC.
                  Assert.True(V(form, 0) > paused)
              End Sub)
    End Sub

    <Fact>
    Sub StopReloadsTheRomAndGoRunsItAfresh()
        Dim form As New Form1
        ' V0 = the byte at &H210 + 1, stored back there; then draws digit V0 at (0, 0).
        Dim rom() As Integer = {&HA210, &HF065, &H7001, &HF055, &H6100, &HF029, &HD115, &H120E, &H200}
        Dim firstRun As Boolean() = Nothing
        ' All 2048 = 64 × 32 pixels in row order: p Mod 64 is x and p \ 64 is y.
        Dim screen = Function() Enumerable.Range(0, 2048).Select(Function(p) Lit(form, p Mod 64, p \ 64)).ToArray()
        Drive(form,
              Sub() OpenRom(form, rom),
              Sub() form.MenuItem6.PerformClick(),
              Sub()
                  ' The last word puts byte &H02 at &H210, so the run loads 2, adds 1 and stores 3
                  ' back; the jump at &H20E then loops on itself.
                  Assert.Equal(3, V(form, 0))
                  firstRun = screen()
                  Assert.True(Lit(form, 2, 1))
                  form.MenuItem8.PerformClick()
                  Assert.Equal({True, False, False}, {form.MenuItem6.Enabled, form.MenuItem7.Enabled, form.MenuItem8.Enabled})
              End Sub,
              Sub()
                  ' Stop cleared the registers and the screen.
                  Assert.Equal(0, V(form, 0))
                  Assert.DoesNotContain(True, screen())
                  form.MenuItem6.PerformClick()
              End Sub,
              Sub()
                  ' V0 is 3 again, not 4, because Stop reloaded the ROM from the file, restoring
                  ' the 2 the first run overwrote in memory.
                  Assert.Equal(3, V(form, 0))
                  Assert.Equal(firstRun, screen())
              End Sub)
    End Sub

    <Fact>
    Sub StepRunsOneInstructionAndReportsAFailure()
        Dim form As New Form1
        Drive(form,
              Sub() OpenRom(form, &H6005, &HD015, &H0),
              Sub()
                  form.MenuItem9.PerformClick()
                  Assert.Equal(5, V(form, 0))
                  Assert.Equal("ProgramCounter: 202", form.lblPC.Text)
                  ' Font digit 0 (40 A0 ...) at (5, 0).
                  form.MenuItem9.PerformClick()
                  ' D015 draws at (V0, V1) = (5, 0); the first font byte &H40 = 01000000 lights
                  ' only its second column, x = 6.
                  Assert.Equal({False, True, False}, {Lit(form, 5, 0), Lit(form, 6, 0), Lit(form, 7, 0)})
                  ' Armed before the third click, whose word 0000 fails and raises a box titled
                  ' "Step"; the PC still moves on to &H206.
                  Dim title = Accept()
                  form.MenuItem9.PerformClick()
                  Assert.Equal("Step", title())
                  Assert.Equal("ProgramCounter: 206", form.lblPC.Text)
                  Assert.True(form.MenuItem6.Enabled)
              End Sub)
    End Sub

    <Fact>
    Sub JumpsCallsReturnsAndSkips()
        Dim form As New Form1
        Drive(form, Sub()
                        ' Trace: the call to &H208 sets VB = 2 and returns to &H202, VA = 1, jump
                        ' to &H20C; 3B02 skips, 4B02 does not (VC = 1), 5AB0 does not (VD = 1),
                        ' 9AB0 skips to V0 = 4, and B21E jumps to &H21E + 4 = &H222, so VE = 1.
                        OpenRom(form, &H2208, &H6A01, &H120C, &H6AFF, &H6B02, &HEE, &H3B02, &H6C0F, &H4B02, &H6C01,
                                &H5AB0, &H6D01, &H9AB0, &H6D0F, &H6004, &HB21E, &H6EFF, &H6E01, &H1224)
                        ' Fifteen steps reach the jump-to-self at &H224; the last five repeat it.
                        RunSteps(form, 20)
                        ' A misfired skip or jump would run one of the FF or 0F loads at &H206,
                        ' &H20E, &H21A or &H220.
                        Assert.Equal({4, 1, 2, 1, 1, 1}, {V(form, 0), V(form, 10), V(form, 11), V(form, 12), V(form, 13), V(form, 14)})
                        Assert.Equal("ProgramCounter: 224", form.lblPC.Text)
                    End Sub)
    End Sub

    <Fact>
    Sub ArithmeticAndLogicSetTheirFlags()
        Dim form As New Form1
        ' V1 = 13, V2 = 10; results in V3 to VA, VF copied to VB to VE after 8XY4, 8XY5, 8XY6, 8XY7.
        Drive(form, Sub()
                        OpenRom(form, &H610D, &H620A, &H8310, &H8321, &H8410, &H8422, &H8510, &H8523, &H8610, &H8624, &H8BF0,
                                &H8710, &H8725, &H8CF0, &H8810, &H8816, &H8DF0, &H8920, &H8917, &H8EF0, &H6A8D, &H8A1E, &H7005)
                        RunSteps(form, 23)
                        ' Worked values: 13 Or 10 = 15, And = 8, Xor = 7, 13 + 10 = 23 with no
                        ' carry (VB = 0), 13 - 10 = 3 with no borrow (VC = 1), 13 >> 1 = 6
                        ' dropping a 1 (VD = 1), 8917 gives 13 - 10 = 3 (VE = 1), and &H8D << 1 =
                        ' 282 wraps to &H1A dropping a 1 (VF = 1).
                        Assert.Equal({5, 13, 10, 15, 8, 7, 23, 3, 6, 3, &H1A, 0, 1, 1, 1, 1}, Enumerable.Range(0, 16).Select(Function(r) V(form, r)))
                    End Sub)
    End Sub

    <Fact>
    Sub ArithmeticWrapsWithin0To255()
        Dim form As New Form1
        Drive(form, Sub()
                        ' VF starts at 7 so 7002 can be seen to leave it; each 8XF0 copies VF out
                        ' after the operation before it.
                        OpenRom(form, &H6F07, &H60FF, &H7002, &H8AF0, &H61C8, &H6264, &H8124, &H8BF0,
                                &H6303, &H6405, &H8345, &H8CF0, &H6505, &H6603, &H8567)
                        ' Results: 257 - 256 = 1, 300 - 256 = 44 and -2 + 256 = 254; the borrows
                        ' leave VF = 0.
                        RunSteps(form, 15)
                        ' 255 + 2 leaves VF alone, 200 + 100 carries, 3 - 5 and 3 - 5 by 8XY7 borrow.
                        Assert.Equal({1, 7, 44, 1, 254, 0, 254, 0}, {V(form, 0), V(form, 10), V(form, 1), V(form, 11), V(form, 3), V(form, 12), V(form, 5), V(form, 15)})
                    End Sub)
    End Sub

    <Fact>
    Sub IndexBcdStoreLoadAndRandom()
        Dim form As New Form1
        Drive(form, Sub()
                        ' I = 300, BCD of 254 there, I += 3, store V0-V2 at 303, I = 300, load V0-V5; V6, V7 random masked.
                        OpenRom(form, &HA300, &H60FE, &HF033, &H6103, &HF11E, &H6207, &HF255, &HA300, &HF565, &HC60F, &HC7F0)
                        RunSteps(form, 7)
                        Assert.Equal("303", form.txtI.Text)
                        RunSteps(form, 4)
                        ' BCD 2, 5, 4 at &H300 to &H302, then 254, 3, 7 stored at &H303 to &H305.
                        Assert.Equal({2, 5, 4, 254, 3, 7}, Enumerable.Range(0, 6).Select(Function(r) V(form, r)))
                        Assert.InRange(V(form, 6), 0, 15)
                        ' C7F0 masks the random byte with &HF0, so its low nibble is always zero.
                        Assert.Equal(0, V(form, 7) And &HF)
                    End Sub)
    End Sub

    <Fact>
    Sub DrawXorsWrapsAndFlagsCollisions()
        Dim form As New Form1
        ' Two rows of FF at (62, 31), three times.
        Drive(form, Sub()
                        ' I = &H20E, the address of the FFFF word, so each DAB2 draws two 8-pixel
                        ' rows from (62, 31).
                        OpenRom(form, &H6A3E, &H6B1F, &HA20E, &HDAB2, &HDAB2, &HDAB2, &H120C, &HFFFF)
                        RunSteps(form, 4)
                        ' Row one covers x = 62, 63 and wraps to 0 through 5 on y = 31.
                        Assert.Equal({False, True, True, True, True, False}, {Lit(form, 61, 31), Lit(form, 62, 31), Lit(form, 63, 31), Lit(form, 0, 31), Lit(form, 5, 31), Lit(form, 6, 31)})
                        ' Row two wraps from y = 31 to y = 0; y = 1 stays dark.
                        Assert.Equal({True, True, False}, {Lit(form, 62, 0), Lit(form, 5, 0), Lit(form, 5, 1)})
                        Assert.Equal(0, V(form, 15))
                        RunSteps(form, 1)
                        ' The second draw XORs every pixel off and sets VF = 1; the third draws on
                        ' a blank area, so VF is 0 again.
                        Assert.Equal({False, False}, {Lit(form, 62, 31), Lit(form, 5, 0)})
                        Assert.Equal(1, V(form, 15))
                        RunSteps(form, 1)
                        Assert.Equal(0, V(form, 15))
                    End Sub)
    End Sub

    <Fact>
    Sub KeysMapOntoTheKeypad()
        Dim form As New KeyForm
        Dim keypad() As Keys = {Keys.X, Keys.D1, Keys.D2, Keys.D3, Keys.Q, Keys.W, Keys.E, Keys.A, Keys.S, Keys.D, Keys.Z, Keys.C, Keys.D4, Keys.R, Keys.F, Keys.V}
        Drive(form, Sub()
                        OpenRom(form, &HF00A, &H1200)
                        For value As Integer = 0 To 15
                            form.Press(keypad(value), True)
                            ' F00A stores the held key's value in V0, then 1200 jumps back;
                            ' releasing before the next press keeps one key held at a time.
                            RunSteps(form, 2)
                            form.Press(keypad(value), False)
                            Assert.Equal(value, V(form, 0))
                        Next
                    End Sub)
    End Sub

    <Fact>
    Sub WaitAndSkipsFollowTheHeldKey()
        Dim form As New KeyForm
        ' V1 = the key awaited; then VA counts passes with it up, VB with it down.
        Drive(form, Sub()
                        OpenRom(form, &HF10A, &HE19E, &H7A01, &HE1A1, &H7B01, &H1202)
                        form.Press(Keys.P, True)
                        RunSteps(form, 3)
                        ' P maps to no keypad value, so F10A keeps waiting at &H200.
                        Assert.Equal("ProgramCounter: 200", form.lblPC.Text)
                        form.Press(Keys.W, True)
                        RunSteps(form, 5)
                        ' With W (5) held: F10A sets V1 = 5, E19E skips 7A01, E1A1 does not skip,
                        ' so VB = 1 and the jump returns to &H202.
                        Assert.Equal({5, 0, 1}, {V(form, 1), V(form, 10), V(form, 11)})
                        form.Press(Keys.W, False)
                        RunSteps(form, 4)
                        ' With W up, the four steps at &H202, &H204, &H206 and &H20A add one to VA
                        ' while E1A1 skips 7B01.
                        Assert.Equal({1, 1}, {V(form, 10), V(form, 11)})
                    End Sub)
    End Sub

    <Fact>
    Sub DelayTimerCountsDownToZero()
        Dim form As New Form1
        ' Delay and sound = 120, then V1 = delay over and over.
        Drive(form,
              Sub() OpenRom(form, &H6078, &HF015, &HF018, &HF107, &H1206),
              Sub() form.MenuItem6.PerformClick(),
              Sub()
                  ' Eight Nothing steps follow, so the last check comes about three seconds after
                  ' Go, when the delay and V1 must both be 0.
                  Dim delay As Integer = CInt(form.txtDelay.Text)
                  Assert.InRange(delay, 60, 115)
                  ' V1 was copied from the delay a moment before the box was filled, so it may be
                  ' slightly above the shown delay but not below it.
                  Assert.InRange(V(form, 1), delay, delay + 2)
              End Sub,
              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
              Sub() Assert.Equal({"0", "0"}, {form.txtDelay.Text, form.txtV1.Text}))
    End Sub

    <Fact>
    Sub ErrorsWhileRunningPauseWithAWhoopsBox()
        Dim form As New Form1
        Dim title As Func(Of String) = Nothing
        ' An unsupported 0123, a return with an empty stack, then VA = 1.
        Drive(form,
              Sub() OpenRom(form, &H123, &HEE, &H6A01, &H1206),
              Sub()
                  ' Armed before Go so the watcher accepts the box shown when 0123 fails while
                  ' running.
                  title = Accept()
                  form.MenuItem6.PerformClick()
              End Sub,
              Sub()
                  Assert.Equal("Whoops", title())
                  Assert.Equal("ProgramCounter: 202", form.lblPC.Text)
                  Assert.True(form.MenuItem6.Enabled)
                  ' The next Go resumes at 00EE, which fails on the empty stack with the same box.
                  title = Accept()
                  form.MenuItem6.PerformClick()
              End Sub,
              Sub()
                  Assert.Equal("Whoops", title())
                  ' VA is still 0, so the second failure also stopped the run before 6A01.
                  Assert.Equal(0, V(form, 10))
                  form.MenuItem6.PerformClick()
              End Sub,
              Sub() Assert.Equal(1, V(form, 10)))
    End Sub

    <Fact>
    Sub ExitEndsTheLoopAndDisposesTheForm()
        Dim form As New Form1
        ' Exit closes and disposes the form, so Application.Run returns and the failing second
        ' step never runs.
        Drive(form, Sub() form.MenuItem4.PerformClick(), Sub() Assert.Fail("the form is still running"))
        Assert.True(form.IsDisposed)
    End Sub
End Class
