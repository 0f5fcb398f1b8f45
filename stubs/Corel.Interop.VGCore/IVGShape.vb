' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Represents a Shape object
	''' </summary>
	<ComImport()>
	<Guid("B058005D-9AA4-44FD-9547-4F91EB757AC4")>
	Public Interface IVGShape
		<DispId(1610743812)>
		Property Name() As <MarshalAs(UnmanagedType.BStr)> String

		<DispId(1610743820)>
		Property SizeWidth() As Double

		<DispId(1610743822)>
		Property SizeHeight() As Double

		<DispId(1610743829)>
		ReadOnly Property Outline() As <MarshalAs(UnmanagedType.Interface)> Outline

		''' <summary>
		''' Gets or sets the Fill object
		''' </summary>
		<DispId(1610743830)>
		Property Fill() As <MarshalAs(UnmanagedType.Interface)> Fill

		<DispId(1610743832)>
		Sub Delete()

		''' <summary>
		''' Both offsets default to 0, so a call with no arguments asks for a copy with no offset.
		''' </summary>
		<DispId(1610743833)>
		Function Duplicate(<[In]()> Optional ByVal OffsetX As Double = 0.0,
						   <[In]()> Optional ByVal OffsetY As Double = 0.0) As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743842)>
		Sub Rotate(<[In]()> ByVal Angle As Double)

		<DispId(1610743844)>
		Function Group() As <MarshalAs(UnmanagedType.Interface)> Shape

		<DispId(1610743845)>
		Sub Ungroup()

		<DispId(1610743854)>
		Sub AddToSelection()

		<DispId(1610743863)>
		Sub Copy()

		''' <summary>
		''' LeaveSource and LeaveTarget both default to False when omitted. The weld result is
		''' returned as a Shape.
		''' </summary>
		<DispId(1610743876)>
		Function Weld(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal TargetShape As Shape,
					  <[In]()> Optional ByVal LeaveSource As Boolean = False,
					  <[In]()> Optional ByVal LeaveTarget As Boolean = False) As <MarshalAs(UnmanagedType.Interface)> Shape

		''' <summary>
		''' Gets or sets whether the shape is locked
		''' </summary>
		<DispId(1610743886)>
		Property Locked() As Boolean

		''' <summary>
		''' Creates a lens effect on the shape
		''' </summary>
		''' <param name="Type">Type of lens</param>
		''' <param name="RateOrMagnification">Effect’s rate or magnification</param>
		''' <param name="Color1">Color 1 of the effect</param>
		''' <param name="Color2">Color 2 of the effect</param>
		''' <param name="ColorMapPalette">Colormap palette</param>
		''' <returns>New Lens effect created</returns>
		<DispId(1610743892)>
		Function CreateLens(<[In]()> ByVal [Type] As cdrLensType,
							<[In](), [Optional](), DefaultParameterValue(50.0)> ByVal RateOrMagnification As Double,
							<[In](), [Optional](), MarshalAs(UnmanagedType.Interface)> ByVal Color1 As Color,
							<[In](), [Optional](), MarshalAs(UnmanagedType.Interface)> ByVal Color2 As Color,
							<[In]()> Optional ByVal ColorMapPalette As cdrFountainFillBlendType = cdrFountainFillBlendType.cdrDirectFountainFillBlend) As <MarshalAs(UnmanagedType.Interface)> Effect

		<DispId(1610743924)>
		Sub CreateSelection()

		''' <summary>
		''' Parameters are passed as loose arguments, such as the four edges of the crop rectangle,
		''' and arrive as one Object() array. The result is a VARIANT.
		''' </summary>
		<DispId(1610743942)>
		Function CustomCommand(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ComponentID As String,
							   <[In](), MarshalAs(UnmanagedType.BStr)> ByVal CommandID As String,
							   <[In]()> ByVal ParamArray Parameters As Object()) As <MarshalAs(UnmanagedType.Struct)> Object

		''' <summary>
		''' Type is a cdrAlignType bit pattern; the centre values are the two edges combined.
		''' </summary>
		<DispId(1610743946)>
		Sub AlignToShape(<[In]()> ByVal [Type] As cdrAlignType,
						 <[In](), MarshalAs(UnmanagedType.Interface)> ByVal Shape As Shape,
						 <[In]()> Optional ByVal TextAlignOrigin As cdrTextAlignOrigin = cdrTextAlignOrigin.cdrTextAlignBoundingBox)

		<DispId(1610743959)>
		Function CopyToLayer(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal Layer As Layer) As <MarshalAs(UnmanagedType.Interface)> Shape

		''' <summary>
		''' Each edge and centre coordinate is a separate read-write property with its own DispId.
		''' These DispIds must match the type library.
		''' </summary>
		<DispId(1610743984)>
		Property LeftX() As Double

		<DispId(1610743985)>
		Property RightX() As Double

		<DispId(1610743986)>
		Property TopY() As Double

		<DispId(1610743987)>
		Property BottomY() As Double

		<DispId(1610744000)>
		Property CenterX() As Double

		<DispId(1610744002)>
		Property CenterY() As Double

		''' <summary>
		''' Each axis is set by its own enum, where 0 is None. Options left out default to last
		''' selected, selection area, no outline and bounding-box text origin.
		''' </summary>
		<DispId(1610744021)>
		Sub AlignAndDistribute(<[In]()> ByVal MethodH As cdrAlignDistributeH,
							   <[In]()> ByVal MethodV As cdrAlignDistributeV,
							   <[In](), [Optional](), DefaultParameterValue(cdrAlignShapesTo.cdrAlignShapesToLastSelected)> ByVal AlignTo As cdrAlignShapesTo,
							   <[In](), [Optional](), DefaultParameterValue(cdrDistributeArea.cdrDistributeToSelection)> ByVal DistributeArea As cdrDistributeArea,
							   <[In](), [Optional](), DefaultParameterValue(False)> ByVal UseOutline As Boolean,
							   <[In](), [Optional](), DefaultParameterValue(cdrTextAlignOrigin.cdrTextAlignBoundingBox)> ByVal TextAlignOrigin As cdrTextAlignOrigin,
							   <[In](), [Optional](), DefaultParameterValue(0.0)> ByVal PointX As Double,
							   <[In](), [Optional](), DefaultParameterValue(0.0)> ByVal PointY As Double,
							   <[In](), [Optional](), MarshalAs(UnmanagedType.Interface)> ByVal DistributeRect As Rect)

		<DispId(1610744022)>
		ReadOnly Property Style() As <MarshalAs(UnmanagedType.Interface)> Style

		<DispId(1610744030)>
		Property Visible() As Boolean
	End Interface

End Namespace
