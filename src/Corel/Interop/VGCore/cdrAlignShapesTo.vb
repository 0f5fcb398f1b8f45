Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' LastSelected (0) is the value AlignAndDistribute uses when AlignTo is omitted.
	''' </summary>
	<TypeIdentifier("95E23C91-BC5A-49F3-8CD1-1FC515597048", "Corel.Interop.VGCore.cdrAlignShapesTo")>
	Public Enum cdrAlignShapesTo
		cdrAlignShapesToLastSelected = 0
		cdrAlignShapesToEdgeOfPage = 1
		cdrAlignShapesToCenterOfPage = 2
		cdrAlignShapesToGrid = 3
		cdrAlignShapesToPoint = 4
	End Enum

End Namespace
