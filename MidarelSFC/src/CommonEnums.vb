''' <summary>
''' Small index and flag enums shared across sheets: file-list and history sheet columns, polling
''' and existence states, and indoor model kinds.
''' </summary>
Public Enum ExistPolling
    Yes = 0
    No = 1
End Enum

Public Enum FileListSheetColumns
    FileName = 0
    Size
    Updated
    Exists
End Enum

Public Enum FileListSheetExistsTypes
    ''' <summary>
    ''' The only negative value, outside the 0 and 1 pair used by No and Yes.
    ''' </summary>
    NotCover = -1
    No = 0
    Yes = 1
End Enum

Public Enum HistorySheetsColumns
    FileName = 0
    SystemType  'システム名称
    Created     '設定完了時間
    Updated     '前回参照時間
    FilePath    '参照元パス 
End Enum

Public Enum IndoorModelTypes
    Multi = 0
    Custom = 1
    Package = 2
    Other = 3
End Enum
