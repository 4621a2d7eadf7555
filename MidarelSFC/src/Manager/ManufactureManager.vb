' Manages backup, report conversion and restore of the files in a work directory, using a
' password-protected zip archive. Load picks a file-mapping set for an identifier from a mapping
' file, which is either plain XML or encrypted. Every later operation looks up each file in that
' set and acts on it according to its FileOperation flags. Backup and Download convert mapped
' files to reports and record them in a backup.txt log, and Backup also packs them into the zip
' with that log and a version.txt. Restore, Extract and CheckExists read the log back from the zip
' to choose which entries to return, extract or report as missing, so Load and a Server assignment
' must come first.
Imports System.IO

Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Serialization
Imports PSC.Framework.Util

Imports Midarel.File
Imports Midarel.Entity
Imports Midarel.Manager

Namespace Manager
	Public Class ManufactureManager
		''' <summary>
		''' Name used for the skip list both in the work directory and as an archive entry.
		''' </summary>
		Private Const SkipTextFileName As String = "skip.txt"
		''' <summary>
		''' Mapping set chosen by Load; every method that looks up mappings dereferences it, so Load
		''' must run first.
		''' </summary>
		Private _fileMappingCollection As FileMappingCollection
		''' <summary>
		''' Full path of the mapping file, built once in the constructor from the application path
		''' and the "Mapping" app setting.
		''' </summary>
		Private _path As String

		Private _workDirectory As String
		Public Property WorkDirectory() As String
			Get
				Return _workDirectory
			End Get
			Set(ByVal value As String)
				_workDirectory = value
			End Set
		End Property

		''' <summary>
		''' Archive file name, always combined with WorkDirectory by the zip operations.
		''' </summary>
		Private _zipFileName As String = "backup.zip"
		Public Property ZipFileName() As String
			Get
				Return _zipFileName
			End Get
			Set(ByVal value As String)
				_zipFileName = value
			End Set
		End Property

		Private _password As String
		Public Property Password() As String
			Get
				Return _password
			End Get
			Set(ByVal value As String)
				_password = value
			End Set
		End Property

		Private _server As ServerEntity
		Private _systemDefault As Entity.SystemModelDefault

		Public Property Server() As ServerEntity
			Get
				Return _server
			End Get
			Set(ByVal value As ServerEntity)
				' A server is validated before it is stored: it must carry a SystemModelDefault
				' under "SystemDefault", whose template path every log, version and actual-file
				' stream needs; if the check fails, neither field changes.
				Dim systemDefault As Entity.SystemModelDefault = TryCast(value.GetParameter("SystemDefault"), Entity.SystemModelDefault)
				If systemDefault Is Nothing Then
					Throw New InvalidOperationException("システムのデフォルト設定が見つかりませんでした。" _
														& "SystemDefault に SystemModelDefault 型のオブジェクトを設定してください。")
				End If
				_server = value
				_systemDefault = systemDefault
			End Set
		End Property

		Public Sub New()
			_path = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("Mapping"))

		End Sub

		''' <summary>
		''' Cached organize collection: only the first Load reads the file, and later calls only
		''' reselect by identifier.
		''' </summary>
		Private __collection As OrganizeCollection
		Public Sub Load(ByVal identifier As String)
			If __collection Is Nothing Then
				' A path ending in .xml (in any case) is deserialized directly; any other file is
				' read whole, decrypted into a memory stream, and that plaintext is deserialized.
				If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
					Dim serializer = New XmlFileSerializer(Of OrganizeCollection)()
					__collection = serializer.Deserialize(_path)
				Else
					Using fs = New FileStream(_path, FileMode.Open)
						Using ms As MemoryStream = New MemoryStream()
							Dim readBytes(fs.Length - 1) As Byte
							fs.Read(readBytes, 0, readBytes.Length)
							Dim cipher = New PSC.Framework.Security.Cryptography.RijndaelManager()
							cipher.Decrypt(ms, readBytes, "<decryption-key>")
							Using tms As MemoryStream = New MemoryStream(ms.ToArray())
								Dim serializer = New XmlFileSerializer(Of OrganizeCollection)()
								__collection = serializer.Deserialize(tms)
							End Using
						End Using
					End Using

				End If
			End If

			' Every matching organize overwrites the selection, so with duplicate identifiers the
			' last one wins; with no match, the previous selection stays.
			For Each organize As OrganizeEntity In __collection.Items
				If String.Equals(organize.Identifier, identifier) Then
					_fileMappingCollection = organize.Items
				End If
			Next

		End Sub

		Public Sub Backup()
			Backup(True)
		End Sub

		''' <summary>
		''' isConvert runs report conversion before compressing; the overload without parameters
		''' passes True.
		''' </summary>
		Public Sub Backup(ByVal isConvert As Boolean)
			Dim collection As New ArchiveFileCollection()
			collection.AddAllFiles(_workDirectory, 0)

			If isConvert Then
				Convert(collection)
			End If

			Compress(collection)
		End Sub

		Public Sub Backup(ByVal files As FtpFile())
			Backup(files, True)
		End Sub

		Public Sub Backup(ByVal files As FtpFile(), ByVal isConvert As Boolean)
			Dim collection As New ArchiveFileCollection()
			collection.AddFtpFiles(files)

			' The Finally closes each downloaded local stream even if conversion or compression
			' throws.
			Try
				If isConvert Then
					Convert(collection)
				End If

				Compress(collection)
			Finally
				For Each file As FtpFile In files
					If file.LocalStream IsNot Nothing Then file.LocalStream.Close()
				Next
			End Try
		End Sub

		''' <summary>
		''' Merges new records into the existing backup.txt, writes each mapped file flagged Zip
		''' into the archive, then stores the merged log and a freshly written version.txt as
		''' entries; each file is written to disk before its bytes are read back for the zip.
		''' </summary>
		Private Sub Compress(ByVal collection As ArchiveFileCollection)
			Using zip = New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				Dim logCollection As New LogCollection()
				Dim logName As String = IO.Path.Combine(_workDirectory, "backup.txt")

				' The existing log is read first so that earlier records are kept with the new
				' ones.
				Using stream As LogStream = New LogStream(logName, _systemDefault.GetTemplateFullPath())
					stream.Read(logCollection)
				End Using

				For Each entry As ArchiveFileEntry In collection
					Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
					' Files without a mapping are neither logged nor archived.
					If mapping Is Nothing Then
						Continue For
					End If

					If (mapping.FileOperation And FileOperation.Zip) = FileOperation.Zip Then
						Dim log As New LogEntity()
						' Log names use forward slashes, so "data\a.csv" becomes "data/a.csv",
						' matching the entry names that Restore and Extract look up.
						log.FileName = entry.FullName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
						log.Size = entry.Length
						log.LastWriteDate = entry.LastWriteTime
						log.IsSuccess = True
						' Only records with IsRestore are returned by Restore; files flagged Zip
						' alone are archived but not restored.
						If (mapping.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
							log.IsRestore = True
						End If

						logCollection.Add(log)

						zip.Write(entry.Stream, entry.FullName)
					End If
				Next

				Using stream As LogStream = New LogStream(logName, _systemDefault.GetTemplateFullPath())
					stream.Write(logCollection)
				End Using

				' The log is read back from disk after writing so that the archived copy holds the
				' merged records.
				Dim ms = New MemoryStream(IO.File.ReadAllBytes(logName))
				zip.Write(New ArchiveFileEntry("backup.txt", ms))

				Dim versionName As String = IO.Path.Combine(_workDirectory, "version.txt")

				' The current server goes into version.txt; Restore later compares it with the
				' running server.
				Using stream As VersionStream = New VersionStream(versionName, _systemDefault.GetTemplateFullPath())
					stream.Write(_server)
				End Using

				ms = New MemoryStream(IO.File.ReadAllBytes(versionName))
				zip.Write(New ArchiveFileEntry("version.txt", ms))
			End Using
		End Sub

		Public Sub Convert()
			Dim collection As New ArchiveFileCollection()
			collection.AddAllFiles(_workDirectory, 0)

			Convert(collection)
		End Sub

		Public Sub Convert(ByVal files As FtpFile())
			Dim collection As New ArchiveFileCollection()
			collection.AddFtpFiles(files)

			Convert(collection)
		End Sub

		''' <summary>
		''' Loads report definitions for the server's system type, then outputs a report for each
		''' mapped file flagged Convert: FTP entries with a stream are converted from it, and the
		''' others by name.
		''' </summary>
		Private Sub Convert(ByVal entryCollection As ArchiveFileCollection)
			Dim reportManager As New ReportFileManager()
			reportManager.WorkDirectory = _workDirectory
			reportManager.Load(Server.SystemType)

			For Each entry As ArchiveFileEntry In entryCollection

				Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)
				If mapping Is Nothing Then
					Continue For
				End If

				If (mapping.FileOperation And FileOperation.Convert) = FileOperation.Convert Then
					If entry.Stream IsNot Nothing Then
						reportManager.Output(entry.FullName, mapping.ReportType, entry.Stream)
					Else
						reportManager.Output(entry.FullName, mapping.ReportType)
					End If
				End If
			Next
		End Sub

		Public Sub Download()
			Dim collection As New ArchiveFileCollection()
			collection.AddAllFiles(_workDirectory, 0)

			Download(collection)
		End Sub

		Public Sub Download(ByVal files As FtpFile())
			Dim collection As New ArchiveFileCollection()
			collection.AddFtpFiles(files)

			Download(collection)

			For Each file As FtpFile In files
				If file.LocalStream IsNot Nothing Then file.LocalStream.Close()
			Next
		End Sub

		''' <summary>
		''' Converts first, then writes backup.txt with one record per mapped file whether or not it
		''' is flagged Zip; unlike Compress, the existing log is not read first, so its earlier
		''' records are replaced.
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
				log.FileName = entry.FullName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
				log.Size = entry.Length
				log.LastWriteDate = entry.LastWriteTime
				log.IsSuccess = True
				If (mapping.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
					log.IsRestore = True
				End If

				logCollection.Add(log)
			Next

			Dim logName As String = IO.Path.Combine(_workDirectory, "backup.txt")
			Using stream As New LogStream(logName, _systemDefault.GetTemplateFullPath())
				stream.Write(logCollection)
			End Using
		End Sub

		''' <summary>
		''' Reads version.txt and backup.txt from the archive, then returns in-memory copies of the
		''' entries whose log record and current mapping both carry Restore; each zip.Read positions
		''' zip.BaseStream on that entry, so it is consumed before the next Read.
		''' </summary>
		Public Function Restore() As ArchiveFileCollection
			Dim result As New ArchiveFileCollection()
			Using zip = New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				zip.Read("version.txt")

				Dim archivedServer As New ServerEntity()
				Using stream As VersionStream = New VersionStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
					stream.Read(archivedServer)
				End Using

				' Only the first character is compared: an archive version "2.3" passes against a
				' running "2.0", but "1.9" throws ApplicationException("version").
				If Not archivedServer.Version.StartsWith(_server.Version.Substring(0, 1)) Then
					Throw New ApplicationException("version")
				End If

				zip.Read("backup.txt")

				Dim logCollection As New LogCollection()
				Using stream As LogStream = New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
					stream.Read(logCollection)
				End Using

				For Each log As LogEntity In logCollection
					If log.IsRestore Then
						If Not zip.Exists(log.FileName) Then
							Continue For
						End If

						' Log names use '/', while mapping lookups use the platform separator, so
						' the name is converted back before the lookup.
						Dim file As FileMappingEntity = _fileMappingCollection.GetFileMapping(log.FileName.Replace("/", IO.Path.DirectorySeparatorChar))

						If file IsNot Nothing AndAlso (file.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
							Dim size As Integer = zip.Read(log.FileName)
							' The entry's bytes are placed in a new MemoryStream so that the
							' result outlives the archive.
							Dim ms As MemoryStream = New System.IO.MemoryStream(zip.BaseStream.ToArray())
							result.Add(New ArchiveFileEntry(log.FileName, ms))
						End If
					End If
				Next
			End Using

			Return result
		End Function

		''' <summary>
		''' For each mapping present in the archive, reads its actual-file list and returns the
		''' records whose expected report name matches no backup.txt log name; records without a
		''' year are dropped.
		''' </summary>
		Public Function CheckExists() As ActualFileCollection
			Dim result As New ActualFileCollection()

			Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				zip.Read("backup.txt")

				Dim logCollection As New LogCollection()
				Using stream As LogStream = New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
					stream.Read(logCollection)
				End Using

				For Each file As FileMappingEntity In _fileMappingCollection
					Dim actualFiles As ActualFileCollection

					' Archive entry name for a mapping; for example, Path "data" with Name
					' "list.csv" gives "data/list.csv".
					Dim zipName = IO.Path.Combine(file.Path, file.Name).Replace("\"c, "/"c)
					If Not zip.Exists(zipName) Then
						Continue For
					End If
					zip.Read(zipName)

					actualFiles = New ActualFileCollection()
					Using actualFile As New ActualFileStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
						actualFile.Read(actualFiles)
					End Using

					For Each actualFile In actualFiles
						actualFile.ReportType = file.ReportType
					Next

					Dim dic = New Dictionary(Of String, Integer)()
					' cnt counts removals so that i - cnt stays the index of the current item;
					' after index 0 is removed, i = 1 reads item 0.
					Dim cnt As Integer = 0
					For i As Integer = 0 To actualFiles.Count - 1
						Dim target = actualFiles.Item(i - cnt)
						'年度の無いデータは除外する
						If target.Year = 0 Then
							actualFiles.Remove(target)
							cnt = cnt + 1
							Continue For
						End If

						Dim fileName As String = String.Empty
						' Day reports give Year, Month and Day padded to 4, 2 and 2 digits. Month
						' reports with Count 0 give M_ plus year and month, and a repeat of that
						' month gets a suffix from ToAlphabet(1), ToAlphabet(2) and so on. A
						' nonzero Count gives a two-digit suffix, so 3 becomes "_03". Other types
						' leave the name empty.
						Select Case file.ReportType
							Case ReportType.Day
								fileName = String.Format("{0:D4}{1:D2}{2:D2}",
														 target.Year, target.Month, target.Day)
							Case ReportType.Month
								If target.Count = 0 Then
									fileName = String.Format("M_{0:D4}{1:D2}", target.Year, target.Month)
									If dic.ContainsKey(fileName) Then
										Dim monthKey As String = fileName
										Dim no = dic(monthKey) + 1
										fileName = String.Format("M_{0:D4}{1:D2}_{2}",
																 target.Year, target.Month, StringUtils.ToAlphabet(no))
										dic(monthKey) = no
									Else
										dic.Add(fileName, 0)
									End If
								Else
									fileName = String.Format("M_{0:D4}{1:D2}_{2:D2}",
															 target.Year, target.Month, target.Count)
								End If
						End Select

						' SearchPattern is appended as a literal suffix; a record counts as backed
						' up, and is removed, when any log name ends with the result.
						fileName &= file.SearchPattern
						For Each log As LogEntity In logCollection
							If log.FileName.EndsWith(fileName) Then
								actualFiles.Remove(target)
								cnt = cnt + 1
								Exit For
							End If
						Next
					Next

					result.AddRange(actualFiles)
				Next
			End Using

			Return result
		End Function

		''' <summary>
		''' Extracts each logged entry whose current mapping carries Restore; by default the file
		''' goes to the top of the work directory under its bare file name.
		''' </summary>
		Public Sub Extract()
			Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				zip.Read("backup.txt")

				Dim logCollection As New LogCollection()
				Using stream As LogStream = New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath())
					stream.Read(logCollection)
				End Using
				For Each log As LogEntity In logCollection
					If Not zip.Exists(log.FileName) Then
						Continue For
					End If

					Dim file As FileMappingEntity = _fileMappingCollection.GetFileMapping(log.FileName.Replace("/", IO.Path.DirectorySeparatorChar))

					If file IsNot Nothing AndAlso (file.FileOperation And FileOperation.Restore) = FileOperation.Restore Then
						Dim name As String = log.FileName.Substring(log.FileName.LastIndexOf("/"c) + 1)
						Dim path As String = IO.Path.Combine(_workDirectory, name)
						' With PathReset, the file goes into a folder named after the mapping
						' Name; with SearchSubFolder as well, Name is split, so "a\b\c.csv" gives
						' folder "a\b" and file name "c.csv".
						If (file.FileOperation And FileOperation.PathReset) = FileOperation.PathReset Then
							Dim folder = file.Name
							If (file.FileOperation And FileOperation.SearchSubFolder) = FileOperation.SearchSubFolder Then
								Dim tmp = file.Name.Split(IO.Path.DirectorySeparatorChar)
								name = tmp(tmp.Length - 1)
								folder = String.Join(IO.Path.DirectorySeparatorChar, tmp, 0, tmp.Length - 1)
							End If
							Dim tmpPath = IO.Path.Combine(_workDirectory, folder)
							If Not IO.Directory.Exists(tmpPath) Then
								IO.Directory.CreateDirectory(tmpPath)
							End If
							path = IO.Path.Combine(tmpPath, name)
						End If
						zip.Extract(log.FileName, path)
					End If
				Next
			End Using
		End Sub

		''' <summary>
		''' Collects the top-level work-directory files whose name under the given remote path has a
		''' mapping, ordered by mapping position; two files resolving to one mapping make
		''' SortedList.Add throw.
		''' </summary>
		Public Function Upload(ByVal path As String) As ArchiveFileCollection
			Dim result As New ArchiveFileCollection()

			Dim _dirInfo As New DirectoryInfo(_workDirectory)
			For Each info As FileInfo In _dirInfo.GetFiles("*.*")
				result.Add(New ArchiveFileEntry(info.FullName, 0))
			Next

			Dim temporary As New SortedList(Of Integer, ArchiveFileEntry)()

			For Each archive As ArchiveFileEntry In result
				' Slashes in the remote path are converted to match mapping names, so "up/day"
				' with "x.csv" gives "up\day\x.csv".
				Dim name As String = String.Format("{0}\{1}", path.Replace("/"c, IO.Path.DirectorySeparatorChar), archive.Name)
				Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(name)

				If mapping Is Nothing Then
					Continue For
				End If

				If Not IO.File.Exists(archive.FullName) Then
					Continue For
				End If

				Dim no As Integer = _fileMappingCollection.IndexOf(mapping)

				temporary.Add(no, archive)
			Next

			Dim collection As New ArchiveFileCollection()
			collection.AddRange(temporary.Values)

			Return collection
		End Function

		Public Function UploadMultiFile(ByVal path As String) As ArchiveFileCollection
			Dim result As New ArchiveFileCollection()

			Dim _dirInfo As New DirectoryInfo(_workDirectory)
			For Each info As FileInfo In _dirInfo.GetFiles("*.*")
				result.Add(New ArchiveFileEntry(info.FullName, 0))
			Next

			Dim temporary As New SortedList(Of Integer, ArchiveFileEntry)()

			For Each archive As ArchiveFileEntry In result
				Dim name As String = IO.Path.Combine(path.Replace("/"c, IO.Path.DirectorySeparatorChar), archive.Name)
				Dim mapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(name)

				If mapping Is Nothing Then
					Continue For
				End If

				If Not IO.File.Exists(archive.FullName) Then
					Continue For
				End If

				' Each mapping index owns a block of result.Count keys, so several files on one
				' mapping keep mapping order without colliding; with 5 files, mapping 2 uses keys
				' 10 to 14, and the first free key is taken.
				Dim no As Integer = _fileMappingCollection.IndexOf(mapping) * result.Count
				For i = 0 To result.Count - 1
					If temporary.ContainsKey(no + i) Then Continue For
					temporary.Add(no + i, archive)
					Exit For
				Next
			Next

			Dim collection As New ArchiveFileCollection()
			collection.AddRange(temporary.Values)
			Return collection
		End Function

		''' <summary>
		''' Appends the given records to skip.txt in the work directory and stores the merged file
		''' in the archive; an empty list leaves both untouched.
		''' </summary>
		Public Sub AddSkipTxt(ByVal skipList As LogCollection)
			If skipList.Count = 0 Then
				Return
			End If

			Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				Dim collection As New LogCollection()
				Dim skipName = IO.Path.Combine(_workDirectory, SkipTextFileName)
				Using stream As LogStream = New LogStream(skipName, _systemDefault.GetTemplateFullPath())
					stream.Read(collection)
				End Using

				collection.AddRange(skipList)
				Using stream As LogStream = New LogStream(skipName, _systemDefault.GetTemplateFullPath())
					stream.Write(collection)
				End Using

				Dim ms = New MemoryStream(IO.File.ReadAllBytes(skipName))
				zip.Write(New ArchiveFileEntry(SkipTextFileName, ms))
			End Using
		End Sub

		''' <summary>
		''' Recreates each requested directory under a scratch folder in the temp path and adds it
		''' to the archive; blank names and names already in the archive are skipped.
		''' </summary>
		Public Sub AddEmptyDirectory(rootCollection As List(Of String))
			If rootCollection.Count = 0 Then
				Return
			End If

			' The scratch root is deleted first so that leftovers from earlier runs are not added.
			Dim rootAddPath = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.Combine(My.Application.Info.CompanyName, "AddPath"))
			If (IO.Directory.Exists(rootAddPath)) Then
				IO.Directory.Delete(rootAddPath, True)
			End If
			Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
				For Each name As String In rootCollection
					Dim path As String = name.TrimStart("/"c)
					Dim tmpAddPath As String
					If String.IsNullOrEmpty(path.Trim) Then
						Continue For
					End If
					If zip.Exists(path) Then
						Continue For
					End If
					tmpAddPath = IO.Path.Combine(rootAddPath, path.Replace("/"c, IO.Path.DirectorySeparatorChar))
					IO.Directory.CreateDirectory(tmpAddPath)
					Dim parent As String = tmpAddPath
					' Walks up from the created directory until its parent is the scratch root,
					' then adds that root through AddFolder and deletes the top-level child, so
					' the next name starts from an empty root; the split segments only bound the
					' number of steps.
					For Each tmp As String In tmpAddPath.Split(IO.Path.DirectorySeparatorChar)
						Dim di As New DirectoryInfo(parent)
						If rootAddPath.Equals(di.Parent.FullName) Then
							zip.AddFolder(di.Parent.FullName)
							di.Delete(True)
							Exit For
						End If
						parent = di.Parent.FullName
					Next

				Next

			End Using
		End Sub

	End Class
End Namespace
