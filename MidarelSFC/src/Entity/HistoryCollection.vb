' Keeps one history entry per file path, each with a most-recent-first list of output folders.
' Lookups copy the items into a temporary collection, sort it by FilePath through
' HistoryEntity.CompareTo and binary search it, so the collection's own order, which
' AddFileHistory maintains by moving each updated entry to the end, is left as it is.
Imports PSC.Framework.Collections
Imports Midarel.Entity

Namespace Entity
    Public Class HistoryCollection
        Inherits GenericCollection(Of HistoryEntity)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Add or Update(Remove->Add) FileHistory
        ''' </summary>
        ''' <param name="filePath">FilePath</param>
        ''' <remarks></remarks>
        Public Sub AddFileHistory(ByVal filePath As String,
                                  ByVal setting As Settings)

            ' An existing entry is removed and re-added below, which moves it to the end and keeps
            ' a single entry for the path.
            Dim ent As HistoryEntity = GetFileHistory(filePath)

            If ent IsNot Nothing Then
                Me.Remove(ent)
                ' Only SystemModelNo is refreshed for a known file; SystemType, ServerType and
                ' Created keep their first values.
                ent.SystemModelNo = setting.SystemModelNo
            Else
                ent = New HistoryEntity() With {
                            .SystemType = setting.SystemType,
                            .ServerType = setting.ServerType,
                            .SystemModelNo = setting.SystemModelNo,
                            .FilePath = filePath,
                            .Created = IO.File.GetCreationTime(filePath)
                        }
            End If

            ' Read from the file on disk on each call, for new and existing entries alike.
            ent.Updated = IO.File.GetLastWriteTime(filePath)
            Me.Add(ent)
        End Sub

        ''' <summary>
        ''' Add or Update OutputPath info
        ''' </summary>
        ''' <param name="filePath">FilePath</param>
        ''' <param name="folderPath">FolderPath</param>
        ''' <remarks></remarks>
        Public Sub AddFolderHistory(ByVal filePath As String,
                                    ByVal folderPath As String)

            ' An empty or Nothing path records nothing.
            If String.IsNullOrEmpty(filePath) Then
                Return
            End If

            Dim key As New HistoryEntity() With {.FilePath = filePath}

            Dim sortedList As New HistoryCollection
            sortedList.AddRange(Me)
            sortedList.Sort()

            Dim index As Integer = sortedList.BinarySearch(key)

            ' When no entry exists for the file, the folder is not recorded.
            If index > -1 Then
                Dim ent As HistoryEntity = sortedList(index)

                ' Moves the folder to the front without duplicating it: with [A, B], adding B
                ' gives [B, A] and adding C gives [C, A, B].
                If Not ent.OutputPath.Contains(folderPath) Then
                    ent.OutputPath.Insert(0, folderPath)
                Else
                    ent.OutputPath.Remove(folderPath)
                    ent.OutputPath.Insert(0, folderPath)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Get FileHistory info
        ''' </summary>
        ''' <param name="filePath">FilePath</param>
        ''' <returns>HistoryEntity</returns>
        ''' <remarks></remarks>
        Public Function GetFileHistory(ByVal filePath As String) As HistoryEntity

            Dim key As New HistoryEntity() With {.FilePath = filePath}

            Dim t As New HistoryCollection
            t.AddRange(Me)
            t.Sort()

            ' A negative result means no entry has that FilePath; the comparison is
            ' String.Compare, so paths differing only in letter case are different keys.
            Dim i As Integer = t.BinarySearch(key)
            If i < 0 Then
                Return Nothing
            End If

            Return t(i)
        End Function
    End Class
End Namespace
