' Backs up, converts, copies and restores files that come from a work directory or from FTP
' downloads, using a password-protected zip archive. The FileOperation flags on each file's
' mapping decide what happens to that file. Load must run first to fill _fileMappingCollection,
' and Server must be set to supply _systemDefault, whose template path every log, version and
' actual-file stream here receives. Each public entry point builds an ArchiveFileCollection and
' passes it to a private Convert, Compress, Download or Move worker. Compress records each
' backed-up file in a "backup.txt" log stored in the archive, and the restore-side methods read
' that log back to choose entries.
Imports System.IO
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.IT.Entity
Imports Midarel.Manager
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Util
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions

Namespace Manager

    Public Class ManufactureManager

        ''' <summary>
        ''' Name of the skip log, kept both in the work directory and as an archive entry by
        ''' AddSkipTxt.
        ''' </summary>
        Private Const SkipTextFileName As String = "skip.txt"

        ''' <summary>
        ''' Set only by Load. Every method that looks up an entry's mapping dereferences it, so Load
        ''' must be called before any of them.
        ''' </summary>
        Private _fileMappingCollection As FileMappingCollection
        Private _workDirectory As String
        ''' <summary>
        ''' Combined with _workDirectory to locate the archive opened by every ZipStream in this
        ''' class.
        ''' </summary>
        Private _zipFileName As String = "backup.zip"
        ''' <summary>
        ''' Passed unchanged to each ZipStream this class opens, for both writing and reading.
        ''' </summary>
        Private _password As String
        Private _server As ServerEntity
        ''' <summary>
        ''' Assigned only in the Server setter, together with _server. It supplies the template path
        ''' to every log, version and actual-file stream.
        ''' </summary>
        Private _systemDefault As SystemModelDefault

        Public Property WorkDirectory() As String
            Get
                Return _workDirectory
            End Get
            Set(ByVal value As String)
                _workDirectory = value
            End Set
        End Property

        Public Property ZipFileName() As String
            Get
                Return _zipFileName
            End Get
            Set(ByVal value As String)
                _zipFileName = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Public Property Server() As ServerEntity
            Get
                Return _server
            End Get
            Set(ByVal value As ServerEntity)
                ' Both checks run before either field is assigned, so a rejected value leaves the
                ' previous _server and _systemDefault in place and the pair never gets out of
                ' step.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                Dim systemDefault As SystemModelDefault = TryCast(value.GetParameter("SystemDefault"), SystemModelDefault)
                If systemDefault Is Nothing Then
                    Throw New InvalidOperationException("システムのデフォルト設定が見つかりませんでした。SystemDefault に SystemModelDefault 型のオブジェクトを設定してください。")
                End If
                _server = value
                _systemDefault = systemDefault
            End Set
        End Property

        ''' <summary>
        ''' When true, CheckZipVersion blanks the UI, Web and EM versions read from the archive
        ''' before they reach VersionValidator.Validate.
        ''' </summary>
        Private _ValidateMainVersionOnly As Boolean = False
        ''' <summary>
        '''  E系（一般設備）は、メインカテゴリーのみを検証する
        ''' </summary>
        Public Property ValidateMainVersionOnly() As Boolean
            Get
                Return _ValidateMainVersionOnly
            End Get
            Set(ByVal value As Boolean)
                _ValidateMainVersionOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a fresh FileMappingManager on each call and replaces any mapping set loaded
        ''' earlier with the one selected by identifier.
        ''' </summary>
        Public Sub Load(ByVal identifier As String)

            Dim manager As New FileMappingManager()
            manager.Load()
            _fileMappingCollection = manager.GetFileMapping(identifier)

        End Sub

        ''' <summary>
        ''' Zip ファイルへ圧縮
        ''' </summary>
        ''' <remarks>プロジェクトフォルダ内の一括コピーの場合</remarks>
        Public Sub Backup()
            ' Defaults to running Convert on every mapped file before compressing.
            Backup(True)
        End Sub

        ''' <summary>
        ''' Collects every file under the work directory, optionally converts them, then writes the
        ''' mapped ones into the archive.
        ''' </summary>
        Public Sub Backup(ByVal isConvert As Boolean)

            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddAllFiles(_workDirectory, 0)
            If isConvert Then
                Convert(entryCollection)
            End If
            Compress(entryCollection)

        End Sub

        ''' <summary>
        ''' Zip ファイルへ圧縮
        ''' </summary>
        ''' <remarks>FTP サイトからコピーする場合</remarks>
        Public Sub Backup(ByVal files As FtpFile())
            ' Defaults to running Convert on the downloaded files before compressing.
            Backup(files, True)
        End Sub

        ''' <summary>
        ''' The Finally block closes each non-null LocalStream even when Convert or Compress throws,
        ''' so the caller's FTP streams are closed once this returns.
        ''' </summary>
        Public Sub Backup(ByVal files As FtpFile(), ByVal isConvert As Boolean)

            Dim entryCollection As New ArchiveFileCollection()

            entryCollection.AddFtpFiles(files)
            Try
                If isConvert Then
                    Convert(entryCollection)
                End If
                Compress(entryCollection)
            Finally
                For Each file As FtpFile In files
                    If file.LocalStream IsNot Nothing Then
                        file.LocalStream.Close()
                    End If
                Next
            End Try
        End Sub

        ''' <summary>
        ''' Starts from the existing backup.txt in the work directory, so new records are appended
        ''' to earlier ones. Each mapped entry flagged Backup is logged and written to the archive,
        ''' and unmapped entries are skipped without a record. The combined log and, when the server
        ''' has a version, a version file are then stored as archive entries too.
        ''' </summary>
        Private Sub Compress(ByVal collection As ArchiveFileCollection)

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                Dim logCollection As New LogCollection()

                Dim logPath As String = Path.Combine(_workDirectory, "backup.txt")
                Using log As New LogStream(logPath, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using

                For Each entry As ArchiveFileEntry In collection

                    Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
                    If mapping Is Nothing Then
                        Continue For
                    End If

                    If (mapping.FileOperation And FileOperation.Backup) = FileOperation.Backup Then

                        'ログへ書き込む
                        Dim log As New LogEntity()
                        ' Archive-style forward slashes are used in log names, for example
                        ' "data\a.csv" becomes "data/a.csv". The readers below reverse this with
                        ' Replace("/", separator) before looking up a mapping.
                        log.FileName = entry.FullName.Replace(Path.DirectorySeparatorChar, "/")
                        log.Size = entry.Length
                        log.LastWriteDate = entry.LastWriteTime
                        log.IsSuccess = True
                        ' Records at backup time whether the file may be restored; Restore and
                        ' RestoreWithChildren skip log records without this flag.
                        If (mapping.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
                            log.IsRestore = True
                        End If
                        logCollection.Add(log)

                        'Zip へ圧縮
                        zip.Write(entry.Stream, entry.FullName)
                    End If
                Next

                ' The log is rewritten only after the loop, so it contains every record added
                ' above as well as those read at the start.
                Using log As New LogStream(logPath, _systemDefault.GetTemplateFullPath())
                    log.Write(logCollection)
                End Using
                ' The just-written log file is read back whole into memory, so the archive entry
                ' holds exactly what was saved to disk.
                Dim memStream As New MemoryStream(System.IO.File.ReadAllBytes(logPath))
                zip.Write(New ArchiveFileEntry("backup.txt", memStream))

                ' Written only when Server.Version is non-empty. CheckZipVersion tests the same
                ' condition on the current server before comparing versions.
                If Not String.IsNullOrEmpty(_server.Version) Then
                    Dim versionPath As String = Path.Combine(_workDirectory, "version.txt")
                    Using version As New VersionStream(versionPath, _systemDefault.GetTemplateFullPath())
                        version.Write(_server)
                    End Using
                    Dim versionMemStream As New MemoryStream(System.IO.File.ReadAllBytes(versionPath))
                    zip.Write(New ArchiveFileEntry("version.txt", versionMemStream))
                End If
            End Using

        End Sub

        ''' <summary>
        ''' 変換
        ''' </summary>
        ''' <remarks>プロジェクトフォルダ内の一括コピーの場合</remarks>
        Public Sub Convert()
            ' Converts every file under the work directory without archiving anything.
            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddAllFiles(_workDirectory, 0)
            Convert(entryCollection)
        End Sub

        ''' <summary>
        ''' 変換
        ''' </summary>
        ''' <remarks>FTP サイトからコピーする場合</remarks>
        Public Sub Convert(ByVal files As FtpFile())

            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddFtpFiles(files)
            Convert(entryCollection)

        End Sub

        ''' <summary>
        ''' The ReportFileManager is configured from the work directory and Server.SystemType, so
        ''' Server must be set first. Each mapped entry flagged Convert is output under its
        ''' mapping's ReportType; unmapped or unflagged entries are ignored.
        ''' </summary>
        Private Sub Convert(ByVal entryCollection As ArchiveFileCollection)

            Dim manager As New ReportFileManager()

            manager.WorkDirectory = _workDirectory
            manager.Load(Server.SystemType)

            For Each entry As ArchiveFileEntry In entryCollection
                Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
                If mapping Is Nothing Then
                    Continue For
                End If
                If (mapping.FileOperation And FileOperation.Convert) = FileOperation.Convert Then
                    ' Entries that carry a stream, such as FTP downloads, pass it on; otherwise
                    ' only the name is given to Output.
                    If entry.Stream IsNot Nothing Then
                        manager.Output(entry.FullName, mapping.ReportType, entry.Stream)
                    Else
                        manager.Output(entry.FullName, mapping.ReportType)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' ダウンロード
        ''' </summary>
        ''' <remarks>プロジェクトフォルダ内の一括コピーの場合</remarks>
        Public Sub Download()
            ' Converts and logs every file under the work directory.
            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddAllFiles(_workDirectory, 0)
            Download(entryCollection)
        End Sub

        ''' <summary>
        ''' ダウンロード
        ''' </summary>
        ''' <remarks>FTP サイトからコピーする場合</remarks>
        Public Sub Download(ByVal files As FtpFile())
            ' Each local FTP stream is closed after the download work has run.
            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddFtpFiles(files)
            Download(entryCollection)

            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then
                    file.LocalStream.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Converts first, then logs every mapped entry whether or not it is flagged Backup. It
        ''' starts from an empty collection instead of reading the existing backup.txt as Compress
        ''' does.
        ''' </summary>
        Private Sub Download(ByVal collection As ArchiveFileCollection)

            Convert(collection)

            Dim logCollection As New LogCollection()

            For Each entry As ArchiveFileEntry In collection
                Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
                If mapping Is Nothing Then
                    Continue For
                End If

                Dim log As New LogEntity()
                log.FileName = entry.FullName.Replace(Path.DirectorySeparatorChar, "/")
                log.Size = entry.Length
                log.LastWriteDate = entry.LastWriteTime
                log.IsSuccess = True
                If (mapping.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
                    log.IsRestore = True
                End If
                logCollection.Add(log)
            Next

            Dim logPath As String = Path.Combine(_workDirectory, "backup.txt")
            Using logWriter As New LogStream(logPath, _systemDefault.GetTemplateFullPath())
                logWriter.Write(logCollection)
            End Using

        End Sub

        ''' <summary>
        ''' 移動
        ''' </summary>
        ''' <remarks>プロジェクトフォルダ内の一括コピーの場合</remarks>
        Public Sub Move()
            ' Writes every mapped file under the work directory to its target path.
            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddAllFiles(_workDirectory, 0)
            Move(entryCollection)
        End Sub

        ''' <summary>
        ''' 移動</summary>
        ''' <remarks>FTP サイトからコピーする場合</remarks>
        Public Sub Move(ByVal files As FtpFile())
            ' Each local FTP stream is closed after the files have been written.
            Dim entryCollection As New ArchiveFileCollection()
            entryCollection.AddFtpFiles(files)
            Move(entryCollection)

            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then
                    file.LocalStream.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' By default each mapped entry is written to the work directory under entry.Name. With
        ''' Overwrite, mapping.Name becomes the target directory. With RelocateDirectory as well,
        ''' mapping.Name is split into a path and a file name. For example, "out\sub\r.csv" gives
        ''' directory "out\sub" and file "r.csv".
        ''' </summary>
        Private Sub Move(ByVal entryCollection As ArchiveFileCollection)

            For Each entry As ArchiveFileEntry In entryCollection

                Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
                If mapping Is Nothing Then
                    Continue For
                End If

                Dim filePath As String = Path.Combine(_workDirectory, entry.Name)
                If (mapping.FileOperation And FileOperation.Overwrite) = FileOperation.Overwrite Then
                    Dim fileName As String = entry.Name
                    Dim directoryName As String = mapping.Name
                    If (mapping.FileOperation And FileOperation.RelocateDirectory) = FileOperation.RelocateDirectory Then
                        Dim token() As String = mapping.Name.Split(Path.DirectorySeparatorChar)
                        fileName = token(token.Length - 1)
                        directoryName = String.Join(Path.DirectorySeparatorChar, token, 0, token.Length - 1)
                    End If
                    Dim rootPath As String = Path.Combine(_workDirectory, directoryName)
                    If Not Directory.Exists(rootPath) Then
                        Directory.CreateDirectory(rootPath)
                    End If

                    filePath = Path.Combine(rootPath, fileName)
                End If

                ' FileMode.Create truncates any existing file at the target, so earlier content is
                ' replaced.
                Using outStream As New FileStream(filePath, FileMode.Create, System.IO.FileAccess.Write)

                    ' entry.Stream must be a MemoryStream here; any other stream type makes
                    ' DirectCast throw.
                    Dim stream As MemoryStream = DirectCast(entry.Stream, MemoryStream)
                    ' Rewound so the copy starts at the first byte wherever earlier reads left the
                    ' position.
                    stream.Seek(0, SeekOrigin.Begin)

                    ' Copies in 1024-byte chunks and writes only the bytes actually read. For
                    ' example, 2500 bytes are written as 1024, 1024 and 452.
                    While stream.Length > stream.Position
                        Dim buffer() As Byte = New Byte(1023) {}
                        Dim length As Integer = stream.Read(buffer, 0, buffer.Length)
                        outStream.Write(buffer, 0, length)
                    End While

                End Using
            Next

        End Sub

        ''' <summary>
        ''' Returns in-memory entries for log records that are flagged IsRestore, still present in
        ''' the archive, and whose current mapping has Restore. Nothing is written to disk, and
        ''' entry names keep the archive's forward slashes.
        ''' </summary>
        Public Function Restore() As ArchiveFileCollection

            Dim entryCollection As New ArchiveFileCollection()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                ' Runs before anything is read, so a version mismatch is reported before any entry
                ' is collected.
                CheckZipVersion(zip)
                ' The LogStream below reads from zip.BaseStream, so this Read makes backup.txt the
                ' data it consumes.
                zip.Read("backup.txt")

                Dim logCollection As New LogCollection()
                Using log As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using

                For Each logEntry As LogEntity In logCollection

                    If Not logEntry.IsRestore Then
                        Continue For
                    End If

                    If Not zip.Exists(logEntry.FileName) Then
                        Continue For
                    End If

                    Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntry.FileName.Replace("/", Path.DirectorySeparatorChar))
                    If mapping Is Nothing OrElse _
                        (mapping.FileOperation And FileOperation.Restore) <> FileOperation.Restore Then
                        Continue For
                    End If

                    Dim length As Integer = zip.Read(logEntry.FileName)
                    ' Wraps the bytes of the entry just read in its own MemoryStream, which
                    ' becomes the content of the returned entry.
                    Dim stream As New MemoryStream(zip.BaseStream.ToArray())
                    entryCollection.Add(New ArchiveFileEntry(logEntry.FileName, stream))
                Next

            End Using

            Return entryCollection

        End Function

        ''' <summary>
        ''' Selects archive entries like Restore does, but picks the mapping by scanning
        ''' _fileMappingCollection. The first mapping whose Path starts the file's directory
        ''' (ignoring case) and whose SearchPattern is "*" or matches the file name wins. A matching
        ''' mapping must still carry Restore.
        ''' </summary>
        Public Function RestoreWithChildren() As ArchiveFileCollection

            Dim entryCollection As New ArchiveFileCollection()

            ' Caches regexes by pattern text, so each distinct SearchPattern is compiled at most
            ' once per call.
            Dim regexList As New Dictionary(Of String, Regex)()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                CheckZipVersion(zip)
                zip.Read("backup.txt")

                Dim logCollection As New LogCollection()
                Using log As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using

                For Each logEntry As LogEntity In logCollection

                    If Not logEntry.IsRestore Then
                        Continue For
                    End If

                    If Not zip.Exists(logEntry.FileName) Then
                        Continue For
                    End If

                    '元ファイル名をコピー先ファイル名に変換
                    Dim fileName As String = logEntry.FileName.Replace("/", Path.DirectorySeparatorChar)
                    ' A trailing separator marks a directory entry. Stripping it lets the folder
                    ' be matched by its own name, for example "logs/day/" becomes directory "logs"
                    ' and name "day".
                    If fileName.EndsWith(Path.DirectorySeparatorChar) Then
                        fileName = fileName.Substring(0, fileName.Length - 1)
                    End If

                    '対象の設備一覧から一致する設備を探す
                    Dim collectionMapping As FileMappingEntity = Nothing
                    ' Order matters: the first qualifying mapping wins even when a later one is
                    ' more specific.
                    For Each mapping As FileMappingEntity In _fileMappingCollection

                        If Not Path.GetDirectoryName(fileName).StartsWith(mapping.Path, StringComparison.InvariantCultureIgnoreCase) Then
                            Continue For
                        End If

                        ' An exact "*" matches every name under the path and is handled before the
                        ' regex step, since it would not parse as a .NET regular expression.
                        If mapping.SearchPattern.Equals("*") Then
                            collectionMapping = mapping
                            Exit For
                        End If

                        Dim pattern As Regex = Nothing
                        If Not regexList.TryGetValue(mapping.SearchPattern, pattern) Then
                            pattern = New Regex(mapping.SearchPattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
                            regexList.Add(mapping.SearchPattern, pattern)
                        End If

                        If pattern.IsMatch(Path.GetFileName(fileName)) Then
                            collectionMapping = mapping
                            Exit For
                        End If
                    Next

                    '対象の設備に設定が存在しないため、コピーも存在しない
                    If collectionMapping Is Nothing OrElse _
                        (collectionMapping.FileOperation And FileOperation.Restore) <> FileOperation.Restore Then
                        Continue For
                    End If

                    Dim length As Integer = zip.Read(logEntry.FileName)
                    Dim stream As New MemoryStream(zip.BaseStream.ToArray())
                    entryCollection.Add(New ArchiveFileEntry(logEntry.FileName, stream))
                Next
            End Using

            Return entryCollection

        End Function

        ''' <summary>
        ''' 存在チェック
        ''' </summary>
        Public Function CheckExists() As ActualFileCollection

            Dim fileCollection As New ActualFileCollection()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                ' Reads backup.txt, though the loop below reads its own entry for each mapping
                ' before using BaseStream.
                zip.Read("backup.txt")

                '対象の設備一覧からログを読み込む
                For Each mapping As FileMappingEntity In _fileMappingCollection

                    '該当がない場合は何もしない
                    Dim key As String = Path.Combine(mapping.Path, mapping.Name).Replace("\"c, "/"c)
                    If Not zip.Exists(key) Then
                        Continue For
                    End If
                    zip.Read(key)
                    '日別ファイル一覧のストリームを作成
                    Dim collection As New ActualFileCollection()
                    Using stream As New ActualFileStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                        stream.Read(collection)
                    End Using

                    'レポートタイプごとのログに設定
                    For Each log As ActualFileEntity In collection
                        ' Stamps each record with its mapping's report type, so records from
                        ' different mappings stay distinguishable in the combined result.
                        log.ReportType = mapping.ReportType
                    Next

                    '存在しなくなった場合削除する
                    Dim serials As New Dictionary(Of String, Integer)()
                    ' before counts removals so far. Remove shifts later items down, so
                    ' collection(i - before) still addresses the original i-th item. For example,
                    ' after item 0 is removed, i = 1 reads index 0, which holds the original item
                    ' 1.
                    Dim before As Integer = 0
                    For i As Integer = 0 To collection.Count - 1
                        Dim item As ActualFileEntity = collection(i - before)

                        ' Records with Year 0 are dropped without any file check.
                        If item.Year = 0 Then
                            collection.Remove(item)
                            before += 1
                        Else

                            ' Report types other than Daily and Monthly keep an empty name, so the
                            ' search patterns are formatted with an empty string.
                            Dim fileName As String = String.Empty
                            Select Case mapping.ReportType
                                Case ReportType.[Daily]
                                    ' Four-digit year followed by two-digit month and day, all
                                    ' zero-padded.
                                    fileName = String.Format("{0:D4}{1:D2}{2:D2}", item.Year, item.Month, item.Day)
                                Case ReportType.[Monthly]
                                    ' With no count, the first record for a month gets "M_" plus
                                    ' year and month. Later records for the same month get a
                                    ' suffix from StringUtils.ToAlphabet, whose number starts at 1
                                    ' for the second occurrence and is tracked per base name in
                                    ' serials.
                                    If item.Count = 0 Then

                                        fileName = String.Format("M_{0:D4}{1:D2}", item.Year, item.Month)
                                        If serials.ContainsKey(fileName) Then
                                            Dim serialKey As String = fileName
                                            Dim number As Integer = serials(serialKey) + 1
                                            fileName = String.Format("M_{0:D4}{1:D2}_{2}", item.Year, item.Month, StringUtils.ToAlphabet(number))
                                            serials(serialKey) = number
                                        Else
                                            serials.Add(fileName, 0)
                                        End If
                                    Else
                                        '回数がある場合はZIP解凍時に百の位を補完
                                        fileName = String.Format("M_{0:D4}{1:D2}_{2:D2}", item.Year, item.Month, item.Count)
                                    End If
                            End Select

                            '検索パターンがカンマ区切りの場合各々チェック
                            Dim exists As Boolean = True
                            ' SearchPattern may hold several comma-separated format strings, each
                            ' filled with the name above. The record counts as present only if
                            ' every resulting file exists, for example "a{0}.csv,b{0}.csv" needs
                            ' both files.
                            For Each searchPattern As String In mapping.SearchPattern.Split(","c)
                                Dim filePath As String = Path.Combine(_workDirectory, String.Format(searchPattern, fileName))
                                If Not System.IO.File.Exists(filePath) Then
                                    exists = False
                                End If
                            Next

                            '存在する場合は一覧から除外
                            If exists Then
                                collection.Remove(item)
                                before += 1
                            End If
                        End If

                    Next

                    ' Only records whose files were not all found remain and are added to the
                    ' overall result.
                    fileCollection.AddRange(collection)

                Next

            End Using

            Return fileCollection

        End Function

        ''' <summary>
        ''' Writes archive entries straight to disk. Unlike Restore, it neither checks the archive
        ''' version nor the IsRestore flag, but still requires a mapping with Restore. Target paths
        ''' follow the same Overwrite and RelocateDirectory rules as Move.
        ''' </summary>
        Public Sub Extract()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                zip.Read("backup.txt")

                Dim logCollection As New LogCollection()
                Using log As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using

                For Each logEntry As LogEntity In logCollection

                    If Not zip.Exists(logEntry.FileName) Then
                        Continue For
                    End If

                    Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntry.FileName.Replace("/", Path.DirectorySeparatorChar))
                    If mapping Is Nothing OrElse _
                        (mapping.FileOperation And FileOperation.Restore) <> FileOperation.Restore Then
                        Continue For
                    End If

                    ' Keeps only the last path segment. With no slash, LastIndexOf gives -1, so
                    ' the whole name is kept.
                    Dim fileName As String = logEntry.FileName.Substring(logEntry.FileName.LastIndexOf("/"c) + 1)
                    Dim filePath As String = Path.Combine(_workDirectory, fileName)
                    If (mapping.FileOperation And FileOperation.Overwrite) = FileOperation.Overwrite Then
                        Dim directoryName As String = mapping.Name
                        If (mapping.FileOperation And FileOperation.RelocateDirectory) = FileOperation.RelocateDirectory Then
                            Dim token() As String = mapping.Name.Split(Path.DirectorySeparatorChar)
                            fileName = token(token.Length - 1)
                            directoryName = String.Join(Path.DirectorySeparatorChar, token, 0, token.Length - 1)
                        End If
                        Dim rootPath As String = Path.Combine(_workDirectory, directoryName)
                        If Not Directory.Exists(rootPath) Then
                            Directory.CreateDirectory(rootPath)
                        End If

                        filePath = Path.Combine(rootPath, fileName)
                    End If

                    zip.Extract(logEntry.FileName, filePath)

                Next

            End Using

        End Sub

        ''' <summary>
        ''' Returns every backup.txt record without filtering and without a version check.
        ''' </summary>
        Public Function GetLog() As LogCollection

            Dim collection As New LogCollection()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                zip.Read("backup.txt")
                Dim logCollection As New LogCollection()
                Using log As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using
                collection.AddRange(logCollection)
            End Using

            Return collection

        End Function


        ''' <summary>
        ''' An empty list returns before the archive is opened. Otherwise the existing skip.txt in
        ''' the work directory is merged with the new records, rewritten, and stored in the archive
        ''' under the same name.
        ''' </summary>
        Public Sub AddSkipTxt(ByVal skipList As LogCollection)

            If skipList.Count = 0 Then
                Return
            End If

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                Dim logCollection As New LogCollection()

                Dim skipPath As String = Path.Combine(_workDirectory, SkipTextFileName)
                Using log As New LogStream(skipPath, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using
                logCollection.AddRange(skipList)
                Using log As New LogStream(skipPath, _systemDefault.GetTemplateFullPath())
                    log.Write(logCollection)
                End Using
                Dim memStream As New MemoryStream(System.IO.File.ReadAllBytes(skipPath))
                zip.Write(New ArchiveFileEntry(SkipTextFileName, memStream))
            End Using

        End Sub

        ''' <summary>
        ''' 存在パスの追加
        ''' </summary>
        ''' <remarks>登録は常に出入力フォルダの直下とする</remarks>
        Public Sub AddEmptyDirectory(ByVal rootCollection As List(Of String))

            ' Nothing is done, and the archive is not opened, when no roots are given.
            If rootCollection.Count = 0 Then
                Return
            End If

            ' Temporary tree under the system temp path, used only to give the archive real
            ' folders to add.
            Dim workPath As String = Path.Combine(Path.GetTempPath(), Path.Combine(My.Application.Info.CompanyName, "AddPath"))

            ' Cleared first so folders left over from an earlier run are not added along with the
            ' new ones.
            If Directory.Exists(workPath) Then
                Directory.Delete(workPath, True)
            End If

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                For Each root As String In rootCollection

                    ' Leading slashes are removed so the key matches archive entry names. Roots
                    ' that are blank after this, or that already exist in the archive, are
                    ' skipped.
                    Dim rootKey As String = root.TrimStart("/"c)

                    If String.IsNullOrEmpty(rootKey.Trim()) Then
                        Continue For
                    End If

                    If zip.Exists(rootKey) Then
                        Continue For
                    End If

                    Dim addpath As String = Path.Combine(workPath, rootKey.Replace("/", Path.DirectorySeparatorChar))
                    Directory.CreateDirectory(addpath)

                    'ZIPに追加するフォルダ作成用一時フォルダを一つずつ登録していく
                    Dim targetDirectory As String = addpath
                    ' Walks up from the deepest created folder. The split only bounds the number
                    ' of steps. For root "a/b/c", the steps visit c, then b, then a; a's parent is
                    ' workPath, so workPath is added to the archive and a is deleted with its
                    ' subtree.
                    For Each dirkey As String In addpath.Split(Path.DirectorySeparatorChar)
                        Dim delDir As DirectoryInfo = New DirectoryInfo(targetDirectory)

                        If workPath.Equals(delDir.Parent.FullName) Then
                            'ワークフォルダと一致した場合、ZIPにフォルダを追加する
                            zip.AddFolder(delDir.Parent.FullName)
                            'ZIPに追加したら作成した一時フォルダを削除して次の階層へ
                            delDir.Delete(True)
                            Exit For
                        End If
                        '一時フォルダの親ディレクトリへ
                        targetDirectory = delDir.Parent.FullName

                    Next
                Next
            End Using
        End Sub


        ''' <summary>
        ''' Zip ファイル内にあってた存在以外のファイルが存在するか確認
        ''' </summary>
        Public Function CheckExistRestore() As ArchiveFileCollection

            Dim entryCollection As New ArchiveFileCollection()

            Using zip As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)

                CheckZipVersion(zip)
                zip.Read("backup.txt")

                Dim logCollection As New LogCollection()
                Using log As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                    log.Read(logCollection)
                End Using

                For Each logEntry As LogEntity In logCollection

                    If Not zip.Exists(logEntry.FileName) Then
                        Continue For
                    End If

                    Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntry.FileName.Replace("/", Path.DirectorySeparatorChar))
                    If mapping Is Nothing OrElse _
                        ((mapping.FileOperation And FileOperation.Restore) <> FileOperation.Restore) OrElse _
                        ((mapping.FileOperation And FileOperation.Exists) <> FileOperation.Exists) Then
                        Continue For
                    End If

                    Dim length As Integer = zip.Read(logEntry.FileName)
                    Dim stream As New MemoryStream(zip.BaseStream.ToArray())
                    entryCollection.Add(New ArchiveFileEntry(logEntry.FileName, stream))
                Next
            End Using

            Return entryCollection
        End Function

        ''' <summary>
        ''' 比較する
        ''' </summary>
        Private Sub CheckZipVersion(ByVal zip As ZipStream)

            If String.IsNullOrEmpty(_server.Version) Then
                Return
            End If
            zip.Read("version.txt")

            If zip.BaseStream Is Nothing Then
                Return
            End If

            Dim serverEntity As New ServerEntity()
            Using version As New VersionStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
                version.Read(serverEntity)
            End Using

            If ValidateMainVersionOnly Then
                serverEntity.UIVersion = String.Empty
                serverEntity.WebVersion = String.Empty
                serverEntity.EMVersion = String.Empty
            End If

            VersionValidator.Validate(_server, serverEntity, True)

        End Sub

    End Class

End Namespace
