' Provides sheet settings from an XML file found through the SheetSetting application setting
' under the application folder. GetSheetSetting builds the effective setting in layers. It takes
' the entry with SystemType -1 as the base, then overlays sheet sizes and input limits from the
' entry for the requested system type with ServerType 0. UpdateSheetSettingServer then overlays
' the entry that matches both system type and server type, so the most specific entry wins. The
' file is deserialized anew on each Read, and read once more in UpdateSheetSettingServer when a
' server type is given.
Imports Midarel.SFC.Entity

''' <summary>
''' シート設定項目の読込み
''' </summary>
Namespace Manager
    Public Class SheetSettingManager

        Private _path As String

        Public Sub New()
            _path = IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath, PSC.Framework.Util.AppUtils.GetAppSetting("SheetSetting"))

        End Sub

        Public Function Read() As SheetSettingCollection
            Dim manage As New PSC.Framework.Serialization.XmlFileSerializer(Of SheetSettingCollection)
            ' A null deserialization result becomes InvalidOperationException, so callers get
            ' either a collection or an exception.
            Dim reuslt As SheetSettingCollection = manage.Deserialize(_path)
            If reuslt Is Nothing Then
                Throw New InvalidOperationException
            End If

            Return reuslt

        End Function

        Public Sub Write(ByVal setting As SheetSettingCollection)
            Dim manage As New PSC.Framework.Serialization.XmlFileSerializer(Of SheetSettingCollection)
            manage.Serialize(_path, setting)

        End Sub


        ''' <summary>Systemが全部ある場合に対応する機種を取得する</summary>
        Public Function GetSheetSetting() As SheetSetting
            ' -1 as the system type stops the search at the base entry, and server type 0 skips
            ' the server overlay, so this returns the base setting alone, sorted.
            Return GetSheetSetting(CType(-1, SystemTypes), CType(0, ServerTypes))
        End Function

        ''' <summary>対応する機種を取得する</summary>
        Public Function GetSheetSetting(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As SheetSetting
            Dim setting As SheetSetting = Nothing

            For Each item As SheetSetting In Read.SheetSettings
                ' The base entry must come before any type-specific entry in the file, because
                ' setting stays Nothing until that entry is met and the merge below uses it.
                If item.SystemType = -1 Then        'Serverがある場合にはDefaultの場合がある
                    setting = item
                    If systemType = -1 Then
                        Exit For
                    End If
                End If

                If item.SystemType = systemType AndAlso item.ServerType = 0 Then
                    ' Both lists are sorted before merging because BinarySearch needs sorted order
                    ' to find matches and insert positions.
                    setting.SheetInputCollection.Sort()
                    setting.SheetSizeCollection.Sort()
                    'Defaultの内容を更新する
                    For Each targetSheetSize As SheetSizeEntity In item.SheetSizeCollection
                        ' A matching entry keeps its place and takes the overlay's minimum sizes.
                        ' A new entry is inserted at its sorted position.
                        Dim index As Integer = setting.SheetSizeCollection.BinarySearch(targetSheetSize)
                        If index > -1 Then
                            setting.SheetSizeCollection.Item(index).MinimumHeight = targetSheetSize.MinimumHeight
                            setting.SheetSizeCollection.Item(index).MinimumWidth = targetSheetSize.MinimumWidth
                        Else
                            ' When there is no match, BinarySearch returns the bitwise complement
                            ' of the insert position, and Not turns it back; a result of -3 means
                            ' insert at index 2.
                            setting.SheetSizeCollection.Insert(Not index, targetSheetSize)
                        End If
                    Next

                    '入力項目の更新
                    For Each targetSheetInput As SheetInputEntity In item.SheetInputCollection
                        Dim index As Integer = setting.SheetInputCollection.BinarySearch(targetSheetInput)
                        If index > -1 Then
                            ' For an existing input entry, only LimitInputByte is taken from the
                            ' overlay.
                            setting.SheetInputCollection.Item(index).LimitInputByte = targetSheetInput.LimitInputByte
                        Else
                            setting.SheetInputCollection.Insert(Not index, targetSheetInput)
                        End If
                    Next

                    ' Only the first matching type-specific entry is merged.
                    Exit For
                End If
            Next

            setting.SheetInputCollection.Sort()
            setting.SheetSizeCollection.Sort()

            ' Server-specific values are applied last, so they override both the base entry and
            ' the system-type entry.
            UpdateSheetSettingServer(systemType, serverType, setting)

            Return setting

        End Function

        ''' <summary>
        ''' Applies the first entry matching both systemType and serverType onto sheetSetting in
        ''' place, with the same update-or-insert merge as GetSheetSetting. The lists arrive sorted
        ''' from the caller, which BinarySearch requires.
        ''' </summary>
        Private Sub UpdateSheetSettingServer(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal sheetSetting As SheetSetting)
            ' Server type 0 means no server-specific layer exists to apply.
            If serverType = 0 Then Exit Sub

            For Each item As SheetSetting In Read.SheetSettings
                If item.SystemType = systemType AndAlso item.ServerType = serverType Then
                    For Each targetSheetSize As SheetSizeEntity In item.SheetSizeCollection
                        Dim index As Integer = sheetSetting.SheetSizeCollection.BinarySearch(targetSheetSize)
                        If index > -1 Then
                            sheetSetting.SheetSizeCollection.Item(index).MinimumHeight = targetSheetSize.MinimumHeight
                            sheetSetting.SheetSizeCollection.Item(index).MinimumWidth = targetSheetSize.MinimumWidth
                        Else
                            sheetSetting.SheetSizeCollection.Insert(Not index, targetSheetSize)
                        End If
                    Next

                    For Each targetSheetInput As SheetInputEntity In item.SheetInputCollection
                        Dim index As Integer = sheetSetting.SheetInputCollection.BinarySearch(targetSheetInput)
                        If index > -1 Then
                            sheetSetting.SheetInputCollection.Item(index).LimitInputByte = targetSheetInput.LimitInputByte
                        Else
                            sheetSetting.SheetInputCollection.Insert(Not index, targetSheetInput)
                        End If
                    Next
                    Exit For
                End If
            Next

            sheetSetting.SheetInputCollection.Sort()
            sheetSetting.SheetSizeCollection.Sort()
        End Sub

    End Class
End Namespace
