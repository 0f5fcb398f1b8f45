' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	Public Enum cdrCompressionType
		cdrCompressionNone = 0
		cdrCompressionLZW = 1
		cdrCompressionPackBits = 2
		cdrCompressionHuffman = 3
		cdrCompressionCCITT3_1d = 4
		cdrCompressionCCITT3_2d = 5
		cdrCompressionCCITT4 = 6
		cdrCompressionRLE_LW = 7
		''' <summary>
		''' ZIP shares the value 7 with RLE_LW. A value of 7 therefore turns back into only one of
		''' the two names in ToString.
		''' </summary>
		cdrCompressionZIP = 7
		cdrCompressionJPEG = 8
	End Enum

End Namespace
