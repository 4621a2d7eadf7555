Imports Midarel.SFC.UI.Forms.Control

Namespace Sheets
    ''' <summary>
    ''' Constructors that name the bad cell by column and row index.
    ''' </summary>
    Partial Public Class InadequateInputException

        ''' <summary>
        ''' Leaves the base message empty and stores the message number in its place, with the sheet
        ''' and the bad cell's column and row index.
        ''' </summary>
        Public Sub New(ByVal messageID As Integer, ByVal sheets As SettingSheet, ByVal column As Integer, ByVal row As Integer)
            MyBase.New(String.Empty)
            _messageID = messageID
            _sheets = sheets
            _column = column
            _row = row
        End Sub

        ''' <summary>
        ''' Passes the ready message text to the base exception; _messageID is not assigned here.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal sheets As SettingSheet, ByVal column As Integer, ByVal row As Integer)
            MyBase.New(message)
            _sheets = sheets
            _column = column
            _row = row
        End Sub

    End Class
End Namespace
