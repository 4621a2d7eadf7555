' Exception for an error found while importing from Excel; it carries the row concerned and a
' formatted message.
Namespace Manager

    ''' <summary>
    ''' Excel取り込み時のエラーを表す例外
    ''' </summary>
    Public Class ImportExcelException
        Inherits System.Exception

#Region "Field"
        Private _targetRow As Integer
        Private _importErrotMessage As String
#End Region

#Region "Property"
        Public ReadOnly Property TargetRow() As Integer
            Get
                Return _targetRow
            End Get
        End Property

        Public ReadOnly Property ImportErrotMessage() As String
            Get
                Return _importErrotMessage
            End Get
        End Property
#End Region

#Region "Constructor"
        ''' <summary>
        ''' mainMessage is a composite format filled from arrayMessage: row 5, "Bad value {0}", "X"
        ''' stores "Bad value X". That text is only in ImportErrotMessage, because the base Message
        ''' is not set and keeps its default.
        ''' </summary>
        Public Sub New(ByVal row As Integer, ByVal mainMessage As String, ByVal ParamArray arrayMessage() As Object)
            _targetRow = row
            _importErrotMessage = String.Format(mainMessage, arrayMessage)
        End Sub
#End Region

    End Class
End Namespace
