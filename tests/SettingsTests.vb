Partial Public Class CameraTests
    ''' <summary>
    ''' Streams briefly and gives the first row of the newest 1280-pixel grey frame.
    ''' </summary>
    Private Function FirstRow() As Byte()
        ' Each frame overwrites row with its first 1280 bytes, so row holds the last frame
        ' delivered before Stop. In raw mode that is one byte per pixel, and every buffer must
        ' have at least 1280 bytes.
        Dim row(1279) As Byte, context As Integer
        Dim onFrame As MyCallback = Function(buf As IntPtr, bytes As Integer, ctx As Integer)
                                        Marshal.Copy(buf, row, 0, row.Length)
                                        Return 0
                                    End Function
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetCallback(0, CALLBACK_RAW, onFrame, context))
        Assert.Equal(IC_SUCCESS, ICubeSDK_Start(0, 0, 0, 1))
        Thread.Sleep(200)
        Assert.Equal(IC_SUCCESS, ICubeSDK_Stop(0))
        ' The delegate stays reachable until Stop has returned, so the native side never calls a
        ' collected delegate.
        GC.KeepAlive(onFrame)
        Return row
    End Function

    Private Function Exposure() As Single
        Dim ms As Single
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetExposure(0, ms))
        Return ms
    End Function

    <Fact>
    Public Sub RegisterReadsBackWithinItsRange()
        Dim range As PARAM_PROPERTY, value As Int64
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetCamParameterRange(0, REG_GAMMA, range))
        ' Gamma offers neither auto nor one-push, which is why the calls in the last test refuse
        ' it.
        Assert.Equal({1, 0, 0, DEFAULT_GAMMA}, {range.bEnabled, range.bAuto, range.bOnePush, range.nDef})
        Assert.True(range.nMin < range.nDef AndAlso range.nDef < range.nMax)
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetCamParameter(0, REG_GAMMA, range.nMax))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetCamParameter(0, REG_GAMMA, value))
        Assert.Equal(range.nMax, value)
        ' One step above nMax is refused. Focus is not offered at all, so every call on it is
        ' refused.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetCamParameter(0, REG_GAMMA, range.nMax + 1))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetCamParameter(0, REG_FOCUS, 1))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_GetCamParameter(0, REG_FOCUS, value))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_GetCamParameterRange(0, REG_FOCUS, range))
    End Sub

    <Fact>
    Public Sub FramesFollowGainBrightnessAndMirroring()
        Dim row As Byte() = FirstRow()
        Assert.Equal(CByte(0), row.Min())
        Assert.Equal(CByte(255), row.Max())
        ' The default row is a ramp rising by one per pixel. Masking with 255 covers the wrap:
        ' row(0)=255 and row(1)=0 give (0-255) And 255 = 1.
        Assert.Equal(1, (CInt(row(1)) - row(0)) And 255)
        ICubeSDK_SetCamParameter(0, REG_FLIPPED_H, 1)
        row = FirstRow()
        ' Once the row is mirrored, the ramp falls, so the difference is taken the other way.
        Assert.Equal(1, (CInt(row(0)) - row(1)) And 255)
        ICubeSDK_SetCamParameter(0, REG_GAIN, 50)
        ICubeSDK_SetCamParameter(0, REG_BRIGHTNESS, 40)
        row = FirstRow()
        ' Gain 50 shrinks the span from 255 to 127, and brightness 40 lifts the floor from 0 to
        ' 40.
        Assert.Equal(CByte(40), row.Min())
        Assert.Equal(CByte(40 + 127), row.Max())
    End Sub

    <Fact>
    Public Sub ExposureReadsBackWithinItsRange()
        Dim range As PARAM_PROPERTY_f
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetExposureRange(0, range))
        Assert.Equal({1, 1, 1}, {range.bEnabled, range.bAuto, range.bOnePush})
        ' Right after Open, exposure equals the default the range reports.
        Assert.Equal(range.nDef, Exposure())
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetExposure(0, 35.5F))
        Assert.Equal(35.5F, Exposure())
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetExposure(0, range.nMax + 1))
    End Sub

    <Fact>
    Public Sub OnePushAndAutoBringTheLevelToTheTarget()
        Dim isAuto As Integer
        ICubeSDK_SetCamParameter(0, REG_EXPOSURE_TARGET, 64)
        ' One-push finishes inside the call without streaming, since exposure is read back at
        ' once.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetParamOnePush(0, REG_EXPOSURE_TIME))
        Assert.InRange(Exposure(), 9.5F, 10.5F)
        Assert.InRange(FirstRow().Max(), CByte(125), CByte(129))
        ICubeSDK_SetCamParameter(0, REG_EXPOSURE_TARGET, 191)
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetParamAuto(0, REG_EXPOSURE_TIME, ON_))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetParamAuto(0, REG_EXPOSURE_TIME, isAuto))
        Assert.Equal(ON_, isAuto)
        ' Auto adjusts only while frames flow, hence Start and 600 ms of settling toward target
        ' 191 (about 40 ms).
        Assert.Equal(IC_SUCCESS, ICubeSDK_Start(0, 0, 0, 0))
        Thread.Sleep(600)
        Assert.InRange(Exposure(), 38, 42)
        ' The default restores 20 ms and also turns auto off.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetParamAutoDef(0, REG_EXPOSURE_TIME))
        Assert.Equal(20, Exposure())
        ICubeSDK_GetParamAuto(0, REG_EXPOSURE_TIME, isAuto)
        Assert.Equal(OFF, isAuto)
    End Sub

    <Fact>
    Public Sub AutoAndOnePushNeedARegisterThatOffersThem()
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetParamAuto(0, REG_GAMMA, ON_))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetParamOnePush(0, REG_GAMMA))
    End Sub
End Class
