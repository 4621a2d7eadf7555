' Enums of the settings model that the sheets cast values to and that Enums.vb does not hold.
' The values come from the sheets' combo items; the names are written to the settings file.

''' <summary>How a fire alarm, power outage, ... input is processed.</summary>
Public Enum ProcessFunction
    None
End Enum

''' <summary>Centralized control type of linkage lock and schedule operation.</summary>
Public Enum CentralizedControlTypes
    None
End Enum

''' <summary>Unit of schedule setting times.</summary>
Public Enum ScheduleSettingUnits
    None
End Enum

''' <summary>Display mode of the whole building screen.</summary>
Public Enum WholeBuildingDisplayModes
    None
End Enum

''' <summary>Kind of system used together for remote monitoring.</summary>
Public Enum TogetherSystemType
    None
End Enum

''' <summary>Kind of event recorded in an upload history entry.</summary>
Public Enum EventType
    None
End Enum

''' <summary>Number of the controller in a multi-controller system (1 to 5).</summary>
Public Enum ControllerNoTypes
    No1 = 1
    No2 = 2
    No3 = 3
    No4 = 4
    No5 = 5
End Enum

''' <summary>Connection security of a mail server (written to the controller as 0 or 1).</summary>
Public Enum MailServerConnectionSecurity
    None = 0
    Ssl = 1
End Enum
