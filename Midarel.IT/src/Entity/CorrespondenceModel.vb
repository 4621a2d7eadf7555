' Defines a serializable record for one supported model, keyed by system type and model number,
' that also carries its update number, target server type, software and web version strings,
' connection mode and nested default connection settings. The three key scalars are written as XML
' attributes, and the scalar properties carry DefaultValue attributes. Clone copies each property
' and calls Clone on the nested settings rather than sharing that instance. Ordering uses only
' system type and then number, while equality and hashing use every property, so two models can
' sort as equal yet compare unequal.
Imports PSC.Framework.Common
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Entity

    ''' <summary>
    ''' 対応機種テーブル
    ''' </summary>
    Public Class CorrespondenceModel
        Implements System.IComparable
        Implements IComparable(Of CorrespondenceModel)
        Implements System.IEquatable(Of CorrespondenceModel)
        Implements System.ICloneable

        ''' <summary>システム種別</summary>
        <XmlAttribute()> _
        <System.ComponentModel.DefaultValue(SystemTypes.UnKnown)> _
        Public Property SystemType As SystemTypes = SystemTypes.UnKnown

        ''' <summary>機種番号</summary>
        <XmlAttribute()> _
        <System.ComponentModel.DefaultValue(0)> _
        Public Property No As Integer = 0


        '''<summary>配列上の初期値であることを表すフラグ</summary>
        <System.ComponentModel.DefaultValue(False)> _
        <XmlAttribute()> _
        Public Property DefaultModel As Boolean = False

        ''' <summary>機種名称</summary>
        <System.ComponentModel.DefaultValue("")> _
        Public Property ModelName As String = String.Empty

        ''' <summary>対象サーバー種別</summary>
        <System.ComponentModel.DefaultValue(0)> _
        Public Property TargetServerType As ServerTypes = ServerTypes.None

        ''' <summary>アップデートNo</summary>
        <System.ComponentModel.DefaultValue(0)> _
        Public Property Update As Integer = 0

        ''' <summary>適応ソフトのバージョン</summary>
        <System.ComponentModel.DefaultValue("")> _
        Public Property SoftwareVersion As String = ""


        ''' <summary>適応ソフトのWEBのバージョン</summary>
        <System.ComponentModel.DefaultValue("")> _
        Public Property WebVersion As String = ""

        ''' <summary>TCPIP接続SSL使用区分</summary>
        <DefaultValue(0)> Public Property UseConnectionSSL As ConnectionMethodType = ConnectionMethodType.None

        ''' <summary>既定接続設定</summary>
        ''' <remarks>AMTC対応</remarks>
        Public Property DefaultSetting As CorrespondenceDefault = New CorrespondenceDefault

        ''' <summary>
        ''' Typed entry point over the explicit ICloneable implementation, so callers get a
        ''' CorrespondenceModel without casting.
        ''' </summary>
        Public Function Clone() As CorrespondenceModel
            Return CType(CloneableClone(), CorrespondenceModel)
        End Function

        ''' <summary>
        ''' クローンを実施します
        ''' </summary>
        Private Shadows Function CloneableClone() As Object Implements System.ICloneable.Clone
            ' Builds a fresh instance and assigns each property by hand; a property added to the
            ' class must also be copied here, or clones will silently carry its default.
            Dim copy As New CorrespondenceModel
            copy.SystemType = SystemType
            copy.No = No
            copy.DefaultModel = DefaultModel
            copy.ModelName = ModelName
            copy.TargetServerType = TargetServerType
            copy.Update = Update
            copy.SoftwareVersion = SoftwareVersion
            copy.WebVersion = WebVersion
            copy.UseConnectionSSL = UseConnectionSSL
            ' The nested settings object is cloned rather than assigned by reference, so the copy
            ' does not hold the original's instance; a Nothing setting stays Nothing.
            copy.DefaultSetting = If(DefaultSetting Is Nothing, Nothing, DefaultSetting.Clone())
            Return copy
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Anything that is not a CorrespondenceModel, Nothing included, raises
            ' ArgumentException instead of being ordered.
            If Not TypeOf obj Is CorrespondenceModel Then Throw New ArgumentException("obj")
            Return Me.CompareTo(CType(obj, CorrespondenceModel))
        End Function

        Public Function CompareTo(ByVal other As CorrespondenceModel) As Integer Implements System.IComparable(Of CorrespondenceModel).CompareTo
            If other Is Nothing Then Throw New ArgumentNullException("other")

            ' Sorts by system type first by comparing the boxed enum values, and only when those
            ' tie does the model number decide; for example, two models of the same system type
            ' numbered 3 and 7 give a negative result for the first.
            Dim ret As Integer = CType(Me.SystemType, System.Enum).CompareTo(other.SystemType)
            If ret = 0 Then
                ret = Me.No.CompareTo(other.No)
            End If
            Return ret
        End Function


        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Unlike CompareTo, a mismatched type or Nothing yields False rather than an
            ' exception.
            If Not TypeOf obj Is CorrespondenceModel Then Return False
            Return Me.Equals(CType(obj, CorrespondenceModel))
        End Function

        Public Overloads Function Equals(ByVal other As CorrespondenceModel) As Boolean Implements System.IEquatable(Of CorrespondenceModel).Equals
            If other Is Nothing Then Return False
            ' All ten properties must match, with the nested settings checked through their own
            ' Equals, so this is stricter than CompareTo, which looks only at system type and
            ' number.
            Return CType(Me.SystemType, System.Enum).Equals(other.SystemType) And _
                   Me.No.Equals(other.No) And _
                   Me.DefaultModel.Equals(other.DefaultModel) And _
                   Me.ModelName.Equals(other.ModelName) And _
                   CType(Me.TargetServerType, System.Enum).Equals(other.TargetServerType) And _
                   Me.Update.Equals(other.Update) And _
                   Me.SoftwareVersion.Equals(other.SoftwareVersion) And _
                   Me.WebVersion.Equals(other.WebVersion) And _
                   CType(Me.UseConnectionSSL, System.Enum).Equals(other.UseConnectionSSL) And _
                   Me.DefaultSetting.Equals(other.DefaultSetting)
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' XORs the hash of every property that Equals compares, so equal objects get equal
            ' hashes; because the properties are mutable, changing one while the object sits in a
            ' dictionary or set leaves it filed under its old hash.
            Return CType(Me.SystemType, System.Enum).GetHashCode Xor _
                   Me.No.GetHashCode Xor _
                   Me.DefaultModel.GetHashCode Xor _
                   Me.ModelName.GetHashCode Xor _
                   CType(Me.TargetServerType, System.Enum).GetHashCode Xor _
                   Me.Update.GetHashCode Xor _
                   Me.SoftwareVersion.GetHashCode Xor _
                   Me.WebVersion.GetHashCode Xor _
                   CType(Me.UseConnectionSSL, System.Enum).GetHashCode Xor _
                   Me.DefaultSetting.GetHashCode()
        End Function

        Public Shared Operator =(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
            ' Tests for Nothing with ReferenceEquals, because using = here would call this
            ' operator again; two Nothing operands are equal, and exactly one Nothing is unequal.
            If System.Object.ReferenceEquals(x, Nothing) Then
                Return System.Object.ReferenceEquals(y, Nothing)
            Else
                Return x.Equals(y)
            End If
        End Operator

        Public Shared Operator <>(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
            ' Defined as the negation of =, so the two operators always agree.
            Return Not x = y
        End Operator

    End Class

End Namespace
