Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' CurrentPage is 1, not 0, and it is the value ExportBitmap uses when Range is omitted.
	''' </summary>
	<TypeIdentifier("95E23C91-BC5A-49F3-8CD1-1FC515597048", "Corel.Interop.VGCore.cdrExportRange")>
	Public Enum cdrExportRange
		cdrAllPages = 0
		cdrCurrentPage = 1
		cdrSelection = 2
	End Enum

End Namespace
