' TEMPORARY: names of the host's automation enums, used until the host stand-in (DordaTra) lands.
Namespace Global.DordaTra
    Friend Enum EyeShapeComponentTypes
        triVariable
        triShapeFinish
        triGroup
    End Enum
    Friend Enum EyeVariableComponentVariables
        triName
    End Enum
    Friend Enum EyeShapeTypes
        triCompoundShape
        triGroupShape
    End Enum
End Namespace
