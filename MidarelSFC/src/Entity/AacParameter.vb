' Holds one parsed parameter row for AacConfigManager. The row says which field of a target file
' to rewrite, and where in another file to read the replacement from. The constructor converts the
' separator and the two numeric positions and fixes every field as read-only. Only Value is
' writable. WriteParameter fills Value after construction and then hands the object to the file
' rewrite.
Option Explicit On

Namespace Entity
    Public Class AacParameter
        Inherits PSC.Framework.AbstractEntity

        Private _fileName As String
        Private _searchString As String
        Private _separator As Char
        Private _changeIndex As Integer
        Private _changeString As String
        Private _encodeType As String
        Private _getDatafileName As String
        Private _getDataSearchString As String
        Private _getDataPosition As Integer
        ''' <summary>
        ''' Stays Nothing until a caller assigns it. WriteParameter treats Nothing or empty as "do
        ''' not rewrite".
        ''' </summary>
        Private _value As String

        ''' <summary>対象ファイル</summary>
        Public ReadOnly Property FileName As String
            Get
                Return _fileName
            End Get
        End Property

        ''' <summary>検索文字列</summary>
        Public ReadOnly Property SearchString As String
            Get
                Return _searchString
            End Get
        End Property

        ''' <summary>区切り文字</summary>
        Public ReadOnly Property Separator As Char
            Get
                Return _separator
            End Get
        End Property

        ''' <summary>変更する位置</summary>
        Public ReadOnly Property ChangeIndex As Integer
            Get
                Return _changeIndex
            End Get
        End Property

        ''' <summary>変更文字列</summary>
        Public ReadOnly Property ChangeString As String
            Get
                Return _changeString
            End Get
        End Property

        ''' <summary>ファイルエンコード</summary>
        Public ReadOnly Property EncodeType As String
            Get
                Return _encodeType
            End Get
        End Property

        ''' <summary>値を取得するヘッダーファイル</summary>
        Public ReadOnly Property GetDatafileName As String
            Get
                Return _getDatafileName
            End Get
        End Property

        ''' <summary>値を取得するためにファイルを検索する文字列</summary>
        Public ReadOnly Property GetDataSearchString As String
            Get
                Return _getDataSearchString
            End Get
        End Property

        ''' <summary>検索文字列を含む行の取得位置(n行目の取得)</summary>
        Public ReadOnly Property GetDataPosition As Integer
            Get
                Return _getDataPosition
            End Get
        End Property

        ''' <summary>値</summary>
        Public Property Value As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Public Sub New(ByVal parameter() As String)
            ' Fewer than nine elements throws ArgumentException. Elements after index 8 are
            ' ignored.
            If parameter.Length < 9 Then
                Throw New ArgumentException("parameter の要素が不足しています。", "parameter")
            End If

            _fileName = parameter(0)
            _searchString = parameter(1)
            ' Convert.ToChar on a string needs exactly one character. For example, "," gives the
            ' comma separator, while an empty or longer string throws FormatException.
            _separator = Convert.ToChar(parameter(2))
            ' Zero-based index into the separator-split fields that follow the search string on a
            ' matching line. Non-numeric text throws FormatException.
            _changeIndex = Convert.ToInt32(parameter(3))
            _changeString = parameter(4)
            _encodeType = parameter(5)
            _getDatafileName = parameter(6)
            _getDataSearchString = parameter(7)
            ' GetFileValue reads this in two ways. For the IP placeholders it is a character
            ' offset into the following line. For every other placeholder it is the index of a
            ' comma field.
            _getDataPosition = Convert.ToInt32(parameter(8))
        End Sub
    End Class
End Namespace
