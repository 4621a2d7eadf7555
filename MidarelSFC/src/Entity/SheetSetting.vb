' Stores sheet layout and input-limit settings for one system and server type, read and written as
' XML through the serialization attributes, with SheetSettingCollection holding the list of
' settings. Lookups build a key entity from form name, sheet name, column, row or value number and
' binary search the matching collection, so both collections must be sorted by their entity
' comparison. Size lookups try the exact column or row first and then an entry whose column or row
' is "*"; input-limit lookups match exactly.
Imports System.Collections.Generic
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Collections
Imports System.Windows.Forms

Namespace Entity
    ''' @brief SheetSetting 
    Public Class SheetSetting


        'Property "SystemType"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _SystemType As SystemTypes = CType(- 1, SystemTypes)
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  システムタイプ
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.Xml.Serialization.XmlAttribute("Type")> _
        <System.ComponentModel.DefaultValueAttribute(-1)> _
        Public Property SystemType() As SystemTypes
            Set(ByVal Value As SystemTypes)
                _SystemType = Value
            End Set
            Get
                ' Starts at -1, the same value as the DefaultValue attribute.
                Return _SystemType
            End Get
        End Property

        'Property "ServerType"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _ServerType As ServerTypes
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  サーバータイプ
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.Xml.Serialization.XmlAttribute("Server")> _
        <System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property ServerType() As ServerTypes
            Set(ByVal Value As ServerTypes)
                _ServerType = Value
            End Set
            Get
                Return _ServerType
            End Get
        End Property

        'Property "SheetSizeCollection"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _SheetSizeCollection As New SheetSizeCollection
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  シートサイズコレクション
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.Xml.Serialization.XmlArrayItem("Control", GetType(SheetSizeEntity))> _
        <System.Xml.Serialization.XmlArray("SheetSizeCollection")> _
        Public Property SheetSizeCollection() As SheetSizeCollection
            Set(ByVal Value As SheetSizeCollection)
                _SheetSizeCollection = Value
            End Set
            Get
                ' Starts as an empty collection, so lookups work before any settings are loaded.
                Return _SheetSizeCollection
            End Get
        End Property

        'Property "SheetInputCollection"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _SheetInputCollection As New SheetInputCollection
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  シート入力制限コレクション
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.Xml.Serialization.XmlArrayItem("Control", GetType(SheetInputEntity))> _
        <System.Xml.Serialization.XmlArray("SheetInputCollection")> _
        Public Property SheetInputCollection() As SheetInputCollection
            Set(ByVal Value As SheetInputCollection)
                _SheetInputCollection = Value
            End Set
            Get
                Return _SheetInputCollection
            End Get
        End Property

        Public Sub New()
            ' Runs on deserialization too, so a document without a Server attribute leaves
            ' ServerType at ALL rather than at the attribute's default of 0.
            ServerType = ServerTypes.ALL
        End Sub

        ''' @brief 列サイズ設定取得.
        ''' 
        ''' 
        ''' \return			検索結果クラス
        Public Function GetSizeColumn(ByVal sheet As GrapeCity.Win.ElTabelleSheet.Sheet,
                                      ByVal column As Integer) As SheetSizeEntity

            ' A sheet not placed on a form gives Nothing, since the key needs the form's name.
            If sheet.FindForm() Is Nothing Then
                Return Nothing
            End If

            ' Row is Nothing in a column key; column 3 gives the key text "3".
            Dim key As New SheetSizeEntity(sheet.FindForm().Name, sheet.Name, column.ToString(), Nothing)
            Dim res As SheetSizeEntity = SheetSizeCollection.GetEntity(key)

            If res Is Nothing Then
                ' Reuses the key with the column wildcard, so a "*" entry for the same form and
                ' sheet applies to every column that has no entry of its own.
                key.Column = "*"
                res = SheetSizeCollection.GetEntity(key)
            End If

            Return res

        End Function

        ''' @brief 行サイズ設定取得.
        ''' 
        ''' 
        ''' \return			検索結果クラス
        Public Function GetSizeRow(ByVal sheet As GrapeCity.Win.ElTabelleSheet.Sheet,
                                   ByVal row As Integer) As SheetSizeEntity

            If sheet.FindForm() Is Nothing Then
                Return Nothing
            End If

            ' Mirror of GetSizeColumn: Column is Nothing and the row number becomes the text.
            Dim key As New SheetSizeEntity(sheet.FindForm().Name, sheet.Name, Nothing, row.ToString())
            Dim res As SheetSizeEntity = SheetSizeCollection.GetEntity(key)

            If res Is Nothing Then
                ' Falls back to the row wildcard entry for the same form and sheet.
                key.Row = "*"
                res = SheetSizeCollection.GetEntity(key)
            End If

            Return res

        End Function

        ''' <summary>
        ''' 入力制限を取得
        ''' </summary>
        ''' <param name="windowName">画面名</param>
        ''' <param name="controlName">シート名</param>
        ''' <param name="column"></param>
        ''' <param name="row"></param>
        ''' <param name="valueNo">変数番号</param>
        ''' <returns></returns>
        Public Function GetInputLimit(ByVal windowName As String,
                                      ByVal controlName As String,
                                      ByVal column As String,
                                      ByVal row As String,
                                      ByVal valueNo As String) As SheetInputEntity

            ' Exact match only: there is no wildcard fallback, and the result is Nothing when no
            ' entry has this key.
            Dim key As New SheetInputEntity(windowName, controlName, column, row, valueNo)
            Dim res As SheetInputEntity = Me.SheetInputCollection.GetEntity(key)

            Return res
        End Function
    End Class

    ''' <summary>
    ''' シートセッティングコレクション
    ''' </summary>
    Public Class SheetSettingCollection
        ''' <summary>
        ''' シートセッティングコレクション
        ''' </summary>
        Private _sheetSettingCollection As List(Of SheetSetting) = New List(Of SheetSetting)

        ''' <summary>
        ''' シートセッティング情報リスト
        ''' </summary>
        <System.Xml.Serialization.XmlArray("SheetSettings")>
        <System.Xml.Serialization.XmlArrayItem("SheetSetting", GetType(SheetSetting))>
        Public ReadOnly Property SheetSettings As List(Of SheetSetting)
            Get
                ' Read-only so the list made with the object stays in place; XML deserialization
                ' fills it with SheetSetting elements rather than replacing it.
                Return _sheetSettingCollection
            End Get
        End Property

    End Class

End Namespace
