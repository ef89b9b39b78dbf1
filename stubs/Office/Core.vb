' Stand-in for the Office shared library (office.dll, Microsoft.Office.Core), which can't be had here:
' the enums that the report code passes to the Excel and Word stand-ins.
Namespace Microsoft.Office.Core
    Public Enum MsoDocProperties
        msoPropertyTypeNumber = 1
        msoPropertyTypeBoolean = 2
        msoPropertyTypeDate = 3
        msoPropertyTypeString = 4
    End Enum
    Public Enum MsoPresetTexture
        msoTextureCanvas = 1
    End Enum
    Public Enum MsoGradientStyle
        msoGradientHorizontal = 1
    End Enum
    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum
End Namespace
