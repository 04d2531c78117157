' TEMPORARY: names of the host's automation enums, used until the host stand-in (DordaTra) lands.
Namespace Global.DordaTra
    Friend Enum EyeShapeComponentTypes
        triParameters
        triHistory
    End Enum
    Friend Enum EyeParameterTypes
        triParameterTypeLength
    End Enum
End Namespace
