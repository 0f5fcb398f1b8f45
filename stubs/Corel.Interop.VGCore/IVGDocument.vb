' Stand-in for the host's interop library: declaration copied from the add-on's embedded types.
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes


Namespace Corel.Interop.VGCore

	''' <summary>
	''' Represents a Document object
	''' </summary>
	<ComImport()>
	<System.Reflection.DefaultMember("Name")>
	<Guid("B0580024-9AA4-44FD-9547-4F91EB757AC4")>
	Public Interface IVGDocument
		''' <summary>
		''' This stub declares only some of the host Document's members, as the gaps in the dispatch
		''' IDs show; the host's Document also offers members such as Save and Close, which are
		''' absent here.
		''' </summary>
		<DispId(0)>
		Property Name() As <MarshalAs(UnmanagedType.BStr)> String

		<DispId(1610743813)>
		ReadOnly Property Pages() As <MarshalAs(UnmanagedType.Interface)> Pages

		''' <summary>
		''' Gets or sets the page reference point of the Document
		''' </summary>
		<DispId(1610743814)>
		Property ReferencePoint() As cdrReferencePoint

		<DispId(1610743821)>
		ReadOnly Property ActiveWindow() As <MarshalAs(UnmanagedType.Interface)> Window

		<DispId(1610743823)>
		Sub Undo(<[In]()> Optional ByVal Levels As Integer = 0)

		<DispId(1610743827)>
		Property Unit() As cdrUnit

		<DispId(1610743836)>
		Sub ClearSelection()

		<DispId(1610743843)>
		Sub BeginCommandGroup(<[In](), [Optional](), MarshalAs(UnmanagedType.BStr)> ByVal CommandName As String)

		<DispId(1610743844)>
		Sub EndCommandGroup()

		<DispId(1610743853)>
		ReadOnly Property Rulers() As <MarshalAs(UnmanagedType.Interface)> Rulers

		<DispId(1610743873)>
		Function ExportBitmap(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal FileName As String,
							  <[In]()> ByVal Filter As cdrFilter,
							  <[In](), [Optional](), DefaultParameterValue(cdrExportRange.cdrCurrentPage)> ByVal Range As cdrExportRange,
							  <[In](), [Optional](), DefaultParameterValue(cdrImageType.cdrRGBColorImage)> ByVal ImageType As cdrImageType,
							  <[In](), [Optional](), DefaultParameterValue(0)> ByVal Width As Integer,
							  <[In](), [Optional](), DefaultParameterValue(0)> ByVal Height As Integer,
							  <[In](), [Optional](), DefaultParameterValue(72)> ByVal ResolutionX As Integer,
							  <[In](), [Optional](), DefaultParameterValue(72)> ByVal ResolutionY As Integer,
							  <[In](), [Optional](), DefaultParameterValue(cdrAntiAliasingType.cdrNormalAntiAliasing)> ByVal AntiAliasingType As cdrAntiAliasingType,
							  <[In](), [Optional](), DefaultParameterValue(False)> ByVal Dithered As Boolean,
							  <[In](), [Optional](), DefaultParameterValue(False)> ByVal Transparent As Boolean,
							  <[In](), [Optional](), DefaultParameterValue(True)> ByVal UseColorProfile As Boolean,
							  <[In](), [Optional](), DefaultParameterValue(False)> ByVal MaintainLayers As Boolean,
							  <[In](), [Optional](), DefaultParameterValue(cdrCompressionType.cdrCompressionNone)> ByVal Compression As cdrCompressionType,
							  <[In](), [Optional](), MarshalAs(UnmanagedType.Interface)> ByVal PaletteOptions As StructPaletteOptions,
							  <[In](), [Optional](), MarshalAs(UnmanagedType.Interface)> ByVal ExportArea As Rect) As <MarshalAs(UnmanagedType.Interface)> ExportFilter

		<DispId(1610743908)>
		ReadOnly Property MasterPage() As <MarshalAs(UnmanagedType.Interface)> Page

		<DispId(1610743923)>
		Sub ClearUndoList()

		<DispId(1610743950)>
		Function Duplicate() As <MarshalAs(UnmanagedType.Interface)> Document

		<DispId(1610743957)>
		ReadOnly Property Palette() As <MarshalAs(UnmanagedType.Interface)> Palette
	End Interface

End Namespace
