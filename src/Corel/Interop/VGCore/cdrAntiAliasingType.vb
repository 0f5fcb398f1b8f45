Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Normal (1) is the value ExportBitmap uses when AntiAliasingType is omitted.
	''' </summary>
	<TypeIdentifier("95E23C91-BC5A-49F3-8CD1-1FC515597048", "Corel.Interop.VGCore.cdrAntiAliasingType")>
	Public Enum cdrAntiAliasingType
		cdrNoAntiAliasing = 0
		cdrNormalAntiAliasing = 1
		cdrSupersampling = 2
	End Enum

End Namespace
