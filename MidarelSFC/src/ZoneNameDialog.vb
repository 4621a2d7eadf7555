' Shows the zone-name hierarchy of floors, tenants, areas and indoor units as a tree built from
' the Settings object, and can save that tree as indented text. UpdateTreeView rebuilds every node
' from the ZoneNameSetting names and the ZoneSetting indoor list. It relies on node Name keys
' built from the format fields below, so that the GetTreeNode overloads can find each unit's
' parent. Saving renders the tree as it currently stands through the two MakeTreeText overloads.
' Settings must be assigned before UpdateTreeView produces anything.
Imports PSC.Framework.Common
Imports Midarel.Entity
Imports System.Text
Imports System.IO
Imports System.ComponentModel

Public Class ZoneNameDialog
    Inherits BaseWindow

    ''' <summary>
    ''' The {0} formats give each node a Name from its level and number, e.g. floor 3 becomes
    ''' "Floor3". GetTreeNode lookups depend on these prefixes differing between levels.
    ''' </summary>
    Private FloorNodeName As String = "Floor{0}"
    Private TenantNodeName As String = "Tenant{0}"
    Private AreaNodeName As String = "Area{0}"
    Private IndoorNodeName As String = "Indoor{0}"
    ''' <summary>
    ''' TreeLineNext plus two spaces is four characters, the same width as the branch marker and as
    ''' the four spaces used under a last child, so nested columns line up.
    ''' </summary>
    Private TreeLineNext As String = "| "
    Private TreeLineNode As String = "+---"
    Private TreeLineNodeEnd As String = "+---"

    ''' <summary>
    ''' Stays Nothing until a caller assigns it; while it is Nothing, UpdateTreeView returns without
    ''' touching the tree.
    ''' </summary>
    Private _settings As Midarel.Entity.Settings
    ''' <summary>設定管理クラスを取得または設定します。</summary>
    ''' <value>設定管理クラス</value>
    ''' <returns>設定管理クラス</returns>
    <Browsable(False)> _
    Public Property Settings() As Midarel.Entity.Settings
        Get
            Return Me._settings
        End Get
        Set(ByVal value As Midarel.Entity.Settings)
            Me._settings = value
        End Set
    End Property

    ''' <summary>
    ''' Only a user close of the window shown modelessly is cancelled and turned into a hide. Other
    ''' close reasons, such as application exit, still close the form. Shown modally (ShowDialog), the
    ''' close goes through: it ends ShowDialog and keeps the form for the next showing.
    ''' </summary>
    Private Sub ZoneNameDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso Not Me.Modal Then
                e.Cancel = True
                Me.Hide()
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub FileSaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveToolStripMenuItem.Click
        Try
            Using saveFileDlg As New SaveFileDialog()
                ' The filter text is message 1701. Message 1702 is shown only after the file has
                ' been written.
                saveFileDlg.Filter = Me.MessageManager.GetMessage(1701)
                If saveFileDlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                    Return
                End If
                Dim txt As StringBuilder = New StringBuilder()
                txt = MakeTreeText()
                ' StreamWriter(path) overwrites an existing file and writes UTF-8. An IO failure
                ' jumps to ShowException, so the success message is skipped.
                Using wrt As New StreamWriter(saveFileDlg.FileName)
                    wrt.Write(txt.ToString())
                End Using
                ShowMessage(1702, MessageBoxIcon.Information)
            End Using
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub FileExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.BasicStatusBar1.Visible = False
        ' If Settings is still Nothing here, the tree stays empty until a caller assigns Settings
        ' and calls UpdateTreeView again.
        Me.UpdateTreeView()
    End Sub

    Public Sub UpdateTreeView()
        If (Me.Settings Is Nothing) Then Return
        Try
            Me.ZoneNameTreeView.BeginUpdate()
            ' TopNode, the first visible node, is captured before Clear. After the rebuild it is
            ' found again by its Name, because the old node object is discarded.
            Dim topNode As TreeNode = Me.ZoneNameTreeView.TopNode
            Me.ZoneNameTreeView.Nodes.Clear()
            ' All floor nodes are added first, in FloorNames order, so that every indoor unit in
            ' the next loop can find its floor.
            For Each floorName As ZoneNameEntity In Me.Settings.ZoneNameSetting.FloorNames
                Dim floorNode As New TreeNode
                floorNode.Text = floorName.Name
                floorNode.Name = String.Format(FloorNodeName, floorName.No)
                Me.ZoneNameTreeView.Nodes.Add(floorNode)
            Next
            For Each ind As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                ' An indoor unit whose floor number has no floor name is skipped entirely.
                Dim floorNode As TreeNode = Me.GetTreeNode(String.Format(FloorNodeName, ind.FloorNo))
                If (floorNode Is Nothing) Then Continue For
                ' Tenant and area nodes are created when the first indoor unit needing them
                ' arrives, then reused. A tenant is searched only under its floor, so the same
                ' tenant number on two floors gives two nodes. A missing tenant or area name skips
                ' the unit.
                Dim tenantNode As TreeNode = Me.GetTreeNode(String.Format(TenantNodeName, ind.TenantNo), floorNode)
                If (tenantNode Is Nothing) Then
                    Dim tenantName As ZoneNameEntity = Me.Settings.ZoneNameSetting.TenantNames.GetEntity(ind.TenantNo)
                    If (tenantName Is Nothing) Then
                        Continue For
                    Else
                        tenantNode = New TreeNode()
                        tenantNode.Text = tenantName.Name
                        tenantNode.Name = String.Format(TenantNodeName, tenantName.No)
                        floorNode.Nodes.Add(tenantNode)
                    End If
                End If
                Dim areaNode As TreeNode = Me.GetTreeNode(String.Format(AreaNodeName, ind.AreaNo), tenantNode)
                If (areaNode Is Nothing) Then
                    Dim areaName As ZoneNameEntity = Me.Settings.ZoneNameSetting.AreaNames.GetEntity(ind.AreaNo)
                    If (areaName Is Nothing) Then
                        Continue For
                    Else
                        areaNode = New TreeNode()
                        areaNode.Text = areaName.Name
                        areaNode.Name = String.Format(AreaNodeName, areaName.No)
                        tenantNode.Nodes.Add(areaNode)
                    End If
                End If
                Dim indNode As New TreeNode
                indNode.Text = ind.UnitName
                indNode.Name = String.Format(Me.IndoorNodeName, ind.No)
                areaNode.Nodes.Add(indNode)
            Next
            ' 子ノードを持たないフロアのノードを削除する
            Dim rmnodes As New List(Of TreeNode)
            ' Only top-level floor nodes are pruned; a tenant added just before an area lookup
            ' failed stays even without children.
            For Each node As TreeNode In Me.ZoneNameTreeView.Nodes
                If (node.Nodes.Count = 0) Then
                    rmnodes.Add(node)
                End If
            Next
            For Each rmnode As TreeNode In rmnodes
                Me.ZoneNameTreeView.Nodes.Remove(rmnode)
            Next
            Me.ZoneNameTreeView.ExpandAll()
            ' If no node with the old top node's name survives, the view scrolls to the first
            ' floor, or stays empty when there are no floors.
            Dim selecteNode As TreeNode = If(topNode Is Nothing, Nothing, Me.GetTreeNode(topNode.Name))
            If selecteNode Is Nothing Then
                If Me.ZoneNameTreeView.Nodes.Count > 0 Then
                    Me.ZoneNameTreeView.TopNode = Me.ZoneNameTreeView.Nodes(0)
                End If
            Else
                Me.ZoneNameTreeView.TopNode = selecteNode
            End If
        Finally
            ' EndUpdate sits in Finally so the view is not left frozen if the rebuild throws.
            Me.ZoneNameTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Searches every root depth-first and returns the first match in preorder, or Nothing when no
    ''' node has that name.
    ''' </summary>
    Private Function GetTreeNode(ByVal targetNodeName As String) As TreeNode
        For Each rootNode As TreeNode In Me.ZoneNameTreeView.Nodes
            Dim ret As TreeNode = Me.GetTreeNode(targetNodeName, rootNode)
            If ret IsNot Nothing Then
                Return ret
            End If
        Next
        Return Nothing
    End Function

    Private Function GetTreeNode(ByVal targetNodeName As String, ByVal targetNodes As TreeNode) As TreeNode
        ' A null or empty name never matches, even a node whose Name is empty.
        If String.IsNullOrEmpty(targetNodeName) Then
            Return Nothing
        End If
        If targetNodes.Name = targetNodeName Then
            Return targetNodes
        End If
        For Each node As TreeNode In targetNodes.Nodes
            Dim ret As TreeNode = Me.GetTreeNode(targetNodeName, node)
            If ret IsNot Nothing Then
                Return ret
            End If
        Next
        Return Nothing
    End Function

#Region "TreeView Text"
    ''' <summary>
    ''' Example: roots A and B, where A has children x and y, give "+---A", "|   +---x", "|
    ''' +---y", "+---B". A is not last, so its children get the prefix "|   ". Each root's subtree
    ''' text follows its own line.
    ''' </summary>
    Private Function MakeTreeText() As StringBuilder
        Dim retBuilder As StringBuilder = New StringBuilder()
        For index As Integer = 0 To Me.ZoneNameTreeView.Nodes.Count - 1
            Dim nd As TreeNode = Me.ZoneNameTreeView.Nodes(index)
            Dim newString As String
            If index < Me.ZoneNameTreeView.Nodes.Count - 1 Then
                newString = $"{Me.TreeLineNext}{New String(" "c, 2)}"
                retBuilder.AppendLine($"{Me.TreeLineNode}{nd.Text}")
            Else
                newString = New String(" "c, 4)
                retBuilder.AppendLine($"{Me.TreeLineNodeEnd}{nd.Text}")
            End If
            retBuilder.Append(MakeTreeText(nd, newString).ToString())
        Next
        Return retBuilder
    End Function

    ''' <summary>
    ''' nestString is the prefix for this depth. Each child extends it with "|   " when later
    ''' siblings follow, or four spaces when it is last. That way, vertical bars continue only
    ''' beside branches that still have nodes below.
    ''' </summary>
    Private Function MakeTreeText(ByVal targetNodes As TreeNode, ByVal nestString As String) As StringBuilder
        Dim retBuilder As StringBuilder = New StringBuilder()
        For index As Integer = 0 To targetNodes.Nodes.Count - 1
            Dim nd As TreeNode = targetNodes.Nodes(index)
            Dim newString As String
            If index < targetNodes.Nodes.Count - 1 Then
                newString = $"{nestString}{Me.TreeLineNext}{New String(" "c, 2)}"
                retBuilder.AppendLine($"{nestString}{Me.TreeLineNode}{nd.Text}")
            Else
                newString = $"{nestString}{New String(" "c, 4)}"
                retBuilder.AppendLine($"{nestString}{Me.TreeLineNodeEnd}{nd.Text}")
            End If
            retBuilder.Append(MakeTreeText(nd, newString).ToString())
        Next
        Return retBuilder
    End Function

#End Region
End Class
