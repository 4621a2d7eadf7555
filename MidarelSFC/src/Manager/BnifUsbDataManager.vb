' Builds password-protected USB upload and download zip packages in a temporary work folder. For
' upload, it picks a template by output type and keeps only the loaded templates named in that
' template's DirFile entries. It then writes the BACnet files and a timestamped system settings
' file. Next it moves the listed files into a "zip" subfolder tree, adds a log-based text file and
' zips that folder. For download, it writes a text file from template lines and zips it. Both end
' by copying the zip under the caller's path, and every private helper reads the work folder that
' the public method set.
Imports System.IO
Imports PSC.Framework.Common
Imports PSC.Framework.Util
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

Namespace Manager
    Public Class BnifUsbDataManager

        Private Const UploadSourceName As String = "UsbUpload"
        Private Const UploadSourceNameAll As String = "UsbUploadAll"
        Private Const UploadTextTemplateName As String = "UsbUploadText"
        Private Const DownloadSourceName As String = "UsbDownload"
        Private Const ZipFilePass As String = "ZIP_PASSWORD_PLACEHOLDER"
        ''' <summary>
        ''' Written as the first line of both the upload text file and the download text file.
        ''' </summary>
        Private Const UsbTextFileKey As String = "USB_TEXT_FILE_KEY_PLACEHOLDER"
        Private Const AddressSplitChar As Char = "."c
        Private Const TemplateSplitChar As Char = ","c

        Private _settings As Settings
        Private _encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Private _equipmentEntity As EquipmentEntity
        Private _templateCollection As TemplateCollection
        Private _systemDefault As SystemModelDefault
        ''' <summary>
        ''' Set at the start of OutputUploadFiles or OutputDownloadFiles; every private helper
        ''' resolves file names against it, so helpers only work after one of those methods has set
        ''' it.
        ''' </summary>
        Private _workDirectory As String


        ''' <summary>
        ''' Loads the system model default for the settings' system type and model number, then the
        ''' template collection from that default's template path; both are reused by every later
        ''' output call.
        ''' </summary>
        Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity)
            _settings = settings
            _equipmentEntity = equipmentEntity
            Dim systemDefaultManager As New SystemModelDefaultManager()
            _systemDefault = systemDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
            Dim templateManager As New Global.Midarel.Manager.TemplateManager()
            _templateCollection = templateManager.Load(_systemDefault.GetTemplateFullPath)
        End Sub

        ''' <summary>
        ''' UsbOutputTypes.Usually selects the "UsbUpload" template; any other value selects
        ''' "UsbUploadAll".
        ''' </summary>
        Public Sub OutputUploadFiles(ByVal path As String, outputType As UsbOutputTypes)

            Dim uploadTemplate As TemplateEntity
            If outputType = UsbOutputTypes.Usually Then
                uploadTemplate = _templateCollection.GetTemplate(UploadSourceName)
            Else
                uploadTemplate = _templateCollection.GetTemplate(UploadSourceNameAll)
            End If

            _workDirectory = System.IO.Path.Combine(System.IO.Path.GetTempPath, String.Format("{0}_upload", AppUtils.GetEntryAssembly.GetName.Name))

            ' Clearing the folder first matters because GetCompressFileList picks up every
            ' top-level file whose name matches, so leftovers from an earlier run would be packed
            ' too.
            If Directory.Exists(_workDirectory) Then
                Directory.Delete(_workDirectory, True)
            End If
            Directory.CreateDirectory(_workDirectory)

            Dim formatEntity As FormatEntity = uploadTemplate.GetTemplate(FormatAreas.DirFile)

            Dim targetTemplate As New TemplateCollection

            ' 対象となるテンプレート一覧を抽出
            For Each t As TemplateEntity In _templateCollection.Items
                ' Each DirFile sub-value is comma-separated; its first field is compared
                ' case-insensitively with a template's FileName, so "a.network,/cfg/a.network"
                ' keeps a template named "A.NETWORK".
                If formatEntity.SubValue.Exists(Function(x As String) x.Split(TemplateSplitChar)(0).Equals(t.FileName, StringComparison.OrdinalIgnoreCase)) Then
                    targetTemplate.Items.Add(t)
                End If
            Next

            ' BACnetファイルの出力
            Dim fileManager As BACnetFileManager = New BACnetFileManager(_settings, _equipmentEntity, targetTemplate)
            fileManager.IsSecretMode = True
            fileManager.OutputFiles(_workDirectory)

            '本体設定ファイルの出力
            Dim outputSystemSettingFileName As String = String.Format("{0}.{1}", DateTime.Now.ToString("yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture), _systemDefault.FileExtension)
            Dim settingManager As New SettingManager
            settingManager.Write(System.IO.Path.Combine(_workDirectory, outputSystemSettingFileName), _settings)

            'Zipファイルの作成
            Dim uploadTextTemplate As TemplateEntity = _templateCollection.GetTemplate(UploadTextTemplateName)
            ' Must run after all outputs exist, because Compress moves them out of the work
            ' folder; the zip itself is written at the work folder's top level under the upload
            ' template's file name.
            Compress(System.IO.Path.Combine(_workDirectory, uploadTemplate.FileName), uploadTextTemplate, GetCompressFileList(formatEntity.SubValue))

            'ファイルのコピー
            CopyTargetFile(path, uploadTemplate.Directory(0), uploadTemplate.FileName)

        End Sub

        Public Sub OutputDownloadFiles(ByVal path As String)
            Dim downloadTemplate As TemplateEntity = _templateCollection.GetTemplate(DownloadSourceName)

            ' A separate "_download" folder keeps an upload run and a download run from deleting
            ' each other's files.
            _workDirectory = System.IO.Path.Combine(System.IO.Path.GetTempPath, String.Format("{0}_download", AppUtils.GetEntryAssembly.GetName.Name))

            If Directory.Exists(_workDirectory) Then
                Directory.Delete(_workDirectory, True)
            End If
            Directory.CreateDirectory(_workDirectory)

            'テキスト作成
            CreateDownloadText(downloadTemplate)

            'Zip作成
            Dim formatEntity As FormatEntity = downloadTemplate.GetTemplate(FormatAreas.DirFile)
            ' Only the text file named by the DirFile value is archived, under that same relative
            ' name.
            AddFileToZip(System.IO.Path.Combine(_workDirectory, downloadTemplate.FileName), New String() {formatEntity.Value})

            'ファイルコピー
            CopyTargetFile(path, downloadTemplate.Directory(0), downloadTemplate.FileName)

        End Sub

        ''' <summary>
        ''' For each "name,archivePath" entry, the archive path's file name is used as a search
        ''' pattern in the work folder's top level. Each match yields the archive directory plus the
        ''' matched name, e.g. "x,/cfg/a.bin" with a.bin present gives "\cfg\a.bin" on Windows. An
        ''' entry without a second field throws IndexOutOfRangeException.
        ''' </summary>
        Private Function GetCompressFileList(ByVal values As IEnumerable(Of String)) As String()
            Dim result As New List(Of String)
            For Each v As String In values
                Dim m() As String = v.Split(TemplateSplitChar)
                Dim fileName As String = Path.GetFileName(m(1))
                For Each file As String In Directory.GetFiles(_workDirectory, fileName, SearchOption.TopDirectoryOnly)
                    ' Cutting the file name off the end leaves the directory with its trailing
                    ' slash, "/cfg/" becoming "\cfg\", before the matched name is appended.
                    result.Add(Path.Combine(m(1).Substring(0, m(1).Length - fileName.Length).Replace("/", Path.DirectorySeparatorChar), Path.GetFileName(file)))
                Next
            Next
            Return result.ToArray
        End Function

        Private Sub Compress(ByVal zipFilePath As String, ByVal uploadTextTemplate As TemplateEntity, ByVal targetFileList As String())
            Using zip As New ZipStream(zipFilePath, ZipFilePass)

                Dim zipTempFilePath As String = Path.Combine(_workDirectory, "zip")
                Dim logCollection As New LogCollection

                For Each v As String In targetFileList
                    Dim fileName As String = Path.GetFileName(v)
                    ' A leading separator is stripped because Path.Combine would otherwise treat
                    ' the path as rooted and drop zipTempFilePath.
                    Dim filePath As String = Path.Combine(zipTempFilePath, If(v.StartsWith(Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase), v.Substring(1), v))
                    Dim directoryName As String = Path.GetDirectoryName(filePath)
                    If Not Directory.Exists(directoryName) Then
                        Directory.CreateDirectory(directoryName)
                    End If
                    ' The source is looked up by bare file name at the work folder's top level, so
                    ' each listed file must still be there when its turn comes.
                    File.Move(Path.Combine(_workDirectory, fileName), filePath)

                    Using fileStream As New FileStream(filePath, FileMode.Open)
                        ' The entry is built only to read its name, size and write time for the
                        ' log; files reach the zip through the folder added at the end.
                        Dim entry As New ArchiveFileEntry(v, fileStream)
                        Dim logEntity As LogEntity = New LogEntity() With _
                                                     {
                                                         .FileName = entry.FullName.Replace(Path.DirectorySeparatorChar, "/"),
                                                         .Size = entry.Length,
                                                         .LastWriteDate = entry.LastWriteTime,
                                                         .IsSuccess = True,
                                                         .IsRestore = True
                                                     }
                        logCollection.Add(logEntity)
                    End Using
                Next

                ' The log goes to temp.txt outside the zip subfolder so that it is not archived;
                ' its text is then copied after the key line into the text file inside the
                ' subfolder.
                Dim logFilePath As String = Path.Combine(_workDirectory, "temp.txt")
                Dim uploadTextFilePath As String = Path.Combine(zipTempFilePath, uploadTextTemplate.FileName)
                'LOGの作成
                Using logStream As New LogStream(logFilePath, _systemDefault.GetTemplateFullPath)
                    logStream.Write(logCollection)
                End Using

                ' テキストファイルに書き込み
                Using reader As New StreamReader(logFilePath)
                    Using writer As New StreamWriter(uploadTextFilePath)
                        writer.WriteLine(UsbTextFileKey)
                        writer.Write(reader.ReadToEnd)
                    End Using
                End Using

                ' Adds the whole subfolder tree, which now holds the moved files and the upload
                ' text file.
                zip.AddFolder(zipTempFilePath)

            End Using
        End Sub

        ''' <summary>
        ''' Each target is a path relative to the work folder and also serves as its entry name in
        ''' the archive.
        ''' </summary>
        Private Sub AddFileToZip(ByVal zipFilePath As String, ByVal targetFiles As String())

            Using zip As New ZipStream(zipFilePath, ZipFilePass)
                For Each filePath As String In targetFiles
                    zip.Write(New ArchiveFileEntry(filePath, New FileStream(Path.Combine(_workDirectory, filePath), FileMode.OpenOrCreate)))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The text file holds the key line followed by every DirFile sub-value in template order.
        ''' </summary>
        Private Sub CreateDownloadText(ByVal template As TemplateEntity)
            Dim formatEntity As FormatEntity = template.GetTemplate(FormatAreas.DirFile)
            Using sw As New StreamWriter(Path.Combine(_workDirectory, formatEntity.Value))
                sw.WriteLine(UsbTextFileKey)
                For Each v As String In formatEntity.SubValue
                    sw.WriteLine(v)
                Next
            End Using
        End Sub

        Private Sub CopyTargetFile(ByVal path As String, ByVal copyDirectoryName As String, ByVal copyFileName As String)
            Dim targetPath As String = System.IO.Path.Combine(path, copyDirectoryName)
            If Not Directory.Exists(targetPath) Then
                Directory.CreateDirectory(targetPath)
            End If
            ' The target directory is created when missing, and an existing file of the same name
            ' is overwritten.
            File.Copy(System.IO.Path.Combine(_workDirectory, copyFileName), System.IO.Path.Combine(targetPath, copyFileName), True)
        End Sub

    End Class
End Namespace
