' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Normal (1) is the value ExportBitmap uses when AntiAliasingType is omitted.
	''' </summary>
	Public Enum cdrAntiAliasingType
		cdrNoAntiAliasing = 0
		cdrNormalAntiAliasing = 1
		cdrSupersampling = 2
	End Enum

End Namespace
