' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' ToSelection (0) is the value AlignAndDistribute uses when DistributeArea is omitted.
	''' </summary>
	Public Enum cdrDistributeArea
		cdrDistributeToSelection = 0
		cdrDistributeToPage = 1
		cdrDistributeToRect = 2
	End Enum

End Namespace
