' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Represents a collection of Shape objects
	''' </summary>
	<ComImport()>
	<Guid("B058005E-9AA4-44FD-9547-4F91EB757AC4")>
	Public Interface IVGShapeRange
		Inherits System.Collections.IEnumerable

		''' <summary>
		''' This stub omits members that the host's ShapeRange offers, such as Count, so code
		''' written against it sees only the indexer and the operations listed.
		''' </summary>
		<DispId(0)>
		Default ReadOnly Property Item(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal IndexOrName As Object) As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743824)>
		Sub Move(<[In]()> ByVal DeltaX As Double, <[In]()> ByVal DeltaY As Double)

		<DispId(1610743827)>
		Function Group() As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743833)>
		Sub OrderFrontOf(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Shape As Shape)

		<DispId(1610743841)>
		Sub Flip(<[In]()> ByVal Axes As cdrFlipAxes)

		<DispId(1610743842)>
		Property PositionX() As Double

		<DispId(1610743844)>
		Property PositionY() As Double

		<DispId(1610743846)>
		Property SizeWidth() As Double

		<DispId(1610743848)>
		Property SizeHeight() As Double

		<DispId(1610743870)>
		Sub CreateSelection()

		<DispId(1610743873)>
		Sub Stretch(<[In]()> ByVal StretchX As Double,
					<[In]()> Optional ByVal StretchY As Double = 0.0,
					<[In]()> Optional ByVal StretchCharactersSize As Boolean = False)

		<DispId(1610743898)>
		Sub MoveToLayer(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Layer As Layer)

		<DispId(1610743954)>
		Function CreateDocumentFrom(<[In]()> Optional ByVal TemporaryDocument As Boolean = False) As <MarshalAs(UnmanagedType.Interface)> Document
	End Interface

End Namespace
