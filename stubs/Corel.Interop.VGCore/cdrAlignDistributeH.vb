' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices


Namespace Corel.Interop.VGCore

	''' <summary>
	''' 0 is None, 1 to 3 align and 4 to 7 distribute. The numbers go to the application unchanged,
	''' so they must not be renumbered.
	''' </summary>
	Public Enum cdrAlignDistributeH
		cdrAlignDistributeHNone = 0
		cdrAlignDistributeHAlignRight = 1
		cdrAlignDistributeHAlignLeft = 2
		cdrAlignDistributeHAlignCenter = 3
		cdrAlignDistributeHDistributeRight = 4
		cdrAlignDistributeHDistributeLeft = 5
		cdrAlignDistributeHDistributeCenter = 6
		cdrAlignDistributeHDistributeSpacing = 7
	End Enum

End Namespace
