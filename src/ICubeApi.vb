' Exposes a native camera library named ICubeSDK to Visual Basic code. It provides delegates for
' frame callbacks, structures copied field by field across the call boundary, and integer
' constants for modes, register types and result codes. Declare statements bind the library's
' exported functions. Every declaration except ICubeSDK_Init and ICubeSDK_GetVersion takes the
' camera index first, and every one except ICubeSDK_GetVersion returns an Integer result code to
' compare with IC_SUCCESS and the IC_ error values. Nothing here keeps state between calls;
' settings go in by value and come back through ByRef arguments or structures that the native side
' fills.
Imports System.Runtime.InteropServices


Namespace ICubeSDKSample

''' <summary>
''' The native library calls back through this signature. The delegate is marshaled as a function
''' pointer, so the caller must keep the delegate instance referenced for as long as it stays
''' registered; otherwise the garbage collector can free it while native code still calls it. pBuf
''' is an unmanaged address, with lBufferSize describing the data there.
''' </summary>
Public Delegate Function MyCallback(ByVal pBuf As IntPtr, ByVal lBufferSize As Integer, ByVal pCBContext As Integer) As Integer

''' <summary>
''' Same as MyCallback with an extra leading event_type, and it is registered through
''' ICubeSDK_SetCallbackEx instead. The same rule on keeping the delegate referenced applies.
''' </summary>
Public Delegate Function MyCallbackEx(ByVal event_type As Integer, ByVal pBuf As IntPtr, ByVal lBufferSize As Integer, ByVal pCBContext As Integer) As Integer

''' <summary>
''' Holds only delegates' companion constants, structures and Declare statements. Constants and
''' Declare members are implicitly Shared, so they are called through the class name without
''' creating an instance.
''' </summary>
Public Class ICubeApi

    ''' <summary>
    ''' Structures here keep the default sequential layout, so field order is the memory order the
    ''' native code reads; adding, removing or reordering fields shifts every later field.
    ''' DISP_PROPERTY is passed by value to ICubeSDK_SetDisplayMode, so all four Integers are copied
    ''' into the call.
    ''' </summary>
    Structure DISP_PROPERTY
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    ''' <summary>
    ''' Passed by reference to ICubeSDK_SetResolution and ICubeSDK_GetResolution, so the native side
    ''' receives its address and the Get call can fill every field in place.
    ''' </summary>
    Structure ROI_PROPERTY
        Dim bEnabled As Integer
        Dim nXRes As Integer
        Dim nYRes As Integer
        Dim nXPos As Integer
        Dim nYPos As Integer
    End Structure

    ''' <summary>
    ''' Filled through a reference by ICubeSDK_GetResolutionRange.
    ''' </summary>
    Structure ROI_RANGE_PROPERTY
        Dim nXMin As Integer
        Dim nXMax As Integer
        Dim nYMin As Integer
        Dim nYMax As Integer
    End Structure

    '-------- Global IC_Result values --------
    Public Const IC_SUCCESS = 0
    ''' <summary>
    ''' Result codes are compared by value with what the native functions return, so these numbers
    ''' must match the library exactly. Success is 0, IC_ERROR is the only positive failure at 1,
    ''' and the rest are negative; a test such as result &lt; 0 therefore misses IC_ERROR.
    ''' </summary>
    Public Const IC_ERROR = 1
    Public Const IC_IF_NOT_OPEN = -1        ' => open the camera   `ICubeSDK_Open()`
    Public Const IC_WRONG_PARAM = -2
    Public Const IC_OUT_OF_MEMORY = -3
    Public Const IC_ALREADY_DONE = -4

    Public Const IC_WRONG_CLOCK_VAL = -5
    Public Const IC_COM_LIB_INIT = -6
    Public Const IC_NOT_IF_STARTED = -7     ' => start the camera  `ICubeSDK_Start()`
    Public Const IC_WRONG_ROI_ID = -8       ' => call ICubeSetMode()
    Public Const IC_IF_NOT_ENABLED = -9     ' => set the mode      `ICubeSDK_SetMode()`
    Public Const IC_COLOR_CAM_ONLY = -10
    Public Const IC_DRIVER_VERSION = -11
    Public Const IC_D3D_INIT = -12
    Public Const IC_BAD_POINTER = -13
    Public Const IC_ERROR_FILE_SIZE = -14
    Public Const IC_RECONNECTION_ACTIVE = -15
    Public Const IC_USB_REQUEST_FAIL = -16
    Public Const IC_RESOURCE_IN_USE = -17
    Public Const IC_DEVICE_GONE = -18
    Public Const IC_DLL_MISMATCH = -19
    Public Const IC_WRONG_FW_VERSION = -20
    Public Const IC_NO_RGB_CALLBACK = -21
    Public Const IC_NO_USB30_CAMERA = -22
    Public Const IC_ERR_FIX_RELATION = -23 'fix zoom size ratio


    ''' <summary>
    ''' These are code numbers, not sizes: MODE_640x480 is 1, so pass the constant, never the width
    ''' or height.
    ''' </summary>
    Public Const MODE_320x240 = 0
    Public Const MODE_640x480 = 1
    Public Const MODE_752x480 = 2
    Public Const MODE_800x600 = 3
    Public Const MODE_1024x768 = 4
    Public Const MODE_1280x1024 = 5
    Public Const MODE_1600x1200 = 6
    Public Const MODE_2048x1536 = 7
    Public Const MODE_2592x1944 = 8
    Public Const MODE_3840x2748 = 9

    ''' <summary>
    ''' MODE_SKIP and MODE_BIN share the values 0 and 1 with BIN_SKIP_OFF and BIN_SKIP_2ND_PIXEL, so
    ''' mixing up the two groups still compiles and runs without complaint.
    ''' </summary>
    Public Const MODE_SKIP = 0
    Public Const MODE_BIN = 1

    Public Const BIN_SKIP_OFF = 0
    Public Const BIN_SKIP_2ND_PIXEL = 1 'subsampling x2
    Public Const BIN_SKIP_4TH_PIXEL = 2 'subsampling x4

    Public Const MEASUREFIELD_100 = 2
    Public Const MEASUREFIELD_60 = 1
    Public Const MEASUREFIELD_30 = 0

    Public Const SHUTTER_ROLLING = 0            ' CMOSIS
    Public Const SHUTTER_GLOBAL_RESET = 1
    Public Const SHUTTER_GLOBAL = 2

    Public Const OFF = 0
    ''' <summary>
    ''' Named with a trailing underscore because On is a Visual Basic keyword and the language
    ''' ignores case.
    ''' </summary>
    Public Const ON_ = 1

    Public Const FALLING_EDGE = 0
    Public Const RISING_EDGE = 1

    'camera trigger return
    Public Const DELAYED_TRIGGER_RETURN = 0
    Public Const IMMEDIATE_TRIGGER_RETURN = 1

    Public Const IS_8BIT = 0
    Public Const IS_16BIT = 1

    Public Const DE_BAYER_3x3 = 0
    Public Const DE_BAYER_5x5 = 1

    ''' <summary>
    ''' Gamma modes number downward from the default, so GAMMA_MODE_DEFAULT is 2 and
    ''' GAMMA_MODE_ITU709 is 0.
    ''' </summary>
    Public Const GAMMA_MODE_DEFAULT = 2
    Public Const GAMMA_MODE_sRGB = 1
    Public Const GAMMA_MODE_ITU709 = 0


    Public Const DISPLAY_GDI = 0
    Public Const DISPLAY_D3D = 1

    ' REGISTER TYPES
    Public Const REG_BRIGHTNESS = 1
    ''' <summary>
    ''' The register numbering has gaps; for instance, 28 jumps to 43 and 113 to 115. A new entry
    ''' must take the library's value, not the next free number.
    ''' </summary>
    Public Const REG_CONTRAST = 2
    Public Const REG_GAMMA = 3
    Public Const REG_FLIPPED_V = 4
    Public Const REG_FLIPPED_H = 5
    Public Const REG_WHITE_BALANCE = 6
    Public Const REG_EXPOSURE_TIME = 7
    Public Const REG_EXPOSURE_TARGET = 8
    Public Const REG_RED = 9
    Public Const REG_GREEN = 10
    Public Const REG_BLUE = 11
    Public Const REG_BLACKLEVEL = 12
    Public Const REG_GAIN = 13
    Public Const REG_COLOR = 14
    Public Const REG_PLL = 15
    Public Const REG_STROBE_LENGHT = 16
    Public Const REG_STROBE_DELAY = 17
    Public Const REG_TRIGGER_DELAY = 18
    Public Const REG_SATURATION = 19
    Public Const REG_COLOR_ENHANCE = 20
    Public Const REG_TRIGGER_INVERT = 21
    Public Const REG_RECONNECTIONS = 22
    Public Const REG_MEASURE_FIELD_AE = 23
    Public Const REG_AVI_STATE = 24
    Public Const REG_FOCUS = 25
    Public Const REG_SHUTTER = 26
    Public Const REG_ROI_ID = 27
    Public Const REG_ROI_CYCLE = 28
    Public Const REG_DEFECT_COR = 43
    Public Const REG_SW_TRIG_MODE = 94
    Public Const REG_ROI_FPGA_ONE_FRAME = 96
    Public Const REG_CALLBACK_BR_FRAMES = 97

    Public Const REG_FGPA_VBLANKING = 98
    Public Const REG_FGPA_HBLANKING = 99
    Public Const REG_FGPA_CLK_DIVIDER = 100
    Public Const REG_FGPA_ON_BOARD = 101

    Public Const REG_SET_GPIO = 102
    Public Const REG_GET_GPIO = 103
    Public Const REG_SET_GPIO_MODE = 104
    Public Const REG_MASK_ROI_ID = 105

    Public Const REG_RED_OFFSET = 106
    Public Const REG_GREEN_OFFSET = 107
    Public Const REG_BLUE_OFFSET = 108

    Public Const REG_HUE = 109
    Public Const REG_COLOR_CORRECTION = 110
    Public Const REG_GAMMA_ENABLE = 111
    Public Const REG_GAMMA_MODE = 112
    Public Const REG_INVERT_PIXEL = 113
    Public Const REG_TNR = 115
    Public Const REG_BAYER_CONVERSION = 116
    Public Const REG_COLOR_PROCESSING = 117

    Public Const REG_USB_SPEED = 118
    Public Const REG_DEVICE_SPEED = 119
    Public Const REG_DATA_TRANSMISSION = 120

    Public Const REG_SIGNIFICANT_BITS = 125
    Public Const REG_GRAPHIC_MODE = 126 'read only

    Public Const REG_EDGE_ENHANCEMENT = 128
    Public Const REG_EDGE_ENHANCEMENT_GAIN = 129
    Public Const REG_TRIG_TIMEOUT = 138

    Public Const REG_PIPE_TIMEOUT_MODE = 139
    Public Const REG_RESET_CAMERA = 140
    Public Const REG_DISCONNECTIONS = 141
    Public Const REG_XACT_RECOVER_MODE = 142 ' [1..3] enable | [500..5000] timeout in microseconds for blocking urb
    Public Const DEFAULT_GAMMA = 64


    ' new ROI config ID
    ' specific to K2UM, K3UM, K4UM use as input for ICubeSDK_SetMode() 
    Public Const ROI_ID_1_2 = 0 ' mode 1x2 only for 3UM
    ''' <summary>
    ''' ROI_ID_1_2 and ROI_ID_1_1 reuse 0 and 1, the same values as ROI_ID_0 and ROI_ID_1 below, so
    ''' the two naming sets are interchangeable by number.
    ''' </summary>
    Public Const ROI_ID_1_1 = 1 ' mode 1x1 applicable for all cam 3 & 4

    Public Const ROI_ID_2 = 2   ' mode 1x1 applicable for all cam
    Public Const ROI_ID_3 = 3   ' mode 1x1 applicable for all cam
    Public Const ROI_ID_4 = 4   ' mode 1x1 applicable for all cam

    'older IC3.x style
    Public Const ROI_ID_0 = 0
    Public Const ROI_ID_1 = 1
    ''' <summary>
    ''' The older set carries a trailing underscore on 2 to 4 because ROI_ID_2, ROI_ID_3 and
    ''' ROI_ID_4 already exist above. Names must be unique in the class even when their values are
    ''' equal.
    ''' </summary>
    Public Const ROI_ID_2_ = 2
    Public Const ROI_ID_3_ = 3
    Public Const ROI_ID_4_ = 4
    Public Const ROI_ID_5 = 5

    ' ICubeSDK_SetResolutionParam parameters
    Public Const ROI_STEP_SIZE = 4
    Public Const ROI_STEP_SIZE_11000 = 8

    Public Const TRIG_SW_START = 0     ' single        software   START
    Public Const TRIG_SW_DO = 1        ' single        software   DO
    Public Const TRIG_HW_START = 2     ' single        hardware   START
    Public Const TRIG_STOP = 3         ' single        software   STOP
    Public Const TRIG_SW_START_2 = 4   ' continuously software   START
    Public Const TRIG_HW_START_2 = 5   ' continuously hardware   START

    Public Const DLL_VERSION = 0
    Public Const API_VERSION = 1

    Public Const CALLBACK_RAW = 0
    Public Const CALLBACK_RGB = 1

    Public Const DISPLAY_NORMAL = 0
    Public Const DISPLAY_FIT_TO_WINDOW = 1
    Public Const DISPLAY_RECT = 2

    Public Const AVI_DIB = 0

    Public Const NETCAM_NAME_LENGTH = 14
    Public Const NETCAM_SERIAL_LENGTH = 10
    Public Const NETCAM_VERSION_LENGTH = 9

    Public Const IS_CLOSED = 0
    Public Const IS_OPEN = 1

    Public Const IS_STOPPED = 0
    Public Const IS_STARTED = 1

    Public Const EVENT_NEW_FRAME = 0
    Public Const EVENT_DEV_DISCONNECTED = 1 'disconnection detected
    Public Const EVENT_DEV_RECONNECTED = 2 'reconnection done
    Public Const EVENT_USB_TRANSFER_FAILED = 3 'Urb set to error state

    Public Const MODE_TIMEOUT_NONE = 0 'disabled
    Public Const MODE_TIMEOUT_ALL = 1
    Public Const MODE_TIMEOUT_PART = 2

    ''' <summary>
    ''' Filled by reference by ICubeSDK_GetCamParameterRange. The b-prefixed fields are Integers, so
    ''' test them against zero: in Visual Basic True converts to -1, and a value of 1 compared with
    ''' True is False.
    ''' </summary>
    Structure PARAM_PROPERTY
        Dim bEnabled As Integer
        Dim bAuto As Integer
        Dim bOnePush As Integer
        Dim nDef As Integer
        Dim nMin As Integer
        Dim nMax As Integer
    End Structure

    ''' <summary>
    ''' Same layout as PARAM_PROPERTY except the last three fields are Single, as
    ''' ICubeSDK_GetExposureRange declares. The two are not interchangeable, because those bytes are
    ''' read as floats here and as integers there.
    ''' </summary>
    Structure PARAM_PROPERTY_f
        Dim bEnabled As Integer
        Dim bAuto As Integer
        Dim bOnePush As Integer
        Dim nDef As Single
        Dim nMin As Single
        Dim nMax As Single
    End Structure

    ' ************************************************************************************************************************
    ' ************************************************************************************************************************
    ' **************                      FUNCTION DECLARATION                                                    ************
    ' ************************************************************************************************************************
    ' ************************************************************************************************************************

    '===================================================================
    '  General 
    '  Open & Start & Close
    '===================================================================

    Declare Function ICubeSDK_Init Lib "ICubeSDK" () As Integer
    ''' <summary>
    ''' Declare statements bind by name on first use. A missing ICubeSDK library raises
    ''' DllNotFoundException, and a missing export raises EntryPointNotFoundException, at that call
    ''' rather than when the class loads. String arguments are marshaled as ANSI by default.
    ''' </summary>
    Declare Function ICubeSDK_Open Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    Declare Function ICubeSDK_Close Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    Declare Function ICubeSDK_IsOpen Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    Declare Function ICubeSDK_IsOpenEx Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    ''' <summary>
    ''' pCBContext is passed by reference, so the native side receives the address of the caller's
    ''' Integer. The callback delegate must stay referenced after this call returns.
    ''' </summary>
    Declare Function ICubeSDK_SetCallback Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer, ByVal pCallbackFunc As MyCallback, ByRef pCBContext As Integer) As Integer
    Declare Function ICubeSDK_SetCallbackEx Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer, ByVal pCallbackFunc As MyCallbackEx, ByRef pCBContext As Integer) As Integer
    Declare Function ICubeSDK_Start Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal ImgHandle As Integer, ByVal Preview As Integer, ByVal Callback As Integer) As Integer
    Declare Function ICubeSDK_IsStarted Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    Declare Function ICubeSDK_Stop Lib "ICubeSDK" (ByVal nCamIndex As Integer) As Integer
    ''' <summary>
    ''' A ByVal String in a Declare is marshaled so the native function can write into it and the
    ''' change comes back to the caller. The string must already be long enough for what is written,
    ''' since the declaration carries no length.
    ''' </summary>
    Declare Function ICubeSDK_GetName Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Name As String) As Integer
    Declare Function ICubeSDK_GetBrokenFrames Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef pnFrames As Integer) As Integer
    Declare Function ICubeSDK_GetGoodFrames Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef pnFrames As Integer) As Integer
    Declare Function ICubeSDK_GetSize Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef pnXRes As Integer, ByRef pnYRes As Integer) As Integer
    Declare Function ICubeSDK_SetDisplayMode Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer, ByVal roiprop As DISP_PROPERTY) As Integer
    ''' <summary>
    ''' Declared as a Sub, so it gives no result code to check. pVersion follows the same
    ''' preallocated-string rule as ICubeSDK_GetName.
    ''' </summary>
    Declare Sub ICubeSDK_GetVersion Lib "ICubeSDK" (ByVal nType As Integer, ByVal pVersion As String)
    Declare Function ICubeSDK_GetFWVersion Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal pVersion As String) As Integer
    Declare Function ICubeSDK_GetSerialNum Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal pVersion As String) As Integer
    '===================================================================
    '  Exported Function Prototypes
    'set/get the resolution for the camera(no need camera be open)
    Declare Function ICubeSDK_SetResolution Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef roiprop As ROI_PROPERTY) As Integer
    Declare Function ICubeSDK_GetResolution Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef roiprop As ROI_PROPERTY) As Integer
    Declare Function ICubeSDK_GetResolutionRange Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef roiprop As ROI_RANGE_PROPERTY) As Integer
    Declare Function ICubeSDK_SetResolutionParam Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal ImgHandle As Integer, ByVal Preview As Integer, ByVal Callback As Integer) As Integer

    Declare Function ICubeSDK_SetMode Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer) As Integer
    Declare Function ICubeSDK_GetMode Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef nMode As Integer) As Integer
    ''' <summary>
    ''' The array is marshaled as a pointer to its first element, so it must be allocated before the
    ''' call. pLength goes by reference, so the native side can read and write the caller's
    ''' variable.
    ''' </summary>
    Declare Function ICubeSDK_GetModeList Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef pLength As Integer, ByVal pList() As Integer) As Integer

    Declare Function ICubeSDK_SetBinSkip Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nParameter As Integer, ByVal nMode As Integer) As Integer
    ''' <summary>
    ''' Only nParameter comes back through a reference; nMode stays an input, as in
    ''' ICubeSDK_SetBinSkip.
    ''' </summary>
    Declare Function ICubeSDK_GetBinSkip Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef nParameter As Integer, ByVal nMode As Integer) As Integer
    Declare Function ICubeSDK_GetBinSkipList Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer, ByRef pLength As Integer, ByVal pList() As Integer) As Integer
    Declare Function ICubeSDK_SaveToFile Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Name As String) As Integer

    ''' <summary>
    ''' AVI_DIB is the one AVI mode constant defined here for nMode.
    ''' </summary>
    Declare Function ICubeSDK_SaveAvi Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Name As String, ByVal nMode As Integer, ByVal nTimeInSecs As Integer) As Integer

    'camera trigger return
    Declare Function ICubeSDK_SetTrigger Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal nMode As Integer) As Integer
    ''' <summary>
    ''' The current mode comes back through nMode, and the return value stays the result code.
    ''' </summary>
    Declare Function ICubeSDK_GetTrigger Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef nMode As Integer) As Integer

    ' camera parameters
    Declare Function ICubeSDK_SetCamParameter Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer, ByVal Value As Integer) As Integer
    ''' <summary>
    ''' Reads into an Int64, while ICubeSDK_SetCamParameter takes an Integer. A value read back must
    ''' be narrowed with CInt before passing it to the setter, and CInt throws OverflowException if
    ''' the value lies outside the Integer range.
    ''' </summary>
    Declare Function ICubeSDK_GetCamParameter Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer, ByRef Value As Int64) As Integer
    Declare Function ICubeSDK_GetCamParameterRange Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer, ByRef paramprop As PARAM_PROPERTY) As Integer

    ''' <summary>
    ''' Exposure travels as a Single here, unlike the Integer values of ICubeSDK_SetCamParameter, so
    ''' fractional values survive only through this pair.
    ''' </summary>
    Declare Function ICubeSDK_SetExposure Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Value As Single) As Integer
    Declare Function ICubeSDK_GetExposure Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef Value As Single) As Integer
    Declare Function ICubeSDK_GetExposureRange Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByRef paramprop As PARAM_PROPERTY_f) As Integer

    Declare Function ICubeSDK_GetParamAuto Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer, ByRef bAuto As Integer) As Integer
    ''' <summary>
    ''' bAuto is an Integer, so a Boolean True converted to it arrives as -1, not 1.
    ''' </summary>
    Declare Function ICubeSDK_SetParamAuto Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer, ByVal bAuto As Integer) As Integer
    Declare Function ICubeSDK_SetParamOnePush Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer) As Integer
    Declare Function ICubeSDK_SetParamAutoDef Lib "ICubeSDK" (ByVal nCamIndex As Integer, ByVal Type As Integer) As Integer
End Class
End Namespace
