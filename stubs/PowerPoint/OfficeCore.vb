' Stand-in for the Office core type library (office.dll, namespace Microsoft.Office.Core): the two
' enumerations the player uses with PowerPoint. Values are those of the real library.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoShapeType
        msoChart = 3
        msoEmbeddedOLEObject = 7
        msoLinkedOLEObject = 10
        msoLinkedPicture = 11
        msoOLEControlObject = 12
        msoPicture = 13
        msoMedia = 16
    End Enum

End Namespace
