' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Represents a Layer object
	''' </summary>
	<ComImport()>
	<Guid("B0580040-9AA4-44FD-9547-4F91EB757AC4")>
	Public Interface IVGLayer
		''' <summary>
		''' Only some Layer members are declared here; the host's Layer also has members such as
		''' Editable and Printable, which this stub leaves out.
		''' </summary>
		<DispId(1610743810)>
		Property Name() As <MarshalAs(UnmanagedType.BStr)> String

		<DispId(1610743812)>
		ReadOnly Property Shapes() As <MarshalAs(UnmanagedType.Interface)> Shapes

		<DispId(1610743813)>
		Sub Activate()

		<DispId(1610743814)>
		Property Visible() As Boolean

		<DispId(1610743826)>
		Sub Delete()

		<DispId(1610743827)>
		Sub MoveAbove(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Layer As Layer)

		<DispId(1610743830)>
		Function CreateRectangle(<[In]()> ByVal Left As Double,
								 <[In]()> ByVal Top As Double,
								 <[In]()> ByVal Right As Double,
								 <[In]()> ByVal Bottom As Double,
								 <[In]()> Optional ByVal CornerUL As Integer = 0,
								 <[In]()> Optional ByVal CornerUR As Integer = 0,
								 <[In]()> Optional ByVal CornerLR As Integer = 0,
								 <[In]()> Optional ByVal CornerLL As Integer = 0) As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743841)>
		Function Paste() As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743844)>
		Function CreateEllipse2(<[In]()> ByVal CenterX As Double,
								<[In]()> ByVal CenterY As Double,
								<[In]()> ByVal Radius1 As Double,
								<[In]()> Optional ByVal Radius2 As Double = 0.0,
								<[In]()> Optional ByVal StartAngle As Double = 90.0,
								<[In]()> Optional ByVal EndAngle As Double = 90.0,
								<[In]()> Optional ByVal Pie As Boolean = False) As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743849)>
		ReadOnly Property Properties() As <MarshalAs(UnmanagedType.Interface)> Properties

		''' <summary>
		''' Specifies whether or not the layer is the guides layer
		''' </summary>
		<DispId(1610743867)>
		ReadOnly Property IsGuidesLayer() As Boolean
	End Interface

End Namespace
