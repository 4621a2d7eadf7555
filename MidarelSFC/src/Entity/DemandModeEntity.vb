' Describes a demand entry by number and control mode with a list of target unit numbers, and
' supports cloning and ordering. Clone builds a new entity with its own TargetUnit list and copies
' the integers one by one, so changes to the copy's list do not reach the source. Ordering
' compares DemandNo first and ControlMode second and ignores TargetUnit.
Imports System.Collections.Generic

Namespace Entity
    Public Class DemandModeEntity
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of DemandModeEntity)


#Region "Constructors"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            ' Starts with an empty list so Add works at once, DemandNo 0 and ControlMode -1;
            ' CloneableClone relies on this empty list before filling it.
            _targetUnit = New List(Of Integer)()
            _demandNo = 0
            _controlMode = -1
        End Sub

#End Region

#Region "Properties"

        Private _demandNo As Integer
        Public Property DemandNo As Integer
            Get
                Return _demandNo
            End Get
            Set(value As Integer)
                _demandNo = value
            End Set
        End Property

        Private _controlMode As Integer
        Public Property ControlMode As Integer
            Get
                Return _controlMode
            End Get
            Set(value As Integer)
                _controlMode = value
            End Set
        End Property

        Private _targetUnit As List(Of Integer)
        Public Property TargetUnit As List(Of Integer)
            Get
                Return _targetUnit
            End Get
            Set(value As List(Of Integer))
                _targetUnit = value
            End Set
        End Property

#End Region

#Region "Implements ICloneable Interface"

        ''' <summary>
        ''' Clone
        ''' </summary>
        ''' <returns>DemandModeEntity</returns>
        Public Function Clone() As DemandModeEntity
            Return CType(Me.CloneableClone(), DemandModeEntity)
        End Function

        ''' <summary>
        ''' CloneableClone
        ''' </summary>
        ''' <returns>Object</returns>
        Protected Function CloneableClone() As Object
            ' The new entity's constructor has already created an empty TargetUnit list, which the
            ' loop below fills in source order.
            Dim newObj As New DemandModeEntity()

            With newObj
                .DemandNo = _demandNo
                .ControlMode = _controlMode
                For Each unit As Integer In _targetUnit
                    .TargetUnit.Add(unit)
                Next
            End With

            Return newObj
        End Function

        Private Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Return Me.CloneableClone()
        End Function

#End Region

#Region "Implements IComparable Interface"

        ''' <summary>
        ''' IComparable.CompareTo
        ''' </summary>
        ''' <param name="obj">Object</param>
        ''' <returns>Integer</returns>
        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements System.IComparable.CompareTo

            If TypeOf obj Is DemandModeEntity Then
                Return Me.CompareTo(CType(obj, DemandModeEntity))
            End If

            ' Nothing and other types both land here, because TypeOf is False for Nothing.
            Throw New ArgumentException("obj")
        End Function

#End Region

#Region "Implements IComparable(Of DemandModeEntity) Interface"

        ''' <summary>
        ''' IComparable(Of DemandModeEntity).CompareTo
        ''' </summary>
        ''' <param name="other">DemandModeEntity</param>
        ''' <returns>Integer</returns>
        Public Function CompareTo(ByVal other As DemandModeEntity) _
            As Integer Implements System.IComparable(Of DemandModeEntity).CompareTo

            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Example: DemandNo 1 with ControlMode 2 against DemandNo 1 with ControlMode -1 ties
            ' on the number, so the result comes from the modes and is positive.
            Dim val As Integer = Me.DemandNo.CompareTo(other.DemandNo)
            If val <> 0 Then
                Return val
            End If

            ' Entities differing only in TargetUnit compare as 0.
            Return Me.ControlMode.CompareTo(other.ControlMode)
        End Function

#End Region

    End Class
End Namespace
