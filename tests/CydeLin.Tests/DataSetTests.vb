Imports LvCurveFitLib

''' <summary>The calibration and verification data sets and the averagers, on known points.</summary>
Public Class DataSetTests
    Implements IDisposable

    ' Counts of a linear cell: 1,000,000 at no load and 10,000 per unit.
    Private Shared Function C(load As Double) As Double
        ' These counts follow the same line as the device simulator's LoadCell.Counts, for example
        ' C(60) = 1,000,000 + 600,000 = 1,600,000, so one worked number serves both the data sets
        ' and the simulated devices.
        Return 1000000 + 10000 * load
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so each test writes
    ''' its ini data to its own empty temporary file.
    ''' </summary>
    Public Sub New()
        LvIniFile.FileName = Path.GetTempFileName()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(LvIniFile.FileName)
    End Sub

    ''' <summary>
    ''' Each point gets counts from C and the fixed excitation 4,000,000, reference 1,000,000 and
    ''' temperature 23.5 that the simulator also replies with; the round-trip test reads CC and CX
    ''' back in this argument order.
    ''' </summary>
    Private Shared Function CalSet(ParamArray loads As Double()) As clsCalDataSet
        Dim cal As New clsCalDataSet("S1", clsGlobals.Enum_SENSOR_OUTPUT.Digital)
        For Each load In loads
            cal.AddPoint(load, C(load), 4000000, 1000000, 23.5)
        Next
        Return cal
    End Function

    <Fact>
    Public Sub OneWayCalibrationFitsTheLoadFromTheCounts()
        Dim cal = CalSet(0, 25, 50, 75, 100)
        Assert.True(cal.ComputeStatistics(100))
        Assert.True(cal.IsOneWayLoading)
        ' Index 4 is the 100 point, the largest load of the five.
        Assert.Equal(4, cal.MaxAppliedLoadPointIndex)
        ' The points lie exactly on a line, so the software loads equal the applied loads to six
        ' places.
        Assert.Equal({0.0, 25, 50, 75, 100}, Enumerable.Range(0, 5).Select(Function(i) Math.Round(cal.wSoftware(CUShort(i)), 6)))
        Assert.Equal(0, cal.Stats.o1nl, 6)
        ' With no falling points there is nothing to compare, so hysteresis is exactly zero.
        Assert.Equal(0, cal.Stats.o1maxHyst)
        ' Every fit gives 60 from 1,600,000: the linear fit is exact, the higher orders reduce to
        ' it, and the piecewise fit interpolates between the 50 and 75 points.
        For Each fit In {LvCurveFit.Enum_FIT_TYPE.Linear, LvCurveFit.Enum_FIT_TYPE.Quadratic, LvCurveFit.Enum_FIT_TYPE.Cubic, LvCurveFit.Enum_FIT_TYPE.Pwl}
            Assert.Equal(60, cal.ComputeLoadFromCounts(C(60), fit), 6)
        Next
        ' FAZ is expected to be the counts at the zero load point, 1,000,000.
        Assert.Equal(C(0), cal.ComputeFAZ())
        ' (CX + C - 5,000,000) / CR averaged: the mean load of 50 gives 0.5.
        Assert.Equal(0.5, cal.ComputeK0FromCalSet(), 9)
    End Sub

    <Fact>
    Public Sub TwoWayCalibrationSplitsRisingAndFallingPoints()
        Dim cal = CalSet(0, 25, 50, 75, 100)
        ' Each falling point reads 100 counts, or 0.01 of a load unit, above the rising line.
        For Each load In {75.0, 50, 25, 0}
            cal.AddPoint(load, C(load) + 100, 4000000, 1000000, 23.5)
        Next
        Assert.True(cal.ComputeStatistics(100))
        Assert.False(cal.IsOneWayLoading)
        ' Up only: 0 to 100 exactly on the line; down only: 100 to 0, 100 counts higher.
        Assert.Equal(50, cal.LinearFitUpOnly.y(C(50)), 6)
        ' On the falling line, 1,500,100 counts means 50, so 1,500,000 counts gives 49.99, below
        ' 49.999.
        Assert.True(cal.LinearFitDownOnly.y(C(50)) < 49.999)
        Assert.True(cal.Stats.o1maxHyst > 0)
        Assert.True(cal.Stats.o1nlhsError > 0)
    End Sub

    <Fact>
    Public Sub CalibrationRulesAndErrors()
        ' A single point is too few to fit, so ComputeStatistics is expected to fail.
        Assert.False(CalSet(10).ComputeStatistics(100))
        ' A run that only falls keeps one up-only point, too few for any up-only fit.
        Assert.True(CalSet(100, 50, 0).ComputeStatistics(100))
        Dim cal = CalSet(0, 50, 100)
        cal.ComputeStatistics(100)
        ' CType does not check that 9 names a member of the enum; the test expects
        ' ComputeLoadFromCounts to reject that value with ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() cal.ComputeLoadFromCounts(C(10), CType(9, LvCurveFit.Enum_FIT_TYPE)))
        ' A set with no points is expected to give a FAZ of 0.
        Assert.Equal(0, New clsCalDataSet("S2", clsGlobals.Enum_SENSOR_OUTPUT.Digital).ComputeFAZ())
    End Sub

    <Fact>
    Public Sub CalibrationSetRoundTripsThroughTheIniFile()
        Dim cal = CalSet(0, 50, 100)
        cal.LoadDirection = "Tension"
        Assert.True(cal.WriteCalDataSetToIniFile())
        ' The set was written as "S1" and is read as "s1", so the test expects names to match
        ' regardless of case.
        Dim back = clsCalDataSet.ReadCalDataSetFromIniFile("s1", clsGlobals.Enum_SENSOR_OUTPUT.Digital)
        Assert.Equal(3, back.PointCount)
        Assert.Equal({0.0, 50, 100}, {back(0), back(1), back(2)})
        Assert.Equal(C(50), back.CC(1))
        Assert.Equal(4000000, back.CX(2))
        Assert.Equal("Tension", back.LoadDirection)
        ' The same name under the voltage output type gives Nothing, so the output type is part of
        ' the lookup.
        Assert.Null(clsCalDataSet.ReadCalDataSetFromIniFile("S1", clsGlobals.Enum_SENSOR_OUTPUT.Voltage))
    End Sub

    <Fact>
    Public Sub VerificationErrorsArePercentOfCapacity()
        Dim ver As New clsVerifyDataSet("V1", clsGlobals.Enum_SENSOR_OUTPUT.Digital)
        ver.SensorCapacity = 0
        ' The loads-only AddPoint is expected to refuse any point while the capacity is 0.
        Assert.Throws(Of Data.ConstraintException)(Sub() ver.AddPoint(500, 502))
        ver.SensorCapacity = 1000
        ver.AddPoint(500, C(500), 4000000, 1000000, 23.5, 502, 0)
        ' The errors are 2, 3 and 1. The largest, 3, divided by the capacity of 1000 gives 0.3
        ' percent.
        ver.AddPoint(-1000, C(-1000), 4000000, 1000000, 23.5, -997, 0)
        ver.AddPoint(1000, C(1000), 4000000, 1000000, 23.5, 1001, 0)
        Assert.True(ver.ComputeStatistics())
        Assert.Equal(0.3, ver.MaxErrPercent, 9)
        Assert.Equal(1, ver.MaxAppliedLoadPointIndex)

        ver.LoadDirection = "Tension"
        Assert.True(ver.WriteVerifyDataSetToIniFile())
        Dim back = clsVerifyDataSet.ReadVerifyDataSetFromIniFile("V1", clsGlobals.Enum_SENSOR_OUTPUT.Digital)
        Assert.Equal(3, back.PointCount)
        Assert.Equal({500.0, -1000, 1000}, {back(0), back(1), back(2)})
        Assert.Equal({502.0, -997, 1001}, {back.O0W1(0), back.O0W1(1), back.O0W1(2)})
        Assert.Equal(C(500), back.CC(0))
        Assert.Equal("Tension", back.LoadDirection)
        ' The errors read back are in percent of the capacity that was saved.
        Assert.True(back.ComputeStatistics())
        Assert.Equal(0.3, back.MaxErrPercent, 9)
        ' V2 was never written, so reading it gives Nothing.
        Assert.Null(clsVerifyDataSet.ReadVerifyDataSetFromIniFile("V2", clsGlobals.Enum_SENSOR_OUTPUT.Digital))
        ' A point of loads alone is saved too, with no counts.
        Dim loadsOnly As New clsVerifyDataSet("V3", clsGlobals.Enum_SENSOR_OUTPUT.Digital) With {.SensorCapacity = 100}
        loadsOnly.AddPoint(50, 50.2)
        Assert.True(loadsOnly.WriteVerifyDataSetToIniFile())
        ' The reported load of a point without counts still makes the round trip.
        Assert.Equal(50.2, clsVerifyDataSet.ReadVerifyDataSetFromIniFile("V3", clsGlobals.Enum_SENSOR_OUTPUT.Digital).O0W1(0))
    End Sub

    <Fact>
    Public Sub WeightedAverageHoldsThroughASpikeAndFollowsAStep()
        Dim avg As New clsWeightedMovingAverage(4, 5)
        For Each x In {10.0, 20, 10, 20}
            avg.NewValue(x)
        Next
        ' The four values 10, 20, 10 and 20 average to 15.
        Assert.Equal(15, avg.Average)
        ' Two jumps to 100 are taken as a spike, and the average holds at 15.
        avg.NewValue(100)
        avg.NewValue(100)
        Assert.Equal(15, avg.Average)
        avg.NewValue(16)
        ' The spike values stay out of the window, so it holds 20, 10, 20 and 16, and 66 / 4 =
        ' 16.5.
        Assert.Equal(16.5, avg.Average)
        ' A spike down right after a spike up is a spike too, and the average holds.
        avg.NewValue(100) : avg.NewValue(-100)
        Assert.Equal(16.5, avg.Average)
        ' A plain window of four would give (16 + 3 × 60) / 4 = 49. The expected 60 shows that a
        ' held level is followed as a step and the older values are dropped.
        For i = 1 To 3
            avg.NewValue(60)
        Next
        Assert.Equal(60, avg.Average)
        Dim passThrough As New clsWeightedMovingAverage(0, 1)
        passThrough.NewValue(7) : passThrough.NewValue(700)
        ' With these settings the newest value is taken whole, with no spike hold.
        Assert.Equal(700, passThrough.Average)
    End Sub

    <Fact>
    Public Sub MovingAverageNoiseAndMaxErrorRow()
        Dim avg As New clsMovingAverage(3)
        For Each x In {2.0, 4, 6}
            avg.NewValue(x)
        Next
        Assert.Equal(4, avg.Average)
        avg.NewValue(8)
        ' Adding 8 drops the 2 from the window of three: (4 + 6 + 8) / 3 = 6.
        Assert.Equal(6, avg.Average)
        avg.Reset()
        avg.NewValue(1)
        ' After Reset the window is empty, so a single 1 averages to 1.
        Assert.Equal(1, avg.Average)

        Dim noise As New clsNoiseLevel
        For Each x In {5, 12, 7}
            noise.NewValue(x)
        Next
        ' Noise is peak less low: 12 − 5 = 7.
        Assert.Equal({12, 5, 7}, {noise.Peak, noise.Low, noise.Noise})

        Dim maxErr As New clsMaxErrPointIndex
        For Each p In {(0US, 1.0), (1US, -3.0), (2US, 2.0), (3US, 3.0)}
            maxErr.AddPoint(p.Item1, p.Item2)
        Next
        ' The −3 at row 1 is kept over the 3 at row 3, which is the same size, so the size of the
        ' error decides and a later tie does not replace the earlier row.
        Assert.Equal(1, maxErr.MaxErrRowIndex)
    End Sub
End Class
