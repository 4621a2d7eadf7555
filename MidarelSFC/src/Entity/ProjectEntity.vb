' Holds project-wide settings for XML serialization: the target frequency, the customer name and
' the file history.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    '''  工事
    ''' </summary>
    Public Class ProjectEntity

        Public Sub New()
        End Sub

        ''' <summary>
        '''  対象周波数
        ''' </summary>
        Private _frequency As Integer = 50
        ''' <summary>
        '''  対象周波数
        ''' </summary>
        Public Property Frequency() As Integer
            Get
                ' Defaults to 50 through the field initializer when no value is set.
                Return _frequency
            End Get
            Set(ByVal value As Integer)
                _frequency = value
            End Set
        End Property

        ''' <summary>
        ''' カスタマー
        ''' </summary>
        Private _customer As String = String.Empty
        ''' <summary>
        ''' カスタマー
        ''' </summary>
        <DefaultValue("")>
        Public Property Customer() As String
            Get
                ' DefaultValue("") lets XmlSerializer omit the element while the customer is
                ' empty.
                Return _customer
            End Get
            Set(ByVal value As String)
                _customer = value
            End Set
        End Property

        ''' <summary>
        ''' 履歴コレクション
        ''' </summary>
        Private _historyCollection As New HistoryCollection
        ''' <summary>
        ''' 履歴コレクション
        ''' </summary>
        <XmlArrayItem(GetType(HistoryEntity))>
        Public ReadOnly Property HistoryCollection() As HistoryCollection
            Get
                ' Read-only so the collection created with the object stays in place; callers add
                ' and remove entries rather than replace it.
                Return _historyCollection
            End Get
        End Property

    End Class
End Namespace
