' Wraps a SettingSheet grid together with a Settings entity and gives subclasses shared helpers:
' operation bracketing, input validation, per-cell editor limits, string length checks and IP edit
' tracking. BeginOperation and EndOperation call through to the sheet only while IsOperation is
' False and the sheet is not running. Public callers such as Copy(count) and BeginSheetUpdate set
' IsOperation to True right after beginning, so begin calls made inside them are skipped. Editing
' actions throw NotSupportedException unless a subclass overrides them. Copy(count) repeatedly
' drives the subclass's single-row Copy.
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports PSC.Framework.Util

Namespace Sheets

    Public MustInherit Class AbstractSheets

        ''' <summary>
        ''' Grid that every helper reads and writes, assigned once by the constructor.
        ''' </summary>
        Private _sheets As SettingSheet

        Private _settings As Midarel.Entity.Settings

        ''' <summary>
        ''' 操作中True
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsOperation As Boolean = False

        Protected ReadOnly Property Sheets As SettingSheet
            Get
                Return _sheets
            End Get
        End Property

        Protected ReadOnly Property Settings As Midarel.Entity.Settings
            Get
                Return _settings
            End Get
        End Property

        ''' <summary>
        ''' Subclasses fill the sheet from their data here.
        ''' </summary>
        Public MustOverride Sub SetValue()

        Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            _sheets = sheets
            _settings = settings
        End Sub

        ''' <summary>
        ''' Formats a message through the sheet's MessageManager, passing args on for substitution.
        ''' Throws NotSupportedException when the sheet has no manager.
        ''' </summary>
        Protected Function GetMessage(ByVal messageID As MessageID, ByVal ParamArray args() As Object) As String

            If _sheets.MessageManager Is Nothing Then
                Throw New NotSupportedException
            End If

            Return _sheets.MessageManager.GetMessage(messageID, args)
        End Function

        ''' <summary>
        ''' Default for a grid that does not support adding rows.
        ''' </summary>
        Public Overridable Sub Add()
            Throw New NotSupportedException
        End Sub

        ''' <summary>
        ''' Skipped when IsOperation is already True, so an inner begin does not restart a running
        ''' operation. Also skipped when the sheet reports IsRunning.
        ''' </summary>
        Protected Sub BeginOperation()
            If Not Me.IsOperation Then
                If _sheets.IsRunning Then
                    Return
                End If

                Me.Sheets.BeginOperation()
            End If
        End Sub

        ''' <summary>
        ''' 入力エラーがある場合、例外をスローします。
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Check()
            ' Validates only rows and columns that are both visible and enabled, in row-major
            ' order, and stops at the first bad cell. An empty or null text raises I214. Text that
            ' is only whitespace raises I238, so "  " fails the second test but not the first.
            For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                If Me.Sheets.Rows(rowIndex).Hidden Then
                    Continue For
                End If

                If Not Me.Sheets.Rows(rowIndex).Enabled Then
                    Continue For
                End If

                For columnIndex As Integer = 0 To Me.Sheets.Columns.Count - 1
                    If Me.Sheets.Columns(columnIndex).Hidden Then
                        Continue For
                    End If

                    If Not Me.Sheets.Columns(columnIndex).Enabled Then
                        Continue For
                    End If

                    If String.IsNullOrEmpty(Me.Sheets.GetText(columnIndex, rowIndex)) Then
                        Throw New InadequateInputException(MessageID.I214, Me.Sheets, columnIndex, rowIndex)
                    End If

                    If String.IsNullOrEmpty(Me.Sheets.GetText(columnIndex, rowIndex).Trim) Then
                        Throw New InadequateInputException(MessageID.I238, Me.Sheets, columnIndex, rowIndex)
                    End If
                Next
            Next
        End Sub

        Public Overridable Sub Copy()
            Throw New NotSupportedException
        End Sub

        ''' <summary>
        ''' The selection bounds are read once before any copy runs. Each pass selects every row in
        ''' turn and calls the parameterless Copy. Rows are selected as a 1-based range, so rowIndex
        ''' 0 becomes "1:1". With count 2 and rows 3 to 4 selected, Copy runs four times. A count of
        ''' zero or less copies nothing.
        ''' </summary>
        Public Overridable Sub Copy(ByVal count As Integer)
            Try
                Me.BeginOperation()
                Me.IsOperation = True

                Dim selectedTopRow As Integer = Me.Sheets.GetSelectedTopRow()

                Dim selectedBottomRow As Integer = Me.Sheets.GetSelectedBottomRow()

                For copyIndex As Integer = 0 To count - 1
                    For rowIndex As Integer = selectedTopRow To selectedBottomRow
                        Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", rowIndex + 1)))
                        Me.Copy()
                    Next
                Next
            Finally
                ' Runs even when a copy throws, so the flag is cleared and the sheet's operation
                ' still ends.
                Me.IsOperation = False

                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Row heights are autofitted before the sheet's operation ends, but only at the outermost
        ''' level and only when the sheet is not running.
        ''' </summary>
        Protected Sub EndOperation()
            If Not Me.IsOperation Then
                If _sheets.IsRunning Then
                    Return
                End If

                Me.Autofit()

                Me.Sheets.EndOperation()
            End If
        End Sub

        Public Overridable Sub Remove()
            Throw New NotSupportedException
        End Sub

        Public Overridable Sub Insert()
            Throw New NotSupportedException
        End Sub

        ''' <summary>
        ''' Expects the column editor to be a NumberEditor. The editor is read, changed and assigned
        ''' back so that the column picks up the new bound.
        ''' </summary>
        Public Sub SetMinValue(ByVal columnIndex As Integer, ByVal minValue As Decimal)
            Dim editor As NumberEditor = Me.Sheets.Columns(columnIndex).Editor

            editor.MinValue = minValue

            Me.Sheets.Columns(columnIndex).Editor = editor
        End Sub

        ''' <summary>
        ''' Cell-level variant: it reads and writes the editor through GetCellInfo and SetCellInfo
        ''' instead of the column.
        ''' </summary>
        Public Sub SetMinValue(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal minValue As Decimal)
            Dim editor As NumberEditor = Me.Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor)

            editor.MinValue = minValue

            Me.Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
        End Sub

        Public Sub SetMaxValue(ByVal columnIndex As Integer, ByVal maxValue As Decimal)
            Dim editor As NumberEditor = Me.Sheets.Columns(columnIndex).Editor

            editor.MaxValue = maxValue

            Me.Sheets.Columns(columnIndex).Editor = editor
        End Sub

        Public Sub SetMaxValue(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxValue As Decimal)
            Dim editor As NumberEditor = Me.Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor)

            editor.MaxValue = maxValue

            Me.Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
        End Sub

        Public Sub SetNumberFormat(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxLength As Integer, Optional ByVal displayLength As Integer = 1)
            Dim editor As NumberEditor = Me.Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor)

            ' Pads zeros to displayLength, then pads "#" up to maxLength. For example, maxLength 5
            ' with displayLength 1 gives "####0", and with displayLength 3 it gives "##000".
            ' PadLeft never truncates, so a displayLength above maxLength yields only zeros. Every
            ' other format part is copied from the existing formats.
            Dim format As String = String.Empty.PadLeft(displayLength, "0"c).PadLeft(maxLength, "#"c)
            editor.Format = New GrapeCity.Win.ElTabelleSheet.Editors.NumberFormat(format, editor.Format.PositivePrefix, editor.Format.PositiveSuffix, editor.Format.NegativePrefix, editor.Format.NegativeSuffix, editor.Format.Zero, editor.Format.Null)
            editor.DisplayFormat = New GrapeCity.Win.ElTabelleSheet.Editors.NumberFormat(format, editor.DisplayFormat.PositivePrefix, editor.DisplayFormat.PositiveSuffix, editor.DisplayFormat.NegativePrefix, editor.DisplayFormat.NegativeSuffix, editor.DisplayFormat.Zero, editor.DisplayFormat.Null)
            Me.Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
        End Sub

        ''' <summary>
        ''' Expects the cell editor to be a TextEditor and writes it back after setting the limit.
        ''' </summary>
        Public Sub SetMaxLength(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal maxLength As Integer)
            Dim editor As TextEditor = Me.Sheets.GetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor)

            editor.MaxLength = maxLength

            Me.Sheets.SetCellInfo(New Position(columnIndex, rowIndex), CellInfo.Editor, editor)
        End Sub

        Public Overridable Sub Sort()
            Throw New NotSupportedException
        End Sub

        ''' <summary>
        ''' Uses MaxRows rather than Rows.Count as the upper bound.
        ''' </summary>
        Public Sub HiddenAll()
            For rowIndex As Integer = 0 To _sheets.MaxRows - 1
                _sheets.Rows(rowIndex).Hidden = True
            Next
        End Sub

        ''' <summary>
        ''' シートの全体の行数を自動調整します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Autofit()
            Me.Sheets.AutofitRowHeightFix()
        End Sub

        ''' <summary>
        ''' 操作の開始を宣言します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub BeginSheetUpdate()
            Me.BeginOperation()
            Me.IsOperation = True
        End Sub

        ''' <summary>
        ''' 操作の終了を宣言します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EndSheetUpdate()
            Me.IsOperation = False

            Me.EndOperation()
        End Sub

        ''' <summary>
        ''' 文字列インクリメント後に指定した列に入力できるか検査します。
        ''' </summary>
        ''' <param name="column">検査する列インデックス</param>
        ''' <remarks></remarks>
        Public Sub CheckIncrementStringLength(ByVal column As Integer)
            ' Checks the cell in the given column on the active row. Throws M231 when the
            ' incremented text would not fit.
            Dim checkString As String = Me.Sheets.Item(column, Me.Sheets.ActivePosition.Row).Text

            If Not Me.CheckIncrementStringLength(column, checkString) Then
                Throw New ApplicationException(Me.GetMessage(MessageID.M231))
            End If
        End Sub

        ''' <summary>
        ''' 文字列インクリメント後に指定した列に入力できるか検査します。
        ''' </summary>
        ''' <param name="column">検査する列インデックス</param>
        ''' <param name="checkString">検査する文字列</param>
        ''' <remarks></remarks>
        Public Function CheckIncrementStringLength(ByVal column As Integer, ByVal checkString As String) As Boolean

            ' For IndoorSheets and OutdoorSheets, an empty string or text not ending in a digit
            ' passes without a length check. Other sheet types always go on to the increment.
            If TypeOf Me Is IndoorSheets OrElse TypeOf Me Is OutdoorSheets Then
                If String.IsNullOrEmpty(checkString) OrElse Not NumberUtils.IsNumeric(checkString.Substring(checkString.Length - 1, 1)) Then
                    Return True
                End If
            End If

            Dim incrementString As String = StringUtils.IncrementString(checkString)

            Return Me.CheckStringLength(column, incrementString)

        End Function

        ''' <summary>
        ''' 指定した列に指定した文字列が入力できるか検査します。
        ''' </summary>
        ''' <param name="column">検査する列インデックス</param>
        ''' <param name="checkString">検査する文字列</param>
        ''' <remarks></remarks>
        Public Function CheckStringLength(ByVal column As Integer, ByVal checkString As String) As Boolean
            ' Length is measured in UTF-8 bytes, not characters. "ABC" counts 3, while three kana
            ' count 9.
            Dim nowLength As Integer = System.Text.Encoding.UTF8.GetByteCount(checkString)

            ' The limit comes from the TextEditor of the cell in the given column on the active
            ' row. A byte count equal to MaxLength still passes.
            Dim maxLength As TextEditor = DirectCast(Me.Sheets(column, Me.Sheets.ActivePosition.Row).Editor, TextEditor)

            If maxLength.MaxLength < nowLength Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' 指定IPが変更されていればプロパティに設定し、isEditedにTrueを立てます。
        ''' </summary>
        ''' <param name="addressName">プロパティ名</param>
        ''' <remarks></remarks>
        Public Sub SetChangedIpAddress(ByVal e As ValueChangingEventArgs, ByVal addressName As String, ByRef isEdited As Boolean)
            ' Acts only when both the new and old values are strings and they differ ordinally.
            If TypeOf e.Value Is String = False Then Return

            If TypeOf e.OldValue Is String = False Then Return

            If e.Value.ToString.Equals(e.OldValue.ToString, StringComparison.Ordinal) Then Return

            ' The active cell's text is used with underscores removed. It is compared against the
            ' property named addressName on the row's Tag object, read by reflection.
            Dim newValue As String = _sheets.ActiveCell.Text.Replace("_", String.Empty)

            Dim oldValue As String = ReflectionUtils.GetPropertyValue(addressName, _sheets.Rows(e.Position.Row).Tag).ToString

            If newValue.Equals(oldValue, StringComparison.Ordinal) Then
                Return
            Else
                ' The Tag property is written only when it differs. isEdited is only ever set to
                ' True here and never reset, so one flag can collect changes across several calls.
                ReflectionUtils.SetPropertyValue(addressName, _sheets.Rows(e.Position.Row).Tag, newValue)

                isEdited = True
            End If
        End Sub

        ''' <summary>
        ''' 一番目の表示列に移動します。
        ''' </summary>
        ''' <param name="targetRow">移動の行</param>
        Public Sub MoveToFirstVisibleColumn(ByVal targetRow As Integer)
            ' Activates the first non-hidden column in targetRow. When every column is hidden, the
            ' active position stays unchanged.
            For columnPosition As Integer = 0 To Me.Sheets.Columns.Count - 1
                If Not Me.Sheets.Columns(columnPosition).Hidden Then
                    Me.Sheets.ActivePosition = New Position(columnPosition, targetRow)
                    Exit For
                End If
            Next
        End Sub
    End Class
End Namespace
