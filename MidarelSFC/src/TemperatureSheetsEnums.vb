''' <summary>
''' Column and mode index enums for the temperature sheets, all counting from 0 in declared order.
''' </summary>
Public Enum VacationPeriodsColumns
    dtVacationDate = 0
    tbVacationName
End Enum

Public Enum WorkingTimes
    ModeWorkingTime = 0
    ModeHoliday
    ModeDefaultTime
End Enum

''' <summary>温調設定の日設定の列挙体</summary>
''' <remarks></remarks>
Public Enum TemperatureDayColumns
    ChangeDayTime
    ChangeGroupNo
End Enum
