' Extends BasicSheet into a grid for editing settings. It prompts through MessageManager when a
' cell value is invalid or text holds excluded characters. It snaps resized columns and rows back
' to the minimums from SheetSetting, limits clipboard use to a single cell, and binds Escape to
' restore the cell value. _isChecked and _hasErrorText carry the prompt outcome between CellNotify
' and LeaveEdit. _Reentrant keeps the resize handlers from re-entering, and IsRunning lets an
' outer caller hold BeginOperation/EndOperation off so nested calls do not toggle drawing.
Imports GrapeCity.Win.ElTabelleSheet.Formula
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.BusinessLogic
Imports PSC.Framework.Util


Namespace UI.Forms.Control
<System.ComponentModel.LicenseProviderAttribute(GetType(System.ComponentModel.LicenseProvider))> _
Public Class SettingSheet
    Inherits BasicSheet
    ''' <summary>
    ''' Backing field for MessageManager. The getter creates it on first use, so assigning Nothing
    ''' only causes a fresh instance on the next read.
    ''' </summary>
    Private _messageManager As PSC.Framework.UI.Forms.Control.MessageManager

    ''' <summary>
    '''  メッセージ管理クラス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MessageManager() As PSC.Framework.UI.Forms.Control.MessageManager
        Get
            If _messageManager Is Nothing Then
                _messageManager = New PSC.Framework.UI.Forms.Control.MessageManager
            End If
            Return _messageManager
        End Get
        Set(ByVal value As PSC.Framework.UI.Forms.Control.MessageManager)
            _messageManager = value
        End Set
    End Property

    Private _sheetSetting As SheetSetting
    ''' <summary>
    ''' Set True when the user answers Cancel to an invalid-value prompt. The next EditValueInvalid
    ''' on an empty number cell then passes once without prompting. It is cleared after that use and
    ''' in every exit of LeaveEdit.
    ''' </summary>
    Private _isChecked As Boolean = False
    ''' <summary>
    ''' True only after the user answers OK to a prompt and stays in the invalid edit. Every
    ''' CellNotify resets it first.
    ''' </summary>
    Private _hasErrorText As Boolean = False

    ''' <summary>
    ''' シートでの状態変更イベント起動
    ''' </summary>
    ''' <remarks></remarks>
    Private _Reentrant As Boolean = True
    ''' <summary>
    ''' Set False by the resize handlers while they correct sizes, so the size they assign does not
    ''' run the handler again. Callers can also clear it to skip minimum-size enforcement.
    ''' </summary>
    Public Property Reentrant() As Boolean
        Get
            Return _Reentrant
        End Get
        Set(value As Boolean)
            _Reentrant = value
        End Set
    End Property

    Private _IsRunning As Boolean = False

    ''' <summary>
    ''' While True, BeginOperation and EndOperation return at once, so an outer operation keeps
    ''' Redraw and AutoCalculate off through nested calls.
    ''' </summary>
    Public Property IsRunning() As Boolean
        Get
            Return _IsRunning
        End Get
        Set(ByVal value As Boolean)
            _IsRunning = value
        End Set
    End Property


    ''' <summary>
    ''' テキスト禁止文字
    ''' </summary>
    ''' <remarks></remarks>
    Private _ExclusionString As String = "\/:;*?""'&<>|,#"
    ''' <summary>
    ''' Passed with SystemType to StringUtility.HasExclusionCharacter when a text edit ends.
    ''' </summary>
    Public Property ExclusionString() As String
        Get
            Return _ExclusionString
        End Get
        Set(ByVal value As String)
            _ExclusionString = value
        End Set
    End Property

    Private _SystemType As SystemTypes = -1
    Public Property SystemType() As SystemTypes
        Get
            Return _SystemType
        End Get
        Set(ByVal value As SystemTypes)
            _SystemType = value
        End Set
    End Property

    ''' <summary>
    '''  設定シート
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SheetSetting() As SheetSetting
        Get
            ' Created lazily so the resize handlers can always query GetSizeColumn/GetSizeRow.
            If _sheetSetting Is Nothing Then
                _sheetSetting = New SheetSetting()
            End If
            Return _sheetSetting
        End Get
        Set(ByVal value As SheetSetting)
            _sheetSetting = value
        End Set
    End Property

    ''' <summary>
    ''' エラーテキストの有無
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasErrorText() As Boolean
        Get
            Return _hasErrorText
        End Get
    End Property

    ''' <summary>
    ''' The row's error text and flag are cleared on every notification, so they stay set only when
    ''' the current invalid edit is kept by the user.
    ''' </summary>
    Private Sub SettingSheet_CellNotify(ByVal sender As Object, ByVal e As CellNotifyEventArgs) Handles Me.CellNotify
        Me.Rows(e.Position.Row).ErrorText = String.Empty
        Me._hasErrorText = False

        Select Case e.Name

            Case CellNotifyEvents.EditValueInvalid

                ' Only InvalidEventArgs carries the Restore and Cancel switches used below.
                If Not TypeOf e.CellEvent Is InvalidEventArgs Then Exit Select

                Dim hasNull As Boolean = False
                ' A number cell left empty counts as a null. After an earlier Cancel it is let
                ' through once instead of prompting again.
                If TypeOf Me(e.Position.Column, e.Position.Row).Editor Is Editors.NumberEditor Then
                    If Me(e.Position.Column, e.Position.Row).Value Is Nothing Then
                        hasNull = True
                    End If
                End If

                If (hasNull AndAlso _isChecked) Then
                    _isChecked = False
                    Exit Select
                End If

                'メッセージ表示
                Me.Rows(e.Position.Row).ErrorText = MessageManager.GetMessage(901)
                ' OK keeps the editor open on the invalid input: Restore False keeps the typed
                ' text and Cancel True blocks leaving. The row error text stays set. Cancel clears
                ' the error and arms _isChecked.
                If MessageManager.Show(902, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                    'OKの処理
                    Dim ev As InvalidEventArgs = CType(e.CellEvent, InvalidEventArgs)
                    ev.Restore = False
                    ev.Cancel = True
                    _isChecked = False
                    _hasErrorText = True
                Else
                    'Cancelの処理
                    Me.Rows(e.Position.Row).ErrorText = String.Empty
                    _isChecked = True
                    _hasErrorText = False
                    Exit Select
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Outside edit mode, Delete and Backspace are marked handled for any cell whose editor is not
    ''' a TextEditor, which suppresses the sheet's default handling of those keys.
    ''' </summary>
    Private Sub SettingSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' No active row means there is no cell to inspect.
        If Me.ActivePosition.Row < 0 Then
            Exit Sub
        End If

        Dim obj As Object
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                obj = Me.GetCellInfo(Me.ActivePosition, CellInfo.Editor)
                If Not Me.EditState AndAlso Not TypeOf obj Is TextEditor Then
                    e.Handled = True        'テキスト編集以外の場合はここでキー押下処理を抑止する。
                End If
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' When a text cell leaves edit, single-line editors are first stripped of line breaks, then
    ''' the text is checked for excluded characters. On a hit the user may stay in the edit (OK) or
    ''' restore the old value (Cancel). The Finally always clears _isChecked, whichever path exits.
    ''' </summary>
    Private Sub SettingSheet_LeaveEdit(ByVal sender As Object, ByVal e As LeaveEditEventArgs) Handles Me.LeaveEdit
        Dim txtEditor As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor
        Try
            ' Points CellPosition at the active cell before its editor is read through
            ' GetCellInfo.
            CellPosition = ActivePosition
            Dim obj As Object = Me.GetCellInfo(CellPosition, CellInfo.Editor)
            If Not TypeOf obj Is GrapeCity.Win.ElTabelleSheet.Editors.TextEditor Then
                Exit Sub
            End If

            txtEditor = CType(obj, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
            If Not txtEditor.MultiLine Then
                Dim val As String = Me.ActiveCell.Text
                ' Removes CR and LF one at a time, so "ab" CR LF "cd" becomes "abcd".
                Dim chars As Char() = New Char() {ChrW(13), ChrW(10)}
                For Each c In chars
                    val = val.Replace(c, "")
                Next
                Me.ActiveCell.Text = val
            End If

            '文字禁則は事前に解除
            If Not StringUtility.HasExclusionCharacter(ExclusionString, Me.ActiveCell.Text, SystemType) Then
                Exit Sub
            End If
            Me.Rows(Me.ActivePosition.Row).ErrorText = MessageManager.GetMessage(904)
            If MessageManager.Show(902, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                'OKの処理
                e.Cancel = True
                _hasErrorText = True
                Exit Sub
            End If

            'Cancelの処理
            Me.CancelEdit(sender, New ShortCutNotifyEventArgs(Me.ActivePosition, New GrapeCity.Win.ElTabelleSheet.KeyAction() {GrapeCity.Win.ElTabelleSheet.KeyAction.CancelEdit}))
            _hasErrorText = False

        Finally
            _isChecked = False
        End Try

    End Sub

    ''' <summary>
    ''' Sorting is off and edit text is not highlighted when editing begins.
    ''' </summary>
    Public Sub New()
        Me.SortEnabled = False
        Me.HighlightEditText = False
    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Initialize()
        ' The base setup runs before drop-down is disabled and the Escape shortcut is registered.
        MyBase.Initialize()

        AllowDropDown = False

        AddKeyAction()
    End Sub

    ''' <summary>
    ''' Has no action. EndOperation raises this event through OnScroll.
    ''' </summary>
    Private Sub SettingSheet_Scroll(sender As Object, e As EventArgs) Handles Me.Scroll

    End Sub


    ''' <summary>
    ''' Each column in the resized span is checked against its SheetSizeEntity. Columns with no
    ''' entry are skipped, and the new size is raised to MinimumWidth when it is smaller. Example:
    ''' Start 2, Count 3, Size 10, MinimumWidth 30 sets columns 2 to 4 to width 30. Redraw is read
    ''' before BeginOperation turns it off, so EndOperation runs only if drawing was on when the
    ''' event arrived.
    ''' </summary>
    Private Sub SettingSheet_ColumnWidthChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ResizedEventArgs) Handles Me.ColumnWidthChanged
        Dim lastRedraw As Boolean = Me.Redraw
        If Not _Reentrant Then Return
        Try
            BeginOperation()
            ' Cleared before assigning Width, whose own ColumnWidthChanged then returns at the
            ' guard above.
            _Reentrant = False
            Dim sheet As Sheet = DirectCast(sender, Sheet)
            For x As Integer = e.SpanSize.Start To e.SpanSize.Start + e.SpanSize.Count - 1
                Dim m As SheetSizeEntity = SheetSetting.GetSizeColumn(sheet, x)
                If (m Is Nothing) Then
                    Continue For
                End If
                If (e.SpanSize.Size < m.MinimumWidth) Then
                    sheet.Columns(x).Width = m.MinimumWidth
                End If
            Next
        Catch ex As Exception
            ' Rethrows unchanged. The Finally still restores _Reentrant and drawing.
            Throw
        Finally
            _Reentrant = True
            If (lastRedraw) Then
                EndOperation()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Same minimum enforcement as for columns, using GetSizeRow and MinimumHeight.
    ''' </summary>
    Private Sub SettingSheet_RowHeightChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ResizedEventArgs) Handles Me.RowHeightChanged
        Dim lastRedraw As Boolean = Me.Redraw
        If Not _Reentrant Then Return
        Try
            BeginOperation()
            ' Cleared before assigning Height, so the resulting RowHeightChanged exits at the
            ' guard.
            _Reentrant = False
            Dim sheet As Sheet = DirectCast(sender, Sheet)
            For y As Integer = e.SpanSize.Start To e.SpanSize.Start + e.SpanSize.Count - 1
                Dim m As SheetSizeEntity = SheetSetting.GetSizeRow(sheet, y)
                If (m Is Nothing) Then
                    Continue For
                End If
                If (e.SpanSize.Size < m.MinimumHeight) Then
                    sheet.Rows(y).Height = m.MinimumHeight
                End If
            Next
        Catch ex As Exception
            Throw
        Finally
            _Reentrant = True
            If (lastRedraw) Then
                EndOperation()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Any block selection turns clipboard keys off. EnteredCell decides when they come back.
    ''' </summary>
    Private Sub SettingSheet_BlockSelected(sender As Object, e As BlockSelectedEventArgs) Handles Me.BlockSelected
        'Clipboardはキーバインドしない
        Me.AllowClipboard = False
 
    End Sub

    ''' <summary>
    ''' Clipboard stays on only when the selection is exactly one block of one cell. Example: a
    ''' block of one row and two columns has ColumnCount 2 and disables it.
    ''' </summary>
    Private Sub SettingSheet_EnteredCell(sender As Object, e As EventArgs) Handles Me.EnteredCell
        Dim rangs As Range() = Me.GetBlocks(BlocksType.Select)
        Dim allowClip As Boolean = True
        If rangs.Length <> 1 OrElse rangs(0).RowCount > 1 OrElse rangs(0).ColumnCount > 1 Then
            allowClip = False
        End If
        Me.AllowClipboard = allowClip
    End Sub

    ''' <summary>
    ''' Cut is always refused. Copy and Paste are intercepted only for combo and number editors and
    ''' tab-free text. Everything else falls through to the sheet's default handling.
    ''' </summary>
    Private Sub SettingSheet_ClippingData(sender As Object, e As ClippingDataEventArgs) Handles Me.ClippingData
        Select Case e.ClippingAction
            Case ClippingAction.Cut
                e.Cancel = True
            Case ClippingAction.Copy

                ' Only a combo cell with text copies its displayed text and cancels the default
                ' copy.
                If Not TypeOf Me.ActiveCell.Editor Is Editors.SuperiorComboEditor Then
                    Exit Sub
                End If

                If String.IsNullOrEmpty(Me.ActiveCell.Text) Then
                    Exit Sub
                End If

                Clipboard.SetText(Me.ActiveCell.Text)
                e.Cancel = True
                Exit Sub

            Case ClippingAction.Paste
                Dim clipText As String = Clipboard.GetText()

                ' Text with a tab spans several cells and is refused.
                If clipText.Contains(ControlChars.Tab) Then
                    e.Cancel = True
                    Exit Sub
                End If

                If TypeOf Me.ActiveCell.Editor Is Editors.SuperiorComboEditor Then
                    Dim comboEditor As Editors.SuperiorComboEditor = CType(Me.ActiveCell.Editor, Editors.SuperiorComboEditor)

                    ' The pasted text is applied only if it exactly matches a display string in
                    ' the list. The default paste is cancelled either way.
                    Dim index As Integer = comboEditor.FindStringExact(clipText, Editors.TargetMember.DisplayString)
                    If index > -1 Then
                        Me.SetText(Me.ActivePosition, clipText)
                    End If

                    e.Cancel = True
                    Exit Sub
                ElseIf e.Data Is Nothing AndAlso TypeOf Me.ActiveCell.Editor Is Editors.NumberEditor Then

                    ' The default paste is cancelled first, so non-numeric or out-of-range text
                    ' pastes nothing. Example: "150" with MaxValue 100 exits without a change.
                    e.Cancel = True

                    If Not NumberUtils.IsNumeric(clipText) Then
                        Exit Sub
                    End If

                    Dim cellvalue As Decimal = Convert.ToDecimal(clipText)
                    Dim numberEditor As Editors.NumberEditor = CType(Me.ActiveCell.Editor, Editors.NumberEditor)
                    If cellvalue > numberEditor.MaxValue Then
                        Exit Sub
                    ElseIf cellvalue < numberEditor.MinValue Then
                        Exit Sub
                    End If

                    Me.SetValue(Me.ActivePosition, cellvalue)
                End If


                Exit Sub
        End Select


    End Sub

    ''' <summary>
    ''' Turns off drawing and recalculation for batch changes. It must be paired with EndOperation.
    ''' </summary>
    Public Sub BeginOperation()
        If IsRunning Then
            Exit Sub
        End If
        Me.Redraw = False
        Me.AutoCalculate = False
    End Sub
    Public Sub EndOperation()
        If IsRunning Then
            Exit Sub
        End If

        ' Raises Scroll with Nothing arguments before drawing and calculation are turned back on.
        Me.OnScroll(Me, Nothing)
        Me.Redraw = True
        Me.AutoCalculate = True
    End Sub
    ''' <summary>
    ''' Selects the cells from column left, row top to column right, row bottom by replacing
    ''' CellRange.
    ''' </summary>
    Public Sub SelectRange(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Dim newCellRange As New Range(left, top, right, bottom)
        Me.CellRange = newCellRange

    End Sub

    ''' <summary>
    ''' Binds Escape to the CancelEdit key action, and its notification to the CancelEdit handler
    ''' below.
    ''' </summary>
    Private Sub AddKeyAction()

        'array作成
        Dim action As KeyAction() = {KeyAction.CancelEdit} '資料のｻﾝﾌﾟﾙでは引数の型をCancelEditでなくCancelEdit()と指定。ｺﾝﾊﾟｲﾗの都合上この形にした。
        Dim sc As New ShortCut(Keys.Escape, action)

        'event追加
        AddHandler sc.ShortCutNotify, AddressOf CancelEdit

        'ｼｮｰｶｯﾄ追加
        Me.ShortCuts.Add(sc)
    End Sub
    ''' <summary>
    ''' Acts only during an edit. It clears the row's error text and writes the cell's stored value
    ''' back over the editor's current value.
    ''' </summary>
    Private Sub CancelEdit(ByVal sender As Object, ByVal e As ShortCutNotifyEventArgs)
        'SpreadではESCDキーの取消が破棄されないためココで修正
        If Not Me.EditState Then Exit Sub

        Me.Rows.Item(e.Position.Row).ErrorText = String.Empty

        Me.CellPosition = Me.ActivePosition
        Me.ActiveCell.Value = Me.CellValue

    End Sub

    Public Function CloneEditor(ByVal column As Column) As Editors.GridEditor
        ' Reflection picks a non-public instance method named Clone on the editor's runtime type
        ' when one exists. Otherwise the public Clone is called.
        Dim invokeInfo As System.Reflection.MethodInfo = column.Editor.[GetType]().GetMethod("Clone", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        If invokeInfo Is Nothing Then
            Return DirectCast(column.Editor.Clone(), Editors.GridEditor)
        Else
            Return DirectCast(invokeInfo.Invoke(column.Editor, Nothing), Editors.GridEditor)
        End If
    End Function

    ''' <summary>
    ''' 選択された範囲からTopRowを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedTopRow() As Integer
        ' Reads only the first selection block. It returns -1 when there is no block or the block
        ' is empty.
        Dim rangs As Range() = Me.GetBlocks(BlocksType.Select)
        If rangs.Length = 0 Then
            Return -1
        End If
        If rangs(0).IsEmpty Then
            Return -1
        End If

        Return rangs(0).TopRow
    End Function

    ''' <summary>
    ''' 選択された範囲からBottomRowを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedBottomRow() As Integer
        ' Same rules as GetSelectedTopRow, returning the first block's bottom row.
        Dim rangs As Range() = Me.GetBlocks(BlocksType.Select)
        If rangs.Length = 0 Then
            Return -1
        End If
        If rangs(0).IsEmpty Then
            Return -1
        End If

        Return rangs(0).BottomRow
    End Function

    ''' <summary>
    ''' 選択されている（意図通りでない場合あり）行Indexのリストを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedRowIndexList() As List(Of Integer)
        ' Merges every row of every selected range without duplicates and sorts ascending.
        ' Example: rows 5 to 6 and rows 2 to 5 give 2, 3, 4, 5, 6.
        Dim rangs As Range() = Me.GetSelectedRows
        Dim result As List(Of Integer) = New List(Of Integer)
        For Each rang As Range In rangs
            For i As Integer = rang.TopRow To rang.BottomRow
                If Not result.Contains(i) Then
                    result.Add(i)
                End If
            Next
        Next
        result.Sort()

        Return result
    End Function


    ''' <summary>
    ''' Autofits only when the sheet sits in a top-level control that is visible.
    ''' </summary>
    Public Sub AutofitRowHeightFix()

        '非表示の場合の不正動作を抑止
        'NOTE: Autofitはコストの高い処理(１回400ms)のため多発するのを抑止
        'NOTE: StackOverFlowが発生するため一応抑止＆原因診断
        If Me.TopLevelControl IsNot Nothing AndAlso Me.TopLevelControl.Visible Then
            Me.AutofitRowHeight()
        End If

    End Sub


    ''' <summary>
    ''' Returns True only outside edit mode and only for paging, Home/End and arrow keys.
    ''' </summary>
    Public Function CheckPossibilityReleseSelection(ByVal e As KeyEventArgs) As Boolean
        If Me.EditState Then
            Return False
        End If

        Select Case e.KeyCode
            Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down
                Return True
            Case Else
                Return False
        End Select

    End Function

End Class
End Namespace
