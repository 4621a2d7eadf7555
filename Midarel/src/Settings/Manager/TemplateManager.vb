Imports System.IO
Imports System.Xml.Serialization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Reads template files. A template file is the XML form of a TemplateCollection:
    ''' <code>
    ''' &lt;TemplateCollection&gt;
    '''   &lt;TemplateEntity Name="DefNo"&gt;
    '''     &lt;FileName&gt;DEFNO.TXT&lt;/FileName&gt;&lt;Extension&gt;.txt&lt;/Extension&gt;&lt;EncodingName&gt;utf-8&lt;/EncodingName&gt;
    '''     &lt;Items&gt;&lt;FormatEntity Area="Column" Column="0" Type="Integer"&gt;&lt;Value&gt;No&lt;/Value&gt;&lt;/FormatEntity&gt;&lt;/Items&gt;
    '''   &lt;/TemplateEntity&gt;
    ''' &lt;/TemplateCollection&gt;
    ''' </code>
    ''' </summary>
    Public Class TemplateManager

        ''' <summary>
        ''' Reads the template file. A relative path is taken from the application folder.
        ''' </summary>
        Public Function Load(ByVal path As String) As TemplateCollection
            Dim fullPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path)
            Dim serializer As New XmlSerializer(GetType(TemplateCollection))
            Using stream As New FileStream(fullPath, FileMode.Open, FileAccess.Read)
                Return DirectCast(serializer.Deserialize(stream), TemplateCollection)
            End Using
        End Function

        ''' <summary>
        ''' Reads the template file of the system type's BMS entry.
        ''' </summary>
        Public Function Load(ByVal systemType As SystemTypes) As TemplateCollection
            Dim bms As BmsEntity = New BmsManager().GetBmsEntity(systemType)
            If bms Is Nothing Then
                Throw New ArgumentException(String.Format("No system setting for {0}.", systemType))
            End If
            Return Me.Load(bms.TemplateFilePath)
        End Function

    End Class

End Namespace
