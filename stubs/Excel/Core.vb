' Stands in for Microsoft.Office.Core's MsoTriState, which cExcelClass (PriroZo) passes to
' Shapes.AddPicture. Written from that caller.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

End Namespace
