' Records one file known to the history: its path, system and server type, model number, creation
' time, last write time and a list of output folders. HistoryCollection creates and updates these
' entries and uses CompareTo, which orders by FilePath alone, to sort and binary search them, so
' FilePath acts as the key.
Imports Midarel.Entity
Imports System.Collections.Generic
Imports System.IO

Namespace Entity
    Public Class HistoryEntity
        Implements IComparable

#Region "Properties"

#Region "Property File Path"

        ''' <summary>
        ''' ファイルパス
        ''' </summary>
        ''' <remarks></remarks>
        Private _FilePath As String

        ''' <summary>
        ''' ファイルパスプロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FilePath() As String
            Get
                ' FilePath is the sort and search key; changing it on an entry already held in a
                ' HistoryCollection changes which path that entry answers to.
                Return _FilePath
            End Get
            Set(ByVal Value As String)
                _FilePath = Value
            End Set
        End Property

#End Region

#Region "Property FileName"

        ''' <summary>
        ''' ファイルネーム取得プロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FileName() As String
            Get
                ' Path.GetFileName keeps the part after the last directory separator, so
                ' dir\plan.xml gives plan.xml; a Nothing path gives Nothing.
                Return Path.GetFileName(_FilePath)
            End Get
        End Property

#End Region

#Region "Property SystemType"

        ''' <summary>
        ''' システムタイプ
        ''' </summary>
        ''' <remarks></remarks>
        Private _SystemType As SystemTypes

        ''' <summary>
        ''' システムタイププロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SystemType() As SystemTypes
            Get
                ' Set when HistoryCollection first creates the entry and left unchanged when the
                ' same file is added again.
                Return _SystemType
            End Get
            Set(ByVal Value As SystemTypes)
                _SystemType = Value
            End Set
        End Property

#End Region

#Region "Property ServerType"

        ''' <summary>
        ''' サーバータイプ
        ''' </summary>
        ''' <remarks></remarks>
        Private _ServerType As ServerTypes

        ''' <summary>
        ''' サーバータイププロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ServerType() As ServerTypes
            Get
                ' Like SystemType, fixed when HistoryCollection first creates the entry.
                Return _ServerType
            End Get
            Set(ByVal Value As ServerTypes)
                _ServerType = Value
            End Set
        End Property

#End Region

#Region "Property SystemModel"

        ''' <summary>
        ''' システムモード
        ''' </summary>
        ''' <remarks></remarks>
        Private _SystemModelNo As Integer

        ''' <summary>
        ''' システムモードプロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SystemModelNo() As Integer
            Get
                ' The only setting value HistoryCollection overwrites when an existing file is
                ' added again.
                Return _SystemModelNo
            End Get
            Set(ByVal Value As Integer)
                _SystemModelNo = Value
            End Set
        End Property

#End Region

#Region "Property Created"

        ''' <summary>
        ''' 初回の作成日付
        ''' </summary>
        ''' <remarks></remarks>
        Private _Created As Date

        ''' <summary>
        ''' 初回の作成日付
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Created() As Date
            Get
                ' Taken from the file's creation time when the entry is first created and kept
                ' afterwards.
                Return _Created
            End Get
            Set(ByVal Value As Date)
                _Created = Value
            End Set
        End Property

#End Region

#Region "Property Updated"

        ''' <summary>
        ''' 更新日付
        ''' </summary>
        ''' <remarks></remarks>
        Private _Updated As Date

        ''' <summary>
        ''' 更新日付プロパティー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Updated() As Date
            Get
                ' Refreshed from the file's last write time on every AddFileHistory call.
                Return _Updated
            End Get
            Set(ByVal Value As Date)
                _Updated = Value
            End Set
        End Property

#End Region

#Region "Property OutputPath"

        ''' <summary>
        ''' パス
        ''' </summary>
        ''' <remarks></remarks>
        Private _OutputPath As List(Of String)

        ''' <summary>
        ''' μ１Ｃ管理ｼｽﾃﾑパス
        ''' </summary>
        ''' <remarks></remarks>
        Public Property OutputPath() As List(Of String)
            Get
                ' Ordered newest first by AddFolderHistory, which inserts at index 0 after
                ' removing an earlier copy of the same folder.
                Return _OutputPath
            End Get
            Set(ByVal value As List(Of String))
                _OutputPath = value
            End Set
        End Property

#End Region

#End Region

#Region "Methods"


        Public Sub New()
            ' Created here so AddFolderHistory can call Contains and Insert without a Nothing
            ' check.
            _OutputPath = New List(Of String)()
        End Sub

#Region "Implement IComparable"

        ''' <summary>
        ''' Implement IComparable
        ''' </summary>
        ''' <param name="obj">filePath</param>
        ''' <returns>filePath</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements IComparable.CompareTo

            ' String.Compare puts a Nothing path before any string and treats two Nothing paths as
            ' equal; obj must be a HistoryEntity for the DirectCast to succeed.
            Return String.Compare(Me.FilePath, DirectCast(obj, HistoryEntity).FilePath)
        End Function

#End Region

#End Region

    End Class
End Namespace
