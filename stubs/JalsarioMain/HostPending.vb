' TEMPORARY: names of the host's automation enums, used until the host stand-in (DordaTra) lands.
' Friend, so nothing outside this assembly sees them. To be removed when DordaTra is referenced.
Namespace Global.DordaTra
    Friend Enum EyeShapeComponentTypes
        triVariable
        triPosition
        triSizeBox
        triParameters
        triHistory
        triAddOn
        triShapeFinish
        triGroup
        triSweep
    End Enum
    Friend Enum EyeVariableComponentVariables
        triName
        triNumber
    End Enum
    Friend Enum EyeShapeTypes
        triCompoundShape
        triGroupShape
        triTurnShape
        triExtrudeShape
    End Enum
    Friend Enum EyePositionAndAnchorComponentVariables
        triX
        triY
        triZ
        triRotX
        triRotY
        triRotZ
        triRotAngle
        triMirror
        triAnchorRotX
        triAnchorRotY
        triAnchorRotZ
        triAnchorRotAngle
    End Enum
    Friend Enum EyeSizeboxComponentVariables
        triLength
        triWidth
        triHeight
    End Enum
    Friend Enum EyeSelectedItemsTypes
        triTreeShape
        triShape
    End Enum
    Friend Enum EyeSelectActionType
        triSelectAdd
    End Enum
    Friend Enum EyeAddOnComponentVariables
        triClassID
    End Enum
    Friend Enum EyeSolidComponentVariables
        triExtrudeDistUp
        triOperationType
    End Enum
End Namespace
