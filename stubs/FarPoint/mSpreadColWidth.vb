' Stand-in for the FarPoint Spread wrapper's set_ColWidth accessor method: fMappings calls
' .set_ColWidth(col, width) where fCommonMappings writes .ColWidth(col) = width. A VB property
' hides its own accessor, so this extension (global namespace, no Imports needed) gives both.
Imports System.Runtime.CompilerServices

Public Module mSpreadColWidth

    <Extension()> _
    Public Sub set_ColWidth(ByVal objSpread As AxFPUSpreadADO.AxfpSpread, ByVal lCol As Integer, ByVal dblWidth As Double)
        objSpread.ColWidth(lCol) = dblWidth
    End Sub

End Module
