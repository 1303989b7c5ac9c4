' Stand-in, not the real Gigasoft ProEssentials enums: only the members the project's code names.
Namespace Enums
    Public Enum SGraphPlottingMethod
        Line = 0
    End Enum
    Public Enum PointSize
        Micro = 0
    End Enum
    Public Enum ManualScaleControl
        None = 0
        Max = 2
    End Enum
    Public Enum ScaleControl
        Normal = 0
    End Enum
    Public Enum AllowZooming
        HorzAndVert = 3
    End Enum
    Public Enum CursorPromptStyle
        XYValues = 0
    End Enum
    Public Enum CurveGranularity
        Medium = 0
    End Enum
    Public Enum DataShadows
        None = 0
    End Enum
    Public Enum LegendLocation
        Top = 0
        Right = 1
    End Enum
    Public Enum LineType
        ThinSolid = 0
        MediumSolid = 1
    End Enum
    Public Enum MultiAxesSeparators
        ThinPlusTick = 0
        ThickPlusTick = 1
    End Enum
    ' The code only uses CType(9, QuickStyle); VB needs one named member.
    Public Enum QuickStyle
        Unnamed = 0
    End Enum
End Namespace
