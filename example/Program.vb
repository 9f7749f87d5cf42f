''' <summary>
''' Finds up to eight devices, opens the first, self-calibrates its analog input, and prints the
''' device count, serial number and calibration flag.
''' </summary>
Module Program
	Sub Main()
		Dim lgc(7), phys(7), used(7), caled As Integer, found, serial As UInteger
		USB3105A_DEV_Find(lgc, phys, used, 8, found)
		Dim h = USB3105A_DEV_Create(lgc(0))
		USB3105A_AI_SelfCal(h)
		USB3105A_DEV_GetSerialNum(h, serial)
		USB3105A_AI_IsCaled(h, caled)
		Console.WriteLine($"Found {found}; the first: serial number {serial}, AI calibrated {caled}")
	End Sub
End Module
