''' <summary>
''' Exercises the USB3105A functions as xUnit facts covering timing, console key input, device
''' enumeration, calibration, device properties and data files. Each fact creates its own handles
''' from logical indexes 0 to 2, and the enumeration fact expects exactly two devices to be found.
''' Conditions are joined with And, which evaluates every call even after an earlier one fails, so
''' writes, releases and output parameters are always filled before the assertion.
''' </summary>
Public Class Tests
	Declare Function dup2 Lib "libc" (fd As Integer, toFd As Integer) As Integer

	<Fact> Sub TimingMeasuresTheDelayInTheUnitAsked()
		Dim unit, auto As Integer, name(3) As Byte
		Dim t = USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_MS, unit, name(0))
		' A delay argument of 20000 must advance the millisecond clock by at least 20.
		Assert.True(USB3105A_AUX_DelayTime(20000) And USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_MS, unit, name(0)) - t >= 20)
		Assert.Equal({USB3105A_UNIT_TYPE_MS, 109, 115, 0}, {unit, name(0), name(1), name(2)})
		' In auto mode the function reports the unit it chose, and the next two lines check that
		' it is the largest unit in which the reading is still at least 1.
		t = USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_AUTO, auto, name(0))
		Assert.InRange(USB3105A_AUX_GetCPUTime(auto, unit, name(0)), Math.Max(t, 1), t * 1.01)
		Assert.True(auto = USB3105A_UNIT_TYPE_D OrElse USB3105A_AUX_GetCPUTime(auto + 1, unit, name(0)) < 1)
	End Sub

	<Fact> Sub KeyboardReadsAWaitingKey()
		Dim keys = New IO.Pipes.AnonymousPipeServerStream()
		keys.WriteByte(107)
		' Standard input is parked on descriptor 99 and replaced by the pipe's read end, so the
		' byte already written is waiting as a key; the Finally block restores it.
		dup2(0, 99)
		dup2(keys.ClientSafePipeHandle.DangerousGetHandle(), 0)
		Try
			Assert.True(USB3105A_AUX_kbhit())
			Assert.Equal(107, CInt(USB3105A_AUX_getch()))
			Assert.False(USB3105A_AUX_kbhit())
		Finally
			dup2(99, 0)
		End Try
	End Sub

	<Fact> Sub FindListsTheDevicesAndWhichAreInUse()
		Dim lgc(2), phys(2), used(2) As Integer, found As UInteger
		USB3105A_DEV_SetPhysIdx(USB3105A_DEV_Create(0), 9)
		Assert.True(USB3105A_DEV_Find(lgc, phys, used, 3, found) And found = 2)
		' Device 0 was created, so its slot reports physical index 9 and in use; the unfilled
		' third logical slot stays 0.
		Assert.Equal({0, 1, 0, 9, 1}, {lgc(0), lgc(1), lgc(2), phys(0), used(0)})
	End Sub

	<Fact> Sub ConfigDialogAnswersOnlyForAnOpenedDevice()
		Assert.True(USB3105A_DEV_ConfigDialog(USB3105A_DEV_Create(0)))
		' Only two devices exist, so logical index 2 and the raw handle 8 both must fail.
		Assert.False(USB3105A_DEV_ConfigDialog(USB3105A_DEV_Create(2)) Or USB3105A_DEV_ConfigDialog(8))
	End Sub

	<Fact> Sub SelfCalibrationMarksAIAndAOCalibrated()
		Dim h = USB3105A_DEV_Create(1), ai, ao As Integer
		Assert.True(USB3105A_AI_SelfCal(h) And USB3105A_AI_IsCaled(h, ai) And USB3105A_AO_IsCaled(h, ao))
		' Self-calibrating AI leaves AO uncalibrated until AO has its own self-calibration.
		Assert.Equal({1, 0}, {ai, ao})
		Assert.True(USB3105A_AO_SelfCal(h) And USB3105A_AO_IsCaled(h, ao) And ao = 1)
	End Sub

	<Fact> Sub PhysicalIndexAndUserPIDStayAsSet()
		Dim h = USB3105A_DEV_Create(1), v, pid As UInteger
		Assert.True(USB3105A_DEV_SetPhysIdx(h, 5) And USB3105A_DEV_GetPhysIdx(h, v) And v = 5)
		Assert.True(USB3105A_DEV_SetUserPID(h, 7) And USB3105A_DEV_GetUserPID(h, pid) And pid = 7)
	End Sub

	<Fact> Sub DeviceInformationComesBack()
		Dim h = USB3105A_DEV_Create(0), dll, drv, fw, power, serial, other As UInteger
		Assert.True(USB3105A_DEV_GetVersion(h, dll, drv, fw) And USB3105A_DEV_GetPowerMode(h, power) And dll * drv * fw * power > 0)
		Assert.True(USB3105A_DEV_GetSerialNum(h, serial) And USB3105A_DEV_GetSerialNum(USB3105A_DEV_Create(1), other) And serial <> other)
	End Sub

	<Fact> Sub DataFileIsReadBackFromAnyOffset()
		Dim path = IO.Path.GetTempFileName(), data = Marshal.StringToHGlobalAnsi("01234567")
		Dim f = USB3105A_FILE_Create(path, USB3105A_FILE_OPTMODE_CREATE_ALWAYS)
		Assert.True(USB3105A_FILE_Write(f, data, 8) = 8 And USB3105A_FILE_Release(f))
		f = USB3105A_FILE_Create(path, USB3105A_FILE_OPTMODE_OPEN_EXISTING)
		' Offset -4 from the end of 8 bytes is position 4, so asking for 5 bytes yields only 4,
		' which overwrite "0123" and leave the last four bytes unchanged.
		Assert.True(USB3105A_FILE_GetLength(f) = 8 And USB3105A_FILE_SetOffset(f, -4, USB3105A_FILE_BASEMODE_END) And USB3105A_FILE_Read(f, data, 5) = 4)
		Assert.Equal("45674567", Marshal.PtrToStringAnsi(data))
	End Sub

	<Fact> Sub DiskFreeBytesAreThoseOfThePathsDisk()
		Dim free = New IO.DriveInfo("/tmp").AvailableFreeSpace
		' The tolerance allows for other processes changing free space between the two reads.
		Assert.InRange(CLng(USB3105A_FILE_GetDiskFreeBytes("/tmp")), free - 99999999, free + 99999999)
		Assert.Equal(0UL, USB3105A_FILE_GetDiskFreeBytes("/tmp/missing/"))
	End Sub

	<Fact> Sub OpenModesKeepTheirRules()
		Dim path = IO.Path.GetTempFileName()
		' The temp file already exists, so create-new must fail.
		Assert.Equal(IntPtr.Zero, USB3105A_FILE_Create(path, USB3105A_FILE_OPTMODE_CREATE_NEW))
		IO.File.Delete(path)
		Assert.Equal(IntPtr.Zero, USB3105A_FILE_Create(path, USB3105A_FILE_OPTMODE_OPEN_EXISTING))
		IO.File.WriteAllText(path, "data")
		' Create-always truncates the existing 4-byte file to length 0.
		Assert.Equal(0UL, USB3105A_FILE_GetLength(USB3105A_FILE_Create(path, USB3105A_FILE_OPTMODE_CREATE_ALWAYS)))
	End Sub
End Class
