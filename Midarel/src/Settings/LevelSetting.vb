Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' The levels of the zone tree (building, floor, ...): their names, which are used, and the
    ''' level at which subtotals are made.
    ''' </summary>
    Public Class LevelSetting

        ''' <summary>Number of levels the zone tree may have.</summary>
        Public Const LevelCount As Integer = 5

        Public Sub New()
        End Sub

        ''' <summary>A level setting with all levels present: only the first one used, or none (the root zone is then the indoor level, and the subtotal level 0 that the level dialog's empty list selects).</summary>
        Public Sub New(ByVal firstLevelUsed As Boolean)
            Dim list As New List(Of LevelEntity)
            For i As Integer = 0 To LevelCount - 1
                list.Add(New LevelEntity With {.Use = firstLevelUsed AndAlso (i = 0), .Name = String.Empty})
            Next
            Me.Levels = list.ToArray()
            Me.SubTotalLevel = If(firstLevelUsed, 1, 0)
        End Sub

        Public Property Levels As LevelEntity() = New LevelEntity() {}

        Public Property SubTotalLevel As Integer = 1

        ''' <summary>The levels as a list (level 1 first).</summary>
        <XmlIgnore()>
        Public ReadOnly Property Items As List(Of LevelEntity)
            Get
                Return New List(Of LevelEntity)(Me.Levels)
            End Get
        End Property

        ''' <summary>Number of levels in use, counted from level 1 until the first unused one.</summary>
        <XmlIgnore()>
        Public ReadOnly Property EnableLevel As Integer
            Get
                Return Me.EnableLevelCollection.Count
            End Get
        End Property

        ''' <summary>The levels in use, counted from level 1 until the first unused one.</summary>
        <XmlIgnore()>
        Public ReadOnly Property EnableLevelCollection As List(Of LevelEntity)
            Get
                Dim list As New List(Of LevelEntity)
                For Each level As LevelEntity In Me.Levels
                    If Not level.Use Then Exit For
                    list.Add(level)
                Next
                Return list
            End Get
        End Property

        Public Function Clone() As LevelSetting
            Return DeepClone(Me)
        End Function

    End Class

    Public Class LevelEntity
        Public Property Use As Boolean
        Public Property Name As String = String.Empty
    End Class

End Namespace
