Imports System.IO

Public Class ControlTests
    ''' <summary>
    ''' xUnit builds a new ControlTests for each test, so every test starts with an empty list of
    ''' the row indices that Read_Click reported.
    ''' </summary>
    Private ReadOnly _reads As New List(Of UShort)

    ''' <summary>
    ''' Subscribes to the control's Read_Click and records only the row index, ignoring shift, so
    ''' that the tests can assert which rows asked for a read and in what order.
    ''' </summary>
    Private Function Watched(ByVal c As calibrateUserControl) As calibrateUserControl
        AddHandler c.Read_Click, Sub(i, shift) _reads.Add(i)
        Return c
    End Function

    <Fact>
    Public Sub ReadNeedsANumericLoadAndAnOkToOverwrite()
        OnUi(Sub()
                 Dim c As calibrateUserControl = Watched(NewControl())
                 Dim read As Button = Find(Of Button)(c, "cmdRead1")
                 ' Row 1 has no load yet, so this click must not raise Read_Click; nor must the
                 ' next one, whose load "1-2" is not a number.
                 read.PerformClick()
                 c(1) = "1-2"
                 read.PerformClick()
                 Assert.Empty(_reads)
                 c(1) = "40"
                 read.PerformClick()
                 Assert.Equal({1US}, _reads)
                 c.CC(2) = "1500"
                 ' Answer starts a timer before the click because the click opens a modal dialog;
                 ' the timer presses OK in it, and only then does the second read of row 1 go
                 ' through.
                 Answer("OK")
                 read.PerformClick()
                 Assert.Equal({1US, 1US}, _reads)
                 ' Read 3 Times on the next-to-last row reads the two rows that there are.
                 Answer("OK=0")
                 ' Sets the wait time to 0 through its dialog, typing 0 in the text box and
                 ' pressing OK, before the multi-read below.
                 CType(Field(c, "_mnuSetWaitTime"), ToolStripMenuItem).PerformClick()
                 c(9) = "5"
                 ' The message of a right-click on the row's Read opens its menu.
                 Dim read9 As Button = Find(Of Button)(c, "cmdRead9")
                 ' WndProc is protected, so it is invoked through reflection. &H7B is
                 ' WM_CONTEXTMENU, and an lParam of -1 is the keyboard form of that message, which
                 ' carries no cursor position.
                 GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(read9, {Message.Create(read9.Handle, &H7B, IntPtr.Zero, New IntPtr(-1))})
                 CType(Field(c, "_mnuReadNTimes"), ToolStripMenuItem).PerformClick()
                 ' With MaxCalibrationPoints = 11 the rows run 0 to 10, so row 9 is the
                 ' next-to-last row and reports rows 9 and 10. Row 9's load of 5 is copied into
                 ' row 10.
                 Assert.Equal({1US, 1US, 9US, 10US}, _reads)
                 Assert.Equal("5", c(10))
             End Sub)
    End Sub

    <Fact>
    Public Sub OffsetsFromZeroThenFromThePreviousRowAfterARightClick()
        OnUi(Sub()
                 Dim c As calibrateUserControl = NewControl()
                 Dim offsets As Label() = CType(Field(c, "_lblCCOffset"), Label())
                 c.CC(0) = "1000" : c.CC(1) = "1500" : c.CC(2) = "2100"
                 ' Offsets start from row 0's count: 1500 - 1000 = 500 and 2100 - 1000 = 1100. A
                 ' row without a count shows an empty offset.
                 Assert.Equal({"0", "500", "1100", ""}, offsets.Take(4).Select(Function(l) l.Text))
                 Dim chk As CheckBox = Find(Of CheckBox)(c, "chkOffset")
                 ' The protected OnClick is called as a real click would; it swaps the count text
                 ' boxes for the offset labels.
                 Raise(chk, "OnClick", EventArgs.Empty)
                 Assert.True(offsets(1).Visible)
                 Assert.False(Find(Of TextBox)(c, "txtCC1").Visible)
                 ' A right button release switches to offsets from the previous row: 1500 - 1000 =
                 ' 500 and 2100 - 1500 = 600.
                 Raise(chk, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                 Assert.Equal({"500", "600"}, {offsets(1).Text, offsets(2).Text})
                 ' A count typed over a double-click refreshes the offsets.
                 Answer("OK=2400")
                 Raise(Find(Of TextBox)(c, "txtCC2"), "OnDoubleClick", EventArgs.Empty)
                 ' After row 2's count is typed as 2400, its offset becomes 2400 - 1500 = 900.
                 Assert.Equal({"2400", "900"}, {c.CC(2), offsets(2).Text})
             End Sub)
    End Sub

    <Fact>
    Public Sub LargestErrorIsHighlighted()
        OnUi(Sub()
                 Dim c As calibrateUserControl = NewControl(calibrateUserControl.Enum_MODE.verifyDigital)
                 ' The H column is compared by magnitude, so -0.5 is the largest error. In the S
                 ' column the two values of 0.2 tie, and only the first of them is highlighted.
                 c.ErrorH(0) = "0.1" : c.ErrorH(1) = "-0.5" : c.ErrorH(2) = "0.3"
                 c.ErrorS(0) = "0.2" : c.ErrorS(1) = "0.2"
                 Dim colours = Function(col As String) Enumerable.Range(0, 3).Select(Function(i) Find(Of TextBox)(c, col & i).BackColor.Name)
                 Assert.Equal({"ButtonFace", "Yellow", "ButtonFace"}, colours("txtErrorH"))
                 Assert.Equal({"Yellow", "ButtonFace", "ButtonFace"}, colours("txtErrorS"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ClearSensorDataAndClearLoads()
        OnUi(Sub()
                 Dim c As calibrateUserControl = NewControl()
                 c(1) = "10" : c.CC(0) = "100" : c.CC(1) = "200"
                 ' Cancelling the clear must return False and leave every count in place.
                 Answer("Cancel")
                 Assert.False(c.ClearSensorData())
                 Assert.Equal("100", c.CC(0))
                 ' The first dialog confirms the clear; answering No to the second keeps the
                 ' loads. Row 1 still reads 10 and row 0 reads 0.
                 Answer("OK", "No")
                 Assert.True(c.ClearSensorData(True))
                 Assert.Equal({"", "", "0", "10"}, {c.CC(0), c.CC(1), c(0), c(1)})
                 c.CC(1) = "200"
                 Answer("Yes")
                 ' Confirming Clear Loads also empties the counts, and row 0 stays at 0.
                 CType(Field(c, "_mnuClearLoads"), ToolStripMenuItem).PerformClick()
                 Assert.Equal({"", "0", ""}, {c.CC(1), c(0), c(1)})
             End Sub)
    End Sub

    <Fact>
    Public Sub LoadStepsComeFromClsIniParameterAndAreSavedBack()
        ' The temporary file is deleted so that the load-step profile starts from its defaults.
        LvIniFile.FileName = Path.GetTempFileName()
        File.Delete(LvIniFile.FileName)
        OnUi(Sub()
                 Dim c As calibrateUserControl = NewControl()
                 Dim steps As ToolStripMenuItem = CType(Field(c, "_mnuCustomLoadProfile"), ToolStripMenuItem)
                 Answer("OK")
                 steps.PerformClick()
                 ' The defaults give 0 to 100 in steps of 20, the row after the last step is left
                 ' empty, and the interval is written back to the ini file.
                 Assert.Equal({"0", "20", "40", "60", "80", "100", ""}, Enumerable.Range(0, 7).Select(Function(i) c(CUShort(i))))
                 Assert.Contains("LoadStepInterval=20", File.ReadAllLines(LvIniFile.FileName))
                 Dim p As New clsIniParameter
                 ' Values set on a fresh clsIniParameter are what the next click uses: 10, 25, 40,
                 ' and then an empty row.
                 p.LoadStepStart = 10 : p.LoadStepStop = 40 : p.LoadStepInterval = 15
                 Answer("OK")
                 steps.PerformClick()
                 Assert.Equal({"10", "25", "40", ""}, Enumerable.Range(0, 4).Select(Function(i) c(CUShort(i))))
             End Sub)
    End Sub

    <Fact>
    Public Sub IniFileRoundTripAndDefaults()
        LvIniFile.FileName = Path.GetTempFileName()
        Dim ini As New LvIniFile With {.Section = "A"}
        ' Keys that are missing return the default that was passed in.
        Assert.Equal({"d", "7", "1.5"}, {ini.GetString("k", "d"), CStr(ini.GetInteger("n", 7)), CStr(ini.GetDouble("x", 1.5))})
        ini.WriteString("k", "v") : ini.WriteInteger("n", 3) : ini.WriteString("x", "2.5")
        ini.Section = "B"
        ini.WriteString("k", "w")
        ' Section "a" and key "K" match "A" and "k" regardless of case, so this write replaces v
        ' with v2.
        Dim again As New LvIniFile With {.Section = "a"}
        again.WriteString("K", "v2")
        ' The value "v2" is not an integer, so GetInteger falls back to its default of 5.
        Assert.Equal({"v2", "3", "2.5", "5"}, {again.GetString("k", ""), CStr(again.GetInteger("n", 0)), CStr(again.GetDouble("x", 0)), CStr(again.GetInteger("k", 5))})
        Assert.Equal("w", ini.GetString("k", ""))
        Assert.Equal({"A", "B"}, again.GetAllSectionNames)
        ' Only one k line holds a v, so the case-insensitive write replaced the line instead of
        ' adding a second one.
        Assert.Equal(1, File.ReadAllLines(LvIniFile.FileName).Count(Function(l) l.StartsWith("k", StringComparison.OrdinalIgnoreCase) AndAlso l.Contains("v")))
    End Sub

    <Fact>
    Public Sub ProfileFromTheDatabaseFillsTheLoads()
        OnUi(Sub()
                 ' Row 7's value must be cleared by the profile, which fills rows 0 to 4 with 0,
                 ' 25, 50, 75 and 100.
                 Host(7) = "9"
                 Dim profiles As ToolStripMenuItem = CType(Field(Host, "_mnuApplyProfileHdr"), ToolStripMenuItem)
                 profiles.DropDownItems.Cast(Of ToolStripItem).First(Function(m) m.Text = "0 to 100 by 25").PerformClick()
                 Assert.Equal({"0", "25", "50", "75", "100", "", "", ""}, Enumerable.Range(0, 8).Select(Function(i) Host(CUShort(i))))
             End Sub)
    End Sub

    <Fact>
    Public Sub ServingControlAsksBeforeOverwritingButRemoteReadsAndTaresDoNot()
        Threading.Thread.Sleep(300) ' idle ticks of its IPC timer must leave the prompt on
        OnUi(Sub()
                 Watched(Host)
                 ' Row 1 already has a count, so a local read of row 1 asks before it overwrites;
                 ' the Cancel answer stops it.
                 Host(1) = "40" : Host.CC(1) = "1500" : Host.CC(3) = "1"
                 Answer("Cancel")
                 Find(Of Button)(Host, "cmdRead1").PerformClick()
             End Sub)
        Assert.Empty(_reads)
        ' Gets a proxy to the object that Host serves on the IPC channel numbered _gIpcChannelNo.
        Dim remote As IpcReceive = CType(Activator.GetObject(GetType(IpcReceive), "ipc://mfgChannel" & _gIpcChannelNo & "/mfgRemoteObj"), IpcReceive)
        ' A request replaces one that the control has not taken up yet, so each waits for its read.
        Dim waitForReads = Sub(n As Integer)
                               Dim waited As Stopwatch = Stopwatch.StartNew
                               ' Polls every 50 ms for at most 10 seconds; the event is raised on
                               ' the UI thread while this test thread waits.
                               Do While _reads.Count < n AndAlso waited.ElapsedMilliseconds < 10000
                                   Threading.Thread.Sleep(50)
                               Loop
                           End Sub
        ' The remote read of row 3 sets its load to 55 and raises Read_Click with no prompt,
        ' although row 3 already has a count. The tare that follows reports row 0.
        remote.ReadSensor(3, 55)
        waitForReads(1)
        remote.TareSensor()
        waitForReads(2)
        Assert.Equal({3US, 0US}, _reads)
        OnUi(Sub() Assert.Equal("55", Host(3)))
        ' A read of the operator's own asks again.
        OnUi(Sub()
                 Answer("Cancel")
                 Find(Of Button)(Host, "cmdRead1").PerformClick()
             End Sub)
        ' The Cancel answer stops the second local read, so no third index is recorded.
        Assert.Equal({3US, 0US}, _reads)
    End Sub

    <Fact>
    Public Sub DgvUserControlModesReadValidationAndClear()
        OnUi(Sub()
                 For Each mode In {DgvUserControl.Enum_MODE.calibrateiLoad, DgvUserControl.Enum_MODE.verifyiLoad, DgvUserControl.Enum_MODE.calibrateFcm,
                                   DgvUserControl.Enum_MODE.verifyFcm, DgvUserControl.Enum_MODE.calibrateiForce, DgvUserControl.Enum_MODE.calibrateVoltage}
                     Dim m As New DgvUserControl
                     m.SetInputMode(mode)
                     ' Every listed mode gives MaxPoints = 50.
                     Assert.Equal(50US, m.MaxPoints)
                 Next
                 Dim d As New DgvUserControl
                 d.SetInputMode(DgvUserControl.Enum_MODE.calibrateiLoad)
                 AddHandler d.Read_Click, Sub(i, shift) _reads.Add(i)
                 Dim grid As DataGridView = Find(Of DataGridView)(d, "dgv")
                 ' Column 0, row 1 is the grid's Read cell; a click reports the row only when its
                 ' AppliedLoad is a number.
                 Dim click = Sub() Raise(grid, "OnCellContentClick", New DataGridViewCellEventArgs(0, 1))
                 click()
                 d(1, "AppliedLoad") = "ab"
                 click()
                 Assert.Empty(_reads)
                 d(1, "AppliedLoad") = "12"
                 click()
                 Assert.Equal({1US}, _reads)
                 Answer("Cancel")
                 d.ClearSensorData()
                 Assert.Equal("12", d(1, "AppliedLoad"))
                 Answer("OK")
                 d.ClearSensorData()
                 ' An OK answer empties the load and puts the text "Read" back in column 0.
                 Assert.Equal({"", "Read"}, {d(1, "AppliedLoad"), d(1, 0)})
             End Sub)
    End Sub
End Class
