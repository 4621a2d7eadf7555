Namespace Sheets

    ''' <summary>Message numbers (Message.xml) that the windows read through Sheets.MessageInfomation.</summary>
    Public Enum MessageInfomation
        ''' <summary>Asks whether to save the changes before closing; {0} = the file name.</summary>
        終了確認 = 226
    End Enum

End Namespace
