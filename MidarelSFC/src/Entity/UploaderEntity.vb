' Holds uploader definitions. Each is keyed by system type, server type and an update code, and
' carries a list of ProcessEntity. UploaderCollection is an ArrayList with typed Shadows members.
' GetUploader returns the first entry matching the full key. UploaderEntity.GetProcess then picks
' the process of a given type. So a lookup runs collection, then uploader, then process, whose
' orders ProcessEntity filters further.
Imports System.Collections
Imports Midarel.Entity

Namespace Entity
    Public Class UploaderCollection
        Inherits ArrayList

        ''' <summary>
        ''' Shadows only applies when the collection is used through an UploaderCollection
        ''' reference. Through an ArrayList reference any object can be stored, and this CType would
        ''' then throw InvalidCastException.
        ''' </summary>
        Default Public Shadows Property Item(ByVal index As Integer) As UploaderEntity
            Get
                Return CType(MyBase.Item(index), UploaderEntity)
            End Get
            Set(ByVal value As UploaderEntity)
                MyBase.Item(index) = value
            End Set
        End Property


        ''' <summary>
        ''' Returns the index at which the entry was placed.
        ''' </summary>
        Public Shadows Function Add(ByVal value As UploaderEntity) As Integer
            Return MyBase.Add(value)
        End Function


        ''' <summary>
        ''' Contains, IndexOf and Remove go through Equals. UploaderEntity does not override it, so
        ''' these match by reference, not by equal key values.
        ''' </summary>
        Public Shadows Function Contains(ByVal value As UploaderEntity) As Boolean
            Return MyBase.Contains(value)
        End Function


        ''' <summary>
        ''' The array must have room for every element from index onward, otherwise ArrayList.CopyTo
        ''' throws.
        ''' </summary>
        Public Shadows Sub CopyTo(ByVal array() As UploaderEntity, ByVal index As Integer)
            MyBase.CopyTo(array, index)
        End Sub


        Public Shadows Function IndexOf(ByVal value As UploaderEntity) As Integer
            Return MyBase.IndexOf(value)
        End Function


        Public Shadows Sub Insert(ByVal index As Integer, ByVal value As UploaderEntity)
            MyBase.Insert(index, value)
        End Sub


        Public Shadows Sub Remove(ByVal value As UploaderEntity)
            MyBase.Remove(value)
        End Sub

        ''' <summary>
        ''' システムタイプとサーバタイプより一致するUploaderEntityを返します
        ''' </summary>
        ''' <param name="systemType">システムタイプ</param>
        ''' <param name="serverType">サーバタイプ</param>
        ''' <param name="update">更新区分</param>
        ''' <returns>一致したUploaderEntity(なければNothing)</returns>
        Public Function GetUploader(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal update As Integer) As UploaderEntity
            ' Checks entries in list order and returns the first one where all three keys match. A
            ' later entry with the same key is never returned.
            For Each uploader As UploaderEntity In Me
                If uploader.SystemType = systemType AndAlso _
                        uploader.ServerType = serverType AndAlso _
                        uploader.Update = update Then
                    Return uploader
                End If
            Next

            ' No match gives Nothing, so callers must check before use.
            Return Nothing
        End Function
    End Class

    Public Class UploaderEntity
#Region "SystemType プロパティ"
        ''' <summary>
        ''' Starts at None until configured.
        ''' </summary>
        Private _systemType As SystemTypes = SystemTypes.None

        Public Property SystemType() As SystemTypes
            Get
                Return _systemType
            End Get
            Set(ByVal value As SystemTypes)
                _systemType = value
            End Set
        End Property
#End Region

#Region "ServerType プロパティ"
        Private _serverType As ServerTypes = ServerTypes.None

        Public Property ServerType As ServerTypes
            Get
                Return _serverType
            End Get
            Set(ByVal value As ServerTypes)
                _serverType = value
            End Set
        End Property
#End Region

#Region "Update プロパティ"
        Private _Update As Integer

        Public Property Update() As Integer
            Get
                Return _Update
            End Get
            Set(ByVal value As Integer)
                _Update = value
            End Set
        End Property
#End Region

#Region "Process プロパティ"
        ''' <summary>
        ''' Starts as an empty list, so GetProcess returns Nothing until processes are added.
        ''' </summary>
        Private _process As New List(Of ProcessEntity)

        Public Property Process() As List(Of ProcessEntity)
            Get
                Return _process
            End Get
            Set(ByVal value As List(Of ProcessEntity))
                _process = value
            End Set
        End Property
#End Region

#Region " GetProcess "
        ''' <summary>
        ''' ProcessTypesに対応したProcessEntityを返します
        ''' </summary>
        ''' <param name="processType">取得するProcessEntityのProcessTypes</param>
        ''' <returns>対応したProcessEntity(なければNothing)</returns>
        ''' <remarks>
        ''' ProcessTypesに対応したProcessEntityを返します
        ''' </remarks>
        Public Function GetProcess(ByVal processType As ProcessTypes) As ProcessEntity

            ' The first process with the requested type wins. A later duplicate type is never
            ' returned.
            For Each value As ProcessEntity In Process
                If value.ProcessType = processType Then
                    Return value
                End If
            Next
            Return Nothing

        End Function
#End Region

    End Class

End Namespace
