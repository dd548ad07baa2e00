''' <summary>
''' Opens camera 0 through ICubeApi and prints what the library and the camera say of themselves.
''' </summary>
Module Program
    Function Text(ByVal s As String) As String
        Return s.Split(Chr(0))(0)
    End Function

    Sub Main()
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
        ICubeSDK_Close(0)
    End Sub
End Module
