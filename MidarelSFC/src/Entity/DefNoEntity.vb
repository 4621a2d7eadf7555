' Pairs a data number with an information string and defines ordering and equality for it.
' Ordering compares No only, while Equals, GetHashCode and the = and <> operators use both No and
' Information, so two entities with the same No and different Information sort as equal yet are
' not Equal. The operators route through the typed Equals after handling Nothing.
Imports PSC.Framework

Namespace Entity
    Public Class DefNoEntity
        Inherits AbstractEntity
        Implements IComparable
        Implements IComparable(Of DefNoEntity)
        Implements IEquatable(Of DefNoEntity)

        ' '''''''''''''''''''''''''''''''''''''''''''''
        ' Field "No"
        ' '''''''''''''''''''''''''''''''''''''''''''''
        Private _no As Integer = 0

        ''' <summary>
        ''' データ番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property No() As Integer
            Get
                Return _no
            End Get
            Set(ByVal value As Integer)
                _no = value
            End Set
        End Property

        ' '''''''''''''''''''''''''''''''''''''''''''''
        ' Field "Information"
        ' '''''''''''''''''''''''''''''''''''''''''''''
        Private _information As String = String.Empty

        ''' <summary>
        ''' データ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Information() As String
            Get
                Return _information
            End Get
            Set(ByVal value As String)
                _information = value
            End Set
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Chains to the two-argument constructor, so the defaults are No 0 and an empty,
            ' non-Nothing Information.
            Me.New(0, String.Empty)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal no As Integer, ByVal information As String)
            MyBase.New()
            Me._no = no
            Me._information = information
        End Sub

        ''' <summary>
        ''' CompareTo
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements System.IComparable.CompareTo

            ' TypeOf is False for Nothing, so a Nothing argument ends in ArgumentException rather
            ' than ArgumentNullException.
            If TypeOf obj Is DefNoEntity Then
                Return Me.CompareTo(CType(obj, DefNoEntity))
            End If

            Throw New ArgumentException("obj")
        End Function

        Public Function CompareTo(ByVal other As DefNoEntity) _
            As Integer Implements IComparable(Of DefNoEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException(NameOf(other))
            End If

            ' Integer comparison gives a negative, zero or positive result; for example No 2
            ' against No 5 is negative, so 2 sorts first.
            Return Me.No.CompareTo(other.No)
        End Function

        ''' <summary>
        ''' Equals
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' Any other type, and Nothing, gives False instead of throwing.
            If (TypeOf (obj) Is DefNoEntity) Then
                Return Equals(CType(obj, DefNoEntity))
            End If

            Return False
        End Function

        ''' <summary>
        ''' Equals
        ''' </summary>
        ''' <param name="other"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Equals(other As DefNoEntity) _
            As Boolean Implements IEquatable(Of DefNoEntity).Equals

            If other Is Nothing Then
                Return False
            End If

            ' And evaluates both sides, so Information is compared even when the numbers already
            ' differ.
            Return Me.No.Equals(other.No) And _
                   Me.Information.Equals(other.Information)
        End Function


        ''' <summary>
        ''' GetHashCode
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetHashCode() As Integer
            ' Integer.GetHashCode returns the value itself, so an entity with No 0 hashes to
            ' exactly its Information hash; equal entities share both parts and therefore the same
            ' hash.
            Return Me.No.GetHashCode() Xor Me.Information.GetHashCode()
        End Function

        ''' <summary>
        ''' ==
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Operator =(ByVal x As DefNoEntity, ByVal y As DefNoEntity) As Boolean
            ' A Nothing left side is handled here because calling Equals on it would fail: Nothing
            ' = Nothing is True, Nothing = entity is False.
            If Object.ReferenceEquals(x, Nothing) Then
                Return Object.ReferenceEquals(y, Nothing)
            End If

            ' A Nothing right side reaches the typed Equals, which returns False.
            Return x.Equals(y)
        End Operator


        ''' <summary>
        ''' ！=
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Operator <>(ByVal x As DefNoEntity, ByVal y As DefNoEntity) As Boolean

            ' Negates the = operator, so it shares the same Nothing handling.
            Return Not x = y

        End Operator

    End Class
End Namespace
