Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Xunit
Imports Sys.USB3102A
Imports Sys.USB3102ARSV

' USB3102ARSV binds USB3102A.dll, so the cards are opened through the module USB3102A.
Public Class USB3102ARSVTests
    <Fact>
    Public Sub FindsAndSetsUpCards()
        Dim hDevice = USB3102A_DEV_Create(0, 0)
        Dim lgc(1), phys(1), used(1) As Integer, found, physIdx, lgcIdx, pid, dllVer, driverVer, firmwareVer As UInteger
        ' Find fills three parallel arrays for up to 2 cards. Card 0 is marked used by the handle
        ' opened above, and card 1 is not.
        Assert.True(USB3102A_DEV_Find(lgc, phys, used, 2, found))
        Assert.Equal(2UI, found)
        Assert.Equal({0, 1, 0, 1, 1, 0}, lgc.Concat(phys).Concat(used))
        ' Physical index 1 already belongs to the other card and is refused; the unused index 5 is
        ' accepted.
        Assert.False(USB3102A_DEV_SetPhysIdx(hDevice, 1))
        Assert.True(USB3102A_DEV_SetPhysIdx(hDevice, 5))
        Assert.True(USB3102A_DEV_Release(hDevice))

        ' With the second argument 1, index 5 selects the card by its new physical index. It keeps
        ' logical index 0.
        hDevice = USB3102A_DEV_Create(5, 1)
        Assert.True(USB3102A_DEV_GetPhysIdx(hDevice, physIdx))
        Assert.Equal(5UI, physIdx)
        Assert.True(USB3102A_DEV_GetCurrentIdx(hDevice, lgcIdx, physIdx))
        Assert.Equal({0UI, 5UI}, {lgcIdx, physIdx})
        Assert.True(USB3102A_DEV_SetUserPID(hDevice, 1234))
        Assert.True(USB3102A_DEV_GetUserPID(hDevice, pid))
        Assert.Equal(1234UI, pid)
        Assert.True(USB3102A_DEV_GetVersion(hDevice, dllVer, driverVer, firmwareVer))
        ' pid is reused as scratch output here; the serial number and power mode are not checked.
        Assert.True(USB3102A_DEV_GetSerialNum(hDevice, pid))
        Assert.True(USB3102A_DEV_GetPowerMode(hDevice, pid))
        Assert.True(USB3102A_DEV_ConfigDialog(hDevice))
        ' The physical index goes back to 0 so later tests in the shared process see the cards as
        ' Find reported them.
        Assert.True(USB3102A_DEV_SetPhysIdx(hDevice, 0))
        Assert.True(USB3102A_DEV_Release(hDevice))
        Assert.False(USB3102A_DEV_ConfigDialog(hDevice))
        Assert.Equal(ERROR_TASK_FAIL, Marshal.GetLastWin32Error())
    End Sub

    <Fact>
    Public Sub SelfCalibrates()
        Dim hDevice = USB3102A_DEV_Create(0, 0), aiCaled, aoCaled As Integer
        Assert.True(USB3102A_AI_IsCaled(hDevice, aiCaled))
        Assert.True(USB3102A_AO_IsCaled(hDevice, aoCaled))
        ' Neither side starts calibrated. AI self-calibration sets only the AI flag, and AO needs
        ' its own call.
        Assert.Equal({0, 0}, {aiCaled, aoCaled})
        Assert.True(USB3102A_AI_SelfCal(hDevice))
        Assert.True(USB3102A_AI_IsCaled(hDevice, aiCaled))
        Assert.True(USB3102A_AO_IsCaled(hDevice, aoCaled))
        Assert.Equal({1, 0}, {aiCaled, aoCaled})
        Assert.True(USB3102A_AO_SelfCal(hDevice))
        Assert.True(USB3102A_AO_IsCaled(hDevice, aoCaled))
        Assert.Equal(1, aoCaled)
        Assert.True(USB3102A_DEV_Release(hDevice))
    End Sub

    <Fact>
    Public Sub WritesAndReadsFiles()
        ' The Finally block frees the 8-byte unmanaged buffer and deletes the folder, file
        ' included.
        Dim folder = Directory.CreateTempSubdirectory().FullName, path = IO.Path.Combine(folder, "data.bin")
        Dim buffer = Marshal.AllocHGlobal(8), bytes(3) As Byte
        Try
            Marshal.Copy(New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, 0, buffer, 8)
            Dim hFile = USB3102A_FILE_Create(path, USB3102A_FILE_OPTMODE_CREATE_ALWAYS)
            Assert.NotEqual(IntPtr.Zero, hFile)
            Assert.Equal(8UI, USB3102A_FILE_Write(hFile, buffer, 8))
            Assert.Equal(8UL, USB3102A_FILE_GetLength(hFile))
            Assert.True(USB3102A_FILE_SetOffset(hFile, 2, USB3102A_FILE_BASEMODE_BEGIN))
            ' From offset 2, a 4-byte read returns file bytes 3 to 6.
            Assert.Equal(4UI, USB3102A_FILE_Read(hFile, buffer, 4))
            Marshal.Copy(buffer, bytes, 0, 4)
            Assert.Equal(New Byte() {3, 4, 5, 6}, bytes)
            Assert.True(USB3102A_FILE_SetOffset(hFile, -1, USB3102A_FILE_BASEMODE_END))
            ' Seeking to 1 byte before the end leaves one byte, so asking for 4 returns 1: the
            ' last byte, 8.
            Assert.Equal(1UI, USB3102A_FILE_Read(hFile, buffer, 4))
            Assert.Equal(8, Marshal.ReadByte(buffer))
            Assert.True(USB3102A_FILE_Release(hFile))

            ' CREATE_NEW on an existing file and OPEN_EXISTING on a missing one both return a zero
            ' handle.
            Assert.Equal(IntPtr.Zero, USB3102A_FILE_Create(path, USB3102A_FILE_OPTMODE_CREATE_NEW))
            Dim missing = IO.Path.Combine(folder, "missing.bin")
            Assert.Equal(IntPtr.Zero, USB3102A_FILE_Create(missing, USB3102A_FILE_OPTMODE_OPEN_EXISTING))
            Assert.True(USB3102A_FILE_GetDiskFreeBytes(folder) > 0UL)
        Finally
            Marshal.FreeHGlobal(buffer)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub DelaysAndReadsTheClock()
        Dim unit As Integer, name(7) As Byte
        ' name(0) is passed so the call fills the 8-byte array with the unit name, padded with
        ' NULs.
        Dim before = USB3102A_AUX_GetCPUTime(USB3102A_UNIT_TYPE_MS, unit, name(0))
        Assert.Equal(USB3102A_UNIT_TYPE_MS, unit)
        Assert.True(USB3102A_AUX_DelayTime(20000))
        ' At least 20 ms must pass across the delay; the upper bound only catches a clock that is
        ' far off.
        Assert.InRange(USB3102A_AUX_GetCPUTime(USB3102A_UNIT_TYPE_MS, unit, name(0)) - before, 20, 10000)
        Assert.Equal("ms", Encoding.ASCII.GetString(name).TrimEnd(ChrW(0)))
        USB3102A_AUX_GetCPUTime(USB3102A_UNIT_TYPE_AUTO, unit, name(0))
        Assert.InRange(unit, USB3102A_UNIT_TYPE_NS, USB3102A_UNIT_TYPE_D)
        ' The test indexes the seven names by the returned unit, so AUTO must report a unit from
        ' NS to D that matches its name.
        Assert.Equal({"ns", "us", "ms", "s", "m", "h", "d"}(unit), Encoding.ASCII.GetString(name).TrimEnd(ChrW(0)))
    End Sub
End Class
