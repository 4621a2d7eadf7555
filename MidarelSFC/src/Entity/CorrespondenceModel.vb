' Describes one supported model: its system type, number, name, server type, versions, connection
' method, and its default settings held in a CorrespondenceDefault. Three members are written as
' XML attributes, and each DefaultValue attribute matches what the constructor assigns, so
' XmlSerializer omits a member still at that value. CompareTo orders models by SystemType and then
' No, while Equals and GetHashCode cover every property including DefaultSetting, so two models
' can sort as equal yet be unequal. The = and <> operators go through Equals and accept Nothing on
' either side.
Imports System.ComponentModel

Namespace Entity
    ''' <summary>
    ''' 対応機種定義のEntity
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CorrespondenceModel
        Implements ICloneable, IComparable, IComparable(Of CorrespondenceModel), IEquatable(Of CorrespondenceModel)
        ''' <summary>
        ''' システムを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlAttribute()> _
        <DefaultValue(CInt(-1))> _
        Public Property SystemType() As SystemTypes

        ''' <summary>
        ''' 機種を一意に区別するための番号を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlAttribute()> _
        <DefaultValue(0)> _
        Public Property No() As Integer

        ''' <summary>
        ''' 新規作成時の初期値とする場合にTrueを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlAttribute()> _
        <DefaultValue(False)> _
        Public Property DefaultModel() As Boolean

        ''' <summary>
        ''' 機種名を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue("")> _
        Public Property ModelName() As String

        ''' <summary>
        ''' サーバーの種類を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(0)> _
        Public Property TargetServerType() As ServerTypes

        ''' <summary>
        ''' 更改を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(0)> _
        Public Property Update() As Integer

        ''' <summary>
        ''' ソフトウェアバージョンを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue("")> _
        Public Property SoftwareVersion() As String

        ''' <summary>
        ''' Webバージョンを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue("")> _
        Public Property WebVersion() As String

        ''' <summary>
        ''' FTPS[SSL]を使用するかを取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(0)> _
        Public Property UseConnectionSSL() As ConnectionMethodType

        ''' <summary>
        ''' 初期値の対応条件設定を取得または設定します
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DefaultSetting() As CorrespondenceDefault

        ''' <summary>
        ''' 対応条件設定を表すEntityのインスタンスを作成します
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' -1 is cast straight to SystemTypes to match DefaultValue(CInt(-1)); the cast needs
            ' no enum member with that value.
            Me.SystemType = CType(-1, SystemTypes)
            Me.No = 0
            Me.DefaultModel = False
            Me.ModelName = String.Empty
            Me.TargetServerType = CType(0, ServerTypes)
            Me.Update = 0
            Me.SoftwareVersion = ""
            Me.WebVersion = ""
            Me.UseConnectionSSL = ConnectionMethodType.None
            ' Each instance gets its own DefaultSetting, which must stay non-Nothing because
            ' Equals and GetHashCode call its members.
            Me.DefaultSetting = New CorrespondenceDefault
        End Sub

        ''' <summary>
        ''' Typed wrapper over the ICloneable implementation that spares callers the cast.
        ''' </summary>
        Public Function Clone() As CorrespondenceModel
            Return DirectCast(CloneableClone(), CorrespondenceModel)
        End Function
        Private Function CloneableClone() As Object Implements System.ICloneable.Clone
            ' DefaultSetting is copied too, so a change made through the clone leaves the original
            ' as it is.
            Return New CorrespondenceModel With {.SystemType = Me.SystemType, _
                                                 .No = Me.No, _
                                                 .DefaultModel = Me.DefaultModel, _
                                                 .ModelName = Me.ModelName, _
                                                 .TargetServerType = Me.TargetServerType, _
                                                 .Update = Me.Update, _
                                                 .SoftwareVersion = Me.SoftwareVersion, _
                                                 .WebVersion = Me.WebVersion, _
                                                 .UseConnectionSSL = Me.UseConnectionSSL, _
                                                 .DefaultSetting = If(Me.DefaultSetting Is Nothing, Nothing, Me.DefaultSetting.Clone())}
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If Not TypeOf obj Is CorrespondenceModel Then
                ' Nothing also fails the TypeOf test, so it throws ArgumentException here rather
                ' than ArgumentNullException.
                Throw New ArgumentException("obj")
            End If
            Return CompareTo(DirectCast(obj, CorrespondenceModel))
        End Function
        Public Function CompareTo(ByVal other As CorrespondenceModel) As Integer Implements System.IComparable(Of CorrespondenceModel).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' SystemType decides first and No only breaks ties: with equal SystemType, No 3
            ' against 5 gives a negative result, so 3 sorts first. Other properties are ignored,
            ' so 0 here does not mean Equals is True.
            Dim result As Integer = Me.SystemType.CompareTo(other.SystemType)
            If result = 0 Then
                result = Me.No.CompareTo(other.No)
            End If
            Return result
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is CorrespondenceModel Then
                Return False
            End If
            Return Equals(DirectCast(obj, CorrespondenceModel))
        End Function
        Public Overloads Function Equals(ByVal other As CorrespondenceModel) As Boolean Implements System.IEquatable(Of CorrespondenceModel).Equals
            If other Is Nothing Then
                Return False
            End If
            ' And, unlike AndAlso, evaluates every term even after a mismatch. String.Equals is
            ' called on this instance's ModelName, SoftwareVersion and WebVersion, so these must
            ' not be Nothing; a Nothing on the other side just yields False. Unlike in
            ' CorrespondenceDefault, Nothing and "" differ here.
            Return Me.SystemType.Equals(other.SystemType) And _
                   Me.No.Equals(other.No) And _
                   Me.DefaultModel.Equals(other.DefaultModel) And _
                   Me.ModelName.Equals(other.ModelName) And _
                   Me.TargetServerType.Equals(other.TargetServerType) And _
                   Me.Update.Equals(other.Update) And _
                   Me.SoftwareVersion.Equals(other.SoftwareVersion) And _
                   Me.WebVersion.Equals(other.WebVersion) And _
                   Me.UseConnectionSSL.Equals(other.UseConnectionSSL) And _
                   Me.DefaultSetting.Equals(other.DefaultSetting)
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Hashes the same properties that Equals compares, with DefaultSetting contributing
            ' its own combined hash, so equal models hash alike.
            Return Me.SystemType.GetHashCode() Xor _
                   Me.No.GetHashCode() Xor _
                   Me.DefaultModel.GetHashCode() Xor _
                   Me.ModelName.GetHashCode() Xor _
                   Me.TargetServerType.GetHashCode() Xor _
                   Me.Update.GetHashCode() Xor _
                   Me.SoftwareVersion.GetHashCode() Xor _
                   Me.WebVersion.GetHashCode() Xor _
                   Me.UseConnectionSSL.GetHashCode() Xor _
                   Me.DefaultSetting.GetHashCode()
        End Function

        Public Shared Operator =(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
            ' ReferenceEquals avoids calling this operator recursively; two Nothing values are
            ' equal, and Nothing against an instance is not.
            If System.Object.ReferenceEquals(x, Nothing) Then
                Return Object.ReferenceEquals(y, Nothing)
            End If
            ' With x non-Nothing, the case of y being Nothing is left to Equals, which returns
            ' False.
            Return x.Equals(y)
        End Operator
        Public Shared Operator <>(ByVal x As CorrespondenceModel, ByVal y As CorrespondenceModel) As Boolean
            ' Defined as the negation of =, so the two operators agree in every case, Nothing
            ' included.
            Return Not (x = y)
        End Operator
    End Class
End Namespace
