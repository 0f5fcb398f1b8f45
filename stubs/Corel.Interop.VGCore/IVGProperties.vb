' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Represents a collection of properties
	''' </summary>
	<ComImport()>
	<Guid("B0580054-9AA4-44FD-9547-4F91EB757AC4")>
	Public Interface IVGProperties
		Inherits System.Collections.IEnumerable

		''' <summary>
		''' The default member is keyed by both Name and ID. The value comes back as a VARIANT, so
		''' callers must convert the returned Object themselves.
		''' </summary>
		<DispId(0)>
		Default Property Item(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal Name As String,
							  <[In]()> ByVal ID As Integer) As <MarshalAs(UnmanagedType.Struct)> Object
	End Interface

End Namespace
