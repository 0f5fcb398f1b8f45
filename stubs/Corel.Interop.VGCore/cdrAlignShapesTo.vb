' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' LastSelected (0) is the value AlignAndDistribute uses when AlignTo is omitted.
	''' </summary>
	Public Enum cdrAlignShapesTo
		cdrAlignShapesToLastSelected = 0
		cdrAlignShapesToEdgeOfPage = 1
		cdrAlignShapesToCenterOfPage = 2
		cdrAlignShapesToGrid = 3
		cdrAlignShapesToPoint = 4
	End Enum

End Namespace
