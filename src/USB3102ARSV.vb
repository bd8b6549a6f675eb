Option Explicit On
Option Strict On

Imports System

' Do not modify this item !!!
''' <summary>
''' Declare without Alias binds each function to the DLL export of the same name, so renaming a
''' declaration breaks the lookup at the first call.
''' </summary>
Module USB3102ARSV

 
 '----- USB3102A_Enum.h -----

 'type of file creation or open operation
 Public Const USB3102A_FILE_OPTMODE_CREATE_NEW As Integer = 1     'open a file. the function succeeds only if the file does not exist
 Public Const USB3102A_FILE_OPTMODE_CREATE_ALWAYS As Integer = 2     'open a file and truncate it to zero length (0), if the file already exists, the function overwrites the file, losing the file's previous contents
 Public Const USB3102A_FILE_OPTMODE_OPEN_EXISTING As Integer = 3     'open a file, the function succeeds only if the file exists
 Public Const USB3102A_FILE_OPTMODE_OPEN_ALWAYS As Integer = 4     'open a file. if the file does not exist, the function creates the file

 'type of base-point for the file pointer position
 Public Const USB3102A_FILE_BASEMODE_BEGIN As Integer = 0     'the start of the file
 Public Const USB3102A_FILE_BASEMODE_CURRENT As Integer = 1     'the current value of a file pointer
 Public Const USB3102A_FILE_BASEMODE_END As Integer = 2     'the current end-of-file position

 'type of time interval unit
 Public Const USB3102A_UNIT_TYPE_NS As Integer = 0     'nanosecond
 Public Const USB3102A_UNIT_TYPE_US As Integer = 1     'microsecond
 Public Const USB3102A_UNIT_TYPE_MS As Integer = 2     'millisecond
 Public Const USB3102A_UNIT_TYPE_S As Integer = 3     'second
 Public Const USB3102A_UNIT_TYPE_M As Integer = 4     'minute
 Public Const USB3102A_UNIT_TYPE_H As Integer = 5     'hour
 Public Const USB3102A_UNIT_TYPE_D As Integer = 6     'day
 Public Const USB3102A_UNIT_TYPE_AUTO As Integer = 7     'auto selected

 '----- USB3102A.h -----

 'Prototype Declaration:
 Public Declare Function USB3102A_DEV_ConfigDialog Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean
 ''' <summary>
 ''' Integer arrays are blittable, so the native side writes straight into the caller's arrays
 ''' during the call.
 ''' </summary>
 Public Declare Function USB3102A_DEV_Find Lib "USB3102A.dll" (ByVal bLgcIdxList() As Integer, ByVal bPhysIdxList() As Integer, ByVal bUsedList() As Integer, ByVal nDemandCnt As UInteger, ByRef pFoundCnt As UInteger) As Boolean

 Public Declare Function USB3102A_AI_IsCaled Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pCaled As Integer) As Boolean
 Public Declare Function USB3102A_AI_SelfCal Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

 Public Declare Function USB3102A_AO_IsCaled Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pCaled As Integer) As Boolean
 Public Declare Function USB3102A_AO_SelfCal Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

 Public Declare Function USB3102A_DEV_GetPhysIdx Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pPhysIdx As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_SetPhysIdx Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPhysIdx As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_GetVersion Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pDllVer As UInteger, ByRef pDriverVer As UInteger, ByRef pFirmwareVer As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_GetSerialNum Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pSerialNum As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_GetUserPID Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pUserPID As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_SetUserPID Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nUserPID As UInteger) As Boolean
 Public Declare Function USB3102A_DEV_GetPowerMode Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pPowerMode As UInteger) As Boolean

 ''' <summary>
 ''' nOptMode takes one of the FILE_OPTMODE constants. The returned IntPtr is the handle used by
 ''' the other FILE functions and is passed to FILE_Release when done.
 ''' </summary>
 Public Declare Function USB3102A_FILE_Create Lib "USB3102A.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal strFileName As String, ByVal nOptMode As Integer) As IntPtr
 Public Declare Function USB3102A_FILE_Read Lib "USB3102A.dll" (ByVal hFile As IntPtr, ByVal pDataBuffer As IntPtr, ByVal nSizeBytes As UInteger) As UInteger
 Public Declare Function USB3102A_FILE_Write Lib "USB3102A.dll" (ByVal hFile As IntPtr, ByVal pDataBuffer As IntPtr, ByVal nSizeBytes As UInteger) As UInteger
 Public Declare Function USB3102A_FILE_GetLength Lib "USB3102A.dll" (ByVal hFile As IntPtr) As ULong
 ''' <summary>
 ''' nBaseMode takes one of the FILE_BASEMODE constants. Long and ULong here are 64-bit, matching
 ''' the file length type.
 ''' </summary>
 Public Declare Function USB3102A_FILE_SetOffset Lib "USB3102A.dll" (ByVal hFile As IntPtr, ByVal nOffsetBytes As Long, ByVal nBaseMode As Integer) As Boolean
 Public Declare Function USB3102A_FILE_GetDiskFreeBytes Lib "USB3102A.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal strDiskName As String) As ULong
 Public Declare Function USB3102A_FILE_Release Lib "USB3102A.dll" (ByVal hFile As IntPtr) As Boolean

 Public Declare Function USB3102A_AUX_kbhit Lib "USB3102A.dll" () As Boolean
 Public Declare Function USB3102A_AUX_getch Lib "USB3102A.dll" () As Byte
 ''' <summary>
 ''' The UInteger argument caps one delay at 4,294,967,295 microseconds, about 71.6 minutes.
 ''' </summary>
 Public Declare Function USB3102A_AUX_DelayTime Lib "USB3102A.dll" (ByVal nMicrosecond As UInteger) As Boolean
 ''' <summary>
 ''' nUnitType takes one of the UNIT_TYPE constants, including UNIT_TYPE_AUTO.
 ''' </summary>
 Public Declare Function USB3102A_AUX_GetCPUTime Lib "USB3102A.dll" (ByVal nUnitType As Integer, ByRef pRetUnitType As Integer, ByRef strUnitType As Byte) As Double
 
End Module
