' Fills a Settings object from plain parameter files in the application folder: default contact
' strings and level (zone/group) names. The Separator setting decides which name file applies. For
' a MultiLocal system on a CT server it is the GroupNameTsc file for the display language;
' otherwise it is the GroupName file for the code-file language. GetParameter turns any of these
' files into one flat list of values. The Set methods copy that list into the settings by
' position, and CheckZoneName compares the list against the current names in the same way.
Imports PSC.Framework.Util

Namespace Manager

    ''' <summary>
    ''' ファイルの定義を読み込むクラス
    ''' </summary>
    Public Class DefineManager

#Region "Field"
        ''' <summary>
        ''' These defaults are UTF-8, ";" as the comment prefix and "," as the separator.
        ''' GetParameter uses them, so set the properties before calling any Set or Check method.
        ''' </summary>
        Private _encoding As System.Text.Encoding = Text.Encoding.GetEncoding("utf-8")
        Private _commentKeyword As String = ";"
        Private _separator As Char = ","c
#End Region

#Region "Property"
        Public Property Encoding() As System.Text.Encoding
            Get
                Return _encoding
            End Get
            Set(ByVal value As System.Text.Encoding)
                _encoding = value
            End Set
        End Property

        Public Property CommentKeyword() As String
            Get
                Return _commentKeyword
            End Get
            Set(ByVal value As String)
                _commentKeyword = value
            End Set
        End Property

        Public Property Separator() As Char
            Get
                Return _separator
            End Get
            Set(ByVal value As Char)
                _separator = value
            End Set
        End Property
#End Region

#Region "SetDefine"
        Public Sub SetDefine(ByVal settings As Midarel.Entity.Settings)
            ' Contacts are filled first, then level names are filled only where they are empty,
            ' because update is False on this path.
            Me.SetContact(settings)

            If settings.SystemType = SystemTypes.MultiLocal AndAlso settings.ServerType = ServerTypes.CT Then
                Me.SetGroupNameTscTypeCT(settings)
            Else
                Me.SetGroupName(settings)
            End If
        End Sub

        ''' <summary>
        ''' Pass update as True to overwrite every level name from the file, for example after the
        ''' language changes. Pass False to fill only blank names.
        ''' </summary>
        Public Sub SetZoneName(ByVal settings As Midarel.Entity.Settings, ByVal update As Boolean)
            If settings.SystemType = SystemTypes.MultiLocal AndAlso settings.ServerType = ServerTypes.CT Then
                Me.SetGroupNameTscTypeCT(settings, update)
            Else
                Me.SetGroupName(settings, update)
            End If
        End Sub

        Private Sub SetContact(ByVal settings As Midarel.Entity.Settings)
            Dim targetFilePath As String
            Dim values As String()
            Dim top As Integer

            ' If any contact is already non-empty the file is not read at all, so user-entered
            ' contacts are never replaced.
            For Each c In settings.SystemSetting.Contacts
                If Not String.IsNullOrEmpty(c) Then
                    Return
                End If
            Next

            targetFilePath = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("Contact"))
            values = Me.GetParameter(targetFilePath)
            ' Copies by position up to the shorter length. With 4 contact slots and 6 file values,
            ' only the first 4 values are used. With 2 values, slots 2 and 3 keep their current
            ' content.
            top = Math.Min(settings.SystemSetting.Contacts.Length, values.Length)
            For i As Integer = 0 To top - 1
                settings.SystemSetting.Contacts(i) = values(i)
            Next
        End Sub

        Private Sub SetGroupName(ByVal settings As Midarel.Entity.Settings)
            Me.SetGroupName(settings, False)
        End Sub

        Private Sub SetGroupName(ByVal settings As Midarel.Entity.Settings, ByVal update As Boolean)
            Dim targetFilePath As String
            Dim values As String()
            Dim top As Integer
            Dim level As Midarel.Entity.LevelEntity

            ' The GroupName setting is a format string whose {0} becomes the upper-cased code-file
            ' language, so each language has its own name file.
            targetFilePath = String.Format("{0}\{1}", AppUtils.GetAppPath(), String.Format(AppUtils.GetAppSetting("GroupName"), settings.SystemSetting.CodeFileLanguage.ToUpperInvariant()))
            values = Me.GetParameter(targetFilePath)
            ' The copy is bounded by Levels.Length and by the number of values, and the entries
            ' are taken from LevelSetting.Items by the same index.
            top = Math.Min(settings.LevelSetting.Levels.Length, values.Length)
            For i As Integer = 0 To top - 1
                level = settings.LevelSetting.Items(i)
                ' When update is False, a level that already has a name keeps it.
                If update OrElse String.IsNullOrEmpty(level.Name) Then
                    level.Name = values(i)
                End If
            Next
        End Sub

        Private Sub SetGroupNameTscTypeCT(ByVal settings As Midarel.Entity.Settings)
            Me.SetGroupNameTscTypeCT(settings, False)
        End Sub

        Private Sub SetGroupNameTscTypeCT(ByVal settings As Midarel.Entity.Settings, ByVal update As Boolean)
            Dim targetFilePath As String
            Dim values As String()
            Dim top As Integer
            Dim level As Midarel.Entity.LevelEntity

            ' Unlike SetGroupName, this uses the display language and the GroupNameTsc file.
            targetFilePath = String.Format("{0}\{1}", AppUtils.GetAppPath(), String.Format(AppUtils.GetAppSetting("GroupNameTsc"), settings.SystemSetting.DisplayLanguage.ToUpperInvariant()))
            values = Me.GetParameter(targetFilePath)
            top = Math.Min(settings.LevelSetting.Levels.Length, values.Length)
            For i As Integer = 0 To top - 1
                level = settings.LevelSetting.Items(i)
                If update OrElse String.IsNullOrEmpty(level.Name) Then
                    level.Name = values(i)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns an empty array when the file does not exist, so the callers then change nothing
        ''' and the checks report a match.
        ''' </summary>
        Private Function GetParameter(ByVal filePath As String) As String()
            Dim values As New List(Of String)

            If IO.File.Exists(filePath) Then
                Using sr As New IO.StreamReader(filePath, Me._encoding)
                    While Not sr.EndOfStream
                        Dim line As String = sr.ReadLine()

                        ' < ';'から始まる場合、コメントと判断しスキップ >
                        If line.StartsWith(Me.CommentKeyword) Then
                            Continue While
                        End If

                        ' Blank lines are skipped after the comment test; String.StartsWith on an
                        ' empty line returns False, so that order is harmless.
                        If String.IsNullOrEmpty(line) Then
                            Continue While
                        End If

                        ' Fields from all lines are appended to one sequence. Lines "A,B" and "C"
                        ' yield A, B, C, so a value's position, not its line, decides which slot
                        ' or level it fills.
                        values.AddRange(line.Split(Me.Separator))
                    End While
                End Using
            End If

            Return values.ToArray
        End Function

        ''' <summary>
        ''' Returns True when each of the first min(levels, values) names equals the file value at
        ''' the same position. Levels past the end of the file are not checked, and a missing file
        ''' gives True.
        ''' </summary>
        Public Function CheckZoneName(ByVal settings As Midarel.Entity.Settings) As Boolean
            If settings.SystemType = SystemTypes.MultiLocal AndAlso settings.ServerType = ServerTypes.CT Then
                Return Me.CheckZoneNameTscTypeCT(settings)
            End If

            Dim targetFilePath As String
            Dim values As String()
            Dim top As Integer
            Dim level As Midarel.Entity.LevelEntity

            targetFilePath = String.Format("{0}\{1}", AppUtils.GetAppPath(), String.Format(AppUtils.GetAppSetting("GroupName"), settings.SystemSetting.CodeFileLanguage.ToUpperInvariant()))
            values = Me.GetParameter(targetFilePath)
            top = Math.Min(settings.LevelSetting.Levels.Length, values.Length)
            For i As Integer = 0 To top - 1
                level = settings.LevelSetting.Items(i)
                ' VB string comparison treats Nothing as an empty string, so an unnamed level
                ' matches an empty file value.
                If level.Name <> values(i) Then
                    Return False
                End If
            Next
            Return True
        End Function

        Private Function CheckZoneNameTscTypeCT(ByVal settings As Midarel.Entity.Settings) As Boolean
            Dim targetFilePath As String
            Dim values As String()
            Dim top As Integer
            Dim level As Midarel.Entity.LevelEntity

            targetFilePath = String.Format("{0}\{1}", AppUtils.GetAppPath(), String.Format(AppUtils.GetAppSetting("GroupNameTsc"), settings.SystemSetting.DisplayLanguage.ToUpperInvariant()))
            values = Me.GetParameter(targetFilePath)
            top = Math.Min(settings.LevelSetting.Levels.Length, values.Length)
            For i As Integer = 0 To top - 1
                level = settings.LevelSetting.Items(i)
                If level.Name <> values(i) Then
                    Return False
                End If
            Next
            Return True
        End Function

#End Region


    End Class

End Namespace
