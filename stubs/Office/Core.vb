' Stand-in for the Office shared library (Microsoft.Office.Core): the enums that the suite and the
' Word stand-in use, with Office's values.
Namespace Microsoft.Office.Core

    Public Enum MsoShapeType
        msoAutoShape = 1
        msoGroup = 6
        msoTextEffect = 15
        msoTextBox = 17
        msoCanvas = 20
    End Enum

    Public Enum MsoHyperlinkType
        msoHyperlinkRange = 0
        msoHyperlinkShape = 1
        msoHyperlinkInlineShape = 2
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoPresetTextEffect
        msoTextEffect1 = 0
    End Enum

End Namespace
