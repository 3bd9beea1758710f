Option Compare Text

Imports System.Collections.Generic
Imports System.Math
Imports CydeLin.clsGlobals

''' <summary>
''' The legacy class used for creating, processing, and reporting verification data sets
''' </summary>
Public Class clsVerifyDataSet
    ''' <summary>
    ''' Parallel lists: index i in each list belongs to the same point, in the order the points were
    ''' added.
    ''' </summary>
    Private _appliedLoad As New List(Of Double)
    Private _cc As New List(Of Double)
    Private _cx As New List(Of Double)
    Private _cr As New List(Of Double)
    Private _tc As New List(Of Double)
    Private _sensedLoad As New List(Of Double)
    Private _ws As New List(Of Double)
    Private _fsErrorPercent As New List(Of Double)
    Private _maxErrPercent As Double
    Private _calDate As Date
    Private _runNo As UShort
    Private _runType As Enum_RUN_TYPE = Enum_RUN_TYPE.Verification
    Private _sensorName As String
    Private _nPoint As Short
    Private _isStatComputed As Boolean = False
    Private _outputType As Enum_SENSOR_OUTPUT = Enum_SENSOR_OUTPUT.Digital
    Private _sensorCapacity As Double = 1
    Private _loadDirection As String = ""
    Private _firmwareSettings As String
    Private _wsMethod As String    ' Weight smoothing method
    ''' <summary>
    ''' Stays 0 while no point has been added or every applied load is 0.
    ''' </summary>
    Private _maxAppliedLoadPointIndex As UShort = 0 ' Index of point with maximum applied load
    Private _maxAppliedLoad As Double = 0

    '****************************************************************************************************
    '* PURPOSE: To create a verification data set
    '* INPUT: sensorName - Name of sensor being calibrated
    '*        outputType - Output type (digital or analog)
    '* NOTES: 1. When digital points are entered, the gage values (CX, CR) are relative values to the current coefficients.
    '*           They are not absolute values.
    '****************************************************************************************************
    Public Sub New(sensorName As String, outputType As Enum_SENSOR_OUTPUT)
        ' RunType is always Verification; nothing in this class changes it.
        _sensorName = sensorName
        _outputType = outputType
    End Sub

    ''' <summary>
    ''' Counts applied loads, which every AddPoint overload appends, so this is the number of points
    ''' added.
    ''' </summary>
    Public ReadOnly Property PointCount() As UShort
        Get
            PointCount = _appliedLoad.Count
        End Get
    End Property

    Default Public ReadOnly Property AppliedLoad(index As UShort) As Double
        Get
            AppliedLoad = _appliedLoad(index)
        End Get
    End Property

    Public ReadOnly Property CC(index As UShort) As Double
        Get
            CC = _cc(index)
        End Get
    End Property

    Public ReadOnly Property CX(index As UShort) As Double
        Get
            CX = _cx(index)
        End Get
    End Property

    Public ReadOnly Property CR(index As UShort) As Double
        Get
            CR = _cr(index)
        End Get
    End Property

    Public ReadOnly Property TC(index As UShort) As Double
        Get
            TC = _tc(index)
        End Get
    End Property

    Public ReadOnly Property O0W1(index As UShort) As Double
        Get
            O0W1 = _sensedLoad(index)
        End Get
    End Property

    Public ReadOnly Property WS(index As UShort) As Double
        Get
            WS = _ws(index)
        End Get
    End Property

    Public Property CalDate() As Date
        Get
            CalDate = _calDate
        End Get
        Set(ByVal Value As Date)
            _calDate = Value
        End Set
    End Property

    Public Property RunNo() As UShort
        Get
            RunNo = _runNo
        End Get
        Set(ByVal Value As UShort)
            _runNo = Value
        End Set
    End Property

    Public ReadOnly Property SensorOutputType() As Enum_SENSOR_OUTPUT
        Get
            SensorOutputType = _outputType
        End Get
    End Property

    Public Property LoadDirection() As String
        Get
            LoadDirection = _loadDirection
        End Get
        Set(ByVal Value As String)
            _loadDirection = Value
        End Set
    End Property

    Public Property WSMethod() As String
        Get
            WSMethod = _wsMethod
        End Get
        Set(ByVal Value As String)
            _wsMethod = Value
        End Set
    End Property

    Public Property SensorName() As String
        Get
            SensorName = _sensorName
        End Get
        Set(ByVal Value As String)
            _sensorName = Value
        End Set
    End Property


    Public Property SensorCapacity() As Double
        Get
            SensorCapacity = _sensorCapacity
        End Get
        Set(ByVal Value As Double)
            _sensorCapacity = Value
        End Set
    End Property

    Public ReadOnly Property RunType() As Enum_RUN_TYPE
        Get
            RunType = _runType
        End Get
    End Property

    Public Property FirmwareSettings() As String
        Get
            FirmwareSettings = _firmwareSettings
        End Get
        Set(ByVal Value As String)
            _firmwareSettings = Value
        End Set
    End Property

    Public ReadOnly Property MaxErrPercent() As Double
        Get
            MaxErrPercent = _maxErrPercent
        End Get
    End Property

    Public ReadOnly Property MaxAppliedLoadPointIndex() As UShort
        Get
            MaxAppliedLoadPointIndex = _maxAppliedLoadPointIndex
        End Get
    End Property

    '****************************************************************************************************
    '* PURPOSE: To add a verification point to the collection of points
    '* INPUT: appliedLoad - The applied load used for calibrating.
    '*        cc - Current constant
    '          cx - Bridge reading
    '          cr - Bridge reading
    '          tc - Temperature counts
    '*        sensedLoad - The load sensed by the sensor (as reported by LSDAQ)
    '*        ws - Weight smoothing
    '* NOTES: 1. When digital points are entered, the gage values (CX, CR) are relative values to the current coefficients.
    '*           They are not absolute values.
    '****************************************************************************************************
    Public Sub AddPoint(appliedLoad As Double, cc As Double, cx As Double, cr As Double, tc As Double, sensedLoad As Double, ws As Double)
        ' Full-scale error is the difference as a percent of capacity, not of the applied load:
        ' capacity 1000, applied 500, sensed 502 gives 100 * 2 / 1000 = 0.2. The capacity check
        ' runs first, so a zero or negative capacity never reaches the division.
        Dim errPercent As Double

        '------------------------------------
        ' The sensor capacity needs to be set before we can add a data point
        '------------------------------------
        If _sensorCapacity <= 0 Then Throw New ConstraintException("Sensor capacity must be specified")

        '------------------------------------
        ' Compute the full scale error percent
        '------------------------------------
        errPercent = 100 * (sensedLoad - appliedLoad) / _sensorCapacity

        '-------------------------------------------------------------
        ' Add a verification point to the running data set
        '-------------------------------------------------------------
        _appliedLoad.Add(appliedLoad)
        ' Appended with the applied load so each list keeps one entry per point.
        _cc.Add(cc)
        _cx.Add(cx)
        _cr.Add(cr)
        _tc.Add(tc)
        _sensedLoad.Add(sensedLoad)
        _ws.Add(ws)
        _fsErrorPercent.Add(errPercent)

        '--------------------------------------------------
        ' Keep track of the point with the highest applied load
        '--------------------------------------------------
        If Abs(appliedLoad) > Abs(_maxAppliedLoad) Then
            ' Compared by magnitude, so a large negative load counts as the maximum; the strict >
            ' keeps the first of equal magnitudes.
            _maxAppliedLoadPointIndex = _appliedLoad.Count - 1
            _maxAppliedLoad = appliedLoad
        End If
    End Sub

    ''' <summary>
    ''' Records applied load, sensed load and error; CC, CX, CR, TC and WS get 0 for this point, so
    ''' every list keeps one entry per point.
    ''' </summary>
    Public Sub AddPoint(appliedLoad As Double, sensedLoad As Double)
        Dim errPercent As Double

        '------------------------------------
        ' The sensor capacity needs to be set before we can add a data point
        '------------------------------------
        If _sensorCapacity <= 0 Then Throw New ConstraintException("Sensor capacity must be specified")

        '------------------------------------
        ' Compute the full scale error percent
        '------------------------------------
        errPercent = 100 * (sensedLoad - appliedLoad) / _sensorCapacity

        '-------------------------------------------------------------
        ' Add a verification point to the running data set
        '-------------------------------------------------------------
        _appliedLoad.Add(appliedLoad)
        _cc.Add(0)
        _cx.Add(0)
        _cr.Add(0)
        _tc.Add(0)
        _sensedLoad.Add(sensedLoad)
        _ws.Add(0)
        _fsErrorPercent.Add(errPercent)

        '--------------------------------------------------
        ' Keep track of the point with the highest applied load
        '--------------------------------------------------
        If Abs(appliedLoad) > Abs(_maxAppliedLoad) Then
            _maxAppliedLoadPointIndex = _appliedLoad.Count - 1
            _maxAppliedLoad = appliedLoad
        End If
    End Sub

    Public Function ComputeStatistics() As Boolean
        ' Largest absolute error over all points, with sign dropped: errors -0.3 and 0.2 give 0.3.
        ' With no points it is 0. AddPoint does not update it, so call this again after adding
        ' points.
        _maxErrPercent = 0
        For Each pct In _fsErrorPercent
            _maxErrPercent = Math.Max(_maxErrPercent, Abs(pct))
        Next

        Return True
    End Function

    Public Function WriteVerifyDataSetToIniFile() As Boolean
        Dim vt As New LvIniFile
        ' Must match the reader's format, e.g. "S1__Digital__Verification" for sensor S1; a
        ' different name or output type gives a separate section.
        Dim section As String = String.Format("{0}__{1}__Verification", _sensorName, _outputType.ToString)
        Dim nPoint As UShort

        '------------------------------------------------------
        ' Write the 'header' information
        '------------------------------------------------------
        With vt
            .Section = section      ' self explanatory
            nPoint = Me.PointCount
            ' Stamps the time of saving, not CalDate; the reader parses it back with IsDate and
            ' CDate, which use the current culture.
            .WriteString("DateTime", Now.ToString)
            .WriteInteger("nPoint", Me.PointCount)
            ' The capacity that the error percents are worked out from.
            .WriteString("Capacity", _sensorCapacity.ToString)

            '------------------------------------------------------
            ' Write the data points
            '------------------------------------------------------
            If nPoint > 0 Then
                ' Keys carry the point index, e.g. CC0, L0, WS0 and WH0 for the first point. Every
                ' index is read from each list written here, so each must hold nPoint entries.
                For ix As UShort = 0 To nPoint - 1
                    .WriteString("CC" & ix, _cc.Item(ix).ToString)
                    ' Analog sets write no CX, CR or TC keys, and the reader then gets 0 for them.
                    If Me.SensorOutputType = Enum_SENSOR_OUTPUT.Digital Then
                        .WriteString("CX" & ix, _cx.Item(ix).ToString)
                        .WriteString("CR" & ix, _cr.Item(ix).ToString)
                        .WriteString("TC" & ix, _tc.Item(ix).ToString)
                    End If
                    .WriteString("L" & ix, _appliedLoad.Item(ix).ToString)
                    .WriteString("WS" & ix, _ws.Item(ix).ToString)
                    ' Sensed load is stored under WH; the reader maps WH back to sensedLoad.
                    .WriteString("WH" & ix, _sensedLoad.Item(ix).ToString)
                Next
            End If
            .WriteString("LoadDirection", Me.LoadDirection)
        End With

        Return True
    End Function

    Public Shared Function ReadVerifyDataSetFromIniFile(sensorName As String, outputType As Enum_SENSOR_OUTPUT) As clsVerifyDataSet
        Dim vt As New LvIniFile
        Dim theSection As String = String.Format("{0}__{1}__Verification", sensorName, outputType.ToString)
        Dim calDataDateTime As String
        Dim cal As clsVerifyDataSet

        '-----------------------------------------------
        ' Find the verification data set in the INI file
        '-----------------------------------------------
        Dim allSections() As String = vt.GetAllSectionNames
        ' Option Compare Text makes this section match case-insensitive.
        For Each s In allSections
            If (s = theSection) Then
                '-----------------------------------------------
                ' Get the header information
                '-----------------------------------------------
                cal = New clsVerifyDataSet(sensorName, outputType)
                ' A reloaded set always gets run number 1.
                cal.RunNo = 1
                With vt
                    .Section = s
                    calDataDateTime = .GetString("DateTime", "")
                    ' A missing or unparsable DateTime falls back to the current time instead of
                    ' failing.
                    If IsDate(calDataDateTime) Then
                        cal.CalDate = CDate(calDataDateTime)
                    Else
                        cal.CalDate = Now
                    End If
                    ' Sets saved without a direction read back as Compression.
                    cal.LoadDirection = .GetString("LoadDirection", "Compression")
                    ' The saved capacity comes first, so AddPoint's error percents use it; a set
                    ' saved without one reads back with the default 1.
                    cal.SensorCapacity = .GetDouble("Capacity", 1)

                    '-----------------------------------------------
                    ' Get the number of points in the data set
                    '-----------------------------------------------
                    Dim nPoint As UShort = .GetInteger("nPoint", 0)

                    '-----------------------------------------------
                    ' Get the data points from the INI file
                    '-----------------------------------------------
                    If nPoint > 0 Then
                        With vt
                            For ix As Short = 0 To nPoint - 1
                                ' Arguments follow AddPoint's order: L, CC, CX, CR, TC, then WH as
                                ' sensed load and WS as smoothing. A missing key reads as 0.
                                cal.AddPoint(.GetDouble("L" & ix, 0), _
                                             .GetDouble("CC" & ix, 0), _
                                             .GetDouble("CX" & ix, 0), _
                                             .GetDouble("CR" & ix, 0), _
                                             .GetDouble("TC" & ix, 0), _
                                             .GetDouble("WH" & ix, 0), _
                                             .GetDouble("WS" & ix, 0))
                            Next ix
                        End With
                        Return cal
                    Else    'No data points
                        ' A section with zero points is reported the same way as a missing
                        ' section.
                        Return Nothing
                    End If
                End With
            End If
        Next    'Next section

        'No section name matches; return nothing
        Return Nothing
    End Function
End Class
