''' <summary>
''' User level of Config.User and tblUserControl.UserLevel (Main.ActualUserRights). Both sets of
''' names are used by the forms.
''' </summary>
Public Enum UserRights
    Kein_Zugriff = 0
    Lesen = 1
    Schreiben = 2
    Admin = 3
    VIEWER = 0
    [OPERATOR] = 1
    EDITOR = 2
End Enum

''' <summary>
''' The same user levels as seen by ShowFinishedOrders; NoControlAccess is the lowest.
''' </summary>
Public Enum UserAccessRights
    NoControlAccess = 0
    FrontendUser = 1
    FrontendAdmin = 2
    FullControl = 3
End Enum

''' <summary>tblBuffer.Type (tblBufferType): 2 = fifo, as ShowResources maps it.</summary>
Public Enum bufType
    FiFo = 2
End Enum

''' <summary>tblStepParameterDef.ParameterType: 3 = value chosen by QueryChooseParameter.</summary>
Public Enum Paratype
    automatic = 3
End Enum

''' <summary>Parameter 1 of the pseudo-operation 1110 (pallet of the finished position).</summary>
Public Enum PalletType_Order
    dark = 1
End Enum

''' <summary>tblOrder.State: 0 = created (OrderManagement.WriteOrders).</summary>
Public Enum OrderState
    created = 0
End Enum
