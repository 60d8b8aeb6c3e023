' Stand-in for the FarPoint Spread type library FPUSpreadADO: only the constants that
' fMappings and fCommonMappings name.

Namespace FPUSpreadADO

    Public Enum BackColorStyleConstants
        BackColorStyleOverVertGridOnly = 3
    End Enum

    Public Enum CellTypeConstants
        CellTypeComboBox = 8
    End Enum

    Public Enum SortByConstants
        SortByRow = 0
    End Enum

    Public Enum TypeHAlignConstants
        TypeHAlignCenter = 2
    End Enum

    Public Enum UnitTypeConstants
        UnitTypeTwips = 2
    End Enum

    Public Enum UserColActionConstants
        UserColActionSort = 1
    End Enum

End Namespace
