' Tracks one pulse input channel for a measurement: identifying numbers, a kWh-per-pulse constant,
' and the first and latest pulse readings. The first assignment to PulsePresentValue after
' construction also becomes PulseStartValue and clears IsFirst, so that reading is the baseline,
' and pulse and power counts come from the gap between the two. Example: readings 100 then 130
' with ConstantPulse 0.5 give start 100, count 30, start power 50, present power 65 and counted
' power 15. Instances sort by No alone.
Namespace Entity
    ''' <summary>
    ''' パルスチェックエンティティー
    ''' </summary>
    Public Class PulseCheckEntity
        Implements IComparable
        Implements IComparable(Of PulseCheckEntity)

        Public Sub New()
            ' Repeats the field initializers, so a new instance always waits for its first reading
            ' to set the baseline.
            _isFirst = True
            _pulsePresentValue = 0
        End Sub

#Region "Properties"

        ''' <summary>
        ''' 計測番号
        ''' </summary>
        Private _No As Integer
        ''' <summary>
        ''' 計測番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property No() As Integer
            Get
                Return _No
            End Get
            Set(ByVal value As Integer)
                _No = value
            End Set
        End Property

        ''' <summary>
        ''' 接点入力デバイスID
        ''' </summary>
        Private _DeviceID As Integer
        ''' <summary>
        ''' 接点入力デバイスID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DeviceID() As Integer
            Get
                Return _DeviceID
            End Get
            Set(ByVal value As Integer)
                _DeviceID = value
            End Set
        End Property

        ''' <summary>
        ''' インタフェース番号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property InterfaceNo As Integer
            Get
                ' The last decimal digit of DeviceID, so 23 gives 3; VB Mod keeps the dividend's
                ' sign, so -23 gives -3.
                Return DeviceID Mod 10
            End Get
        End Property

        ''' <summary>
        ''' チャンネル
        ''' </summary>
        Private _ChannelNo As Integer
        ''' <summary>
        ''' チャンネル
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ChannelNo() As Integer
            Get
                Return _ChannelNo
            End Get
            Set(ByVal value As Integer)
                _ChannelNo = value
            End Set
        End Property

        ''' <summary>
        ''' 定数(kWh/pulse)
        ''' </summary>
        Private _ConstantPulse As Double
        ''' <summary>
        ''' 定数(kWh/pulse)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConstantPulse() As Double
            Get
                Return _ConstantPulse
            End Get
            Set(ByVal value As Double)
                _ConstantPulse = value
            End Set
        End Property

        ''' <summary>
        ''' 初回パルス
        ''' </summary>
        Private _PulseStartValue As Integer
        ''' <summary>
        ''' 初回パルス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PulseStartValue() As Integer
            Get
                Return _PulseStartValue
            End Get
            Set(ByVal value As Integer)
                ' Setting this directly leaves IsFirst True, so the next PulsePresentValue
                ' assignment still overwrites it with that reading.
                _PulseStartValue = value
            End Set
        End Property

        ''' <summary>
        ''' 現在パルス
        ''' </summary>
        Private _pulsePresentValue As Integer = 0
        ''' <summary>
        ''' 現在パルス
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PulsePresentValue() As Integer
            Get
                Return _pulsePresentValue
            End Get
            Set(ByVal value As Integer)
                _pulsePresentValue = value
                ' Only the first assignment since construction latches the baseline; later ones
                ' move only the present value.
                If _isFirst Then
                    PulseStartValue = _pulsePresentValue
                    _isFirst = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' パルスカウント
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PulseCountValue As Integer
            Get
                ' Goes negative if a later reading is lower than the baseline; before any reading,
                ' with no start value set directly, both are 0 and so is the count.
                Return PulsePresentValue - PulseStartValue
            End Get
        End Property

        ''' <summary>
        ''' 初回電力
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerStartValue As Double
            Get
                ' Integer pulses times the Double constant, so the result keeps fractions: 3
                ' pulses at 0.25 gives 0.75.
                Return PulseStartValue * ConstantPulse
            End Get
        End Property

        ''' <summary>
        ''' 現在電力
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerPresentValue As Double
            Get
                ' Computed on each read from the latest reading; no value is cached.
                Return PulsePresentValue * ConstantPulse
            End Get
        End Property

        ''' <summary>
        ''' 電力カウント
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PowerCountValue As Double
            Get
                ' Equals PowerPresentValue minus PowerStartValue, computed from the integer pulse
                ' difference.
                Return PulseCountValue * ConstantPulse
            End Get
        End Property

        ''' <summary>
        ''' 初回フラグ
        ''' </summary>
        Private _isFirst As Boolean = True
        ''' <summary>
        ''' 初回フラグ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsFirst As Boolean
            Get
                ' True from construction until the first PulsePresentValue assignment, after which
                ' it stays False.
                Return _isFirst
            End Get
        End Property

#End Region

#Region "Implements IComparable Interface"

        ''' <summary>
        ''' IComparable.CompareTo
        ''' </summary>
        ''' <param name="obj">オブジェクト</param>
        ''' <returns>順番</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements System.IComparable.CompareTo

            If TypeOf obj Is PulseCheckEntity Then
                Return Me.CompareTo(CType(obj, PulseCheckEntity))
            End If

            ' Nothing also arrives here, since TypeOf is False for it.
            Throw New ArgumentException("obj")
        End Function

#End Region

#Region "Implements IComparable(Of PulseCheckEntity) Interface"

        ''' <summary>
        ''' IComparable(Of PulseCheckEntity).CompareTo
        ''' </summary>
        ''' <param name="other"></param>
        ''' <returns>順番</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As PulseCheckEntity) _
            As Integer Implements System.IComparable(Of PulseCheckEntity).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Compares only No; entities with the same No sort as equal regardless of device,
            ' channel or readings.
            Dim val As Integer = Me.No.CompareTo(other.No)

            Return val

        End Function

#End Region

    End Class
End Namespace
