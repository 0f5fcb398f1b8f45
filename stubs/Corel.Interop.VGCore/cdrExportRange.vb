' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' CurrentPage is 1, not 0, and it is the value ExportBitmap uses when Range is omitted.
	''' </summary>
	Public Enum cdrExportRange
		cdrAllPages = 0
		cdrCurrentPage = 1
		cdrSelection = 2
	End Enum

End Namespace
