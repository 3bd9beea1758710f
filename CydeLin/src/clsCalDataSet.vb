' Collects calibration points, each an applied load with its count readings, and fits linear,
' quadratic and cubic polynomials from counts (CC) to load. It fits all points, the rising-only
' subset and the falling-only subset, and adds a piecewise-linear fit on the rising points. Points
' are added with AddPoint, and ComputeStatistics must run before the fit properties, Stats, the
' wSoftware values or ComputeLoadFromCounts return fitted results. ComputeStatistics also fills
' CalStats with nonlinearity, hysteresis and zero-return percentages. A data set is saved to and
' read from an ini section whose name combines the sensor name and the output type.
Option Compare Text
Imports LvCurveFitLib
''' <summary>
''' CalDataSet holds the applied load and CX data
''' used to compute a calibration.
''' </summary>
Public Class clsCalDataSet

  Private _appliedLoad As New List(Of Double)
  Private _wSoftware As New List(Of Double)
  Private _cc As New List(Of Double)
  Private _cx As New List(Of Double)
  Private _cr As New List(Of Double)
  Private _tc As New List(Of Double)
  Private _zone4 As New List(Of Double)
  Private _cref As New List(Of Double)
  ''' <summary>
  ''' Never assigned here; ComputeK0FromCalSet calculates its value from the stored points instead
  ''' of reading this field.
  ''' </summary>
  Private _k0 As Double  'K0 from device.
  Private _calDate As DateTime
  Private _runNo As UInt16
  Private _runName As String
  Private _sensorName As String

  'Computed Statistics
  Private _lFitAll As LvLinearFit
  Private _lFitUpOnly As LvLinearFit
  Private _lFitDownOnly As LvLinearFit
  Private _qFitAll As LvQuadraticFit
  Private _qFitUpOnly As LvQuadraticFit
  Private _qFitDownOnly As LvQuadraticFit
  Private _cFitAll As LvCubicFitMathNet
  Private _cFitUpOnly As LvCubicFitMathNet
  Private _cFitDownOnly As LvCubicFitMathNet
  Private _pwlFit As LvPwl1Way
  Private _nPoint As Int16
  ''' <summary>
  ''' Reset to False at the start of every ComputeStatistics call and set True only after that call
  ''' succeeds.
  ''' </summary>
  Private _isStatComputed As Boolean = False
  ''' <summary>
  ''' True until ComputeStatistics finds enough falling points for a down-only linear fit.
  ''' </summary>
  Private _isOneWayLoading As Boolean = True

  Private _outputType As clsGlobals.Enum_SENSOR_OUTPUT = clsGlobals.Enum_SENSOR_OUTPUT.Digital

  Private _fitMethods As New List(Of LvCurveFit)
  ''' <summary>
  ''' Replaced by the capacity passed to each ComputeStatistics call, so the default of 1 lasts only
  ''' until the first call.
  ''' </summary>
  Private _sensorCapacity As Double = 1  'Set by calibration app.

  'New for universal LR calibration.

  'Sensor SKU and Firmware Settings
  '-----------------------------------------
  Private _sku As String = String.Empty
  Private _firmwareSettings As String

  'Applied Point for Max Applied Load
  Private _maxAppliedLoadPointIndex As UInt16 = 0
  ''' <summary>
  ''' Starts at 0, so a set whose loads are all zero keeps index 0 as its maximum point.
  ''' </summary>
  Private _maxAppliedLoad As Double = 0.0

  'Computed statistics
  Public Class CalStats
    ''' <summary>
    ''' Prefixes o1, o2 and o3 mark the linear, quadratic and cubic orders; every value stays 0 when
    ''' its fit lacks enough points.
    ''' </summary>
    Public o1maxHyst As Double = 0.0
    Public o1nl As Double = 0.0
    Public o1nlhsError As Double = 0.0
    Public o1zrc As Double = 0.0

    Public o2maxHyst As Double = 0.0
    Public o2nl As Double = 0.0
    Public o2nlhsError As Double = 0.0
    Public o2zrc As Double = 0.0

    Public o3maxHyst As Double = 0.0
    Public o3nl As Double = 0.0
    Public o3nlhsError As Double = 0.0
    Public o3zrc As Double = 0.0
  End Class

  Private _stats As CalStats

  Private _loadDirection As String = ""
  '=====================================================
  '====================== PROPERTIES ===================
  '=====================================================
  Public Property FirmwareSettings As String
    Get
      Return _firmwareSettings
    End Get
    Set(ByVal value As String)
      _firmwareSettings = value
    End Set
  End Property

  ReadOnly Property PointCount() As UInt16
    Get
      ' Counts the applied loads only; the per-point lists for CX, CR, TC, Zone4 and CREF can be
      ' shorter when points come from the two-argument AddPoint.
      Return _appliedLoad.Count
    End Get
  End Property
  Default ReadOnly Property AppliedLoad(ByVal index As UInt16) As Double
    Get
      Return _appliedLoad(index)
    End Get
  End Property
  ReadOnly Property wSoftware(ByVal index As UInt16) As Double
    Get
      Return _wSoftware(index)
    End Get
  End Property
  ReadOnly Property CC(ByVal index As UInt16) As Double
    Get
      Return _cc(index)
    End Get
  End Property
  ReadOnly Property CX(ByVal index As UInt16) As Double
    Get
      Return _cx(index)
    End Get
  End Property
  ReadOnly Property CR(ByVal index As UInt16) As Double
    Get
      Return _cr(index)
    End Get
  End Property
  ReadOnly Property TC(ByVal index As UInt16) As Double
    Get
      Return _tc(index)
    End Get
  End Property
  ReadOnly Property Zone4(ByVal index As UInt16) As Double
    Get
      Return _zone4(index)
    End Get

  End Property
  ReadOnly Property CREF(ByVal index As UInt16) As Double
    Get
      Return _cref(index)
    End Get

  End Property

  Property CalDate() As DateTime
    Get
      Return _calDate
    End Get
    Set(ByVal value As DateTime)
      _calDate = value
    End Set
  End Property

  Property RunNo() As UInt16
    Get
      Return _runNo
    End Get
    Set(ByVal value As UInt16)
      _runNo = value
    End Set
  End Property

  Property RunName() As String
    Get
      Return _runName
    End Get
    Set(ByVal value As String)
      _runName = value
    End Set
  End Property
  ReadOnly Property SensorOutputType As clsGlobals.Enum_SENSOR_OUTPUT
    Get
      Return _outputType
    End Get
  End Property
  Property LoadDirection() As String
    Get
      Return _loadDirection
    End Get
    Set(ByVal value As String)
      _loadDirection = value
    End Set
  End Property
  Property SensorName() As String
    Get
      Return _sensorName
    End Get
    Set(ByVal value As String)
      _sensorName = value
    End Set
  End Property

  Property SKU() As String
    Get
      Return _sku
    End Get
    Set(ByVal value As String)
      _sku = value
    End Set
  End Property

  ReadOnly Property LinearFit() As LvLinearFit
    Get
      Return _lFitAll
    End Get
  End Property

  ReadOnly Property QuadraticFit() As LvQuadraticFit
    Get
      Return _qFitAll
    End Get
  End Property
  ReadOnly Property CubicFit() As LvCubicFitMathNet
    Get
      Return _cFitAll
    End Get
  End Property
  ReadOnly Property LinearFitUpOnly() As LvLinearFit
    Get
      Return _lFitUpOnly
    End Get
  End Property

  ReadOnly Property QuadraticFitUpOnly() As LvQuadraticFit
    Get
      Return _qFitUpOnly
    End Get
  End Property
  ReadOnly Property CubicFitUpOnly() As LvCubicFitMathNet
    Get
      Return _cFitUpOnly
    End Get
  End Property
  ReadOnly Property LinearFitDownOnly() As LvLinearFit
    Get
      Return _lFitDownOnly
    End Get
  End Property

  ReadOnly Property QuadraticFitDownOnly() As LvQuadraticFit
    Get
      Return _qFitDownOnly
    End Get
  End Property
  ReadOnly Property CubicFitDownOnly() As LvCubicFitMathNet
    Get
      Return _cFitDownOnly
    End Get
  End Property

  ReadOnly Property IsStatComputed() As Boolean
    Get
      Return _isStatComputed
    End Get
  End Property
  ReadOnly Property SensorCapacity() As Double
    Get
      Return _sensorCapacity
    End Get
  End Property

  ReadOnly Property Stats() As CalStats
    Get
      Return _stats
    End Get
  End Property

  ReadOnly Property IsOneWayLoading() As Boolean
    Get
      Return _isOneWayLoading
    End Get
  End Property

  ReadOnly Property MaxAppliedLoadPointIndex() As UInt16
    Get
      Return _maxAppliedLoadPointIndex
    End Get
  End Property

  '=======================================================
  '======================= methods =======================
  '=======================================================
  Sub New(ByVal sensorName As String, ByVal outputType As clsGlobals.Enum_SENSOR_OUTPUT)
    _sensorName = sensorName
    _outputType = outputType
  End Sub

  Public Sub AddPoint(ByVal load As Double, ByVal cc As Double, ByVal cx As Double, ByVal cr As Double, ByVal tc As Double, Optional ByVal zone4 As Double = 0, Optional ByVal cref As Double = 0)
    _appliedLoad.Add(load)
    _cc.Add(cc)
    _cx.Add(cx)
    _cr.Add(cr)
    _tc.Add(tc)
    _zone4.Add(zone4)
    _cref.Add(cref)

    'New add max load point index
    If Math.Abs(load) > Math.Abs(_maxAppliedLoad) Then
      _maxAppliedLoadPointIndex = _appliedLoad.Count - 1
      _maxAppliedLoad = load
    End If

    ' Keeps _wSoftware the same length as _appliedLoad, so ComputeStatistics can assign wSoftware
    ' values by index.
    _wSoftware.Add(0)  'to set dimension only. wSoftware
    '--------------------------------------------------------- populated in ComputeStatistics
  End Sub

  'An overload used by universal iLoad Calibration Application
  Public Sub AddPoint(ByVal load As Double, ByVal cc As Double)
    _appliedLoad.Add(load)
    _cc.Add(cc)

    'New add max load point index
    If Math.Abs(load) > Math.Abs(_maxAppliedLoad) Then
      _maxAppliedLoadPointIndex = _appliedLoad.Count - 1
      _maxAppliedLoad = load
    End If

    ' Only the load, CC and wSoftware lists grow here, so CX, CR, TC, Zone4 and CREF reads,
    ' ComputeK0FromCalSet and digital ini writes need points added with the seven-argument
    ' overload.
    _wSoftware.Add(0)   'to set dimension only in some device steps as wSoftware
  End Sub


  ''' <summary>
  ''' Returns False with no fits or stats when there are fewer than two points; otherwise builds
  ''' every fit and stat from CC and applied load and returns True.
  ''' </summary>
  Public Function ComputeStatistics(ByVal sensorCapacity As Double, Optional ByVal isUniversalCal As Boolean = False) As Boolean
    _isStatComputed = False   'assume failure
    _sensorCapacity = sensorCapacity

    Dim nPoint As UInt16 = Me.PointCount

    If nPoint < 2 Then Return False

    _stats = New CalStats

    '=====================================================
    '============= Create Data Lists =====================
    '=====================================================

    '===================================================================
    '                       Compute 3 statistical orders
    '===================================================================
    '  ==>  FIT ALL DATA <==

    'Make lists of applied load and CC for computing the calibration
    Dim lstC As List(Of Double)
    Dim lstLoad As List(Of Double) = Nothing

    ' The lists are copied so that removing turning points for the one-way subsets never changes
    ' the stored data.
    lstC = CloneList(Of Double)(_cc)
    lstLoad = CloneList(Of Double)(_appliedLoad)

    '  ==> ONE-WAY LOADING (TOP OF CURVE UP ONLY) <==
    Dim lstCUpOnly As List(Of Double)
    Dim lstLoadUpOnly As List(Of Double) = Nothing

    ' ==> ONE-WAY LOADING (BOTTOM OF CURVE DOWN ONLY) <==
    Dim lstCDownOnly As List(Of Double)
    Dim lstLoadDownOnly As List(Of Double) = Nothing


    lstCUpOnly = CloneList(Of Double)(_cc)
    lstLoadUpOnly = CloneList(Of Double)(_appliedLoad)

    lstCDownOnly = CloneList(Of Double)(_cc)
    lstLoadDownOnly = CloneList(Of Double)(_appliedLoad)

    nPoint = _appliedLoad.Count

    If nPoint = 1 Then Return False

    ' Fixed at the original length; since the loops walk downward, removing index i still leaves
    ' index i-1 valid.
    Dim count As Int32 = nPoint - 1

    '=================================================================
    '---Create one-way loading lists
    '=================================================================

    '==> UP ONLY <===
    '   Remove the down cal points so as not to confuse
    '   the regression fitting in one-way loading
    For i As Int32 = count To 1 Step -1
      ' A point whose load magnitude is smaller than the one before it is on a falling run. For
      ' loads 0, 50, 100, 50, 0 the last two are removed, leaving 0, 50, 100.
      If Math.Abs(lstLoadUpOnly(i)) < Math.Abs(lstLoadUpOnly(i - 1)) Then

        'This point is a turning point.  Remove the point from m and c arrays
        lstCUpOnly.RemoveAt(i)
        lstLoadUpOnly.RemoveAt(i)
      End If
    Next

    '==> DOWN ONLY <===
    '   Remove the up cal points so as not to confuse
    '   the regression fitting in one-way loading
    lstCDownOnly.Reverse()
    lstLoadDownOnly.Reverse()
    For i As Int32 = count To 1 Step -1
      If Math.Abs(lstLoadDownOnly(i)) < Math.Abs(lstLoadDownOnly(i - 1)) Then
        'This point is a turning point.  Remove the point from m and c arrays
        lstCDownOnly.RemoveAt(i)
        lstLoadDownOnly.RemoveAt(i)
      End If
    Next
    lstCDownOnly.Reverse()
    lstLoadDownOnly.Reverse()

    '=====================================================
    '===============  COMPUTE FITS FOR ALL DATA
    '=====================================================
    _cFitAll = CType(ComputeOneFit(3, lstC, lstLoad, sensorCapacity), LvCubicFitMathNet)
    _qFitAll = CType(ComputeOneFit(2, lstC, lstLoad, sensorCapacity), LvQuadraticFit)
    _lFitAll = CType(ComputeOneFit(1, lstC, lstLoad, sensorCapacity), LvLinearFit)


    '=====================================================
    '===============  COMPUTE ONE-WAY FITS
    '=====================================================

    _cFitUpOnly = CType(ComputeOneFit(3, lstCUpOnly, lstLoadUpOnly, sensorCapacity), LvCubicFitMathNet)
    _qFitUpOnly = CType(ComputeOneFit(2, lstCUpOnly, lstLoadUpOnly, sensorCapacity), LvQuadraticFit)
    _lFitUpOnly = CType(ComputeOneFit(1, lstCUpOnly, lstLoadUpOnly, sensorCapacity), LvLinearFit)

    _cFitDownOnly = CType(ComputeOneFit(3, lstCDownOnly, lstLoadDownOnly, sensorCapacity), LvCubicFitMathNet)
    _qFitDownOnly = CType(ComputeOneFit(2, lstCDownOnly, lstLoadDownOnly, sensorCapacity), LvQuadraticFit)
    _lFitDownOnly = CType(ComputeOneFit(1, lstCDownOnly, lstLoadDownOnly, sensorCapacity), LvLinearFit)

    ' A set that only rises, such as 0, 50, 100, leaves just 100 as its down-only point, so no
    ' down-only linear fit is made and the set counts as one-way.
    _isOneWayLoading = _lFitDownOnly Is Nothing

    ' Built from rising points only, and Nothing when fewer than three remain.
    _pwlFit = CType(ComputePwlFit(lstCUpOnly, lstLoadUpOnly, sensorCapacity), LvPwl1Way)

    ' Nonlinearity comes from the up-only fits. Each order stays 0 unless the up-only points number
    ' more than the order, so a run that only falls, keeping one up-only point, leaves all three 0.
    If lstLoadUpOnly.Count > 1 Then
      _stats.o1nl = _lFitUpOnly.FullScaleErrorPercent
    End If
    If lstLoadUpOnly.Count > 2 Then
      _stats.o2nl = _qFitUpOnly.FullScaleErrorPercent
    End If
    If lstLoadUpOnly.Count > 3 Then
      _stats.o3nl = _cFitUpOnly.FullScaleErrorPercent
    End If

    '=====================================================================
    'Compute software load values relative to the first point
    '=====================================================================
    If nPoint >= 2 Then
      Dim zeroLoad As Double = 0

      ' The order of the fit used is set by the point count: cubic from four points, quadratic at
      ' three, linear at two.
      For j As Integer = 0 To nPoint - 1
        If nPoint >= 4 Then
          _wSoftware(j) = _cFitAll.Coeff(0) + _cFitAll.Coeff(1) * _cc(j) + _cFitAll.Coeff(2) * Math.Pow(_cc(j), 2) + _cFitAll.Coeff(3) * Math.Pow(_cc(j), 3)
        ElseIf nPoint >= 3 Then
          _wSoftware(j) = _qFitAll.Coeff(0) + _qFitAll.Coeff(1) * _cc(j) + _qFitAll.Coeff(2) * Math.Pow(_cc(j), 2)
        ElseIf nPoint >= 2 Then
          _wSoftware(j) = _lFitAll.Coeff(0) + _lFitAll.Coeff(1) * _cc(j)
        End If

        If j = 0 Then

          ' The fitted value of the first point becomes the zero offset, so fitted values 3, 53
          ' and 103 are stored as 0, 50 and 100.
          zeroLoad = Me.wSoftware(j)
          _wSoftware(j) = 0

        Else

          _wSoftware(j) -= zeroLoad

        End If
      Next j

    End If

    '<<<<< Compute other statistics if 2-way calibration loading
    If Not _isOneWayLoading Then

      ' Error and zero-return figures come from the all-data fits, and each higher order is used
      ' only when it has more points than its order.
      _stats.o1nlhsError = _lFitAll.FullScaleErrorPercent

      _stats.o1zrc = _lFitAll.ZeroReturnErrorPercent

      If nPoint > 2 Then
        _stats.o2nlhsError = _qFitAll.FullScaleErrorPercent
        _stats.o2zrc = _qFitAll.ZeroReturnErrorPercent
      End If

      If nPoint > 3 Then
        _stats.o3nlhsError = _cFitAll.FullScaleErrorPercent
        _stats.o3zrc = _cFitAll.ZeroReturnErrorPercent
      End If

      '==== Max Hyst Error ====================================

      _stats.o1maxHyst = 0
      _stats.o2maxHyst = 0
      _stats.o3maxHyst = 0

      ' Evaluates the up-only and down-only fits of each order at every CC reading and keeps the
      ' largest half-difference as a percent of capacity: up 502 and down 498 with capacity 1000
      ' give 100*4/1000/2 = 0.2.
      For i As UInt16 = 0 To nPoint - 1
        ' An exception on any line ends that point's updates, while values already set on earlier
        ' lines of the same pass are kept.
        Try
          _stats.o1maxHyst = Math.Max(_stats.o1maxHyst, 100 * Math.Abs(_lFitUpOnly.y(lstC(i)) - _lFitDownOnly.y(lstC(i))) / sensorCapacity / 2)
          _stats.o2maxHyst = Math.Max(_stats.o2maxHyst, 100 * Math.Abs(_qFitUpOnly.y(lstC(i)) - _qFitDownOnly.y(lstC(i))) / sensorCapacity / 2)
          _stats.o3maxHyst = Math.Max(_stats.o3maxHyst, 100 * Math.Abs(_cFitUpOnly.y(lstC(i)) - _cFitDownOnly.y(lstC(i))) / sensorCapacity / 2)
        Catch ex As Exception
        End Try
      Next i
    Else
      '<<<<<  One-way Loading.  Do not calculate
    End If


    Me._isStatComputed = True
    Return True
  End Function

  ''' <summary>
  ''' Copies element by element; for Double lists the copy shares no state with the source.
  ''' </summary>
  Private Function CloneList(Of T)(ByVal source As List(Of T)) As List(Of T)
    Dim dest As New List(Of T)
    For Each item As T In source
      dest.Add(item)
    Next
    Return dest
  End Function

  Public Function WriteCalDataSetToIniFile() As Boolean

    Dim initFile As New LvIniFile

    ' The section name must match the one built in ReadCalDataSetFromIniFile; sensor "S1" with
    ' Digital output gives "S1__Digital__Calibration".
    Dim section As String = String.Format("{0}__{1}__Calibration", _sensorName, _outputType.ToString)
    initFile.Section = section

    Dim pointCount As UInt16 = Me.PointCount

    ' Stores the current time, not CalDate; the reader parses this value back with IsDate.
    initFile.WriteString("DateTime", Now.ToString)
    initFile.WriteInteger("nPoint", Me.PointCount)

    ' Keys carry the point index, such as C0 and L0. The CX, CR, TC, Zone4 and CREF keys are
    ' written only for Digital output and are read back as 0.0 for other output types.
    For i As UInt16 = 0 To pointCount - 1
      initFile.WriteString("C" & i, _cc(i).ToString)
      If _outputType = clsGlobals.Enum_SENSOR_OUTPUT.Digital Then
        initFile.WriteString("CX" & i, _cx(i).ToString)
        initFile.WriteString("CR" & i, _cr(i).ToString)
        initFile.WriteString("TC" & i, _tc(i).ToString)
        initFile.WriteString("Zone4" & i, _zone4(i).ToString)
        initFile.WriteString("CREF" & i, _cref(i).ToString)
      End If
      initFile.WriteString("L" & i, _appliedLoad(i).ToString)
    Next

    'New universal load direction prop may be "Tension" or "Compression"
    initFile.WriteString("LoadDirection", LoadDirection)

    ' Returns True in every case.
    Return True
  End Function

  Public Shared Function ReadCalDataSetFromIniFile(ByVal sensorName As String, ByVal outputType As clsGlobals.Enum_SENSOR_OUTPUT) As clsCalDataSet
    Dim iniFile As New LvIniFile

    Dim sectionNames() As String = iniFile.GetAllSectionNames

    For Each section As String In sectionNames
      ' Option Compare Text makes this comparison ignore case, so the section name matches
      ' whatever its capitalisation.
      If section = String.Format("{0}__{1}__Calibration", sensorName, outputType.ToString) Then
        Dim cd As New clsCalDataSet(sensorName, outputType)
        cd.RunNo = 1

        iniFile.Section = section
        Dim dateTimeString As String = iniFile.GetString("DateTime", "")
        If IsDate(dateTimeString) Then
          cd.CalDate = CDate(dateTimeString)
        Else
          cd.CalDate = Now
        End If

        'Read load direction
        '------------------------------------
        cd.LoadDirection = iniFile.GetString("LoadDirection", "Compression")

        ' A section found with no points returns Nothing at once, and the search of later sections
        ' stops.
        Dim pointCount As UInt16 = iniFile.GetInteger("nPoint", 0)

        If pointCount > 0 Then

          With iniFile

            For i As Int16 = 0 To pointCount - 1

              ' Arguments follow the AddPoint order of load first and counts second, so the
              ' maximum-load index is rebuilt while reading.
              cd.AddPoint(.GetDouble("L" & i, 0.0), .GetDouble("C" & i, 0.0), .GetDouble("CX" & i, 0.0),
                .GetDouble("CR" & i, 0.0), .GetDouble("TC" & i, 0.0), .GetDouble("Zone4" & i, 0.0), .GetDouble("CREF" & i, 0.0))
            Next

          End With

          Return cd

        Else

          Return Nothing

        End If

      End If
    Next

    Return Nothing  'Cal set with specified name and type does not exists in ini file
  End Function

  ''' <summary>
  ''' Uses only the all-data fits, or the up-only piecewise-linear fit, and throws for any other fit
  ''' type.
  ''' </summary>
  Public Function ComputeLoadFromCounts(ByVal cc As Double, ByVal curveFitType As LvCurveFit.Enum_FIT_TYPE, Optional ByVal loadDir As String = "Up") As Double

    Select Case curveFitType

      Case LvCurveFit.Enum_FIT_TYPE.Linear
        Return _lFitAll.y(cc)

      Case LvCurveFit.Enum_FIT_TYPE.Quadratic
        Return _qFitAll.y(cc)

      Case LvCurveFit.Enum_FIT_TYPE.Cubic
        Return _cFitAll.y(cc)

      Case LvCurveFit.Enum_FIT_TYPE.Pwl
        Return _pwlFit.y(cc)

      Case Else
        Throw New ArgumentException("Invalid curve fit type")

    End Select

  End Function

  Public Function ComputeK0FromCalSet() As Double
    Dim k0 As Double = 0
    For i As UInt16 = 0 To _cc.Count - 1
      ' Averages (CX + CC - 5000000) / CR over every point, so each point needs its CX and CR
      ' values.
      k0 += (_cx(i) + _cc(i) - 5000000) / _cr(i)
    Next
    Return k0 / _cc.Count
  End Function

  ''' <summary>
  ''' Returns the CC reading of the first point, or 0 when the set has no points.
  ''' </summary>
  Public Function ComputeFAZ() As Double
    If _cc.Count = 0 Then
      Return 0
    Else
      Return _cc(0)
    End If
  End Function

  Private Function ComputeOneFit(ByVal order As Integer, ByVal x As List(Of Double), ByVal y As List(Of Double), _
    ByVal sensorCapacity As Double) As LvCurveFit

    ' An order-n fit needs at least n+1 points, so three points return Nothing for a cubic; a
    ' single point never fits.
    If y.Count < (order + 1) OrElse y.Count = 1 Then Return Nothing

    Dim poly As LvCurveFit

    If order = 3 Then

      poly = New LvCubicFitMathNet(x, y, sensorCapacity)
      poly.Fit()

      ' Returns the fit only when its own fitting succeeded; otherwise control falls through to
      ' return Nothing.
      If poly.IsFitted Then

        Return poly

      End If

    ElseIf order = 2 Then

      poly = New LvQuadraticFit(x, y, sensorCapacity)
      poly.Fit()

      If poly.IsFitted Then Return poly

    Else

      poly = New LvLinearFit(x, y, sensorCapacity)
      poly.Fit()
      If poly.IsFitted Then Return poly

    End If

    Return Nothing

  End Function

  Private Function ComputePwlFit(ByVal x As List(Of Double), ByVal y As List(Of Double), _
    ByVal sensorCapacity As Double) As LvCurveFit

    ' A piecewise-linear fit needs at least three points; fewer return Nothing.
    If y.Count >= 3 Then

      Dim c0 As New LvPwl1Way(x, y, sensorCapacity)
      c0.Fit()

      If c0.IsFitted Then

        Return c0

      End If

    End If

    Return Nothing

  End Function

End Class
