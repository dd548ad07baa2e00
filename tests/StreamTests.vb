Partial Public Class CameraTests
    ''' <summary>
    ''' Width and height come back as an array so that one Assert.Equal compares both.
    ''' </summary>
    Private Function Size() As Integer()
        Dim w, h As Integer
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetSize(0, w, h))
        Return {w, h}
    End Function

    Private Function GoodFrames() As Integer
        Dim frames As Integer
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetGoodFrames(0, frames))
        Return frames
    End Function

    <Fact>
    Public Sub StreamingDeliversFramesToBothCallbacks()
        ' The callbacks run on another thread and write these counters, so the counters are read
        ' only after Stop.
        Dim context, frames, events, rgbSize, rawSize, broken As Integer
        Dim onFrame As MyCallback = Function(buf As IntPtr, bytes As Integer, ctx As Integer)
                                        frames += 1
                                        rgbSize = bytes
                                        Return 0
                                    End Function
        Dim onEvent As MyCallbackEx = Function(kind As Integer, buf As IntPtr, bytes As Integer, ctx As Integer)
                                          If kind = EVENT_NEW_FRAME Then events += 1
                                          rawSize = bytes
                                          Return 0
                                      End Function
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetCallback(0, CALLBACK_RGB, onFrame, context))
        ' An RGB callback and a raw event callback are registered together, and each one sees
        ' every frame.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetCallbackEx(0, CALLBACK_RAW, onEvent, context))
        Assert.Equal(IC_SUCCESS, ICubeSDK_Start(0, 0, 0, 1))
        Assert.Equal(IS_STARTED, ICubeSDK_IsStarted(0))
        Thread.Sleep(400)
        Assert.Equal(IC_SUCCESS, ICubeSDK_Stop(0))
        Assert.Equal(IS_STOPPED, ICubeSDK_IsStarted(0))
        Dim counted As Integer = frames
        ' Counting again 100 ms after Stop shows that no frame arrives once Stop has returned.
        Thread.Sleep(100)
        Assert.True(counted > 0)
        Assert.Equal(counted, frames)
        Assert.Equal(counted, events)
        Assert.Equal(counted, GoodFrames())
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetBrokenFrames(0, broken))
        Assert.Equal(0, broken)
        ' At the default 1280 x 1024, RGB delivers three bytes per pixel and raw delivers one.
        Assert.Equal(1280 * 1024 * 3, rgbSize)
        Assert.Equal(1280 * 1024, rawSize)
        GC.KeepAlive(onFrame)
        GC.KeepAlive(onEvent)
    End Sub

    <Fact>
    Public Sub DisplayModeNeedsAProperRectangle()
        Dim rect As New DISP_PROPERTY With {.left = 10, .top = 20, .right = 330, .bottom = 260}
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetDisplayMode(0, DISPLAY_RECT, rect))
        ' Swapping left and right is refused. Mode 3 is refused for any rectangle.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetDisplayMode(0, DISPLAY_RECT, New DISP_PROPERTY With {.left = 330, .top = 20, .right = 10, .bottom = 260}))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetDisplayMode(0, 3, rect))
    End Sub

    <Fact>
    Public Sub RoiTakesEffectAtStartAndThroughSetResolutionParam()
        Dim range As ROI_RANGE_PROPERTY, back As ROI_PROPERTY
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetResolutionRange(0, range))
        Assert.Equal({64, 1280, 64, 1024}, {range.nXMin, range.nXMax, range.nYMin, range.nYMax})
        Dim roi As New ROI_PROPERTY With {.bEnabled = 1, .nXRes = 640, .nYRes = 480, .nXPos = 8, .nYPos = 2}
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetResolution(0, roi))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetResolution(0, back))
        ' The ROI reads back unchanged, but the frame size stays at the full sensor until Start
        ' applies it.
        Assert.Equal(roi, back)
        Assert.Equal({1280, 1024}, Size())
        Assert.Equal(IC_SUCCESS, ICubeSDK_Start(0, 0, 0, 0))
        Assert.Equal({640, 480}, Size())
        roi.nXRes = 320
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetResolution(0, roi))
        ' While streaming, a new ROI takes effect only through SetResolutionParam.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetResolutionParam(0, 0, 0, 0))
        Assert.Equal({320, 480}, Size())
    End Sub

    <Fact>
    Public Sub RoiMustBeAlignedAndInsideTheSensor()
        Dim roi As New ROI_PROPERTY With {.bEnabled = 1, .nXRes = 642, .nYRes = 480}
        ' A width of 642 is refused even though it is even. A width of 640 at x 644 ends at 1284,
        ' beyond the 1280 maximum.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetResolution(0, roi))
        roi.nXRes = 640 : roi.nXPos = 644
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetResolution(0, roi))
    End Sub

    <Fact>
    Public Sub ModeSetsTheFrameSize()
        Dim count As Integer, mode As Integer
        ' The first call with Nothing only reports the count. The second call fills an array of
        ' that size.
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetModeList(0, count, Nothing))
        Dim modes(count - 1) As Integer
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetModeList(0, count, modes))
        Assert.Equal({MODE_320x240, MODE_640x480, MODE_752x480, MODE_800x600, MODE_1024x768, MODE_1280x1024}, modes)
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetMode(0, MODE_800x600))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetMode(0, mode))
        Assert.Equal(MODE_800x600, mode)
        Assert.Equal({800, 600}, Size())
        ' A mode missing from the list is refused.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetMode(0, MODE_1600x1200))
    End Sub

    <Fact>
    Public Sub BinningAndSkippingDivideTheSizeAndExcludeEachOther()
        ' count passes the capacity of params to the call.
        Dim count As Integer = 3, param As Integer
        Dim params(count - 1) As Integer
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetBinSkipList(0, MODE_BIN, count, params))
        Assert.Equal({BIN_SKIP_OFF, BIN_SKIP_2ND_PIXEL, BIN_SKIP_4TH_PIXEL}, params)
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetBinSkip(0, BIN_SKIP_2ND_PIXEL, MODE_BIN))
        Assert.Equal({640, 512}, Size())
        ' Bin 2 halves 1280 x 1024 to 640 x 512. Setting skip 4 then gives 320 x 256 and clears
        ' binning, as the read-back of OFF shows.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetBinSkip(0, BIN_SKIP_4TH_PIXEL, MODE_SKIP))
        Assert.Equal({320, 256}, Size())
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetBinSkip(0, param, MODE_BIN))
        Assert.Equal(BIN_SKIP_OFF, param)
        ' Value 3 is not in the list and is refused.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SetBinSkip(0, 3, MODE_SKIP))
    End Sub

    <Fact>
    Public Sub SnapshotIsA24BitBmp()
        ' GetTempFileName creates an empty file, which SaveToFile overwrites.
        Dim path As String = IO.Path.GetTempFileName()
        ICubeSDK_SetMode(0, MODE_320x240)
        ICubeSDK_Start(0, 0, 0, 0)
        Thread.Sleep(200)
        Assert.Equal(IC_SUCCESS, ICubeSDK_SaveToFile(0, path))
        Dim bmp As Byte() = File.ReadAllBytes(path)
        File.Delete(path)
        Assert.Equal("BM", Text.Encoding.ASCII.GetString(bmp, 0, 2))
        ' The file is a 54-byte header plus 320*3*240 = 230400 pixel bytes, 230454 in all. There
        ' is no row padding, since 960 is a multiple of 4. File size sits at offset 2, width at
        ' 18, height at 22 and bit count at 28.
        Assert.Equal(54 + 320 * 3 * 240, bmp.Length)
        Assert.Equal(bmp.Length, BitConverter.ToInt32(bmp, 2))
        Assert.Equal({320, 240}, {BitConverter.ToInt32(bmp, 18), BitConverter.ToInt32(bmp, 22)})
        Assert.Equal(24, BitConverter.ToInt16(bmp, 28))
    End Sub

    <Fact>
    Public Sub AviHoldsTheFramesOfTheSecondsAsked()
        Dim path As String = IO.Path.GetTempFileName()
        ICubeSDK_SetMode(0, MODE_320x240)
        ICubeSDK_Start(0, 0, 0, 0)
        ' SaveAvi records for the one second asked and has written the file by the time it
        ' returns.
        Assert.Equal(IC_SUCCESS, ICubeSDK_SaveAvi(0, path, AVI_DIB, 1))
        Dim avi As Byte() = File.ReadAllBytes(path)
        File.Delete(path)
        ' Offset 48 is the total frame count in the main AVI header, and width and height follow
        ' at 64 and 68.
        Dim frames As Integer = BitConverter.ToInt32(avi, 48)
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(avi, 0, 4))
        Assert.Equal("AVI LIST", Text.Encoding.ASCII.GetString(avi, 8, 8))
        Assert.Equal(avi.Length - 8, BitConverter.ToInt32(avi, 4))
        Assert.InRange(frames, 10, 30)
        Assert.Equal({320, 240}, {BitConverter.ToInt32(avi, 64), BitConverter.ToInt32(avi, 68)})
        ' There are 224 bytes up to the first frame chunk. Each frame adds an 8-byte chunk header
        ' plus 230400 bytes, and the index adds 8 bytes plus 16 per frame. For 20 frames that is
        ' 224 + 4608160 + 8 + 320 = 4608712.
        Assert.Equal(224 + frames * (8 + 320 * 3 * 240) + 8 + 16 * frames, avi.Length)
        Assert.Equal("movi00db", Text.Encoding.ASCII.GetString(avi, 220, 8))
        Assert.Equal("idx1", Text.Encoding.ASCII.GetString(avi, avi.Length - 8 - 16 * frames, 4))
    End Sub

    <Fact>
    Public Sub EachSoftwareTriggerMakesOneFrame()
        Dim mode As Integer
        Assert.Equal(IC_SUCCESS, ICubeSDK_SetTrigger(0, TRIG_SW_START))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetTrigger(0, mode))
        Assert.Equal(TRIG_SW_START, mode)
        ' With TRIG_SW_START the stream waits, so no frame arrives in 200 ms. Each TRIG_SW_DO then
        ' yields exactly one frame.
        Assert.Equal(IC_SUCCESS, ICubeSDK_Start(0, 0, 0, 0))
        Thread.Sleep(200)
        Assert.Equal(0, GoodFrames())
        For i As Integer = 1 To 3
            Assert.Equal(IC_SUCCESS, ICubeSDK_SetTrigger(0, TRIG_SW_DO))
        Next
        Thread.Sleep(400)
        Assert.Equal(3, GoodFrames())
    End Sub

    <Fact>
    Public Sub CallsThatNeedAStreamAreRefusedWhenStopped()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "stopped.bmp")
        ' Every call here needs a running stream. The last check shows that a refused save creates
        ' no file.
        Assert.Equal(IC_NOT_IF_STARTED, ICubeSDK_Stop(0))
        Assert.Equal(IC_NOT_IF_STARTED, ICubeSDK_SetResolutionParam(0, 0, 0, 0))
        Assert.Equal(IC_NOT_IF_STARTED, ICubeSDK_SaveToFile(0, path))
        Assert.Equal(IC_NOT_IF_STARTED, ICubeSDK_SaveAvi(0, path, AVI_DIB, 1))
        Assert.Equal(IC_NOT_IF_STARTED, ICubeSDK_SetTrigger(0, TRIG_SW_DO))
        Assert.False(File.Exists(path))
    End Sub

    <Fact>
    Public Sub EmptyFileNameIsRefused()
        ' The stream is started, so the refusal comes from the empty name and not from the stream
        ' state.
        ICubeSDK_Start(0, 0, 0, 0)
        Thread.Sleep(100)
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SaveToFile(0, ""))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_SaveAvi(0, "", AVI_DIB, 1))
    End Sub
End Class
