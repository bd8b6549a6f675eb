Imports System.Runtime.InteropServices
Imports Xunit
Imports Sys.USB3102A_64

''' <summary>
''' Port 0's lines are wired to port 1 and to the counter inputs.
''' </summary>
Public Class CounterDigitalTests
    <Fact>
    Public Sub ReadsAndWritesWiredPorts()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim p0, p1, back As USB3102A_DIO_PARAM, data As UInt32, lines(7) As UInt32
        ' Reading a port before its DIO task is initialised fails.
        Assert.False(USB3102A_DIO_ReadPort(hDevice, 0, data))
        p0.bOutputEn0 = 1 : p0.bOutputEn1 = 1 : p0.bOutputEn2 = 1 : p0.bOutputEn3 = 1
        Assert.True(USB3102A_DIO_InitTask(hDevice, 0, p0))
        Assert.True(USB3102A_DIO_InitTask(hDevice, 1, p1))
        Assert.True(USB3102A_DIO_GetParam(hDevice, 0, back))
        Assert.Equal(p0, back)

        Assert.True(USB3102A_DIO_WritePort(hDevice, 0, &HFF))
        Assert.True(USB3102A_DIO_ReadPort(hDevice, 0, data))
        ' Only the four output-enabled lines respond, so &HFF reads back as &HF, and port 1 sees
        ' the same &HF through the wiring.
        Assert.Equal(&HFUI, data)
        Assert.True(USB3102A_DIO_ReadPort(hDevice, 1, data))
        Assert.Equal(&HFUI, data)
        Assert.True(USB3102A_DIO_WriteLines(hDevice, 0, {0UI, 1UI, 0UI, 1UI, 1UI, 1UI, 1UI, 1UI}))
        Assert.True(USB3102A_DIO_ReadLines(hDevice, 1, lines))
        Assert.Equal({0UI, 1UI, 0UI, 1UI, 0UI, 0UI, 0UI, 0UI}, lines)
        Assert.True(USB3102A_DIO_WriteLine(hDevice, 0, 2, 1))
        Assert.True(USB3102A_DIO_ReadLine(hDevice, 1, 2, data))
        Assert.Equal(1UI, data)

        Assert.False(USB3102A_DIO_WriteLine(hDevice, 0, 4, 1))
        Assert.False(USB3102A_DIO_WriteLine(hDevice, 2, 0, 1))
        Assert.False(USB3102A_DIO_WriteLine(hDevice, 0, 8, 1))
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())
        Assert.True(USB3102A_DIO_ReleaseTask(hDevice, 0))
        Assert.True(USB3102A_DIO_ReleaseTask(hDevice, 1))
        ' Writing to a released port fails.
        Assert.False(USB3102A_DIO_WritePort(hDevice, 0, 0))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    ' Counter n's input is wired to line n of port 0.
    <Fact>
    Public Sub CountsEdgesOfWiredLines()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim dio As New USB3102A_DIO_PARAM, ctr As New USB3102A_CTR_PARAM, counts(1) As UInt32
        dio.bOutputEn0 = 1 : dio.bOutputEn1 = 1
        Assert.True(USB3102A_DIO_InitTask(hDevice, 0, dio))
        ctr.bInitReset = 1
        ctr.nPulseDir = USB3102A_CTR_PULSEDIR_RISING
        Assert.True(USB3102A_CTR_InitTask(hDevice, 0, ctr))
        ctr.nPulseDir = USB3102A_CTR_PULSEDIR_CHANGE
        ' The same struct is reused for counter 1, with only the edge direction changed. Counter 2
        ' is rejected.
        Assert.True(USB3102A_CTR_InitTask(hDevice, 1, ctr))
        Assert.False(USB3102A_CTR_InitTask(hDevice, 2, ctr))
        Assert.True(USB3102A_CTR_StartTask(hDevice, 0))
        Assert.True(USB3102A_CTR_StartTask(hDevice, 1))
        ' Lines start low, so the first write of 0 is not an edge. That leaves 3 rising and 2
        ' falling edges: counter 0 counts 3 and the CHANGE counter counts 3+2=5.
        For i = 1 To 3
            Assert.True(USB3102A_DIO_WritePort(hDevice, 0, 0))
            Assert.True(USB3102A_DIO_WritePort(hDevice, 0, 3))
        Next
        Assert.True(USB3102A_CTR_ReadCounter(hDevice, 0, counts(0)))
        Assert.True(USB3102A_CTR_ReadCounter(hDevice, 1, counts(1)))
        Assert.Equal({3UI, 5UI}, counts)

        ' A stopped counter keeps its value and ignores the next rising edge, so it stays at 3.
        Assert.True(USB3102A_CTR_StopTask(hDevice, 0))
        Assert.True(USB3102A_DIO_WriteLine(hDevice, 0, 0, 0))
        Assert.True(USB3102A_DIO_WriteLine(hDevice, 0, 0, 1))
        Assert.True(USB3102A_CTR_ReadCounter(hDevice, 0, counts(0)))
        Assert.Equal(3UI, counts(0))
        Assert.True(USB3102A_CTR_ReleaseTask(hDevice, 0))
        Assert.True(USB3102A_CTR_ReleaseTask(hDevice, 1))
        ' Reading a released counter fails.
        Assert.False(USB3102A_CTR_ReadCounter(hDevice, 0, counts(0)))
        Assert.True(USB3102A_DIO_ReleaseTask(hDevice, 0))
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub
End Class
