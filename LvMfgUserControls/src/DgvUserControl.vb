' Wraps a grid that collects calibration and verification readings. SetInputMode builds a button
' column, the text columns for a mode and fifty numbered rows, and the Reading properties then get
' and set cell text by row and column. Clicking a row's Read button checks that its applied load
' is numeric, unless UseInstron was set, and then raises Read_Click with the row index so the host
' can take a reading. SetInputMode must run before the rest, since they look up columns such as
' AppliedLoad by name.
Option Compare Text
Option Explicit On
Option Strict On

Public Class DgvUserControl
#Region "class member"
    ''' <summary>
    ''' Values start at 1; only the iLoad and Fcm modes and calibrateiForce get column sets of their
    ''' own in SetInputMode.
    ''' </summary>
    Public Enum Enum_MODE As Integer
        calibrateiLoad = 1
        verifyiLoad
        calibrateVoltage
        verifyVoltage
        displayOnlyDigital
        displayOnlyVoltage
        calibrateiForce
        verifyiForce
        calibrateFcm
        verifyFcm
        calibrateiLevel
    End Enum
    Private _reading(100, 20) As Double
    ''' <summary>
    ''' When True, the Read button raises its event without first requiring a numeric applied load.
    ''' </summary>
    Private _useInstron As Boolean = False
#End Region
#Region "Method"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub SetInputMode(ByVal mode As Enum_MODE)
        Dim colName() As String = {"AppliedLoad;Applied", "CC"}
        ' Every mode lists AppliedLoad and CC, which the end of this method looks up by name; a mode
        ' with no case of its own keeps these two.
        Select Case mode
            Case Enum_MODE.calibrateiLoad
                colName = {"AppliedLoad;Applied", "CC;CC/Offset", "CX", "CR", "TC"}
            Case Enum_MODE.verifyiLoad
                colName = {"AppliedLoad;Applied", "CC;CC/Offset", "CX", "CR", "TC", "WS;WSoftware", "ErrorS;Err(Software)", "WH;WHardware", "ErrorH;Err (Hardware)"}

            Case Enum_MODE.calibrateFcm
                colName = {"AppliedLoad;Applied", "CC;Counts"}
            Case Enum_MODE.verifyFcm
                colName = {"AppliedLoad;Applied", "CC;CC/Offset", "WS;WSoftware", "ErrorS;Err(Software)", "WH;WHardware", "ErrorH;Err (Hardware)"}

            Case Enum_MODE.calibrateiForce
                colName = {"AppliedLoad;Applied", "CC;Sum", "Zone1", "Zone2", "Zone3", "Zone4", "CRef"}

        End Select
        ' The button column is added first, so it is column 0 and AppliedLoad becomes column 1;
        ' the click handler and FlashCell rely on these positions.
        With dgv
            .TopLeftHeaderCell.Value = "No."
            Dim btnCol As New DataGridViewButtonColumn()
            btnCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
            .Columns.Add(btnCol)
        End With
        For i As Integer = 0 To colName.Length - 1
            ' Each entry is Name;HeaderText, so "CC;CC/Offset" gives a column named CC headed
            ' CC/Offset, while "CX" has one part and uses CX for both.
            Dim col() As String = colName(i).Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            With dgv
                Dim col1 As New DataGridViewTextBoxColumn()
                col1.Name = col(0)
                If col.Length = 2 Then
                    col1.HeaderText = col(1)
                Else
                    col1.HeaderText = col(0)
                End If
                col1.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                col1.ReadOnly = True
                col1.SortMode = DataGridViewColumnSortMode.NotSortable
                col1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add(col1)
            End With
        Next
        With dgv
            ' A second call numbers its rows on from the ones already there.
            Dim index As Integer = .Rows.Count
            For i = 0 To 49
                .Rows.Add()
                .Rows(index).Cells(0).Value = "Read"
                .Rows(index).HeaderCell.Value = CStr(index + 1) & "."
                index += 1
            Next
            .RowHeadersWidth = 60
            ' Only the applied load and CC columns are editable; every other text column stays
            ' read-only as created above.
            .Columns("AppliedLoad").ReadOnly = False
            Dim style As Font = .DefaultCellStyle.Font
            style = New Font(style, FontStyle.Bold)
            .Columns("AppliedLoad").DefaultCellStyle.Font = style
            .Columns("CC").ReadOnly = False

        End With
    End Sub
    Public Sub AddColumn(ByVal name As String, ByVal headertext As String)
        With dgv
            Dim col1 As New DataGridViewTextBoxColumn
            col1.HeaderText = headertext
            col1.Name = name
            col1.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            col1.ReadOnly = True
            col1.SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Add(col1)
        End With
    End Sub
    ''' <summary>
    ''' Rows past the last one read as "0", and writes to them are dropped, so callers can loop
    ''' beyond the grid without an exception.
    ''' </summary>
    Default Public Property Reading(ByVal index As Integer, ByVal colName As String) As String
        Get
            If index > dgv.Rows.Count - 1 Then
                Return "0"
            Else
                Return CStr(dgv.Rows(index).Cells(colName).Value)
            End If
        End Get
        Set(ByVal value As String)
            If index > dgv.Rows.Count - 1 Then Exit Property
            dgv.Rows(index).Cells(colName).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Works like the name-based overload, but picks the column by position, where 0 is the Read
    ''' button column.
    ''' </summary>
    Default Public Property Reading(ByVal index As Integer, ByVal colIndex As Integer) As String
        Get
            If index > dgv.Rows.Count - 1 Then
                Return "0"
            Else
                Return CStr(dgv.Rows(index).Cells(colIndex).Value)
            End If
        End Get
        Set(ByVal value As String)
            If index > dgv.Rows.Count - 1 Then Exit Property
            dgv.Rows(index).Cells(colIndex).Value = value
        End Set
    End Property
    Public Sub ClearSensorData()
        If MsgBox("Ok to clear sensor readings", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ' Runs only after the user confirms; starting at column 1 keeps each row's Read button
            ' text while clearing applied loads and readings.
            For r As Integer = 0 To dgv.Rows.Count - 1
                For c As Integer = 1 To dgv.Columns.Count - 1
                    dgv.Rows(r).Cells(c).Value = String.Empty
                Next
            Next
        End If
    End Sub
#End Region
#Region "Event raiser"
#Region "Event Handler"

    Private Sub dgv_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellContentClick
        ' Only clicks in the button column count; an empty or non-numeric applied load flashes its
        ' cell in column 1 and raises no event.
        If e.ColumnIndex = 0 Then
            If _useInstron = False Then
                If Me.Reading(e.RowIndex, "AppliedLoad") = "" OrElse IsNumeric(Me.Reading(e.RowIndex, "AppliedLoad")) = False Then
                    FlashCell(CUShort(e.RowIndex), 1)
                    Exit Sub
                End If
            End If
            ' From here the shift flag is always passed as False.
            RaiseEvent Read_Click(CUShort(e.RowIndex), False)
        End If
    End Sub
    Public Event Read_Click(ByVal index As UShort, ByVal shiftKeyDown As Boolean)
#End Region

    Private Sub FlashCell(ByVal rowIndex As UShort, ByVal colIndex As UShort)
        ' Refresh repaints before the 250 ms sleep so the red shows while the UI thread is
        ' blocked; the cell then turns white, not its former colour.
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        dgv.Rows(rowIndex).Cells(colIndex).Style.BackColor = Color.Red
        dgv.Refresh()
        System.Threading.Thread.Sleep(250)
        dgv.Rows(rowIndex).Cells(colIndex).Style.BackColor = Color.White
        dgv.Refresh()
    End Sub
    Public Function MaxPoints() As UShort
        Return CUShort(dgv.Rows.Count)
    End Function

    Public WriteOnly Property UseInstron() As Boolean
        Set(value As Boolean)
            _useInstron = value
        End Set
    End Property

#End Region
End Class
