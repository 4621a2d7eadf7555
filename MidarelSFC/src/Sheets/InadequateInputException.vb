' Exception raised for invalid user input; it records the sheet and the cell position to point at,
' plus either a message ID or a message text. The ID constructor passes an empty string as the
' base message, so the meaning travels only in MessageID. The text constructor leaves MessageID at
' its default of -1, and a handler can use that value to tell the two forms apart. Column and Row
' are copied out of the position when the exception is built.
Imports System.Windows.Forms
Imports Midarel.SFC.UI.Forms.Control

Namespace Sheets
    ''' <summary>
    ''' ユーザーの入力に不備がある場合に発生する例外
    ''' </summary>
    Public Class InadequateInputException
        Inherits Exception

#Region "Constants"
#End Region

#Region "Contractor"
        ''' <summary>
        ''' メッセージIDを元に例外を作成します。
        ''' </summary>
        ''' <param name="messageID">メッセージID</param>
        ''' <param name="sheets">シート</param>
        ''' <param name="position">位置</param>
        Public Sub New(ByVal messageID As Integer, ByVal sheets As SettingSheet, ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
            MyBase.New(String.Empty)
            _messageID = messageID
            _sheets = sheets
            _column = position.Column
            _row = position.Row
        End Sub

        ''' <summary>
        ''' メッセージを指定して例外を作成します。
        ''' </summary>
        ''' <param name="message">メッセージ</param>
        ''' <param name="sheets">シート</param>
        ''' <param name="position">位置</param>
        Public Sub New(ByVal message As String, ByVal sheets As SettingSheet, ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
            MyBase.New(message)
            _sheets = sheets
            _column = position.Column
            _row = position.Row
        End Sub
#End Region

#Region "Member variable"
#End Region

#Region "Member method"
#End Region

#Region "Member property"
        ''' <summary>
        ''' -1 means no message ID was given; it stays -1 when the message-text constructor is used.
        ''' </summary>
        Private _messageID As Integer = -1
        ''' <summary>メッセージID</summary>
        Public ReadOnly Property MessageID() As Integer
            Get
                Return _messageID
            End Get
        End Property

        Private _sheets As SettingSheet
        ''' <summary>シート</summary>
        Public ReadOnly Property Sheets() As SettingSheet
            Get
                Return _sheets
            End Get
        End Property

        ''' <summary>
        ''' Column and Row keep -1 only until a constructor runs, since both constructors copy them
        ''' from the position.
        ''' </summary>
        Private _column As Integer = -1
        ''' <summary>列</summary>
        Public ReadOnly Property Column() As Integer
            Get
                Return _column
            End Get
        End Property

        Private _row As Integer = -1
        ''' <summary>行</summary>
        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property
#End Region
    End Class
End Namespace
