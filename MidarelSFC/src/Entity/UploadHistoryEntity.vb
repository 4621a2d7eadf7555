' Keeps upload history records (time, event, system, server, file name, parameter) and a
' collection of them that can be copied. The collection's Clone builds a new collection and adds
' each record's own Clone. That is a member-wise copy made by the base entity, so the copy holds
' separate record objects. Records order by Date alone, so sorting a collection arranges it
' chronologically.
Namespace Entity
    Public Class UploadHistoryCollection
        Inherits PSC.Framework.Collections.GenericCollection(Of UploadHistoryEntity)
        Implements ICloneable

#Region " Cloneable Method "
        ''' <summary>
        ''' 自身オブジェクトを複製する
        ''' </summary>
        ''' <returns>複製オブジェクト</returns>
        ''' <remarks>自身オブジェクトを複製する</remarks>
        Public Function Clone() As UploadHistoryCollection
            ' Typed wrapper over the ICloneable implementation, so callers get the concrete
            ' collection type without casting.
            Return DirectCast(Me.CloneableClone, UploadHistoryCollection)
        End Function

        ''' <summary>
        ''' 自身オブジェクトを複製する
        ''' </summary>
        ''' <returns>複製オブジェクト</returns>
        ''' <remarks>自身オブジェクトを複製する</remarks>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Each record is cloned rather than re-added, so changing a record in the copy leaves
            ' the original collection's record untouched. Record order is preserved.
            Dim copy As New UploadHistoryCollection
            For Each data As UploadHistoryEntity In Me
                copy.Add(data.Clone)
            Next
            Return copy
        End Function

#End Region

    End Class

    Public Class UploadHistoryEntity
        Inherits PSC.Framework.AbstractEntity
        Implements IComparable(Of UploadHistoryEntity)
#Region " プロパティ "
#Region "Date"
        Private _date As Date
        ''' <summary>日時を取得、設定します</summary>
        Public Property [Date]() As Date
            Get
                Return Me._date
            End Get
            Set(ByVal Value As Date)
                Me._date = Value
            End Set
        End Property
#End Region

#Region "EventType"
        Private _eventType As EventType
        ''' <summary>イベントを実行して終了を取得、設定します</summary>
        Public Property EventType() As EventType
            Get
                Return Me._eventType
            End Get
            Set(ByVal Value As EventType)
                Me._eventType = Value
            End Set
        End Property
#End Region

#Region "System"
        Private _systemType As SystemTypes
        ''' <summary>データの種類を取得、設定します</summary>
        Public Property SystemType() As SystemTypes
            Get
                Return Me._systemType
            End Get
            Set(ByVal Value As SystemTypes)
                Me._systemType = Value
            End Set
        End Property
#End Region

#Region "ServerType"
        ''' <summary>
        ''' The DefaultValue attribute only informs designers and serializers. The field itself
        ''' starts at the enum's zero value.
        ''' </summary>
        Private _serverType As ServerTypes
        ''' <summary>サーバータイプを取得，設定します</summary>
        <System.ComponentModel.DefaultValue(GetType(ServerTypes), "None")> _
        Public Property ServerType() As ServerTypes
            Get
                Return _serverType
            End Get
            Set(ByVal Value As ServerTypes)
                _serverType = Value
            End Set
        End Property
#End Region

#Region "Name"
        Private _name As String
        ''' <summary>ファイル名を取得、設定します</summary>
        Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property
#End Region

#Region "Parameter"
        Private _parameter As String
        ''' <summary>パラメータを取得、設定します</summary>
        Public Property Parameter() As String
            Get
                Return Me._parameter
            End Get
            Set(ByVal Value As String)
                Me._parameter = Value
            End Set
        End Property
#End Region

#End Region

#Region " Cloneメソッド "
        ''' <summary>
        ''' 自身オブジェクトを複製する
        ''' </summary>
        ''' <returns>複製オブジェクト</returns>
        ''' <remarks>自身オブジェクトを複製する</remarks>
        Public Shadows Function Clone() As UploadHistoryEntity
            ' Shadows hides the base member named Clone for callers holding this type. The
            ' member-wise copy comes from the base ShallowClone.
            Return DirectCast(Me.ShallowClone, UploadHistoryEntity)
        End Function
#End Region

#Region " CompareTo "
        ''' <summary>
        ''' 比較対象クラスとの大小比較を行う
        ''' </summary>
        ''' <param name="other">比較対象クラス</param>
        ''' <returns>大小を表す正負の値</returns>
        ''' <remarks>比較対象クラスとの大小比較を行う</remarks>
        Public Function CompareTo(ByVal other As UploadHistoryEntity) As Integer Implements IComparable(Of UploadHistoryEntity).CompareTo
            ' Only Date is compared, so two records with the same timestamp rank as equal whatever
            ' their other fields. A Nothing argument throws NullReferenceException.
            Return Me.Date.CompareTo(other.Date)
        End Function
#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' Leaves Date at its default value and every other field unset. Callers fill the
        ''' properties afterwards.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' オーバーロードコンストラクタ
        ''' </summary>
        ''' <param name="eventType">イベントの種類</param>
        ''' <param name="systemType">呼び出されたシステムタイプ</param>
        ''' <param name="name">ファイル名</param>
        Public Sub New(ByVal eventType As EventType, _
                       ByVal systemType As SystemTypes, _
                       ByVal name As String)
            ' Stamped with local time at construction. Parameter and ServerType are not set by
            ' this overload.
            Me._date = Date.Now
            Me._eventType = eventType
            Me._systemType = systemType
            Me._name = name
        End Sub


#End Region

    End Class
End Namespace
