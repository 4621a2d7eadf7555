' Column positions and object-kind choices for sheets of foreign-device discrete inputs, discrete
' outputs and interlock settings. All members take implicit values from 0 in declared order.
Namespace [Interface].Foreign
    ''' <summary>
    ''' ForeignDiscreteOutputObjectTypes repeats these two names with the same values, 0 and 1.
    ''' </summary>
    Public Enum ForeignDiscreteInputObjectTypes
        AnalogValue
        DiscreteValue
    End Enum

    Public Enum ForeignDiscreteOutputObjectTypes
        AnalogValue
        DiscreteValue
    End Enum

    Public Enum ForeignDiscreteInputColumns
        ParameterName
        INo
        InterlockName
        ObjectType
        ObjectNo
        HiOn1
        HiOff1
        HiHi
        LoOn1
        LoOff1
        LoLo
    End Enum

    Public Enum ForeignDiscreteOutputColumns
        ParameterName
        ONo
        ObjectType
        ObjectNo
        BitNumber
    End Enum

    Public Enum InterlockSettingColumns
        No
        InterlockName
        ObjectType
        ObjectNo
        LowLimitEnable
        HighLimitEnable
        AlarmValue_StatusText
        AlarmJudgeTime
        SecondAlarmValue_Active_StatusText
        SecondAlarmJudgeTime
        FeedbackValue
    End Enum
End Namespace
