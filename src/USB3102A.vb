''' <summary>
''' Every structure here uses the default sequential layout of Visual Basic structures. Field order,
''' field widths and field count therefore are the binary layout the DLL reads and writes. Dropping
''' a Reserved field, reordering fields or changing a field's width moves every later field. All
''' fields are blittable types (UInteger, Integer, Int64, UInt64, Single, Double, Byte), so a
''' structure passed ByRef is pinned and handed over as a pointer, and whatever the DLL writes
''' appears directly in the caller's variable. Boolean return values of the Declare functions are
''' marshalled as a 4-byte Win32 BOOL, so any nonzero result reads as True. Arrays reach the DLL as
''' a pointer to the first element with no length attached.
''' </summary>
Friend Module USB3102A
    '/***********************************************************************/
    '/* USB3102A Analog Input structure define                              */
    '/***********************************************************************/
#Region "USB3102A Analog Input structure define"
    ''' <summary>
    ''' Three fields in use and three reserved make 24 bytes. This size times sixteen fixes the
    ''' offset of every field after the channel blocks in USB3102A_AI_PARAM.
    ''' </summary>
    Public Structure USB3102A_AI_CH_PARAM
        Public nChannel As UInteger 'Channel index
        Public nSampleRange As UInteger 'Sample range
        Public nRefGround As UInteger 'Reference ground
        Public nReserved0 As UInteger 'Reserved
        Public nReserved1 As UInteger 'Reserved
        Public nReserved2 As UInteger 'Reserved
    End Structure

    ''' <summary>
    ''' Fourteen UIntegers make 56 bytes. The output main-info structure has the same shape.
    ''' </summary>
    Public Structure USB3102A_AI_MAIN_INFO
        Public nChannelCount As UInteger        'Counter of A/D channels
        Public nSampRangeCount As UInteger      'Counter of sample ranges
        Public nSampGainCount As UInteger       'Counter of sample gains
        Public nCouplingCount As UInteger       'Counter of sample couplings
        Public nImpedanceCount As UInteger      'Counter of sample impedances
        Public nDepthOfMemory As UInteger       'Depth of memory
        Public nSampResolution As UInteger      'Resoultion of A/D sampling
        ''' <summary>
        ''' The range 0 to 65535 is 65536 codes, which is 16 bits. That fits the 16-bit Short
        ''' elements used for binary sample arrays.
        ''' </summary>
        Public nSampCodeCount As UInteger       'Code count of A/D sampling (0 ~ 65535)
        Public nTrigLvlResolution As UInteger   'Resoultion of trigger level setting
        ''' <summary>
        ''' The range 0 to 255 is 256 codes, which is an 8-bit trigger level setting.
        ''' </summary>
        Public nTrigLvlCodeCount As UInteger    'Code count of trigger level setting (0 ~ 255)
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Offsets: nSampChanCount at 0, sixteen 24-byte channel blocks up to 388, three UIntegers up
    ''' to 400, and nSampleMode and nSampsPerChan up to 408. That puts fSampleRate at offset 408, a
    ''' multiple of 8, so no padding is inserted, and the whole structure is 488 bytes. Adding or
    ''' removing one 4-byte field before fSampleRate would leave it at 412 and make the runtime pad
    ''' to 416, moving the Double and everything after it.
    ''' </summary>
    Public Structure USB3102A_AI_PARAM
        'Sample channel configure
        Public nSampChanCount As UInteger       'Number of total sample channels
        ''' <summary>
        ''' The sixteen channel blocks are separate fields, not an array, so they sit inline in the
        ''' structure: a plain array field would be a reference, not inline storage. Their number
        ''' equals USB3102A_AI_MAX_CHANNELS, and the two must change together.
        ''' </summary>
        Public CHParam0 As USB3102A_AI_CH_PARAM 'Channel parameter 0
        Public CHParam1 As USB3102A_AI_CH_PARAM 'Channel parameter 1
        Public CHParam2 As USB3102A_AI_CH_PARAM 'Channel parameter 2
        Public CHParam3 As USB3102A_AI_CH_PARAM 'Channel parameter 3
        Public CHParam4 As USB3102A_AI_CH_PARAM 'Channel parameter 4
        Public CHParam5 As USB3102A_AI_CH_PARAM 'Channel parameter 5
        Public CHParam6 As USB3102A_AI_CH_PARAM 'Channel parameter 6
        Public CHParam7 As USB3102A_AI_CH_PARAM 'Channel parameter 7
        Public CHParam8 As USB3102A_AI_CH_PARAM 'Channel parameter 8
        Public CHParam9 As USB3102A_AI_CH_PARAM 'Channel parameter 9
        Public CHParam10 As USB3102A_AI_CH_PARAM 'Channel parameter 10
        Public CHParam11 As USB3102A_AI_CH_PARAM 'Channel parameter 11
        Public CHParam12 As USB3102A_AI_CH_PARAM 'Channel parameter 12
        Public CHParam13 As USB3102A_AI_CH_PARAM 'Channel parameter 13
        Public CHParam14 As USB3102A_AI_CH_PARAM 'Channel parameter 14
        Public CHParam15 As USB3102A_AI_CH_PARAM 'Channel parameter 15
        Public nSampleSignal As UInteger        'Sample signal source
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        'Sample mode configure
        Public nSampleMode As UInteger          'Sample mode: single, finite or continuous
        ''' <summary>
        ''' Read and write arrays carry no length to the DLL, so each must hold at least the
        ''' per-channel count times the number of channels in the task. Example: 4 channels at 1000
        ''' samples per channel need 4000 elements. The count actually transferred comes back in the
        ''' SampsPerChanRead or SampsPerChanWritten argument and can be checked there instead of
        ''' assuming the requested count.
        ''' </summary>
        Public nSampsPerChan As UInteger        'Number of sample count per channel
        ''' <summary>
        ''' This Double sits at offset 408. Any change to the fields before it must keep that offset
        ''' a multiple of 8, or padding is inserted silently.
        ''' </summary>
        Public fSampleRate As Double            'Sample rate
        'Sample clock configure
        Public nClockSource As UInteger         'Clock source: local or external
        ''' <summary>
        ''' Flags are stored as UInteger, not Boolean. A Boolean field would make the structure
        ''' non-blittable, so it would be copied during marshalling instead of pinned.
        ''' </summary>
        Public bClockOutput As UInteger         'Output clock signal to MCLK pin
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        'Sample trigger configure
        Public bDTriggerEn As UInteger          'Digital trigger enable
        ''' <summary>
        ''' Set this from the TRIGDIR constants through CUInt, because the constants are Integer and
        ''' the field is UInteger.
        ''' </summary>
        Public nDTriggerDir As UInteger         'Digital trigger direction: falling or rising
        Public bATriggerEn As UInteger          'Analog trigger enable
        Public nATriggerDir As UInteger         'Analog trigger direction: falling, rising or change
        ''' <summary>
        ''' This holds one of the input channel indices, bounded by USB3102A_AI_MAX_CHANNELS.
        ''' </summary>
        Public nATrigChannel As UInteger        'Analog trigger channel selection
        ''' <summary>
        ''' This is a 4-byte Single, unlike the Double rates. Widening it to Double would both add 4
        ''' bytes of padding before it and grow it by 4, moving every trigger field that follows.
        ''' </summary>
        Public fTriggerLevel As Single          'Analog trigger level
        Public nTriggerSens As UInteger         'Analog trigger sensitivity
        ''' <summary>
        ''' This is counted in samples, not time. At a given fSampleRate the delay is nDelaySamps
        ''' divided by the rate: for example, 500 samples at 10000 Hz is 0.05 s.
        ''' </summary>
        Public nDelaySamps As UInteger          'Posttrigger delay samples
        Public nReserved4 As UInteger           'Reserved
        Public nReserved5 As UInteger           'Reserved
        Public nReserved6 As UInteger           'Reserved
        Public nReserved7 As UInteger           'Reserved
        Public nReserved8 As UInteger           'Reserved
        Public nReserved9 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Three Doubles take 24 bytes and four UIntegers 16, for 40 bytes. The rate bounds are in Hz,
    ''' the same unit as fSampleRate in the parameter structures.
    ''' </summary>
    Public Structure USB3102A_AI_SAMP_RATE_INFO
        Public fMaxRate As Double               'Maximum sample rate (Hz)
        Public fMinRate As Double               'Minimum sample rate (Hz)
        Public fTimerBase As Double             'Timer base for sample rate generation (Hz)
        Public nDivideMode As UInteger          'Divide mode, fTimerBase:bypass, others:divide factor
        Public nRateType As UInteger            'Sample rate type. 0:range, 1:array, 2:fixed
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' The six UIntegers before nSampsPerChanAcquired fill exactly 24 bytes, so the 8-byte counter
    ''' lands on an 8-byte boundary without padding. The total is 80 bytes.
    ''' </summary>
    Public Structure USB3102A_AI_STATUS
        Public bTaskDone As UInteger            'Status, sample aquisition completed or not
        Public bTriggered As UInteger           'Status, sample aquisition triggered or not
        Public nTaskState As UInteger           'Status, sample aquisition task state
        ''' <summary>
        ''' This count is per channel. Multiply it by the number of sampled channels to get array
        ''' elements.
        ''' </summary>
        Public nAvailSampsPerChan As UInteger   'Status, data available after read
        Public nMaxAvailSampsPerChan As UInteger 'Status, maximum data available might be read
        Public nBufSampsPerChan As UInteger     'Status, total bufferd data samples
        ''' <summary>
        ''' An 8-byte counter has room well past the 4294967296 limit of the UInteger fields. At 1
        ''' MHz a 32-bit count would wrap after about 4295 seconds, roughly 71.6 minutes.
        ''' </summary>
        Public nSampsPerChanAcquired As Int64   'Information, number of total acquired samples per channel
        ''' <summary>
        ''' The overflow counters only count. A rise between two status reads means an overflow
        ''' happened in that interval.
        ''' </summary>
        Public nHardOverflowCnt As UInteger     'Information, counter of hardware buffer overflow
        Public nSoftOverflowCnt As UInteger     'Information, counter of software buffer overflow
        Public nInitTaskCnt As UInteger         'Information, the times of initializing task
        Public nReleaseTaskCnt As UInteger      'Information, the times of releasing task
        Public nStartTaskCnt As UInteger        'Information, the times of starting task
        Public nStopTaskCnt As UInteger         'Information, the times of stopping task
        Public nTransRate As UInteger           'Information, transfer rate, byte/s
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        Public nReserved4 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Offsets: nSampleRange and nReserved0 fill 0 to 7, the seven Doubles take 8 to 63, the
    ''' description bytes 64 to 79, then nPolarity at 80, nCodeCount at 84, nMaxCode at 88 and
    ''' nMinCode at 92. With the four reserved fields the total is 112 bytes.
    ''' </summary>
    Public Structure USB3102A_AI_VOLT_RANGE_INFO
        Public nSampleRange As UInteger         'Sample range
        Public nReserved0 As UInteger           'Reserved
        'Volt range description
        Public fMaxVolt As Double               'Maximum voltage
        Public fMinVolt As Double               'Minimum voltage
        Public fAmplitude As Double             'Amplitude
        Public fHalfOfAmp As Double             'Half amplitude
        Public fCodeWidth As Double             'Voltage of each A/D code
        Public fOffsetVolt As Double            'Offset voltage
        Public fOffsetCode As Double            'Offset code
        ''' <summary>
        ''' The sixteen description bytes are separate fields so they stay inline, at offsets 64 to
        ''' 79, after the seven Doubles. Read them in order from strDesc0 to rebuild the
        ''' description. Turning them into a Byte() field would replace the 16 bytes with a
        ''' reference and shift nPolarity and all later fields.
        ''' </summary>
        Public strDesc0 As Byte                 'Description character
        Public strDesc1 As Byte                 'Description character
        Public strDesc2 As Byte                 'Description character
        Public strDesc3 As Byte                 'Description character
        Public strDesc4 As Byte                 'Description character
        Public strDesc5 As Byte                 'Description character
        Public strDesc6 As Byte                 'Description character
        Public strDesc7 As Byte                 'Description character
        Public strDesc8 As Byte                 'Description character
        Public strDesc9 As Byte                 'Description character
        Public strDesc10 As Byte                'Description character
        Public strDesc11 As Byte                'Description character
        Public strDesc12 As Byte                'Description character
        Public strDesc13 As Byte                'Description character
        Public strDesc14 As Byte                'Description character
        Public strDesc15 As Byte                'Description character
        ''' <summary>
        ''' Compare this field with USB3102A_AI_POLAR_BIPOLAR and USB3102A_AI_POLAR_UNIPOLAR, which
        ''' are Integer, so a CUInt is needed under Option Strict On.
        ''' </summary>
        Public nPolarity As UInteger            'Polarity. 0=Bipolar, 1=Unipolar
        'Code range in this voltage range
        Public nCodeCount As UInteger           'Total code count
        ''' <summary>
        ''' nMaxCode and nMinCode are signed Integer while nCodeCount is UInteger, so the smallest
        ''' code can be negative.
        ''' </summary>
        Public nMaxCode As Integer              'Biggest code value
        Public nMinCode As Integer              'Smallest code value
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        Public nReserved4 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' This equals the number of CHParam fields in USB3102A_AI_PARAM, so input channel indices run
    ''' from 0 to 15.
    ''' </summary>
    Public Const USB3102A_AI_MAX_CHANNELS As Integer = 16
    ''' <summary>
    ''' The constants are Integer while nSampleRange and the other mode fields are UInteger. Under
    ''' Option Strict On they need CUInt when assigned. All of these values are zero or positive, so
    ''' that conversion cannot overflow.
    ''' </summary>
    Public Const USB3102A_AI_SAMPRANGE_N10_P10V As Integer = &H0 'Sample range -10 ~ +10V
    Public Const USB3102A_AI_SAMPRANGE_N5_P5V As Integer = &H1 'Sample range -5 ~ +5V
    Public Const USB3102A_AI_SAMPRANGE_N2_P2V As Integer = &H2 'Sample range -2 ~ +2V
    Public Const USB3102A_AI_SAMPRANGE_N1_P1V As Integer = &H3 'Sample range -1 ~ +1V
    Public Const USB3102A_AI_REFGND_RSE As Integer = &H0 'Reference to Ground
    Public Const USB3102A_AI_REFGND_NRSE As Integer = &H1 'Non-reference to Ground
    Public Const USB3102A_AI_REFGND_DIFF As Integer = &H2 'Differential input with reference and non-reference
    Public Const USB3102A_AI_SAMPSIGNAL_AI As Integer = &H0 'Sample signal from analog input
    Public Const USB3102A_AI_SAMPSIGNAL_0V As Integer = &H1 'Sample signal 0V
    Public Const USB3102A_AI_SAMPSIGNAL_4D096V As Integer = &H2 'Sample signal 4.096V
    Public Const USB3102A_AI_SAMPSIGNAL_N4D096V As Integer = &H3 'Sample signal -4.096V
    Public Const USB3102A_AI_SAMPSIGNAL_AO0 As Integer = &H4 'Sample signal analog output channel 0
    Public Const USB3102A_AI_SAMPSIGNAL_NAO0 As Integer = &H5 'Sample signal negative analog output channel 0
    Public Const USB3102A_AI_SAMPSIGNAL_AO1 As Integer = &H6 'Sample signal analog output channel 1
    Public Const USB3102A_AI_SAMPSIGNAL_NAO1 As Integer = &H7 'Sample signal negative analog output channel 1
    ''' <summary>
    ''' Input sample modes define no value 1, while output modes use 1 for hardware-timed
    ''' single-point output. The input and output mode sets do not share every value.
    ''' </summary>
    Public Const USB3102A_AI_SAMPMODE_ONE_DEMAND As Integer = &H0 'Sample single-point with on-demand triggering
    Public Const USB3102A_AI_SAMPMODE_FINITE As Integer = &H2 'Sample finite-point with hardware-timed
    Public Const USB3102A_AI_SAMPMODE_CONTINUOUS As Integer = &H3 'Sample infinite-point with hardware-timed
    Public Const USB3102A_AI_CLKSRC_LOCAL As Integer = &H0 'Clock source from internal local clock
    Public Const USB3102A_AI_CLKSRC_CLKIN As Integer = &H1 'Clock source from external CLKIN
    Public Const USB3102A_AI_TRIGDIR_FALLING As Integer = &H0 'Trigger direction falling edge
    Public Const USB3102A_AI_TRIGDIR_RISING As Integer = &H1 'Trigger direction rising edge
    Public Const USB3102A_AI_TRIGDIR_CHANGE As Integer = &H2 'Trigger direction change (falling & rising edge)

    ''' <summary>
    ''' These values are the ones stored in nPolarity of the voltage-range structures.
    ''' </summary>
    Public Const USB3102A_AI_POLAR_BIPOLAR As Integer = &H0 'Polarity Bipolar
    Public Const USB3102A_AI_POLAR_UNIPOLAR As Integer = &H1 'Polarity unipolar
#End Region '/* USB3102A Analog Input structure define */

    '/***********************************************************************/
    '/* USB3102A Analog Output structure define                             */
    '/***********************************************************************/
#Region "USB3102A Analog Output structure define"
    ''' <summary>
    ''' This is 24 bytes, the same size as the input channel block. Two of them fix the offset of
    ''' nSampleMode in USB3102A_AO_PARAM.
    ''' </summary>
    Public Structure USB3102A_AO_CH_PARAM
        Public bChannelEn As UInteger           'Ouput channel enable
        Public nSampleRange As UInteger         'Sample range
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Fourteen UIntegers make 56 bytes, the same shape as USB3102A_AI_MAIN_INFO.
    ''' </summary>
    Public Structure USB3102A_AO_MAIN_INFO
        Public nChannelCount As UInteger        'Counter of channels
        Public nSampRangeCount As UInteger      'Counter of sample ranges
        Public nSampGainCount As UInteger       'Counter of sample gains
        Public nCouplingCount As UInteger       'Counter of sample couplings
        Public nImpedanceCount As UInteger      'Counter of sample impedances
        Public nDepthOfMemory As UInteger       'Depth of memory
        Public nSampResolution As UInteger      'Resoultion of A/D sampling
        Public nSampCodeCount As UInteger       'Code count of A/D sampling (0 ~ 65535)
        Public nTrigLvlResolution As UInteger   'Resoultion of trigger level setting
        Public nTrigLvlCodeCount As UInteger    'Code count of trigger level setting (0 ~ 255)
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Offsets: two 24-byte channel blocks up to 48, and nSampleMode and nSampsPerChan up to 56.
    ''' That puts fSampleRate at offset 56 with no padding, and the structure totals 120 bytes. The
    ''' same padding rule as in USB3102A_AI_PARAM applies if a field is added before the Double.
    ''' </summary>
    Public Structure USB3102A_AO_PARAM
        'Ouput channel parameter configure
        Public CHParam0 As USB3102A_AO_CH_PARAM 'Channel parameter 0
        Public CHParam1 As USB3102A_AO_CH_PARAM 'Channel parameter 1
        'Output mode and rate configure
        Public nSampleMode As UInteger          'Output mode: single, finite or continuous
        ''' <summary>
        ''' The per-channel count times the number of enabled output channels gives the array length
        ''' needed. Example: both channels at 500 samples each need 1000 elements.
        ''' </summary>
        Public nSampsPerChan As UInteger        'Number of output count per channel
        Public fSampleRate As Double            'Output rate
        'Output clock configure
        Public nClockSource As UInteger         'Clock source: local or external
        Public bClockOutput As UInteger         'Output clock signal to MCLK pin
        Public bRegenModeEn As UInteger         'Regeneration mode. 1 = Enable
        Public nReserved0 As UInteger           'Reserved
        'Output trigger configure
        Public bDTriggerEn As UInteger          'Digital trigger enable
        Public nDTriggerDir As UInteger         'Digital trigger direction: falling or rising
        Public nTriggerSens As UInteger         'Analog trigger sensitivity
        Public nDelaySamps As UInteger          'Posttrigger delay samples
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        Public nReserved4 As UInteger           'Reserved
        Public nReserved5 As UInteger           'Reserved
        Public nReserved6 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Field types and order match USB3102A_AI_SAMP_RATE_INFO exactly, with only the reserved field
    ''' names differing, so both occupy the same 40 bytes.
    ''' </summary>
    Public Structure USB3102A_AO_SAMP_RATE_INFO
        Public fMaxRate As Double               'Maximum sample rate (Hz)
        Public fMinRate As Double               'Minimum sample rate (Hz)
        Public fTimerBase As Double             'Timer base for sample rate generation (Hz)
        Public nDivideMode As UInteger          'Divide mode, fTimerBase:bypass, others:divide factor
        Public nRateType As UInteger            'Sample rate type. 0:range, 1:array, 2:fixed
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' This has the same shape as USB3102A_AI_STATUS, with underflow counters in place of overflow
    ''' counters: 24 bytes of UIntegers, the 8-byte counter at offset 24, and 80 bytes in total.
    ''' </summary>
    Public Structure USB3102A_AO_STATUS
        Public bTaskDone As UInteger            'Status, sample output completed or not
        Public bTriggered As UInteger           'Status, sample output triggered or not
        Public nTaskState As UInteger           'Status, sample output task state
        Public nAvailSampsPerChan As UInteger   'Status, buffer available after write
        Public nMaxAvailSampsPerChan As UInteger 'Status, maximum buffer available might be requested
        Public nBufSampsPerChan As UInteger     'Status, total buffered data samples
        ''' <summary>
        ''' This is UInt64 where the input status uses Int64. Both are 8 bytes, so the offsets match
        ''' those of USB3102A_AI_STATUS.
        ''' </summary>
        Public nSampsPerChanAcquired As UInt64  'Information, number of total output samples per channel
        Public nHardUnderflowCnt As UInteger    'Information, counter of hardware buffer underflow
        Public nSoftUnderflowCnt As UInteger    'Information, counter of software buffer underflow
        Public nInitTaskCnt As UInteger         'Information, the times of initializing task
        Public nReleaseTaskCnt As UInteger      'Information, the times of releasing task
        Public nStartTaskCnt As UInteger        'Information, the times of starting task
        Public nStopTaskCnt As UInteger         'Information, the times of stopping task
        Public nTransRate As UInteger           'Information, transfer rate, byte/s
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        Public nReserved4 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Field types and order match USB3102A_AI_VOLT_RANGE_INFO, so the offsets and the 112-byte
    ''' size are the same.
    ''' </summary>
    Public Structure USB3102A_AO_VOLT_RANGE_INFO
        Public nSampleRange As UInteger         'Sample range
        Public nReserved0 As UInteger           'Reserved
        'Volt range description
        Public fMaxVolt As Double               'Maximum voltage
        Public fMinVolt As Double               'Minimum voltage
        Public fAmplitude As Double             'Amplitude
        Public fHalfOfAmp As Double             'Half amplitude
        Public fCodeWidth As Double             'Voltage of each A/D code
        Public fOffsetVolt As Double            'Offset voltage
        Public fOffsetCode As Double            'Offset code
        Public strDesc0 As Byte                 'Description character
        Public strDesc1 As Byte                 'Description character
        Public strDesc2 As Byte                 'Description character
        Public strDesc3 As Byte                 'Description character
        Public strDesc4 As Byte                 'Description character
        Public strDesc5 As Byte                 'Description character
        Public strDesc6 As Byte                 'Description character
        Public strDesc7 As Byte                 'Description character
        Public strDesc8 As Byte                 'Description character
        Public strDesc9 As Byte                 'Description character
        Public strDesc10 As Byte                'Description character
        Public strDesc11 As Byte                'Description character
        Public strDesc12 As Byte                'Description character
        Public strDesc13 As Byte                'Description character
        Public strDesc14 As Byte                'Description character
        Public strDesc15 As Byte                'Description character
        Public nPolarity As UInteger            'Polarity. 0=Bipolar, 1=Unipolar
        'Code range in this voltage range
        Public nCodeCount As UInteger           'Total code count
        Public nMaxCode As Integer              'Biggest code value
        Public nMinCode As Integer              'Smallest code value
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
        Public nReserved3 As UInteger           'Reserved
        Public nReserved4 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' This equals the two CHParam fields in USB3102A_AO_PARAM, so output channel indices run from
    ''' 0 to 1.
    ''' </summary>
    Public Const USB3102A_AO_MAX_CHANNELS As Integer = 2
    Public Const USB3102A_AO_SAMPRANGE_N10_P10V As Integer = &H0 'Sample range -10 ~ +10V
    Public Const USB3102A_AO_SAMPMODE_ONE_DEMAND As Integer = &H0 'Output single-point wih on-demand triggering
    Public Const USB3102A_AO_SAMPMODE_ONE_HWTIMED As Integer = &H1 'Output single-point wih hardware-timed triggering
    Public Const USB3102A_AO_SAMPMODE_FINITE As Integer = &H2 'Output finite-point with hardware-timed
    Public Const USB3102A_AO_SAMPMODE_CONTINUOUS As Integer = &H3 'Output infinite-point with hardware-timed
    Public Const USB3102A_AO_CLKSRC_LOCAL As Integer = &H0 'Clock source from internal local clock
    Public Const USB3102A_AO_CLKSRC_CLKIN As Integer = &H1 'Clock source from external CLKIN
    Public Const USB3102A_AO_TRIGDIR_FALLING As Integer = &H0 'Trigger direction falling edge
    Public Const USB3102A_AO_TRIGDIR_RISING As Integer = &H1 'Trigger direction rising edge
    Public Const USB3102A_AO_TRIGDIR_CHANGE As Integer = &H2 'Trigger direction change (falling & rising edge)
    Public Const USB3102A_AO_POLAR_BIPOLAR As Integer = &H0 'Polarity Bipolar
    Public Const USB3102A_AO_POLAR_UNIPOLAR As Integer = &H1 'Polarity unipolar
#End Region '/* USB3102A Analog Output structure define */

    '/***********************************************************************/
    '/* USB3102A Counter-Timer structure define                             */
    '/***********************************************************************/
#Region "USB3102A Counter-Timer structure define"
    ''' <summary>
    ''' Six UIntegers make 24 bytes. The counter channel is chosen by a separate argument, not by a
    ''' field here.
    ''' </summary>
    Public Structure USB3102A_CTR_PARAM
        Public nPulseDir As UInteger            'Pulse direction: falling or rising
        Public bInitReset As UInteger           'Initial reset
        Public bFullReset As UInteger           'Full reset
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Pulse direction uses the same numbering as the trigger direction constants: 0 for falling, 1
    ''' for rising and 2 for both edges.
    ''' </summary>
    Public Const USB3102A_CTR_PULSEDIR_FALLING As Integer = &H0 'Pulse direction falling edge
    Public Const USB3102A_CTR_PULSEDIR_RISING As Integer = &H1 'Pulse direction rising edge
    Public Const USB3102A_CTR_PULSEDIR_CHANGE As Integer = &H2 'Pulse direction change (falling & rising edge)
#End Region '/* USB3102A Counter-Timer structure define */

    '/***********************************************************************/
    '/* USB3102A Digital Input/Output structure define                      */
    '/***********************************************************************/
#Region "USB3102A Digital Input/Output structure define"
    ''' <summary>
    ''' The eight output-enable flags are one Byte each, unlike the 4-byte flags in the other
    ''' structures. They fill exactly 8 bytes, so nReserved0 starts at offset 8 without padding, and
    ''' the structure is 20 bytes. Widening the flags would move the reserved fields.
    ''' </summary>
    Public Structure USB3102A_DIO_PARAM
        Public bOutputEn0 As Byte               'Output enable of line 0
        Public bOutputEn1 As Byte               'Output enable of line 1
        Public bOutputEn2 As Byte               'Output enable of line 2
        Public bOutputEn3 As Byte               'Output enable of line 3
        Public bOutputEn4 As Byte               'Output enable of line 4
        Public bOutputEn5 As Byte               'Output enable of line 5
        Public bOutputEn6 As Byte               'Output enable of line 6
        Public bOutputEn7 As Byte               'Output enable of line 7
        Public nReserved0 As UInteger           'Reserved
        Public nReserved1 As UInteger           'Reserved
        Public nReserved2 As UInteger           'Reserved
    End Structure

    ''' <summary>
    ''' Two ports of 8 lines each give 16 digital lines. Port indices run from 0 to 1 and line
    ''' indices from 0 to 7.
    ''' </summary>
    Public Const USB3102A_DIO_MAX_PORTS As Integer = 2
    ''' <summary>
    ''' The line count per port equals the eight bOutputEn fields in USB3102A_DIO_PARAM. A line
    ''' array passed to the DLL carries no length, so it needs at least this many elements.
    ''' </summary>
    Public Const USB3102A_DIO_PORT0_MAX_LINES As Integer = 8
    Public Const USB3102A_DIO_PORT1_MAX_LINES As Integer = 8
#End Region '/* USB3102A Digital Input/Output structure define */

    '/***********************************************************************/
    '/* Define error code for USB3102A                                      */
    '/***********************************************************************/
#Region "Define error code for USB3102A"
    ''' <summary>
    ''' Hex literals with the top bit set are negative when typed as Integer: &amp;HE0000001 is
    ''' -536870911, and the next two follow as -536870910 and -536870909. CUInt on these throws
    ''' OverflowException, so comparing one with a UInteger needs a bit-for-bit reinterpretation,
    ''' not a checked conversion. Declare statements set SetLastError, so Marshal.GetLastWin32Error
    ''' read straight after a False return gives the last error the DLL left, as an Integer of the
    ''' same type as these constants.
    ''' </summary>
    Public Const ERROR_NO_AVAILABLE_SAMPS As Integer = &HE0000001
    Public Const ERROR_TASK_FAIL As Integer = &HE0000002
    Public Const ERROR_RATE_OVER_RANGE As Integer = &HE0000003
#End Region '/* Define error code for USB3102A */

    '/***********************************************************************/
    '/* USB3102A Device Function Prototypes                                 */
    '/***********************************************************************/
#Region "USB3102A Device Function Prototypes"
    '/* Function 01
    ' * Name    : USB3102A_DEV_Create
    ' * Input   : device index and flag
    ' *         : nDeviceIdx - Base zero index for virtual USB3102A index(bUsePhysIdx=0)
    ' *         :          or physical USB3102A index(bUsePhysIdx=1)
    ' *         : bUsePhysIdx - Flag whether create device by physical index or not 
    ' *         :                (0=Not use, 1=By physical index)
    ' * Output  : device handle or zero(failed)
    ' * Purpose : Get instance handle of USB3102A device by index
    ' */
    Public Declare Function USB3102A_DEV_Create Lib "USB3102A.dll" (ByVal nDeviceIdx As UInteger, ByVal bUsePhysIdx As Integer) As IntPtr

    '* Function 02
    '* Name    : USB3102A_DEV_GetCount
    '* Input   : None
    '* Output  : USB3102A device count
    '* Purpose : Get total count of USB3102A device
    '* Others  : Virtual and physical devices are reordered when new device attached(virtual index changes also)
    Public Declare Function USB3102A_DEV_GetCount Lib "USB3102A.dll" () As UInteger

    '* Function 03
    '* Name    : USB3102A_DEV_GetCurrentIdx
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pLgcIdx - Value of current virtual(logical) device index
    '*         : pPhysIdx - Value of current physical device index
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Get current logical and physical index of current USB3102A device
    '* Others  : Virtual and physical devices are reordered when new device attached(virtual index changes also)
    Public Declare Function USB3102A_DEV_GetCurrentIdx Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pLgcIdx As UInteger, ByRef pPhysIdx As UInteger) As Boolean

    '* Function 04
    '* Name    : USB3102A_DEV_GetSpeed
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pSpeed - USB3102A device speed(LowSpeed, FullSpeed, HighSpeed, UpSpeed, etc.)
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Get current speed mode of current USB3102A device
    Public Declare Function USB3102A_DEV_GetSpeed Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pSpeed As UInteger) As Boolean

    '* Function 05
    '* Name    : USB3102A_DEV_Release
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Release current instance handle of USB3102A device
    '* Others  : Purpose of this function is release device handle's resource reference(ex. DLL/Lib/heap).
    '*         : Don't dismiss your USB device when this funcion be called.
    '*         : So don't try to operate USB3102A device after device release called, unless instance of it:
    '*         :   initialed by VxD (Win95/98)
    Public Declare Function USB3102A_DEV_Release Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean
#End Region '/* USB3102A Device Function Prototypes */

    '/***********************************************************************/
    '/* USB3102A Analog Input Function Prototypes                           */
    '/***********************************************************************/
#Region "USB3102A Analog Input Function Prototypes"
    '* Function 06
    '* Name    : USB3102A_AI_InitTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAIParam - Task parameters
    '*         : pSampEvent - Event object handle(Platform specified, set 0 if task based)
    '* Output  : pSampEvent - Event object handle(Platform specified)
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Initial device for sample task, verify and record parameters
    '* Others  : Configure the parameter structure before call this function
    Public Declare Function USB3102A_AI_InitTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIParam As USB3102A_AI_PARAM, ByRef pSampEvent As IntPtr) As Boolean

    '* Function 07
    '* Name    : USB3102A_AI_StartTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Start sample task
    Public Declare Function USB3102A_AI_StartTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 08
    '* Name    : USB3102A_AI_SendSoftTrig
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Send software trigger
    Public Declare Function USB3102A_AI_SendSoftTrig Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 09
    '* Name    : USB3102A_AI_GetStatus
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAIStatus - Sample device status
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Get sample device status
    Public Declare Function USB3102A_AI_GetStatus Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIStatus As USB3102A_AI_STATUS) As Boolean

    '* Function 10
    '* Name    : USB3102A_AI_WaitUntilTaskDone
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : fTimeout - Wait Timeout, unit is second(10=10 seconds)
    '*         :          - Negative value means infinite wait, 0=check immediately
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Wait until sample task done
    Public Declare Function USB3102A_AI_WaitUntilTaskDone Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal fTimeout As Double) As Boolean

    '* Function 11
    '* Name    : USB3102A_AI_ReadAnalog
    '*         : (fAnlgArray, nReadSampsPerChan, pSampsPerChanRead, pAvailSampsPerChan, fTimeout)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : fAnlgArray - Pointer to analog volt array(allocated by caller) for reset 
    '*         : nReadSampsPerChan - Analog samples per channel need to read 
    '*         : fTimeout       - Timeout duration of read operation in second
    '*         :                        (10 = 10 sec, 0 = Non stop)
    '* Output  : pSampsPerChanRead - Pointer to store how many samples per channel read 
    '*         : pAvailSampsPerChan - Pointer to store samples per channel available in buf
    '*         : fAnlgArray - Analog volt array that sample read
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Read analog samples from device buffer into array.
    Public Declare Function USB3102A_AI_ReadAnalog Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal fAnlgArray As Double(), ByVal nReadSampsPerChan As UInteger, ByRef pSampsPerChanRead As UInteger, ByRef pAvailSampsPerChan As UInteger, ByVal fTimeout As Double) As Boolean

    '* Function 12
    '*         : (nBinArray, nReadSampsPerChan, pSampsPerChanRead, pAvailSampsPerChan, fTimeout)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nBinArray - Pointer to analog binary array(allocated by caller) for reset 
    '*         : nReadSampsPerChan - Binary samples per channel need to read 
    '*         : fTimeout       - Timeout duration of read operation in second
    '*         :                        (10 = 10 sec, 0 = Non stop)
    '* Output  : pSampsPerChanRead - Pointer to store how many samples per channel read 
    '*         : pAvailSampsPerChan - Pointer to store samples per channel available in buf
    '*         : nBinArray - Analog binary array that sample read
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Read analog samples from device buffer into array.
    Public Declare Function USB3102A_AI_ReadBinary Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nBinArray As Short(), ByVal nReadSampsPerChan As UInteger, ByRef pSampsPerChanRead As UInteger, ByRef pAvailSampsPerChan As UInteger, ByVal fTimeout As Double) As Boolean

    '* Function 13
    '* Name    : USB3102A_AI_StopTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Stop sample task
    Public Declare Function USB3102A_AI_StopTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 14
    '* Name    : USB3102A_AI_ReleaseTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Release sample task
    '* Others  : Purpose of this function is release all related resource 
    '*         : which reference with the task
    '*         : So don't try to operate the task handle that already be released
    '*         : after release task function called, unless re-initial it
    Public Declare Function USB3102A_AI_ReleaseTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 15
    '* Name    : USB3102A_AI_GetMainInfo
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pMainInfo - Sample main information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve main information of sample
    Public Declare Function USB3102A_AI_GetMainInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pMainInfo As USB3102A_AI_MAIN_INFO) As Boolean

    '* Function 16
    '* Name    : USB3102A_AI_GetVoltRangeInfo
    '*         : (hDevice, nChannel, nSampleRange, pRangeInfo)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index
    '*         : nSampleRange - Sample range index
    '* Output  : pRangeInfo - Device voltage range informaiton 
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve device voltage range info
    Public Declare Function USB3102A_AI_GetVoltRangeInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger, ByVal nSampleRange As UInteger, ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO) As Boolean

    '* Function 17
    '* Name    : USB3102A_AI_GetRateInfo
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pRateInfo - Sample rate information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve sample rate information
    Public Declare Function USB3102A_AI_GetRateInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pRateInfo As USB3102A_AI_SAMP_RATE_INFO) As Boolean

    '* Function 18
    '* Name    : USB3102A_AI_ScaleBinToVolt
    '* Input   : pRangeInfo - Device voltage range informaiton 
    '*         : pGainInfo - Information of sampling gain
    '*         : nBinArray - Pointer to analog binary array
    '*         : nScaleSamps - Needed to do scale samples
    '* Output  : fVoltArray - Pointer to analog volt array
    '*         : pSampsScaled - Pointer to value of samples have done scale
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Scale analog binary to volt data
    Public Declare Function USB3102A_AI_ScaleBinToVolt Lib "USB3102A.dll" (ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO, pGainInfo As IntPtr, ByVal fVoltArray As Double(), ByVal nBinArray As Short(), ByVal nScaleSamps As UInteger, ByRef pSampsScaled As UInteger) As Boolean

    '* Function 19
    '* Name    : USB3102A_AI_ScaleVoltToBin
    '* Input   : pRangeInfo - Device voltage range informaiton. 
    '*         : pGainInfo - Information of sampling gain
    '*         : fVoltArray - Pointer to analog volt array
    '*         : nScaleSamps - Needed to do scale samples
    '* Output  : nBinArray - Pointer to analog binary array
    '*         : pSampsScaled - Pointer to value of samples have done scale
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Scale analog volt to binary data
    Public Declare Function USB3102A_AI_ScaleVoltToBin Lib "USB3102A.dll" (ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO, pGainInfo As IntPtr, ByVal nBinArray As Short(), ByVal fVoltArray As Double(), ByVal nScaleSamps As UInteger, ByRef pSampsScaled As UInteger) As Boolean

    '* Function 20
    '* Name    : USB3102A_AI_VerifyParam
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAIParam - Sample parameter
    '* Output  : pAIParam - Adjusted sample parameter
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Verify and adjust sample parameter.
    '* Others  : Call this function just force parameter adjust.
    '*         : It is no need to call if sample initial call successfully.
    Public Declare Function USB3102A_AI_VerifyParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIParam As USB3102A_AI_PARAM) As Boolean

    '* Function 21
    '* Name    : USB3102A_AI_LoadParam
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAIParam - Device analog input paramter information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Load device analog input paramter information.
    Public Declare Function USB3102A_AI_LoadParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIParam As USB3102A_AI_PARAM) As Boolean

    '* Function 22
    '* Name    : USB3102A_AI_SaveParam
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAIParam - Device analog input paramter information
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Save device analog input paramter information.
    Public Declare Function USB3102A_AI_SaveParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIParam As USB3102A_AI_PARAM) As Boolean

    '* Function 23
    '* Name    : USB3102A_AI_ResetParam
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAIParam - Device analog input paramter information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Restore device analog input paramter information to default.
    Public Declare Function USB3102A_AI_ResetParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAIParam As USB3102A_AI_PARAM) As Boolean
#End Region '/* USB3102A Analog Input Function Prototypes */

    '/***********************************************************************/
    '/* USB3102A Analog Output Function Prototypes                          */
    '/***********************************************************************/
#Region "USB3102A Analog Output Function Prototypes"
    '* Function 24
    '* Name    : USB3102A_AO_InitTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAOParam - Task parameters
    '*         : pSampEvent - Event object handle(Platform specified, set 0 if task based)
    '* Output  : pSampEvent - Event object handle(Platform specified)
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Initial device for sample task, verify and record parameters
    '* Others  : Configure the parameter structure before call this function
    Public Declare Function USB3102A_AO_InitTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOParam As USB3102A_AO_PARAM, ByRef pSampEvent As IntPtr) As Boolean

    '* Function 25
    '* Name    : USB3102A_AO_StartTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Start sample task
    Public Declare Function USB3102A_AO_StartTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 26
    '* Name    : USB3102A_AO_SendSoftTrig
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Send software trigger
    Public Declare Function USB3102A_AO_SendSoftTrig Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 27
    '* Name    : USB3102A_AO_GetStatus
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAOStatus - Sample device status
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Get sample device status
    Public Declare Function USB3102A_AO_GetStatus Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOStatus As USB3102A_AO_STATUS) As Boolean

    '* Function 28
    '* Name    : USB3102A_AO_WaitUntilTaskDone
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : fTimeout - Wait Timeout, unit is second(10=10 seconds)
    '*         :          - Negative value means infinite wait, 0=check immediately
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Wait until sample task done
    Public Declare Function USB3102A_AO_WaitUntilTaskDone Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal fTimeout As Double) As Boolean

    '* Function 29
    '* Name    : USB3102A_AO_WriteAnalog
    '*         : (fAnlgArray, nWriteSampsPerChan, pSampsPerChanWritten, pAvailSampsPerChan, fTimeout)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : fAnlgArray - Pointer to analog volt array(allocated by caller) for writing
    '*         : nWriteSampsPerChan - Analog samples per channel need to write 
    '*         : fTimeout - Timeout duration of sample operation in second
    '*         :                        (10 = 10 sec, 0 = Non stop)
    '* Output  : pSampsPerChanWritten - Pointer to store how many samples per channel written 
    '*         : pAvailSampsPerChan - Pointer to store samples per channel available in buf 
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Write analog sample array into device buffer
    Public Declare Function USB3102A_AO_WriteAnalog Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal fAnlgArray As Double(), ByVal nWriteSampsPerChan As UInteger, ByRef pSampsPerChanWritten As UInteger, ByRef pAvailSampsPerChan As UInteger, ByVal fTimeout As Double) As Boolean

    '* Function 30
    '* Name    : USB3102A_AO_WriteBinary
    '*         : (nBinArray, nWriteSampsPerChan, pSampsPerChanWritten, pAvailSampsPerChan, fTimeout)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nBinArray - Pointer to analog binary array(allocated by caller) for writing
    '*         : nWriteSampsPerChan - Analog samples per channel need to write 
    '*         : fTimeout - Timeout duration of sample operation in second
    '*         :                        (10 = 10 sec, 0 = Non stop)
    '* Output  : pSampsPerChanWritten - Pointer to store how many samples per channel written 
    '*         : pAvailSampsPerChan - Pointer to store samples per channel available in buf 
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Write analog sample array into device buffer
    Public Declare Function USB3102A_AO_WriteBinary Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nBinArray As Short(), ByVal nWriteSampsPerChan As UInteger, ByRef pSampsPerChanWritten As UInteger, ByRef pAvailSampsPerChan As UInteger, ByVal fTimeout As Double) As Boolean

    '* Function 31
    '* Name    : USB3102A_AO_ReadbackAnalog
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : fAnlgArray - Pointer to analog volt array(allocated by caller) for reading back
    '* Output  : fAnlgArray - Array of readbacked analog volt
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Read back analog volt array from device output buffer
    Public Declare Function USB3102A_AO_ReadbackAnalog Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal fAnlgArray As Double()) As Boolean

    '* Function 32
    '* Name    : USB3102A_AO_ReadbackBinary
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nBinArray - Pointer to analog binary array(allocated by caller) for readbacking
    '* Output  : nBinArray - Array of readbacked analog binary
    '*         : A call returns TRUE on success, FALSE on failure.
    '* Purpose : Read back analog binary array from device output buffer
    Public Declare Function USB3102A_AO_ReadbackBinary Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nBinArray As Short()) As Boolean

    '* Function 33
    '* Name    : USB3102A_AO_StopTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Stop sample task
    Public Declare Function USB3102A_AO_StopTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 34
    '* Name    : USB3102A_AO_ReleaseTask
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Release sample task
    '* Others  : Purpose of this function is release all related resource 
    '*         : which reference with the task
    '*         : So don't try to operate the task handle that already be released
    '*         : after release task function called, unless re-initial it
    Public Declare Function USB3102A_AO_ReleaseTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr) As Boolean

    '* Function 35
    '* Name    : USB3102A_AO_GetMainInfo
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pMainInfo - Output parameter information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve main information of sample
    Public Declare Function USB3102A_AO_GetMainInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pMainInfo As USB3102A_AO_MAIN_INFO) As Boolean

    '* Function 36
    '* Name    : USB3102A_AO_GetVoltRangeInfo
    '*         : (hDevice, nChannel, nSampleRange, pRangeInfo)
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index
    '*         : nSampleRange - Sample range index
    '* Output  : pRangeInfo - Device DA voltage range informaiton 
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve device voltage range info
    Public Declare Function USB3102A_AO_GetVoltRangeInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger, ByVal nSampleRange As UInteger, ByRef pRangeInfo As USB3102A_AO_VOLT_RANGE_INFO) As Boolean

    '* Function 37
    '* Name    : USB3102A_AO_GetRateInfo
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pRateInfo - Sample rate information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Retrieve sample rate information
    Public Declare Function USB3102A_AO_GetRateInfo Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pRateInfo As USB3102A_AI_SAMP_RATE_INFO) As Boolean

    '* Function 38
    '* Name    : USB3102A_AO_ScaleBinToVolt
    '* Input   : pRangeInfo - Device voltage range informaiton
    '*         : nBinArray - Pointer to analog binary array
    '*         : nScaleSamps - Needed to do scale samples
    '* Output  : fVoltArray - Pointer to analog volt array
    '*         : pSampsScaled - Pointer to value of samples have done scale
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Scale analog binary to volt data
    Public Declare Function USB3102A_AO_ScaleBinToVolt Lib "USB3102A.dll" (ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO, ByVal fVoltArray As Double(), ByVal nBinArray As Short(), ByVal nScaleSamps As UInteger, ByRef pSampsScaled As UInteger) As Boolean

    '* Function 39
    '* Name    : USB3102A_AO_ScaleVoltToBin
    '* Input   : pRangeInfo - Device voltage range informaiton. Ex. +-0~10V
    '*         : fVoltArray - Pointer to analog volt array
    '*         : nScaleSamps - Needed to do scale samples
    '* Output  : nBinArray - Pointer to analog binary array
    '*         : pSampsScaled - Pointer to value of samples have done scale
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Scale analog volt to binary data
    Public Declare Function USB3102A_AO_ScaleVoltToBin Lib "USB3102A.dll" (ByRef pRangeInfo As USB3102A_AI_VOLT_RANGE_INFO, ByVal nBinArray As Short(), ByVal fVoltArray As Double(), ByVal nScaleSamps As UInteger, ByRef pSampsScaled As UInteger) As Boolean

    '* Function 40
    '* Name    : USB3102A_AO_VerifyParam
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAOParam - Sample parameter
    '* Output  : pAOParam - Adjusted sample parameter
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Verify and adjust sample parameter.
    '* Others  : Call this function just force parameter adjust.
    '*         : It is no need to call if sample initial call successfully.
    Public Declare Function USB3102A_AO_VerifyParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOParam As USB3102A_AO_PARAM) As Boolean

    '* Function 41
    '* Name    : USB3102A_AO_LoadParam
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAOParam - Device analog output paramter information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Load device analog output paramter information.
    Public Declare Function USB3102A_AO_LoadParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOParam As USB3102A_AO_PARAM) As Boolean

    '* Function 42
    '* Name    : USB3102A_AO_SaveParam
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : pAOParam - Device analog output paramter information
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Save device analog output paramter information.
    Public Declare Function USB3102A_AO_SaveParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOParam As USB3102A_AO_PARAM) As Boolean

    '* Function 43
    '* Name    : USB3102A_AO_ResetParam
    '* Input   : hDevice - USB3102A device handle to operate
    '* Output  : pAOParam - Device analog output paramter information
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Restore device analog output paramter information to default.
    Public Declare Function USB3102A_AO_ResetParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByRef pAOParam As USB3102A_AO_PARAM) As Boolean
#End Region '/* USB3102A Analog Output Function Prototypes */

    '/***********************************************************************/
    '/* USB3102A Counter-Timer Function Prototypes                          */
    '/***********************************************************************/
#Region "USB3102A Counter-Timer Function Prototypes"
    '* Function 44
    '* Name    : USB3102A_CTR_InitTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index. 0~1
    '*         : pCTRParam - Counter parameter
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Initial device for counter task, verify and record parameters
    '* Others  : Configure the parameter structure before call this function
    Public Declare Function USB3102A_CTR_InitTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger, ByRef pCTRParam As USB3102A_CTR_PARAM) As Boolean

    '* Function 45
    '* Name    : USB3102A_CTR_StartTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index. 0~1
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Start counter task
    Public Declare Function USB3102A_CTR_StartTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger) As Boolean

    '* Function 46
    '* Name    : USB3102A_CTR_ReadCounter
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index. 0~1
    '* Output  : pCountVal - Value of counter
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Read current count value
    Public Declare Function USB3102A_CTR_ReadCounter Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger, ByRef pCountVal As UInteger) As Boolean

    '* Function 47
    '* Name    : USB3102A_CTR_StopTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index. 0~1
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Stop counter task
    Public Declare Function USB3102A_CTR_StopTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger) As Boolean

    '* Function 48
    '* Name    : USB3102A_CTR_ReleaseTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nChannel - Channel index. 0~1
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Release sample task
    '* Others  : Purpose of this function is release all related resource 
    '*         : which reference with the task
    '*         : So don't try to operate the task handle that already be released
    '*         : after release task function called, unless re-initial it
    Public Declare Function USB3102A_CTR_ReleaseTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nChannel As UInteger) As Boolean
#End Region '/* USB3102A Counter-Timer Function Prototypes */

    '/***********************************************************************/
    '/* USB3102A Digital Input/Output Function Prototypes                   */
    '/***********************************************************************/
#Region "USB3102A Digital Input/Output Function Prototypes"
    '* Function 49
    '* Name    : USB3102A_DIO_InitTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '*         : pDIOParam - Digital I/O parameter
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Initial device for digital I/O task, verify and record parameters
    '* Others  : Configure the parameter structure before call this function
    Public Declare Function USB3102A_DIO_InitTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByRef pDIOParam As USB3102A_DIO_PARAM) As Boolean

    '* Function 50
    '* Name    : USB3102A_DIO_GetParam
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '* Output  : pDIOParam - Digital I/O parameter
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Get digital I/O parameter
    Public Declare Function USB3102A_DIO_GetParam Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByRef pDIOParam As USB3102A_DIO_PARAM) As Boolean

    '* Function 51
    '* Name    : USB3102A_DIO_ReadPort
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '* Output  : pPortData - Value of data that be read
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Read port data
    Public Declare Function USB3102A_DIO_ReadPort Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByRef pPortData As UInteger) As Boolean

    '* Function 52
    '* Name    : USB3102A_DIO_WritePort
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '*         : nPortData - Value of data that want to write
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Write port data
    Public Declare Function USB3102A_DIO_WritePort Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal nPortData As UInteger) As Boolean

    '* Function 53
    '* Name    : USB3102A_DIO_ReadLines
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '* Output  : bLineDataArray - Array of line data that be read
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Read line data
    Public Declare Function USB3102A_DIO_ReadLines Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal bLineDataArray As UInteger()) As Boolean

    '* Function 54
    '* Name    : USB3102A_DIO_WriteLines
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '*         : bLineDataArray - Array of line data that want to be write
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Write line data
    Public Declare Function USB3102A_DIO_WriteLines Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal bLineDataArray As UInteger()) As Boolean

    '* Function 55
    '* Name    : USB3102A_DIO_ReadLine
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '*         : nLine - Line index
    '* Output  : pLineData - Value of line data that be read
    '*         : A call returns TRUE on success, FALSE on failure
    '* Purpose : Read line data
    Public Declare Function USB3102A_DIO_ReadLine Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal nLine As UInteger, ByRef pLineData As UInteger) As Boolean

    '* Function 56
    '* Name    : USB3102A_DIO_WriteLine
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '*         : nLine - Line index
    '*         : bLineData - Value of line data that want to write
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Write line data
    Public Declare Function USB3102A_DIO_WriteLine Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal nLine As UInteger, ByVal bLineData As UInteger) As Boolean

    '* Function 57
    '* Name    : USB3102A_DIO_ReleaseTask
    '* Input   : hDevice - USB3102A device handle to operate
    '*         : nPort - Port index
    '* Output  : A call returns TRUE on success, FALSE on failure
    '* Purpose : Release digital I/O task
    '* Others  : Purpose of this function is release all related resource 
    '*         : which reference with the task
    '*         : So don't try to operate the task handle that already be released
    '*         : after release task function called, unless re-initial it
    Public Declare Function USB3102A_DIO_ReleaseTask Lib "USB3102A.dll" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As Boolean
#End Region '/* USB3102A Digital Input/Output Function Prototypes */

End Module
