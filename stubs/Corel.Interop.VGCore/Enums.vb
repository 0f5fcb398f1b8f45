' Stand-in for the host's interop library: the enums that the add-on names, with plain values.
Namespace Corel.Interop.VGCore

    ''' <summary>
    ''' cdrPoint is one more ruler unit than the add-on handles by name, for its other-unit branch.
    ''' </summary>
    Public Enum cdrUnit
        cdrTenthMicron = 0
        cdrInch = 1
        cdrMillimeter = 2
        cdrCentimeter = 3
        cdrPoint = 4
    End Enum

    Public Enum cdrFilter
        cdrPNG = 0
    End Enum

    Public Enum cdrImageType
        cdrRGBColorImage = 0
    End Enum

    Public Enum cdrLensType
        cdrLensMagnify = 0
    End Enum

    Public Enum cdrFountainFillBlendType
        cdrDirectFountainFillBlend = 0
    End Enum

    Public Enum cdrReferencePoint
        cdrTopLeft = 0
        cdrTopMiddle = 1
        cdrTopRight = 2
        cdrMiddleLeft = 3
        cdrMiddleRight = 4
        cdrBottomLeft = 5
        cdrBottomMiddle = 6
        cdrBottomRight = 7
    End Enum

    Public Enum cdrFlipAxes
        cdrFlipHorizontal = 1
        cdrFlipVertical = 2
        cdrFlipBoth = 3
    End Enum

    Public Enum cdrTextAlignOrigin
        cdrTextAlignBoundingBox = 0
    End Enum

    ''' <summary>
    ''' cdrGerman is one more interface language, for the add-on's non-US branches.
    ''' </summary>
    Public Enum cdrTextLanguage
        cdrEnglishUS = 0
        cdrGerman = 1
    End Enum

End Namespace
