Imports System.Runtime.InteropServices
Imports System.Text
Imports Xunit
Imports Sys.USB3102A_64

''' <summary>
''' Each test opens card 0 and releases it at the end.
''' </summary>
Public Class AnalogInputTests
    ' Two channels, +/-10 V and +/-2 V, both sampling the 4.096 V reference, 4 samples each.
    Friend Shared Function TwoChannelTask(mode As Integer) As USB3102A_AI_PARAM
        ' Friend so that AnalogOutputTests can reuse it, overriding the mode and sample signal.
        Dim p As New USB3102A_AI_PARAM
        p.nSampChanCount = 2
        p.CHParam0.nChannel = 0
        p.CHParam0.nSampleRange = USB3102A_AI_SAMPRANGE_N10_P10V
        p.CHParam1.nChannel = 1
        p.CHParam1.nSampleRange = USB3102A_AI_SAMPRANGE_N2_P2V
        p.nSampleSignal = USB3102A_AI_SAMPSIGNAL_4D096V
        p.nSampleMode = mode
        p.nSampsPerChan = 4
        p.fSampleRate = 1000
        Return p
    End Function

    ''' <summary>
    ''' Collects the 16 single-byte fields in order and decodes them as ASCII, then drops trailing
    ''' NULs. For example, "+/-1V" uses 5 bytes followed by 11 zeros.
    ''' </summary>
    Private Shared Function Description(r As USB3102A_AI_VOLT_RANGE_INFO) As String
        Dim bytes = {r.strDesc0, r.strDesc1, r.strDesc2, r.strDesc3, r.strDesc4, r.strDesc5, r.strDesc6, r.strDesc7,
                     r.strDesc8, r.strDesc9, r.strDesc10, r.strDesc11, r.strDesc12, r.strDesc13, r.strDesc14, r.strDesc15}
        Return Encoding.ASCII.GetString(bytes).TrimEnd(ChrW(0))
    End Function

    <Fact>
    Public Sub AcquiresInterleavedSamples()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim p = TwoChannelTask(USB3102A_AI_SAMPMODE_FINITE), sampEvent As IntPtr, read, avail As UInt32
        Dim volts(7) As Double, codes(7) As Int16, status As USB3102A_AI_STATUS
        ' StartTask before any InitTask fails with ERROR_TASK_FAIL, so a task must be initialised
        ' before it is started.
        Assert.False(USB3102A_AI_StartTask(hDevice))
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())

        Assert.True(USB3102A_AI_InitTask(hDevice, p, sampEvent))
        Assert.True(USB3102A_AI_StartTask(hDevice))
        Assert.True(USB3102A_AI_GetStatus(hDevice, status))
        ' A FINITE task is already complete right after starting. Status reports it done, with 4
        ' samples per channel waiting, and one init and one start counted.
        Assert.Equal({1UI, 4UI, 1UI, 1UI}, {status.bTaskDone, status.nAvailSampsPerChan, status.nInitTaskCnt, status.nStartTaskCnt})
        Assert.True(USB3102A_AI_WaitUntilTaskDone(hDevice, 1))
        Assert.True(USB3102A_AI_ReadAnalog(hDevice, volts, 4, read, avail, 1))
        Assert.Equal({4UI, 0UI}, {read, avail})
        For i = 0 To 3
            ' Channel 0 (+/-10 V) reads the 4.096 V reference to 3 decimals. Channel 1 (+/-2 V)
            ' clips at the top code 32767, which scales to 32767*4/65536, about 1.99994 V.
            Assert.Equal(4.096, volts(2 * i), 3)
            Assert.Equal(32767 * 4 / 65536, volts(2 * i + 1), 9)
        Next
        ' The finite buffer was fully drained by the previous read, so a second read fails.
        Assert.False(USB3102A_AI_ReadAnalog(hDevice, volts, 4, read, avail, 1))
        Assert.True(USB3102A_AI_StopTask(hDevice))

        ' A CONTINUOUS task has samples whenever it is read.
        Assert.True(USB3102A_AI_InitTask(hDevice, TwoChannelTask(USB3102A_AI_SAMPMODE_CONTINUOUS), sampEvent))
        ' InitTask is called again after StopTask without ReleaseTask, and that is accepted.
        Assert.True(USB3102A_AI_StartTask(hDevice))
        For Each pass In {1, 2}
            Assert.True(USB3102A_AI_ReadBinary(hDevice, codes, 4, read, avail, 1))
            Assert.Equal(4UI, read)
            ' Codes are interleaved, so Take(4) covers two sample pairs. On +/-10 V the reference
            ' gives 4.096/(20/65536), about 13421.8, which rounds to 13422. The +/-2 V channel
            ' clips at 32767.
            Assert.Equal({13422S, 32767S, 13422S, 32767S}, codes.Take(4))
        Next
        ' A CONTINUOUS task never completes, so a wait with timeout 0 returns False.
        Assert.False(USB3102A_AI_WaitUntilTaskDone(hDevice, 0))
        Assert.True(USB3102A_AI_StopTask(hDevice))

        ' With a trigger enabled, a started task waits for the soft trigger.
        p.bDTriggerEn = 1
        ' p is the FINITE parameter set from the first section, now with the trigger enabled.
        Assert.True(USB3102A_AI_InitTask(hDevice, p, sampEvent))
        Assert.True(USB3102A_AI_StartTask(hDevice))
        ' Before the trigger, no samples exist: the read fails with ERROR_NO_AVAILABLE_SAMPS and
        ' reports 0 read.
        Assert.False(USB3102A_AI_ReadAnalog(hDevice, volts, 4, read, avail, 1))
        Assert.Equal(ERROR_NO_AVAILABLE_SAMPS, Marshal.GetLastWin32Error())
        Assert.Equal(0UI, read)
        Assert.True(USB3102A_AI_SendSoftTrig(hDevice))
        Assert.True(USB3102A_AI_ReadAnalog(hDevice, volts, 4, read, avail, 1))
        Assert.Equal(4UI, read)
        Assert.True(USB3102A_AI_StopTask(hDevice))
        Assert.True(USB3102A_AI_ReleaseTask(hDevice))
        ' After ReleaseTask, a new InitTask is needed before the task can start again.
        Assert.False(USB3102A_AI_StartTask(hDevice))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    <Fact>
    Public Sub DescribesRangesAndScales()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim info As USB3102A_AI_MAIN_INFO, rate As USB3102A_AI_SAMP_RATE_INFO, range As USB3102A_AI_VOLT_RANGE_INFO
        Assert.True(USB3102A_AI_GetMainInfo(hDevice, info))
        ' The card has 16 channels, numbered 0 to 15, and 4 ranges, numbered 0 to 3. The failures
        ' checked later test both limits.
        Assert.Equal({16UI, 4UI}, {info.nChannelCount, info.nSampRangeCount})
        Assert.True(USB3102A_AI_GetRateInfo(hDevice, rate))
        Assert.True(rate.fMaxRate > rate.fMinRate AndAlso rate.fMinRate > 0)
        Assert.True(USB3102A_AI_GetVoltRangeInfo(hDevice, 0, USB3102A_AI_SAMPRANGE_N1_P1V, range))
        ' The code width is the range span divided by 65536: for +/-1 V, 2/65536.
        Assert.Equal({1.0, -1.0, 2 / 65536}, {range.fMaxVolt, range.fMinVolt, range.fCodeWidth})
        Assert.Equal("+/-1V", Description(range))
        Assert.True(USB3102A_AI_GetVoltRangeInfo(hDevice, 15, USB3102A_AI_SAMPRANGE_N5_P5V, range))
        Assert.Equal({5.0, -5.0, 10 / 65536}, {range.fMaxVolt, range.fMinVolt, range.fCodeWidth})
        Assert.Equal("+/-5V", Description(range))

        Dim volts = {-4.5, 0, 1.25, 7}, codes(3) As Int16, back(3) As Double, scaled As UInt32
        ' Scaling uses the +/-5 V range fetched for channel 15. The 7 V input exceeds +5 V and
        ' clips to 32767, so only the first three values are compared after the round trip.
        Assert.True(USB3102A_AI_ScaleVoltToBin(range, IntPtr.Zero, codes, volts, 4, scaled))
        Assert.Equal(4UI, scaled)
        Assert.Equal(32767S, codes(3))
        Assert.True(USB3102A_AI_ScaleBinToVolt(range, IntPtr.Zero, back, codes, 4, scaled))
        For i = 0 To 2
            ' Three decimals tolerate quantisation, since one code on +/-5 V is 10/65536, about
            ' 0.00015 V.
            Assert.Equal(volts(i), back(i), 3)
        Next

        Assert.False(USB3102A_AI_GetVoltRangeInfo(hDevice, 0, 4, range))
        Assert.False(USB3102A_AI_GetVoltRangeInfo(hDevice, 16, 0, range))
        ' Only the error left by the second failure, the out-of-range channel, is checked.
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    <Fact>
    Public Sub VerifiesSavesAndResetsParameters()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim rate As USB3102A_AI_SAMP_RATE_INFO, sampEvent As IntPtr, loaded, defaults As USB3102A_AI_PARAM
        Assert.True(USB3102A_AI_GetRateInfo(hDevice, rate))
        Dim p = TwoChannelTask(USB3102A_AI_SAMPMODE_FINITE)
        ' One above the reported maximum rate makes InitTask fail with ERROR_RATE_OVER_RANGE.
        p.fSampleRate = rate.fMaxRate + 1
        Assert.False(USB3102A_AI_InitTask(hDevice, p, sampEvent))
        Assert.Equal(ERROR_RATE_OVER_RANGE, Marshal.GetLastWin32Error())
        p.nSampChanCount = 20
        Assert.False(USB3102A_AI_InitTask(hDevice, p, sampEvent))
        ' Here the rate is still too high as well, yet the error reported is ERROR_TASK_FAIL.
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())

        ' VerifyParam corrects p in place and returns True. The rate is clamped to the maximum and
        ' the channel count from 20 down to 16.
        Assert.True(USB3102A_AI_VerifyParam(hDevice, p))
        Assert.Equal(rate.fMaxRate, p.fSampleRate)
        Assert.Equal(16UI, p.nSampChanCount)
        Assert.True(USB3102A_AI_SaveParam(hDevice, p))
        Assert.True(USB3102A_AI_LoadParam(hDevice, loaded))
        ' A saved parameter set loads back field for field.
        Assert.Equal(p, loaded)

        ' ResetParam returns defaults that differ from the saved set. A later LoadParam yields
        ' those defaults, so the reset also replaces what was saved.
        Assert.True(USB3102A_AI_ResetParam(hDevice, defaults))
        Assert.NotEqual(p, defaults)
        Assert.True(USB3102A_AI_LoadParam(hDevice, loaded))
        Assert.Equal(defaults, loaded)
        Assert.True(USB3102A_AI_InitTask(hDevice, defaults, sampEvent))
        Assert.True(USB3102A_AI_ReleaseTask(hDevice))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub
End Class
