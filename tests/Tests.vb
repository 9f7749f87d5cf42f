Public Class Tests
	Declare Function pipe Lib "libc" (ByVal fds() As Integer) As Integer
	Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
	Declare Function dup2 Lib "libc" (ByVal fd As Integer, ByVal toFd As Integer) As Integer
	Declare Function write Lib "libc" (ByVal fd As Integer, ByRef b As Byte, ByVal n As IntPtr) As IntPtr

	<Fact> Sub TimingMeasuresTheDelayInTheUnitAsked()
		Dim unit As Integer, name(3) As Byte
		Dim t0 = USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_MS, unit, name(0))
		Assert.True(USB3105A_AUX_DelayTime(20000))
		Assert.True(USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_MS, unit, name(0)) - t0 >= 20)
		Assert.Equal(USB3105A_UNIT_TYPE_MS, unit)
		Assert.Equal("ms" & ChrW(0), Text.Encoding.ASCII.GetString(name, 0, 3))
	End Sub

	<Fact> Sub AutoReportsTheLargestUnitAtLeastOne()
		Dim unit, other As Integer, name(3) As Byte
		Dim t = USB3105A_AUX_GetCPUTime(USB3105A_UNIT_TYPE_AUTO, unit, name(0))
		Assert.True(t >= 1)
		Assert.InRange(USB3105A_AUX_GetCPUTime(unit, other, name(0)), t, t * 1.01)
		Assert.True(unit = USB3105A_UNIT_TYPE_D OrElse USB3105A_AUX_GetCPUTime(unit + 1, other, name(0)) < 1)
	End Sub

	<Fact> Sub KeyboardReadsAWaitingKey()
		Dim fds(1) As Integer, saved = dup(0)
		Assert.Equal(0, pipe(fds))
		write(fds(1), AscW("k"), 1)
		dup2(fds(0), 0)
		Try
			Assert.True(USB3105A_AUX_kbhit())
			Assert.Equal(AscW("k"), CInt(USB3105A_AUX_getch()))
			Assert.False(USB3105A_AUX_kbhit())
		Finally
			dup2(saved, 0)
		End Try
	End Sub
End Class
