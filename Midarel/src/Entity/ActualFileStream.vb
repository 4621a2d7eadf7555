Imports System.Globalization
Imports System.IO
Imports Midarel.Entity

Namespace Entity

    ''' <summary>
    ''' A device's report list: one report per line, "year,month,day,count" (day 0 for a monthly
    ''' report, count its serial within the month). Fields that are missing or no number read as 0.
    ''' </summary>
    Public Class ActualFileStream
        Inherits TextFileStream

        Public Sub New(ByVal stream As Stream, ByVal template As String)
            MyBase.New(stream, template)
        End Sub

        Public Sub Read(ByVal collection As ActualFileCollection)
            For Each line As String In ReadLines()
                Dim fields As String() = line.Split(","c)
                Dim entity As New ActualFileEntity()
                entity.Year = Field(fields, 0)
                entity.Month = Field(fields, 1)
                entity.Day = Field(fields, 2)
                entity.Count = Field(fields, 3)
                collection.Add(entity)
            Next
        End Sub

        Private Shared Function Field(ByVal fields As String(), ByVal index As Integer) As Integer
            Dim value As Integer = 0
            If index < fields.Length Then
                Integer.TryParse(fields(index).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, value)
            End If
            Return value
        End Function

    End Class

End Namespace
