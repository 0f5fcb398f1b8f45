' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' The centre values are both edges combined: 1 Or 2 = 3, and 4 Or 8 = 12.
	''' </summary>
	Public Enum cdrAlignType
		cdrAlignLeft = 1
		cdrAlignRight = 2
		cdrAlignHCenter = 3
		cdrAlignTop = 4
		cdrAlignBottom = 8
		cdrAlignVCenter = 12
	End Enum

End Namespace
