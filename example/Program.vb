''' <summary>
''' Opens camera 0 through ICubeApi, prints what the library and the camera say of themselves, streams
''' for about a second and saves a snapshot to the BMP file named on the command line.
''' </summary>
Module Program
    Private frames As Integer
    ' Held here for as long as the camera may call it.
    Private ReadOnly onFrame As MyCallback = Function(buf As IntPtr, size As Integer, context As Integer)
                                                 frames += 1
                                                 Return 0
                                             End Function

    Function Text(ByVal s As String) As String
        Return s.Split(Chr(0))(0)
    End Function

    Sub Main(ByVal args As String())
        Dim version As String = Space(NETCAM_VERSION_LENGTH)
        ICubeSDK_Init()
        ICubeSDK_GetVersion(DLL_VERSION, version)
        Console.WriteLine("DLL version: " & Text(version))
        ICubeSDK_GetVersion(API_VERSION, version)
        Console.WriteLine("API version: " & Text(version))
        If ICubeSDK_Open(0) <> IC_SUCCESS Then
            Console.WriteLine("camera 0 did not open")
            Return
        End If
        Dim name As String = Space(NETCAM_NAME_LENGTH)
        Dim firmware As String = Space(NETCAM_VERSION_LENGTH)
        Dim serial As String = Space(NETCAM_SERIAL_LENGTH)
        ICubeSDK_GetName(0, name)
        ICubeSDK_GetFWVersion(0, firmware)
        ICubeSDK_GetSerialNum(0, serial)
        Console.WriteLine("Camera: " & Text(name) & ", firmware " & Text(firmware) & ", serial " & Text(serial))

        Dim context, w, h, good As Integer
        ICubeSDK_SetCallback(0, CALLBACK_RGB, onFrame, context)
        ICubeSDK_Start(0, 0, 0, 1)
        Threading.Thread.Sleep(1000)
        ICubeSDK_GetSize(0, w, h)
        ICubeSDK_GetGoodFrames(0, good)
        Console.WriteLine("Frames counted: " & frames & ", size " & w & " x " & h & ", good frames " & good)
        If args.Length > 0 Then
            Console.WriteLine("Snapshot " & args(0) & ": " & If(ICubeSDK_SaveToFile(0, args(0)) = IC_SUCCESS, "saved", "failed"))
        End If
        ICubeSDK_Stop(0)
        ICubeSDK_Close(0)
    End Sub
End Module
