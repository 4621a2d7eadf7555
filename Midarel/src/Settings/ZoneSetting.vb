Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' A node of the zone tree: a zone (ZoneComposite) or an indoor unit (IndoorSetting).
    ''' </summary>
    <XmlInclude(GetType(ZoneComposite))>
    <XmlInclude(GetType(IndoorSetting))>
    Public MustInherit Class ZoneComponent

        Public Property Name As String = String.Empty

        ''' <summary>Billing (demand) number; 0 = none.</summary>
        Public Property DemandNo As Integer

        Public Property TallyClassification As TallyClassifications = TallyClassifications.Ignore

        ''' <summary>Level of the zone tree at which the subtotal is made.</summary>
        Public Property SubTotalZoneLevel As Integer

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

    End Class

    ''' <summary>
    ''' A zone of the zone tree. Children are zones and indoor units in display order; the root
    ''' (Settings.ZoneSetting) is the whole building.
    ''' </summary>
    Public Class ZoneComposite
        Inherits ZoneComponent

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        <XmlArrayItem(GetType(ZoneComposite)), XmlArrayItem(GetType(IndoorSetting))>
        Public Property Children As New List(Of ZoneComponent)

        ''' <summary>
        ''' Shows this zone in the tree node: the node gets this zone as Tag and one child node per
        ''' sub-zone (text = zone name, Tag = zone), down the whole tree.
        ''' </summary>
        Public Sub Enumerate(ByVal node As System.Windows.Forms.TreeNode)
            node.Tag = Me
            node.Nodes.Clear()
            For Each child As ZoneComponent In Me.Children
                Dim zone As ZoneComposite = TryCast(child, ZoneComposite)
                If zone Is Nothing Then Continue For
                Dim childNode As New System.Windows.Forms.TreeNode(zone.Name)
                node.Nodes.Add(childNode)
                zone.Enumerate(childNode)
            Next
        End Sub

        Public Sub Add(ByVal component As ZoneComponent)
            Me.Children.Add(component)
        End Sub

        Public Sub Remove(ByVal component As ZoneComponent)
            Me.Children.Remove(component)
        End Sub

        ''' <summary>
        ''' This zone and every zone below it, parents before their children.
        ''' </summary>
        Public Function GetZoneList() As List(Of ZoneComposite)
            Dim list As New List(Of ZoneComposite)
            Me.CollectZones(list)
            Return list
        End Function

        Private Sub CollectZones(ByVal list As List(Of ZoneComposite))
            list.Add(Me)
            For Each child As ZoneComponent In Me.Children
                Dim zone As ZoneComposite = TryCast(child, ZoneComposite)
                If zone IsNot Nothing Then zone.CollectZones(list)
            Next
        End Sub

        ''' <summary>
        ''' Every indoor unit below this zone, in tree order.
        ''' </summary>
        Public Function GetIndoorList() As List(Of IndoorSetting)
            Return Me.GetIndoorList(True)
        End Function

        ''' <summary>
        ''' Indoor units of this zone; with <paramref name="recursive"/> also those of its sub-zones.
        ''' </summary>
        Public Function GetIndoorList(ByVal recursive As Boolean) As List(Of IndoorSetting)
            Dim list As New List(Of IndoorSetting)
            For Each child As ZoneComponent In Me.Children
                If TypeOf child Is IndoorSetting Then
                    list.Add(DirectCast(child, IndoorSetting))
                ElseIf recursive AndAlso TypeOf child Is ZoneComposite Then
                    list.AddRange(DirectCast(child, ZoneComposite).GetIndoorList(True))
                End If
            Next
            Return list
        End Function

        ''' <summary>
        ''' The indoor unit at the given position of GetIndoorList() (tree order).
        ''' </summary>
        Public Function GetIndoorList(ByVal index As Integer) As IndoorSetting
            Return Me.GetIndoorList()(index)
        End Function

        ''' <summary>
        ''' The zone that directly holds the component, or Nothing when it is not below this zone.
        ''' </summary>
        Public Function GetZone(ByVal component As ZoneComponent) As ZoneComposite
            For Each zone As ZoneComposite In Me.GetZoneList()
                If zone.Children.Contains(component) Then Return zone
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Removes the zones deeper than the given number of levels (level 1 = children of this
        ''' zone); their indoor units move up to the deepest remaining zone.
        ''' </summary>
        Public Sub RemoveLevel(ByVal level As Integer)
            For i As Integer = Me.Children.Count - 1 To 0 Step -1
                Dim zone As ZoneComposite = TryCast(Me.Children(i), ZoneComposite)
                If zone Is Nothing Then Continue For
                If level <= 0 Then
                    Me.Children.RemoveAt(i)
                    Me.Children.InsertRange(i, zone.GetIndoorList(True).ConvertAll(Function(x) DirectCast(x, ZoneComponent)))
                Else
                    zone.RemoveLevel(level - 1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The indoor unit with the given unit number (ModelID, the number ParentID refers to), or Nothing.
        ''' </summary>
        Public Function GetIndoorSetting(ByVal no As Integer) As IndoorSetting
            Return Me.GetIndoorList().Find(Function(x) x.ModelID = no)
        End Function

        ''' <summary>Indoor units connected to the server with the given number.</summary>
        Public Function GetIndoorListToServer(ByVal serverNo As Integer) As List(Of IndoorSetting)
            Return Me.GetIndoorList().FindAll(Function(x) x.Server = serverNo)
        End Function

        ''' <summary>Indoor units on one interface (TCS-net line) of one server.</summary>
        Public Function GetindoorListToInterface(ByVal serverNo As Integer, ByVal interfaceNo As Integer) As List(Of IndoorSetting)
            Return Me.GetIndoorList().FindAll(Function(x) x.Server = serverNo AndAlso x.InterfaceNo = interfaceNo)
        End Function

        ''' <summary>
        ''' Indoor units on the outdoor unit's refrigerant line (same server, interface and line
        ''' address); with <paramref name="parentOnly"/> only the parent units.
        ''' </summary>
        Public Function GetConnectedIndoorList(ByVal outdoor As OutdoorSetting, ByVal parentOnly As Boolean) As List(Of IndoorSetting)
            Return Me.GetIndoorList().FindAll(Function(x) x.Server = outdoor.Server AndAlso
                                                  x.InterfaceNo = outdoor.InterfaceNo AndAlso
                                                  x.LineAddress = outdoor.LineAddress AndAlso
                                                  (Not parentOnly OrElse x.IsParent))
        End Function

        ''' <summary>
        ''' Units of the zone tree that are not air conditioners (entries registered with model
        ''' type Outdoor) on the given interface number.
        ''' </summary>
        Public Function GetOtherList(ByVal interfaceNo As Integer) As List(Of Object)
            Dim list As New List(Of Object)
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                If indoor.ModelType = ModelTypes.Outdoor AndAlso indoor.InterfaceNo = interfaceNo Then
                    list.Add(indoor)
                End If
            Next
            Return list
        End Function

        ''' <summary>
        ''' The family (parent unit and its child units) of the unit within the unit's own zone.
        ''' </summary>
        Public Function GetFamilyGroup(ByVal indoor As IndoorSetting) As List(Of IndoorSetting)
            Dim zone As ZoneComposite = Me.GetZone(indoor)
            If zone Is Nothing Then Return New List(Of IndoorSetting)
            Return GetFamily(zone.GetIndoorList(False), indoor)
        End Function

        ''' <summary>
        ''' The family (parent unit and its child units) of the unit in the whole tree.
        ''' </summary>
        Public Function GetFamilyGroupAll(ByVal indoor As IndoorSetting) As List(Of IndoorSetting)
            Return GetFamily(Me.GetIndoorList(), indoor)
        End Function

        Private Shared Function GetFamily(ByVal units As List(Of IndoorSetting), ByVal indoor As IndoorSetting) As List(Of IndoorSetting)
            Dim parentID As Integer = If(indoor.IsParent, indoor.ModelID, indoor.ParentID)
            Return units.FindAll(Function(x) (x.IsParent AndAlso x.ModelID = parentID) OrElse (Not x.IsParent AndAlso x.ParentID = parentID))
        End Function

        ''' <summary>
        ''' Gives every unit the number of the outdoor unit on its refrigerant line.
        ''' </summary>
        Public Sub SetOutdoorUnitNo(ByVal outdoors As OutdoorSettingCollection, ByVal equipment As EquipmentEntity)
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                Dim outdoor As OutdoorSetting = outdoors.GetConnectedOutdoorSetting(indoor)
                If outdoor IsNot Nothing Then indoor.OutdoorUnitNo = outdoor.No
            Next
        End Sub

        ''' <summary>
        ''' Gives every unit the local serial number of the outdoor unit on its refrigerant line.
        ''' </summary>
        Public Sub SetOutdoorLocalSerialNo(ByVal outdoors As OutdoorSettingCollection, ByVal equipment As EquipmentEntity)
            For Each indoor As IndoorSetting In Me.GetIndoorList()
                Dim outdoor As OutdoorSetting = outdoors.GetConnectedOutdoorSetting(indoor)
                If outdoor IsNot Nothing Then indoor.OutdoorLocalSerialNo = outdoor.LocalSerialNo
            Next
        End Sub

        ''' <summary>
        ''' Zone names from this zone down to the unit, joined with "\", e.g. "Building\1F\Room".
        ''' Empty when the unit is not below this zone.
        ''' </summary>
        Public Function GetFullPath(ByVal component As ZoneComponent) As String
            Dim path As New List(Of String)
            If Me.FindPath(component, path) Then
                Return String.Join("\", path)
            End If
            Return String.Empty
        End Function

        Private Function FindPath(ByVal component As ZoneComponent, ByVal path As List(Of String)) As Boolean
            path.Add(Me.Name)
            For Each child As ZoneComponent In Me.Children
                If child Is component Then
                    path.Add(child.Name)
                    Return True
                End If
                Dim zone As ZoneComposite = TryCast(child, ZoneComposite)
                If zone IsNot Nothing AndAlso zone.FindPath(component, path) Then Return True
            Next
            path.RemoveAt(path.Count - 1)
            Return False
        End Function

    End Class

End Namespace
