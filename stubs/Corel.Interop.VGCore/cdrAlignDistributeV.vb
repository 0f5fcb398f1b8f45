' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Top is 1 and Bottom is 2, while the horizontal enum has Right at 1 and Left at 2. Mapping
	''' one axis onto the other by value is therefore not symmetric.
	''' </summary>
	Public Enum cdrAlignDistributeV
		cdrAlignDistributeVNone = 0
		cdrAlignDistributeVAlignTop = 1
		cdrAlignDistributeVAlignBottom = 2
		cdrAlignDistributeVAlignCenter = 3
		cdrAlignDistributeVDistributeTop = 4
		cdrAlignDistributeVDistributeBottom = 5
		cdrAlignDistributeVDistributeCenter = 6
		cdrAlignDistributeVDistributeSpacing = 7
	End Enum

End Namespace
