''' <summary>
''' THE INDEXES AND BITS OF THE CVP AND CFF VERSION OPTIONS. THE THREE-WAY VALVE (CVP) AND THE TOUCH
''' COMMAND (CFF) HAVE THE HIGHEST INDEX, AS SET_BASE_VALUES_FOR_CVP/CFF_VERSION REQUIRE. THE BITS
''' OF ONE VERSION ADD UP TO AT MOST THE LAST INDEX OF CVP_PRICE (21) AND CFF_PRICE (63).
''' </summary>
Public Class creator
    Public Enum CVP_STANDARD
        CVP_indexof_ElectricHeater
        CVP_indexof_RemoteControl
        CVP_indexof_MBelectronicBoard
        CVP_indexof_TwoWayValve
        CVP_indexof_ThreeWayValve
    End Enum

    Public Enum CVP_DRAVIRIA
        CVP_indexof_ElectricHeater
        CVP_indexof_RemoteControl
        CVP_indexof_MBelectronicBoard
        CVP_indexof_TwoWayValve
        CVP_indexof_ThreeWayValve
    End Enum

    Public Enum CVP_CARRIER
        CVP_indexof_RemoteControl
        CVP_indexof_ElectricHeater
        CVP_indexof_MBelectronicBoard
        CVP_indexof_TwoWayValve
        CVP_indexof_ThreeWayValve
    End Enum

    Public Enum CVP_CODES
        CVP_ElectricHeater = 1
        CVP_RemoteControl = 2
        CVP_MBelectronicBoard = 4
        CVP_TwoWayValve = 8
        CVP_ThreeWayValve = 16
    End Enum

    Public Enum CFF
        CFF_indexof_MV
        CFF_indexof_IV
        CFF_indexof_TwoWayValve
        CFF_indexof_ThreeWayValve
        CFF_indexof_Command_ECO
        CFF_indexof_Command_TOUCH
    End Enum

    Public Enum CFF_CODES
        _MV = 1
        _IV = 2
        _2V = 4
        _3V = 8
        _ECO = 16
        _TOUCH = 32
    End Enum
End Class
