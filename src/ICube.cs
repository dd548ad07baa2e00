using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Drawing.Imaging;

namespace ICubeSDKSample
{
	/// <summary>
	/// Thin P/Invoke layer over the native camera library. Almost every call takes the camera index
	/// first and returns one of the IC_ codes below. Callers should compare the result with
	/// IC_SUCCESS rather than test its sign, because IC_ERROR is positive while the specific errors
	/// are negative.
	/// </summary>
	class ICube
	{
		/// <summary>
		/// DllImport needs a compile-time constant, so the library name lives here. The Windows
		/// loader must find ICubeSDK.dll on its search path when the first call is made, not when
		/// the program starts. Its bitness must match the process.
		/// </summary>
		public const string DLL_NAME = "ICubeSDK.dll";

		// return values
		public const int IC_SUCCESS							=  0;	// success
		public const int IC_ERROR							=  1;	// general error code
		public const int IC_IF_NOT_OPEN						= -1;	// function required device open
		public const int IC_WRONG_PARAM						= -2;	// passed parameter is wrong
		public const int IC_OUT_OF_MEMORY					= -3;	// operation would produce out of memory error
		public const int IC_ALREADY_DONE					= -4;	// device is already opened
		public const int IC_WRONG_CLOCK_VAL					= -5;	// passed clock parameter is wrong
		public const int IC_COM_LIB_INIT					= -6;	// CoInitialize on main thread failed
		public const int IC_NOT_IF_STARTED					= -7;	// streaming was already started or attached
		public const int IC_WRONG_ROI_ID					= -8;	// passed roi index is wrong
		public const int IC_IF_NOT_ENABLED					= -9;	// device not enabled, may be wake up is required
		public const int IC_COLOR_CAM_ONLY					= -10;	// function is supported by color camera only
		public const int IC_DRIVER_VERSION					= -11;	// camera driver version bad
		public const int IC_D3D_INIT						= -12;	// D3D initialization error, call function ICubeSDK_Init before any other
		public const int IC_BAD_POINTER						= -13;	// passed pointer is bad or not initialized
		public const int IC_ERROR_FILE_SIZE					= -14;	// file size is to big for file format
		public const int IC_RECONNECTION_ACTIVE				= -15;	// try again (reconnection was going on)
		public const int IC_USB_REQUEST_FAIL				= -16;	// USB request fail
		public const int IC_RESOURCE_IN_USE					= -17;	// try again later
		public const int IC_DEVICE_GONE						= -18;	// camera was disconnected, new camera enumeration required
		public const int IC_DLL_MISMATCH					= -19;	// dll version mismatch
		public const int IC_WRONG_FW_VERSION				= -20;	// camera fw version mismatch
		public const int IC_NO_RGB_CALLBACK					= -21;	// recall function ICubeSDK_SetCallback with rgb callback enabled
		public const int IC_NO_USB30_CAMERA					= -22;	// no usb30 camera
		public const int IC_ERR_FIX_RELATION				= -23;	// returned when camera was previously set to fix relation of w to h

		// modes
		public const int MODE_320x240						= 0;
		public const int MODE_640x480						= 1;
		public const int MODE_752x480						= 2;
		public const int MODE_800x600						= 3;
		public const int MODE_1024x768						= 4;
		public const int MODE_1280x1024						= 5;
		public const int MODE_1600x1200						= 6;
		public const int MODE_2048x1536						= 7;
		public const int MODE_2592x1944						= 8;
		public const int MODE_3840x2748						= 9;


		// binning mode
		public const int MODE_SKIP							= 0;
		public const int MODE_BIN							= 1;

		// binning skip
		public const int BIN_SKIP_OFF						= 0;
		public const int BIN_SKIP_2ND_PIXEL					= 1;
		public const int BIN_SKIP_4TH_PIXEL					= 2;

		// measurefield auto exposure
		public const int MEASUREFIELD_100					= 2;	//484x360 pixel
		public const int MEASUREFIELD_60					= 1;	// 300x225 pixel
		public const int MEASUREFIELD_30					= 0;	// 160x120 pixel

		// shutter modes
		public const int SHUTTER_ROLLING					= 0;
		public const int SHUTTER_GLOBAL_RESET				= 1;
		public const int SHUTTER_GLOBAL						= 2;

		// --- define
		public const int OFF								= 0;		// normal off
		public const int ON									= 1;		// normal on

		public const int FALLING_EDGE						= 0;
		public const int RISING_EDGE						= 1;

		public const int DELAYED_TRIGGER_RETURN				= 0;
		public const int IMMEDIATE_TRIGGER_RETURN			= 1;

		// pixel format
		public const int IS_8BIT							= 0;
		public const int IS_16BIT							= 1;

		// filtering
		public const int DE_BAYER_3x3						= 0;
		public const int DE_BAYER_5x5						= 1;

		// gamma
		public const int GAMMA_MODE_DEFAULT					= 2;
		public const int GAMMA_MODE_sRGB					= 1;
		public const int GAMMA_MODE_ITU709					= 0;

		// display method
		public const int DISPLAY_GDI						= 0;
		public const int DISPLAY_D3D						= 1;

		//camera parametr
		public const int REG_BRIGHTNESS						= 1;
		public const int REG_CONTRAST						= 2;
		public const int REG_GAMMA							= 3;
		public const int REG_FLIPPED_V						= 4;
		public const int REG_FLIPPED_H						= 5;
		public const int REG_WHITE_BALANCE					= 6;
		public const int REG_EXPOSURE_TIME					= 7;
		public const int REG_EXPOSURE_TARGET				= 8;
		public const int REG_RED							= 9;
		public const int REG_GREEN							= 10;   // used for green channel GR or Gr
		public const int REG_BLUE							= 11;
		public const int REG_BLACKLEVEL						= 12;
		public const int REG_GAIN							= 13;
		public const int REG_COLOR							= 14;
		public const int REG_PLL							= 15;
		public const int REG_STROBE_LENGHT					= 16;	// legacy
		public const int REG_STROBE_DELAY					= 17;   // legacy
		public const int REG_TRIGGER_DELAY					= 18;
		public const int REG_SATURATION						= 19;
		public const int REG_COLOR_ENHANCE					= 20;
		public const int REG_TRIGGER_INVERT					= 21;	// legacy
		public const int REG_RECONNECTIONS					= 22;	// legacy
		public const int REG_MEASURE_FIELD_AE				= 23;	// measure field for auto exposure
		public const int REG_AVI_STATE						= 24;
		public const int REG_FOCUS							= 25;
		public const int REG_SHUTTER						= 26;	// snutter mode
		public const int REG_ROI_ID							= 27;

		/// <summary>
		/// ROI cycling uses the second start variants, TRIG_SW_START_2 (4) and TRIG_HW_START_2 (5).
		/// </summary>
		public const int REG_ROI_CYCLE						= 28;	// using with ROI cycle start (function ICubeSDK_Start with mode 4 and 5)
		public const int REG_DEFECT_COR						= 43;	// defect pixel correction dynamic threshold

		public const int REG_BAD_FRAME						= 81;	// number of bad frames
		public const int REG_GOOD_FRAME						= 82;	// number of good frames

		public const int REG_SW_TRIG_MODE					= 94;

		public const int REG_ROI_FPGA_ONE_FRAME				= 96;	// using with ROI cycle start
		public const int REG_CALLBACK_BR_FRAMES				= 97;	// broken frames skipping

		public const int REG_FGPA_VBLANKING					= 98;
		public const int REG_FGPA_HBLANKING					= 99;
		public const int REG_FGPA_CLK_DIVIDER				= 100;
		public const int REG_FGPA_ON_BOARD					= 101;

		public const int REG_SET_GPIO						= 102;
		public const int REG_GET_GPIO						= 103;
		public const int REG_SET_GPIO_MODE					= 104;

		public const int REG_MASK_ROI_ID					= 105;

		public const int REG_RED_OFFSET						= 106;
		public const int REG_GREEN_OFFSET					= 107;
		public const int REG_BLUE_OFFSET					= 108;
		public const int REG_HUE							= 109;

		public const int REG_COLOR_CORRECTION				= 110;

		public const int REG_GAMMA_ENABLE					= 111;
		public const int REG_GAMMA_MODE						= 112;
		public const int REG_INVERT_PIXEL					= 113;
		public const int REG_TNR							= 115;

		public const int REG_BAYER_CONVERSION				= 116;
		public const int REG_COLOR_PROCESSING				= 117;

		public const int REG_USB_SPEED						= 118;
		public const int REG_DEVICE_SPEED					= 119;

		public const int REG_DATA_TRANSMISSION				= 120;	// deprecated
		public const int REG_SIGNIFICANT_BITS				= 125;	// significant bits per pixel
		public const int REG_GRAPHIC_MODE					= 126;	// graphic conversion method
		public const int REG_EDGE_ENHANCEMENT				= 128;	// edge enhancement on/off
		public const int REG_EDGE_ENHANCEMENT_GAIN			= 129;	// EE filter gain
		public const int REG_TRIG_TIMEOUT					= 138;	// sets wait trigger timeout time in milliseconds (default 600 ms)
		public const int REG_PIPE_TIMEOUT_MODE				= 139;	// sets pipe timeout mode (disabled, total frame, partial framer)
		public const int REG_RESET_CAMERA					= 140;	// reset camera to the factory settings
		public const int REG_DISCONNECTIONS					= 141;	// disconnections counter
		public const int REG_XACT_RECOVER_MODE				= 142;

		public const int DEFAULT_GAMMA						= 64;

		// ROI Constants
		public const int ROI_ID_1_2							= 0;
		public const int ROI_ID_1_1							= 1;
		public const int ROI_ID_2							= 2;
		public const int ROI_ID_3							= 3;
		public const int ROI_ID_4							= 4;

		public const int ROI_ID_0							= 0;
		public const int ROI_ID_1							= 1;
		/// <summary>
		/// The trailing underscore keeps the name distinct from ROI_ID_2 in the set above. The
		/// value is the same.
		/// </summary>
		public const int ROI_ID_2_							= 2;
		public const int ROI_ID_3_							= 3;
		public const int ROI_ID_4_							= 4;
		public const int ROI_ID_5							= 5;

		/// <summary>
		/// ROI positions and sizes move in steps of 4 pixels, or 8 where the 11000 constant
		/// applies.
		/// </summary>
		public const int ROI_STEP_SIZE						= 4;
		public const int ROI_STEP_SIZE_11000				= 8;

		// trigger types
		public const int TRIG_SW_START						= 0;
		public const int TRIG_SW_DO							= 1;
		public const int TRIG_HW_START						= 2;
		public const int TRIG_STOP							= 3;
		public const int TRIG_SW_START_2					= 4;
		public const int TRIG_HW_START_2					= 5;

		// version definition
		public const int DLL_VERSION						= 0;
		public const int API_VERSION						= 1;

		////////// CALLBACK TYPES //////////
		// callback function types (pCallbackFunc)
		public const int CALLBACK_RAW						= 0;
		public const int CALLBACK_RGB						= 1;

		// rgb display type
		public const int DISPLAY_NORMAL						= 0;
		public const int DISPLAY_FIT_TO_WINDOW				= 1;
		public const int DISPLAY_RECT						= 2;

		// avi format
		public const int AVI_DIB							= 0;

		// source storage
		public const int NETCAM_NAME_LENGTH					= 14;
		public const int NETCAM_SERIAL_LENGTH				= 10;
		public const int NETCAM_VERSION_LENGTH				= 9;

		/// <summary>
		/// ICubeSDK_IsOpen returns IS_OPEN or IS_CLOSED, and ICubeSDK_IsStarted returns IS_STARTED
		/// or IS_STOPPED. Compare them with these constants rather than with IC_SUCCESS, which is
		/// also 0.
		/// </summary>
		public const int IS_CLOSED							= 0;
		public const int IS_OPEN							= 1;

		public const int IS_STOPPED							= 0;
		public const int IS_STARTED							= 1;

		// events
		public const int EVENT_NEW_FRAME					= 0;
		public const int EVENT_DEV_DISCONNECTED				= 1;	// not used
		public const int EVENT_DEV_RECONNECTED				= 2;	// not used
		public const int EVENT_USB_TRANSFER_FAILED			= 3;

		// pipe timeout mode
		public const int MODE_TIMEOUT_NONE					= 0;
		public const int MODE_TIMEOUT_ALL					= 1;
		public const int MODE_TIMEOUT_PART					= 2;

		// function declarations
		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_Init();

		/// <summary>
		/// ICubeSDK_Init is declared first. IC_D3D_INIT notes that it must be called before any
		/// other function.
		/// </summary>
		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_Open(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_Close(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_IsOpen(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_IsOpenEx(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetCallback(Int32 nCamIndex, Int32 nMode, IntPtr pCallbackFunc, Int32 pCBContext);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetCallbackEx(Int32 nCamIndex, Int32 nMode, IntPtr pCallbackFuncEx, Int32 pCBContext);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_Start(Int32 nCamIndex, IntPtr ImgHandle, Int32 Preview, Int32 Callback);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_IsStarted(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_Stop(Int32 nCamIndex);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetSize(Int32 nCamIndex, ref Int32 pnXRes, ref Int32 pnYRes);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetName(Int32 nCamIndex, StringBuilder Name);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetBrokenFrames(Int32 nCamIndex, ref Int32 pnFrames);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetGoodFrames(Int32 nCamIndex, ref Int32 pnFrames);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetDisplayMode(Int32 nCamIndex, Int32 nMode, DISP_PROPERTY property);

		[DllImport(DLL_NAME)]
		public static extern void ICubeSDK_GetVersion(Int32 nType, StringBuilder pVersion);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetFWVersion(Int32 nCamIndex, StringBuilder pVersion);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetSerialNum(Int32 nCamIndex, StringBuilder pVersion);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetResolution(Int32 nCamIndex, ref ROI_PROPERTY property);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetResolution(Int32 nCamIndex, ref ROI_PROPERTY property);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetResolutionRange(Int32 nCamIndex, ref ROI_RANGE_PROPERTY property);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetResolutionParam(Int32 nCamIndex, IntPtr ImgHandle, Int32 Preview, Int32 Callback);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetMode(Int32 nCamIndex, Int32 nMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetMode(Int32 nCamIndex, ref Int32 pMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetModeList(Int32 nCamIndex, ref Int32 pLength, Int32[] pList);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetBinSkip(Int32 nCamIndex, Int32 nParameter, Int32 nMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetBinSkip(Int32 nCamIndex, ref Int32 nParameter, Int32 nMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetBinSkipList(Int32 nCamIndex, Int32 nMode, ref Int32 pLenght, ref Int32 pList);

		// save functions
		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SaveToFile(Int32 nCamIndex, String Name);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SaveAvi(Int32 nCamIndex, String Name, Int32 nMode, Int32 nTimeInSecs);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetTrigger(Int32 nCamIndex, Int32 nMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetTrigger(Int32 nCamIndex, ref Int32 nMode);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetCamParameter(Int32 nCamIndex, Int32 Type, UInt32 Value);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetCamParameter(Int32 nCamIndex, Int32 Type, ref UInt32 Value);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetCamParameterRange(Int32 nCamIndex, Int32 Type, ref PARAM_PROPERTY property);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetExposure(Int32 nCamIndex, float Value);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetExposure(Int32 nCamIndex, ref float Value);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetExposureRange(Int32 nCamIndex, ref PARAM_PROPERTY_f property);
	
		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_GetParamAuto(Int32 nCamIndex, Int32 Type, ref Int32 bAuto);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetParamAuto(Int32 nCamIndex, Int32 Type, Int32 bAuto);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetParamAutoDef(Int32 nCamIndex, Int32 Type);

		[DllImport(DLL_NAME)]
		public static extern int ICubeSDK_SetParamOnePush(Int32 nCamIndex, Int32 Type);

		#region Define the structures used by functions.
		/// <summary>
		/// Sequential layout keeps the fields in declaration order, four bytes each. Reordering,
		/// adding or resizing a field would shift every field the library reads.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct DISP_PROPERTY
		{
			public int left;
			public int top;
			public int right;
			public int bottom;
		}


		[StructLayout(LayoutKind.Sequential)]
		public struct PARAM_PROPERTY
		{
			public int bEnabled;
			public int bAuto;
			public int bOnePush;
			public uint nDef;
			public uint nMin;
			public uint nMax;
		}

		/// <summary>
		/// Same field order as PARAM_PROPERTY, but the default, minimum and maximum are floats. Use
		/// this struct only with the exposure range call.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct PARAM_PROPERTY_f
		{
			public int bEnabled;
			public int bAuto;
			public int bOnePush;
			public float nDef;
			public float nMin;
			public float nMax;
		}

		/// <summary>
		/// Alignment example: width 1280 and x position 8 are multiples of 4, and height 1024 and y
		/// position 2 are multiples of 2, so all four values meet the rules. A width of 1282 does
		/// not.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct ROI_PROPERTY
		{
			public int bEnabled;
			public Int32 nXRes;   // size of the image width, must be a multiple of 4
			public Int32 nYRes;   // size of the image height, must be a multiple of 2
			public Int32 nXPos;   // position of the image left, must be a multiple of 4
			public Int32 nYPos;   // position of the image top, must be a multiple of 2
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct ROI_RANGE_PROPERTY
		{
			public Int32 nXMin;
			public Int32 nXMax;  
			public Int32 nYMin;
			public Int32 nYMax;
		}
		
		#endregion
	}
}
