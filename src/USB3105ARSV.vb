' Declares the Visual Basic bindings to the native USB3105A.dll: integer codes for file open
' modes, seek origins and time units, plus Declare signatures for device discovery, calibration,
' identity queries, file I/O and timing helpers. Device calls take the IntPtr handle returned by
' USB3105A_DEV_Create. File calls take the IntPtr returned by USB3105A_FILE_Create, which
' USB3105A_FILE_Release accepts when the file is done. Most calls return a Boolean status and hand
' results back through ByRef parameters. The module holds no state of its own.
Option Explicit On
Public Module USB3105ARSV

	''' <summary>
	''' Open-mode codes, passed as nOptMode to USB3105A_FILE_Create.
	''' </summary>
	Public Const USB3105A_FILE_OPTMODE_CREATE_NEW As Integer = 1
	Public Const USB3105A_FILE_OPTMODE_CREATE_ALWAYS As Integer = 2
	Public Const USB3105A_FILE_OPTMODE_OPEN_EXISTING As Integer = 3
	Public Const USB3105A_FILE_OPTMODE_OPEN_ALWAYS As Integer = 4
	''' <summary>
	''' Seek-origin codes, passed as nBaseMode to USB3105A_FILE_SetOffset, whose offset is a signed
	''' Long and so may be negative.
	''' </summary>
	Public Const USB3105A_FILE_BASEMODE_BEGIN As Integer = 0
	Public Const USB3105A_FILE_BASEMODE_CURRENT As Integer = 1
	Public Const USB3105A_FILE_BASEMODE_END As Integer = 2
	''' <summary>
	''' Unit codes for nUnitType in USB3105A_AUX_GetCPUTime; the unit the call reports back arrives
	''' in pRetUnitType.
	''' </summary>
	Public Const USB3105A_UNIT_TYPE_NS As Integer = 0
	Public Const USB3105A_UNIT_TYPE_US As Integer = 1
	Public Const USB3105A_UNIT_TYPE_MS As Integer = 2
	Public Const USB3105A_UNIT_TYPE_S As Integer = 3
	Public Const USB3105A_UNIT_TYPE_M As Integer = 4
	Public Const USB3105A_UNIT_TYPE_H As Integer = 5
	Public Const USB3105A_UNIT_TYPE_D As Integer = 6
	Public Const USB3105A_UNIT_TYPE_AUTO As Integer = 7

	Declare Function USB3105A_DEV_ConfigDialog Lib "USB3105A.dll" (ByVal hDevice As IntPtr) As Boolean
	''' <summary>
	''' The three Integer arrays are blittable, so they are passed as pointers to their first
	''' elements and the native side fills them in place; nDemandCnt gives the requested count and
	''' pFoundCnt receives the number found.
	''' </summary>
	Declare Function USB3105A_DEV_Find Lib "USB3105A.dll" (ByVal bLgcIdxList() As Integer, ByVal bPhysIdxList() As Integer, ByVal bUsedList() As Integer, ByVal nDemandCnt As UInteger, ByRef pFoundCnt As UInteger) As Boolean
	Declare Function USB3105A_DEV_Create Lib "USB3105A.dll" (ByVal nDevIdx As UInteger) As IntPtr
	Declare Function USB3105A_AI_IsCaled Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pCaled As Integer) As Boolean
	Declare Function USB3105A_AI_SelfCal Lib "USB3105A.dll" (ByVal hDevice As IntPtr) As Boolean
	Declare Function USB3105A_AO_IsCaled Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pCaled As Integer) As Boolean
	Declare Function USB3105A_AO_SelfCal Lib "USB3105A.dll" (ByVal hDevice As IntPtr) As Boolean
	Declare Function USB3105A_DEV_GetPhysIdx Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pPhysIdx As UInteger) As Boolean
	Declare Function USB3105A_DEV_SetPhysIdx Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByVal nPhysIdx As UInteger) As Boolean
	Declare Function USB3105A_DEV_GetVersion Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pDllVer As UInteger, ByRef pDriverVer As UInteger, ByRef pFirmwareVer As UInteger) As Boolean
	Declare Function USB3105A_DEV_GetSerialNum Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pSerialNum As UInteger) As Boolean
	Declare Function USB3105A_DEV_GetUserPID Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pUserPID As UInteger) As Boolean
	Declare Function USB3105A_DEV_SetUserPID Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByVal nUserPID As UInteger) As Boolean
	Declare Function USB3105A_DEV_GetPowerMode Lib "USB3105A.dll" (ByVal hDevice As IntPtr, ByRef pPowerMode As UInteger) As Boolean
	''' <summary>
	''' LPStr sends the file name as a null-terminated ANSI string.
	''' </summary>
	Declare Function USB3105A_FILE_Create Lib "USB3105A.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal strFileName As String, ByVal nOptMode As Integer) As IntPtr
	''' <summary>
	''' pDataBuffer is a raw pointer, so the caller must supply unmanaged or pinned memory spanning
	''' nSizeBytes; the UInteger result is the transferred byte count.
	''' </summary>
	Declare Function USB3105A_FILE_Read Lib "USB3105A.dll" (ByVal hFile As IntPtr, ByVal pDataBuffer As IntPtr, ByVal nSizeBytes As UInteger) As UInteger
	Declare Function USB3105A_FILE_Write Lib "USB3105A.dll" (ByVal hFile As IntPtr, ByVal pDataBuffer As IntPtr, ByVal nSizeBytes As UInteger) As UInteger
	Declare Function USB3105A_FILE_GetLength Lib "USB3105A.dll" (ByVal hFile As IntPtr) As ULong
	Declare Function USB3105A_FILE_SetOffset Lib "USB3105A.dll" (ByVal hFile As IntPtr, ByVal nOffsetBytes As Long, ByVal nBaseMode As Integer) As Boolean
	Declare Function USB3105A_FILE_GetDiskFreeBytes Lib "USB3105A.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal strDiskName As String) As ULong
	Declare Function USB3105A_FILE_Release Lib "USB3105A.dll" (ByVal hFile As IntPtr) As Boolean
	Declare Function USB3105A_AUX_kbhit Lib "USB3105A.dll" () As Boolean
	Declare Function USB3105A_AUX_getch Lib "USB3105A.dll" () As Byte
	Declare Function USB3105A_AUX_DelayTime Lib "USB3105A.dll" (ByVal nMicrosecond As UInteger) As Boolean
	''' <summary>
	''' strUnitType is a ByRef Byte, so only the address of one byte reaches the native side.
	''' </summary>
	Declare Function USB3105A_AUX_GetCPUTime Lib "USB3105A.dll" (ByVal nUnitType As Integer, ByRef pRetUnitType As Integer, ByRef strUnitType As Byte) As Double


End Module
