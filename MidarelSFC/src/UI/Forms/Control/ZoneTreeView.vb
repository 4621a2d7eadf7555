' Gives a TreeView drag-over feedback. The node under the pointer takes the system highlight
' colours. The drop effect is Copy over unselected nodes and None over the selected node. Hovering
' 300 ms scrolls hidden neighbours into view, and 800 ms expands the node. _currentOverNode and
' _hoverStartTime hold this between DragOver calls and are reset on DragLeave and DragDrop.
' MouseUp only restores colours.
Imports System.Windows.Forms

Namespace UI.Forms.Control
Public Class ZoneTreeView
    Inherits TreeView

    Private _currentOverNode As TreeNode
    ''' <summary>
    ''' MinValue means no hover timing has started. The first DragOver replaces it with the current
    ''' time.
    ''' </summary>
    Private _hoverStartTime As DateTime = DateTime.MinValue

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        If _currentOverNode IsNot Nothing Then
            ' Restores the node to the tree's own colours, undoing the hover highlight.
            _currentOverNode.BackColor = _currentOverNode.TreeView.BackColor
            _currentOverNode.ForeColor = _currentOverNode.TreeView.ForeColor
        End If

        '状態クリア
        _currentOverNode = Nothing
        _hoverStartTime = DateTime.MinValue
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drgevent)
        If DateTime.Equals(_hoverStartTime, DateTime.MinValue) Then
            _hoverStartTime = DateTime.Now
        End If

        ' Drag coordinates are in screen space. Subtracting the control's screen origin gives the
        ' client point that GetNodeAt expects.
        Dim screenPoint As System.Drawing.Point = PointToScreen(System.Drawing.Point.Empty)
        Dim currentNode As TreeNode = Me.GetNodeAt(drgevent.X - screenPoint.X, drgevent.Y - screenPoint.Y)
        If currentNode IsNot Nothing Then
            ' Example: a hover begun 850 ms ago gives ts 850, which expands the node and restarts
            ' the timer. At 400 ms only the neighbours are scrolled into view.
            Dim ts As Integer = CInt(DateTime.Now.Subtract(_hoverStartTime).TotalMilliseconds)
            If ts >= 800 Then
                'ノードを展開する
                currentNode.Expand()
                _hoverStartTime = DateTime.Now
            ElseIf ts >= 300 Then
                If currentNode.PrevVisibleNode IsNot Nothing AndAlso Not currentNode.PrevVisibleNode.IsVisible Then
                    currentNode.PrevVisibleNode.EnsureVisible()
                    _hoverStartTime = DateTime.Now
                End If

                If currentNode.NextVisibleNode IsNot Nothing AndAlso Not currentNode.NextVisibleNode.IsVisible Then
                    currentNode.NextVisibleNode.EnsureVisible()
                    _hoverStartTime = DateTime.Now
                End If
            End If
        End If

        ' On entering a different node, the previous highlight is removed. A new unselected node
        ' is highlighted and its timer restarts.
        If currentNode IsNot _currentOverNode Then
            If _currentOverNode IsNot Nothing Then
                '最後にマウスが乗っていたノードを非選択状態を戻す
                _currentOverNode.BackColor = _currentOverNode.TreeView.BackColor
                _currentOverNode.ForeColor = _currentOverNode.TreeView.ForeColor
            End If

            If currentNode IsNot Nothing Then
                If Not currentNode.IsSelected Then
                    'マウスが乗っているノードを選択状態にする
                    currentNode.BackColor = SystemColors.Highlight
                    currentNode.ForeColor = SystemColors.HighlightText
                    _hoverStartTime = DateTime.Now

                    drgevent.Effect = DragDropEffects.Copy
                Else
                    ' Dropping on the selected node is refused.
                    drgevent.Effect = DragDropEffects.None
                End If
            End If

            _currentOverNode = currentNode
        Else
            ' While staying on the same node, or on no node, the effect is None only over the
            ' selected node and Copy otherwise.
            If currentNode IsNot Nothing AndAlso currentNode.IsSelected Then
                drgevent.Effect = DragDropEffects.None
            Else
                drgevent.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        If _currentOverNode IsNot Nothing Then
            _currentOverNode.BackColor = _currentOverNode.TreeView.BackColor
            _currentOverNode.ForeColor = _currentOverNode.TreeView.ForeColor
        End If

        '状態クリア
        _currentOverNode = Nothing
        _hoverStartTime = DateTime.MinValue
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Clears the hovered node but leaves _hoverStartTime as it was.
        If _currentOverNode IsNot Nothing Then
            _currentOverNode.BackColor = _currentOverNode.TreeView.BackColor
            _currentOverNode.ForeColor = _currentOverNode.TreeView.ForeColor
        End If

        '状態クリア
        _currentOverNode = Nothing
    End Sub
End Class
End Namespace
