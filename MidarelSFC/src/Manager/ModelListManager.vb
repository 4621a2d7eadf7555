' Writes the model list workbook. It loads the Excel template named by the ModelList app setting,
' fills its "model" sheet with capacity names taken from the Parameter's equipment entity and
' saves it under a new path. Four row cursors start at row 3 and advance separately, one per
' column block: multi outdoor in column 1, multi indoor in column 2, custom pairs in columns 4-5
' and other pairs in columns 7-8. BeginModelOutput runs ModelOutput on a thread-pool thread and
' reports one progress step per model plus a final state through the events. These are marshalled
' through SynchronizingObject when it is set. MakeModelList does the same filling synchronously,
' without events. The ExcelController stays in a field until Dispose.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Controller
Imports PSC.Framework.UI.Forms.Control
Namespace Manager
    ''' <summary>
    ''' 機種一覧を管理するクラス
    ''' </summary>
    Public Class ModelListManager
        Implements IDisposable

#Region "Constant"
        Private Const ModelSheetName As String = "model"

        ''' <summary>
        ''' Row 3 is the first data row for every block; the column constants are passed as the
        ''' column argument of ExcelController.SetValue.
        ''' </summary>
        Private Const SetTopRow As Integer = 3
        Private Const MultiTopColumn As Integer = 1
        Private Const CustomTopColumn As Integer = 4
        Private Const OtherTopColumn As Integer = 7


#End Region

#Region "Field"

        ''' <summary>
        ''' Shared by every fill step of one run; ModelOutput disposes any earlier controller before
        ''' creating a new one.
        ''' </summary>
        Private _excel As ExcelController
        Private _parameter As Parameter
        Private _messageManager As MessageManager
        ''' <summary>
        ''' Next free row in each column block; each one advances only when its own block receives a
        ''' row.
        ''' </summary>
        Private _multiRowOutdoor As Integer
        Private _multiRowIndoor As Integer
        Private _customRow As Integer
        Private _otherRow As Integer


#Region "Progress処理"
        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke
        Private _processStateChanged As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler
        Private _progressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler
        ''' <summary>
        ''' Number of models processed in the current ModelOutput run; it reaches GetMaxProcess when
        ''' the run completes.
        ''' </summary>
        Private _passProcess As Integer
#End Region

#End Region

#Region "I-SFC"
        ''' <summary>リソースファイルから対応するメッセージの取得を行う</summary>
        ''' <param name="no">メッセージ番号</param>
        Protected Default ReadOnly Property [GetMessage](ByVal no As Integer) As String
            Get
                Return _messageManager.GetMessage(no)
            End Get
        End Property

        ''' <summary>リソースファイルから対応するメッセージの取得を行う</summary>
        ''' <param name="no">メッセージ番号</param>
        ''' <param name="array">置換単語</param>
        Protected Default ReadOnly Property [GetMessage](ByVal no As Integer, _
           ByVal ParamArray array() As Object) As String
            Get
                Return _messageManager.GetMessage(no, array)
            End Get
        End Property
#End Region

#Region "Progress"
        ''' <summary>
        ''' 呼び出し先のコントロールを取得、設定します。
        ''' </summary>
        Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal Value As System.ComponentModel.ISynchronizeInvoke)
                _synchronizingObject = Value
            End Set
        End Property

        ''' <summary>
        ''' 処理状態が変化したときに生じます。
        ''' </summary>
        Public Custom Event ProcessStateChanged As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler
            AddHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
                ' The handlers are kept in a field, not in a normal event, so OnProcessStateChange
                ' can pass the combined delegate to ISynchronizeInvoke.BeginInvoke.
                _processStateChanged = CType(System.Delegate.Combine(_processStateChanged, value), PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
                _processStateChanged = CType(System.Delegate.Remove(_processStateChanged, value), PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
                ' RaiseEvent invokes handlers directly on the current thread; the On... methods
                ' are the path that honours SynchronizingObject.
                If _processStateChanged IsNot Nothing Then
                    _processStateChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        ''' <summary>
        ''' 内部的な処理の進捗状況を通知します.
        ''' </summary>
        Public Custom Event ProgressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler
            AddHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
                _progressChanged = CType(System.Delegate.Combine(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
                _progressChanged = CType(System.Delegate.Remove(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
                If _progressChanged IsNot Nothing Then
                    _progressChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

#End Region


#Region "Constructor"
        Public Sub New(ByVal messageManager As MessageManager, ByVal parameter As Parameter)
            _messageManager = messageManager
            _parameter = parameter
        End Sub
#End Region

#Region "Method"
        Public Sub BeginModelOutput(ByVal savePath As String)
            ' The delegate's BeginInvoke runs ModelOutput on a thread-pool thread and returns at
            ' once. The IAsyncResult is never awaited, so the outcome reaches callers only through
            ' ProcessStateChanged, which ModelOutput raises for both success and failure.
            Dim dlg As New ModelOutputDelegate(AddressOf Me.ModelOutput)
            ' 非同期呼び出しの開始
            Dim ar As IAsyncResult = dlg.BeginInvoke(savePath, Nothing, Nothing)

        End Sub
        Private Sub ModelOutput(ByVal savePath As String)
            Try
                ' Releases the workbook from any earlier run before a new one is loaded.
                If _excel IsNot Nothing Then _excel.Dispose()
                ' Resets progress so each run counts from zero up to GetMaxProcess.
                _passProcess = 0
                _excel = New ExcelController
                _excel.Load(String.Format("{0}\{1}", _
                     PSC.Framework.Util.AppUtils.GetAppPath, _
                     PSC.Framework.Util.AppUtils.GetAppSetting("ModelList")))
                _excel.Sheet = ModelSheetName


                ' Cursors are reset on every run; otherwise a second export would start below the
                ' rows left by the first.
                _multiRowOutdoor = SetTopRow
                _multiRowIndoor = SetTopRow
                _customRow = SetTopRow
                _otherRow = SetTopRow

                For Each outdoor As OutdoorModel In _parameter.EquipmentEntity.Outdoor
                    ' Only these outdoor models write rows: each capacity name goes into column 1.
                    ' A model with 3 capacities fills rows 3, 4 and 5 and leaves the cursor at 6.
                    ' Other outdoor models write nothing but still count one progress step.
                    Select Case outdoor.No
                        Case OutdoorModels.WtSw, _
                             OutdoorModels.AtSw, _
                             OutdoorModels.WtGUV, _
                             OutdoorModels.Modbus, _
                             OutdoorModels.GmLw, _
                             OutdoorModels.StlwMelcon, _
                             OutdoorModels.DxSD
                            For Each cap As OutdoorCapacity In outdoor.Capacity
                                _excel.SetValue(MultiTopColumn, _multiRowOutdoor, cap.Name)
                                _multiRowOutdoor += 1
                            Next

                    End Select
                    SetProgress()
                Next


                For Each indoor As IndoorModel In _parameter.EquipmentEntity.Indoor
                    ' CT1, CT202 and CT41 go to the "other" block in columns 7-8. GmLw writes
                    ' nothing. All other indoor models go through OutputIndoorModels.
                    Select Case indoor.No
                        Case IndoorModels.CT1, _
                             IndoorModels.CT202, _
                             IndoorModels.CT41
                            OutputOtherIndoorModels(indoor)
                        Case IndoorModels.GmLw
                        Case Else
                            OutputIndoorModels(indoor.Capacity)
                    End Select

                    ' One step per indoor model, so with the outdoor loop the total equals
                    ' GetMaxProcess.
                    SetProgress()
                Next

                Try
                    _excel.Save(savePath)
                Catch ex As System.IO.IOException
                    ' A save failure becomes an ApplicationException so the catch below reports it
                    ' as a Failed state with its message text.
                    Throw New System.ApplicationException(ex.Message, ex.InnerException)
                End Try

                ' Success is reported with message 3 only after the save succeeds.
                OnProcessStateChange(ProcessState.Sucessed, [GetMessage](3))

            Catch ex As System.ApplicationException
                ' Exportの失敗をユーザーに通知
                OnProcessStateChange(ProcessState.Failed, ex.Message)

            Catch ex As System.Exception
                ' Any other failure is passed as the exception itself, not only its message, so
                ' handlers can inspect it.
                OnProcessStateChange(ProcessState.Failed, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Synchronous form of ModelOutput. It raises no progress or state events, and exceptions
        ''' go to the caller, with a save IOException turned into ApplicationException.
        ''' </summary>
        Public Sub MakeModelList(ByVal savePath As String)

            _excel = New ExcelController
            _excel.Load(String.Format("{0}\{1}", _
                 PSC.Framework.Util.AppUtils.GetAppPath, _
                 PSC.Framework.Util.AppUtils.GetAppSetting("ModelList")))
            _excel.Sheet = ModelSheetName


            _multiRowOutdoor = SetTopRow
            _multiRowIndoor = SetTopRow
            _customRow = SetTopRow
            _otherRow = SetTopRow

            For Each outdoor As OutdoorModel In _parameter.EquipmentEntity.Outdoor
                Select Case outdoor.No
                    Case OutdoorModels.WtSw, _
                         OutdoorModels.AtSw, _
                         OutdoorModels.WtGUV, _
                         OutdoorModels.Modbus, _
                         OutdoorModels.GmLw, _
                         OutdoorModels.StlwMelcon, _
                         OutdoorModels.DxSD

                        For Each cap As OutdoorCapacity In outdoor.Capacity
                            _excel.SetValue(MultiTopColumn, _multiRowOutdoor, cap.Name)
                            _multiRowOutdoor += 1
                        Next

                End Select
            Next


            For Each indoor As IndoorModel In _parameter.EquipmentEntity.Indoor
                Select Case indoor.No
                    Case IndoorModels.CT1, _
                         IndoorModels.CT202, _
                         IndoorModels.CT41
                        OutputOtherIndoorModels(indoor)
                    Case IndoorModels.GmLw
                    Case Else
                        OutputIndoorModels(indoor.Capacity)
                End Select

            Next

            Try
                _excel.Save(savePath)
            Catch ex As System.IO.IOException
                Throw New System.ApplicationException(ex.Message, ex.InnerException)
            End Try


        End Sub

        ''' <summary>
        ''' CtGb capacities go to the custom block: column 4 gets the outdoor capacity found by unit
        ''' type and OutdoorNo, and column 5 gets the indoor name. When no outdoor capacity is
        ''' found, column 4 stays empty but the row still advances. Every other unit type writes its
        ''' name into column 2.
        ''' </summary>
        Private Sub OutputIndoorModels(ByVal capacity As IndoorCapacityCollection)
            Dim outdoorCap As OutdoorCapacity

            For Each cap As IndoorCapacity In capacity
                Select Case cap.UnitType
                    Case UnitTypes.CtGb
                        outdoorCap = _parameter.EquipmentEntity.GetOutdoorCapacity(cap.UnitType, cap.OutdoorNo)

                        If outdoorCap IsNot Nothing Then
                            _excel.SetValue(CustomTopColumn, _customRow, outdoorCap.Name)
                        End If

                        _excel.SetValue(CustomTopColumn + 1, _customRow, cap.Name)
                        _customRow += 1
                    Case Else
                        ' Column 2 is the multi indoor column, next to the outdoor names in
                        ' MultiTopColumn.
                        _excel.SetValue(2, _multiRowIndoor, cap.Name)
                        _multiRowIndoor += 1
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes pairs into columns 7 and 8. Column 7 is written only when a matching outdoor
        ''' capacity exists: it gets that capacity's name, or the indoor name when the model is
        ''' IndoorModels.Otherwise. Column 8 always gets the indoor name, and the row always
        ''' advances.
        ''' </summary>
        Private Sub OutputOtherIndoorModels(ByVal indoorModel As IndoorModel)
            Dim outdoorCap As OutdoorCapacity
            Dim outdoorCapString As String

            For Each indoorCap As IndoorCapacity In indoorModel.Capacity
                outdoorCap = _parameter.EquipmentEntity.GetOutdoorCapacity(indoorCap.UnitType, indoorCap.OutdoorNo)
                If outdoorCap IsNot Nothing Then
                    If indoorModel.No = IndoorModels.Otherwise Then
                        outdoorCapString = indoorCap.Name
                    Else
                        outdoorCapString = outdoorCap.Name
                    End If

                    _excel.SetValue(OtherTopColumn, _otherRow, outdoorCapString)
                End If

                _excel.SetValue(OtherTopColumn + 1, _otherRow, indoorCap.Name)
                _otherRow += 1
            Next

        End Sub

        ''' <summary>
        ''' Total progress steps for ModelOutput, one per outdoor and one per indoor model: 4
        ''' outdoor and 10 indoor models give 14.
        ''' </summary>
        Public Function GetMaxProcess() As Integer
            Return _parameter.EquipmentEntity.Outdoor.Count + _parameter.EquipmentEntity.Indoor.Count
        End Function


#Region "Progress"

        ''' <summary>
        ''' The parameterless form advances the counter. The message-only form reports text without
        ''' advancing it.
        ''' </summary>
        Protected Sub SetProgress()
            SetProgress(String.Empty, True)
        End Sub

        Protected Sub SetProgress(ByVal message As String)
            SetProgress(message, False)
        End Sub

        Protected Sub SetProgress(ByVal message As String, ByVal countUp As Boolean)
            If countUp Then
                _passProcess += 1
            End If
            ' The value sent as "percentage" is the step count, so handlers must scale it against
            ' GetMaxProcess themselves.
            OnProgressChange(_passProcess, message)
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState)
            OnProcessStateChange(state, String.Empty)
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String)
            OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal ex As System.Exception)
            OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, ex))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String, ByVal ex As System.Exception)
            OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message, ex))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
            If _processStateChanged Is Nothing Then Exit Sub
            ' BeginInvoke posts to the synchronizing object's thread without blocking the worker.
            ' Without a synchronizing object, handlers run on the worker thread and must not touch
            ' UI controls directly.
            If _synchronizingObject IsNot Nothing Then
                _synchronizingObject.BeginInvoke(Me._processStateChanged, New Object() {Me, e})
            Else
                _processStateChanged.Invoke(Me, e)
            End If
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
            OnProgressChange(percentage, String.Empty)
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
            OnProgressChange(New PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            If _progressChanged Is Nothing Then Exit Sub
            ' Same marshalling as for state changes, so progress and state events arrive on the
            ' same thread.
            If _synchronizingObject IsNot Nothing Then
                _synchronizingObject.BeginInvoke(Me._progressChanged, New Object() {Me, e})
            Else
                _progressChanged.Invoke(Me, e)
            End If
        End Sub
#End Region


#End Region

#Region "Dispose"
        Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Runs the cleanup once; later calls do nothing, and the disposing flag does not
            ' change what is released.
            If Not Me.disposedValue Then
                If _excel IsNot Nothing Then
                    _excel.Dispose()
                End If
                _excel = Nothing
            End If
            Me.disposedValue = True
        End Sub

        ' Visual Basic によるこのコードは、破棄可能なパターンを正しく実装できることを
        ' 確かめるために追加されました。
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Visual Basic では、ここに記述したコードを消さないでください。
            Dispose(True)
            ' No finalizer work is left after explicit disposal, so finalization is skipped.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Matches ModelOutput's signature so BeginModelOutput can call it through the delegate's
        ''' BeginInvoke.
        ''' </summary>
        Private Delegate Sub ModelOutputDelegate(ByVal savePath As String)

    End Class
End Namespace
