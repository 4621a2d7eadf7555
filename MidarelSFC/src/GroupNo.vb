''' <summary>
''' Two implicit values, 0 and 1; the member GroupNo shares the enum's own name.
''' </summary>
Public Enum GroupNo
    GroupNo
    ExistsServer
End Enum
