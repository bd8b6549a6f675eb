''' <summary>
''' Declares the native entry points of USB3102A_64.dll, the constants passed into them, and the
''' structures exchanged with them, so .NET code can drive the device's analog input, analog output,
''' counter and digital I/O. A handle from USB3102A_DEV_Create is the first argument of every device
''' call; only the Scale functions and USB3102A_DEV_GetCount take none. Each subsystem takes a
''' parameter structure at InitTask, and the AI and AO tasks are then started, read, written or
''' polled, stopped and released. Structures carry no layout attribute, so VB's default sequential
''' layout applies, and their field order and types must match the native definitions byte for byte.
''' </summary>
Public Module USB3102A_64

    ' #### DEVICES, CHANNELS, PORTS ####
    Public Const USB3102A_AI_MAX_CHANNELS As Int32 = 16
    Public Const USB3102A_AO_MAX_CHANNELS As Int32 = 2
    ''' <summary>
    ''' Two ports of eight lines each; eight lines matches the eight bOutputEn fields of
    ''' USB3102A_DIO_PARAM, which one USB3102A_DIO_InitTask call configures for one port.
    ''' </summary>
    Public Const USB3102A_DIO_MAX_PORTS As Int32 = 2
    Public Const USB3102A_DIO_PORT0_MAX_LINES As Int32 = 8
    Public Const USB3102A_DIO_PORT1_MAX_LINES As Int32 = 8


    ' #### SAMPLE RANGE SETTINGS ####
    Public Const USB3102A_AI_SAMPRANGE_N10_P10V As Int32 = 0
    ''' <summary>
    ''' These codes go into USB3102A_AI_CH_PARAM.nSampleRange and into the nSampleRange argument of
    ''' USB3102A_AI_GetVoltRangeInfo. Fields there are UInt32, so these non-negative Int32 values
    ''' convert without change.
    ''' </summary>
    Public Const USB3102A_AI_SAMPRANGE_N5_P5V As Int32 = 1
    Public Const USB3102A_AI_SAMPRANGE_N2_P2V As Int32 = 2
    Public Const USB3102A_AI_SAMPRANGE_N1_P1V As Int32 = 3


    ' #### REFERENCE GROUND SETTINGS ####
    Public Const USB3102A_AI_REFGND_RSE As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AI_CH_PARAM.nRefGround, set per channel.
    ''' </summary>
    Public Const USB3102A_AI_REFGND_NRSE As Int32 = 1
    Public Const USB3102A_AI_REFGND_DIFF As Int32 = 2


    ' #### SAMPLED SIGNAL ####
    Public Const USB3102A_AI_SAMPSIGNAL_AI As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AI_PARAM.nSampleSignal, one setting for the whole AI task rather than
    ''' per channel.
    ''' </summary>
    Public Const USB3102A_AI_SAMPSIGNAL_0V As Int32 = 1
    Public Const USB3102A_AI_SAMPSIGNAL_4D096V As Int32 = 2
    Public Const USB3102A_AI_SAMPSIGNAL_N4D096V As Int32 = 3
    Public Const USB3102A_AI_SAMPSIGNAL_AO0 As Int32 = 4
    Public Const USB3102A_AI_SAMPSIGNAL_NAO0 As Int32 = 5
    Public Const USB3102A_AI_SAMPSIGNAL_AO1 As Int32 = 6
    Public Const USB3102A_AI_SAMPSIGNAL_NAO1 As Int32 = 7


    ' #### AI SAMPLE MODE SETTINGS ####
    Public Const USB3102A_AI_SAMPMODE_ONE_DEMAND As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AI_PARAM.nSampleMode. No AI constant uses 1, while the AO set below
    ''' defines 1 as USB3102A_AO_SAMPMODE_ONE_HWTIMED.
    ''' </summary>
    Public Const USB3102A_AI_SAMPMODE_FINITE As Int32 = 2
    Public Const USB3102A_AI_SAMPMODE_CONTINUOUS As Int32 = 3


    ' #### AI CLOCK SOURCE SETTINGS ####
    Public Const USB3102A_AI_CLKSRC_LOCAL As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AI_PARAM.nClockSource.
    ''' </summary>
    Public Const USB3102A_AI_CLKSRC_CLKIN As Int32 = 1


    ' #### AI TRIGGER DIRECTION SETTINGS ####
    Public Const USB3102A_AI_TRIGDIR_FALLING As Int32 = 0
    ''' <summary>
    ''' Values for both USB3102A_AI_PARAM.nDTriggerDir and nATriggerDir, which share this one set of
    ''' codes.
    ''' </summary>
    Public Const USB3102A_AI_TRIGDIR_RISING As Int32 = 1
    Public Const USB3102A_AI_TRIGDIR_CHANGE As Int32 = 2

    ' #### SIGNAL POLARITY SETTINGS ####
    Public Const USB3102A_AI_POLAR_BIPOLAR As Int32 = 0
    ''' <summary>
    ''' Same codes that USB3102A_AI_VOLT_RANGE_INFO.nPolarity carries.
    ''' </summary>
    Public Const USB3102A_AI_POLAR_UNIPOLAR As Int32 = 1


    ' #### AO  SAMPLE RANGE SETTINGS ####
    Public Const USB3102A_AO_SAMPRANGE_N10_P10V As Int32 = 0

    ' #### AO SAMPLE MODE SETTINGS ####
    Public Const USB3102A_AO_SAMPMODE_ONE_DEMAND As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AO_PARAM.nSampleMode.
    ''' </summary>
    Public Const USB3102A_AO_SAMPMODE_ONE_HWTIMED As Int32 = 1
    Public Const USB3102A_AO_SAMPMODE_FINITE As Int32 = 2
    Public Const USB3102A_AO_SAMPMODE_CONTINUOUS As Int32 = 3


    ' #### AO CLOCK SOURCE SETTINGS ####
    Public Const USB3102A_AO_CLKSRC_LOCAL As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AO_PARAM.nClockSource.
    ''' </summary>
    Public Const USB3102A_AO_CLKSRC_CLKIN As Int32 = 1


    ' #### AO TRIGGER DIRECTION SETTINGS ####
    Public Const USB3102A_AO_TRIGDIR_FALLING As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_AO_PARAM.nDTriggerDir; the AO parameters have no analog trigger fields.
    ''' </summary>
    Public Const USB3102A_AO_TRIGDIR_RISING As Int32 = 1
    Public Const USB3102A_AO_TRIGDIR_CHANGE As Int32 = 2

    ' #### SIGNAL POLARITY SETTINGS ####
    Public Const USB3102A_AO_POLAR_BIPOLAR As Int32 = 0
    ''' <summary>
    ''' Same codes that USB3102A_AO_VOLT_RANGE_INFO.nPolarity carries.
    ''' </summary>
    Public Const USB3102A_AO_POLAR_UNIPOLAR As Int32 = 1


    ' #### COUNTER PULSE DIRECTION SETTINGS ####
    Public Const USB3102A_CTR_PULSEDIR_FALLING As Int32 = 0
    ''' <summary>
    ''' Values for USB3102A_CTR_PARAM.nPulseDir.
    ''' </summary>
    Public Const USB3102A_CTR_PULSEDIR_RISING As Int32 = 1
    Public Const USB3102A_CTR_PULSEDIR_CHANGE As Int32 = 2


    ' #### ERROR CODES ####
    Public Const ERROR_NO_AVAILABLE_SAMPS As Int32 = &HE0000001
    Public Const ERROR_TASK_FAIL As Int32 = &HE0000002
    Public Const ERROR_RATE_OVER_RANGE As Int32 = &HE0000003


    ' #### FUNCTION FOR DEVICE MANAGEMENT ### 
    Public Declare Function USB3102A_DEV_Create Lib "USB3102A_64.dll" (
        ByVal nDeviceIdx As UInt32,
        ByVal bUsePhysIdx As Int32
        ) As IntPtr

    ''' <summary>
    ''' The IntPtr returned by USB3102A_DEV_Create is the device handle passed as hDevice to every
    ''' call below and given back through USB3102A_DEV_Release.
    ''' </summary>
    Public Declare Function USB3102A_DEV_GetCount Lib "USB3102A_64.dll" (
        ) As UInt32

    ''' <summary>
    ''' Both indices are ByRef, so the native side writes them straight into the caller's variables;
    ''' read them only when the call returns True.
    ''' </summary>
    Public Declare Function USB3102A_DEV_GetCurrentIdx Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pLgcIdx As UInt32,
        ByRef pPhysIdx As UInt32
        ) As Boolean

    ''' <summary>
    ''' The Boolean return of a Declare function is marshaled as a 4-byte Win32 BOOL, so any nonzero
    ''' native result becomes True.
    ''' </summary>
    Public Declare Function USB3102A_DEV_GetSpeed Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pSpeed As UInt32
        ) As Boolean

    ''' <summary>
    ''' Takes the handle from USB3102A_DEV_Create; the handle should not be used once this returns.
    ''' </summary>
    Public Declare Function USB3102A_DEV_Release Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ' #### FUNCTIONS FOR ANALOG INPUT ###
    Public Declare Function USB3102A_AI_InitTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIParam As USB3102A_AI_PARAM,
        ByRef pSampEvent As IntPtr
        ) As Boolean

    'Always have 1 call USB3102A_AI_InitTask BEFORE calling USB3102A_AI_StartTask
    Public Declare Function USB3102A_AI_StartTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Issues the AI trigger from software.
    ''' </summary>
    Public Declare Function USB3102A_AI_SendSoftTrig Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Fills the caller's USB3102A_AI_STATUS by reference; its field order must match the native
    ''' structure, or every field after a mismatch reads shifted.
    ''' </summary>
    Public Declare Function USB3102A_AI_GetStatus Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIStatus As USB3102A_AI_STATUS
        ) As Boolean

    ''' <summary>
    ''' Blocks for up to fTimeout, the same Double type as the read timeouts.
    ''' </summary>
    Public Declare Function USB3102A_AI_WaitUntilTaskDone Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' The Double array is passed as a pointer to its first element and its Length never crosses
    ''' the call, so the caller must allocate it large enough for what nReadSampsPerChan requests
    ''' across the configured channels. The native side writes how many samples it read and how many
    ''' remain through the two ByRef counters.
    ''' </summary>
    Public Declare Function USB3102A_AI_ReadAnalog Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal fAnlgArray As Double(),
        ByVal nReadSampsPerChan As UInt32,
        ByRef pSampsPerChanRead As UInt32,
        ByRef pAvailSampsPerChan As UInt32,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' Same contract as USB3102A_AI_ReadAnalog, but the buffer receives raw Int16 codes, which
    ''' USB3102A_AI_ScaleBinToVolt can later turn into volts.
    ''' </summary>
    Public Declare Function USB3102A_AI_ReadBinary Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nBinArray As Int16(),
        ByVal nReadSampsPerChan As UInt32,
        ByRef pSampsPerChanRead As UInt32,
        ByRef pAvailSampsPerChan As UInt32,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' Stops the running AI task.
    ''' </summary>
    Public Declare Function USB3102A_AI_StopTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Releases the task set up by USB3102A_AI_InitTask.
    ''' </summary>
    Public Declare Function USB3102A_AI_ReleaseTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Fills USB3102A_AI_MAIN_INFO with counts and resolutions read from the device.
    ''' </summary>
    Public Declare Function USB3102A_AI_GetMainInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pMainInfo As USB3102A_AI_MAIN_INFO
        ) As Boolean

    ''' <summary>
    ''' Looks up one channel and one sample range code, filling the USB3102A_AI_VOLT_RANGE_INFO that
    ''' the Scale functions then take.
    ''' </summary>
    Public Declare Function USB3102A_AI_GetVoltRangeInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32,
        ByVal nSampleRange As UInt32,
        ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO
        ) As Boolean

    ''' <summary>
    ''' Fills USB3102A_AI_SAMP_RATE_INFO by reference.
    ''' </summary>
    Public Declare Function USB3102A_AI_GetRateInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pRateInfo As USB3102A_AI_SAMP_RATE_INFO
        ) As Boolean

    ''' <summary>
    ''' Needs no device handle: it works from a range structure filled earlier and two
    ''' caller-allocated arrays of at least nScaleSamps elements. pGainInfo is a raw pointer passed
    ''' through as is, and pSampsScaled receives the count converted.
    ''' </summary>
    Public Declare Function USB3102A_AI_ScaleBinToVolt Lib "USB3102A_64.dll" (
        ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO,
        ByVal pGainInfo As IntPtr,
        ByVal fVoltArray As Double(),
        ByVal nBinArray As Int16(),
        ByVal nScaleSamps As UInt32,
        ByRef pSampsScaled As UInt32
        ) As Boolean

    ''' <summary>
    ''' Inverse of USB3102A_AI_ScaleBinToVolt with the array roles swapped: volts in, Int16 codes
    ''' out.
    ''' </summary>
    Public Declare Function USB3102A_AI_ScaleVoltToBin Lib "USB3102A_64.dll" (
        ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO,
        ByVal pGainInfo As IntPtr,
        ByVal nBinArray As Int16(),
        ByVal fVoltArray As Double(),
        ByVal nScaleSamps As UInt32,
        ByRef pSampsScaled As UInt32
        ) As Boolean

    ''' <summary>
    ''' Checks an AI_PARAM by reference, so the native side may write back into the caller's copy.
    ''' </summary>
    Public Declare Function USB3102A_AI_VerifyParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIParam As USB3102A_AI_PARAM
        ) As Boolean

    ''' <summary>
    ''' Fills the caller's USB3102A_AI_PARAM through ByRef.
    ''' </summary>
    Public Declare Function USB3102A_AI_LoadParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIParam As USB3102A_AI_PARAM
        ) As Boolean

    ''' <summary>
    ''' Passes the caller's USB3102A_AI_PARAM by reference to the device.
    ''' </summary>
    Public Declare Function USB3102A_AI_SaveParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIParam As USB3102A_AI_PARAM
        ) As Boolean

    ''' <summary>
    ''' Passes the USB3102A_AI_PARAM by reference, so it can be overwritten with reset values.
    ''' </summary>
    Public Declare Function USB3102A_AI_ResetParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAIParam As USB3102A_AI_PARAM
        ) As Boolean


    ' #### FUNCTIONS FOR ANALOG OUTPUT ###
    Public Declare Function USB3102A_AO_InitTask Lib "USB3102A_64.dll" (
           ByVal hDevice As IntPtr,
           ByRef pAOParam As USB3102A_AO_PARAM,
           ByRef pSampEvent As IntPtr
           ) As Boolean

    'Always have 1 call USB3102A_AO_InitTask BEFORE calling USB3102A_AO_StartTask
    Public Declare Function USB3102A_AO_StartTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Issues the AO trigger from software.
    ''' </summary>
    Public Declare Function USB3102A_AO_SendSoftTrig Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Fills the caller's USB3102A_AO_STATUS by reference; its layout must match the native one.
    ''' </summary>
    Public Declare Function USB3102A_AO_GetStatus Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAOStatus As USB3102A_AO_STATUS
        ) As Boolean

    ''' <summary>
    ''' Blocks for up to fTimeout.
    ''' </summary>
    Public Declare Function USB3102A_AO_WaitUntilTaskDone Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' The sample array is pinned and passed as a pointer, with no length sent, so it must hold at
    ''' least what nWriteSampsPerChan requests across enabled channels; the two ByRef counters
    ''' report what was written and what room remains.
    ''' </summary>
    Public Declare Function USB3102A_AO_WriteAnalog Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal fAnlgArray As Double(),
        ByVal nWriteSampsPerChan As UInt32,
        ByRef pSampsPerChanWritten As UInt32,
        ByRef pAvailSampsPerChan As UInt32,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' Same contract as USB3102A_AO_WriteAnalog, with raw Int16 codes instead of volts.
    ''' </summary>
    Public Declare Function USB3102A_AO_WriteBinary Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nBinArray As Int16(),
        ByVal nWriteSampsPerChan As UInt32,
        ByRef pSampsPerChanWritten As UInt32,
        ByRef pAvailSampsPerChan As UInt32,
        ByVal fTimeout As Double
        ) As Boolean

    ''' <summary>
    ''' The native side writes into the caller's array with no length passed; size it from
    ''' USB3102A_AO_MAX_CHANNELS.
    ''' </summary>
    Public Declare Function USB3102A_AO_ReadbackAnalog Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal fAnlgArray As Double()
        ) As Boolean

    ''' <summary>
    ''' Binary counterpart of USB3102A_AO_ReadbackAnalog, with the same array sizing rule.
    ''' </summary>
    Public Declare Function USB3102A_AO_ReadbackBinary Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nBinArray As Int16()
        ) As Boolean

    ''' <summary>
    ''' Stops the running AO task.
    ''' </summary>
    Public Declare Function USB3102A_AO_StopTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Releases the task set up by USB3102A_AO_InitTask.
    ''' </summary>
    Public Declare Function USB3102A_AO_ReleaseTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr
        ) As Boolean

    ''' <summary>
    ''' Fills USB3102A_AO_MAIN_INFO by reference.
    ''' </summary>
    Public Declare Function USB3102A_AO_GetMainInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pMainInfo As USB3102A_AO_MAIN_INFO
        ) As Boolean

    ''' <summary>
    ''' Fills the AO range structure for one channel and one range code.
    ''' </summary>
    Public Declare Function USB3102A_AO_GetVoltRangeInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32,
        ByVal nSampleRange As UInt32,
        ByRef pRangeInfo As USB3102A_AO_VOLT_RANGE_INFO
        ) As Boolean

    ''' <summary>
    ''' Takes the AI rate structure, whose fields match USB3102A_AO_SAMP_RATE_INFO in count, type
    ''' and order, so both produce the same 32-byte layout.
    ''' </summary>
    Public Declare Function USB3102A_AO_GetRateInfo Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pRateInfo As USB3102A_AI_SAMP_RATE_INFO
        ) As Boolean

    ''' <summary>
    ''' Typed with the AI range structure, which has the same layout as USB3102A_AO_VOLT_RANGE_INFO
    ''' field for field. Unlike the AI scaling call, it takes no gain pointer.
    ''' </summary>
    Public Declare Function USB3102A_AO_ScaleBinToVolt Lib "USB3102A_64.dll" (
        ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO,
        ByVal fVoltArray As Double(),
        ByVal nBinArray As Int16(),
        ByVal nScaleSamps As UInt32,
        ByRef pSampsScaled As UInt32
        ) As Boolean

    Public Declare Function USB3102A_AO_ScaleVoltToBin Lib "USB3102A_64.dll" (
        ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO,
        ByVal nBinArray As Int16(),
        ByVal fVoltArray As Double(),
        ByVal nScaleSamps As UInt32,
        ByRef pSampsScaled As UInt32
        ) As Boolean

    ''' <summary>
    ''' Checks an AO_PARAM by reference, so the native side may write back into the caller's copy.
    ''' </summary>
    Public Declare Function USB3102A_AO_VerifyParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAOParam As USB3102A_AO_PARAM
        ) As Boolean

    ''' <summary>
    ''' Fills the caller's USB3102A_AO_PARAM through ByRef.
    ''' </summary>
    Public Declare Function USB3102A_AO_LoadParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAOParam As USB3102A_AO_PARAM
        ) As Boolean

    ''' <summary>
    ''' Passes the caller's USB3102A_AO_PARAM by reference to the device.
    ''' </summary>
    Public Declare Function USB3102A_AO_SaveParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAOParam As USB3102A_AO_PARAM
        ) As Boolean

    ''' <summary>
    ''' Passes the USB3102A_AO_PARAM by reference, so it can be overwritten with reset values.
    ''' </summary>
    Public Declare Function USB3102A_AO_ResetParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByRef pAOParam As USB3102A_AO_PARAM
        ) As Boolean


    ' #### FUNCTIONS FOR COUNTER ###
    Public Declare Function USB3102A_CTR_InitTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32,
        ByRef pCTRParam As USB3102A_CTR_PARAM
        ) As Boolean


    ''' <summary>
    ''' Counter calls are addressed per channel, so each channel has its own Init, Start, Stop and
    ''' Release sequence, unlike the single AI and AO tasks.
    ''' </summary>
    Public Declare Function USB3102A_CTR_StartTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32
        ) As Boolean

    ''' <summary>
    ''' The count arrives through ByRef pCountVal as a UInt32.
    ''' </summary>
    Public Declare Function USB3102A_CTR_ReadCounter Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32,
        ByRef pCountVal As UInt32
        ) As Boolean

    ''' <summary>
    ''' Stops counting on the given channel.
    ''' </summary>
    Public Declare Function USB3102A_CTR_StopTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32
        ) As Boolean

    ''' <summary>
    ''' Releases the given counter channel.
    ''' </summary>
    Public Declare Function USB3102A_CTR_ReleaseTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nChannel As UInt32
        ) As Boolean


    ' #### FUNCTIONS FOR DIGITAL IO ###
    Public Declare Function USB3102A_DIO_InitTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByRef pDIOParam As USB3102A_DIO_PARAM
        ) As Boolean

    ''' <summary>
    ''' Reads a port's current configuration back into USB3102A_DIO_PARAM.
    ''' </summary>
    Public Declare Function USB3102A_DIO_GetParam Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByRef pDIOParam As USB3102A_DIO_PARAM
        ) As Boolean

    ''' <summary>
    ''' Whole-port value in one UInt32; with eight lines per port, the port's state fits in the low
    ''' bits.
    ''' </summary>
    Public Declare Function USB3102A_DIO_ReadPort Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByRef pPortData As UInt32
        ) As Boolean

    ''' <summary>
    ''' Takes the port value by value, unlike the ByRef read.
    ''' </summary>
    Public Declare Function USB3102A_DIO_WritePort Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByVal nPortData As UInt32
        ) As Boolean

    ''' <summary>
    ''' One UInt32 element per line, written by the native side; no length is passed, so allocate at
    ''' least the port's line count, which is 8 for either port here.
    ''' </summary>
    Public Declare Function USB3102A_DIO_ReadLines Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByVal bLineDataArray As UInt32()
        ) As Boolean

    ''' <summary>
    ''' Same array rule as USB3102A_DIO_ReadLines, read instead of written by the native side.
    ''' </summary>
    Public Declare Function USB3102A_DIO_WriteLines Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByVal bLineDataArray As UInt32()
        ) As Boolean

    ''' <summary>
    ''' Single-line form; nLine must stay below the port's line-count constant.
    ''' </summary>
    Public Declare Function USB3102A_DIO_ReadLine Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByVal nLine As UInt32,
        ByRef pLineData As UInt32
        ) As Boolean

    ''' <summary>
    ''' Line value passed by value as UInt32.
    ''' </summary>
    Public Declare Function USB3102A_DIO_WriteLine Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32,
        ByVal nLine As UInt32,
        ByVal bLineData As UInt32
        ) As Boolean

    ''' <summary>
    ''' Releases the given DIO port.
    ''' </summary>
    Public Declare Function USB3102A_DIO_ReleaseTask Lib "USB3102A_64.dll" (
        ByVal hDevice As IntPtr,
        ByVal nPort As UInt32
        ) As Boolean

    ' #### STRUCTURES FOR ANALOG INPUT ###
    Public Structure USB3102A_AI_CH_PARAM
        ''' <summary>
        ''' One 24-byte block of six UInt32 fields; the reserved fields must stay in place because
        ''' USB3102A_AI_PARAM embeds sixteen of these back to back.
        ''' </summary>
        Public nChannel As UInt32
        Public nSampleRange As UInt32
        Public nRefGround As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
    End Structure

    ''' <summary>
    ''' Fourteen UInt32 fields, 56 bytes, filled by USB3102A_AI_GetMainInfo.
    ''' </summary>
    Public Structure USB3102A_AI_MAIN_INFO
        Public nChannelCount As UInt32
        Public nSampRangeCount As UInt32
        Public nSampGainCount As UInt32
        Public nCouplingCount As UInt32
        Public nImpedanceCount As UInt32
        Public nDepthOfMemory As UInt32
        Public nSampResolution As UInt32
        Public nSampCodeCount As UInt32
        Public nTrigLvlResolution As UInt32
        Public nTrigLvlCodeCount As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
    End Structure

    ''' <summary>
    ''' Sixteen channel blocks are declared as fields, not an array, so the structure keeps a fixed
    ''' inline size without marshaling attributes. Offsets work out as 4 + 16 × 24 = 388, plus five
    ''' UInt32 fields = 408, so fSampleRate starts on an 8-byte boundary with no padding. The whole
    ''' structure is 488 bytes.
    ''' </summary>
    Public Structure USB3102A_AI_PARAM
        Public nSampChanCount As UInt32
        Public CHParam0 As USB3102A_AI_CH_PARAM
        Public CHParam1 As USB3102A_AI_CH_PARAM
        Public CHParam2 As USB3102A_AI_CH_PARAM
        Public CHParam3 As USB3102A_AI_CH_PARAM
        Public CHParam4 As USB3102A_AI_CH_PARAM
        Public CHParam5 As USB3102A_AI_CH_PARAM
        Public CHParam6 As USB3102A_AI_CH_PARAM
        Public CHParam7 As USB3102A_AI_CH_PARAM
        Public CHParam8 As USB3102A_AI_CH_PARAM
        Public CHParam9 As USB3102A_AI_CH_PARAM
        Public CHParam10 As USB3102A_AI_CH_PARAM
        Public CHParam11 As USB3102A_AI_CH_PARAM
        Public CHParam12 As USB3102A_AI_CH_PARAM
        Public CHParam13 As USB3102A_AI_CH_PARAM
        Public CHParam14 As USB3102A_AI_CH_PARAM
        Public CHParam15 As USB3102A_AI_CH_PARAM
        ''' <summary>
        ''' This field and the nSampleMode and nSampsPerChan fields apply to the whole task, not to
        ''' a channel.
        ''' </summary>
        Public nSampleSignal As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nSampleMode As UInt32
        Public nSampsPerChan As UInt32
        ''' <summary>
        ''' Offset 408; any field added or removed above shifts this Double and everything after it.
        ''' </summary>
        Public fSampleRate As Double
        Public nClockSource As UInt32
        Public bClockOutput As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public bDTriggerEn As UInt32
        Public nDTriggerDir As UInt32
        Public bATriggerEn As UInt32
        Public nATriggerDir As UInt32
        Public nATrigChannel As UInt32
        ''' <summary>
        ''' A 4-byte Single, not a Double; changing its type would move every later field.
        ''' </summary>
        Public fTriggerLevel As Single
        Public nTriggerSens As UInt32
        Public nDelaySamps As UInt32
        Public nReserved4 As UInt32
        Public nReserved5 As UInt32
        Public nReserved6 As UInt32
        Public nReserved7 As UInt32
        Public nReserved8 As UInt32
        Public nReserved9 As UInt32
    End Structure

    ''' <summary>
    ''' 3 × 8 + 4 × 4 = 40 bytes, matching the layout of USB3102A_AO_SAMP_RATE_INFO.
    ''' </summary>
    Public Structure USB3102A_AI_SAMP_RATE_INFO
        Public fMaxRate As Double
        Public fMinRate As Double
        Public fTimerBase As Double
        Public nDivideMode As UInt32
        Public nRateType As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
    End Structure

    ''' <summary>
    ''' Six UInt32 fields take 24 bytes, so the 64-bit counter after them is already 8-byte aligned.
    ''' </summary>
    Public Structure USB3102A_AI_STATUS
        Public bTaskDone As UInt32
        Public bTriggered As UInt32
        Public nTaskState As UInt32
        Public nAvailSampsPerChan As UInt32
        Public nMaxAvailSampsPerChan As UInt32
        Public nBufSampsPerChan As UInt32
        ''' <summary>
        ''' Signed Int64 here, while the AO status uses UInt64 at the same offset.
        ''' </summary>
        Public nSampsPerChanAcquired As Int64
        Public nHardOverflowCnt As UInt32
        Public nSoftOverflowCnt As UInt32
        Public nInitTaskCnt As UInt32
        Public nReleaseTaskCnt As UInt32
        Public nStartTaskCnt As UInt32
        Public nStopTaskCnt As UInt32
        Public nTransRate As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public nReserved4 As UInt32
    End Structure

    ''' <summary>
    ''' Filled by USB3102A_AI_GetVoltRangeInfo and read by both Scale functions. Its size works out
    ''' as 8 + 7 × 8 + 16 + 8 × 4 = 112 bytes.
    ''' </summary>
    Public Structure USB3102A_AI_VOLT_RANGE_INFO
        Public nSampleRange As UInt32
        ''' <summary>
        ''' Fills bytes 4 to 7, so fMaxVolt starts at offset 8.
        ''' </summary>
        Public nReserved0 As UInt32
        Public fMaxVolt As Double
        Public fMinVolt As Double
        Public fAmplitude As Double
        Public fHalfOfAmp As Double
        Public fCodeWidth As Double
        Public fOffsetVolt As Double
        Public fOffsetCode As Double
        ''' <summary>
        ''' Sixteen consecutive single-byte fields occupy 16 inline bytes, offsets 64 to 79; to use
        ''' them as one buffer, read them in order strDesc0 to strDesc15.
        ''' </summary>
        Public strDesc0 As Byte
        Public strDesc1 As Byte
        Public strDesc2 As Byte
        Public strDesc3 As Byte
        Public strDesc4 As Byte
        Public strDesc5 As Byte
        Public strDesc6 As Byte
        Public strDesc7 As Byte
        Public strDesc8 As Byte
        Public strDesc9 As Byte
        Public strDesc10 As Byte
        Public strDesc11 As Byte
        Public strDesc12 As Byte
        Public strDesc13 As Byte
        Public strDesc14 As Byte
        Public strDesc15 As Byte
        ''' <summary>
        ''' Offset 80, directly after the sixteen bytes, which is 4-byte aligned with no padding.
        ''' </summary>
        Public nPolarity As UInt32
        Public nCodeCount As UInt32
        Public nMaxCode As Int32
        Public nMinCode As Int32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public nReserved4 As UInt32
    End Structure

    ' #### STRUCTURES FOR ANALOG OUTPUT ###
    Public Structure USB3102A_AO_CH_PARAM
        ''' <summary>
        ''' 24 bytes like the AI channel block; USB3102A_AO_PARAM embeds two of these.
        ''' </summary>
        Public bChannelEn As UInt32
        Public nSampleRange As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
    End Structure

    ''' <summary>
    ''' Same 56-byte layout as USB3102A_AI_MAIN_INFO.
    ''' </summary>
    Public Structure USB3102A_AO_MAIN_INFO
        Public nChannelCount As UInt32
        Public nSampRangeCount As UInt32
        Public nSampGainCount As UInt32
        Public nCouplingCount As UInt32
        Public nImpedanceCount As UInt32
        Public nDepthOfMemory As UInt32
        Public nSampResolution As UInt32
        Public nSampCodeCount As UInt32
        Public nTrigLvlResolution As UInt32
        Public nTrigLvlCodeCount As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
    End Structure

    ''' <summary>
    ''' Two 24-byte channel blocks plus two UInt32 fields put fSampleRate at offset 56, 8-byte
    ''' aligned; the total is 120 bytes.
    ''' </summary>
    Public Structure USB3102A_AO_PARAM
        Public CHParam0 As USB3102A_AO_CH_PARAM
        Public CHParam1 As USB3102A_AO_CH_PARAM
        Public nSampleMode As UInt32
        Public nSampsPerChan As UInt32
        ''' <summary>
        ''' Offset 56; keep the fields above unchanged or this Double moves.
        ''' </summary>
        Public fSampleRate As Double
        Public nClockSource As UInt32
        Public bClockOutput As UInt32
        Public bRegenModeEn As UInt32
        Public nReserved0 As UInt32
        Public bDTriggerEn As UInt32
        Public nDTriggerDir As UInt32
        Public nTriggerSens As UInt32
        Public nDelaySamps As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public nReserved4 As UInt32
        Public nReserved5 As UInt32
        Public nReserved6 As UInt32
    End Structure

    ''' <summary>
    ''' 40 bytes, the same layout as USB3102A_AI_SAMP_RATE_INFO.
    ''' </summary>
    Public Structure USB3102A_AO_SAMP_RATE_INFO
        Public fMaxRate As Double
        Public fMinRate As Double
        Public fTimerBase As Double
        Public nDivideMode As UInt32
        Public nRateType As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
    End Structure

    ''' <summary>
    ''' Same shape as the AI status: 24 bytes of UInt32 fields before an 8-byte-aligned 64-bit
    ''' counter.
    ''' </summary>
    Public Structure USB3102A_AO_STATUS
        Public bTaskDone As UInt32
        Public bTriggered As UInt32
        Public nTaskState As UInt32
        Public nAvailSampsPerChan As UInt32
        Public nMaxAvailSampsPerChan As UInt32
        Public nBufSampsPerChan As UInt32
        ''' <summary>
        ''' Unsigned here, unlike the Int64 in the AI status.
        ''' </summary>
        Public nSampsPerChanAcquired As UInt64
        Public nHardUnderflowCnt As UInt32
        Public nSoftUnderflowCnt As UInt32
        Public nInitTaskCnt As UInt32
        Public nReleaseTaskCnt As UInt32
        Public nStartTaskCnt As UInt32
        Public nStopTaskCnt As UInt32
        Public nTransRate As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public nReserved4 As UInt32
    End Structure

    ''' <summary>
    ''' 112 bytes, field for field the same as USB3102A_AI_VOLT_RANGE_INFO.
    ''' </summary>
    Public Structure USB3102A_AO_VOLT_RANGE_INFO
        Public nSampleRange As UInt32
        Public nReserved0 As UInt32
        Public fMaxVolt As Double
        Public fMinVolt As Double
        Public fAmplitude As Double
        Public fHalfOfAmp As Double
        Public fCodeWidth As Double
        Public fOffsetVolt As Double
        Public fOffsetCode As Double
        Public strDesc0 As Byte
        Public strDesc1 As Byte
        Public strDesc2 As Byte
        Public strDesc3 As Byte
        Public strDesc4 As Byte
        Public strDesc5 As Byte
        Public strDesc6 As Byte
        Public strDesc7 As Byte
        Public strDesc8 As Byte
        Public strDesc9 As Byte
        Public strDesc10 As Byte
        Public strDesc11 As Byte
        Public strDesc12 As Byte
        Public strDesc13 As Byte
        Public strDesc14 As Byte
        Public strDesc15 As Byte
        Public nPolarity As UInt32
        Public nCodeCount As UInt32
        Public nMaxCode As Int32
        Public nMinCode As Int32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
        Public nReserved3 As UInt32
        Public nReserved4 As UInt32
    End Structure

    ' #### STRUCTURES FOR COUNTER ###
    Public Structure USB3102A_CTR_PARAM
        ''' <summary>
        ''' Takes a USB3102A_CTR_PULSEDIR_ value; six UInt32 fields, 24 bytes.
        ''' </summary>
        Public nPulseDir As UInt32
        Public bInitReset As UInt32
        Public bFullReset As UInt32
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
    End Structure

    ' #### STRUCTURES FOR DIGITAL IO ###
    Public Structure USB3102A_DIO_PARAM
        ''' <summary>
        ''' One byte per line, eight bytes for the eight lines of a port, so the first UInt32 after
        ''' them lands at offset 8 with no padding.
        ''' </summary>
        Public bOutputEn0 As Byte
        Public bOutputEn1 As Byte
        Public bOutputEn2 As Byte
        Public bOutputEn3 As Byte
        Public bOutputEn4 As Byte
        Public bOutputEn5 As Byte
        Public bOutputEn6 As Byte
        Public bOutputEn7 As Byte
        ''' <summary>
        ''' The three trailing UInt32 fields bring the structure to 20 bytes.
        ''' </summary>
        Public nReserved0 As UInt32
        Public nReserved1 As UInt32
        Public nReserved2 As UInt32
    End Structure

End Module
