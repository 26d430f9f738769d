' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: the Office core enums (Microsoft.Office.Core) it names.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoLineDashStyle
        msoLineSolid = 1
    End Enum

    Public Enum MsoLineStyle
        msoLineSingle = 1
    End Enum

    Public Enum MsoShadowStyle
        msoShadowStyleOuterShadow = 2
    End Enum

    Public Enum MsoShadowType
        msoShadow21 = 21
        msoShadow28 = 28
    End Enum

    Public Enum MsoThemeColorIndex
        msoThemeColorText2 = 15
        msoThemeColorBackground1 = 14
        msoThemeColorAccent1 = 5
    End Enum

End Namespace
