' Reads and maintains setting files described by named templates from the inherited Templates
' collection. ReadWhmCh builds a sorted list of PulseCheckEntity records from a channel file, and
' ReadDailyWhm then finds entries in that list by number to fill in daily readings, so it must run
' after ReadWhmCh on the same list. Each file line is split by the template separator. The Detail2
' entry with the same index maps each column to a property name and type, ConvertValueInvariant
' converts the value, and reflection assigns it. CopyDefDirectory moves a settings folder into a
' dated destination, and GetAddressFromInterface pulls one value out of a text file by its line
' prefix.
Imports System.IO
Imports System.Collections.Generic
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.Common
Imports Midarel.Manager


Namespace Manager
    Public Class DefSettingManager
        Inherits AbstractTemplateManager


        ''' <summary>
        ''' Clears pulseList and refills it with one entity per non-comment line of the channel
        ''' file, sorted at the end.
        ''' </summary>
        Public Sub ReadWhmCh(ByVal directory As String, ByVal pulseList As List(Of PulseCheckEntity))
            Dim template = Templates.GetTemplate("PowerChannelSetting")
            template.Items.Sort()
            Dim tempfile As String = String.Empty
            ' File names are tried in their ';'-separated order, and for each one every template
            ' directory is tried in turn. The first existing path wins, so an earlier file name
            ' beats an earlier directory.
            For Each f As String In template.FileName.Split(New Char() {";"c})
                ' An empty Directory list gets one empty entry so the given directory itself is
                ' searched; this adds to the template's own list, and the entry stays there for
                ' later calls.
                If template.Directory.Count = 0 Then
                    template.Directory.Add(String.Empty)
                End If
                For Each dt As String In template.Directory
                    Dim tempDirectory As String = Path.Combine(directory, dt)
                    If File.Exists(Path.Combine(tempDirectory, f)) Then
                        tempfile = Path.Combine(tempDirectory, f)
                        Exit For
                    End If
                Next
                If Not String.IsNullOrEmpty(tempfile) Then Exit For
            Next

            If String.IsNullOrEmpty(tempfile) Then
                Throw New ApplicationException("WHM_CH.DEF")
            End If

            pulseList.Clear()
            Using rd As New StreamReader(tempfile, template.Encoding)
                Dim inifo() As String
                While Not rd.EndOfStream
                    Dim line As String = rd.ReadLine
                    If line.StartsWith(template.LineComment) Then Continue While
                    ' Only one separator character is used; Convert.ToChar on a string throws
                    ' unless the string is exactly one character long.
                    inifo = line.Split(New Char() {Convert.ToChar(template.Separator)})
                    If inifo.Length = 0 Then Continue While
                    Dim enty As New PulseCheckEntity
                    For tempIndex As Integer = 0 To inifo.Length - 1
                        ' Columns without a Detail2 entry for their index are skipped; the entry's
                        ' Value is the property name and its Type drives the conversion.
                        Dim tempF As FormatEntity = template.Items.GetFormat(FormatAreas.Detail2, tempIndex.ToString)
                        If tempF Is Nothing Then Continue For
                        PSC.Framework.Util.ReflectionUtils.SetPropertyValue(tempF.Value, enty, ConvertValueInvariant(inifo(tempIndex), tempF.Type))
                    Next
                    pulseList.Add(enty)
                End While
            End Using
            ' Sorting puts the list in the order PulseCheckEntity defines for comparison, which
            ' ReadDailyWhm's BinarySearch depends on.
            pulseList.Sort()
        End Sub

        ''' <summary>
        ''' Updates entries already in pulseList rather than adding new ones; lines whose number
        ''' matches no entry are ignored.
        ''' </summary>
        Public Sub ReadDailyWhm(ByVal directory As String, ByVal pulseList As List(Of PulseCheckEntity))
            Dim template = Templates.GetTemplate("DailyPowerMeter")
            template.Items.Sort()
            Dim tempfile As String = String.Empty
            For Each f As String In template.FileName.Split(New Char() {";"c})
                If template.Directory.Count = 0 Then
                    template.Directory.Add(String.Empty)
                End If
                For Each dt As String In template.Directory
                    Dim tempDirectory As String = Path.Combine(directory, dt)
                    If File.Exists(Path.Combine(tempDirectory, f)) Then
                        tempfile = Path.Combine(tempDirectory, f)
                        Exit For
                    End If
                Next
                If Not String.IsNullOrEmpty(tempfile) Then Exit For
            Next

            If String.IsNullOrEmpty(tempfile) Then
                Throw New ApplicationException("DAILY.whm;DAYLY.WHM")
            End If

            Using rd As New StreamReader(tempfile, template.Encoding)
                Dim inifo() As String
                Dim enty As PulseCheckEntity
                While Not rd.EndOfStream
                    Dim line As String = rd.ReadLine
                    If line.StartsWith(template.LineComment) Then Continue While
                    inifo = line.Split(New Char() {Convert.ToChar(template.Separator)})
                    If inifo.Length = 0 Then Continue While

                    ' Each line starts without a target, so columns before the NO column are
                    ' dropped; the NO column must come first in the line for the rest to be
                    ' applied.
                    enty = Nothing

                    For tempIndex As Integer = 0 To inifo.Length - 1
                        Dim tempF As FormatEntity = template.Items.GetFormat(FormatAreas.Detail2, tempIndex.ToString)
                        If tempF Is Nothing Then Continue For
                        Select Case True
                            Case tempF.Value.Equals("NO", StringComparison.OrdinalIgnoreCase)
                                Dim no = ConvertValueInvariant(inifo(tempIndex), tempF.Type)
                                Dim intNo As Integer = 0
                                ' A number that fails to parse leaves intNo at 0, which is then
                                ' searched like any other number.
                                Integer.TryParse(no.ToString, intNo)
                                ' The probe entity carries only No, so the match relies on the
                                ' same comparison that sorted the list; a negative index means not
                                ' found.
                                Dim index = pulseList.BinarySearch(New PulseCheckEntity With {.No = intNo})
                                If index > -1 Then
                                    enty = pulseList(index)
                                End If
                            Case enty IsNot Nothing
                                PSC.Framework.Util.ReflectionUtils.SetPropertyValue(tempF.Value, enty, ConvertValueInvariant(inifo(tempIndex), tempF.Type))
                        End Select
                    Next
                End While
            End Using

            For Each item As PulseCheckEntity In pulseList
                ' Entries flagged IsFirst get PulsePresentValue reset to 0 whether or not a daily
                ' line touched them.
                If item.IsFirst Then
                    item.PulsePresentValue = 0
                End If
            Next
        End Sub
        ''' <summary>
        ''' 複制def文件夾到基準文件目錄下
        ''' </summary>
        ''' <param name="workDirectory">作業目錄</param>
        ''' <param name="destinationBase">基準目錄</param>
        Public Sub CopyDefDirectory(ByVal workDirectory As String, ByVal destinationBase As String)
            ' Files are moved, not copied, so the source folder loses its top-level files;
            ' subfolders are not touched.
            Dim template = Templates.GetTemplate("DefSettingCopy")
            template.Items.Sort()
            ' Directory(0) is the source subfolder under workDirectory and Directory(1) the
            ' destination name pattern, so both must be present.
            If template.Directory.Count < 2 Then
                Throw New ApplicationException("DefSettingCopy")
            End If
            Dim directoryBase = System.IO.Path.Combine(workDirectory, template.Directory(0))
            ' Directory(1) is a composite format with the current time as {0}, e.g.
            ' "def_{0:yyyyMMdd}" gives a folder named for today's date.
            Dim directoryDest = System.IO.Path.Combine(destinationBase, String.Format(template.Directory(1), Date.Now))
            ' The template FileName must exist in the source folder before anything is created or
            ' moved.
            If Not System.IO.File.Exists(System.IO.Path.Combine(directoryBase, template.FileName)) Then
                Throw New ApplicationException("DefSettingCopy")
            End If
            If Not System.IO.Directory.Exists(directoryDest) Then
                System.IO.Directory.CreateDirectory(directoryDest)
            End If
            For Each f As String In System.IO.Directory.GetFiles(directoryBase)
                Dim fInfo As New System.IO.FileInfo(f)
                ' FileInfo.MoveTo throws if a file of that name already exists in the destination,
                ' which can happen when the dated folder name repeats.
                fInfo.MoveTo(System.IO.Path.Combine(directoryDest, System.IO.Path.GetFileName(f)))
            Next
        End Sub

        ''' <summary>
        ''' Returns the rest of the first line that starts with the Detail3 prefix, compared
        ''' case-insensitively, e.g. prefix "KEY=" and line "key=abc" give "abc"; no match gives an
        ''' empty string. The file must exist, since the reader is opened without a check.
        ''' </summary>
        Public Function GetAddressFromInterface(ByVal directory As String) As String
            Dim template = Templates.GetTemplate("ReadInterfaces")
            template.Items.Sort()
            Dim result As String = String.Empty
            Using rd As New StreamReader(Path.Combine(directory, template.FileName), template.Encoding)
                Dim START_NAME As String = template.GetTemplateValue(FormatAreas.Detail3)
                While Not rd.EndOfStream
                    Dim line As String = rd.ReadLine()
                    If Not line.StartsWith(START_NAME, StringComparison.OrdinalIgnoreCase) Then Continue While
                    result = line.Substring(START_NAME.Length)
                    Exit While
                End While
            End Using
            Return result
        End Function


        ''' <summary>
        ''' Converts text to the type named by the template, matched case-insensitively, using
        ''' invariant culture. Each branch first stores that type's default, so a failed conversion
        ''' is logged and the default returned, e.g. "abc" as INTEGER gives 0; an unrecognised type
        ''' name gives Nothing.
        ''' </summary>
        Private Function ConvertValueInvariant(ByVal parameter As Object, ByVal type As String) As Object
            Dim result As Object = Nothing
            Try
                Select Case True
                    Case type.Equals("BOOLEAN", StringComparison.InvariantCultureIgnoreCase)
                        result = False
                        result = Convert.ToBoolean(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("INTEGER", StringComparison.InvariantCultureIgnoreCase)
                        result = 0
                        result = Convert.ToInt32(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("LONG", StringComparison.InvariantCultureIgnoreCase)
                        result = 0L
                        result = Convert.ToInt64(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("SINGLE", StringComparison.InvariantCultureIgnoreCase)
                        result = 0.0F
                        result = Convert.ToSingle(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("DOUBLE", StringComparison.InvariantCultureIgnoreCase)
                        result = 0.0R
                        result = Convert.ToDouble(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("DATETIME", StringComparison.InvariantCultureIgnoreCase)
                        result = Date.MinValue
                        result = Convert.ToDateTime(parameter, System.Globalization.CultureInfo.InvariantCulture)
                    Case type.Equals("STRING", StringComparison.InvariantCultureIgnoreCase)
                        result = String.Empty
                        result = parameter.ToString
                End Select
            Catch ex As Exception
                Midarel.Common.Trace.Write(ex)
            End Try
            Return result
        End Function



    End Class
End Namespace
