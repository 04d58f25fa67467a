''' <summary>
''' Rates a CRC coil (2 rows, 8 tubes, fin length 600 mm, fin pitch 2.1 mm, geometry code 5) at 400
''' m3/h through COIL_CALC, with the globals set as CALC_0.COIL_PERFORMANCE_CALC sets them.
''' </summary>
Public Class CoilEngineTests

    ''' <summary>
    ''' Every global the engine reads is set on each call. QW is reset to 0 because it is also an
    ''' output, so one rating's water flow cannot leak into the next rating.
    ''' </summary>
    Private Shared Sub Rate(ByVal FunCode As Short, ByVal AirIn As Single, ByVal WetBulb As Single, ByVal WaterIn As Single, ByVal WaterOut As Single,
                            Optional ByVal FinPitch As Single = 2.1, Optional ByVal GlycolIdx As Short = 0)
        PUBLIC_DEFS.ActualPos = 1
        inp(1).FanType = srs.CRC
        inp(1).NumOfCoils = 1
        ' A wet bulb of 0 (heating) leaves relative humidity at 0. Otherwise the humidity is
        ' derived from the dry and wet bulb temperatures.
        inp(1).UR1 = If(WetBulb > 0, RelUmFromWB(AirIn, WetBulb), 0)
        PUBLIC_DEFS.Fun = FunCode
        PUBLIC_DEFS.TS = AirIn
        PUBLIC_DEFS.TE = WaterIn
        PUBLIC_DEFS.TU = WaterOut
        PUBLIC_DEFS.QW = 0
        ' The water temperatures are given and the drop is not. With QW at 0, the flow comes out
        ' of the rating.
        PUBLIC_DEFS.IsWaterTemp = -1
        PUBLIC_DEFS.IsWaterDrop = 0
        PUBLIC_DEFS.AutoWaterFlow = 0
        PUBLIC_DEFS.CalcH2OApplicazione = 1
        PUBLIC_DEFS.CalcH2O_Batt_ec = 2
        PUBLIC_DEFS.NR = 2
        PUBLIC_DEFS.CalcH2OOttim = 5
        PUBLIC_DEFS.AirFlow = 400
        PUBLIC_DEFS.NC = 2
        PUBLIC_DEFS.NT = 8
        PUBLIC_DEFS.Lpacco = 600
        PUBLIC_DEFS.TubiSaltati = 0
        PUBLIC_DEFS.FattSicu = 1
        PUBLIC_DEFS.LungEquiv = 1
        PUBLIC_DEFS.PassoAlette = FinPitch
        COIL_CALC(GlycolIdx)
    End Sub

    <Fact>
    Public Sub CoolingRatingHasFanCoilSize()
        Rate(2, 27, 19, 7, 12)
        Assert.Equal("", COILS_Module1_2012.OutData.er)
        Assert.InRange(PUBLIC_DEFS.P / 860, 1.0, 4.0)
        Assert.InRange(PUBLIC_DEFS.PSE / PUBLIC_DEFS.P, 0.6, 0.9)
        ' The water flow tracks the capacity divided by the 5-degree water rise (12 - 7), within 2
        ' %: a P of 2150 expects a QW of about 430.
        Assert.InRange(PUBLIC_DEFS.QW / (PUBLIC_DEFS.P / 5), 0.98, 1.02)
        Assert.InRange(PUBLIC_DEFS.dpw * 9.81, 1.0, 30.0)
        Assert.InRange(PUBLIC_DEFS.LeavingAirTemp, 12.0, 20.0)
    End Sub

    <Fact>
    Public Sub HeatingRatingHasFanCoilSize()
        Rate(1, 20, 0, 70, 60)
        Assert.Equal("", COILS_Module1_2012.OutData.er)
        Assert.InRange(PUBLIC_DEFS.P / 860, 2.0, 8.0)
        ' The same check for heating uses the 10-degree drop from 70 to 60.
        Assert.InRange(PUBLIC_DEFS.QW / (PUBLIC_DEFS.P / 10), 0.98, 1.02)
        Assert.InRange(PUBLIC_DEFS.dpw * 9.81, 1.0, 30.0)
        Assert.InRange(PUBLIC_DEFS.LeavingAirTemp, 40.0, 60.0)
    End Sub

    <Fact>
    Public Sub GlycolGivesLessCapacityAndMoreWaterDrop()
        Rate(2, 27, 19, 7, 12)
        ' These values are kept before the second rating, which overwrites the same globals.
        Dim WaterP As Single = PUBLIC_DEFS.P, WaterDp As Single = PUBLIC_DEFS.dpw
        Rate(2, 27, 19, 7, 12, GlycolIdx:=5)
        Assert.Equal("", COILS_Module1_2012.OutData.er)
        ' Glycol index 5 must keep between 70 % and 97 % of the plain-water capacity.
        Assert.InRange(PUBLIC_DEFS.P, WaterP * 0.7, WaterP * 0.97)
        Assert.True(PUBLIC_DEFS.dpw > WaterDp)
    End Sub

    <Fact>
    Public Sub FinPitchOutOfRangeIsRejected()
        ' A fin pitch of 4 makes the engine reject the coil with "*coil type" and leave both
        ' capacities at zero.
        Rate(2, 27, 19, 7, 12, FinPitch:=4)
        Assert.Equal("*coil type", COILS_Module1_2012.OutData.er)
        Assert.Equal(0.0F, PUBLIC_DEFS.P)
        Assert.Equal(0.0F, PUBLIC_DEFS.PSE)
    End Sub
End Class
