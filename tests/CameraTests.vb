''' <summary>
''' Each test opens camera 0 of the stand-in and closes it again, so every test starts from the
''' defaults that Open restores.
''' </summary>
Partial Public Class CameraTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one. Asserting Init and
    ''' Open here makes a test fail at once when the camera cannot be opened.
    ''' </summary>
    Public Sub New()
        Assert.Equal(IC_SUCCESS, ICubeSDK_Init())
        Assert.Equal(IC_SUCCESS, ICubeSDK_Open(0))
    End Sub

    ''' <summary>
    ''' Closing here is what lets the next constructor's Open succeed, because a second Open on an
    ''' open camera gives IC_ALREADY_DONE.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ICubeSDK_Close(0)
        ICubeSDK_SetResolution(0, New ROI_PROPERTY())
    End Sub

    <Fact>
    Public Sub InitGivesBothVersions()
        Dim dll As String = Space(NETCAM_VERSION_LENGTH)
        Dim api As String = Space(NETCAM_VERSION_LENGTH)
        ' Each string is sized with Space to the buffer length and gets null-terminated text.
        ' Checking the prefix together with vbNullChar pins the exact value: "1.0" followed by a
        ' null cannot match "1.0.1".
        ICubeSDK_GetVersion(DLL_VERSION, dll)
        ICubeSDK_GetVersion(API_VERSION, api)
        Assert.StartsWith("1.0.0.0" & vbNullChar, dll)
        Assert.StartsWith("1.0" & vbNullChar, api)
    End Sub

    <Fact>
    Public Sub OpenAndClose()
        Assert.Equal(IS_OPEN, ICubeSDK_IsOpen(0))
        Assert.Equal(IS_OPEN, ICubeSDK_IsOpenEx(0))
        Assert.Equal(IC_SUCCESS, ICubeSDK_Close(0))
        Assert.Equal(IS_CLOSED, ICubeSDK_IsOpen(0))
        Assert.Equal(IS_CLOSED, ICubeSDK_IsOpenEx(0))
        ' Reopening leaves the camera as the constructor left it.
        Assert.Equal(IC_SUCCESS, ICubeSDK_Open(0))
    End Sub

    <Fact>
    Public Sub CameraIdentity()
        Dim name As String = Space(NETCAM_NAME_LENGTH)
        Dim firmware As String = Space(NETCAM_VERSION_LENGTH)
        Dim serial As String = Space(NETCAM_SERIAL_LENGTH)
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetName(0, name))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetFWVersion(0, firmware))
        Assert.Equal(IC_SUCCESS, ICubeSDK_GetSerialNum(0, serial))
        Assert.StartsWith("SIM-1280" & vbNullChar, name)
        Assert.StartsWith("2.1" & vbNullChar, firmware)
        Assert.StartsWith("SC000417" & vbNullChar, serial)
    End Sub

    <Fact>
    Public Sub OtherIndexSecondOpenAndClosedCameraAreRefused()
        ' Index 1 is refused as a wrong parameter, not as a closed camera. After Close, index 0
        ' gives IC_IF_NOT_OPEN instead.
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_Open(1))
        Assert.Equal(IS_CLOSED, ICubeSDK_IsOpen(1))
        Assert.Equal(IC_WRONG_PARAM, ICubeSDK_GetName(1, Space(NETCAM_NAME_LENGTH)))
        Assert.Equal(IC_ALREADY_DONE, ICubeSDK_Open(0))
        Assert.Equal(IC_SUCCESS, ICubeSDK_Close(0))
        Assert.Equal(IC_IF_NOT_OPEN, ICubeSDK_GetSerialNum(0, Space(NETCAM_SERIAL_LENGTH)))
        ' A second Close is refused too. Dispose ignores the result of its Close, so a test that
        ' ends closed still tears down.
        Assert.Equal(IC_IF_NOT_OPEN, ICubeSDK_Close(0))
    End Sub
End Class
