' Describes an output file for version display: it stores a file path and system name, and reads
' the file's creation and last write times from disk on every property access, so the values
' follow the file's current state. A missing or empty path gives Date.MinValue for the times and
' an empty file name instead of an exception. ToolVersion combines the application's product name
' with the entry assembly's version.
Imports System.Reflection.Assembly
Imports System.IO
Imports System.Globalization

Namespace Entity
    ''' <summary>
    ''' 出力バージョンエンティット
    ''' </summary>
    Public Class OutputVersionEntity

#Region "Properties"
        ''' <summary>
        ''' 該当出力ファイル作成日付
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Created() As Date
            Get
                ' Checked first so File.Exists is never asked about an empty path.
                If String.IsNullOrEmpty(FilePath) Then
                    Return Date.MinValue
                End If

                If Not File.Exists(FilePath) Then
                    Return Date.MinValue
                End If

                Return File.GetCreationTime(FilePath)
            End Get
        End Property

        ''' <summary>
        ''' 該当出力ファイル更新日付
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Updated() As String
            Get
                Dim result As Date = Date.MinValue
                ' Same empty-path and missing-file guards as Created, joined into one condition.
                If Not String.IsNullOrEmpty(FilePath) AndAlso File.Exists(FilePath) Then
                    result = File.GetLastWriteTime(FilePath)
                End If

                ' InvariantCulture keeps the / and : separators literal; under the current culture
                ' the / in the pattern would become that culture's date separator. A missing file
                ' yields Date.MinValue in this format rather than an empty string.
                Return result.ToString("yyyy/MM/dd HH:mm:ss",
                                       System.Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>
        ''' 作成システム
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ToolVersion() As String
            Get
                Dim asm = GetEntryAssembly()
                ' The product name and the entry assembly's version, separated by one space.
                Return String.Format("{0} {1}",
                                     My.Application.Info.ProductName,
                                     asm.GetName().Version.ToString())
            End Get
        End Property
        ''' <summary>
        ''' ファイル名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FileName() As String
            Get
                If String.IsNullOrEmpty(FilePath) Then
                    Return String.Empty
                End If

                ' Unlike HistoryEntity.FileName, returns an empty string when the file does not
                ' exist on disk.
                If Not File.Exists(FilePath) Then
                    Return String.Empty
                End If

                Return Path.GetFileName(FilePath)
            End Get
        End Property

        ''' <summary>
        ''' Filename
        ''' </summary>
        ''' <remarks></remarks>
        Private _filePath As String = String.Empty
        ''' <summary>
        ''' Filename
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FilePath() As String
            Get
                Return _filePath
            End Get
            Set(value As String)
                _filePath = value
            End Set
        End Property

        ''' <summary>
        ''' システムネーム
        ''' </summary>
        ''' <remarks></remarks>
        Private _systemName As String = String.Empty
        ''' <summary>
        ''' システムネーム
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SystemName() As String
            Get
                Return _systemName
            End Get
            Set(value As String)
                _systemName = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Leaves FilePath and SystemName as empty strings from their field initializers.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal filePath As String,
                       ByVal systemName As String)
            Me.FilePath = filePath
            Me.SystemName = systemName
        End Sub
    End Class
End Namespace
