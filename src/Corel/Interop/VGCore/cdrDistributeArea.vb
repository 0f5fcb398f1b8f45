Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' ToSelection (0) is the value AlignAndDistribute uses when DistributeArea is omitted.
	''' </summary>
	<TypeIdentifier("95E23C91-BC5A-49F3-8CD1-1FC515597048", "Corel.Interop.VGCore.cdrDistributeArea")>
	Public Enum cdrDistributeArea
		cdrDistributeToSelection = 0
		cdrDistributeToPage = 1
		cdrDistributeToRect = 2
	End Enum

End Namespace
