' Builds a grid of calibration rows at run time, one row per point, each holding an applied-load
' box, sensor reading columns, weight and error columns, offset labels and a Read button, with
' sizes and positions copied from hidden template controls. The mode, the Instron flag and the
' connection string must be set before MaxCalibrationPoints, because CreateControls reads them
' once when it builds the rows. A Read click validates the row's load and raises Read_Click, and
' the host writes results back through the indexed properties, which refresh offset labels and
' error highlighting. Loads can be filled from database profiles or a custom dialog. Read requests
' from another process arrive through an IPC object, are stored in TimerIpc.Tag, and are carried
' out from TimerIpc_Tick. Option Compare Text makes string comparisons and InStr in this file
' ignore case.
Option Compare Text

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Imports MySql.Data.MySqlClient
Imports IpcSharedInterfaces

Public Class calibrateUserControl
    ''' <summary>
    ''' Values run from 1 to 6. The mode sets column visibility and button placement in
    ''' CreateControls, and in the voltage modes offsets are formatted with six decimals.
    ''' </summary>
    Public Enum Enum_MODE
        calibrateDigital = 1
        verifyDigital
        calibrateVoltage
        verifyVoltage
        displayOnlyDigital
        displayOnlyVoltage
    End Enum
    ''' <summary>
    ''' Offset labels show each row's reading minus row 0 or minus the previous row. A right-click
    ''' on chkOffset switches between the two.
    ''' </summary>
    Private Enum Enum_OFFSET
        OffsetFromZero = 0
        OffsetFromPrevious = 1
    End Enum
    ''' <summary>
    ''' Win32 call that stops painting of the given window until it is called again with 0. It is
    ''' used to hide flicker while many controls change visibility.
    ''' </summary>
    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hWnd As Int32) As Int32
    ''' <summary>
    ''' Stays 0 until the first nonzero value arrives, and the row arrays are Nothing until then.
    ''' </summary>
    Private _maxCalibrationPoints As UInt16 = 0
    ''' <summary>
    ''' Only the first nonzero value builds the rows, and later values are ignored, so the grid is
    ''' never resized. Setting 0 builds nothing and leaves the property open for a later value.
    ''' </summary>
    Public WriteOnly Property MaxCalibrationPoints() As UInt16
        Set(ByVal value As UInt16)
            If _maxCalibrationPoints = 0 Then
                _maxCalibrationPoints = value
                CreateControls()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Parallel arrays, all of length _maxCalibrationPoints and indexed by point number. Each
    ''' control's Tag holds the same index as a string, which the event handlers parse back with
    ''' Val.
    ''' </summary>
    Private _lblPt() As Label
    Private _txtLoad() As TextBox
    Private _txtCC() As TextBox
    Private _txtCX() As TextBox
    Private _txtCR() As TextBox
    Private _txtTC() As TextBox
    Private _txtWS() As TextBox
    Private _txtWH() As TextBox
    Private _txtSError() As TextBox
    Private _txtHError() As TextBox
    Private _lblCCOffset() As Label
    Private _lblCXOffset() As Label
    Private _lblCROffset() As Label
    Private _lblTCOffset() As Label
    Private _cmdRead() As Button
    ''' <summary>
    ''' Row of the Read button processed last, set from the button's Tag.
    ''' </summary>
    Private _currentLocationIndex As UInt16 = 0
    ''' <summary>
    ''' The host performs the actual sensor read for the given row. shiftKeyDown carries the Shift
    ''' key state at the moment the event is raised.
    ''' </summary>
    Public Event Read_Click(ByVal index As UInt16, ByVal shiftKeyDown As Boolean)
    ''' <summary>
    ''' When this flag or either of the next two is True, _cmdReadClick skips load validation and
    ''' the overwrite prompt.
    ''' </summary>
    Private _useInstron As Boolean = False
    Private _useReferenceDi100 As Boolean = False
    Private _useRl120 As Boolean = False
    Private _loaded As Boolean = False
    Private _currentMaxErrorSIndex As UInt16 = 0
    'The voltage is represented in big decimal field, hence it's consider as only 6 decimal
    'length.
    Private Const VOLTAGE_FORMAT As String = "0.000000"
    ''' <summary>
    ''' An empty string makes PopulateLoadProfiles do nothing.
    ''' </summary>
    Private _connString As String = String.Empty
    ''' <summary>
    ''' Countdown length used by ProcessReadButtonClick; 0 reads at once.
    ''' </summary>
    Private _waitTimeSec As UInt16 = 5
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Returns whether the user chose ok or cancel (in which case 
    ''' the calling routine should abort.))
    ''' </summary>
    ''' <returns>False if cancel else true</returns>
    Public Function ClearSensorData(Optional ByVal askToClearLoads As Boolean = False) As Boolean
        Dim result As MsgBoxResult
        Dim clearLoad As Boolean
        ' The confirmation prompt appears only when row 0 has a CC reading. If row 0 is empty,
        ' later rows are cleared without asking.
        If CC(0).Length <> 0 Then
            result = MsgBox("Ok to clear sensor readings?", _
               MsgBoxStyle.Question Or MsgBoxStyle.OkCancel)
            If result <> MsgBoxResult.Ok Then
                Return False
            End If
        End If
        ' clearLoad stays False unless the caller asks and the user answers Yes, so loads are kept
        ' by default.
        If askToClearLoads Then
            Dim dr As MsgBoxResult = MsgBox("Ok to clear load entries?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
            clearLoad = dr = MsgBoxResult.Yes
        End If
        Dim ctr As UInt16
        ' Requires MaxCalibrationPoints to have been set, because the arrays are Nothing before
        ' that.
        For ctr = 0 To CUShort(_txtCC.Length - 1)
            _txtCC(ctr).Clear()
            _txtCX(ctr).Clear()
            _txtCR(ctr).Clear()
            _txtTC(ctr).Clear()
            _txtWS(ctr).Clear()
            _txtWH(ctr).Clear()
            _txtHError(ctr).Clear()
            _txtSError(ctr).Clear()
            _txtHError(ctr).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
            _txtSError(ctr).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
            ' Row 0's offsets read "0" because row 0 is the baseline for offsets from zero.
            _lblCCOffset(ctr).Text = CType(IIf(ctr = 0, "0", String.Empty), String)
            _lblCXOffset(ctr).Text = CType(IIf(ctr = 0, "0", String.Empty), String)
            _lblCROffset(ctr).Text = CType(IIf(ctr = 0, "0", String.Empty), String)
            _lblTCOffset(ctr).Text = CType(IIf(ctr = 0, "0", String.Empty), String)
            If clearLoad Then
                _txtLoad(ctr).Clear()
            End If
        Next
        ' Row 0's load is set back to "0" whether or not the other loads were cleared.
        _txtLoad(0).Text = "0"
        Return True
    End Function
    ''' <summary>
    ''' Creates all row controls inside panel3 while its layout is suspended, then hides columns and
    ''' moves buttons according to _mode. A mode change made after this runs does not rebuild the
    ''' layout.
    ''' </summary>
    Private Sub CreateControls()
        If _maxCalibrationPoints = 0 Then
            Exit Sub
        End If
        ReDim _lblPt(_maxCalibrationPoints - 1)
        ReDim _txtLoad(_maxCalibrationPoints - 1)
        ReDim _txtCC(_maxCalibrationPoints - 1)
        ReDim _txtCX(_maxCalibrationPoints - 1)
        ReDim _txtCR(_maxCalibrationPoints - 1)
        ReDim _txtTC(_maxCalibrationPoints - 1)
        ReDim _txtWS(_maxCalibrationPoints - 1)
        ReDim _txtWH(_maxCalibrationPoints - 1)
        ReDim _txtHError(_maxCalibrationPoints - 1)
        ReDim _txtSError(_maxCalibrationPoints - 1)
        ReDim _cmdRead(_maxCalibrationPoints - 1)
        ReDim _lblCCOffset(_maxCalibrationPoints - 1)
        ReDim _lblCXOffset(_maxCalibrationPoints - 1)
        ReDim _lblCROffset(_maxCalibrationPoints - 1)
        ReDim _lblTCOffset(_maxCalibrationPoints - 1)
        ' Row pitch is 1.5 times the template height. For example, a 20-pixel template gives 30,
        ' so row 2 sits 60 pixels below row 0.
        Dim rowHeight As UInt16 = CType(txtLoadTemplate.Height * 1.5, UInt16)
        ' Subtracted from every row's top so the grid lines up under the menu strip. For example,
        ' a 24-pixel MenuStrip1 gives 34, so a template at top 50 places row 0 at 16 and row 1 at
        ' 46 when the row pitch is 30. The point labels use half of this value plus 4.
        Dim topOffset As Short = CShort(10 + MenuStrip1.Height)
        With panel3
            .SuspendLayout()
            Dim i As Short
            Dim ctl As Label
            Dim txt As TextBox
            For i = 0 To _maxCalibrationPoints - 1
                ctl = New Label
                ctl.AutoSize = True
                ctl.TextAlign = ContentAlignment.TopRight
                ctl.Text = (i + 1).ToString & "."
                ctl.Name = "lblPt" & i.ToString
                ctl.Tag = CStr(i)
                ctl.Left = lblPtTemplate.Left
                ctl.Top = CInt(lblPtTemplate.Top + i * rowHeight - topOffset / 2 + 4)
                .Controls.Add(ctl)
                _lblPt(i) = ctl
                txt = New TextBox
                txt.Name = "txtLoad" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtLoadTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtLoadTemplate.Size
                txt.Left = txtLoadTemplate.Left
                txt.Font = txtLoadTemplate.Font
                ' Load boxes select their text on focus and filter keystrokes, so a typed value
                ' replaces the old one.
                AddHandler txt.GotFocus, AddressOf _txtLoadGotFocus
                AddHandler txt.KeyPress, AddressOf _txtLoadKeyPress
                .Controls.Add(txt)
                _txtLoad(i) = txt
                _txtLoad(i).Visible = True
                txt = New TextBox
                txt.Name = "txtCC" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtCCTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtCCTemplate.Size
                txt.Left = txtCCTemplate.Left
                txt.Font = txtCCTemplate.Font
                AddHandler txt.DoubleClick, AddressOf _txtCCDoubleClick
                ' CC is typed in only in calibrateVoltage. In other modes it is filled by the
                ' host, or by the override dialog opened with a double-click.
                If _mode = Enum_MODE.calibrateVoltage Then
                    txt.ReadOnly = False
                Else
                    txt.ReadOnly = True
                End If
                .Controls.Add(txt)
                _txtCC(i) = txt
                ' The offset label shares the CC box's left edge and the point label's top, and
                ' stays hidden until chkOffset_Click swaps it with the box.
                ctl = New Label
                ctl.Top = _lblPt(i).Top
                ctl.Visible = False
                ctl.Text = String.Empty
                ctl.Left = txt.Left
                ctl.AutoSize = True
                .Controls.Add(ctl)
                _lblCCOffset(i) = ctl
                If i = 0 Then
                    _lblCCOffset(i).Text = "0"
                End If

                txt = New TextBox
                txt.Name = "txtCX" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtCXTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtCXTemplate.Size
                txt.Left = txtCXTemplate.Left
                txt.Font = txtCXTemplate.Font
                txt.ReadOnly = True
                .Controls.Add(txt)
                _txtCX(i) = txt

                ctl = New Label
                ctl.Top = _lblPt(i).Top
                ctl.Visible = False
                ctl.Text = String.Empty
                ctl.Left = txt.Left
                ctl.AutoSize = True
                .Controls.Add(ctl)
                _lblCXOffset(i) = ctl
                If i = 0 Then
                    _lblCXOffset(i).Text = "0"
                End If

                txt = New TextBox
                txt.Name = "txtCR" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtCRTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtCRTemplate.Size
                txt.Left = txtCRTemplate.Left
                txt.Font = txtCRTemplate.Font
                txt.ReadOnly = True
                .Controls.Add(txt)
                _txtCR(i) = txt

                ctl = New Label
                ctl.Top = _lblPt(i).Top
                ctl.Visible = False
                ctl.Text = String.Empty
                ctl.Left = txt.Left
                ctl.AutoSize = True
                .Controls.Add(ctl)
                _lblCROffset(i) = ctl
                If i = 0 Then
                    _lblCROffset(i).Text = "0"
                End If

                txt = New TextBox
                txt.Name = "txtTC" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtTCTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtTCTemplate.Size
                txt.Left = txtTCTemplate.Left
                txt.Font = txtTCTemplate.Font
                txt.ReadOnly = True
                .Controls.Add(txt)
                _txtTC(i) = txt

                ctl = New Label
                ctl.Top = _lblPt(i).Top
                ctl.Visible = False
                ctl.Text = String.Empty
                ctl.Left = txt.Left
                ctl.AutoSize = True
                .Controls.Add(ctl)
                _lblTCOffset(i) = ctl
                If i = 0 Then
                    _lblTCOffset(i).Text = "0"
                End If

                txt = New TextBox
                txt.Name = "txtWS" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtWSoftwareTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtWSoftwareTemplate.Size
                txt.Left = txtWSoftwareTemplate.Left
                txt.Font = txtWSoftwareTemplate.Font
                txt.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                txt.ForeColor = txtWSoftwareTemplate.ForeColor
                txt.ReadOnly = True
                .Controls.Add(txt)
                _txtWS(i) = txt

                txt = New TextBox
                txt.Name = "txtWH" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtWHardwareTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtWHardwareTemplate.Size
                txt.Left = txtWHardwareTemplate.Left
                txt.Font = txtWHardwareTemplate.Font
                txt.ReadOnly = True
                txt.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                txt.ForeColor = txtWHardwareTemplate.ForeColor
                .Controls.Add(txt)
                _txtWH(i) = txt

                txt = New TextBox
                txt.Name = "txtErrorS" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtSoftwareErrorTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtSoftwareErrorTemplate.Size
                txt.Left = txtSoftwareErrorTemplate.Left
                txt.Font = txtSoftwareErrorTemplate.Font
                txt.ForeColor = Color.Red
                txt.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                txt.ReadOnly = True
                ' Hidden again in the mode switch below; set here as well so the box is never
                ' shown in this mode.
                If _mode = Enum_MODE.calibrateDigital Then txt.Visible = False
                .Controls.Add(txt)
                _txtSError(i) = txt

                txt = New TextBox
                txt.Name = "txtErrorH" & i.ToString
                txt.Tag = CStr(i)
                txt.Top = txtHardwareErrorTemplate.Top + i * rowHeight - topOffset
                txt.Size = txtHardwareErrorTemplate.Size
                txt.Left = txtHardwareErrorTemplate.Left
                txt.Font = txtHardwareErrorTemplate.Font
                txt.ForeColor = Color.Red
                txt.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                txt.ReadOnly = True
                If _mode = Enum_MODE.calibrateDigital Then txt.Visible = False
                .Controls.Add(txt)
                _txtHError(i) = txt

                Dim cmd As New Button
                cmd.Size = cmdReadTemplate.Size
                cmd.Left = cmdReadTemplate.Left
                cmd.Top = cmdReadTemplate.Top + i * rowHeight - topOffset
                cmd.Name = "cmdRead" & i.ToString
                cmd.Text = cmdReadTemplate.Text
                cmd.Tag = CStr(i)
                AddHandler cmd.Click, AddressOf _cmdReadClick
                ' The delayed-read and read-N-times context menu is attached only without Instron,
                ' so UseInstron must be set before the rows are built.
                If Not _useInstron Then cmd.ContextMenuStrip = ContextMenuStrip1
                .Controls.Add(cmd)
                _cmdRead(i) = cmd
                ' Runs on every row, so after the loop the panel ends 5 pixels below the last
                ' row's error box.
                .Height = txt.Bottom + 5
            Next
            _txtLoad(0).Text = "0"
            ' Each mode hides the columns it does not use and moves the Read buttons or result
            ' boxes left into the space the hidden columns leave.
            Select Case _mode
                Case Enum_MODE.calibrateDigital
                    lblWSoft.Visible = False
                    lblWHard.Visible = False
                    lblHError.Visible = False
                    lblSError.Visible = False
                    For i = 0 To _maxCalibrationPoints - 1
                        _txtWS(i).Visible = False
                        _txtWH(i).Visible = False
                        _txtHError(i).Visible = False
                        _txtSError(i).Visible = False
                        _cmdRead(i).Left = _txtWS(i).Left
                    Next
                Case Enum_MODE.calibrateVoltage
                    lblWSoft.Visible = False
                    lblWHard.Visible = False
                    lblHError.Visible = False
                    lblSError.Visible = False
                    lblCX.Visible = False
                    lblCr.Visible = False
                    lblTC.Visible = False
                    For i = 0 To _maxCalibrationPoints - 1
                        _txtWS(i).Visible = False
                        _txtWH(i).Visible = False
                        _txtCX(i).Visible = False
                        _txtCR(i).Visible = False
                        _txtTC(i).Visible = False
                        _cmdRead(i).Left = _txtCX(i).Left
                        _txtHError(i).Visible = False
                        _txtSError(i).Visible = False
                    Next
                ' verifyDigital keeps every column visible and only relabels row 0's button, since
                ' row 0 is read as the tare point.
                Case Enum_MODE.verifyDigital
                    _cmdRead(0).Text = "Tare"
                ' Weight and software error move into the CX and CR positions, and the button
                ' moves into the TC position.
                Case Enum_MODE.verifyVoltage
                    lblWSoft.Visible = True
                    lblWHard.Visible = False
                    lblHError.Visible = False
                    _cmdRead(0).Text = "Tare"
                    lblCX.Visible = False
                    lblCr.Visible = False
                    lblTC.Visible = False
                    For i = 0 To _maxCalibrationPoints - 1
                        _txtWH(i).Visible = False
                        _txtCX(i).Visible = False
                        _txtCR(i).Visible = False
                        _txtTC(i).Visible = False
                        _txtHError(i).Visible = False
                        _txtWS(i).Left = _txtCX(i).Left
                        _txtSError(i).Left = _txtCR(i).Left
                        _cmdRead(i).Left = _txtTC(i).Left
                    Next
                    lblSError.Left = lblCr.Left
                    lblWSoft.Left = lblCX.Left
                ' Display-only modes remove the Read buttons and lock the load boxes, so rows can
                ' only be filled through the properties.
                Case Enum_MODE.displayOnlyDigital
                    For i = 0 To _maxCalibrationPoints - 1
                        _cmdRead(i).Visible = False
                        _txtLoad(i).ReadOnly = True
                        _txtWH(i).Visible = False
                        _txtWS(i).Visible = False
                        _txtSError(i).Visible = False
                        _txtHError(i).Visible = False
                    Next
                    lblWSoft.Visible = False
                    lblWHard.Visible = False
                    lblHError.Visible = False
                    lblSError.Visible = False
                Case Enum_MODE.displayOnlyVoltage
                    For i = 0 To _maxCalibrationPoints - 1
                        _cmdRead(i).Visible = False
                        _txtLoad(i).ReadOnly = True
                        _txtWH(i).Visible = False
                        _txtWS(i).Visible = False
                        _txtSError(i).Visible = False
                        _txtHError(i).Visible = False
                        _txtCX(i).Visible = False
                        _txtCR(i).Visible = False
                        _txtTC(i).Visible = False
                    Next
                    lblWSoft.Visible = False
                    lblWHard.Visible = False
                    lblHError.Visible = False
                    lblSError.Visible = False
                    lblCX.Visible = False
                    lblCr.Visible = False
                    lblTC.Visible = False
        End Select
            .ResumeLayout()
        End With
        ' Done after ResumeLayout so the panels show the control's background behind the generated
        ' rows.
        panel3.BackColor = Color.Transparent
        Panel2.BackColor = Color.Transparent
        Panel1.BackColor = Color.Transparent
        pnlTemplate.BackColor = Color.Transparent
        _loaded = True

    End Sub
    ''' <summary>
    ''' Selecting all lets a typed value replace the whole load without clearing it first.
    ''' </summary>
    Private Sub _txtLoadGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        txt.SelectAll()
    End Sub
    Private Sub _txtLoadKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Filters single keystrokes only; Backspace passes too. The order and count of '-' and
        ' '.' are not checked, so _cmdReadClick still tests IsNumeric.
        If InStr("-.0123456789", e.KeyChar) > 0 OrElse e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Handles both real clicks and PerformClick from ProcessReadButtonClick and TimerIpc_Tick, so
    ''' every read path passes through the same checks before Read_Click is raised.
    ''' </summary>
    Private Sub _cmdReadClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cmd As Button = CType(sender, Button)
        ' The row index comes from the button's Tag string, for example "3" gives 3.
        _currentLocationIndex = CUShort(Val(cmd.Tag))
        ' With an external load source, the load box is not required to hold a number.
        If Not (_useInstron OrElse _useRl120 OrElse _useReferenceDi100) Then
            If _txtLoad(_currentLocationIndex).Text = "" Then
                FlashControl(_txtLoad(_currentLocationIndex))
                Exit Sub
            End If
            If Not IsNumeric(_txtLoad(_currentLocationIndex).Text) Then
                FlashControl(_txtLoad(_currentLocationIndex))
                Exit Sub
            End If
            Dim i As UInt16
            ' Scans from the clicked row to the end, so re-reading an earlier row also prompts
            ' when a later row has a reading. For example, with rows 0 to 3 read, clicking row 1
            ' prompts once. The Exit For keeps it to a single question.
            For i = _currentLocationIndex To _maxCalibrationPoints - 1
                If _txtCC(i).Text.Trim <> "" AndAlso _confirmOverwrite Then
                    If MsgBox("Ok to overwrite this reading?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        Exit Sub
                    End If
                    Exit For
                End If
            Next
        End If
        ' Raised after validation, so the host only sees rows that passed the checks above.
        RaiseEvent Read_Click(_currentLocationIndex, My.Computer.Keyboard.ShiftKeyDown)
        Try
            ' Moves focus to the next row's load box. On the last row the index passes the end of
            ' the array, and the resulting exception is swallowed.
            _txtLoad(_currentLocationIndex + 1).Focus()
        Catch ex As Exception
        End Try
    End Sub
    Private _mode As Enum_MODE = Enum_MODE.calibrateDigital
    ''' <summary>
    ''' Must be set before MaxCalibrationPoints for the layout to follow it. Later changes still
    ''' affect offset formatting, the CC double-click and chkOffset.
    ''' </summary>
    Public Property mode() As Enum_MODE
        Get
            Return _mode
        End Get
        Set(ByVal value As Enum_MODE)
            _mode = value
        End Set
    End Property
    ''' <summary>
    ''' Setting True disables the menu strip, and setting False afterwards does not enable it again.
    ''' The value also stops profile loading and context-menu attachment when it is set before those
    ''' run.
    ''' </summary>
    Public WriteOnly Property UseInstron() As Boolean
        Set(ByVal value As Boolean)
            _useInstron = value
            If value Then
                MenuStrip1.Enabled = False
            End If
        End Set
    End Property
    Public WriteOnly Property UseReferenceDi100() As Boolean
        Set(ByVal value As Boolean)
            _useReferenceDi100 = value
        End Set
    End Property
    Public WriteOnly Property UseRl120() As Boolean
        Set(ByVal value As Boolean)
            _useRl120 = value
        End Set
    End Property
    ''' <summary>
    ''' Default indexer: control(i) reads or writes row i's load. The getter returns trimmed text,
    ''' and an index outside the rows throws.
    ''' </summary>
    Default Public Property AppliedLoad(ByVal index As UInt16) As String
        Get
            Return _txtLoad(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            _txtLoad(index).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter trims. The setter writes the box and then recalculates CC offset labels for rows
    ''' 1 onward.
    ''' </summary>
    Public Property CC(ByVal index As UInt16) As String
        Get
            Return _txtCC(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            Dim i As UInt16
            _txtCC(index).Text = Value
            ' For example, with CC(0)=1000, CC(1)=1500 and CC(2)=2100, offsets from zero are 500
            ' and 1100, and offsets from the previous row are 500 and 600. The loop stops at the
            ' first empty row, so rows after a gap are not updated. Val turns non-numeric text
            ' into 0.
            For i = 1 To _maxCalibrationPoints - 1
                If CC(i) = String.Empty Then
                    Exit Property
                Else
                    Select Case _mode
                        Case Enum_MODE.verifyVoltage, Enum_MODE.calibrateVoltage, Enum_MODE.displayOnlyVoltage
                            If _offsetState = Enum_OFFSET.OffsetFromZero Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(0))).ToString(VOLTAGE_FORMAT)
                            ElseIf _offsetState = Enum_OFFSET.OffsetFromPrevious Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(i - 1))).ToString(VOLTAGE_FORMAT)
                            End If
                        Case Else
                            If _offsetState = Enum_OFFSET.OffsetFromZero Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(0))).ToString("0")
                            ElseIf _offsetState = Enum_OFFSET.OffsetFromPrevious Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(i - 1))).ToString("0")
                            End If
                    End Select
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Unlike CC, this setter always computes offsets against row 0 with no decimals, whatever
    ''' _offsetState says. chkOffset_MouseUp recalculates them with the selected state.
    ''' </summary>
    Public Property CX(ByVal index As UInt16) As String
        Get
            Return _txtCX(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            Dim i As UInt16
            _txtCX(index).Text = Value
            For i = 1 To _maxCalibrationPoints - 1
                If CX(i) = String.Empty Then
                    Exit Property
                Else
                    _lblCXOffset(i).Text = (Val(CX(i)) - Val(CX(0))).ToString("0")
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as CX, applied to the CR column, with offsets against row 0.
    ''' </summary>
    Public Property CR(ByVal index As UInt16) As String
        Get
            Return _txtCR(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            Dim i As UInt16
            _txtCR(index).Text = Value
            For i = 1 To _maxCalibrationPoints - 1
                If CR(i) = String.Empty Then
                    Exit Property
                Else
                    _lblCROffset(i).Text = (Val(CR(i)) - Val(CR(0))).ToString("0")
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as CX, but offsets are shown to two decimals.
    ''' </summary>
    Public Property TC(ByVal index As UInt16) As String
        Get
            Return _txtTC(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            Dim i As UInt16
            _txtTC(index).Text = Value
            For i = 1 To _maxCalibrationPoints - 1
                If TC(i) = String.Empty Then
                    Exit Property
                Else
                    ' For example, TC(0)=25.0 and TC(2)=26.15 give "1.15".
                    _lblTCOffset(i).Text = (Val(TC(i)) - Val(TC(0))).ToString("0.00")
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Plain pass-through to the software weight box. No offsets or highlighting depend on it.
    ''' </summary>
    Public Property WS(ByVal index As UInt16) As String
        Get
            Return _txtWS(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            _txtWS(index).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain pass-through to the hardware weight box.
    ''' </summary>
    Public Property WH(ByVal index As UInt16) As String
        Get
            Return _txtWH(index).Text.Trim
        End Get
        Set(ByVal Value As String)
            _txtWH(index).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter writes the value and then highlights in yellow the row with the largest absolute
    ''' error. Rows are compared from row 0 up to the first empty row. Writing an empty value skips
    ''' the recolouring, so the previous highlight stays.
    ''' </summary>
    Public Property ErrorH(ByVal index As UInt16) As String
        Get
            Return _txtHError(index).Text.Trim
        End Get
        Set(ByVal value As String)
            _txtHError(index).Text = value
            If String.IsNullOrEmpty(value) Then
                Exit Property
            End If
            ' find max error from index 1 to index maxCalibrationPoints - 1
            Dim maxErrorIndex As UInt16 = 0
            Dim i As UInt16
            ' Searching for max error.
            For i = 1 To _maxCalibrationPoints - 1
                ' The search starts with row 0 as the current maximum and stops at the first empty
                ' row.
                If (ErrorH(i).Length = 0) Then
                    Exit For
                End If
                ' Strict comparison keeps the earlier row on a tie. For example, errors 0.1, -0.5
                ' and 0.3 highlight row 1, and 0.5 with -0.5 keeps row 0.
                If (Math.Abs(Val(ErrorH(i))) > Math.Abs(Val(ErrorH(maxErrorIndex)))) Then
                    maxErrorIndex = i
                End If
            Next
            ' find max errorIndex interior color.
            For i = 0 To _maxCalibrationPoints - 1
                ' Recolouring also stops at the first empty row, so rows past a gap keep their
                ' previous colour.
                If (ErrorH(i).Length = 0) Then
                    Exit Property
                End If
                If i = maxErrorIndex Then
                    _txtHError(i).BackColor = Color.Yellow
                Else
                    _txtHError(i).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                End If
            Next

        End Set
    End Property
    ''' <summary>
    ''' Same maximum-absolute-error highlighting as ErrorH, applied to the software error column.
    ''' </summary>
    Public Property ErrorS(ByVal index As UInt16) As String
        Get
            Return _txtSError(index).Text.Trim
        End Get
        Set(ByVal value As String)
            _txtSError(index).Text = value
            If String.IsNullOrEmpty(value) Then
                Exit Property
            End If
            ' find max error from index 1 to index maxCalibrationPoints - 1
            Dim maxErrorIndex As UInt16 = 0
            Dim i As UInt16
            ' Searching for max error.
            For i = 1 To _maxCalibrationPoints - 1
                If (ErrorS(i).Length = 0) Then
                    Exit For
                End If
                If (Math.Abs(Val(ErrorS(i))) > Math.Abs(Val(ErrorS(maxErrorIndex)))) Then
                    maxErrorIndex = i
                End If
            Next
            ' find max errorIndex interior color.
            For i = 0 To _maxCalibrationPoints - 1
                If (ErrorS(i).Length = 0) Then
                    Exit Property
                End If
                If i = maxErrorIndex Then
                    _txtSError(i).BackColor = Color.Yellow
                Else
                    _txtSError(i).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                End If
            Next

        End Set
    End Property
    ''' <summary>
    ''' Lets the operator override a CC reading by double-clicking it in any mode except the
    ''' display-only ones.
    ''' </summary>
    Private Sub _txtCCDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case _mode
            Case Enum_MODE.displayOnlyDigital, Enum_MODE.displayOnlyVoltage
            Case Else
                Dim txt As TextBox = CType(sender, TextBox)
                Dim ptNo As Short = CShort(Val(txt.Tag))
                ' A cancelled box returns an empty string, which leaves the reading untouched.
                Dim cts As String = InputBox("Counts:", "Override Counts", "0")
                If cts <> "" Then
                    ' Val makes non-numeric text 0, so "abc" stores "0". The value goes through
                    ' the CC setter, so the offset labels refresh.
                    CC(CType(ptNo, UInt16)) = CStr(Val(cts))
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Blocks the UI thread for about 900 ms, flashing red, original, red, original, then focuses
    ''' the control. Any exception is swallowed, so a failed flash never stops the caller.
    ''' </summary>
    Private Sub FlashControl(ByVal ctl As Control)
        Try
            Dim col As Color = ctl.BackColor

            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            ctl.BackColor = Color.Red
            ' Refresh forces an immediate repaint, because the message loop does not run during
            ' Sleep.
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = col
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = Color.Red
            ctl.Refresh()
            System.Threading.Thread.Sleep(300)
            ctl.BackColor = col
            ctl.Focus()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs once when the control loads, so DbConnectionString and UseInstron must be set before
    ''' then for the profile menu to fill.
    ''' </summary>
    Private Sub calibrateUserControl_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        PopulateLoadProfiles()
        OpenIpcChannel()
    End Sub
    ''' <summary>
    ''' Stretches Panel2 from its top to Panel1's bottom.
    ''' </summary>
    Private Sub Panel1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.SizeChanged
        Panel2.Height = Panel1.Height - Panel2.Top
    End Sub
    Private Sub calibrateUserControl_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        Panel2.Width = Panel1.Width
        ' Leaves room for a vertical scrollbar plus 10 percent. For example, a 17-pixel scrollbar
        ' gives 18.7, which CInt rounds to 19.
        panel3.Width = CInt(Panel2.Width - SystemInformation.VerticalScrollBarWidth * 1.1)
    End Sub
    ''' <summary>
    ''' Shared by the CC setter and chkOffset_MouseUp, so both format offsets the same way.
    ''' </summary>
    Private _offsetState As Enum_OFFSET = Enum_OFFSET.OffsetFromZero
    ''' <summary>
    ''' Shows offset labels in place of reading boxes, or the reverse. Voltage modes swap only the
    ''' CC column, and digital modes also swap CX, CR and TC.
    ''' </summary>
    Private Sub chkOffset_Click(sender As Object, e As System.EventArgs) Handles chkOffset.Click
        Hourglass.ShowHourglass()
        ' Painting is frozen until LockWindowUpdate(0) below, so the many visibility changes
        ' appear at once.
        LockWindowUpdate(Me.Handle)

        Dim useOffsets As Boolean = chkOffset.Checked
        Dim i As UInt16
        For i = 0 To CUShort(_lblCCOffset.Length - 1)
            _lblCCOffset(i).Visible = useOffsets
            _txtCC(i).Visible = Not useOffsets
        Next
        If _mode = Enum_MODE.calibrateDigital OrElse _mode = Enum_MODE.verifyDigital OrElse _
            _mode = Enum_MODE.displayOnlyDigital Then
            For i = 0 To CUShort(_lblCCOffset.Length - 1)
                _lblCXOffset(i).Visible = useOffsets
                _txtCX(i).Visible = Not useOffsets

                _lblCROffset(i).Visible = useOffsets
                _txtCR(i).Visible = Not useOffsets

                _lblTCOffset(i).Visible = useOffsets
                _txtTC(i).Visible = Not useOffsets
            Next
        End If

        LockWindowUpdate(0)
        Hourglass.ReleaseHourglass(False)
    End Sub
    ''' <summary>
    ''' Read by PopulateLoadProfiles during Load and by ApplyLoadingProfile on each profile click.
    ''' </summary>
    Public WriteOnly Property DbConnectionString() As String
        Set(ByVal value As String)
            _connString = value
        End Set
    End Property
    ''' <summary>
    ''' Fills the Apply Profile menu with one item per profile name, sorted by sortOrder and then by
    ''' name. Query errors are swallowed, leaving the items added so far.
    ''' </summary>
    Private Sub PopulateLoadProfiles()
        If _connString.Length = 0 OrElse _useInstron Then Exit Sub
        Using cn As New MySqlConnection(_connString)
            'clear the current loading profile list
            mnuApplyProfileHdr.DropDownItems.RemoveAt(0)
            Dim p As ToolStripMenuItem
            Try
                cn.Open()
                Dim cmd As New MySqlCommand
                cmd.CommandText = "select profileName from calProfileNames ORDER by sortOrder, profileName"
                cmd.Connection = cn
                Dim rd As MySqlDataReader = cmd.ExecuteReader
                Do While rd.Read
                    ' The menu item's text is the profile name, which mnuLoadProfile_Click passes
                    ' back as the query parameter.
                    p = New ToolStripMenuItem(rd.Item("profileName").ToString)
                    mnuApplyProfileHdr.DropDownItems.Add(p)
                    AddHandler p.Click, AddressOf mnuLoadProfile_Click
                Loop
                rd.Close()
            Catch ex As Exception
            End Try
        End Using
    End Sub
    Private Sub mnuLoadProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ApplyLoadingProfile(mnu.Text)
    End Sub
    Private Sub mnuClearLoads_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearLoads.Click
        ClearLoads(True)
    End Sub
    ''' <summary>
    ''' Clears all readings, errors and offsets for every row. With confirm True the loads are
    ''' cleared only on Yes, and with confirm False they are always cleared. Row 0's load is then
    ''' reset to "0". The function returns the confirm argument, not the user's answer.
    ''' </summary>
    Private Function ClearLoads(ByVal confirm As Boolean)
        Dim clearLoad As Boolean
        If confirm Then
            Dim dr As MsgBoxResult = MsgBox("Ok to clear load entries?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
            clearLoad = dr = MsgBoxResult.Yes
        End If
        Dim i As UInt16
        For i = 0 To CUShort(_txtCC.Length - 1)
            _txtCC(i).Clear()
            _txtCX(i).Clear()
            _txtCR(i).Clear()
            _txtTC(i).Clear()
            _txtWS(i).Clear()
            _txtWH(i).Clear()
            _txtHError(i).Clear()
            _txtSError(i).Clear()
            _txtHError(i).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
            _txtSError(i).BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
            _lblCCOffset(i).Text = CType(IIf(i = 0, "0", String.Empty), String)
            _lblCXOffset(i).Text = CType(IIf(i = 0, "0", String.Empty), String)
            _lblCROffset(i).Text = CType(IIf(i = 0, "0", String.Empty), String)
            _lblTCOffset(i).Text = CType(IIf(i = 0, "0", String.Empty), String)
            ' AndAlso binds tighter than OrElse: (confirm AndAlso clearLoad) OrElse Not confirm.
            If confirm AndAlso clearLoad OrElse Not confirm Then
                _txtLoad(i).Clear()
            End If
        Next
        _txtLoad(0).Text = "0"
        Return confirm
    End Function
    ''' <summary>
    ''' Clears all rows, then writes each profile point's load into the row whose index equals
    ''' pointNo. A pointNo outside the rows raises an error that is shown, and rows filled before it
    ''' remain.
    ''' </summary>
    Private Sub ApplyLoadingProfile(ByVal profileName As String)
        ClearLoads(False)
        Using cn As New MySqlConnection(_connString)
            Try
                cn.Open()
                Dim cmd As New MySqlCommand
                cmd.CommandText = "SELECT * FROM calprofiledata c, calprofilenames cn " & _
                "WHERE c.profileId=cn.profileId AND cn.profileName=?profileName ORDER BY pointNo"
                ' The profile name is passed as a parameter rather than concatenated into the SQL.
                cmd.Parameters.AddWithValue("profileName", profileName)
                cmd.Connection = cn
                Dim rd As MySqlDataReader = cmd.ExecuteReader
                Dim pointNo As UInt16
                Dim loading As Double
                Do While rd.Read
                    ' pointNo is used directly as a zero-based row index, so a profile whose
                    ' points start at 1 leaves row 0 at its cleared value.
                    pointNo = CUShort(Convert.ToDouble(rd.Item("pointNo")))
                    loading = Convert.ToDouble(rd.Item("loading"))
                    AppliedLoad(pointNo) = CStr(loading)
                Loop
                rd.Close()
            Catch ex As Exception
                ' The loads were cleared first, so the operator is told that the profile did not
                ' load.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Finds the Read button that opened the context menu through SourceControl and runs the
    ''' delayed read for it.
    ''' </summary>
    Private Sub mnuWaitBeforeRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWaitBeforeRead.Click
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim cntext As ContextMenuStrip = CType(mnu.GetCurrentParent(), ContextMenuStrip)
        Dim btn As Button = CType(cntext.SourceControl, Button)
        ProcessReadButtonClick(btn)
    End Sub
    ''' <summary>
    ''' Counts down _waitTimeSec on the button's caption, restores the caption, then clicks the
    ''' button so the read goes through _cmdReadClick and its checks.
    ''' </summary>
    Private Sub ProcessReadButtonClick(ByVal btn As Button)
        _currentLocationIndex = CUShort(Val(btn.Tag))
        If _waitTimeSec <> 0 Then
            ' Calculate wait time in mS
            Dim ms As New Stopwatch
            Dim txt As String = btn.Text
            ms.Start()
            Do
                ' Shows the seconds left rounded. For example, with 5 s and 300 ms elapsed, 4.7
                ' displays as "5".
                btn.Text = (_waitTimeSec - ms.ElapsedMilliseconds / 1000).ToString("0")
                ' Pumps messages so the countdown repaints. Other events, including further
                ' clicks, run while it waits.
                System.Windows.Forms.Application.DoEvents()
            Loop While ms.ElapsedMilliseconds <= (_waitTimeSec * 1000)
            ms.Stop()
            btn.Text = txt
            btn.PerformClick()
        Else
            btn.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Updates the caption each time the menu opens, so it shows the current wait time.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        mnuWaitBeforeRead.Text = String.Format("Wait {0} sec and Read", _waitTimeSec)
    End Sub

    ''' <summary>
    ''' Cancel or blank input keeps the current wait. Non-numeric or negative input becomes 0, which
    ''' means read immediately, and fractions round, so 2.6 gives 3. The value must fit a UInt16.
    ''' </summary>
    Private Sub mnuSetWaitTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetWaitTime.Click
        Dim v As String = InputBox("Enter wait time in seconds:", "CydeLin-MFG", _waitTimeSec.ToString("0")).Trim
        If v.Length Then
            _waitTimeSec = CType(Math.Max(0, Val(v)), UInt16)
        End If
    End Sub
    ''' <summary>
    ''' Source of the EVReadSensor and EvTareSensor events handled below.
    ''' </summary>
    Private WithEvents _ipcObj As IpcReceive = New IpcReceive
    ''' <summary>
    ''' True for operator clicks. IPC-driven reads turn it off so they never wait on a prompt.
    ''' </summary>
    Private _confirmOverwrite As Boolean = True
    ''' <summary>
    ''' Number of consecutive rows read by Read N Times. mnuSetNTimes_Click keeps it at least 1.
    ''' </summary>
    Private _countReadingsToTake As UInt16 = 3
    ''' <summary>
    ''' Tries the channel names mfgChannel0 through mfgChannel10 and keeps the first whose channel
    ''' and service type both register. The chosen number goes to Me.Tag and _gIpcChannelNo, and the
    ''' request timer starts idle with Tag "-1". If all 11 attempts fail, the timer stays off and no
    ''' remote requests are served.
    ''' </summary>
    Private Sub OpenIpcChannel()
        Dim i As UInt16 = 0
        Dim id As String
        Do
            Try
                ' A name already in use throws inside the Try, and the loop moves on to the next
                ' number.
                id = "mfgChannel" & i
                Dim ipcchan As IpcChannel = New IpcChannel(id)
                ChannelServices.RegisterChannel(ipcchan, False)
                RemotingConfiguration.RegisterWellKnownServiceType(GetType(IpcReceive), "mfgRemoteObj", WellKnownObjectMode.Singleton)
                Me.Tag = i
                TimerIpc.Tag = "-1"
                TimerIpc.Enabled = True
                _gIpcChannelNo = CShort(i)
                Exit Do
            Catch ex As Exception
            End Try
            i += 1US
        Loop Until i > 10US
    End Sub
    ''' <summary>
    ''' Only records the requested point in TimerIpc.Tag under the lock. The read itself runs later
    ''' from TimerIpc_Tick.
    ''' </summary>
    Private Sub _ipcObj_EVReadSensor(ByVal pointNo As UInt16, ByVal appliedLoad As Double) Handles _ipcObj.EVReadSensor
        SyncLock TimerIpc
            TimerIpc.Tag = CType(pointNo, String)
        End SyncLock
    End Sub
    Private Sub _ipcObj_EvTareSensor() Handles _ipcObj.EvTareSensor
        ' Remote-driven reads never ask before overwriting; TimerIpc_Tick turns the prompt back
        ' on once the remote read is done.
        _confirmOverwrite = False
        ' Point 0 is the tare row, so a tare request is stored the same way as a read of row 0.
        SyncLock TimerIpc
            TimerIpc.Tag = "0"
        End SyncLock
    End Sub
    Private Sub TimerIpc_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerIpc.Tick
        ' Idle ticks leave the overwrite prompt on; a remote request turns it off for its own read.
        If CStr(TimerIpc.Tag) = "-1" Then Exit Sub
        _confirmOverwrite = False
        Dim i As Short
        ' Reset before acting, so each request is performed once; a request that arrives meanwhile
        ' waits for the next tick.
        SyncLock TimerIpc
            i = CType(Val(TimerIpc.Tag), Short)
            TimerIpc.Tag = "-1"
        End SyncLock
        ' 0 clicks row 0's button. A positive value first puts _gIpcAppliedLoad into that row's
        ' load box, so the numeric-load check in _cmdReadClick passes. For example, Tag "4" with a
        ' load of 250 sets row 4 to "250" and clicks its button.
        Select Case i
            Case -1
            Case 0
                _cmdRead(0).PerformClick()
            Case Is > 0
                _txtLoad(i).Text = CStr(_gIpcAppliedLoad)
                ' Reset after use, so a later request without a new load writes 0.
                _gIpcAppliedLoad = 0
                _cmdRead(i).PerformClick()
        End Select
        ' Turned back on only after the click has run, since PerformClick processes the read
        ' before returning.
        _confirmOverwrite = True
    End Sub
    ''' <summary>
    ''' A right-click toggles between offsets from row 0 and from the previous row, and red text
    ''' marks the previous-row setting. On any mouse-up with offsets shown, the labels are
    ''' recalculated for rows 1 onward until the first empty CC row.
    ''' </summary>
    Private Sub chkOffset_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOffset.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If _offsetState = Enum_OFFSET.OffsetFromZero Then
                _offsetState = Enum_OFFSET.OffsetFromPrevious
                chkOffset.ForeColor = Color.Red
            Else
                _offsetState = Enum_OFFSET.OffsetFromZero
                chkOffset.ForeColor = Color.Black
            End If
        End If
        If chkOffset.Checked Then
            Dim i As UInt16
            For i = 1 To _maxCalibrationPoints - 1
                If CC(i) = String.Empty Then
                    Exit Sub
                Else
                    ' Voltage modes recalculate only CC, with six decimals. Other modes
                    ' recalculate all four columns. For example, TC values 25.00, 25.40 and 26.10
                    ' give 0.40 and 0.70 from the previous row, or 0.40 and 1.10 from row 0.
                    Select Case _mode
                        Case Enum_MODE.verifyVoltage, Enum_MODE.calibrateVoltage, Enum_MODE.displayOnlyVoltage
                            If _offsetState = Enum_OFFSET.OffsetFromZero Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(0))).ToString(VOLTAGE_FORMAT)
                            ElseIf _offsetState = Enum_OFFSET.OffsetFromPrevious Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(i - 1))).ToString(VOLTAGE_FORMAT)
                            End If
                        Case Else
                            If _offsetState = Enum_OFFSET.OffsetFromZero Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(0))).ToString("0")

                                _lblCXOffset(i).Text = (Val(CX(i)) - Val(CX(0))).ToString("0")

                                _lblCROffset(i).Text = (Val(CR(i)) - Val(CR(0))).ToString("0")

                                _lblTCOffset(i).Text = (Val(TC(i)) - Val(TC(0))).ToString("0.00")
                            ElseIf _offsetState = Enum_OFFSET.OffsetFromPrevious Then
                                _lblCCOffset(i).Text = (Val(CC(i)) - Val(CC(i - 1))).ToString("0")

                                _lblCXOffset(i).Text = (Val(CX(i)) - Val(CX(i - 1))).ToString("0")

                                _lblCROffset(i).Text = (Val(CR(i)) - Val(CR(i - 1))).ToString("0")

                                _lblTCOffset(i).Text = (Val(TC(i)) - Val(TC(i - 1))).ToString("0.00")
                            End If
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' On OK, clears every row and writes the dialog's load steps into rows 0, 1 and so on. Steps
    ''' beyond the last row are skipped because idx stops advancing.
    ''' </summary>
    Private Sub mnuCustomLoadProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCustomLoadProfile.Click
        Dim dlg As New frmCustomLoadProfile
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ClearLoads(False)
            Dim idx As UInt16 = 0
            For Each s As Double In dlg.LoadSteps
                If idx < _txtLoad.Length Then
                    Me.AppliedLoad(idx) = CType(s, String)
                    idx += 1US
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Cancel or blank input keeps the current count. Values below 1 become 1, and the menu caption
    ''' is updated to match.
    ''' </summary>
    Private Sub mnuSetNTimes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetNTimes.Click
        Dim v As String = InputBox("Enter number of readings to take:", "CydeLin-MFG", _countReadingsToTake.ToString("0")).Trim
        If v.Length Then
            _countReadingsToTake = CUShort(Math.Max(1, Val(v)))
            mnuReadNTimes.Text = "Read " & _countReadingsToTake & " Times"
        End If
    End Sub

    ''' <summary>
    ''' Validates the source row's load, copies it into the following rows, then reads each row in
    ''' turn through ProcessReadButtonClick. Every read includes the wait countdown and the checks
    ''' in _cmdReadClick.
    ''' </summary>
    Private Sub mnuReadNTimes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReadNTimes.Click
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim cntext As ContextMenuStrip = CType(mnu.GetCurrentParent(), ContextMenuStrip)
        Dim btn As Button = CType(cntext.SourceControl, Button)
        Dim src As UInt16 = CType(Val(btn.Tag), UInt16)
        If _txtLoad(src).Text = "" OrElse Not IsNumeric(_txtLoad(src).Text) Then
            FlashControl(_txtLoad(src))
            Exit Sub
        End If
        ' For example, with 8 rows, source row 6 and a count of 3, count becomes min(3, 2) = 2, so
        ' row 7 receives row 6's load and rows 6 and 7 are read.
        Dim i As Short
        ' Rows past the last are neither filled nor read.
        Dim count As Integer = Math.Min(_countReadingsToTake, _maxCalibrationPoints - src)
        ' Copy applied load to other loads
        For i = 1 To count - 1
            ' The copies overwrite any loads already typed in those rows.
            _txtLoad(src + i).Text = _txtLoad(src).Text
        Next
        ' Now initiate reading that many times
        For i = 0 To count - 1
            ' Each call finishes its countdown and click before the next one starts, so rows are
            ' read in order.
            ProcessReadButtonClick(_cmdRead(src + i))
        Next i

    End Sub

End Class
