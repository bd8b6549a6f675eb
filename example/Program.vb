Imports System.Runtime.InteropServices
Imports Sys.USB3102A_64

' Writes the volts given on the command line to AO0 and AO1, then samples AO0 on two AI channels.
Module Program
    ''' <summary>
    ''' Returns the process exit code: 0 when every device call succeeds, 1 from Failed at the first
    ''' call that returns False. Up to two arguments replace the defaults 2.5 and -1.25 V. Extra
    ''' arguments are ignored, and Val turns text with no leading number into 0.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim volts = {2.5, -1.25}
        For i = 0 To Math.Min(args.Length, 2) - 1
            volts(i) = Val(args(i))
        Next
        Console.WriteLine($"{USB3102A_DEV_GetCount()} card(s) found")
        ' A zero handle means card 0 could not be opened. The tests show the same result for an
        ' index past the card count.
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        If hDevice = IntPtr.Zero Then Return Failed("DEV_Create")

        Dim ao As New USB3102A_AO_PARAM, sampEvent As IntPtr, written, read, avail As UInt32
        ao.CHParam0.bChannelEn = 1
        ao.CHParam1.bChannelEn = 1
        ' The AO task is never started. In ONE_DEMAND mode, WriteAnalog moves the outputs as soon
        ' as InitTask has run.
        ao.nSampleMode = USB3102A_AO_SAMPMODE_ONE_DEMAND
        If Not USB3102A_AO_InitTask(hDevice, ao, sampEvent) Then Return Failed("AO_InitTask")
        ' volts holds one interleaved sample per channel: AO0 first, then AO1.
        If Not USB3102A_AO_WriteAnalog(hDevice, volts, 1, written, avail, 1) Then Return Failed("AO_WriteAnalog")
        Console.WriteLine($"AO0 = {volts(0)} V, AO1 = {volts(1)} V")

        Dim ai As New USB3102A_AI_PARAM, samples(7) As Double
        ai.nSampChanCount = 2
        ai.CHParam0.nChannel = 0
        ai.CHParam0.nSampleRange = USB3102A_AI_SAMPRANGE_N10_P10V
        ai.CHParam1.nChannel = 1
        ai.CHParam1.nSampleRange = USB3102A_AI_SAMPRANGE_N1_P1V
        ' Both AI channels sample the AO0 output internally rather than an input pin. AI1's +/-1 V
        ' range therefore tops out near 1 V when AO0 is set to the default 2.5 V.
        ai.nSampleSignal = USB3102A_AI_SAMPSIGNAL_AO0
        ai.nSampleMode = USB3102A_AI_SAMPMODE_FINITE
        ai.nSampsPerChan = 4
        ai.fSampleRate = 1000
        If Not USB3102A_AI_InitTask(hDevice, ai, sampEvent) Then Return Failed("AI_InitTask")
        If Not USB3102A_AI_StartTask(hDevice) Then Return Failed("AI_StartTask")
        ' samples(7) holds 4 samples per channel, interleaved. Index 2*i is AI0 and 2*i+1 is AI1,
        ' and read counts samples per channel.
        If Not USB3102A_AI_ReadAnalog(hDevice, samples, 4, read, avail, 1) Then Return Failed("AI_ReadAnalog")
        For i = 0 To CInt(read) - 1
            Console.WriteLine($"sample {i}: AI0 (+/-10 V) {samples(2 * i):F4} V, AI1 (+/-1 V) {samples(2 * i + 1):F4} V")
        Next

        ' Teardown runs in reverse order of setup: stop AI, release both tasks, then the device.
        ' The return values are not checked.
        USB3102A_AI_StopTask(hDevice)
        USB3102A_AI_ReleaseTask(hDevice)
        USB3102A_AO_ReleaseTask(hDevice)
        USB3102A_DEV_Release(hDevice)
        Return 0
    End Function

    ''' <summary>
    ''' Prints the code that the failing call left as the last Win32 error, as 8 hex digits, and
    ''' returns exit code 1.
    ''' </summary>
    Private Function Failed(name As String) As Integer
        Console.Error.WriteLine($"USB3102A_{name} failed: error &H{Marshal.GetLastWin32Error():X8}")
        Return 1
    End Function
End Module
